<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fMain))
        Me.msMain = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsiSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsiExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiHelpWelcome = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiTestException = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSendFeedback = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmOffline = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsiGoOnlineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmOnline = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSendLLF = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSendErrorLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendClientDataFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsiCheckOfflineDataStatus = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tbutService = New System.Windows.Forms.ToolStripButton()
        Me.tsButMMUService = New System.Windows.Forms.ToolStripButton()
        Me.tButQuickService = New System.Windows.Forms.ToolStripButton()
        Me.tButFleetService = New System.Windows.Forms.ToolStripButton()
        Me.tbutDebug = New System.Windows.Forms.ToolStripButton()
        Me.tbutOpenWeb = New System.Windows.Forms.ToolStripButton()
        Me.tbutChangeSolution = New System.Windows.Forms.ToolStripButton()
        Me.tsbInvScan = New System.Windows.Forms.ToolStripButton()
        Me.tbutDeviceManagement = New System.Windows.Forms.ToolStripButton()
        Me.tsbTestReport = New System.Windows.Forms.ToolStripButton()
        Me.tbutInventoryReceive = New System.Windows.Forms.ToolStripButton()
        Me.tbutManualEventLog = New System.Windows.Forms.ToolStripButton()
        Me.tbutServiceCamera = New System.Windows.Forms.ToolStripButton()
        Me.tbutCalendar = New System.Windows.Forms.ToolStripButton()
        Me.tbutLogout = New System.Windows.Forms.ToolStripButton()
        Me.tbutLogin = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.pbMain = New System.Windows.Forms.ToolStripProgressBar()
        Me.tslUserName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslProcess = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslFileTransfer = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.cbxDeviceType = New System.Windows.Forms.ComboBox()
        Me.msMain.SuspendLayout()
        Me.tsMain.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'msMain
        '
        Me.msMain.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.msMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.tsmiHelp, Me.tsmOffline, Me.tsmOnline})
        Me.msMain.Location = New System.Drawing.Point(0, 0)
        Me.msMain.Name = "msMain"
        Me.msMain.Size = New System.Drawing.Size(1540, 28)
        Me.msMain.TabIndex = 1
        Me.msMain.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsiSettingsToolStripMenuItem, Me.tsiExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(46, 24)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'tsiSettingsToolStripMenuItem
        '
        Me.tsiSettingsToolStripMenuItem.Name = "tsiSettingsToolStripMenuItem"
        Me.tsiSettingsToolStripMenuItem.Size = New System.Drawing.Size(154, 26)
        Me.tsiSettingsToolStripMenuItem.Text = "Settings..."
        '
        'tsiExitToolStripMenuItem
        '
        Me.tsiExitToolStripMenuItem.Name = "tsiExitToolStripMenuItem"
        Me.tsiExitToolStripMenuItem.Size = New System.Drawing.Size(154, 26)
        Me.tsiExitToolStripMenuItem.Text = "Exit"
        '
        'tsmiHelp
        '
        Me.tsmiHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiHelpWelcome, Me.tsmiTestException, Me.tsmiSendFeedback})
        Me.tsmiHelp.Name = "tsmiHelp"
        Me.tsmiHelp.Size = New System.Drawing.Size(55, 24)
        Me.tsmiHelp.Text = "Help"
        '
        'tsmiHelpWelcome
        '
        Me.tsmiHelpWelcome.Name = "tsmiHelpWelcome"
        Me.tsmiHelpWelcome.Size = New System.Drawing.Size(192, 26)
        Me.tsmiHelpWelcome.Text = "Welcome"
        '
        'tsmiTestException
        '
        Me.tsmiTestException.Name = "tsmiTestException"
        Me.tsmiTestException.Size = New System.Drawing.Size(192, 26)
        Me.tsmiTestException.Text = "Test Exception"
        Me.tsmiTestException.Visible = False
        '
        'tsmiSendFeedback
        '
        Me.tsmiSendFeedback.Name = "tsmiSendFeedback"
        Me.tsmiSendFeedback.Size = New System.Drawing.Size(192, 26)
        Me.tsmiSendFeedback.Text = "Send Feedback"
        Me.tsmiSendFeedback.Visible = False
        '
        'tsmOffline
        '
        Me.tsmOffline.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsiGoOnlineToolStripMenuItem})
        Me.tsmOffline.Name = "tsmOffline"
        Me.tsmOffline.Size = New System.Drawing.Size(68, 24)
        Me.tsmOffline.Text = "Offline"
        Me.tsmOffline.Visible = False
        '
        'tsiGoOnlineToolStripMenuItem
        '
        Me.tsiGoOnlineToolStripMenuItem.Name = "tsiGoOnlineToolStripMenuItem"
        Me.tsiGoOnlineToolStripMenuItem.Size = New System.Drawing.Size(158, 26)
        Me.tsiGoOnlineToolStripMenuItem.Text = "Go Online"
        '
        'tsmOnline
        '
        Me.tsmOnline.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiSendLLF, Me.tsmiSendErrorLog, Me.SendClientDataFolderToolStripMenuItem, Me.tsiCheckOfflineDataStatus})
        Me.tsmOnline.Name = "tsmOnline"
        Me.tsmOnline.Size = New System.Drawing.Size(66, 24)
        Me.tsmOnline.Text = "Online"
        Me.tsmOnline.Visible = False
        '
        'tsmiSendLLF
        '
        Me.tsmiSendLLF.Name = "tsmiSendLLF"
        Me.tsmiSendLLF.Size = New System.Drawing.Size(245, 26)
        Me.tsmiSendLLF.Text = "Send LLF File"
        '
        'tsmiSendErrorLog
        '
        Me.tsmiSendErrorLog.Name = "tsmiSendErrorLog"
        Me.tsmiSendErrorLog.Size = New System.Drawing.Size(245, 26)
        Me.tsmiSendErrorLog.Text = "Send ErrorLog File"
        '
        'SendClientDataFolderToolStripMenuItem
        '
        Me.SendClientDataFolderToolStripMenuItem.Name = "SendClientDataFolderToolStripMenuItem"
        Me.SendClientDataFolderToolStripMenuItem.Size = New System.Drawing.Size(245, 26)
        Me.SendClientDataFolderToolStripMenuItem.Text = "Send ClientData Folder"
        '
        'tsiCheckOfflineDataStatus
        '
        Me.tsiCheckOfflineDataStatus.Name = "tsiCheckOfflineDataStatus"
        Me.tsiCheckOfflineDataStatus.Size = New System.Drawing.Size(245, 26)
        Me.tsiCheckOfflineDataStatus.Text = "Update Offline Data"
        '
        'tsMain
        '
        Me.tsMain.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutService, Me.tsButMMUService, Me.tButQuickService, Me.tButFleetService, Me.tbutDebug, Me.tbutOpenWeb, Me.tbutChangeSolution, Me.tsbInvScan, Me.tbutDeviceManagement, Me.tsbTestReport, Me.tbutInventoryReceive, Me.tbutManualEventLog, Me.tbutServiceCamera, Me.tbutCalendar, Me.tbutLogout, Me.tbutLogin})
        Me.tsMain.Location = New System.Drawing.Point(0, 28)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(1540, 27)
        Me.tsMain.TabIndex = 2
        Me.tsMain.Text = "ToolStrip1"
        '
        'tbutService
        '
        Me.tbutService.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutService.Enabled = False
        Me.tbutService.Image = CType(resources.GetObject("tbutService.Image"), System.Drawing.Image)
        Me.tbutService.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutService.Name = "tbutService"
        Me.tbutService.Size = New System.Drawing.Size(60, 24)
        Me.tbutService.Text = "Service"
        '
        'tsButMMUService
        '
        Me.tsButMMUService.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsButMMUService.Enabled = False
        Me.tsButMMUService.Image = CType(resources.GetObject("tsButMMUService.Image"), System.Drawing.Image)
        Me.tsButMMUService.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsButMMUService.Name = "tsButMMUService"
        Me.tsButMMUService.Size = New System.Drawing.Size(100, 24)
        Me.tsButMMUService.Text = "MMU Service"
        Me.tsButMMUService.Visible = False
        '
        'tButQuickService
        '
        Me.tButQuickService.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tButQuickService.Image = CType(resources.GetObject("tButQuickService.Image"), System.Drawing.Image)
        Me.tButQuickService.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tButQuickService.Name = "tButQuickService"
        Me.tButQuickService.Size = New System.Drawing.Size(101, 24)
        Me.tButQuickService.Text = "Quick Service"
        '
        'tButFleetService
        '
        Me.tButFleetService.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tButFleetService.Image = CType(resources.GetObject("tButFleetService.Image"), System.Drawing.Image)
        Me.tButFleetService.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tButFleetService.Name = "tButFleetService"
        Me.tButFleetService.Size = New System.Drawing.Size(96, 24)
        Me.tButFleetService.Text = "Fleet Service"
        Me.tButFleetService.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'tbutDebug
        '
        Me.tbutDebug.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutDebug.Image = CType(resources.GetObject("tbutDebug.Image"), System.Drawing.Image)
        Me.tbutDebug.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutDebug.Name = "tbutDebug"
        Me.tbutDebug.Size = New System.Drawing.Size(58, 24)
        Me.tbutDebug.Text = "Debug"
        Me.tbutDebug.Visible = False
        '
        'tbutOpenWeb
        '
        Me.tbutOpenWeb.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutOpenWeb.Image = CType(resources.GetObject("tbutOpenWeb.Image"), System.Drawing.Image)
        Me.tbutOpenWeb.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutOpenWeb.Name = "tbutOpenWeb"
        Me.tbutOpenWeb.Size = New System.Drawing.Size(106, 24)
        Me.tbutOpenWeb.Text = "Open Website"
        Me.tbutOpenWeb.Visible = False
        '
        'tbutChangeSolution
        '
        Me.tbutChangeSolution.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutChangeSolution.Image = CType(resources.GetObject("tbutChangeSolution.Image"), System.Drawing.Image)
        Me.tbutChangeSolution.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutChangeSolution.Name = "tbutChangeSolution"
        Me.tbutChangeSolution.Size = New System.Drawing.Size(122, 24)
        Me.tbutChangeSolution.Text = "Change Solution"
        '
        'tsbInvScan
        '
        Me.tsbInvScan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbInvScan.Image = CType(resources.GetObject("tsbInvScan.Image"), System.Drawing.Image)
        Me.tsbInvScan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbInvScan.Name = "tsbInvScan"
        Me.tsbInvScan.Size = New System.Drawing.Size(109, 24)
        Me.tsbInvScan.Text = "Inventory Scan"
        Me.tsbInvScan.ToolTipText = "Inventory Scan"
        '
        'tbutDeviceManagement
        '
        Me.tbutDeviceManagement.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutDeviceManagement.Image = CType(resources.GetObject("tbutDeviceManagement.Image"), System.Drawing.Image)
        Me.tbutDeviceManagement.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutDeviceManagement.Name = "tbutDeviceManagement"
        Me.tbutDeviceManagement.Size = New System.Drawing.Size(150, 24)
        Me.tbutDeviceManagement.Text = "Device Management"
        Me.tbutDeviceManagement.Visible = False
        '
        'tsbTestReport
        '
        Me.tsbTestReport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbTestReport.Image = CType(resources.GetObject("tsbTestReport.Image"), System.Drawing.Image)
        Me.tsbTestReport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbTestReport.Name = "tsbTestReport"
        Me.tsbTestReport.Size = New System.Drawing.Size(88, 24)
        Me.tsbTestReport.Text = "Test Report"
        Me.tsbTestReport.Visible = False
        '
        'tbutInventoryReceive
        '
        Me.tbutInventoryReceive.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutInventoryReceive.Image = CType(resources.GetObject("tbutInventoryReceive.Image"), System.Drawing.Image)
        Me.tbutInventoryReceive.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutInventoryReceive.Name = "tbutInventoryReceive"
        Me.tbutInventoryReceive.Size = New System.Drawing.Size(129, 24)
        Me.tbutInventoryReceive.Text = "Inventory Receive"
        '
        'tbutManualEventLog
        '
        Me.tbutManualEventLog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutManualEventLog.Image = CType(resources.GetObject("tbutManualEventLog.Image"), System.Drawing.Image)
        Me.tbutManualEventLog.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutManualEventLog.Name = "tbutManualEventLog"
        Me.tbutManualEventLog.Size = New System.Drawing.Size(184, 24)
        Me.tbutManualEventLog.Text = "Manual Event Log Upload"
        Me.tbutManualEventLog.Visible = False
        '
        'tbutServiceCamera
        '
        Me.tbutServiceCamera.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutServiceCamera.Enabled = False
        Me.tbutServiceCamera.Image = CType(resources.GetObject("tbutServiceCamera.Image"), System.Drawing.Image)
        Me.tbutServiceCamera.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutServiceCamera.Name = "tbutServiceCamera"
        Me.tbutServiceCamera.Size = New System.Drawing.Size(115, 24)
        Me.tbutServiceCamera.Text = "Service Camera"
        Me.tbutServiceCamera.Visible = False
        '
        'tbutCalendar
        '
        Me.tbutCalendar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutCalendar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutCalendar.Name = "tbutCalendar"
        Me.tbutCalendar.Size = New System.Drawing.Size(72, 24)
        Me.tbutCalendar.Text = "Calendar"
        Me.tbutCalendar.Visible = False
        '
        'tbutLogout
        '
        Me.tbutLogout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutLogout.Image = CType(resources.GetObject("tbutLogout.Image"), System.Drawing.Image)
        Me.tbutLogout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutLogout.Name = "tbutLogout"
        Me.tbutLogout.Size = New System.Drawing.Size(60, 24)
        Me.tbutLogout.Text = "Logout"
        Me.tbutLogout.Visible = False
        '
        'tbutLogin
        '
        Me.tbutLogin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutLogin.Image = CType(resources.GetObject("tbutLogin.Image"), System.Drawing.Image)
        Me.tbutLogin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutLogin.Name = "tbutLogin"
        Me.tbutLogin.Size = New System.Drawing.Size(50, 24)
        Me.tbutLogin.Text = "Login"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pbMain, Me.tslUserName, Me.tslProcess, Me.tslFileTransfer, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 814)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(1540, 31)
        Me.StatusStrip1.TabIndex = 4
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'pbMain
        '
        Me.pbMain.Margin = New System.Windows.Forms.Padding(1, 3, 10, 3)
        Me.pbMain.Name = "pbMain"
        Me.pbMain.Size = New System.Drawing.Size(133, 25)
        Me.pbMain.Visible = False
        '
        'tslUserName
        '
        Me.tslUserName.AutoSize = False
        Me.tslUserName.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.tslUserName.BorderStyle = System.Windows.Forms.Border3DStyle.Etched
        Me.tslUserName.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tslUserName.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tslUserName.Name = "tslUserName"
        Me.tslUserName.Size = New System.Drawing.Size(500, 25)
        Me.tslUserName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tslProcess
        '
        Me.tslProcess.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tslProcess.Name = "tslProcess"
        Me.tslProcess.Size = New System.Drawing.Size(0, 25)
        Me.tslProcess.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tslFileTransfer
        '
        Me.tslFileTransfer.Name = "tslFileTransfer"
        Me.tslFileTransfer.Size = New System.Drawing.Size(0, 25)
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 25)
        '
        'cbxDeviceType
        '
        Me.cbxDeviceType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxDeviceType.FormattingEnabled = True
        Me.cbxDeviceType.Location = New System.Drawing.Point(1292, 28)
        Me.cbxDeviceType.Margin = New System.Windows.Forms.Padding(4)
        Me.cbxDeviceType.Name = "cbxDeviceType"
        Me.cbxDeviceType.Size = New System.Drawing.Size(235, 24)
        Me.cbxDeviceType.TabIndex = 6
        '
        'fMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1540, 845)
        Me.Controls.Add(Me.cbxDeviceType)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.msMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.msMain
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "fMain"
        Me.Text = "CydeZo Plus Client"
        Me.msMain.ResumeLayout(False)
        Me.msMain.PerformLayout()
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents msMain As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsiExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tbutChangeSolution As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbutService As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsiSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsiGoOnlineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tslUserName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tslProcess As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tslFileTransfer As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsmOnline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pbMain As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tbutDeviceManagement As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbTestReport As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmiSendLLF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiHelpWelcome As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutInventoryReceive As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbutManualEventLog As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbutServiceCamera As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmiSendErrorLog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendClientDataFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsiCheckOfflineDataStatus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutLogout As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbutLogin As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbutCalendar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmiTestException As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiSendFeedback As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cbxDeviceType As System.Windows.Forms.ComboBox
    Friend WithEvents tsButMMUService As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmOffline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tButQuickService As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbInvScan As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbutDebug As System.Windows.Forms.ToolStripButton
    Friend WithEvents tButFleetService As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tbutOpenWeb As System.Windows.Forms.ToolStripButton


End Class
