Imports Microsoft.Reporting.WinForms
Imports Newtonsoft.Json
Imports System.Net
Imports Microsoft.Win32


''' <summary>
''' Prints shipping paperwork from a web link: when the form is shown it takes the single
''' command-line argument, turns it into an https address, downloads JSON from it and deserializes
''' it into JSON_result. The labeltype value picks the data to bind, the printer and the report
''' file. Printer and report names come from current-user registry settings, which must already
''' exist. Label data is first expanded to one row per package by ExpandDatatableForXLabels. Any
''' failure along the way is caught and shown in a message box.
''' </summary>
Public Class frmMainChoose

    ''' <summary>
    ''' Expand the datatable based on the number of consignments in the quantity field
    ''' </summary>
    Private Function ExpandDatatableForXLabels(ByVal jsonConsignments As DataTable) As DataTable
        ' The new table's columns are filled by position in Rows.Add below, so their order must
        ' match the argument order there exactly.
        Dim expandedConsignments As New DataTable

        expandedConsignments.Columns.Add("customer_desc", GetType(String))
        expandedConsignments.Columns.Add("consignment_no", GetType(Integer))
        expandedConsignments.Columns.Add("consignment_date", GetType(DateTime))
        expandedConsignments.Columns.Add("destination_name", GetType(String))
        expandedConsignments.Columns.Add("destination_addr1", GetType(String))
        expandedConsignments.Columns.Add("destination_addr2", GetType(String))
        expandedConsignments.Columns.Add("destination_addr3", GetType(String))
        expandedConsignments.Columns.Add("destination_addr4", GetType(String))
        expandedConsignments.Columns.Add("destination_addr5", GetType(String))
        expandedConsignments.Columns.Add("destination_postcode", GetType(String))
        expandedConsignments.Columns.Add("destination_country_code", GetType(String))
        expandedConsignments.Columns.Add("destination_label_code", GetType(String))
        ' Holds text such as "2 of 3" rather than a number, so the report can print the package's
        ' position on each label.
        expandedConsignments.Columns.Add("quantity", GetType(String))
        ' Receives each package's share of the weight rounded to a whole number, not the
        ' consignment total.
        expandedConsignments.Columns.Add("consignment_total_weight", GetType(Integer))
        expandedConsignments.Columns.Add("service_desc", GetType(String))
        expandedConsignments.Columns.Add("hazardous", GetType(Boolean))
        expandedConsignments.Columns.Add("customer_reference", GetType(String))
        expandedConsignments.Columns.Add("custom_ref1", GetType(String))
        expandedConsignments.Columns.Add("custom_ref2", GetType(String))

        For Each row As DataRow In jsonConsignments.Rows
            ' The quantity value sets the loop count, so a quantity of 0 adds no rows and the
            ' consignment is dropped without the division below ever running.
            For cpt As Object = 1 To row("quantity")
                ' Example: quantity 3 and weight 10 give three rows, "1 of 3", "2 of 3" and "3 of
                ' 3", each with weight Math.Round(10 / 3, 0) = 3. Math.Round rounds halves to even
                ' by default, so 5 / 2 = 2.5 becomes 2.
                expandedConsignments.Rows.Add(row("customer_desc"), row("consignment_no"), row("consignment_date"), row("destination_name"), row("destination_addr1"), row("destination_addr2"), row("destination_addr3"), row("destination_addr4"), row("destination_addr5"), row("destination_postcode"), row("destination_country_code"), row("destination_label_code"), cpt.ToString & " of " & row("quantity"), Math.Round(row("consignment_total_weight") / row("quantity"), 0), row("service_desc"), row("hazardous"), row("customer_reference"), row("custom_ref1"), row("custom_ref2"))
            Next
        Next
        Return expandedConsignments
    End Function


    Private Sub frmMainChoose_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Report definition files are loaded from this shared application data folder, joined with
        ' the registry file name below.
        Dim ReportSaveDirectory As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\SelriNix\PTIPBAv2\Reports\"

        Dim RegSetting As String = "SOFTWARE\\SelriNix\\PTIPBAv2"
        ' Stays 1 for labels; only the manifest branch sets it to 2.
        Dim NumberOfCopies As Integer = 1


        ' Reads proxy settings from the same registry path. They are applied to the download only
        ' when ProxyRequired is set.
        Dim ProxyServer As New ProxyServerSettings(RegSetting)

        Dim params As New Microsoft.Reporting.WinForms.ReportParameterCollection()

        Dim reportDataSource1 As Microsoft.Reporting.WinForms.ReportDataSource
        Dim PrinterName As String
        Dim ReportName As String

        Try
            Dim args() As String = System.Environment.GetCommandLineArgs
            ' Element 0 is the executable path, so a count of 2 means exactly one argument was
            ' passed, the link in args(1).
            If args.Count() <> 2 Then
                Throw New ArgumentException("Incorrect number of arguments. " & args.Count & " given")
            End If

            Console.WriteLine(args(0))

            ' A plain string replace of every occurrence turns the custom link scheme into https
            ' so WebClient can fetch it.
            Dim JsonEndpoint As String = args(1).Replace("norleviochoose", "https")
            Console.WriteLine(JsonEndpoint)

            Dim json_response As String
            Using json_request As Net.WebClient = New Net.WebClient()
                ' Sends the executable path and its linker timestamp with each request.
                json_request.Headers.Add("VersionInfo", Application.ExecutablePath & " (" & RetrieveLinkerTimestamp.RetrieveLinkerTimestamp() & ")")
                If ProxyServer.ProxyRequired Then
                    json_request.Proxy = ProxyServer.wp()
                End If


                json_response = json_request.DownloadString(JsonEndpoint)
            End Using
            Console.WriteLine(json_response)

            Dim JsonResults As JSON_result = JsonConvert.DeserializeObject(Of JSON_result)(json_response)
            Console.WriteLine("LabelType=" & JsonResults.labeltype)

            ' The window title shows the build timestamp and the requested label type.
            Me.Text = "NorleVio By Association - v2.1 (" & RetrieveLinkerTimestamp.RetrieveLinkerTimestamp() & ") - " & JsonResults.labeltype

            ' Missing settings give Nothing rather than an exception, hence the explicit check
            ' that follows.
            Dim rk As RegistryKey = Registry.CurrentUser.OpenSubKey(RegSetting, True)

            If rk Is Nothing Then
                Throw New Exception("No saved settings found. You must setup the NorleVio By Assosication application before trying to print from the website")
            End If

            ' Manifests pass their summary totals as report parameters and bind the consignments
            ' unexpanded, one row each.
            If JsonResults.labeltype = "manifest" Then
                params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_id", JsonResults.manifest.manifest_id))
                params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_date", JsonResults.manifest.close_date))
                params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_from", JsonResults.manifest.customer_desc))
                params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_ni", JsonResults.manifest.total_NI))
                params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_si", JsonResults.manifest.total_SI))
                params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_uk", JsonResults.manifest.total_UK))
                params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_euro", JsonResults.manifest.total_EURO))
                params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_cartons", JsonResults.manifest.total_cartons))
                params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_pallets", JsonResults.manifest.total_pallets))
                params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_halfpallets", JsonResults.manifest.total_halfpallets))
                params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_others", JsonResults.manifest.total_others))
                params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_nd", JsonResults.manifest.total_nd))
                params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_eco", JsonResults.manifest.total_eco))
                params.Add(New Microsoft.Reporting.WinForms.ReportParameter("manifest_summary_totalweight", JsonResults.manifest.total_weight))

                'setup the data source
                reportDataSource1 = New Microsoft.Reporting.WinForms.ReportDataSource("DataSet1", JsonResults.manifest.consignments)

                PrinterName = rk.GetValue("ManifestPrinterName")
                ' The registry name has ".rdlc" stripped so ReportName is a base path; the
                ' extension is added back when ReportPath is set.
                ReportName = ReportSaveDirectory & rk.GetValue("ManifestReportName").Replace(".rdlc", "")
                ' The copy count is applied with collation in the printer settings below.
                NumberOfCopies = 2
            ElseIf JsonResults.labeltype = "import" Then
                'setup the data source
                reportDataSource1 = New Microsoft.Reporting.WinForms.ReportDataSource("DataSet1", ExpandDatatableForXLabels(JsonResults.import.consignments))

                ' Import and consignment labels share the label printer and report settings and
                ' differ only in which JSON section supplies the rows.
                PrinterName = rk.GetValue("LabelPrinterName")
                ReportName = ReportSaveDirectory & rk.GetValue("LabelReportName").Replace(".rdlc", "")
            ElseIf JsonResults.labeltype = "consignment" Then
                'setup the data source
                reportDataSource1 = New Microsoft.Reporting.WinForms.ReportDataSource("DataSet1", ExpandDatatableForXLabels(JsonResults.consignment.consignments))

                PrinterName = rk.GetValue("LabelPrinterName")
                ReportName = ReportSaveDirectory & rk.GetValue("LabelReportName").Replace(".rdlc", "")
            Else
                ' Any other label type ends processing here and reaches the message box in the
                ' Catch block.
                Throw New Exception("Error : Unknown lable type " & JsonResults.labeltype)
            End If
            rk.Close()

            Console.WriteLine("PrinterName=" & PrinterName)
            Console.WriteLine("ReportName=" & ReportName)

            ' Receives the base path without extension, before the viewer loads the ".rdlc" file.
            DebugCopyReports.DebugCopyRdl2RdlcReports(ReportName)
            ReportViewer1.LocalReport.ReportPath = ReportName & ".rdlc"

            ' Clearing first leaves exactly one source, named "DataSet1", the name the report
            ' definition must use for its dataset.
            ReportViewer1.LocalReport.DataSources.Clear()
            ReportViewer1.LocalReport.DataSources.Add(reportDataSource1)

            ' params is always created, so this check always passes; for label types the
            ' collection is empty and no parameters are set.
            If Not IsNothing(params) Then
                For Each rp As Microsoft.Reporting.WinForms.ReportParameter In params
                    ReportViewer1.LocalReport.SetParameters(rp)
                Next
            End If
            ' Printer and copy settings are applied to the viewer, so they take effect when the
            ' user prints from it.
            ReportViewer1.PrinterSettings.PrinterName = PrinterName
            ReportViewer1.PrinterSettings.Copies = CShort(NumberOfCopies)
            ReportViewer1.PrinterSettings.Collate = True
            ReportViewer1.SetDisplayMode(Microsoft.Reporting.WinForms.DisplayMode.PrintLayout)
            ' The report is rendered in print layout and the form is maximized so the user sees
            ' the pages as they will print.
            ReportViewer1.RefreshReport()
            ReportViewer1.Visible = True
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            ' Argument, download, JSON, registry and report errors all end here; the form stays
            ' open without a report.
            MsgBox("An error occured: " & ex.Message)
        End Try
    End Sub
End Class
