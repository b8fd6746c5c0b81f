' Stand-in for Microsoft's report engine (Microsoft.Reporting.WinForms), which no registry here serves.
' It holds only the members that EllaFen and NorsaLor call. A report is drawn plainly: the page size
' comes from the .rdlc, there is one page per row of the data source, and each page lists the report
' parameters, then that row's columns, as "name: value" lines.
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D
Imports System.Globalization

Public Enum DisplayMode
    Normal
    PrintLayout
End Enum

''' <summary>
''' Empty in this stub; the real Warning carries a Code, a Message, a Severity and the object it
''' concerns.
''' </summary>
Public Class Warning
End Class

Public Delegate Function CreateStreamCallback(ByVal name As String, ByVal extension As String, ByVal encoding As System.Text.Encoding, ByVal mimeType As String, ByVal willSeek As Boolean) As Stream

''' <summary>
''' Holds a single string value; the real ReportParameter keeps a Values collection and a Visible
''' flag.
''' </summary>
Public Class ReportParameter
    Public Property Name As String
    Public Property Value As String

    Public Sub New(ByVal name As String, ByVal value As String)
        Me.Name = name
        Me.Value = value
    End Sub
End Class

Public Class ReportParameterCollection
    Inherits Collection(Of ReportParameter)
End Class

Public Class ReportDataSource
    Public Property Name As String
    Public Property Value As Object

    Public Sub New(ByVal name As String, ByVal value As Object)
        Me.Name = name
        Me.Value = value
    End Sub
End Class

''' <summary>
''' Carries only PaperSize; the real page settings also give Margins and IsLandscape.
''' </summary>
Public Class ReportPageSettings
    Public ReadOnly Property PaperSize As PaperSize

    Friend Sub New(ByVal paperSize As PaperSize)
        Me.PaperSize = paperSize
    End Sub
End Class

Public Class LocalReport
    Public Property ReportPath As String
    Public Property ShowDetailedSubreportMessages As Boolean
    Public ReadOnly Property DataSources As New Collection(Of ReportDataSource)
    Private ReadOnly parameters As New List(Of ReportParameter)

    ''' <summary>
    ''' Accepts any name and replaces an earlier parameter of the same name. The real engine throws
    ''' when the name is not a parameter that the report defines, and it also takes a whole
    ''' collection of parameters.
    ''' </summary>
    Public Sub SetParameters(ByVal parameter As ReportParameter)
        parameters.RemoveAll(Function(p) p.Name = parameter.Name)
        parameters.Add(parameter)
    End Sub

    ''' <summary>The report's PageWidth and PageHeight, in hundredths of an inch.</summary>
    Public Function GetDefaultPageSettings() As ReportPageSettings
        Dim sizes = XDocument.Load(ReportPath).Descendants()
        Dim width = Hundredths(sizes.First(Function(e) e.Name.LocalName = "PageWidth").Value)
        Dim height = Hundredths(sizes.First(Function(e) e.Name.LocalName = "PageHeight").Value)
        Dim name = If(Math.Abs(width - 827) <= 1 AndAlso Math.Abs(height - 1169) <= 1, "A4", "Custom")
        Return New ReportPageSettings(New PaperSize(name, width, height))
    End Function

    Private Shared Function Hundredths(ByVal size As String) As Integer
        size = size.Trim()
        Dim value = Double.Parse(size.Substring(0, size.Length - 2), CultureInfo.InvariantCulture)
        Select Case size.Substring(size.Length - 2)
            Case "cm" : value /= 2.54
            Case "mm" : value /= 25.4
            Case "pt" : value /= 72
            Case "pc" : value /= 6
        End Select
        Return CInt(Math.Round(value * 100))
    End Function

    ''' <summary>Writes each page as an EMF into a stream that createStream hands out.</summary>
    Public Sub Render(ByVal format As String, ByVal deviceInfo As String, ByVal createStream As CreateStreamCallback, ByRef warnings As Warning())
        ' Only the Image format is accepted here, and deviceInfo is ignored. The real engine also
        ' renders formats such as PDF, Excel and Word, and it lays out the report's own items
        ' rather than plain name/value lines.
        If format <> "Image" Then Throw New NotSupportedException("Render format " & format)
        Dim paper = GetDefaultPageSettings().PaperSize
        Dim rows As New List(Of DataRow)
        For Each source In DataSources
            rows.AddRange(CType(source.Value, DataTable).Rows.Cast(Of DataRow)())
        Next
        Dim page = 0
        Do
            Dim lines = parameters.Select(Function(p) p.Name & ": " & p.Value).ToList()
            If page < rows.Count Then
                For Each column As DataColumn In rows(page).Table.Columns
                    lines.Add(column.ColumnName & ": " & rows(page)(column).ToString())
                Next
            End If
            EmfPage.Write(createStream("page" & page, "emf", Nothing, "image/emf", True), paper.Width, paper.Height, lines)
            page += 1
        Loop While page < rows.Count
        warnings = New Warning() {}
    End Sub
End Class

''' <summary>
''' An EMF page whose text is written as filled glyph outlines, the records that libgdiplus plays.
''' </summary>
Friend Module EmfPage
    Private Const Dpi As Integer = 300

    Sub Write(ByVal stream As Stream, ByVal widthHundredths As Integer, ByVal heightHundredths As Integer, ByVal lines As List(Of String))
        Dim width = widthHundredths * Dpi \ 100, height = heightHundredths * Dpi \ 100
        Dim lineHeight = Math.Min(height * 0.9F / Math.Max(lines.Count, 1), Dpi / 7.0F)
        Dim outlines As New GraphicsPath
        For i = 0 To lines.Count - 1
            outlines.AddString(lines(i), FontFamily.GenericSansSerif, FontStyle.Regular, lineHeight * 0.8F, New PointF(width * 0.05F, height * 0.05F + i * lineHeight), StringFormat.GenericTypographic)
        Next
        outlines.Flatten()
        Dim polygons As New List(Of List(Of PointF))
        Dim types = outlines.PathTypes
        Dim points = outlines.PathPoints
        For p = 0 To points.Length - 1
            If (types(p) And PathPointType.PathTypeMask) = PathPointType.Start Then polygons.Add(New List(Of PointF))
            polygons(polygons.Count - 1).Add(points(p))
        Next
        polygons.RemoveAll(Function(poly) poly.Count < 3)   ' libgdiplus plays no polygon of fewer points

        Dim records As New MemoryStream, r As New BinaryWriter(records), count = 0
        Dim record = Sub(type As Integer, size As Integer)
                         r.Write(type) : r.Write(size) : count += 1
                     End Sub
        record(39, 24) : r.Write(1) : r.Write(0) : r.Write(0) : r.Write(0)  ' CREATEBRUSHINDIRECT: solid black
        record(37, 12) : r.Write(1)                                         ' SELECTOBJECT
        If polygons.Count > 0 Then
            Dim total = polygons.Sum(Function(poly) poly.Count)
            record(59, 8)                                                   ' BEGINPATH
            record(91, 32 + 4 * polygons.Count + 4 * total) : Rect(r, width - 1, height - 1) ' POLYPOLYGON16
            r.Write(polygons.Count) : r.Write(total)
            For Each poly In polygons : r.Write(poly.Count) : Next
            For Each poly In polygons
                For Each pt In poly
                    r.Write(CShort(Math.Round(pt.X))) : r.Write(CShort(Math.Round(pt.Y)))
                Next
            Next
            record(60, 8)                                                   ' ENDPATH
            record(62, 24) : Rect(r, width - 1, height - 1)                 ' FILLPATH
        End If
        record(14, 20) : r.Write(0) : r.Write(16) : r.Write(20)             ' EOF

        Dim w As New BinaryWriter(stream)
        w.Write(1) : w.Write(88) : Rect(w, width - 1, height - 1)            ' HEADER, rclBounds in pixels
        Rect(w, widthHundredths * 254 \ 10, heightHundredths * 254 \ 10) ' rclFrame in 0.01 mm
        w.Write(&H464D4520) : w.Write(&H10000) : w.Write(CInt(88 + records.Length)) : w.Write(count + 1)
        w.Write(CShort(2)) : w.Write(CShort(0)) : w.Write(0) : w.Write(0) : w.Write(0)
        w.Write(width) : w.Write(height)                                    ' szlDevice
        w.Write(widthHundredths * 254 \ 1000) : w.Write(heightHundredths * 254 \ 1000) ' szlMillimeters
        w.Write(records.ToArray())
        w.Flush()
    End Sub

    Private Sub Rect(ByVal w As BinaryWriter, ByVal right As Integer, ByVal bottom As Integer)
        w.Write(0) : w.Write(0) : w.Write(right) : w.Write(bottom)
    End Sub
End Module
