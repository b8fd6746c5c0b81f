' Stand-in for Microsoft's ReportViewer control (Microsoft.Reporting.WinForms), which no registry here
' serves: it shows the pages that LocalReport renders, one under another, and its Print button prints
' them with PrinterSettings (printer, copies, collate), as the real viewer's toolbar does.
Public Class ReportViewer
    Inherits UserControl

    Public ReadOnly Property LocalReport As New LocalReport
    Public Property PrinterSettings As New PrinterSettings
    Private ReadOnly pagePanel As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Gray}
    Private ReadOnly printButton As New Button With {.Text = "Print", .Dock = DockStyle.Top, .Enabled = False}
    Private ReadOnly pages As New List(Of MemoryStream)
    Private printIndex As Integer

    Public Sub New()
        Controls.Add(pagePanel)
        Controls.Add(printButton)
        AddHandler printButton.Click, AddressOf PrintReport
    End Sub

    ''' <summary>Pages are always shown as they print.</summary>
    Public Sub SetDisplayMode(ByVal mode As DisplayMode)
    End Sub

    ''' <summary>
    ''' Renders synchronously before returning. The real viewer processes the report in the
    ''' background and raises RenderingComplete when it is done.
    ''' </summary>
    Public Sub RefreshReport()
        pages.Clear()
        pagePanel.Controls.Clear()
        LocalReport.Render("Image", "<DeviceInfo><OutputFormat>EMF</OutputFormat></DeviceInfo>", AddressOf NewPage, Nothing)
        Dim paper = LocalReport.GetDefaultPageSettings().PaperSize
        Dim top = 10
        For Each page In pages
            page.Position = 0
            Using emf As New Imaging.Metafile(page)
                Dim image As New Bitmap(paper.Width * 96 \ 100, paper.Height * 96 \ 100)
                Using g = Graphics.FromImage(image)
                    g.Clear(Color.White)
                    g.DrawImage(emf, New Rectangle(0, 0, image.Width, image.Height))
                End Using
                pagePanel.Controls.Add(New PictureBox With {.Image = image, .Size = image.Size, .Location = New Point(10, top)})
                top += image.Height + 10
            End Using
        Next
        printButton.Enabled = pages.Count > 0
    End Sub

    Private Function NewPage(ByVal name As String, ByVal extension As String, ByVal encoding As System.Text.Encoding, ByVal mimeType As String, ByVal willSeek As Boolean) As Stream
        pages.Add(New MemoryStream)
        Return pages(pages.Count - 1)
    End Function

    ''' <summary>
    ''' Prints at once with PrinterSettings. The real viewer's Print button first opens a print
    ''' dialog.
    ''' </summary>
    Private Sub PrintReport(ByVal sender As Object, ByVal e As EventArgs)
        Using document As New PrintDocument With {.PrinterSettings = PrinterSettings, .DocumentName = Path.GetFileNameWithoutExtension(LocalReport.ReportPath)}
            AddHandler document.PrintPage, AddressOf PrintPage
            printIndex = 0
            document.Print()
        End Using
    End Sub

    Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        pages(printIndex).Position = 0
        Using emf As New Imaging.Metafile(pages(printIndex))
            e.Graphics.DrawImage(emf, e.PageBounds)
        End Using
        printIndex += 1
        e.HasMorePages = printIndex < pages.Count
    End Sub
End Class
