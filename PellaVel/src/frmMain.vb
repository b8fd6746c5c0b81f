' Lets each Windows user configure report printing: it picks a printer and an RDLC report template
' for labels and for manifests, and stores the choices under the current user's registry hive. The
' load handler runs a fixed sequence. It downloads the report templates if their folder is
' missing, reads the saved names, fills the combos from installed printers and report files, then
' shows proxy settings. Templates come as a zip that is downloaded, unpacked into the reports
' folder and deleted. The download and the connectivity test both use the shared
' ProxyServerSettings object for proxy use. Save buttons are enabled only by user edits and are
' cleared after each programmatic fill.
Imports Ionic.Zip
Imports System.Security
Imports System.IO

Public Class frmMain
    ''' <summary>
    ''' Machine-wide data folder, so every user on the PC shares the same report templates.
    ''' </summary>
    Dim AppDataDir As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\SelriNix\PTIPBAv2\"
    Dim ReportsDir As String = AppDataDir & "Reports\"
    ''' <summary>
    ''' Per-user temp folder that holds the downloaded zip until it is extracted.
    ''' </summary>
    Dim TempDir As String = System.IO.Path.GetTempPath() & "SelriNix\PTIPBAv2\"

    Dim PrinterForLabels As String
    Dim ReportForLabels As String
    Dim PrinterForManifest As String
    Dim ReportForManifest As String
    ''' <summary>
    ''' Subkey under HKEY_CURRENT_USER, so printer and report choices are stored per user.
    ''' </summary>
    Dim PTIPBAv2Root As String = "SOFTWARE\\SelriNix\\PTIPBAv2"
    Dim PTIPBAv2RegKey As Microsoft.Win32.RegistryKey
    ''' <summary>
    ''' Set when no saved settings exist or the reports had to be downloaded.
    ''' </summary>
    Dim setupRequired As Boolean = False

    ''' <summary>
    ''' Shares the same registry root, so proxy values sit beside the printer choices.
    ''' </summary>
    Private ProxyServerSettings As New ProxyServerSettings(PTIPBAv2Root)

    Private Sub InitPrinterCombos()
        cbPrinterForLabels.Items.Clear()
        cbPrinterForManifest.Items.Clear()
        For Each InstalledPrinter As String In Drawing.Printing.PrinterSettings.InstalledPrinters
            cbPrinterForLabels.Items.Add(InstalledPrinter)
            cbPrinterForManifest.Items.Add(InstalledPrinter)
        Next
        ' Reselects the saved printer name. If that printer is no longer installed, no matching
        ' item is selected.
        cbPrinterForLabels.SelectedItem = PrinterForLabels
        cbPrinterForManifest.SelectedItem = PrinterForManifest
    End Sub

    Private Sub InitReportsCombos()
        cbReportForLabels.Items.Clear()
        cbReportForManifest.Items.Clear()
        Try
            If Not System.IO.Directory.Exists(ReportsDir) Then
                System.IO.Directory.CreateDirectory(ReportsDir)
            End If
            ' Only files whose names start with "labels" or "manifest" are offered, so templates
            ' must keep those prefixes to appear.
            For Each ReportFilename As String In System.IO.Directory.GetFiles(ReportsDir, "labels*.rdlc")
                ' Strips the folder path so the combo and the registry hold bare file names, e.g.
                ' ReportsDir & "labels2x4.rdlc" becomes "labels2x4.rdlc".
                cbReportForLabels.Items.Add(ReportFilename.Replace(ReportsDir, ""))
            Next
            For Each ReportFilename As String In System.IO.Directory.GetFiles(ReportsDir, "manifest*.rdlc")
                cbReportForManifest.Items.Add(ReportFilename.Replace(ReportsDir, ""))
            Next
            cbReportForLabels.SelectedItem = ReportForLabels
            cbReportForManifest.SelectedItem = ReportForManifest
        Catch ex As Exception
            MsgBox("Exception Error (2): " & ex.Message)
        End Try
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "NorleVio By Association Setup - v2.1 (" & RetrieveLinkerTimestamp.RetrieveLinkerTimestamp() & ")"
        Label5.Text = "Reminder, this software requires configuring on a per user basis. " & vbCrLf & "This software is currently running as " & Environment.UserDomainName & "\" & Environment.UserName
        ' Runs before the combos are filled so freshly downloaded templates are listed on first
        ' run.
        CheckReportsAvailable()
        ' Must precede the Init calls, which select the names read here.
        LoadSettings()
        InitPrinterCombos()
        InitReportsCombos()
        InitProxySettings()
        ' Setting SelectedItem above fires SelectedIndexChanged, which may have enabled Save.
        ' Disabling it here means only user changes enable saving.
        btnSaveConfiguration.Enabled = False
    End Sub


    Private Sub btnRefreshInstalledPrintersList_Click(sender As Object, e As EventArgs) Handles btnRefreshInstalledPrintersList.Click
        ' Reloads the saved names first so the refilled lists reselect what is stored, discarding
        ' unsaved picks.
        LoadSettings()
        InitPrinterCombos()
        InitReportsCombos()
        btnSaveConfiguration.Enabled = False
    End Sub

    Private Sub btnSaveConfiguration_Click(sender As Object, e As EventArgs) Handles btnSaveConfiguration.Click
        SaveSettings()
        btnSaveConfiguration.Enabled = False
    End Sub

    Private Sub btnCheckURISchemaStatus_Click(sender As Object, e As EventArgs) Handles btnCheckURISchemaStatus.Click
        If URIRegistryFunctions.Is_norleviochoose_URISchemaRegistered Then
            lbl_norleviochoose_status.Text = "norleviochoose:// : Registered"
            lbl_norleviochoose_status.ForeColor = Color.Green
        Else
            lbl_norleviochoose_status.Text = "norleviochoose:// : NOT REGISTERED"
            lbl_norleviochoose_status.ForeColor = Color.Red
        End If
        ' Each of the three schemes is checked on its own, so any mix of green and red labels can
        ' appear.
        If URIRegistryFunctions.Is_norlevionochoose_URISchemaRegistered Then
            lbl_norlevionochoose_status.Text = "norlevionochoose:// : Registered"
            lbl_norlevionochoose_status.ForeColor = Color.Green
        Else
            lbl_norlevionochoose_status.Text = "norlevionochoose:// : NOT REGISTERED"
            lbl_norlevionochoose_status.ForeColor = Color.Red
        End If
        If URIRegistryFunctions.Is_norleviosetup_URISchemaRegistered Then
            lbl_norleviosetup_status.Text = "norleviosetup:// : Registered"
            lbl_norleviosetup_status.ForeColor = Color.Green
        Else
            lbl_norleviosetup_status.Text = "norleviosetup:// : NOT REGISTERED"
            lbl_norleviosetup_status.ForeColor = Color.Red
        End If
    End Sub

    Private Sub btnRegisterURI_Click(sender As Object, e As EventArgs) Handles btnRegisterURI.Click
        ' The status labels are not refreshed here; the check button must be pressed again to see
        ' the result.
        URIRegistryFunctions.RegisterURIScheme()
    End Sub

    Private Sub btnOpenReportDirectory_Click(sender As Object, e As EventArgs) Handles btnOpenReportDirectory.Click
        If System.IO.Directory.Exists(ReportsDir) Then
            System.Diagnostics.Process.Start(ReportsDir)
        Else
            MsgBox(ReportsDir & " doesn't exist. It'll be created when its required.")
        End If
    End Sub

    Private Sub btnOpenTempDirectory_Click(sender As Object, e As EventArgs) Handles btnOpenTempDirectory.Click
        If System.IO.Directory.Exists(TempDir) Then
            System.Diagnostics.Process.Start(TempDir)
        Else
            MsgBox(TempDir & " doesn't exist. It'll be created when its required.")
        End If
    End Sub

    Private Sub btnDownloadReportTemplates_Click(sender As Object, e As EventArgs) Handles btnDownloadReportTemplates.Click
        DownloadReports()
        InitReportsCombos()
    End Sub

    ''' <summary>
    ''' Templates are fetched as one zip, unpacked over any existing files in ReportsDir, and then
    ''' the zip is removed. Any failure along the way stops the steps that follow and is only shown
    ''' in a message box.
    ''' </summary>
    Public Sub DownloadReports()

        Try

            If Not System.IO.Directory.Exists(TempDir) Then
                System.IO.Directory.CreateDirectory(TempDir)
            End If

            Using wcDownload As New System.Net.WebClient
                ' Sends the executable path and build timestamp so the server can tell which build
                ' is asking.
                wcDownload.Headers.Add("VersionInfo", Application.ExecutablePath & " (" & RetrieveLinkerTimestamp.RetrieveLinkerTimestamp() & ")")
                If ProxyServerSettings.ProxyRequired Then
                    wcDownload.Proxy = ProxyServerSettings.wp
                End If
                Call wcDownload.DownloadFile("https://portal.example/Reports.zip", TempDir & "reports.zip")
            End Using

            Using zip As ZipFile = ZipFile.Read(TempDir & "reports.zip")
                ' OverwriteSilently replaces same-named templates, so local edits to a shipped
                ' template are lost on update.
                zip.ExtractAll(ReportsDir, ExtractExistingFileAction.OverwriteSilently)
            End Using

            File.Delete(TempDir & "reports.zip")

            MsgBox("Reports updated successfully")

        Catch ex As Exception
            MsgBox("Exception Error (3): " & ex.Message)
        End Try

    End Sub

    Private Sub ComboboxChanged_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPrinterForLabels.SelectedIndexChanged, cbReportForManifest.SelectedIndexChanged, cbReportForLabels.SelectedIndexChanged, cbPrinterForManifest.SelectedIndexChanged
        ' All four combos must have a selection to enable Save. For example, if both reports and
        ' the label printer are chosen but the manifest printer is -1, Save stays disabled.
        If ((cbPrinterForLabels.SelectedIndex <> -1) And (cbReportForManifest.SelectedIndex <> -1) And (cbReportForLabels.SelectedIndex <> -1) And (cbPrinterForManifest.SelectedIndex <> -1)) Then
            btnSaveConfiguration.Enabled = True
        Else
            btnSaveConfiguration.Enabled = False
        End If
    End Sub

#Region "Settings"

    Sub LoadSettings()
        Try
            ' Opened writable, but this method only reads from it.
            PTIPBAv2RegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(PTIPBAv2Root, True)
            If PTIPBAv2RegKey Is Nothing Then
                MsgBox("No saved settings found. This is probably the first time you've run this software as this user?")
                setupRequired = True
            Else
                ' A value absent from the key yields Nothing, which later leaves that combo with
                ' no selection.
                PrinterForLabels = PTIPBAv2RegKey.GetValue("LabelPrinterName")
                ReportForLabels = PTIPBAv2RegKey.GetValue("LabelReportName")
                PrinterForManifest = PTIPBAv2RegKey.GetValue("ManifestPrinterName")
                ReportForManifest = PTIPBAv2RegKey.GetValue("ManifestReportName")
            End If
        Catch ex As Exception
            MsgBox("Error loading printer selection to registry: " & ex.Message)
        End Try
    End Sub

    Sub SaveSettings()
        Try
            PTIPBAv2RegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(PTIPBAv2Root, True)
            If PTIPBAv2RegKey Is Nothing Then
                ' Creates the key on first save, which is the case LoadSettings reported as first
                ' run.
                PTIPBAv2RegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(PTIPBAv2Root)
            End If
            ' Only combos with a selection are written, so an empty choice keeps the previously
            ' stored value.
            If cbPrinterForLabels.SelectedIndex >= 0 Then
                PTIPBAv2RegKey.SetValue("LabelPrinterName", cbPrinterForLabels.SelectedItem)
                ' Keeps the cached names in step with the registry so later refills reselect the
                ' saved items.
                PrinterForLabels = cbPrinterForLabels.SelectedItem
            End If
            If cbReportForLabels.SelectedIndex >= 0 Then
                PTIPBAv2RegKey.SetValue("LabelReportName", cbReportForLabels.SelectedItem)
                ReportForLabels = cbReportForLabels.SelectedItem
            End If
            If cbPrinterForManifest.SelectedIndex >= 0 Then
                PTIPBAv2RegKey.SetValue("ManifestPrinterName", cbPrinterForManifest.SelectedItem)
                PrinterForManifest = cbPrinterForManifest.SelectedItem
            End If
            If cbReportForManifest.SelectedIndex >= 0 Then
                PTIPBAv2RegKey.SetValue("ManifestReportName", cbReportForManifest.SelectedItem)
                ReportForManifest = cbReportForManifest.SelectedItem
            End If
        Catch ex As Exception
            MsgBox("Error saving printer selection to registry: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Misc"

    Private Sub CheckReportsAvailable()
        If Not System.IO.Directory.Exists(ReportsDir) Then
            MsgBox("Reports directory not found, downloading reports for you now.")
            ' setupRequired is set even if this download fails, because errors are caught inside
            ' DownloadReports.
            DownloadReports()
            setupRequired = True
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("https://portal.example/help/test-printers")
    End Sub

    Private Sub cbProxyServerRequired_CheckedChanged(sender As Object, e As EventArgs) Handles cbProxyServerRequired.CheckedChanged
        ' The proxy detail controls are usable only while the proxy box is ticked.
        gbProxySettings.Enabled = cbProxyServerRequired.Checked
        btnProxySave.Enabled = True
    End Sub

    Private Sub txtProxyServer_TextChanged(sender As Object, e As EventArgs) Handles txtProxyServer.TextChanged, txtProxyDomain.TextChanged, txtProxyUsername.TextChanged, txtProxyPassword.TextChanged, nupProxyPort.ValueChanged
        btnProxySave.Enabled = True
    End Sub

    Private Sub InitProxySettings()
        If (ProxyServerSettings.ProxyRequired) Then
            ' Assigning these controls fires their change handlers, which enable Save. That is why
            ' Save is disabled again at the end.
            cbProxyServerRequired.Checked = True
            txtProxyUsername.Text = ProxyServerSettings.ProxyUsername
            txtProxyPassword.Text = ProxyServerSettings.ProxyPassword
            txtProxyDomain.Text = ProxyServerSettings.ProxyDomain
            txtProxyServer.Text = ProxyServerSettings.ProxyServer
            nupProxyPort.Value = ProxyServerSettings.ProxyPort
        Else
            cbProxyServerRequired.Checked = False
            txtProxyUsername.Text = ""
            txtProxyPassword.Text = ""
            txtProxyDomain.Text = ""
            txtProxyServer.Text = ""
            ' Port 3128 is shown as the default when no proxy is configured.
            nupProxyPort.Value = 3128
        End If
        btnProxySave.Enabled = False
    End Sub

    Private Sub btnProxySave_Click(sender As Object, e As EventArgs) Handles btnProxySave.Click
        ' The form values are handed to the shared settings object before the registry write, so
        ' later downloads in this session use them even if the write fails.
        ProxyServerSettings.SetProxySettings(cbProxyServerRequired.Checked,
                                             txtProxyUsername.Text,
                                             txtProxyPassword.Text,
                                             txtProxyServer.Text,
                                             System.Convert.ToInt32(nupProxyPort.Value),
                                             txtProxyDomain.Text)
        Try
            ' A False result and a thrown exception are reported differently: the first with a
            ' generic message, the second with the exception text.
            If (ProxyServerSettings.SaveProxySettingsToRegistry()) Then
                MsgBox("Proxy Configuration Save")
                btnProxySave.Enabled = False
            Else
                MsgBox("An error occured saving the Proxy Configuration")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub btnProxyTest_Click(sender As Object, e As EventArgs) Handles btnProxyTest.Click
        Dim ConnectivityTestURL As String = "https://portal.example/help/connectivity-test"
        Try
            Dim result As String
            Using wc As New System.Net.WebClient()
                wc.Headers.Add("VersionInfo", Application.ExecutablePath + " (" + RetrieveLinkerTimestamp.RetrieveLinkerTimestamp() + ")")

                ' The form's current values are applied to the shared settings object without
                ' saving, so a test uses the proxy details exactly as typed.
                ProxyServerSettings.SetProxySettings(cbProxyServerRequired.Checked, txtProxyUsername.Text, txtProxyPassword.Text, txtProxyServer.Text, System.Convert.ToInt32(nupProxyPort.Value), txtProxyDomain.Text)
                If (ProxyServerSettings.ProxyRequired) Then
                    wc.Proxy = ProxyServerSettings.wp()
                End If
                ' The response body is shown to the user as proof of connectivity; any network or
                ' proxy error lands in the Catch below.
                result = wc.DownloadString(ConnectivityTestURL)
            End Using
            ' The wording follows the checkbox, which matches ProxyRequired only if
            ' SetProxySettings stored it unchanged.
            If (cbProxyServerRequired.Checked) Then
                MsgBox("Connectivity test performed using proxy setting ..." & vbCrLf & result)
            Else
                MsgBox("Connectivity test performed without proxy ..." & vbCrLf & result)
            End If
        Catch ex As Exception
            MsgBox("There was a problem testing connectivity with the details provided." & vbCrLf & vbCrLf & "The error received was :- " & vbCrLf & ex.Message, vbExclamation)
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Reruns the four-combo check that decides whether Save is enabled.
    ''' </summary>
    Private Sub tbMarginFactor_ValueChanged(sender As Object, e As EventArgs)
        ComboboxChanged_SelectedIndexChanged(sender, e)
    End Sub
End Class
