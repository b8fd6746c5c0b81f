Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the HKCU key and the reports folder that the three programs use, the
''' message boxes they show, the programs started as a link starts them, and the PDFs that the CUPS
''' printer "PDF" writes. The stand-ins (stubs/stubs.sh start) must be running.
''' </summary>
Public Module Support
    Public Const SettingsKey As String = "SOFTWARE\\SelriNix\\PTIPBAv2"
    Public ReadOnly ReportsDir As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\SelriNix\PTIPBAv2\Reports\"
    Public ReadOnly PortalDir As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "portal"))
    Private ReadOnly PdfDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")

    ''' <summary>Under Mono, PellaVel lists and stores a template as "/" and its file name.</summary>
    Public Const LabelsTemplate As String = "/labels_4x6.rdlc"
    Public Const ManifestTemplate As String = "/manifest_a4.rdlc"

    ''' <summary>The settings key holds only these name/value pairs.</summary>
    Public Sub SaveSettings(ParamArray pairs As String())
        Registry.CurrentUser.DeleteSubKeyTree(SettingsKey, False)
        Using key = Registry.CurrentUser.CreateSubKey(SettingsKey)
            For i = 0 To pairs.Length - 1 Step 2
                key.SetValue(pairs(i), pairs(i + 1))
            Next
        End Using
    End Sub

    Public Sub SaveAllFourChoices()
        SaveSettings("LabelPrinterName", "PDF", "LabelReportName", LabelsTemplate, "ManifestPrinterName", "PDF", "ManifestReportName", ManifestTemplate)
    End Sub

    ''' <summary>The reports folder holds the portal's templates.</summary>
    Public Sub InstallTemplates()
        Directory.CreateDirectory(ReportsDir)
        For Each template In Directory.GetFiles(Path.Combine(PortalDir, "reports"))
            File.Copy(template, ReportsDir & Path.GetFileName(template), True)
        Next
    End Sub

    Public Function PrintData(labeltype As String) As String
        Return File.ReadAllText(Path.Combine(PortalDir, "print", labeltype & ".json"))
    End Function

    Public Function Find(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Starts a program the way its link does: the registered command with %1 replaced.</summary>
    Public Function StartProgram(exe As String, link As String) As Process
        Return Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe) & """ " & link) With {.UseShellExecute = False})
    End Function

    Public Function Run(command As String, arguments As String) As String
        Using p = Process.Start(New ProcessStartInfo(command, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>Runs print, then waits for the PDF that it prints and returns its page count.</summary>
    Public Function PrintedPages(print As Action) As Integer
        Directory.CreateDirectory(PdfDir)
        Dim before = Directory.GetFiles(PdfDir)
        print()
        For i = 1 To 60
            Threading.Thread.Sleep(1000)
            For Each pdf In Directory.GetFiles(PdfDir).Except(before)
                Dim pages = Run("pdfinfo", """" & pdf & """").Split({vbLf}, StringSplitOptions.None).FirstOrDefault(Function(l) l.StartsWith("Pages:"))
                If pages IsNot Nothing Then Return CInt(pages.Substring(6).Trim())
            Next
        Next
        Throw New TimeoutException("No PDF was printed")
    End Function
End Module

''' <summary>Reads and closes every message box shown while it lives; MsgBox is modal.</summary>
Public Class MessageBoxes
    Implements IDisposable
    Public ReadOnly Texts As New List(Of String)
    Private WithEvents Poll As New Timer With {.Interval = 100, .Enabled = True}

    Private Sub Poll_Tick(sender As Object, e As EventArgs) Handles Poll.Tick
        For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            Texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
            box.Close()
        Next
    End Sub

    Public ReadOnly Property Last As String
        Get
            Return Texts.LastOrDefault()
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Poll.Dispose()
    End Sub
End Class
