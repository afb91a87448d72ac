Partial Class fDebug
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fDebug))
        Me.grpDeviceMsg = New System.Windows.Forms.GroupBox()
        Me.lblCurrentBlows = New System.Windows.Forms.Label()
        Me.lblCurrentBlowsLabel = New System.Windows.Forms.Label()
        Me.lblLogCount = New System.Windows.Forms.Label()
        Me.lblTimeTillBlow = New System.Windows.Forms.Label()
        Me.lblCountDown = New System.Windows.Forms.Label()
        Me.txtDeviceMessage = New System.Windows.Forms.TextBox()
        Me.grpClientInformation = New System.Windows.Forms.GroupBox()
        Me.chkForcedRecall = New System.Windows.Forms.CheckBox()
        Me.grpPAM = New System.Windows.Forms.GroupBox()
        Me.txtCellAppVersion = New System.Windows.Forms.TextBox()
        Me.chkConnected = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtCameraFW = New System.Windows.Forms.TextBox()
        Me.txtRelayFW = New System.Windows.Forms.TextBox()
        Me.txtHSFW = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtLastCalibration = New System.Windows.Forms.TextBox()
        Me.txtClientID = New System.Windows.Forms.TextBox()
        Me.txtNSD = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.butConnect = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtSerials = New System.Windows.Forms.TextBox()
        Me.grpDebugging = New System.Windows.Forms.GroupBox()
        Me.butExitDebug = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tbutDebug = New System.Windows.Forms.ToolStripDropDownButton()
        Me.DiagnosticToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FC250ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionSimulatorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RebuildEventlogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnableDLLDebuggingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SwitchEngineRunTypeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetRecallFlagToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetClientIDInDeviceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetVehicleIDInDeviceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewFlexFieldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDebugCalibration = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiDebugCalibration_Calibrate = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiDebugCalibration_UpdateBottle = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintVerboseCalibrationStateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDebugSelfTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDebugIgnitionRelay = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDebugHornRelay = New System.Windows.Forms.ToolStripMenuItem()
        Me.LightsRelayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDebugIgnitionSwitch = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDebugTachometer = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDebugAlternator = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDebugCarBattery = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDebugOverrideSwitch = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDebugDisplay = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDebugSpeaker = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDebugPump = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDebugBackupBattery = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDebugFlow = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutChangeIgnitionSwitchMode = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutChangeAlternatorSwitchMode = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpecialToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpecialAutoModesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutUnOverride = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDDPService = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutFix710 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbutWarmupTimes = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutRestrictedDriveTimes = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbutCheckIgnitionHookup = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutUpdateFirmware = New System.Windows.Forms.ToolStripMenuItem()
        Me.SyncDeviceClockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnitInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutSerialNumber = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutServiceProvider = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutClientInformation = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutCleanDevice = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDownloadDates = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutEnterSleepMode = New System.Windows.Forms.ToolStripMenuItem()
        Me.CameraDiagnosticsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDetectCamera = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutCameraLEDTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutCameraSelfTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutCaptureClientImage = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutUploadClientImage = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutCameraDisplaySettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutCameraUpdateSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.DryGasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDetectDryGas = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutPurgeSystem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutL250 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.UploadDefaultOptionFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForceHandsetFirmwareUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForceRelayFirmwareUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForceCameraFirmwareUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutEventlog = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tbutOpenEventlog = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDownloadEventlog = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutOption = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tbutUploadOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDownloadOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutCableTest = New System.Windows.Forms.ToolStripButton()
        Me.tbutCommandWindow = New System.Windows.Forms.ToolStripButton()
        Me.tbutPAM = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tbutDisplayInformation = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutPAMOptionsTransfer = New System.Windows.Forms.ToolStripMenuItem()
        Me.grpConnection = New System.Windows.Forms.GroupBox()
        Me.butDisconnect = New System.Windows.Forms.Button()
        Me.txtSamplerFW = New System.Windows.Forms.TextBox()
        Me.lblSamplerFWVersion = New System.Windows.Forms.Label()
        Me.txtControllerFW = New System.Windows.Forms.TextBox()
        Me.lblControllerFWVersion = New System.Windows.Forms.Label()
        Me.grpDeviceMsg.SuspendLayout()
        Me.grpClientInformation.SuspendLayout()
        Me.grpPAM.SuspendLayout()
        Me.grpDebugging.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.grpConnection.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDeviceMsg
        '
        Me.grpDeviceMsg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpDeviceMsg.Controls.Add(Me.lblCurrentBlows)
        Me.grpDeviceMsg.Controls.Add(Me.lblCurrentBlowsLabel)
        Me.grpDeviceMsg.Controls.Add(Me.lblLogCount)
        Me.grpDeviceMsg.Controls.Add(Me.lblTimeTillBlow)
        Me.grpDeviceMsg.Controls.Add(Me.lblCountDown)
        Me.grpDeviceMsg.Controls.Add(Me.txtDeviceMessage)
        Me.grpDeviceMsg.Location = New System.Drawing.Point(688, 10)
        Me.grpDeviceMsg.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpDeviceMsg.Name = "grpDeviceMsg"
        Me.grpDeviceMsg.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpDeviceMsg.Size = New System.Drawing.Size(743, 724)
        Me.grpDeviceMsg.TabIndex = 13
        Me.grpDeviceMsg.TabStop = False
        Me.grpDeviceMsg.Text = "Device Messages"
        '
        'lblCurrentBlows
        '
        Me.lblCurrentBlows.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCurrentBlows.AutoSize = True
        Me.lblCurrentBlows.Location = New System.Drawing.Point(408, 678)
        Me.lblCurrentBlows.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCurrentBlows.Name = "lblCurrentBlows"
        Me.lblCurrentBlows.Size = New System.Drawing.Size(16, 17)
        Me.lblCurrentBlows.TabIndex = 14
        Me.lblCurrentBlows.Text = "0"
        '
        'lblCurrentBlowsLabel
        '
        Me.lblCurrentBlowsLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCurrentBlowsLabel.AutoSize = True
        Me.lblCurrentBlowsLabel.Location = New System.Drawing.Point(243, 678)
        Me.lblCurrentBlowsLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCurrentBlowsLabel.Name = "lblCurrentBlowsLabel"
        Me.lblCurrentBlowsLabel.Size = New System.Drawing.Size(170, 17)
        Me.lblCurrentBlowsLabel.TabIndex = 13
        Me.lblCurrentBlowsLabel.Text = "Blows on current solution:"
        '
        'lblLogCount
        '
        Me.lblLogCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblLogCount.AutoSize = True
        Me.lblLogCount.Location = New System.Drawing.Point(35, 699)
        Me.lblLogCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLogCount.Name = "lblLogCount"
        Me.lblLogCount.Size = New System.Drawing.Size(0, 17)
        Me.lblLogCount.TabIndex = 12
        '
        'lblTimeTillBlow
        '
        Me.lblTimeTillBlow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTimeTillBlow.AutoSize = True
        Me.lblTimeTillBlow.Location = New System.Drawing.Point(35, 678)
        Me.lblTimeTillBlow.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTimeTillBlow.Name = "lblTimeTillBlow"
        Me.lblTimeTillBlow.Size = New System.Drawing.Size(105, 17)
        Me.lblTimeTillBlow.TabIndex = 11
        Me.lblTimeTillBlow.Text = "Time until blow:"
        '
        'lblCountDown
        '
        Me.lblCountDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCountDown.AutoSize = True
        Me.lblCountDown.Location = New System.Drawing.Point(137, 678)
        Me.lblCountDown.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCountDown.Name = "lblCountDown"
        Me.lblCountDown.Size = New System.Drawing.Size(39, 17)
        Me.lblCountDown.TabIndex = 10
        Me.lblCountDown.Text = "timer"
        '
        'txtDeviceMessage
        '
        Me.txtDeviceMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDeviceMessage.Location = New System.Drawing.Point(21, 25)
        Me.txtDeviceMessage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtDeviceMessage.Multiline = True
        Me.txtDeviceMessage.Name = "txtDeviceMessage"
        Me.txtDeviceMessage.ReadOnly = True
        Me.txtDeviceMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDeviceMessage.Size = New System.Drawing.Size(700, 651)
        Me.txtDeviceMessage.TabIndex = 9
        '
        'grpClientInformation
        '
        Me.grpClientInformation.Controls.Add(Me.txtControllerFW)
        Me.grpClientInformation.Controls.Add(Me.lblControllerFWVersion)
        Me.grpClientInformation.Controls.Add(Me.txtSamplerFW)
        Me.grpClientInformation.Controls.Add(Me.lblSamplerFWVersion)
        Me.grpClientInformation.Controls.Add(Me.chkForcedRecall)
        Me.grpClientInformation.Controls.Add(Me.grpPAM)
        Me.grpClientInformation.Controls.Add(Me.txtCameraFW)
        Me.grpClientInformation.Controls.Add(Me.txtRelayFW)
        Me.grpClientInformation.Controls.Add(Me.txtHSFW)
        Me.grpClientInformation.Controls.Add(Me.Label8)
        Me.grpClientInformation.Controls.Add(Me.Label7)
        Me.grpClientInformation.Controls.Add(Me.Label6)
        Me.grpClientInformation.Controls.Add(Me.txtLastCalibration)
        Me.grpClientInformation.Controls.Add(Me.txtClientID)
        Me.grpClientInformation.Controls.Add(Me.txtNSD)
        Me.grpClientInformation.Controls.Add(Me.Label3)
        Me.grpClientInformation.Controls.Add(Me.Label2)
        Me.grpClientInformation.Controls.Add(Me.Label1)
        Me.grpClientInformation.Location = New System.Drawing.Point(16, 114)
        Me.grpClientInformation.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpClientInformation.Name = "grpClientInformation"
        Me.grpClientInformation.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpClientInformation.Size = New System.Drawing.Size(664, 264)
        Me.grpClientInformation.TabIndex = 14
        Me.grpClientInformation.TabStop = False
        Me.grpClientInformation.Text = "Client Information"
        '
        'chkForcedRecall
        '
        Me.chkForcedRecall.AutoCheck = False
        Me.chkForcedRecall.AutoSize = True
        Me.chkForcedRecall.Location = New System.Drawing.Point(13, 127)
        Me.chkForcedRecall.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkForcedRecall.Name = "chkForcedRecall"
        Me.chkForcedRecall.Size = New System.Drawing.Size(117, 21)
        Me.chkForcedRecall.TabIndex = 18
        Me.chkForcedRecall.Text = "Forced Recall"
        Me.chkForcedRecall.UseVisualStyleBackColor = True
        '
        'grpPAM
        '
        Me.grpPAM.Controls.Add(Me.txtCellAppVersion)
        Me.grpPAM.Controls.Add(Me.chkConnected)
        Me.grpPAM.Controls.Add(Me.Label9)
        Me.grpPAM.Location = New System.Drawing.Point(353, 169)
        Me.grpPAM.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpPAM.Name = "grpPAM"
        Me.grpPAM.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpPAM.Size = New System.Drawing.Size(300, 86)
        Me.grpPAM.TabIndex = 17
        Me.grpPAM.TabStop = False
        Me.grpPAM.Text = "PAMv2"
        '
        'txtCellAppVersion
        '
        Me.txtCellAppVersion.Location = New System.Drawing.Point(159, 52)
        Me.txtCellAppVersion.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtCellAppVersion.Name = "txtCellAppVersion"
        Me.txtCellAppVersion.ReadOnly = True
        Me.txtCellAppVersion.Size = New System.Drawing.Size(132, 22)
        Me.txtCellAppVersion.TabIndex = 20
        '
        'chkConnected
        '
        Me.chkConnected.AutoCheck = False
        Me.chkConnected.AutoSize = True
        Me.chkConnected.Location = New System.Drawing.Point(11, 28)
        Me.chkConnected.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkConnected.Name = "chkConnected"
        Me.chkConnected.Size = New System.Drawing.Size(151, 21)
        Me.chkConnected.TabIndex = 19
        Me.chkConnected.Text = "Connected to App?"
        Me.chkConnected.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 60)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(116, 17)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Cell App Version:"
        '
        'txtCameraFW
        '
        Me.txtCameraFW.Location = New System.Drawing.Point(521, 82)
        Me.txtCameraFW.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtCameraFW.Name = "txtCameraFW"
        Me.txtCameraFW.ReadOnly = True
        Me.txtCameraFW.Size = New System.Drawing.Size(132, 22)
        Me.txtCameraFW.TabIndex = 16
        '
        'txtRelayFW
        '
        Me.txtRelayFW.Location = New System.Drawing.Point(521, 52)
        Me.txtRelayFW.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtRelayFW.Name = "txtRelayFW"
        Me.txtRelayFW.ReadOnly = True
        Me.txtRelayFW.Size = New System.Drawing.Size(132, 22)
        Me.txtRelayFW.TabIndex = 15
        '
        'txtHSFW
        '
        Me.txtHSFW.Location = New System.Drawing.Point(521, 26)
        Me.txtHSFW.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtHSFW.Name = "txtHSFW"
        Me.txtHSFW.ReadOnly = True
        Me.txtHSFW.Size = New System.Drawing.Size(132, 22)
        Me.txtHSFW.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(375, 85)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(138, 17)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Camera FW Version:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(388, 55)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(125, 17)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Relay FW Version:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(369, 27)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(142, 17)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Handset FW Version:"
        '
        'txtLastCalibration
        '
        Me.txtLastCalibration.Location = New System.Drawing.Point(183, 85)
        Me.txtLastCalibration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtLastCalibration.Name = "txtLastCalibration"
        Me.txtLastCalibration.ReadOnly = True
        Me.txtLastCalibration.Size = New System.Drawing.Size(132, 22)
        Me.txtLastCalibration.TabIndex = 6
        '
        'txtClientID
        '
        Me.txtClientID.Location = New System.Drawing.Point(183, 55)
        Me.txtClientID.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtClientID.Name = "txtClientID"
        Me.txtClientID.ReadOnly = True
        Me.txtClientID.Size = New System.Drawing.Size(132, 22)
        Me.txtClientID.TabIndex = 5
        '
        'txtNSD
        '
        Me.txtNSD.Location = New System.Drawing.Point(183, 27)
        Me.txtNSD.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtNSD.Name = "txtNSD"
        Me.txtNSD.ReadOnly = True
        Me.txtNSD.Size = New System.Drawing.Size(132, 22)
        Me.txtNSD.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 90)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(144, 17)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Last Calibration Date:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 58)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(122, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "ClientID In Device:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 30)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(129, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Next Service Date: "
        '
        'butConnect
        '
        Me.butConnect.Location = New System.Drawing.Point(8, 23)
        Me.butConnect.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.butConnect.Name = "butConnect"
        Me.butConnect.Size = New System.Drawing.Size(179, 26)
        Me.butConnect.TabIndex = 15
        Me.butConnect.Text = "Connect to Device"
        Me.butConnect.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(308, 33)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(127, 17)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Connected Serials:"
        '
        'txtSerials
        '
        Me.txtSerials.Location = New System.Drawing.Point(444, 16)
        Me.txtSerials.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtSerials.Multiline = True
        Me.txtSerials.Name = "txtSerials"
        Me.txtSerials.ReadOnly = True
        Me.txtSerials.Size = New System.Drawing.Size(184, 72)
        Me.txtSerials.TabIndex = 17
        '
        'grpDebugging
        '
        Me.grpDebugging.Controls.Add(Me.butExitDebug)
        Me.grpDebugging.Controls.Add(Me.ToolStrip1)
        Me.grpDebugging.Location = New System.Drawing.Point(16, 386)
        Me.grpDebugging.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpDebugging.Name = "grpDebugging"
        Me.grpDebugging.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpDebugging.Size = New System.Drawing.Size(664, 348)
        Me.grpDebugging.TabIndex = 18
        Me.grpDebugging.TabStop = False
        Me.grpDebugging.Text = "Debugging"
        '
        'butExitDebug
        '
        Me.butExitDebug.Location = New System.Drawing.Point(535, 347)
        Me.butExitDebug.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.butExitDebug.Name = "butExitDebug"
        Me.butExitDebug.Size = New System.Drawing.Size(100, 28)
        Me.butExitDebug.TabIndex = 15
        Me.butExitDebug.Text = "Exit Debug"
        Me.butExitDebug.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutDebug, Me.tbutL250, Me.tbutEventlog, Me.tbutOption, Me.tbutCableTest, Me.tbutCommandWindow, Me.tbutPAM})
        Me.ToolStrip1.Location = New System.Drawing.Point(4, 19)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(656, 27)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tbutDebug
        '
        Me.tbutDebug.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutDebug.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DiagnosticToolStripMenuItem, Me.SpecialToolStripMenuItem, Me.UnitInformationToolStripMenuItem, Me.tbutCleanDevice, Me.tbutDownloadDates, Me.tbutEnterSleepMode, Me.CameraDiagnosticsToolStripMenuItem, Me.DryGasToolStripMenuItem})
        Me.tbutDebug.Image = CType(resources.GetObject("tbutDebug.Image"), System.Drawing.Image)
        Me.tbutDebug.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutDebug.Name = "tbutDebug"
        Me.tbutDebug.Size = New System.Drawing.Size(68, 24)
        Me.tbutDebug.Text = "Debug"
        '
        'DiagnosticToolStripMenuItem
        '
        Me.DiagnosticToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FC250ToolStripMenuItem, Me.tbutDebugCalibration, Me.tbutDebugSelfTest, Me.tbutDebugIgnitionRelay, Me.tbutDebugHornRelay, Me.LightsRelayToolStripMenuItem, Me.tbutDebugIgnitionSwitch, Me.tbutDebugTachometer, Me.tbutDebugAlternator, Me.tbutDebugCarBattery, Me.tbutDebugOverrideSwitch, Me.tbutDebugDisplay, Me.tbutDebugSpeaker, Me.tbutDebugPump, Me.tbutDebugBackupBattery, Me.tbutDebugFlow, Me.tbutChangeIgnitionSwitchMode, Me.tbutChangeAlternatorSwitchMode})
        Me.DiagnosticToolStripMenuItem.Name = "DiagnosticToolStripMenuItem"
        Me.DiagnosticToolStripMenuItem.Size = New System.Drawing.Size(210, 26)
        Me.DiagnosticToolStripMenuItem.Text = "Diagnostics"
        '
        'FC250ToolStripMenuItem
        '
        Me.FC250ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionSimulatorToolStripMenuItem, Me.RebuildEventlogToolStripMenuItem, Me.EnableDLLDebuggingToolStripMenuItem, Me.SwitchEngineRunTypeToolStripMenuItem, Me.ResetRecallFlagToolStripMenuItem, Me.SetClientIDInDeviceToolStripMenuItem, Me.SetVehicleIDInDeviceToolStripMenuItem, Me.ViewFlexFieldToolStripMenuItem})
        Me.FC250ToolStripMenuItem.Name = "FC250ToolStripMenuItem"
        Me.FC250ToolStripMenuItem.Size = New System.Drawing.Size(303, 26)
        Me.FC250ToolStripMenuItem.Text = "250"
        '
        'OptionSimulatorToolStripMenuItem
        '
        Me.OptionSimulatorToolStripMenuItem.Name = "OptionSimulatorToolStripMenuItem"
        Me.OptionSimulatorToolStripMenuItem.Size = New System.Drawing.Size(248, 26)
        Me.OptionSimulatorToolStripMenuItem.Text = "View Options"
        '
        'RebuildEventlogToolStripMenuItem
        '
        Me.RebuildEventlogToolStripMenuItem.Name = "RebuildEventlogToolStripMenuItem"
        Me.RebuildEventlogToolStripMenuItem.Size = New System.Drawing.Size(248, 26)
        Me.RebuildEventlogToolStripMenuItem.Text = "Rebuild Eventlog"
        '
        'EnableDLLDebuggingToolStripMenuItem
        '
        Me.EnableDLLDebuggingToolStripMenuItem.Name = "EnableDLLDebuggingToolStripMenuItem"
        Me.EnableDLLDebuggingToolStripMenuItem.Size = New System.Drawing.Size(248, 26)
        Me.EnableDLLDebuggingToolStripMenuItem.Text = "Enable DLL Debugging"
        '
        'SwitchEngineRunTypeToolStripMenuItem
        '
        Me.SwitchEngineRunTypeToolStripMenuItem.Name = "SwitchEngineRunTypeToolStripMenuItem"
        Me.SwitchEngineRunTypeToolStripMenuItem.Size = New System.Drawing.Size(248, 26)
        Me.SwitchEngineRunTypeToolStripMenuItem.Text = "Switch Engine Run Type"
        '
        'ResetRecallFlagToolStripMenuItem
        '
        Me.ResetRecallFlagToolStripMenuItem.Name = "ResetRecallFlagToolStripMenuItem"
        Me.ResetRecallFlagToolStripMenuItem.Size = New System.Drawing.Size(248, 26)
        Me.ResetRecallFlagToolStripMenuItem.Text = "ResetRecallFlag"
        '
        'SetClientIDInDeviceToolStripMenuItem
        '
        Me.SetClientIDInDeviceToolStripMenuItem.Name = "SetClientIDInDeviceToolStripMenuItem"
        Me.SetClientIDInDeviceToolStripMenuItem.Size = New System.Drawing.Size(248, 26)
        Me.SetClientIDInDeviceToolStripMenuItem.Text = "Set ClientID in device"
        '
        'SetVehicleIDInDeviceToolStripMenuItem
        '
        Me.SetVehicleIDInDeviceToolStripMenuItem.Name = "SetVehicleIDInDeviceToolStripMenuItem"
        Me.SetVehicleIDInDeviceToolStripMenuItem.Size = New System.Drawing.Size(248, 26)
        Me.SetVehicleIDInDeviceToolStripMenuItem.Text = "Set VehicleID in device"
        '
        'ViewFlexFieldToolStripMenuItem
        '
        Me.ViewFlexFieldToolStripMenuItem.Name = "ViewFlexFieldToolStripMenuItem"
        Me.ViewFlexFieldToolStripMenuItem.Size = New System.Drawing.Size(248, 26)
        Me.ViewFlexFieldToolStripMenuItem.Text = "View Flex Field"
        '
        'tbutDebugCalibration
        '
        Me.tbutDebugCalibration.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiDebugCalibration_Calibrate, Me.tsmiDebugCalibration_UpdateBottle, Me.PrintVerboseCalibrationStateToolStripMenuItem})
        Me.tbutDebugCalibration.Name = "tbutDebugCalibration"
        Me.tbutDebugCalibration.Size = New System.Drawing.Size(303, 26)
        Me.tbutDebugCalibration.Text = "&Calibration"
        '
        'tsmiDebugCalibration_Calibrate
        '
        Me.tsmiDebugCalibration_Calibrate.Name = "tsmiDebugCalibration_Calibrate"
        Me.tsmiDebugCalibration_Calibrate.Size = New System.Drawing.Size(294, 26)
        Me.tsmiDebugCalibration_Calibrate.Text = "&Calibrate"
        '
        'tsmiDebugCalibration_UpdateBottle
        '
        Me.tsmiDebugCalibration_UpdateBottle.Name = "tsmiDebugCalibration_UpdateBottle"
        Me.tsmiDebugCalibration_UpdateBottle.Size = New System.Drawing.Size(294, 26)
        Me.tsmiDebugCalibration_UpdateBottle.Text = "&Update Bottle Info."
        '
        'PrintVerboseCalibrationStateToolStripMenuItem
        '
        Me.PrintVerboseCalibrationStateToolStripMenuItem.Name = "PrintVerboseCalibrationStateToolStripMenuItem"
        Me.PrintVerboseCalibrationStateToolStripMenuItem.Size = New System.Drawing.Size(294, 26)
        Me.PrintVerboseCalibrationStateToolStripMenuItem.Text = "Print Verbose Calibration State"
        '
        'tbutDebugSelfTest
        '
        Me.tbutDebugSelfTest.Name = "tbutDebugSelfTest"
        Me.tbutDebugSelfTest.Size = New System.Drawing.Size(303, 26)
        Me.tbutDebugSelfTest.Text = "Self Test"
        '
        'tbutDebugIgnitionRelay
        '
        Me.tbutDebugIgnitionRelay.Name = "tbutDebugIgnitionRelay"
        Me.tbutDebugIgnitionRelay.Size = New System.Drawing.Size(303, 26)
        Me.tbutDebugIgnitionRelay.Text = "Ignition Relay"
        '
        'tbutDebugHornRelay
        '
        Me.tbutDebugHornRelay.Name = "tbutDebugHornRelay"
        Me.tbutDebugHornRelay.Size = New System.Drawing.Size(303, 26)
        Me.tbutDebugHornRelay.Text = "Horn Relay"
        '
        'LightsRelayToolStripMenuItem
        '
        Me.LightsRelayToolStripMenuItem.Name = "LightsRelayToolStripMenuItem"
        Me.LightsRelayToolStripMenuItem.Size = New System.Drawing.Size(303, 26)
        Me.LightsRelayToolStripMenuItem.Text = "Lights Relay"
        '
        'tbutDebugIgnitionSwitch
        '
        Me.tbutDebugIgnitionSwitch.Name = "tbutDebugIgnitionSwitch"
        Me.tbutDebugIgnitionSwitch.Size = New System.Drawing.Size(303, 26)
        Me.tbutDebugIgnitionSwitch.Text = "Ignition Switch"
        '
        'tbutDebugTachometer
        '
        Me.tbutDebugTachometer.Name = "tbutDebugTachometer"
        Me.tbutDebugTachometer.Size = New System.Drawing.Size(303, 26)
        Me.tbutDebugTachometer.Text = "Tachometer"
        '
        'tbutDebugAlternator
        '
        Me.tbutDebugAlternator.Name = "tbutDebugAlternator"
        Me.tbutDebugAlternator.Size = New System.Drawing.Size(303, 26)
        Me.tbutDebugAlternator.Text = "Alternator"
        '
        'tbutDebugCarBattery
        '
        Me.tbutDebugCarBattery.Name = "tbutDebugCarBattery"
        Me.tbutDebugCarBattery.Size = New System.Drawing.Size(303, 26)
        Me.tbutDebugCarBattery.Text = "Car Battery"
        '
        'tbutDebugOverrideSwitch
        '
        Me.tbutDebugOverrideSwitch.Name = "tbutDebugOverrideSwitch"
        Me.tbutDebugOverrideSwitch.Size = New System.Drawing.Size(303, 26)
        Me.tbutDebugOverrideSwitch.Text = "Override Switch"
        '
        'tbutDebugDisplay
        '
        Me.tbutDebugDisplay.Name = "tbutDebugDisplay"
        Me.tbutDebugDisplay.Size = New System.Drawing.Size(303, 26)
        Me.tbutDebugDisplay.Text = "Display"
        '
        'tbutDebugSpeaker
        '
        Me.tbutDebugSpeaker.Name = "tbutDebugSpeaker"
        Me.tbutDebugSpeaker.Size = New System.Drawing.Size(303, 26)
        Me.tbutDebugSpeaker.Text = "Speaker"
        '
        'tbutDebugPump
        '
        Me.tbutDebugPump.Name = "tbutDebugPump"
        Me.tbutDebugPump.Size = New System.Drawing.Size(303, 26)
        Me.tbutDebugPump.Text = "Pump"
        '
        'tbutDebugBackupBattery
        '
        Me.tbutDebugBackupBattery.Name = "tbutDebugBackupBattery"
        Me.tbutDebugBackupBattery.Size = New System.Drawing.Size(303, 26)
        Me.tbutDebugBackupBattery.Text = "Backup Battery"
        '
        'tbutDebugFlow
        '
        Me.tbutDebugFlow.Name = "tbutDebugFlow"
        Me.tbutDebugFlow.Size = New System.Drawing.Size(303, 26)
        Me.tbutDebugFlow.Text = "Flow"
        '
        'tbutChangeIgnitionSwitchMode
        '
        Me.tbutChangeIgnitionSwitchMode.Name = "tbutChangeIgnitionSwitchMode"
        Me.tbutChangeIgnitionSwitchMode.Size = New System.Drawing.Size(303, 26)
        Me.tbutChangeIgnitionSwitchMode.Text = "Change Ignition Switch Mode"
        '
        'tbutChangeAlternatorSwitchMode
        '
        Me.tbutChangeAlternatorSwitchMode.Name = "tbutChangeAlternatorSwitchMode"
        Me.tbutChangeAlternatorSwitchMode.Size = New System.Drawing.Size(303, 26)
        Me.tbutChangeAlternatorSwitchMode.Text = "Change Alternator Switch Mode"
        '
        'SpecialToolStripMenuItem
        '
        Me.SpecialToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SpecialAutoModesToolStripMenuItem, Me.ToolStripSeparator3, Me.tbutWarmupTimes, Me.tbutRestrictedDriveTimes, Me.ToolStripSeparator4, Me.tbutCheckIgnitionHookup, Me.tbutUpdateFirmware, Me.SyncDeviceClockToolStripMenuItem})
        Me.SpecialToolStripMenuItem.Name = "SpecialToolStripMenuItem"
        Me.SpecialToolStripMenuItem.Size = New System.Drawing.Size(210, 26)
        Me.SpecialToolStripMenuItem.Text = "Special"
        '
        'SpecialAutoModesToolStripMenuItem
        '
        Me.SpecialAutoModesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutUnOverride, Me.tbutDDPService, Me.tbutFix710})
        Me.SpecialAutoModesToolStripMenuItem.Name = "SpecialAutoModesToolStripMenuItem"
        Me.SpecialAutoModesToolStripMenuItem.Size = New System.Drawing.Size(253, 26)
        Me.SpecialAutoModesToolStripMenuItem.Text = "Special Auto Modes"
        '
        'tbutUnOverride
        '
        Me.tbutUnOverride.Name = "tbutUnOverride"
        Me.tbutUnOverride.Size = New System.Drawing.Size(189, 26)
        Me.tbutUnOverride.Text = "Un-Override"
        '
        'tbutDDPService
        '
        Me.tbutDDPService.Name = "tbutDDPService"
        Me.tbutDDPService.Size = New System.Drawing.Size(189, 26)
        Me.tbutDDPService.Text = "DDP Service"
        '
        'tbutFix710
        '
        Me.tbutFix710.Name = "tbutFix710"
        Me.tbutFix710.Size = New System.Drawing.Size(189, 26)
        Me.tbutFix710.Text = "Fix FC100 v710"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(250, 6)
        '
        'tbutWarmupTimes
        '
        Me.tbutWarmupTimes.Name = "tbutWarmupTimes"
        Me.tbutWarmupTimes.Size = New System.Drawing.Size(253, 26)
        Me.tbutWarmupTimes.Text = "Warm-up Times"
        '
        'tbutRestrictedDriveTimes
        '
        Me.tbutRestrictedDriveTimes.Name = "tbutRestrictedDriveTimes"
        Me.tbutRestrictedDriveTimes.Size = New System.Drawing.Size(253, 26)
        Me.tbutRestrictedDriveTimes.Text = "Restricted Driving Times"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(250, 6)
        '
        'tbutCheckIgnitionHookup
        '
        Me.tbutCheckIgnitionHookup.Name = "tbutCheckIgnitionHookup"
        Me.tbutCheckIgnitionHookup.Size = New System.Drawing.Size(253, 26)
        Me.tbutCheckIgnitionHookup.Text = "Check Ignition Hookup"
        '
        'tbutUpdateFirmware
        '
        Me.tbutUpdateFirmware.Name = "tbutUpdateFirmware"
        Me.tbutUpdateFirmware.Size = New System.Drawing.Size(253, 26)
        Me.tbutUpdateFirmware.Text = "Update Firmware"
        '
        'SyncDeviceClockToolStripMenuItem
        '
        Me.SyncDeviceClockToolStripMenuItem.Name = "SyncDeviceClockToolStripMenuItem"
        Me.SyncDeviceClockToolStripMenuItem.Size = New System.Drawing.Size(253, 26)
        Me.SyncDeviceClockToolStripMenuItem.Text = "Sync Device Clock"
        '
        'UnitInformationToolStripMenuItem
        '
        Me.UnitInformationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutVersion, Me.tbutTime, Me.tbutSerialNumber, Me.tbutServiceProvider, Me.tbutClientInformation})
        Me.UnitInformationToolStripMenuItem.Name = "UnitInformationToolStripMenuItem"
        Me.UnitInformationToolStripMenuItem.Size = New System.Drawing.Size(210, 26)
        Me.UnitInformationToolStripMenuItem.Text = "Unit Information"
        '
        'tbutVersion
        '
        Me.tbutVersion.Name = "tbutVersion"
        Me.tbutVersion.Size = New System.Drawing.Size(212, 26)
        Me.tbutVersion.Text = "Version"
        '
        'tbutTime
        '
        Me.tbutTime.Name = "tbutTime"
        Me.tbutTime.Size = New System.Drawing.Size(212, 26)
        Me.tbutTime.Text = "Time"
        '
        'tbutSerialNumber
        '
        Me.tbutSerialNumber.Name = "tbutSerialNumber"
        Me.tbutSerialNumber.Size = New System.Drawing.Size(212, 26)
        Me.tbutSerialNumber.Text = "Serial Number"
        '
        'tbutServiceProvider
        '
        Me.tbutServiceProvider.Name = "tbutServiceProvider"
        Me.tbutServiceProvider.Size = New System.Drawing.Size(212, 26)
        Me.tbutServiceProvider.Text = "Service Provider"
        Me.tbutServiceProvider.Visible = False
        '
        'tbutClientInformation
        '
        Me.tbutClientInformation.Name = "tbutClientInformation"
        Me.tbutClientInformation.Size = New System.Drawing.Size(212, 26)
        Me.tbutClientInformation.Text = "Client Information"
        Me.tbutClientInformation.Visible = False
        '
        'tbutCleanDevice
        '
        Me.tbutCleanDevice.Name = "tbutCleanDevice"
        Me.tbutCleanDevice.Size = New System.Drawing.Size(210, 26)
        Me.tbutCleanDevice.Text = "Clean Device"
        '
        'tbutDownloadDates
        '
        Me.tbutDownloadDates.Name = "tbutDownloadDates"
        Me.tbutDownloadDates.Size = New System.Drawing.Size(210, 26)
        Me.tbutDownloadDates.Text = "Download Dates"
        '
        'tbutEnterSleepMode
        '
        Me.tbutEnterSleepMode.Name = "tbutEnterSleepMode"
        Me.tbutEnterSleepMode.Size = New System.Drawing.Size(210, 26)
        Me.tbutEnterSleepMode.Text = "Enter Sleep Mode"
        '
        'CameraDiagnosticsToolStripMenuItem
        '
        Me.CameraDiagnosticsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutDetectCamera, Me.tbutCameraLEDTest, Me.tbutCameraSelfTest, Me.tbutCaptureClientImage, Me.tbutUploadClientImage, Me.tbutCameraDisplaySettings, Me.tbutCameraUpdateSettings})
        Me.CameraDiagnosticsToolStripMenuItem.Enabled = False
        Me.CameraDiagnosticsToolStripMenuItem.Name = "CameraDiagnosticsToolStripMenuItem"
        Me.CameraDiagnosticsToolStripMenuItem.Size = New System.Drawing.Size(210, 26)
        Me.CameraDiagnosticsToolStripMenuItem.Text = "Camera"
        '
        'tbutDetectCamera
        '
        Me.tbutDetectCamera.Name = "tbutDetectCamera"
        Me.tbutDetectCamera.Size = New System.Drawing.Size(232, 26)
        Me.tbutDetectCamera.Text = "Detect Camera"
        '
        'tbutCameraLEDTest
        '
        Me.tbutCameraLEDTest.Name = "tbutCameraLEDTest"
        Me.tbutCameraLEDTest.Size = New System.Drawing.Size(232, 26)
        Me.tbutCameraLEDTest.Text = "LED Test"
        '
        'tbutCameraSelfTest
        '
        Me.tbutCameraSelfTest.Name = "tbutCameraSelfTest"
        Me.tbutCameraSelfTest.Size = New System.Drawing.Size(232, 26)
        Me.tbutCameraSelfTest.Text = "Self Test"
        Me.tbutCameraSelfTest.Visible = False
        '
        'tbutCaptureClientImage
        '
        Me.tbutCaptureClientImage.Name = "tbutCaptureClientImage"
        Me.tbutCaptureClientImage.Size = New System.Drawing.Size(232, 26)
        Me.tbutCaptureClientImage.Text = "Capture Client Image"
        '
        'tbutUploadClientImage
        '
        Me.tbutUploadClientImage.Name = "tbutUploadClientImage"
        Me.tbutUploadClientImage.Size = New System.Drawing.Size(232, 26)
        Me.tbutUploadClientImage.Text = "Upload Client Image"
        '
        'tbutCameraDisplaySettings
        '
        Me.tbutCameraDisplaySettings.Name = "tbutCameraDisplaySettings"
        Me.tbutCameraDisplaySettings.Size = New System.Drawing.Size(232, 26)
        Me.tbutCameraDisplaySettings.Text = "Display Settings"
        '
        'tbutCameraUpdateSettings
        '
        Me.tbutCameraUpdateSettings.Name = "tbutCameraUpdateSettings"
        Me.tbutCameraUpdateSettings.Size = New System.Drawing.Size(232, 26)
        Me.tbutCameraUpdateSettings.Text = "Update Settings"
        '
        'DryGasToolStripMenuItem
        '
        Me.DryGasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutDetectDryGas, Me.tbutPurgeSystem})
        Me.DryGasToolStripMenuItem.Enabled = False
        Me.DryGasToolStripMenuItem.Name = "DryGasToolStripMenuItem"
        Me.DryGasToolStripMenuItem.Size = New System.Drawing.Size(210, 26)
        Me.DryGasToolStripMenuItem.Text = "Dry Gas"
        '
        'tbutDetectDryGas
        '
        Me.tbutDetectDryGas.Name = "tbutDetectDryGas"
        Me.tbutDetectDryGas.Size = New System.Drawing.Size(191, 26)
        Me.tbutDetectDryGas.Text = "Detect Dry Gas"
        '
        'tbutPurgeSystem
        '
        Me.tbutPurgeSystem.Name = "tbutPurgeSystem"
        Me.tbutPurgeSystem.Size = New System.Drawing.Size(191, 26)
        Me.tbutPurgeSystem.Text = "Purge System"
        '
        'tbutL250
        '
        Me.tbutL250.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutL250.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UploadDefaultOptionFileToolStripMenuItem, Me.ForceHandsetFirmwareUpdateToolStripMenuItem, Me.ForceRelayFirmwareUpdateToolStripMenuItem, Me.ForceCameraFirmwareUpdateToolStripMenuItem})
        Me.tbutL250.Image = CType(resources.GetObject("tbutL250.Image"), System.Drawing.Image)
        Me.tbutL250.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutL250.Name = "tbutL250"
        Me.tbutL250.Size = New System.Drawing.Size(76, 24)
        Me.tbutL250.Text = "Fix L250"
        Me.tbutL250.ToolTipText = "Attempt to fix an L250 device that does not connect."
        '
        'UploadDefaultOptionFileToolStripMenuItem
        '
        Me.UploadDefaultOptionFileToolStripMenuItem.Name = "UploadDefaultOptionFileToolStripMenuItem"
        Me.UploadDefaultOptionFileToolStripMenuItem.Size = New System.Drawing.Size(305, 26)
        Me.UploadDefaultOptionFileToolStripMenuItem.Text = "Upload Default Option File"
        '
        'ForceHandsetFirmwareUpdateToolStripMenuItem
        '
        Me.ForceHandsetFirmwareUpdateToolStripMenuItem.Name = "ForceHandsetFirmwareUpdateToolStripMenuItem"
        Me.ForceHandsetFirmwareUpdateToolStripMenuItem.Size = New System.Drawing.Size(305, 26)
        Me.ForceHandsetFirmwareUpdateToolStripMenuItem.Text = "Force Handset Firmware Update"
        '
        'ForceRelayFirmwareUpdateToolStripMenuItem
        '
        Me.ForceRelayFirmwareUpdateToolStripMenuItem.Name = "ForceRelayFirmwareUpdateToolStripMenuItem"
        Me.ForceRelayFirmwareUpdateToolStripMenuItem.Size = New System.Drawing.Size(305, 26)
        Me.ForceRelayFirmwareUpdateToolStripMenuItem.Text = "Force Relay Firmware Update"
        '
        'ForceCameraFirmwareUpdateToolStripMenuItem
        '
        Me.ForceCameraFirmwareUpdateToolStripMenuItem.Name = "ForceCameraFirmwareUpdateToolStripMenuItem"
        Me.ForceCameraFirmwareUpdateToolStripMenuItem.Size = New System.Drawing.Size(305, 26)
        Me.ForceCameraFirmwareUpdateToolStripMenuItem.Text = "Force Camera Firmware Update"
        '
        'tbutEventlog
        '
        Me.tbutEventlog.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutOpenEventlog, Me.tbutDownloadEventlog})
        Me.tbutEventlog.Name = "tbutEventlog"
        Me.tbutEventlog.Size = New System.Drawing.Size(81, 24)
        Me.tbutEventlog.Text = "Eventlog"
        '
        'tbutOpenEventlog
        '
        Me.tbutOpenEventlog.Name = "tbutOpenEventlog"
        Me.tbutOpenEventlog.Size = New System.Drawing.Size(248, 26)
        Me.tbutOpenEventlog.Text = "Open File"
        '
        'tbutDownloadEventlog
        '
        Me.tbutDownloadEventlog.Name = "tbutDownloadEventlog"
        Me.tbutDownloadEventlog.Size = New System.Drawing.Size(248, 26)
        Me.tbutDownloadEventlog.Text = "Download From Device"
        '
        'tbutOption
        '
        Me.tbutOption.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutOption.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutUploadOption, Me.tbutDownloadOptions})
        Me.tbutOption.Enabled = False
        Me.tbutOption.Image = CType(resources.GetObject("tbutOption.Image"), System.Drawing.Image)
        Me.tbutOption.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutOption.Name = "tbutOption"
        Me.tbutOption.Size = New System.Drawing.Size(75, 24)
        Me.tbutOption.Text = "Options"
        '
        'tbutUploadOption
        '
        Me.tbutUploadOption.Name = "tbutUploadOption"
        Me.tbutUploadOption.Size = New System.Drawing.Size(250, 26)
        Me.tbutUploadOption.Text = "Upload Default Options"
        '
        'tbutDownloadOptions
        '
        Me.tbutDownloadOptions.Name = "tbutDownloadOptions"
        Me.tbutDownloadOptions.Size = New System.Drawing.Size(250, 26)
        Me.tbutDownloadOptions.Text = "Download Options"
        '
        'tbutCableTest
        '
        Me.tbutCableTest.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutCableTest.Image = CType(resources.GetObject("tbutCableTest.Image"), System.Drawing.Image)
        Me.tbutCableTest.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutCableTest.Name = "tbutCableTest"
        Me.tbutCableTest.Size = New System.Drawing.Size(81, 24)
        Me.tbutCableTest.Text = "Cable Test"
        '
        'tbutCommandWindow
        '
        Me.tbutCommandWindow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutCommandWindow.Image = CType(resources.GetObject("tbutCommandWindow.Image"), System.Drawing.Image)
        Me.tbutCommandWindow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutCommandWindow.Name = "tbutCommandWindow"
        Me.tbutCommandWindow.Size = New System.Drawing.Size(141, 24)
        Me.tbutCommandWindow.Text = "Command Window"
        '
        'tbutPAM
        '
        Me.tbutPAM.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutPAM.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutDisplayInformation, Me.tbutPAMOptionsTransfer})
        Me.tbutPAM.Image = CType(resources.GetObject("tbutPAM.Image"), System.Drawing.Image)
        Me.tbutPAM.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutPAM.Name = "tbutPAM"
        Me.tbutPAM.Size = New System.Drawing.Size(53, 24)
        Me.tbutPAM.Text = "PAM"
        '
        'tbutDisplayInformation
        '
        Me.tbutDisplayInformation.Name = "tbutDisplayInformation"
        Me.tbutDisplayInformation.Size = New System.Drawing.Size(260, 26)
        Me.tbutDisplayInformation.Text = "Display Information"
        '
        'tbutPAMOptionsTransfer
        '
        Me.tbutPAMOptionsTransfer.Name = "tbutPAMOptionsTransfer"
        Me.tbutPAMOptionsTransfer.Size = New System.Drawing.Size(260, 26)
        Me.tbutPAMOptionsTransfer.Text = "Initialize Options Transfer"
        '
        'grpConnection
        '
        Me.grpConnection.Controls.Add(Me.butDisconnect)
        Me.grpConnection.Controls.Add(Me.Label5)
        Me.grpConnection.Controls.Add(Me.butConnect)
        Me.grpConnection.Controls.Add(Me.txtSerials)
        Me.grpConnection.Location = New System.Drawing.Point(16, 10)
        Me.grpConnection.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpConnection.Name = "grpConnection"
        Me.grpConnection.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpConnection.Size = New System.Drawing.Size(664, 102)
        Me.grpConnection.TabIndex = 19
        Me.grpConnection.TabStop = False
        Me.grpConnection.Text = "Connection"
        '
        'butDisconnect
        '
        Me.butDisconnect.Enabled = False
        Me.butDisconnect.Location = New System.Drawing.Point(8, 63)
        Me.butDisconnect.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.butDisconnect.Name = "butDisconnect"
        Me.butDisconnect.Size = New System.Drawing.Size(179, 26)
        Me.butDisconnect.TabIndex = 18
        Me.butDisconnect.Text = "Disconnect from Device"
        Me.butDisconnect.UseVisualStyleBackColor = True
        Me.butDisconnect.Visible = False
        '
        'txtSamplerFW
        '
        Me.txtSamplerFW.Location = New System.Drawing.Point(521, 111)
        Me.txtSamplerFW.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSamplerFW.Name = "txtSamplerFW"
        Me.txtSamplerFW.ReadOnly = True
        Me.txtSamplerFW.Size = New System.Drawing.Size(132, 22)
        Me.txtSamplerFW.TabIndex = 20
        '
        'lblSamplerFWVersion
        '
        Me.lblSamplerFWVersion.AutoSize = True
        Me.lblSamplerFWVersion.Location = New System.Drawing.Point(324, 114)
        Me.lblSamplerFWVersion.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSamplerFWVersion.Name = "lblSamplerFWVersion"
        Me.lblSamplerFWVersion.Size = New System.Drawing.Size(189, 17)
        Me.lblSamplerFWVersion.TabIndex = 19
        Me.lblSamplerFWVersion.Text = "PAMv3 Sampler FW Version:"
        '
        'txtControllerFW
        '
        Me.txtControllerFW.Location = New System.Drawing.Point(521, 140)
        Me.txtControllerFW.Margin = New System.Windows.Forms.Padding(4)
        Me.txtControllerFW.Name = "txtControllerFW"
        Me.txtControllerFW.ReadOnly = True
        Me.txtControllerFW.Size = New System.Drawing.Size(132, 22)
        Me.txtControllerFW.TabIndex = 22
        '
        'lblControllerFWVersion
        '
        Me.lblControllerFWVersion.AutoSize = True
        Me.lblControllerFWVersion.Location = New System.Drawing.Point(313, 143)
        Me.lblControllerFWVersion.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblControllerFWVersion.Name = "lblControllerFWVersion"
        Me.lblControllerFWVersion.Size = New System.Drawing.Size(198, 17)
        Me.lblControllerFWVersion.TabIndex = 21
        Me.lblControllerFWVersion.Text = "PAMv3 Controller FW Version:"
        '
        'fDebug
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1445, 748)
        Me.Controls.Add(Me.grpConnection)
        Me.Controls.Add(Me.grpDebugging)
        Me.Controls.Add(Me.grpClientInformation)
        Me.Controls.Add(Me.grpDeviceMsg)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MinimumSize = New System.Drawing.Size(1461, 782)
        Me.Name = "fDebug"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Debug"
        Me.grpDeviceMsg.ResumeLayout(False)
        Me.grpDeviceMsg.PerformLayout()
        Me.grpClientInformation.ResumeLayout(False)
        Me.grpClientInformation.PerformLayout()
        Me.grpPAM.ResumeLayout(False)
        Me.grpPAM.PerformLayout()
        Me.grpDebugging.ResumeLayout(False)
        Me.grpDebugging.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.grpConnection.ResumeLayout(False)
        Me.grpConnection.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
