Imports System.Net
Imports PellaVel

''' <summary>The setup window's jobs, through frmMain as the program starts it.</summary>
Public Class PellaVelTests

    <Fact>
    Public Sub Start_ShowsSavedChoicesSelectedAndSaveDisabled()
        InstallTemplates()
        SaveAllFourChoices()
        Using boxes As New MessageBoxes, form As New frmMain
            form.Show()
            Assert.Empty(boxes.Texts)
            ' Splitting on both parentheses makes element 1 the text inside the first pair, so a
            ' title such as "Setup (build time) x" yields "build time", which must parse as a
            ' date.
            Dim built = Date.Parse(form.Text.Split("("c, ")"c)(1))
            ' The parsed build time must fall between five minutes before the assembly file was
            ' last written and the present moment.
            Assert.InRange(built, File.GetLastWriteTime(GetType(frmMain).Assembly.Location).AddMinutes(-5), Now)
            ' Label5 is expected to contain the name of the account running the test.
            Assert.Contains(Environment.UserName, Find(Of Label)(form, "Label5").Text)
            Assert.Equal("PDF", Find(Of ComboBox)(form, "cbPrinterForLabels").SelectedItem)
            Assert.Equal(LabelsTemplate, Find(Of ComboBox)(form, "cbReportForLabels").SelectedItem)
            Assert.Equal("PDF", Find(Of ComboBox)(form, "cbPrinterForManifest").SelectedItem)
            Assert.Equal(ManifestTemplate, Find(Of ComboBox)(form, "cbReportForManifest").SelectedItem)
            Assert.False(Find(Of CheckBox)(form, "cbProxyServerRequired").Checked)
            ' Nothing has changed since the saved choices were loaded, so Save is expected to
            ' start disabled.
            Assert.False(Find(Of Button)(form, "btnSaveConfiguration").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Start_WithoutReportsFolder_DownloadsTheTemplatesFirst()
        ' With the reports folder gone, starting the form must take the download path, which shows
        ' exactly these two message boxes in this order.
        If Directory.Exists(ReportsDir) Then Directory.Delete(ReportsDir, True)
        SaveSettings()
        Using boxes As New MessageBoxes, form As New frmMain
            form.Show()
            Assert.Equal({"Reports directory not found, downloading reports for you now.", "Reports updated successfully"}, boxes.Texts)
            ' After the download, each list holds only the portal's one template of its kind,
            ' named as "/" plus the file name.
            Assert.Equal({LabelsTemplate}, Find(Of ComboBox)(form, "cbReportForLabels").Items.Cast(Of String)())
            Assert.Equal({ManifestTemplate}, Find(Of ComboBox)(form, "cbReportForManifest").Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub Save_EnabledOnlyWhenAllFourListsHaveAChoice_WritesTheFourValues()
        InstallTemplates()
        ' SaveSettings with no pairs leaves an empty key, so the form starts with no saved choices
        ' and Save only becomes possible through the lists.
        SaveSettings()
        Using boxes As New MessageBoxes, form As New frmMain
            form.Show()
            Dim save = Find(Of Button)(form, "btnSaveConfiguration")
            Find(Of ComboBox)(form, "cbPrinterForLabels").SelectedItem = "PDF"
            Find(Of ComboBox)(form, "cbReportForLabels").SelectedItem = LabelsTemplate
            Find(Of ComboBox)(form, "cbPrinterForManifest").SelectedItem = "PDF"
            ' Three of the four lists have a choice, and that is not enough to enable Save.
            Assert.False(save.Enabled)
            Find(Of ComboBox)(form, "cbReportForManifest").SelectedItem = ManifestTemplate
            Assert.True(save.Enabled)
            save.PerformClick()
            ' Once the choices are written they match the stored ones again, so Save goes back to
            ' disabled.
            Assert.False(save.Enabled)
        End Using
        Using key = Registry.CurrentUser.OpenSubKey(SettingsKey)
            Assert.Equal("PDF", key.GetValue("LabelPrinterName"))
            Assert.Equal(LabelsTemplate, key.GetValue("LabelReportName"))
            Assert.Equal("PDF", key.GetValue("ManifestPrinterName"))
            Assert.Equal(ManifestTemplate, key.GetValue("ManifestReportName"))
        End Using
    End Sub

    <Fact>
    Public Sub Refresh_PutsBackTheSavedChoices()
        InstallTemplates()
        SaveAllFourChoices()
        Using boxes As New MessageBoxes, form As New frmMain
            form.Show()
            Dim labels = Find(Of ComboBox)(form, "cbReportForLabels")
            ' Clearing the labels template and pressing Refresh must restore the saved selection
            ' and leave Save disabled.
            labels.SelectedIndex = -1
            Find(Of Button)(form, "btnRefreshInstalledPrintersList").PerformClick()
            Assert.Equal(LabelsTemplate, labels.SelectedItem)
            Assert.False(Find(Of Button)(form, "btnSaveConfiguration").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Register_AsRoot_PointsTheThreeSchemesAtTheExesBeside_CheckSaysRegistered()
        ' The registered commands are expected to point at the three executables in the same
        ' folder as the test assembly.
        Dim beside = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
        Dim schemes = {"norleviochoose", "norlevionochoose", "norleviosetup"}
        Using boxes As New MessageBoxes, form As New frmMain
            form.Show()
            Find(Of Button)(form, "btnRegisterURI").PerformClick()
            Find(Of Button)(form, "btnCheckURISchemaStatus").PerformClick()
            For Each scheme In schemes
                Assert.Equal(scheme & ":// : Registered", Find(Of Label)(form, "lbl_" & scheme & "_status").Text)
            Next
            ' The schemes pair in order with the executables: norleviochoose with NorsaLor,
            ' norlevionochoose with EllaFen and norleviosetup with PellaVel. Each command is the
            ' quoted executable path followed by a quoted "%1".
            Assert.Equal({"NorsaLor.exe", "EllaFen.exe", "PellaVel.exe"}.Select(Function(exe) """" & Path.Combine(beside, exe) & """ ""%1"""),
                         schemes.Select(Function(scheme) CStr(Registry.ClassesRoot.OpenSubKey(scheme & "\shell\open\command").GetValue(""))))

            ' Pointing one scheme at an EllaFen.exe in another folder must make the check report
            ' only that scheme as not registered, so the check is expected to compare the whole
            ' command and not just whether the key exists.
            Registry.ClassesRoot.CreateSubKey("norlevionochoose\shell\open\command").SetValue("", """/elsewhere/EllaFen.exe"" ""%1""")
            Find(Of Button)(form, "btnCheckURISchemaStatus").PerformClick()
            Assert.Equal("norlevionochoose:// : NOT REGISTERED", Find(Of Label)(form, "lbl_norlevionochoose_status").Text)
            Assert.Equal("norleviochoose:// : Registered", Find(Of Label)(form, "lbl_norleviochoose_status").Text)
            ' Registering and checking are expected to run without showing any message box.
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub OpenTempDirectory_MissingFolder_SaysItDoesNotExist()
        InstallTemplates()
        Using boxes As New MessageBoxes, form As New frmMain
            form.Show()
            ' The folder is deleted after Show, so it is missing at the click even if starting the
            ' form had created it.
            If Directory.Exists(Path.GetTempPath() & "SelriNix") Then Directory.Delete(Path.GetTempPath() & "SelriNix", True)
            Find(Of Button)(form, "btnOpenTempDirectory").PerformClick()
            ' The expected text is the temp path followed by the program's subfolder and its
            ' message, spelled exactly as the program shows it.
            Assert.Equal(Path.GetTempPath() & "SelriNix\PTIPBAv2\ doesn't exist. It'll be created when its required.", boxes.Last)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadReports_ReplacesTemplatesOfTheSameNameAndKeepsTheOthers()
        SaveSettings()
        Directory.CreateDirectory(ReportsDir)
        ' A stale copy with the same name as a portal template must be overwritten by the
        ' download, while labels_own.rdlc, which the portal does not have, must survive.
        File.WriteAllText(ReportsDir & "labels_4x6.rdlc", "old")
        File.WriteAllText(ReportsDir & "labels_own.rdlc", "own")
        Using boxes As New MessageBoxes, form As New frmMain
            ' DownloadReports is called without showing the form, and the only message expected is
            ' the success box.
            form.DownloadReports()
            Assert.Equal({"Reports updated successfully"}, boxes.Texts)
        End Using
        Assert.Equal(File.ReadAllText(Path.Combine(PortalDir, "reports", "labels_4x6.rdlc")), File.ReadAllText(ReportsDir & "labels_4x6.rdlc"))
        Assert.True(File.Exists(ReportsDir & "manifest_a4.rdlc"))
        Assert.Equal("own", File.ReadAllText(ReportsDir & "labels_own.rdlc"))
        ' The extra template is removed so that later tests find only the portal's templates in
        ' the shared folder.
        File.Delete(ReportsDir & "labels_own.rdlc")
    End Sub

    Private Sub EnterProxy(form As frmMain, required As Boolean, server As String, port As Integer, user As String, password As String, domain As String)
        Find(Of CheckBox)(form, "cbProxyServerRequired").Checked = required
        Find(Of TextBox)(form, "txtProxyServer").Text = server
        Find(Of NumericUpDown)(form, "nupProxyPort").Value = port
        Find(Of TextBox)(form, "txtProxyUsername").Text = user
        Find(Of TextBox)(form, "txtProxyPassword").Text = password
        Find(Of TextBox)(form, "txtProxyDomain").Text = domain
    End Sub

    <Fact>
    Public Sub ProxySave_StoresTheSettingsEncrypted_OffDeletesThem_EmptyServerRefused()
        InstallTemplates()
        SaveSettings()
        Using boxes As New MessageBoxes, form As New frmMain
            form.Show()
            Find(Of Button)(form, "btnRefreshInstalledPrintersList").PerformClick()
            EnterProxy(form, True, "proxy.depot", 8080, "carrier", "s3cret", "DEPOT")
            Find(Of Button)(form, "btnProxySave").PerformClick()
            Assert.Equal("Proxy Configuration Save", boxes.Last)
            Using key = Registry.CurrentUser.OpenSubKey(SettingsKey)
                ' The stored password value must not contain the plain text, while reading it back
                ' through ProxyServerSettings must give the plain text again.
                Assert.DoesNotContain("s3cret", CStr(key.GetValue("ProxyPassword")))
                Assert.Equal({"True", "proxy.depot", "8080", "carrier", "DEPOT"},
                             {"ProxyRequired", "ProxyServer", "ProxyPort", "ProxyUsername", "ProxyDomain"}.Select(Function(name) CStr(key.GetValue(name))))
            End Using
            Dim saved As New ProxyServerSettings(SettingsKey)
            Assert.True(saved.ProxyRequired)
            ' The port is compared as a string, matching the registry value "8080" checked just
            ' above.
            Assert.Equal({"proxy.depot", "8080", "carrier", "s3cret", "DEPOT"}, {saved.ProxyServer, CStr(saved.ProxyPort), saved.ProxyUsername, saved.ProxyPassword, saved.ProxyDomain})

            EnterProxy(form, False, "proxy.depot", 8080, "carrier", "s3cret", "DEPOT")
            Find(Of Button)(form, "btnProxySave").PerformClick()
            Using key = Registry.CurrentUser.OpenSubKey(SettingsKey)
                ' With the box unticked, saving must delete every Proxy value except
                ' ProxyRequired, and reading the settings back then gives ProxyRequired False.
                Assert.Equal({"ProxyRequired"}, key.GetValueNames().Where(Function(name) name.StartsWith("Proxy")))
            End Using
            Assert.False(New ProxyServerSettings(SettingsKey).ProxyRequired)

            ' Ticked with an empty server, the save is refused with a message box.
            EnterProxy(form, True, "", 8080, "", "", "")
            Find(Of Button)(form, "btnProxySave").PerformClick()
            Assert.Equal("ProxyServer can not be empty", boxes.Last)
        End Using
    End Sub

    <Fact>
    Public Sub Wp_RefusesAMissingServerOrPort_SetsCredentialsWithAndWithoutDomain()
        SaveSettings()
        Dim settings As New ProxyServerSettings(SettingsKey)
        ' The arguments go in the order required, user name, password, server, port and an
        ' optional domain. Here the server is empty, so wp must throw.
        settings.SetProxySettings(True, "", "", "", 8080)
        Assert.Contains("hostname or IP address", Assert.ThrowsAny(Of Exception)(Function() settings.wp()).Message)
        ' A port of 0 counts as missing, even though a server is given.
        settings.SetProxySettings(True, "", "", "proxy.depot", 0)
        Assert.Contains("provide the port", Assert.ThrowsAny(Of Exception)(Function() settings.wp()).Message)

        settings.SetProxySettings(True, "carrier", "s3cret", "proxy.depot", 8080, "DEPOT")
        Dim proxy = settings.wp()
        Assert.Equal(New Uri("http://proxy.depot:8080/"), proxy.Address)
        Dim credential = CType(proxy.Credentials, NetworkCredential)
        Assert.Equal({"carrier", "s3cret", "DEPOT"}, {credential.UserName, credential.Password, credential.Domain})
        settings.SetProxySettings(True, "carrier", "s3cret", "proxy.depot", 8080)
        ' Leaving out the domain gives credentials with an empty Domain rather than none at all.
        Assert.Equal("", CType(settings.wp().Credentials, NetworkCredential).Domain)
        settings.SetProxySettings(True, "carrier", "", "proxy.depot", 8080)
        ' An empty password means the proxy gets no credentials.
        Assert.Null(settings.wp().Credentials)
    End Sub

    <Fact>
    Public Sub ConnectivityTest_GoesThroughTheProxyOnlyWhenTicked()
        InstallTemplates()
        SaveSettings()
        Using boxes As New MessageBoxes, form As New frmMain
            form.Show()
            Find(Of Button)(form, "btnProxyTest").PerformClick()
            ' With the box unticked, the message must report a direct connection and include the
            ' running executable's path after "VersionInfo: ".
            Assert.StartsWith("Connectivity test performed without proxy ..." & vbCrLf & "Connected directly", boxes.Last)
            Assert.Contains("VersionInfo: " & Application.ExecutablePath, boxes.Last)

            EnterProxy(form, True, "127.0.0.1", 8888, "", "", "")
            Find(Of Button)(form, "btnProxyTest").PerformClick()
            Assert.StartsWith("Connectivity test performed using proxy setting ..." & vbCrLf & "Connected through the proxy", boxes.Last)

            ' No proxy is expected on this port, so the test must end in the problem message
            ' instead of throwing.
            EnterProxy(form, True, "127.0.0.1", 9, "", "", "")
            Find(Of Button)(form, "btnProxyTest").PerformClick()
            Assert.StartsWith("There was a problem testing connectivity", boxes.Last)
        End Using
    End Sub
End Class
