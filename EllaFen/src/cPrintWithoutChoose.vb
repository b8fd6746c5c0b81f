Imports System.Drawing.Printing
Imports System.IO


Partial Public Class cPrintWithoutChoose
    Implements IDisposable


    ''' <summary>
    ''' Zero-based index of the next rendered page to draw. PrintPage advances it, and the
    ''' constructor resets it before printing.
    ''' </summary>
    Private m_currentPageIndex As Integer
    ''' <summary>
    ''' One MemoryStream per rendered EMF page, in render order. Export fills it through
    ''' CreateStream, PrintPage reads it, and Dispose closes it.
    ''' </summary>
    Private m_streams As IList(Of Stream)
    Private printerName As String
    Private printDoc As New PrintDocument
    ''' <summary>
    ''' Becomes 2 for manifests. Otherwise one copy is sent.
    ''' </summary>
    Private noOfCopies As Integer = 1
    Private adjustedRect As Rectangle
    Private pageImage As Imaging.Metafile
    Private MarginFactor As Double
    ''' <summary>
    ''' Stays empty except for manifests. The constructor copies every entry into the report.
    ''' </summary>
    Private params As New Microsoft.Reporting.WinForms.ReportParameterCollection


    ''' <summary>
    ''' Builds one row per physical package, so a consignment with quantity 3 becomes three label
    ''' rows. Each field is copied from the source row except quantity and weight. The source table
    ''' must have every named column.
    ''' </summary>
    Private Function ExpandDatatableForXLabels(jsonConsignments As DataTable) As DataTable
        Dim newTable As New DataTable

        newTable.Columns.Add("customer_desc", GetType(String))
        newTable.Columns.Add("consignment_no", GetType(Integer))
        newTable.Columns.Add("consignment_date", GetType(Date))
        newTable.Columns.Add("destination_name", GetType(String))
        newTable.Columns.Add("destination_addr1", GetType(String))
        newTable.Columns.Add("destination_addr2", GetType(String))
        newTable.Columns.Add("destination_addr3", GetType(String))
        newTable.Columns.Add("destination_addr4", GetType(String))
        newTable.Columns.Add("destination_addr5", GetType(String))
        newTable.Columns.Add("destination_postcode", GetType(String))
        newTable.Columns.Add("destination_country_code", GetType(String))
        newTable.Columns.Add("destination_label_code", GetType(String))
        newTable.Columns.Add("quantity", GetType(String))
        newTable.Columns.Add("consignment_total_weight", GetType(Integer))
        newTable.Columns.Add("service_desc", GetType(String))
        newTable.Columns.Add("hazardous", GetType(Boolean))
        newTable.Columns.Add("customer_reference", GetType(String))
        newTable.Columns.Add("custom_ref1", GetType(String))
        newTable.Columns.Add("custom_ref2", GetType(String))

        For Each oldRow As DataRow In jsonConsignments.Rows
            ' A quantity of 0 produces no rows for that consignment. The loop bound is converted
            ' from the column's value.
            For i = 1 To oldRow("quantity")
                ' For quantity 3 and total weight 10, the rows get "1 of 3", "2 of 3" and "3 of
                ' 3", each with weight Math.Round(10 / 3, 0) = 3. Math.Round rounds halves to
                ' even, so 2.5 gives 2.
                newTable.Rows.Add(oldRow("customer_desc"), oldRow("consignment_no"), oldRow("consignment_date"), _
                                oldRow("destination_name"), oldRow("destination_addr1"), oldRow("destination_addr2"), _
                                oldRow("destination_addr3"), oldRow("destination_addr4"), oldRow("destination_addr5"), _
                                oldRow("destination_postcode"), oldRow("destination_country_code"), oldRow("destination_label_code"), _
                                i.ToString() + " of " & oldRow("quantity"), _
                                Math.Round(oldRow("consignment_total_weight") / oldRow("quantity"), 0), _
                                oldRow("service_desc"), oldRow("hazardous"), oldRow("customer_reference"), oldRow("custom_ref1"), _
                                oldRow("custom_ref2"))
            Next
        Next

        Return newTable
    End Function

    ''' <summary>
    ''' Does the whole job in order: it loads the report definition, binds data and parameters for
    ''' the label type, renders every page to EMF streams, then prints them synchronously. When the
    ''' constructor returns, printing has already been sent.
    ''' </summary>
    Public Sub New(ByVal reportFilename As String, ByVal printerName As String, ByVal jsonResponseObj As JSON_result, ByVal MarginFactor As Double)
        Dim report As New Microsoft.Reporting.WinForms.LocalReport
        Dim dataSource As Microsoft.Reporting.WinForms.ReportDataSource
        Console.WriteLine("New Start")

        Me.printerName = printerName
        Me.MarginFactor = MarginFactor

        ' A missing report file stops the job here, before any data is bound.
        If System.IO.File.Exists(reportFilename) Then
            report.ReportPath = reportFilename
        Else
            Throw New Exception("Report file '" + reportFilename + "' not found")
        End If

        report.DataSources.Clear()
        ' Only manifests fill report parameters, and they bind the consignments unchanged. Import
        ' and consignment jobs are expanded to one row per package first.
        If jsonResponseObj.labeltype = "manifest" Then
            params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_id", jsonResponseObj.manifest.manifest_id))
            params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_date", jsonResponseObj.manifest.close_date))
            params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_from", jsonResponseObj.manifest.customer_desc))
            params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_ni", jsonResponseObj.manifest.total_NI))
            params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_si", jsonResponseObj.manifest.total_SI))
            params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_uk", jsonResponseObj.manifest.total_UK))
            params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_euro", jsonResponseObj.manifest.total_EURO))
            params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_cartons", jsonResponseObj.manifest.total_cartons))
            params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_pallets", jsonResponseObj.manifest.total_pallets))
            params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_halfpallets", jsonResponseObj.manifest.total_halfpallets))
            params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_others", jsonResponseObj.manifest.total_others))
            params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_nd", jsonResponseObj.manifest.total_nd))
            params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_eco", jsonResponseObj.manifest.total_eco))
            params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_totalweight", jsonResponseObj.manifest.total_weight))
            ' The report definition must name its dataset "DataSet1", or the bound data is never
            ' used.
            dataSource = New Microsoft.Reporting.WinForms.ReportDataSource("DataSet1", jsonResponseObj.manifest.consignments)
            noOfCopies = 2
        ElseIf jsonResponseObj.labeltype = "import" Then
            dataSource = New Microsoft.Reporting.WinForms.ReportDataSource("DataSet1", ExpandDatatableForXLabels(jsonResponseObj.import.consignments))
        ElseIf jsonResponseObj.labeltype = "consignment" Then
            dataSource = New Microsoft.Reporting.WinForms.ReportDataSource("DataSet1", ExpandDatatableForXLabels(jsonResponseObj.consignment.consignments))
        Else
            ' Any other label type stops the job before rendering.
            Throw New Exception("Error : Unknown lable type " + jsonResponseObj.labeltype)
        End If

        report.DataSources.Clear()
        report.DataSources.Add(dataSource)

        If Not IsNothing(params) Then
            For Each p In params
                report.SetParameters(p)
            Next
        End If

        Console.WriteLine("Before Export")
        ' Export has to run before Print, because Print refuses to run with no rendered streams.
        Export(report)
        Console.WriteLine("After Export")

        ' Attached only for the duration of this one print call and removed right after it.
        AddHandler printDoc.PrintPage, AddressOf PrintPage
        m_currentPageIndex = 0
        printDoc.PrinterSettings.PrinterName = Me.printerName

        ' With Collate set, each copy is meant to come out as a complete, ordered set of pages.
        printDoc.PrinterSettings.Copies = noOfCopies

        printDoc.PrinterSettings.Collate = True

        printDoc.DocumentName = "PELDELIN Express Print By Association - " + jsonResponseObj.labeltype + " - " + Now.ToShortDateString + " " + Now.ToShortTimeString
        Print()

        RemoveHandler printDoc.PrintPage, AddressOf PrintPage

        Console.WriteLine("New End")
    End Sub

    ''' <summary>
    ''' Called back by LocalReport.Render once for each page it produces. Appending to m_streams
    ''' keeps the list in page order, so index 0 is page 1.
    ''' </summary>
    Private Function CreateStream(ByVal name As String, ByVal fileNameExtension As String,
                ByVal encoding As System.Text.Encoding, ByVal mimeType As String,
                ByVal willSeek As Boolean) As Stream
        Dim stream As Stream = New MemoryStream()
        m_streams.Add(stream)
        Return stream
    End Function

    ''' <summary>
    ''' Renders the report to EMF images using the report's own paper size. The margins are a
    ''' percentage of each page dimension.
    ''' </summary>
    Private Sub Export(ByVal report As Microsoft.Reporting.WinForms.LocalReport)
        ' The paper name decides the factor and replaces the value passed to the constructor: 2%
        ' for A4, 0.05% for anything else.
        If report.GetDefaultPageSettings.PaperSize.PaperName = "A4" Then
            MarginFactor = 2
        Else
            MarginFactor = 0.05
        End If

        ' PaperSize is in hundredths of an inch. For A4 (827 by 1169) this gives 8.27in by
        ' 11.69in, side margins of 8.27 × 0.02 = 0.17in, and top and bottom margins of 0.23in. A
        ' 400 by 600 label gets 4 × 0.0005 = 0.002, which rounds to 0in.
        Dim deviceInfo As String = "<DeviceInfo>" +
           "<OutputFormat>EMF</OutputFormat>" +
           "<PageWidth>" + CStr(report.GetDefaultPageSettings.PaperSize.Width / 100) + "in</PageWidth>" +
           "<PageHeight>" + CStr(report.GetDefaultPageSettings.PaperSize.Height / 100) + "in</PageHeight>" +
           "<MarginTop>" + CStr(Math.Round((report.GetDefaultPageSettings.PaperSize.Height / 100) * (MarginFactor / 100), 2)) + "in</MarginTop>" +
           "<MarginLeft>" + CStr(Math.Round((report.GetDefaultPageSettings.PaperSize.Width / 100) * (MarginFactor / 100), 2)) + "in</MarginLeft>" +
           "<MarginRight>" + CStr(Math.Round((report.GetDefaultPageSettings.PaperSize.Width / 100) * (MarginFactor / 100), 2)) + "in</MarginRight>" +
           "<MarginBottom>" + CStr(Math.Round((report.GetDefaultPageSettings.PaperSize.Height / 100) * (MarginFactor / 100), 2)) + "in</MarginBottom>" +
           "</DeviceInfo>"
        Dim warnings() As Microsoft.Reporting.WinForms.Warning
        Try
            ' Recreated before each render, so only this report's pages are printed.
            m_streams = New List(Of Stream)
            report.Render("Image", deviceInfo, AddressOf CreateStream, warnings)
            For Each stream As Stream In m_streams
                ' Rewound because Render leaves each stream at its end. The Metafile constructor
                ' in PrintPage reads from the current position.
                stream.Position = 0
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Draws one stored page per PrintPage event. HasMorePages stays true until every stream has
    ''' been drawn.
    ''' </summary>
    Private Sub PrintPage(ByVal sender As Object, ByVal ev As PrintPageEventArgs)
        pageImage = New Imaging.Metafile(m_streams(m_currentPageIndex))
        ' The Graphics origin is the printable area, so shifting back by the hard margins lines
        ' the image up with the physical page edge.
        adjustedRect = New Rectangle(ev.PageBounds.Left - CInt(ev.PageSettings.HardMarginX), ev.PageBounds.Top - CInt(ev.PageSettings.HardMarginY), ev.PageBounds.Width, ev.PageBounds.Height)
        ev.Graphics.DrawImage(pageImage, adjustedRect)
        m_currentPageIndex += 1
        ev.HasMorePages = (m_currentPageIndex < m_streams.Count)
    End Sub

    ''' <summary>
    ''' Checks that pages exist and that the named printer is valid, then prints synchronously and
    ''' releases the PrintDocument.
    ''' </summary>
    Private Sub Print()
        If m_streams Is Nothing OrElse m_streams.Count = 0 Then
            Throw New Exception("Error: no stream to print.")
        End If
        If Not printDoc.PrinterSettings.IsValid Then
            Throw New Exception("Error: cannot find the default printer.")
        Else
            printDoc.Print()
            printDoc.Dispose()
        End If

    End Sub


    ''' <summary>
    ''' Closes every page stream and clears the state the print run used.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If m_streams IsNot Nothing Then
            For Each stream As Stream In m_streams
                stream.Close()
                stream = Nothing
            Next
            m_streams = Nothing
        End If

        pageImage = Nothing
        m_currentPageIndex = 0
        printerName = Nothing
        printDoc.Dispose()
        printDoc = Nothing
        adjustedRect = Nothing
    End Sub

End Class
