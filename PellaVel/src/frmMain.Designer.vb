<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnRefreshInstalledPrintersList = New System.Windows.Forms.Button()
        Me.gbLabels = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbReportForLabels = New System.Windows.Forms.ComboBox()
        Me.cbPrinterForLabels = New System.Windows.Forms.ComboBox()
        Me.gbManifest = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbReportForManifest = New System.Windows.Forms.ComboBox()
        Me.cbPrinterForManifest = New System.Windows.Forms.ComboBox()
        Me.btnSaveConfiguration = New System.Windows.Forms.Button()
        Me.gbDownloadReports = New System.Windows.Forms.GroupBox()
        Me.btnDownloadReportTemplates = New System.Windows.Forms.Button()
        Me.gbDirectories = New System.Windows.Forms.GroupBox()
        Me.btnOpenReportDirectory = New System.Windows.Forms.Button()
        Me.btnOpenTempDirectory = New System.Windows.Forms.Button()
        Me.btnRegisterURI = New System.Windows.Forms.Button()
        Me.lbl_norleviochoose_status = New System.Windows.Forms.Label()
        Me.btnCheckURISchemaStatus = New System.Windows.Forms.Button()
        Me.lbl_norlevionochoose_status = New System.Windows.Forms.Label()
        Me.gbURISchema = New System.Windows.Forms.GroupBox()
        Me.lbl_norleviosetup_status = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.gbProxySettings = New System.Windows.Forms.GroupBox()
        Me.nupProxyPort = New System.Windows.Forms.NumericUpDown()
        Me.lblProxyUsername = New System.Windows.Forms.Label()
        Me.lblProxyPassword = New System.Windows.Forms.Label()
        Me.lblProxyDomain = New System.Windows.Forms.Label()
        Me.lblProxyServer = New System.Windows.Forms.Label()
        Me.lblProxyPort = New System.Windows.Forms.Label()
        Me.txtProxyServer = New System.Windows.Forms.TextBox()
        Me.txtProxyPassword = New System.Windows.Forms.TextBox()
        Me.txtProxyDomain = New System.Windows.Forms.TextBox()
        Me.txtProxyUsername = New System.Windows.Forms.TextBox()
        Me.cbProxyServerRequired = New System.Windows.Forms.CheckBox()
        Me.btnProxySave = New System.Windows.Forms.Button()
        Me.btnProxyTest = New System.Windows.Forms.Button()
        Me.gbLabels.SuspendLayout()
        Me.gbManifest.SuspendLayout()
        Me.gbDownloadReports.SuspendLayout()
        Me.gbDirectories.SuspendLayout()
        Me.gbURISchema.SuspendLayout()
        Me.gbProxySettings.SuspendLayout()
        CType(Me.nupProxyPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnRefreshInstalledPrintersList
        '
        Me.btnRefreshInstalledPrintersList.Location = New System.Drawing.Point(28, 178)
        Me.btnRefreshInstalledPrintersList.Name = "btnRefreshInstalledPrintersList"
        Me.btnRefreshInstalledPrintersList.Size = New System.Drawing.Size(192, 23)
        Me.btnRefreshInstalledPrintersList.TabIndex = 2
        Me.btnRefreshInstalledPrintersList.Text = "Refresh Installed Printer list"
        Me.btnRefreshInstalledPrintersList.UseVisualStyleBackColor = True
        '
        'gbLabels
        '
        Me.gbLabels.Controls.Add(Me.Label2)
        Me.gbLabels.Controls.Add(Me.Label1)
        Me.gbLabels.Controls.Add(Me.cbReportForLabels)
        Me.gbLabels.Controls.Add(Me.cbPrinterForLabels)
        Me.gbLabels.Location = New System.Drawing.Point(13, 12)
        Me.gbLabels.Name = "gbLabels"
        Me.gbLabels.Size = New System.Drawing.Size(417, 77)
        Me.gbLabels.TabIndex = 0
        Me.gbLabels.TabStop = False
        Me.gbLabels.Text = "Label Printing"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(118, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Use the following report"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Use the following printer"
        '
        'cbReportForLabels
        '
        Me.cbReportForLabels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbReportForLabels.FormattingEnabled = True
        Me.cbReportForLabels.Location = New System.Drawing.Point(134, 43)
        Me.cbReportForLabels.Name = "cbReportForLabels"
        Me.cbReportForLabels.Size = New System.Drawing.Size(268, 21)
        Me.cbReportForLabels.TabIndex = 3
        '
        'cbPrinterForLabels
        '
        Me.cbPrinterForLabels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPrinterForLabels.FormattingEnabled = True
        Me.cbPrinterForLabels.Location = New System.Drawing.Point(134, 16)
        Me.cbPrinterForLabels.Name = "cbPrinterForLabels"
        Me.cbPrinterForLabels.Size = New System.Drawing.Size(268, 21)
        Me.cbPrinterForLabels.TabIndex = 1
        '
        'gbManifest
        '
        Me.gbManifest.Controls.Add(Me.Label3)
        Me.gbManifest.Controls.Add(Me.Label4)
        Me.gbManifest.Controls.Add(Me.cbReportForManifest)
        Me.gbManifest.Controls.Add(Me.cbPrinterForManifest)
        Me.gbManifest.Location = New System.Drawing.Point(13, 95)
        Me.gbManifest.Name = "gbManifest"
        Me.gbManifest.Size = New System.Drawing.Size(417, 77)
        Me.gbManifest.TabIndex = 1
        Me.gbManifest.TabStop = False
        Me.gbManifest.Text = "Manifest Printing"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(118, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Use the following report"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Use the following printer"
        '
        'cbReportForManifest
        '
        Me.cbReportForManifest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbReportForManifest.FormattingEnabled = True
        Me.cbReportForManifest.Location = New System.Drawing.Point(134, 43)
        Me.cbReportForManifest.Name = "cbReportForManifest"
        Me.cbReportForManifest.Size = New System.Drawing.Size(268, 21)
        Me.cbReportForManifest.TabIndex = 3
        '
        'cbPrinterForManifest
        '
        Me.cbPrinterForManifest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPrinterForManifest.FormattingEnabled = True
        Me.cbPrinterForManifest.Location = New System.Drawing.Point(134, 16)
        Me.cbPrinterForManifest.Name = "cbPrinterForManifest"
        Me.cbPrinterForManifest.Size = New System.Drawing.Size(268, 21)
        Me.cbPrinterForManifest.TabIndex = 1
        '
        'btnSaveConfiguration
        '
        Me.btnSaveConfiguration.Enabled = False
        Me.btnSaveConfiguration.Location = New System.Drawing.Point(223, 178)
        Me.btnSaveConfiguration.Name = "btnSaveConfiguration"
        Me.btnSaveConfiguration.Size = New System.Drawing.Size(192, 23)
        Me.btnSaveConfiguration.TabIndex = 3
        Me.btnSaveConfiguration.Text = "Save Printer / Report Configuration"
        Me.btnSaveConfiguration.UseVisualStyleBackColor = True
        '
        'gbDownloadReports
        '
        Me.gbDownloadReports.Controls.Add(Me.btnDownloadReportTemplates)
        Me.gbDownloadReports.Location = New System.Drawing.Point(13, 364)
        Me.gbDownloadReports.Name = "gbDownloadReports"
        Me.gbDownloadReports.Size = New System.Drawing.Size(417, 51)
        Me.gbDownloadReports.TabIndex = 5
        Me.gbDownloadReports.TabStop = False
        Me.gbDownloadReports.Text = "Download Reports"
        '
        'btnDownloadReportTemplates
        '
        Me.btnDownloadReportTemplates.Location = New System.Drawing.Point(23, 19)
        Me.btnDownloadReportTemplates.Name = "btnDownloadReportTemplates"
        Me.btnDownloadReportTemplates.Size = New System.Drawing.Size(370, 23)
        Me.btnDownloadReportTemplates.TabIndex = 0
        Me.btnDownloadReportTemplates.Text = "Download Report Templates"
        Me.btnDownloadReportTemplates.UseVisualStyleBackColor = True
        '
        'gbDirectories
        '
        Me.gbDirectories.Controls.Add(Me.btnOpenReportDirectory)
        Me.gbDirectories.Controls.Add(Me.btnOpenTempDirectory)
        Me.gbDirectories.Location = New System.Drawing.Point(13, 543)
        Me.gbDirectories.Name = "gbDirectories"
        Me.gbDirectories.Size = New System.Drawing.Size(417, 56)
        Me.gbDirectories.TabIndex = 6
        Me.gbDirectories.TabStop = False
        Me.gbDirectories.Text = "Directories"
        '
        'btnOpenReportDirectory
        '
        Me.btnOpenReportDirectory.Location = New System.Drawing.Point(210, 19)
        Me.btnOpenReportDirectory.Name = "btnOpenReportDirectory"
        Me.btnOpenReportDirectory.Size = New System.Drawing.Size(183, 23)
        Me.btnOpenReportDirectory.TabIndex = 1
        Me.btnOpenReportDirectory.Text = "Open Report Directory"
        Me.btnOpenReportDirectory.UseVisualStyleBackColor = True
        '
        'btnOpenTempDirectory
        '
        Me.btnOpenTempDirectory.Location = New System.Drawing.Point(23, 19)
        Me.btnOpenTempDirectory.Name = "btnOpenTempDirectory"
        Me.btnOpenTempDirectory.Size = New System.Drawing.Size(184, 23)
        Me.btnOpenTempDirectory.TabIndex = 0
        Me.btnOpenTempDirectory.Text = "Open Temp Directory"
        Me.btnOpenTempDirectory.UseVisualStyleBackColor = True
        '
        'btnRegisterURI
        '
        Me.btnRegisterURI.Location = New System.Drawing.Point(210, 32)
        Me.btnRegisterURI.Name = "btnRegisterURI"
        Me.btnRegisterURI.Size = New System.Drawing.Size(183, 23)
        Me.btnRegisterURI.TabIndex = 1
        Me.btnRegisterURI.Text = "Register URI Scheme"
        Me.btnRegisterURI.UseVisualStyleBackColor = True
        '
        'lbl_norleviochoose_status
        '
        Me.lbl_norleviochoose_status.AutoSize = True
        Me.lbl_norleviochoose_status.Location = New System.Drawing.Point(6, 64)
        Me.lbl_norleviochoose_status.Name = "lbl_norleviochoose_status"
        Me.lbl_norleviochoose_status.Size = New System.Drawing.Size(126, 13)
        Me.lbl_norleviochoose_status.TabIndex = 2
        Me.lbl_norleviochoose_status.Text = "norleviochoose:// status : "
        '
        'btnCheckURISchemaStatus
        '
        Me.btnCheckURISchemaStatus.Location = New System.Drawing.Point(23, 32)
        Me.btnCheckURISchemaStatus.Name = "btnCheckURISchemaStatus"
        Me.btnCheckURISchemaStatus.Size = New System.Drawing.Size(184, 23)
        Me.btnCheckURISchemaStatus.TabIndex = 0
        Me.btnCheckURISchemaStatus.Text = "Check URI Scheme Status"
        Me.btnCheckURISchemaStatus.UseVisualStyleBackColor = True
        '
        'lbl_norlevionochoose_status
        '
        Me.lbl_norlevionochoose_status.AutoSize = True
        Me.lbl_norlevionochoose_status.Location = New System.Drawing.Point(6, 77)
        Me.lbl_norlevionochoose_status.Name = "lbl_norlevionochoose_status"
        Me.lbl_norlevionochoose_status.Size = New System.Drawing.Size(138, 13)
        Me.lbl_norlevionochoose_status.TabIndex = 3
        Me.lbl_norlevionochoose_status.Text = "norlevionochoose:// status : "
        '
        'gbURISchema
        '
        Me.gbURISchema.Controls.Add(Me.lbl_norleviosetup_status)
        Me.gbURISchema.Controls.Add(Me.lbl_norlevionochoose_status)
        Me.gbURISchema.Controls.Add(Me.btnCheckURISchemaStatus)
        Me.gbURISchema.Controls.Add(Me.lbl_norleviochoose_status)
        Me.gbURISchema.Controls.Add(Me.btnRegisterURI)
        Me.gbURISchema.Location = New System.Drawing.Point(13, 421)
        Me.gbURISchema.Name = "gbURISchema"
        Me.gbURISchema.Size = New System.Drawing.Size(417, 116)
        Me.gbURISchema.TabIndex = 4
        Me.gbURISchema.TabStop = False
        Me.gbURISchema.Text = "URL Schema"
        '
        'lbl_norleviosetup_status
        '
        Me.lbl_norleviosetup_status.AutoSize = True
        Me.lbl_norleviosetup_status.Location = New System.Drawing.Point(6, 90)
        Me.lbl_norleviosetup_status.Name = "lbl_norleviosetup_status"
        Me.lbl_norleviosetup_status.Size = New System.Drawing.Size(117, 13)
        Me.lbl_norleviosetup_status.TabIndex = 4
        Me.lbl_norleviosetup_status.Text = "norleviosetup:// status : "
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(111, 602)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(220, 13)
        Me.LinkLabel1.TabIndex = 9
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Print Test Labels && Manifests via the Website"
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(13, 625)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(417, 44)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Reminder"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbProxySettings
        '
        Me.gbProxySettings.Controls.Add(Me.nupProxyPort)
        Me.gbProxySettings.Controls.Add(Me.lblProxyUsername)
        Me.gbProxySettings.Controls.Add(Me.lblProxyPassword)
        Me.gbProxySettings.Controls.Add(Me.lblProxyDomain)
        Me.gbProxySettings.Controls.Add(Me.lblProxyServer)
        Me.gbProxySettings.Controls.Add(Me.lblProxyPort)
        Me.gbProxySettings.Controls.Add(Me.txtProxyServer)
        Me.gbProxySettings.Controls.Add(Me.txtProxyPassword)
        Me.gbProxySettings.Controls.Add(Me.txtProxyDomain)
        Me.gbProxySettings.Controls.Add(Me.txtProxyUsername)
        Me.gbProxySettings.Enabled = False
        Me.gbProxySettings.Location = New System.Drawing.Point(13, 230)
        Me.gbProxySettings.Name = "gbProxySettings"
        Me.gbProxySettings.Size = New System.Drawing.Size(417, 99)
        Me.gbProxySettings.TabIndex = 8
        Me.gbProxySettings.TabStop = False
        Me.gbProxySettings.Text = "Proxy Settings"
        '
        'nupProxyPort
        '
        Me.nupProxyPort.Location = New System.Drawing.Point(146, 32)
        Me.nupProxyPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nupProxyPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nupProxyPort.Name = "nupProxyPort"
        Me.nupProxyPort.Size = New System.Drawing.Size(125, 20)
        Me.nupProxyPort.TabIndex = 9
        Me.nupProxyPort.Value = New Decimal(New Integer() {3128, 0, 0, 0})
        '
        'lblProxyUsername
        '
        Me.lblProxyUsername.AutoSize = True
        Me.lblProxyUsername.Location = New System.Drawing.Point(5, 55)
        Me.lblProxyUsername.Name = "lblProxyUsername"
        Me.lblProxyUsername.Size = New System.Drawing.Size(84, 13)
        Me.lblProxyUsername.TabIndex = 0
        Me.lblProxyUsername.Text = "Proxy Username"
        '
        'lblProxyPassword
        '
        Me.lblProxyPassword.AutoSize = True
        Me.lblProxyPassword.Location = New System.Drawing.Point(146, 55)
        Me.lblProxyPassword.Name = "lblProxyPassword"
        Me.lblProxyPassword.Size = New System.Drawing.Size(82, 13)
        Me.lblProxyPassword.TabIndex = 1
        Me.lblProxyPassword.Text = "Proxy Password"
        '
        'lblProxyDomain
        '
        Me.lblProxyDomain.AutoSize = True
        Me.lblProxyDomain.Location = New System.Drawing.Point(286, 55)
        Me.lblProxyDomain.Name = "lblProxyDomain"
        Me.lblProxyDomain.Size = New System.Drawing.Size(127, 13)
        Me.lblProxyDomain.TabIndex = 2
        Me.lblProxyDomain.Text = "Proxy Domain (if required)"
        '
        'lblProxyServer
        '
        Me.lblProxyServer.AutoSize = True
        Me.lblProxyServer.Location = New System.Drawing.Point(5, 16)
        Me.lblProxyServer.Name = "lblProxyServer"
        Me.lblProxyServer.Size = New System.Drawing.Size(67, 13)
        Me.lblProxyServer.TabIndex = 6
        Me.lblProxyServer.Text = "Proxy Server"
        '
        'lblProxyPort
        '
        Me.lblProxyPort.AutoSize = True
        Me.lblProxyPort.Location = New System.Drawing.Point(146, 16)
        Me.lblProxyPort.Name = "lblProxyPort"
        Me.lblProxyPort.Size = New System.Drawing.Size(55, 13)
        Me.lblProxyPort.TabIndex = 7
        Me.lblProxyPort.Text = "Proxy Port"
        '
        'txtProxyServer
        '
        Me.txtProxyServer.Location = New System.Drawing.Point(8, 32)
        Me.txtProxyServer.Name = "txtProxyServer"
        Me.txtProxyServer.Size = New System.Drawing.Size(125, 20)
        Me.txtProxyServer.TabIndex = 8
        '
        'txtProxyPassword
        '
        Me.txtProxyPassword.Location = New System.Drawing.Point(146, 71)
        Me.txtProxyPassword.Name = "txtProxyPassword"
        Me.txtProxyPassword.Size = New System.Drawing.Size(125, 20)
        Me.txtProxyPassword.TabIndex = 4
        Me.txtProxyPassword.UseSystemPasswordChar = True
        '
        'txtProxyDomain
        '
        Me.txtProxyDomain.Location = New System.Drawing.Point(286, 71)
        Me.txtProxyDomain.Name = "txtProxyDomain"
        Me.txtProxyDomain.Size = New System.Drawing.Size(125, 20)
        Me.txtProxyDomain.TabIndex = 5
        '
        'txtProxyUsername
        '
        Me.txtProxyUsername.Location = New System.Drawing.Point(8, 71)
        Me.txtProxyUsername.Name = "txtProxyUsername"
        Me.txtProxyUsername.Size = New System.Drawing.Size(125, 20)
        Me.txtProxyUsername.TabIndex = 3
        '
        'cbProxyServerRequired
        '
        Me.cbProxyServerRequired.AutoSize = True
        Me.cbProxyServerRequired.Location = New System.Drawing.Point(15, 207)
        Me.cbProxyServerRequired.Name = "cbProxyServerRequired"
        Me.cbProxyServerRequired.Size = New System.Drawing.Size(136, 17)
        Me.cbProxyServerRequired.TabIndex = 7
        Me.cbProxyServerRequired.Text = "Proxy Server required ?"
        Me.cbProxyServerRequired.UseVisualStyleBackColor = True
        '
        'btnProxySave
        '
        Me.btnProxySave.Enabled = False
        Me.btnProxySave.Location = New System.Drawing.Point(224, 335)
        Me.btnProxySave.Name = "btnProxySave"
        Me.btnProxySave.Size = New System.Drawing.Size(181, 23)
        Me.btnProxySave.TabIndex = 13
        Me.btnProxySave.Text = "Save connectivity settings"
        Me.btnProxySave.UseVisualStyleBackColor = True
        '
        'btnProxyTest
        '
        Me.btnProxyTest.Location = New System.Drawing.Point(37, 335)
        Me.btnProxyTest.Name = "btnProxyTest"
        Me.btnProxyTest.Size = New System.Drawing.Size(181, 23)
        Me.btnProxyTest.TabIndex = 12
        Me.btnProxyTest.Text = "Test connectivity settings"
        Me.btnProxyTest.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(443, 681)
        Me.Controls.Add(Me.btnProxySave)
        Me.Controls.Add(Me.btnProxyTest)
        Me.Controls.Add(Me.cbProxyServerRequired)
        Me.Controls.Add(Me.gbProxySettings)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.gbDirectories)
        Me.Controls.Add(Me.gbDownloadReports)
        Me.Controls.Add(Me.gbURISchema)
        Me.Controls.Add(Me.btnSaveConfiguration)
        Me.Controls.Add(Me.gbManifest)
        Me.Controls.Add(Me.gbLabels)
        Me.Controls.Add(Me.btnRefreshInstalledPrintersList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NorleVio By Association v2.1"
        Me.gbLabels.ResumeLayout(False)
        Me.gbLabels.PerformLayout()
        Me.gbManifest.ResumeLayout(False)
        Me.gbManifest.PerformLayout()
        Me.gbDownloadReports.ResumeLayout(False)
        Me.gbDirectories.ResumeLayout(False)
        Me.gbURISchema.ResumeLayout(False)
        Me.gbURISchema.PerformLayout()
        Me.gbProxySettings.ResumeLayout(False)
        Me.gbProxySettings.PerformLayout()
        CType(Me.nupProxyPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnRefreshInstalledPrintersList As System.Windows.Forms.Button
    Friend WithEvents gbLabels As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbReportForLabels As System.Windows.Forms.ComboBox
    Friend WithEvents cbPrinterForLabels As System.Windows.Forms.ComboBox
    Friend WithEvents gbManifest As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbReportForManifest As System.Windows.Forms.ComboBox
    Friend WithEvents cbPrinterForManifest As System.Windows.Forms.ComboBox
    Friend WithEvents btnSaveConfiguration As System.Windows.Forms.Button
    Friend WithEvents gbDownloadReports As System.Windows.Forms.GroupBox
    Friend WithEvents btnDownloadReportTemplates As System.Windows.Forms.Button
    Friend WithEvents gbDirectories As System.Windows.Forms.GroupBox
    Friend WithEvents btnOpenReportDirectory As System.Windows.Forms.Button
    Friend WithEvents btnOpenTempDirectory As System.Windows.Forms.Button
    Friend WithEvents btnRegisterURI As System.Windows.Forms.Button
    Friend WithEvents lbl_norleviochoose_status As System.Windows.Forms.Label
    Friend WithEvents btnCheckURISchemaStatus As System.Windows.Forms.Button
    Friend WithEvents lbl_norlevionochoose_status As System.Windows.Forms.Label
    Friend WithEvents gbURISchema As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_norleviosetup_status As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents gbProxySettings As System.Windows.Forms.GroupBox
    Friend WithEvents lblProxyUsername As System.Windows.Forms.Label
    Friend WithEvents lblProxyPassword As System.Windows.Forms.Label
    Friend WithEvents lblProxyDomain As System.Windows.Forms.Label
    Friend WithEvents lblProxyServer As System.Windows.Forms.Label
    Friend WithEvents lblProxyPort As System.Windows.Forms.Label
    Friend WithEvents txtProxyServer As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyDomain As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyUsername As System.Windows.Forms.TextBox
    Friend WithEvents cbProxyServerRequired As System.Windows.Forms.CheckBox
    Friend WithEvents nupProxyPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnProxySave As System.Windows.Forms.Button
    Friend WithEvents btnProxyTest As System.Windows.Forms.Button

End Class
