Imports System.Reflection
Imports System.Runtime.Serialization
Imports EllaFen
Imports Newtonsoft.Json

''' <summary>The print programs, started by their links, and the rules that cPrintWithoutChoose applies.</summary>
Public Class PrintTests

    <Fact>
    Public Sub EllaFen_ConsignmentLink_PrintsQuantityLabelsAndClosesByItself()
        InstallTemplates()
        SaveAllFourChoices()
        ' PrintedPages runs the action, then returns the page count of the first new PDF that the
        ' printer writes.
        Dim pages = PrintedPages(Sub()
                                     Using program = StartProgram("EllaFen.exe", "norlevionochoose://portal.example/print/consignment.json")
                                         ' The program is given up to a minute to close by itself.
                                         ' If it does not, it is killed before the assertion
                                         ' fails, so no process is left running.
                                         Dim closed = program.WaitForExit(60000)
                                         If Not closed Then program.Kill()
                                         Assert.True(closed, "EllaFen's window did not close by itself")
                                     End Using
                                 End Sub)
        ' Three pages means one label per package, matching the three numbered rows that the
        ' labels test expects from the same data.
        Assert.Equal(3, pages)
    End Sub

    <Fact>
    Public Sub NorsaLor_ManifestLink_ShowsTheReportMaximized_PrintGivesTwoCopies()
        InstallTemplates()
        SaveAllFourChoices()
        Using program = StartProgram("NorsaLor.exe", "norleviochoose://portal.example/print/manifest.json")
            Try
                ' xdotool waits until a window with a title ending in " - manifest" appears and
                ' prints its id.
                Dim window = Run("xdotool", "search --sync --name ""NorleVio By Association - v2.1 .* - manifest$""").Trim()
                Threading.Thread.Sleep(2000)
                Assert.Contains("_NET_WM_STATE_MAXIMIZED_HORZ", Run("xprop", "-id " & window & " _NET_WM_STATE"))
                ' The click lands near the top of the window, where the viewer's Print button is
                ' docked.
                Dim pages = PrintedPages(Sub() Run("xdotool", "mousemove --window " & window & " 200 10 click 1"))
                ' The manifest data gives two pages, and each is printed twice.
                Assert.Equal(2 * 2, pages)
            Finally
                program.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Labels_OneRowPerPackage_NumberedAndSharingTheWeight()
        Dim data = JsonConvert.DeserializeObject(Of JSON_result)(PrintData("consignment"))
        ' The object is created without running its constructor, because the constructor prints.
        ' The private expansion method is then called through reflection.
        Dim printer = FormatterServices.GetUninitializedObject(GetType(cPrintWithoutChoose))
        Dim expand = GetType(cPrintWithoutChoose).GetMethod("ExpandDatatableForXLabels", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim labels = CType(expand.Invoke(printer, {data.consignment.consignments}), DataTable).Rows.Cast(Of DataRow)()
        ' Each package becomes its own row, numbered "n of 3".
        Assert.Equal({"1 of 3", "2 of 3", "3 of 3"}, labels.Select(Function(row) CStr(row("quantity"))))
        Assert.Equal({10, 10, 10}, labels.Select(Function(row) CInt(row("consignment_total_weight"))))
        Assert.All(labels, Sub(row) Assert.Equal(100231, row("consignment_no")))
    End Sub

    <Fact>
    Public Sub DebugBuild_AReportDefinitionBesideTheTemplateReplacesIt()
        Dim report = Path.Combine(Path.GetTempPath(), "labels_edit")
        File.WriteAllText(report & ".rdlc", "template")
        ' The first call finds no .rdl and leaves the template alone. The second finds one and
        ' copies over the template, but that copy happens only in a debug build of EllaFen.
        DebugCopyReports.DebugCopyRdl2RdlcReports(report)
        Assert.Equal("template", File.ReadAllText(report & ".rdlc"))
        File.WriteAllText(report & ".rdl", "edited")
        DebugCopyReports.DebugCopyRdl2RdlcReports(report)
        Assert.Equal("edited", File.ReadAllText(report & ".rdlc"))
        File.Delete(report & ".rdl")
    End Sub

    <Fact>
    Public Sub Manifest_PrintsTwoCopiesOfEachPage()
        InstallTemplates()
        Dim data = JsonConvert.DeserializeObject(Of JSON_result)(PrintData("manifest"))
        ' Constructing cPrintWithoutChoose prints straight away, so the test only needs to
        ' construct it and dispose of it.
        Assert.Equal(2 * 2, PrintedPages(Sub() Call New cPrintWithoutChoose(ReportsDir & ManifestTemplate, "PDF", data, 80).Dispose()))
    End Sub

    <Fact>
    Public Sub Print_UnknownLabeltypeMissingTemplateOrNoPrinter_ThrowsItsOwnMessage()
        InstallTemplates()
        Dim data = JsonConvert.DeserializeObject(Of JSON_result)(PrintData("import"))
        ' The path is passed with an extra "/", and the message must quote it unchanged.
        Assert.Equal("Report file '" & ReportsDir & "/labels_gone.rdlc' not found",
                     Assert.ThrowsAny(Of Exception)(Function() New cPrintWithoutChoose(ReportsDir & "/labels_gone.rdlc", "PDF", data, 80)).Message)
        Assert.Equal("Error: cannot find the default printer.",
                     Assert.ThrowsAny(Of Exception)(Function() New cPrintWithoutChoose(ReportsDir & LabelsTemplate, Nothing, data, 80)).Message)
        ' The first two checks use the import data. Only after them is the label type changed to
        ' one the printer does not know.
        data.labeltype = "parcel"
        ' The expected text matches the program's message exactly, spelling included.
        Assert.Equal("Error : Unknown lable type parcel",
                     Assert.ThrowsAny(Of Exception)(Function() New cPrintWithoutChoose(ReportsDir & LabelsTemplate, "PDF", data, 80)).Message)
    End Sub
End Class
