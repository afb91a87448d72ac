Partial Class fServiceR
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fServiceR))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tbutConnect = New System.Windows.Forms.ToolStripButton()
        Me.tbutDisconnect = New System.Windows.Forms.ToolStripButton()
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
        Me.HybridRelayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnableHybridRelayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisableHybridRelayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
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
        Me.tButUpdateData = New System.Windows.Forms.ToolStripButton()
        Me.tbutL250 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.UploadDefaultOptionFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForceHandsetFirmwareUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForceRelayFirmwareUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForceCameraFirmwareUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutSelectClient = New System.Windows.Forms.ToolStripLabel()
        Me.tbutEventlog = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tbutOpenEventlog = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDownloadEventlog = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutNoCommSwapDeinstall = New System.Windows.Forms.ToolStripButton()
        Me.tbutOption = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tbutUploadOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutDownloadOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbutSolution = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbutTraining = New System.Windows.Forms.ToolStripButton()
        Me.tbutCableTest = New System.Windows.Forms.ToolStripButton()
        Me.tbutCommandWindow = New System.Windows.Forms.ToolStripButton()
        Me.butInstall = New System.Windows.Forms.Button()
        Me.butMonitor = New System.Windows.Forms.Button()
        Me.chkMonitorCalibration = New System.Windows.Forms.CheckBox()
        Me.grpGeneral = New System.Windows.Forms.GroupBox()
        Me.txtLastCalibrationDT = New System.Windows.Forms.Label()
        Me.lblLastCalibration = New System.Windows.Forms.Label()
        Me.txtPaidToDate = New System.Windows.Forms.Label()
        Me.txtEOPEligibleDate = New System.Windows.Forms.Label()
        Me.lblEOPEligibleDate = New System.Windows.Forms.Label()
        Me.lblPaidToDate = New System.Windows.Forms.Label()
        Me.txtNextServiceDt = New System.Windows.Forms.Label()
        Me.txtVehicle = New System.Windows.Forms.Label()
        Me.txtClientName = New System.Windows.Forms.Label()
        Me.lblVehicle = New System.Windows.Forms.Label()
        Me.lblClient = New System.Windows.Forms.Label()
        Me.lblNextDate = New System.Windows.Forms.Label()
        Me.grpComments = New System.Windows.Forms.GroupBox()
        Me.lblTechComments = New System.Windows.Forms.Label()
        Me.lblClientComments = New System.Windows.Forms.Label()
        Me.txtClientComment = New System.Windows.Forms.TextBox()
        Me.txtTechComment = New System.Windows.Forms.TextBox()
        Me.lblTampComments = New System.Windows.Forms.Label()
        Me.txtTamperingComment = New System.Windows.Forms.TextBox()
        Me.chkTampering = New System.Windows.Forms.CheckBox()
        Me.grpDeviceMsg = New System.Windows.Forms.GroupBox()
        Me.lblCurrentBlows = New System.Windows.Forms.Label()
        Me.lblCurrentBlowsLabel = New System.Windows.Forms.Label()
        Me.lblLogCount = New System.Windows.Forms.Label()
        Me.lblUnitStatus = New System.Windows.Forms.Label()
        Me.lblTimeTillBlow = New System.Windows.Forms.Label()
        Me.lblCountDown = New System.Windows.Forms.Label()
        Me.txtDeviceMessage = New System.Windows.Forms.TextBox()
        Me.butSwapout = New System.Windows.Forms.Button()
        Me.butSwapin = New System.Windows.Forms.Button()
        Me.butReceiveMail = New System.Windows.Forms.Button()
        Me.butDeinstall = New System.Windows.Forms.Button()
        Me.butSendMail = New System.Windows.Forms.Button()
        Me.butEarlyRecall = New System.Windows.Forms.Button()
        Me.cboRelay = New System.Windows.Forms.ComboBox()
        Me.lblRelay = New System.Windows.Forms.Label()
        Me.grpAction = New System.Windows.Forms.GroupBox()
        Me.butConnect = New System.Windows.Forms.Button()
        Me.butInstallRelay = New System.Windows.Forms.Button()
        Me.butReinstate = New System.Windows.Forms.Button()
        Me.butVehicleSwap = New System.Windows.Forms.Button()
        Me.butContinue = New System.Windows.Forms.Button()
        Me.grpEntry = New System.Windows.Forms.GroupBox()
        Me.txtRelay = New System.Windows.Forms.TextBox()
        Me.lblSwapVehicle = New System.Windows.Forms.Label()
        Me.lstSwapVehicle = New System.Windows.Forms.ComboBox()
        Me.grpMonitors = New System.Windows.Forms.GroupBox()
        Me.lblMonitorList = New System.Windows.Forms.Label()
        Me.lstMonitor = New System.Windows.Forms.ListBox()
        Me.tbutSyncTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1.SuspendLayout()
        Me.grpGeneral.SuspendLayout()
        Me.grpComments.SuspendLayout()
        Me.grpDeviceMsg.SuspendLayout()
        Me.grpAction.SuspendLayout()
        Me.grpEntry.SuspendLayout()
        Me.grpMonitors.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutConnect, Me.tbutDisconnect, Me.tbutDebug, Me.tButUpdateData, Me.tbutL250, Me.tbutSelectClient, Me.tbutEventlog, Me.tbutNoCommSwapDeinstall, Me.tbutOption, Me.tbutSolution, Me.ToolStripSeparator1, Me.ToolStripSeparator2, Me.tbutTraining, Me.tbutCableTest, Me.tbutCommandWindow})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1084, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tbutConnect
        '
        Me.tbutConnect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutConnect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutConnect.Name = "tbutConnect"
        Me.tbutConnect.Size = New System.Drawing.Size(56, 22)
        Me.tbutConnect.Text = "Connect"
        Me.tbutConnect.Visible = False
        '
        'tbutDisconnect
        '
        Me.tbutDisconnect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutDisconnect.Enabled = False
        Me.tbutDisconnect.Image = CType(resources.GetObject("tbutDisconnect.Image"), System.Drawing.Image)
        Me.tbutDisconnect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutDisconnect.Name = "tbutDisconnect"
        Me.tbutDisconnect.Size = New System.Drawing.Size(70, 22)
        Me.tbutDisconnect.Text = "Disconnect"
        Me.tbutDisconnect.ToolTipText = "Disconnect from device"
        '
        'tbutDebug
        '
        Me.tbutDebug.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutDebug.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DiagnosticToolStripMenuItem, Me.SpecialToolStripMenuItem, Me.UnitInformationToolStripMenuItem, Me.tbutCleanDevice, Me.tbutDownloadDates, Me.tbutEnterSleepMode, Me.CameraDiagnosticsToolStripMenuItem, Me.DryGasToolStripMenuItem})
        Me.tbutDebug.Image = CType(resources.GetObject("tbutDebug.Image"), System.Drawing.Image)
        Me.tbutDebug.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutDebug.Name = "tbutDebug"
        Me.tbutDebug.Size = New System.Drawing.Size(55, 22)
        Me.tbutDebug.Text = "Debug"
        '
        'DiagnosticToolStripMenuItem
        '
        Me.DiagnosticToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FC250ToolStripMenuItem, Me.tbutDebugCalibration, Me.tbutDebugSelfTest, Me.tbutDebugIgnitionRelay, Me.tbutDebugHornRelay, Me.LightsRelayToolStripMenuItem, Me.tbutDebugIgnitionSwitch, Me.tbutDebugTachometer, Me.tbutDebugAlternator, Me.tbutDebugCarBattery, Me.tbutDebugOverrideSwitch, Me.tbutDebugDisplay, Me.tbutDebugSpeaker, Me.tbutDebugPump, Me.tbutDebugBackupBattery, Me.tbutDebugFlow, Me.tbutChangeIgnitionSwitchMode, Me.tbutChangeAlternatorSwitchMode})
        Me.DiagnosticToolStripMenuItem.Name = "DiagnosticToolStripMenuItem"
        Me.DiagnosticToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.DiagnosticToolStripMenuItem.Text = "Diagnostics"
        '
        'FC250ToolStripMenuItem
        '
        Me.FC250ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionSimulatorToolStripMenuItem, Me.RebuildEventlogToolStripMenuItem, Me.EnableDLLDebuggingToolStripMenuItem, Me.SwitchEngineRunTypeToolStripMenuItem, Me.ResetRecallFlagToolStripMenuItem, Me.SetClientIDInDeviceToolStripMenuItem, Me.SetVehicleIDInDeviceToolStripMenuItem, Me.ViewFlexFieldToolStripMenuItem, Me.HybridRelayToolStripMenuItem})
        Me.FC250ToolStripMenuItem.Name = "FC250ToolStripMenuItem"
        Me.FC250ToolStripMenuItem.Size = New System.Drawing.Size(243, 22)
        Me.FC250ToolStripMenuItem.Text = "250"
        '
        'OptionSimulatorToolStripMenuItem
        '
        Me.OptionSimulatorToolStripMenuItem.Name = "OptionSimulatorToolStripMenuItem"
        Me.OptionSimulatorToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.OptionSimulatorToolStripMenuItem.Text = "View Options"
        '
        'RebuildEventlogToolStripMenuItem
        '
        Me.RebuildEventlogToolStripMenuItem.Name = "RebuildEventlogToolStripMenuItem"
        Me.RebuildEventlogToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.RebuildEventlogToolStripMenuItem.Text = "Rebuild Eventlog"
        '
        'EnableDLLDebuggingToolStripMenuItem
        '
        Me.EnableDLLDebuggingToolStripMenuItem.Name = "EnableDLLDebuggingToolStripMenuItem"
        Me.EnableDLLDebuggingToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.EnableDLLDebuggingToolStripMenuItem.Text = "Enable DLL Debugging"
        '
        'SwitchEngineRunTypeToolStripMenuItem
        '
        Me.SwitchEngineRunTypeToolStripMenuItem.Name = "SwitchEngineRunTypeToolStripMenuItem"
        Me.SwitchEngineRunTypeToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.SwitchEngineRunTypeToolStripMenuItem.Text = "Switch Engine Run Type"
        '
        'ResetRecallFlagToolStripMenuItem
        '
        Me.ResetRecallFlagToolStripMenuItem.Name = "ResetRecallFlagToolStripMenuItem"
        Me.ResetRecallFlagToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.ResetRecallFlagToolStripMenuItem.Text = "ResetRecallFlag"
        '
        'SetClientIDInDeviceToolStripMenuItem
        '
        Me.SetClientIDInDeviceToolStripMenuItem.Name = "SetClientIDInDeviceToolStripMenuItem"
        Me.SetClientIDInDeviceToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.SetClientIDInDeviceToolStripMenuItem.Text = "Set ClientID in device"
        '
        'SetVehicleIDInDeviceToolStripMenuItem
        '
        Me.SetVehicleIDInDeviceToolStripMenuItem.Name = "SetVehicleIDInDeviceToolStripMenuItem"
        Me.SetVehicleIDInDeviceToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.SetVehicleIDInDeviceToolStripMenuItem.Text = "Set VehicleID in device"
        '
        'ViewFlexFieldToolStripMenuItem
        '
        Me.ViewFlexFieldToolStripMenuItem.Name = "ViewFlexFieldToolStripMenuItem"
        Me.ViewFlexFieldToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.ViewFlexFieldToolStripMenuItem.Text = "View Flex Field"
        '
        'HybridRelayToolStripMenuItem
        '
        Me.HybridRelayToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnableHybridRelayToolStripMenuItem, Me.DisableHybridRelayToolStripMenuItem})
        Me.HybridRelayToolStripMenuItem.Name = "HybridRelayToolStripMenuItem"
        Me.HybridRelayToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.HybridRelayToolStripMenuItem.Text = "Hybrid Relay"
        '
        'EnableHybridRelayToolStripMenuItem
        '
        Me.EnableHybridRelayToolStripMenuItem.Name = "EnableHybridRelayToolStripMenuItem"
        Me.EnableHybridRelayToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.EnableHybridRelayToolStripMenuItem.Text = "Enable Hybrid Relay"
        '
        'DisableHybridRelayToolStripMenuItem
        '
        Me.DisableHybridRelayToolStripMenuItem.Name = "DisableHybridRelayToolStripMenuItem"
        Me.DisableHybridRelayToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.DisableHybridRelayToolStripMenuItem.Text = "Disable Hybrid Relay"
        '
        'tbutDebugCalibration
        '
        Me.tbutDebugCalibration.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiDebugCalibration_Calibrate, Me.tsmiDebugCalibration_UpdateBottle, Me.PrintVerboseCalibrationStateToolStripMenuItem})
        Me.tbutDebugCalibration.Name = "tbutDebugCalibration"
        Me.tbutDebugCalibration.Size = New System.Drawing.Size(243, 22)
        Me.tbutDebugCalibration.Text = "&Calibration"
        '
        'tsmiDebugCalibration_Calibrate
        '
        Me.tsmiDebugCalibration_Calibrate.Name = "tsmiDebugCalibration_Calibrate"
        Me.tsmiDebugCalibration_Calibrate.Size = New System.Drawing.Size(233, 22)
        Me.tsmiDebugCalibration_Calibrate.Text = "&Calibrate"
        '
        'tsmiDebugCalibration_UpdateBottle
        '
        Me.tsmiDebugCalibration_UpdateBottle.Name = "tsmiDebugCalibration_UpdateBottle"
        Me.tsmiDebugCalibration_UpdateBottle.Size = New System.Drawing.Size(233, 22)
        Me.tsmiDebugCalibration_UpdateBottle.Text = "&Update Bottle Info."
        '
        'PrintVerboseCalibrationStateToolStripMenuItem
        '
        Me.PrintVerboseCalibrationStateToolStripMenuItem.Name = "PrintVerboseCalibrationStateToolStripMenuItem"
        Me.PrintVerboseCalibrationStateToolStripMenuItem.Size = New System.Drawing.Size(233, 22)
        Me.PrintVerboseCalibrationStateToolStripMenuItem.Text = "Print Verbose Calibration State"
        '
        'tbutDebugSelfTest
        '
        Me.tbutDebugSelfTest.Name = "tbutDebugSelfTest"
        Me.tbutDebugSelfTest.Size = New System.Drawing.Size(243, 22)
        Me.tbutDebugSelfTest.Text = "Self Test"
        '
        'tbutDebugIgnitionRelay
        '
        Me.tbutDebugIgnitionRelay.Name = "tbutDebugIgnitionRelay"
        Me.tbutDebugIgnitionRelay.Size = New System.Drawing.Size(243, 22)
        Me.tbutDebugIgnitionRelay.Text = "Ignition Relay"
        '
        'tbutDebugHornRelay
        '
        Me.tbutDebugHornRelay.Name = "tbutDebugHornRelay"
        Me.tbutDebugHornRelay.Size = New System.Drawing.Size(243, 22)
        Me.tbutDebugHornRelay.Text = "Horn Relay"
        '
        'LightsRelayToolStripMenuItem
        '
        Me.LightsRelayToolStripMenuItem.Name = "LightsRelayToolStripMenuItem"
        Me.LightsRelayToolStripMenuItem.Size = New System.Drawing.Size(243, 22)
        Me.LightsRelayToolStripMenuItem.Text = "Lights Relay"
        '
        'tbutDebugIgnitionSwitch
        '
        Me.tbutDebugIgnitionSwitch.Name = "tbutDebugIgnitionSwitch"
        Me.tbutDebugIgnitionSwitch.Size = New System.Drawing.Size(243, 22)
        Me.tbutDebugIgnitionSwitch.Text = "Ignition Switch"
        '
        'tbutDebugTachometer
        '
        Me.tbutDebugTachometer.Name = "tbutDebugTachometer"
        Me.tbutDebugTachometer.Size = New System.Drawing.Size(243, 22)
        Me.tbutDebugTachometer.Text = "Tachometer"
        '
        'tbutDebugAlternator
        '
        Me.tbutDebugAlternator.Name = "tbutDebugAlternator"
        Me.tbutDebugAlternator.Size = New System.Drawing.Size(243, 22)
        Me.tbutDebugAlternator.Text = "Alternator"
        '
        'tbutDebugCarBattery
        '
        Me.tbutDebugCarBattery.Name = "tbutDebugCarBattery"
        Me.tbutDebugCarBattery.Size = New System.Drawing.Size(243, 22)
        Me.tbutDebugCarBattery.Text = "Car Battery"
        '
        'tbutDebugOverrideSwitch
        '
        Me.tbutDebugOverrideSwitch.Name = "tbutDebugOverrideSwitch"
        Me.tbutDebugOverrideSwitch.Size = New System.Drawing.Size(243, 22)
        Me.tbutDebugOverrideSwitch.Text = "Override Switch"
        '
        'tbutDebugDisplay
        '
        Me.tbutDebugDisplay.Name = "tbutDebugDisplay"
        Me.tbutDebugDisplay.Size = New System.Drawing.Size(243, 22)
        Me.tbutDebugDisplay.Text = "Display"
        '
        'tbutDebugSpeaker
        '
        Me.tbutDebugSpeaker.Name = "tbutDebugSpeaker"
        Me.tbutDebugSpeaker.Size = New System.Drawing.Size(243, 22)
        Me.tbutDebugSpeaker.Text = "Speaker"
        '
        'tbutDebugPump
        '
        Me.tbutDebugPump.Name = "tbutDebugPump"
        Me.tbutDebugPump.Size = New System.Drawing.Size(243, 22)
        Me.tbutDebugPump.Text = "Pump"
        '
        'tbutDebugBackupBattery
        '
        Me.tbutDebugBackupBattery.Name = "tbutDebugBackupBattery"
        Me.tbutDebugBackupBattery.Size = New System.Drawing.Size(243, 22)
        Me.tbutDebugBackupBattery.Text = "Backup Battery"
        '
        'tbutDebugFlow
        '
        Me.tbutDebugFlow.Name = "tbutDebugFlow"
        Me.tbutDebugFlow.Size = New System.Drawing.Size(243, 22)
        Me.tbutDebugFlow.Text = "Flow"
        '
        'tbutChangeIgnitionSwitchMode
        '
        Me.tbutChangeIgnitionSwitchMode.Name = "tbutChangeIgnitionSwitchMode"
        Me.tbutChangeIgnitionSwitchMode.Size = New System.Drawing.Size(243, 22)
        Me.tbutChangeIgnitionSwitchMode.Text = "Change Ignition Switch Mode"
        '
        'tbutChangeAlternatorSwitchMode
        '
        Me.tbutChangeAlternatorSwitchMode.Name = "tbutChangeAlternatorSwitchMode"
        Me.tbutChangeAlternatorSwitchMode.Size = New System.Drawing.Size(243, 22)
        Me.tbutChangeAlternatorSwitchMode.Text = "Change Alternator Switch Mode"
        '
        'SpecialToolStripMenuItem
        '
        Me.SpecialToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SpecialAutoModesToolStripMenuItem, Me.ToolStripSeparator3, Me.tbutWarmupTimes, Me.tbutRestrictedDriveTimes, Me.ToolStripSeparator4, Me.tbutCheckIgnitionHookup, Me.tbutUpdateFirmware, Me.SyncDeviceClockToolStripMenuItem})
        Me.SpecialToolStripMenuItem.Name = "SpecialToolStripMenuItem"
        Me.SpecialToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.SpecialToolStripMenuItem.Text = "Special"
        '
        'SpecialAutoModesToolStripMenuItem
        '
        Me.SpecialAutoModesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutUnOverride, Me.tbutDDPService, Me.tbutFix710})
        Me.SpecialAutoModesToolStripMenuItem.Name = "SpecialAutoModesToolStripMenuItem"
        Me.SpecialAutoModesToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.SpecialAutoModesToolStripMenuItem.Text = "Special Auto Modes"
        '
        'tbutUnOverride
        '
        Me.tbutUnOverride.Name = "tbutUnOverride"
        Me.tbutUnOverride.Size = New System.Drawing.Size(151, 22)
        Me.tbutUnOverride.Text = "Un-Override"
        '
        'tbutDDPService
        '
        Me.tbutDDPService.Name = "tbutDDPService"
        Me.tbutDDPService.Size = New System.Drawing.Size(151, 22)
        Me.tbutDDPService.Text = "DDP Service"
        '
        'tbutFix710
        '
        Me.tbutFix710.Name = "tbutFix710"
        Me.tbutFix710.Size = New System.Drawing.Size(151, 22)
        Me.tbutFix710.Text = "Fix FC100 v710"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(198, 6)
        '
        'tbutWarmupTimes
        '
        Me.tbutWarmupTimes.Name = "tbutWarmupTimes"
        Me.tbutWarmupTimes.Size = New System.Drawing.Size(201, 22)
        Me.tbutWarmupTimes.Text = "Warm-up Times"
        '
        'tbutRestrictedDriveTimes
        '
        Me.tbutRestrictedDriveTimes.Name = "tbutRestrictedDriveTimes"
        Me.tbutRestrictedDriveTimes.Size = New System.Drawing.Size(201, 22)
        Me.tbutRestrictedDriveTimes.Text = "Restricted Driving Times"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(198, 6)
        '
        'tbutCheckIgnitionHookup
        '
        Me.tbutCheckIgnitionHookup.Name = "tbutCheckIgnitionHookup"
        Me.tbutCheckIgnitionHookup.Size = New System.Drawing.Size(201, 22)
        Me.tbutCheckIgnitionHookup.Text = "Check Ignition Hookup"
        '
        'tbutUpdateFirmware
        '
        Me.tbutUpdateFirmware.Name = "tbutUpdateFirmware"
        Me.tbutUpdateFirmware.Size = New System.Drawing.Size(201, 22)
        Me.tbutUpdateFirmware.Text = "Update Firmware"
        '
        'SyncDeviceClockToolStripMenuItem
        '
        Me.SyncDeviceClockToolStripMenuItem.Name = "SyncDeviceClockToolStripMenuItem"
        Me.SyncDeviceClockToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.SyncDeviceClockToolStripMenuItem.Text = "Sync Device Clock"
        '
        'UnitInformationToolStripMenuItem
        '
        Me.UnitInformationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutVersion, Me.tbutTime, Me.tbutSerialNumber, Me.tbutServiceProvider, Me.tbutClientInformation})
        Me.UnitInformationToolStripMenuItem.Name = "UnitInformationToolStripMenuItem"
        Me.UnitInformationToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.UnitInformationToolStripMenuItem.Text = "Unit Information"
        '
        'tbutVersion
        '
        Me.tbutVersion.Name = "tbutVersion"
        Me.tbutVersion.Size = New System.Drawing.Size(171, 22)
        Me.tbutVersion.Text = "Version"
        '
        'tbutTime
        '
        Me.tbutTime.Name = "tbutTime"
        Me.tbutTime.Size = New System.Drawing.Size(171, 22)
        Me.tbutTime.Text = "Time"
        '
        'tbutSerialNumber
        '
        Me.tbutSerialNumber.Name = "tbutSerialNumber"
        Me.tbutSerialNumber.Size = New System.Drawing.Size(171, 22)
        Me.tbutSerialNumber.Text = "Serial Number"
        '
        'tbutServiceProvider
        '
        Me.tbutServiceProvider.Name = "tbutServiceProvider"
        Me.tbutServiceProvider.Size = New System.Drawing.Size(171, 22)
        Me.tbutServiceProvider.Text = "Service Provider"
        Me.tbutServiceProvider.Visible = False
        '
        'tbutClientInformation
        '
        Me.tbutClientInformation.Name = "tbutClientInformation"
        Me.tbutClientInformation.Size = New System.Drawing.Size(171, 22)
        Me.tbutClientInformation.Text = "Client Information"
        Me.tbutClientInformation.Visible = False
        '
        'tbutCleanDevice
        '
        Me.tbutCleanDevice.Name = "tbutCleanDevice"
        Me.tbutCleanDevice.Size = New System.Drawing.Size(166, 22)
        Me.tbutCleanDevice.Text = "Clean Device"
        '
        'tbutDownloadDates
        '
        Me.tbutDownloadDates.Name = "tbutDownloadDates"
        Me.tbutDownloadDates.Size = New System.Drawing.Size(166, 22)
        Me.tbutDownloadDates.Text = "Download Dates"
        '
        'tbutEnterSleepMode
        '
        Me.tbutEnterSleepMode.Name = "tbutEnterSleepMode"
        Me.tbutEnterSleepMode.Size = New System.Drawing.Size(166, 22)
        Me.tbutEnterSleepMode.Text = "Enter Sleep Mode"
        '
        'CameraDiagnosticsToolStripMenuItem
        '
        Me.CameraDiagnosticsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutDetectCamera, Me.tbutCameraLEDTest, Me.tbutCameraSelfTest, Me.tbutCaptureClientImage, Me.tbutUploadClientImage, Me.tbutCameraDisplaySettings, Me.tbutCameraUpdateSettings})
        Me.CameraDiagnosticsToolStripMenuItem.Enabled = False
        Me.CameraDiagnosticsToolStripMenuItem.Name = "CameraDiagnosticsToolStripMenuItem"
        Me.CameraDiagnosticsToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.CameraDiagnosticsToolStripMenuItem.Text = "Camera"
        '
        'tbutDetectCamera
        '
        Me.tbutDetectCamera.Name = "tbutDetectCamera"
        Me.tbutDetectCamera.Size = New System.Drawing.Size(186, 22)
        Me.tbutDetectCamera.Text = "Detect Camera"
        '
        'tbutCameraLEDTest
        '
        Me.tbutCameraLEDTest.Name = "tbutCameraLEDTest"
        Me.tbutCameraLEDTest.Size = New System.Drawing.Size(186, 22)
        Me.tbutCameraLEDTest.Text = "LED Test"
        '
        'tbutCameraSelfTest
        '
        Me.tbutCameraSelfTest.Name = "tbutCameraSelfTest"
        Me.tbutCameraSelfTest.Size = New System.Drawing.Size(186, 22)
        Me.tbutCameraSelfTest.Text = "Self Test"
        Me.tbutCameraSelfTest.Visible = False
        '
        'tbutCaptureClientImage
        '
        Me.tbutCaptureClientImage.Name = "tbutCaptureClientImage"
        Me.tbutCaptureClientImage.Size = New System.Drawing.Size(186, 22)
        Me.tbutCaptureClientImage.Text = "Capture Client Image"
        '
        'tbutUploadClientImage
        '
        Me.tbutUploadClientImage.Name = "tbutUploadClientImage"
        Me.tbutUploadClientImage.Size = New System.Drawing.Size(186, 22)
        Me.tbutUploadClientImage.Text = "Upload Client Image"
        '
        'tbutCameraDisplaySettings
        '
        Me.tbutCameraDisplaySettings.Name = "tbutCameraDisplaySettings"
        Me.tbutCameraDisplaySettings.Size = New System.Drawing.Size(186, 22)
        Me.tbutCameraDisplaySettings.Text = "Display Settings"
        '
        'tbutCameraUpdateSettings
        '
        Me.tbutCameraUpdateSettings.Name = "tbutCameraUpdateSettings"
        Me.tbutCameraUpdateSettings.Size = New System.Drawing.Size(186, 22)
        Me.tbutCameraUpdateSettings.Text = "Update Settings"
        '
        'DryGasToolStripMenuItem
        '
        Me.DryGasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutDetectDryGas, Me.tbutPurgeSystem})
        Me.DryGasToolStripMenuItem.Enabled = False
        Me.DryGasToolStripMenuItem.Name = "DryGasToolStripMenuItem"
        Me.DryGasToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.DryGasToolStripMenuItem.Text = "Dry Gas"
        '
        'tbutDetectDryGas
        '
        Me.tbutDetectDryGas.Name = "tbutDetectDryGas"
        Me.tbutDetectDryGas.Size = New System.Drawing.Size(151, 22)
        Me.tbutDetectDryGas.Text = "Detect Dry Gas"
        '
        'tbutPurgeSystem
        '
        Me.tbutPurgeSystem.Name = "tbutPurgeSystem"
        Me.tbutPurgeSystem.Size = New System.Drawing.Size(151, 22)
        Me.tbutPurgeSystem.Text = "Purge System"
        '
        'tButUpdateData
        '
        Me.tButUpdateData.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tButUpdateData.Image = CType(resources.GetObject("tButUpdateData.Image"), System.Drawing.Image)
        Me.tButUpdateData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tButUpdateData.Name = "tButUpdateData"
        Me.tButUpdateData.Size = New System.Drawing.Size(76, 22)
        Me.tButUpdateData.Text = "Update Data"
        '
        'tbutL250
        '
        Me.tbutL250.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutL250.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UploadDefaultOptionFileToolStripMenuItem, Me.ForceHandsetFirmwareUpdateToolStripMenuItem, Me.ForceRelayFirmwareUpdateToolStripMenuItem, Me.ForceCameraFirmwareUpdateToolStripMenuItem})
        Me.tbutL250.Image = CType(resources.GetObject("tbutL250.Image"), System.Drawing.Image)
        Me.tbutL250.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutL250.Name = "tbutL250"
        Me.tbutL250.Size = New System.Drawing.Size(62, 22)
        Me.tbutL250.Text = "Fix L250"
        Me.tbutL250.ToolTipText = "Attempt to fix an L250 device that does not connect."
        '
        'UploadDefaultOptionFileToolStripMenuItem
        '
        Me.UploadDefaultOptionFileToolStripMenuItem.Name = "UploadDefaultOptionFileToolStripMenuItem"
        Me.UploadDefaultOptionFileToolStripMenuItem.Size = New System.Drawing.Size(243, 22)
        Me.UploadDefaultOptionFileToolStripMenuItem.Text = "Upload Default Option File"
        '
        'ForceHandsetFirmwareUpdateToolStripMenuItem
        '
        Me.ForceHandsetFirmwareUpdateToolStripMenuItem.Name = "ForceHandsetFirmwareUpdateToolStripMenuItem"
        Me.ForceHandsetFirmwareUpdateToolStripMenuItem.Size = New System.Drawing.Size(243, 22)
        Me.ForceHandsetFirmwareUpdateToolStripMenuItem.Text = "Force Handset Firmware Update"
        '
        'ForceRelayFirmwareUpdateToolStripMenuItem
        '
        Me.ForceRelayFirmwareUpdateToolStripMenuItem.Name = "ForceRelayFirmwareUpdateToolStripMenuItem"
        Me.ForceRelayFirmwareUpdateToolStripMenuItem.Size = New System.Drawing.Size(243, 22)
        Me.ForceRelayFirmwareUpdateToolStripMenuItem.Text = "Force Relay Firmware Update"
        '
        'ForceCameraFirmwareUpdateToolStripMenuItem
        '
        Me.ForceCameraFirmwareUpdateToolStripMenuItem.Name = "ForceCameraFirmwareUpdateToolStripMenuItem"
        Me.ForceCameraFirmwareUpdateToolStripMenuItem.Size = New System.Drawing.Size(243, 22)
        Me.ForceCameraFirmwareUpdateToolStripMenuItem.Text = "Force Camera Firmware Update"
        '
        'tbutSelectClient
        '
        Me.tbutSelectClient.Enabled = False
        Me.tbutSelectClient.Name = "tbutSelectClient"
        Me.tbutSelectClient.Size = New System.Drawing.Size(72, 22)
        Me.tbutSelectClient.Text = "Select Client"
        '
        'tbutEventlog
        '
        Me.tbutEventlog.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutOpenEventlog, Me.tbutDownloadEventlog})
        Me.tbutEventlog.Name = "tbutEventlog"
        Me.tbutEventlog.Size = New System.Drawing.Size(66, 22)
        Me.tbutEventlog.Text = "Eventlog"
        '
        'tbutOpenEventlog
        '
        Me.tbutOpenEventlog.Name = "tbutOpenEventlog"
        Me.tbutOpenEventlog.Size = New System.Drawing.Size(197, 22)
        Me.tbutOpenEventlog.Text = "Open File"
        '
        'tbutDownloadEventlog
        '
        Me.tbutDownloadEventlog.Name = "tbutDownloadEventlog"
        Me.tbutDownloadEventlog.Size = New System.Drawing.Size(197, 22)
        Me.tbutDownloadEventlog.Text = "Download From Device"
        '
        'tbutNoCommSwapDeinstall
        '
        Me.tbutNoCommSwapDeinstall.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutNoCommSwapDeinstall.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutNoCommSwapDeinstall.Name = "tbutNoCommSwapDeinstall"
        Me.tbutNoCommSwapDeinstall.Size = New System.Drawing.Size(167, 22)
        Me.tbutNoCommSwapDeinstall.Text = "No Comm Swapout/Removal"
        Me.tbutNoCommSwapDeinstall.Visible = False
        '
        'tbutOption
        '
        Me.tbutOption.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutOption.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutUploadOption, Me.tbutDownloadOptions})
        Me.tbutOption.Enabled = False
        Me.tbutOption.Image = CType(resources.GetObject("tbutOption.Image"), System.Drawing.Image)
        Me.tbutOption.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutOption.Name = "tbutOption"
        Me.tbutOption.Size = New System.Drawing.Size(62, 22)
        Me.tbutOption.Text = "Options"
        '
        'tbutUploadOption
        '
        Me.tbutUploadOption.Name = "tbutUploadOption"
        Me.tbutUploadOption.Size = New System.Drawing.Size(198, 22)
        Me.tbutUploadOption.Text = "Upload Default Options"
        '
        'tbutDownloadOptions
        '
        Me.tbutDownloadOptions.Name = "tbutDownloadOptions"
        Me.tbutDownloadOptions.Size = New System.Drawing.Size(198, 22)
        Me.tbutDownloadOptions.Text = "Download Options"
        '
        'tbutSolution
        '
        Me.tbutSolution.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutSolution.Image = CType(resources.GetObject("tbutSolution.Image"), System.Drawing.Image)
        Me.tbutSolution.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutSolution.Name = "tbutSolution"
        Me.tbutSolution.Size = New System.Drawing.Size(99, 22)
        Me.tbutSolution.Text = "Change Solution"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tbutTraining
        '
        Me.tbutTraining.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutTraining.Image = CType(resources.GetObject("tbutTraining.Image"), System.Drawing.Image)
        Me.tbutTraining.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutTraining.Name = "tbutTraining"
        Me.tbutTraining.Size = New System.Drawing.Size(53, 22)
        Me.tbutTraining.Text = "Training"
        '
        'tbutCableTest
        '
        Me.tbutCableTest.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutCableTest.Image = CType(resources.GetObject("tbutCableTest.Image"), System.Drawing.Image)
        Me.tbutCableTest.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutCableTest.Name = "tbutCableTest"
        Me.tbutCableTest.Size = New System.Drawing.Size(64, 22)
        Me.tbutCableTest.Text = "Cable Test"
        '
        'tbutCommandWindow
        '
        Me.tbutCommandWindow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutCommandWindow.Image = CType(resources.GetObject("tbutCommandWindow.Image"), System.Drawing.Image)
        Me.tbutCommandWindow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutCommandWindow.Name = "tbutCommandWindow"
        Me.tbutCommandWindow.Size = New System.Drawing.Size(115, 22)
        Me.tbutCommandWindow.Text = "Command Window"
        '
        'butInstall
        '
        Me.butInstall.Location = New System.Drawing.Point(22, 61)
        Me.butInstall.Name = "butInstall"
        Me.butInstall.Size = New System.Drawing.Size(134, 21)
        Me.butInstall.TabIndex = 0
        Me.butInstall.Text = "Install"
        Me.butInstall.UseVisualStyleBackColor = True
        '
        'butMonitor
        '
        Me.butMonitor.Location = New System.Drawing.Point(22, 113)
        Me.butMonitor.Name = "butMonitor"
        Me.butMonitor.Size = New System.Drawing.Size(134, 23)
        Me.butMonitor.TabIndex = 1
        Me.butMonitor.Text = "Complete Monitoring"
        Me.butMonitor.UseVisualStyleBackColor = True
        '
        'chkMonitorCalibration
        '
        Me.chkMonitorCalibration.AutoSize = True
        Me.chkMonitorCalibration.Location = New System.Drawing.Point(22, 62)
        Me.chkMonitorCalibration.Name = "chkMonitorCalibration"
        Me.chkMonitorCalibration.Size = New System.Drawing.Size(113, 17)
        Me.chkMonitorCalibration.TabIndex = 2
        Me.chkMonitorCalibration.Text = "Include Calibration"
        Me.chkMonitorCalibration.UseVisualStyleBackColor = True
        '
        'grpGeneral
        '
        Me.grpGeneral.Controls.Add(Me.txtLastCalibrationDT)
        Me.grpGeneral.Controls.Add(Me.lblLastCalibration)
        Me.grpGeneral.Controls.Add(Me.txtPaidToDate)
        Me.grpGeneral.Controls.Add(Me.txtEOPEligibleDate)
        Me.grpGeneral.Controls.Add(Me.lblEOPEligibleDate)
        Me.grpGeneral.Controls.Add(Me.lblPaidToDate)
        Me.grpGeneral.Controls.Add(Me.txtNextServiceDt)
        Me.grpGeneral.Controls.Add(Me.txtVehicle)
        Me.grpGeneral.Controls.Add(Me.txtClientName)
        Me.grpGeneral.Controls.Add(Me.lblVehicle)
        Me.grpGeneral.Controls.Add(Me.lblClient)
        Me.grpGeneral.Controls.Add(Me.lblNextDate)
        Me.grpGeneral.Location = New System.Drawing.Point(219, 38)
        Me.grpGeneral.Name = "grpGeneral"
        Me.grpGeneral.Size = New System.Drawing.Size(378, 154)
        Me.grpGeneral.TabIndex = 9
        Me.grpGeneral.TabStop = False
        Me.grpGeneral.Text = "General"
        Me.grpGeneral.Visible = False
        '
        'txtLastCalibrationDT
        '
        Me.txtLastCalibrationDT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLastCalibrationDT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLastCalibrationDT.Location = New System.Drawing.Point(263, 76)
        Me.txtLastCalibrationDT.Name = "txtLastCalibrationDT"
        Me.txtLastCalibrationDT.Size = New System.Drawing.Size(100, 20)
        Me.txtLastCalibrationDT.TabIndex = 30
        Me.txtLastCalibrationDT.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLastCalibration
        '
        Me.lblLastCalibration.AutoSize = True
        Me.lblLastCalibration.Location = New System.Drawing.Point(260, 61)
        Me.lblLastCalibration.Name = "lblLastCalibration"
        Me.lblLastCalibration.Size = New System.Drawing.Size(79, 13)
        Me.lblLastCalibration.TabIndex = 29
        Me.lblLastCalibration.Text = "Last Calibration"
        '
        'txtPaidToDate
        '
        Me.txtPaidToDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPaidToDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPaidToDate.Location = New System.Drawing.Point(142, 120)
        Me.txtPaidToDate.Name = "txtPaidToDate"
        Me.txtPaidToDate.Size = New System.Drawing.Size(100, 20)
        Me.txtPaidToDate.TabIndex = 26
        Me.txtPaidToDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtEOPEligibleDate
        '
        Me.txtEOPEligibleDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEOPEligibleDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEOPEligibleDate.Location = New System.Drawing.Point(263, 120)
        Me.txtEOPEligibleDate.Name = "txtEOPEligibleDate"
        Me.txtEOPEligibleDate.Size = New System.Drawing.Size(100, 20)
        Me.txtEOPEligibleDate.TabIndex = 25
        Me.txtEOPEligibleDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEOPEligibleDate
        '
        Me.lblEOPEligibleDate.AutoSize = True
        Me.lblEOPEligibleDate.Location = New System.Drawing.Point(260, 105)
        Me.lblEOPEligibleDate.Name = "lblEOPEligibleDate"
        Me.lblEOPEligibleDate.Size = New System.Drawing.Size(91, 13)
        Me.lblEOPEligibleDate.TabIndex = 24
        Me.lblEOPEligibleDate.Text = "EOP Eligible Date"
        '
        'lblPaidToDate
        '
        Me.lblPaidToDate.AutoSize = True
        Me.lblPaidToDate.Location = New System.Drawing.Point(139, 105)
        Me.lblPaidToDate.Name = "lblPaidToDate"
        Me.lblPaidToDate.Size = New System.Drawing.Size(70, 13)
        Me.lblPaidToDate.TabIndex = 22
        Me.lblPaidToDate.Text = "Paid To Date"
        '
        'txtNextServiceDt
        '
        Me.txtNextServiceDt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNextServiceDt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNextServiceDt.Location = New System.Drawing.Point(19, 120)
        Me.txtNextServiceDt.Name = "txtNextServiceDt"
        Me.txtNextServiceDt.Size = New System.Drawing.Size(100, 20)
        Me.txtNextServiceDt.TabIndex = 21
        Me.txtNextServiceDt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtVehicle
        '
        Me.txtVehicle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtVehicle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVehicle.Location = New System.Drawing.Point(19, 76)
        Me.txtVehicle.Name = "txtVehicle"
        Me.txtVehicle.Size = New System.Drawing.Size(167, 20)
        Me.txtVehicle.TabIndex = 20
        Me.txtVehicle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtClientName
        '
        Me.txtClientName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtClientName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClientName.Location = New System.Drawing.Point(19, 34)
        Me.txtClientName.Name = "txtClientName"
        Me.txtClientName.Size = New System.Drawing.Size(291, 20)
        Me.txtClientName.TabIndex = 19
        Me.txtClientName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVehicle
        '
        Me.lblVehicle.AutoSize = True
        Me.lblVehicle.Location = New System.Drawing.Point(16, 61)
        Me.lblVehicle.Name = "lblVehicle"
        Me.lblVehicle.Size = New System.Drawing.Size(42, 13)
        Me.lblVehicle.TabIndex = 18
        Me.lblVehicle.Text = "Vehicle"
        '
        'lblClient
        '
        Me.lblClient.AutoSize = True
        Me.lblClient.Location = New System.Drawing.Point(16, 18)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.Size = New System.Drawing.Size(33, 13)
        Me.lblClient.TabIndex = 16
        Me.lblClient.Text = "Client"
        '
        'lblNextDate
        '
        Me.lblNextDate.AutoSize = True
        Me.lblNextDate.Location = New System.Drawing.Point(16, 105)
        Me.lblNextDate.Name = "lblNextDate"
        Me.lblNextDate.Size = New System.Drawing.Size(94, 13)
        Me.lblNextDate.TabIndex = 14
        Me.lblNextDate.Text = "Next Service Date"
        '
        'grpComments
        '
        Me.grpComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpComments.Controls.Add(Me.lblTechComments)
        Me.grpComments.Controls.Add(Me.lblClientComments)
        Me.grpComments.Controls.Add(Me.txtClientComment)
        Me.grpComments.Controls.Add(Me.txtTechComment)
        Me.grpComments.Controls.Add(Me.lblTampComments)
        Me.grpComments.Controls.Add(Me.txtTamperingComment)
        Me.grpComments.Controls.Add(Me.chkTampering)
        Me.grpComments.Enabled = False
        Me.grpComments.Location = New System.Drawing.Point(219, 296)
        Me.grpComments.Name = "grpComments"
        Me.grpComments.Size = New System.Drawing.Size(378, 272)
        Me.grpComments.TabIndex = 10
        Me.grpComments.TabStop = False
        Me.grpComments.Text = "Comments"
        Me.grpComments.Visible = False
        '
        'lblTechComments
        '
        Me.lblTechComments.AutoSize = True
        Me.lblTechComments.Location = New System.Drawing.Point(16, 16)
        Me.lblTechComments.Name = "lblTechComments"
        Me.lblTechComments.Size = New System.Drawing.Size(115, 13)
        Me.lblTechComments.TabIndex = 13
        Me.lblTechComments.Text = "Technician Comments:"
        '
        'lblClientComments
        '
        Me.lblClientComments.AutoSize = True
        Me.lblClientComments.Location = New System.Drawing.Point(16, 89)
        Me.lblClientComments.Name = "lblClientComments"
        Me.lblClientComments.Size = New System.Drawing.Size(88, 13)
        Me.lblClientComments.TabIndex = 12
        Me.lblClientComments.Text = "Client Comments:"
        '
        'txtClientComment
        '
        Me.txtClientComment.Location = New System.Drawing.Point(19, 105)
        Me.txtClientComment.MaxLength = 1000
        Me.txtClientComment.Multiline = True
        Me.txtClientComment.Name = "txtClientComment"
        Me.txtClientComment.Size = New System.Drawing.Size(335, 44)
        Me.txtClientComment.TabIndex = 1
        '
        'txtTechComment
        '
        Me.txtTechComment.Location = New System.Drawing.Point(19, 32)
        Me.txtTechComment.MaxLength = 1000
        Me.txtTechComment.Multiline = True
        Me.txtTechComment.Name = "txtTechComment"
        Me.txtTechComment.Size = New System.Drawing.Size(335, 44)
        Me.txtTechComment.TabIndex = 0
        '
        'lblTampComments
        '
        Me.lblTampComments.AutoSize = True
        Me.lblTampComments.Location = New System.Drawing.Point(19, 185)
        Me.lblTampComments.Name = "lblTampComments"
        Me.lblTampComments.Size = New System.Drawing.Size(112, 13)
        Me.lblTampComments.TabIndex = 9
        Me.lblTampComments.Text = "Tampering Comments:"
        '
        'txtTamperingComment
        '
        Me.txtTamperingComment.Enabled = False
        Me.txtTamperingComment.Location = New System.Drawing.Point(19, 204)
        Me.txtTamperingComment.MaxLength = 1000
        Me.txtTamperingComment.Multiline = True
        Me.txtTamperingComment.Name = "txtTamperingComment"
        Me.txtTamperingComment.Size = New System.Drawing.Size(335, 44)
        Me.txtTamperingComment.TabIndex = 3
        '
        'chkTampering
        '
        Me.chkTampering.AutoSize = True
        Me.chkTampering.Location = New System.Drawing.Point(19, 165)
        Me.chkTampering.Name = "chkTampering"
        Me.chkTampering.Size = New System.Drawing.Size(76, 17)
        Me.chkTampering.TabIndex = 2
        Me.chkTampering.Text = "Tampering"
        Me.chkTampering.UseVisualStyleBackColor = True
        '
        'grpDeviceMsg
        '
        Me.grpDeviceMsg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpDeviceMsg.Controls.Add(Me.lblCurrentBlows)
        Me.grpDeviceMsg.Controls.Add(Me.lblCurrentBlowsLabel)
        Me.grpDeviceMsg.Controls.Add(Me.lblLogCount)
        Me.grpDeviceMsg.Controls.Add(Me.lblUnitStatus)
        Me.grpDeviceMsg.Controls.Add(Me.lblTimeTillBlow)
        Me.grpDeviceMsg.Controls.Add(Me.lblCountDown)
        Me.grpDeviceMsg.Controls.Add(Me.txtDeviceMessage)
        Me.grpDeviceMsg.Location = New System.Drawing.Point(609, 38)
        Me.grpDeviceMsg.Name = "grpDeviceMsg"
        Me.grpDeviceMsg.Size = New System.Drawing.Size(464, 558)
        Me.grpDeviceMsg.TabIndex = 12
        Me.grpDeviceMsg.TabStop = False
        Me.grpDeviceMsg.Text = "Device Messages"
        Me.grpDeviceMsg.Visible = False
        '
        'lblCurrentBlows
        '
        Me.lblCurrentBlows.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCurrentBlows.AutoSize = True
        Me.lblCurrentBlows.Location = New System.Drawing.Point(306, 521)
        Me.lblCurrentBlows.Name = "lblCurrentBlows"
        Me.lblCurrentBlows.Size = New System.Drawing.Size(13, 13)
        Me.lblCurrentBlows.TabIndex = 14
        Me.lblCurrentBlows.Text = "0"
        '
        'lblCurrentBlowsLabel
        '
        Me.lblCurrentBlowsLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCurrentBlowsLabel.AutoSize = True
        Me.lblCurrentBlowsLabel.Location = New System.Drawing.Point(182, 521)
        Me.lblCurrentBlowsLabel.Name = "lblCurrentBlowsLabel"
        Me.lblCurrentBlowsLabel.Size = New System.Drawing.Size(128, 13)
        Me.lblCurrentBlowsLabel.TabIndex = 13
        Me.lblCurrentBlowsLabel.Text = "Blows on current solution:"
        '
        'lblLogCount
        '
        Me.lblLogCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblLogCount.AutoSize = True
        Me.lblLogCount.Location = New System.Drawing.Point(26, 538)
        Me.lblLogCount.Name = "lblLogCount"
        Me.lblLogCount.Size = New System.Drawing.Size(0, 13)
        Me.lblLogCount.TabIndex = 12
        '
        'lblUnitStatus
        '
        Me.lblUnitStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblUnitStatus.AutoSize = True
        Me.lblUnitStatus.Location = New System.Drawing.Point(182, 538)
        Me.lblUnitStatus.Name = "lblUnitStatus"
        Me.lblUnitStatus.Size = New System.Drawing.Size(0, 13)
        Me.lblUnitStatus.TabIndex = 15
        '
        'lblTimeTillBlow
        '
        Me.lblTimeTillBlow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTimeTillBlow.AutoSize = True
        Me.lblTimeTillBlow.Location = New System.Drawing.Point(26, 521)
        Me.lblTimeTillBlow.Name = "lblTimeTillBlow"
        Me.lblTimeTillBlow.Size = New System.Drawing.Size(80, 13)
        Me.lblTimeTillBlow.TabIndex = 11
        Me.lblTimeTillBlow.Text = "Time until blow:"
        '
        'lblCountDown
        '
        Me.lblCountDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCountDown.AutoSize = True
        Me.lblCountDown.Location = New System.Drawing.Point(103, 521)
        Me.lblCountDown.Name = "lblCountDown"
        Me.lblCountDown.Size = New System.Drawing.Size(29, 13)
        Me.lblCountDown.TabIndex = 10
        Me.lblCountDown.Text = "timer"
        '
        'txtDeviceMessage
        '
        Me.txtDeviceMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDeviceMessage.Location = New System.Drawing.Point(16, 20)
        Me.txtDeviceMessage.Multiline = True
        Me.txtDeviceMessage.Name = "txtDeviceMessage"
        Me.txtDeviceMessage.ReadOnly = True
        Me.txtDeviceMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDeviceMessage.Size = New System.Drawing.Size(433, 500)
        Me.txtDeviceMessage.TabIndex = 9
        '
        'butSwapout
        '
        Me.butSwapout.Location = New System.Drawing.Point(21, 287)
        Me.butSwapout.Name = "butSwapout"
        Me.butSwapout.Size = New System.Drawing.Size(134, 23)
        Me.butSwapout.TabIndex = 7
        Me.butSwapout.Text = "Swap Out"
        Me.butSwapout.UseVisualStyleBackColor = True
        '
        'butSwapin
        '
        Me.butSwapin.Location = New System.Drawing.Point(22, 258)
        Me.butSwapin.Name = "butSwapin"
        Me.butSwapin.Size = New System.Drawing.Size(134, 23)
        Me.butSwapin.TabIndex = 6
        Me.butSwapin.Text = "Swap In"
        Me.butSwapin.UseVisualStyleBackColor = True
        '
        'butReceiveMail
        '
        Me.butReceiveMail.Location = New System.Drawing.Point(22, 142)
        Me.butReceiveMail.Name = "butReceiveMail"
        Me.butReceiveMail.Size = New System.Drawing.Size(134, 23)
        Me.butReceiveMail.TabIndex = 2
        Me.butReceiveMail.Text = "Receive Mail"
        Me.butReceiveMail.UseVisualStyleBackColor = True
        '
        'butDeinstall
        '
        Me.butDeinstall.Location = New System.Drawing.Point(22, 200)
        Me.butDeinstall.Name = "butDeinstall"
        Me.butDeinstall.Size = New System.Drawing.Size(134, 23)
        Me.butDeinstall.TabIndex = 4
        Me.butDeinstall.Text = "Deinstall"
        Me.butDeinstall.UseVisualStyleBackColor = True
        '
        'butSendMail
        '
        Me.butSendMail.Location = New System.Drawing.Point(22, 171)
        Me.butSendMail.Name = "butSendMail"
        Me.butSendMail.Size = New System.Drawing.Size(134, 23)
        Me.butSendMail.TabIndex = 3
        Me.butSendMail.Text = "Send Mail"
        Me.butSendMail.UseVisualStyleBackColor = True
        '
        'butEarlyRecall
        '
        Me.butEarlyRecall.Location = New System.Drawing.Point(22, 229)
        Me.butEarlyRecall.Name = "butEarlyRecall"
        Me.butEarlyRecall.Size = New System.Drawing.Size(134, 23)
        Me.butEarlyRecall.TabIndex = 5
        Me.butEarlyRecall.Text = "Early Recall"
        Me.butEarlyRecall.UseVisualStyleBackColor = True
        '
        'cboRelay
        '
        Me.cboRelay.FormattingEnabled = True
        Me.cboRelay.Location = New System.Drawing.Point(19, 40)
        Me.cboRelay.MaxLength = 8
        Me.cboRelay.Name = "cboRelay"
        Me.cboRelay.Size = New System.Drawing.Size(121, 21)
        Me.cboRelay.TabIndex = 1
        Me.cboRelay.Visible = False
        '
        'lblRelay
        '
        Me.lblRelay.AutoSize = True
        Me.lblRelay.Location = New System.Drawing.Point(16, 21)
        Me.lblRelay.Name = "lblRelay"
        Me.lblRelay.Size = New System.Drawing.Size(93, 13)
        Me.lblRelay.TabIndex = 22
        Me.lblRelay.Text = "Relay/Control Box"
        Me.lblRelay.Visible = False
        '
        'grpAction
        '
        Me.grpAction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpAction.Controls.Add(Me.butConnect)
        Me.grpAction.Controls.Add(Me.butInstallRelay)
        Me.grpAction.Controls.Add(Me.butReinstate)
        Me.grpAction.Controls.Add(Me.butVehicleSwap)
        Me.grpAction.Controls.Add(Me.butContinue)
        Me.grpAction.Controls.Add(Me.butInstall)
        Me.grpAction.Controls.Add(Me.butMonitor)
        Me.grpAction.Controls.Add(Me.butSwapout)
        Me.grpAction.Controls.Add(Me.butSwapin)
        Me.grpAction.Controls.Add(Me.butEarlyRecall)
        Me.grpAction.Controls.Add(Me.butReceiveMail)
        Me.grpAction.Controls.Add(Me.butSendMail)
        Me.grpAction.Controls.Add(Me.butDeinstall)
        Me.grpAction.Location = New System.Drawing.Point(25, 38)
        Me.grpAction.Name = "grpAction"
        Me.grpAction.Size = New System.Drawing.Size(182, 558)
        Me.grpAction.TabIndex = 23
        Me.grpAction.TabStop = False
        Me.grpAction.Text = "Action"
        '
        'butConnect
        '
        Me.butConnect.Location = New System.Drawing.Point(22, 19)
        Me.butConnect.Name = "butConnect"
        Me.butConnect.Size = New System.Drawing.Size(134, 21)
        Me.butConnect.TabIndex = 14
        Me.butConnect.Text = "Connect to Device"
        Me.butConnect.UseVisualStyleBackColor = True
        '
        'butInstallRelay
        '
        Me.butInstallRelay.Location = New System.Drawing.Point(22, 88)
        Me.butInstallRelay.Name = "butInstallRelay"
        Me.butInstallRelay.Size = New System.Drawing.Size(134, 21)
        Me.butInstallRelay.TabIndex = 13
        Me.butInstallRelay.Text = "Install Relay"
        Me.butInstallRelay.UseVisualStyleBackColor = True
        '
        'butReinstate
        '
        Me.butReinstate.Location = New System.Drawing.Point(21, 345)
        Me.butReinstate.Name = "butReinstate"
        Me.butReinstate.Size = New System.Drawing.Size(134, 21)
        Me.butReinstate.TabIndex = 12
        Me.butReinstate.Text = "Re-Instate"
        Me.butReinstate.UseVisualStyleBackColor = True
        '
        'butVehicleSwap
        '
        Me.butVehicleSwap.Location = New System.Drawing.Point(22, 316)
        Me.butVehicleSwap.Name = "butVehicleSwap"
        Me.butVehicleSwap.Size = New System.Drawing.Size(134, 23)
        Me.butVehicleSwap.TabIndex = 11
        Me.butVehicleSwap.Text = "Vehicle Swap"
        Me.butVehicleSwap.UseVisualStyleBackColor = True
        '
        'butContinue
        '
        Me.butContinue.Location = New System.Drawing.Point(22, 403)
        Me.butContinue.Name = "butContinue"
        Me.butContinue.Size = New System.Drawing.Size(133, 24)
        Me.butContinue.TabIndex = 9
        Me.butContinue.Text = "Continue"
        Me.butContinue.UseVisualStyleBackColor = True
        '
        'grpEntry
        '
        Me.grpEntry.Controls.Add(Me.cboRelay)
        Me.grpEntry.Controls.Add(Me.chkMonitorCalibration)
        Me.grpEntry.Controls.Add(Me.txtRelay)
        Me.grpEntry.Controls.Add(Me.lblRelay)
        Me.grpEntry.Enabled = False
        Me.grpEntry.Location = New System.Drawing.Point(219, 198)
        Me.grpEntry.Name = "grpEntry"
        Me.grpEntry.Size = New System.Drawing.Size(162, 92)
        Me.grpEntry.TabIndex = 24
        Me.grpEntry.TabStop = False
        Me.grpEntry.Visible = False
        '
        'txtRelay
        '
        Me.txtRelay.Location = New System.Drawing.Point(18, 38)
        Me.txtRelay.Name = "txtRelay"
        Me.txtRelay.Size = New System.Drawing.Size(121, 20)
        Me.txtRelay.TabIndex = 23
        Me.txtRelay.Visible = False
        '
        'lblSwapVehicle
        '
        Me.lblSwapVehicle.AutoSize = True
        Me.lblSwapVehicle.Location = New System.Drawing.Point(396, 571)
        Me.lblSwapVehicle.Name = "lblSwapVehicle"
        Me.lblSwapVehicle.Size = New System.Drawing.Size(67, 13)
        Me.lblSwapVehicle.TabIndex = 25
        Me.lblSwapVehicle.Text = "New Vehicle"
        Me.lblSwapVehicle.Visible = False
        '
        'lstSwapVehicle
        '
        Me.lstSwapVehicle.Enabled = False
        Me.lstSwapVehicle.FormattingEnabled = True
        Me.lstSwapVehicle.Location = New System.Drawing.Point(399, 587)
        Me.lstSwapVehicle.Name = "lstSwapVehicle"
        Me.lstSwapVehicle.Size = New System.Drawing.Size(121, 21)
        Me.lstSwapVehicle.TabIndex = 24
        Me.lstSwapVehicle.Visible = False
        '
        'grpMonitors
        '
        Me.grpMonitors.Controls.Add(Me.lblMonitorList)
        Me.grpMonitors.Controls.Add(Me.lstMonitor)
        Me.grpMonitors.Location = New System.Drawing.Point(387, 198)
        Me.grpMonitors.Name = "grpMonitors"
        Me.grpMonitors.Size = New System.Drawing.Size(209, 91)
        Me.grpMonitors.TabIndex = 26
        Me.grpMonitors.TabStop = False
        Me.grpMonitors.Visible = False
        '
        'lblMonitorList
        '
        Me.lblMonitorList.AutoSize = True
        Me.lblMonitorList.Location = New System.Drawing.Point(1, 16)
        Me.lblMonitorList.Name = "lblMonitorList"
        Me.lblMonitorList.Size = New System.Drawing.Size(53, 13)
        Me.lblMonitorList.TabIndex = 23
        Me.lblMonitorList.Text = "Monitor(s)"
        Me.lblMonitorList.Visible = False
        '
        'lstMonitor
        '
        Me.lstMonitor.BackColor = System.Drawing.SystemColors.MenuBar
        Me.lstMonitor.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstMonitor.FormattingEnabled = True
        Me.lstMonitor.Location = New System.Drawing.Point(4, 37)
        Me.lstMonitor.Name = "lstMonitor"
        Me.lstMonitor.Size = New System.Drawing.Size(203, 52)
        Me.lstMonitor.TabIndex = 0
        '
        'tbutSyncTime
        '
        Me.tbutSyncTime.Name = "tbutSyncTime"
        Me.tbutSyncTime.Size = New System.Drawing.Size(171, 22)
        Me.tbutSyncTime.Text = "Sync Time"
        '
        'fServiceR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1084, 608)
        Me.Controls.Add(Me.grpMonitors)
        Me.Controls.Add(Me.grpComments)
        Me.Controls.Add(Me.lblSwapVehicle)
        Me.Controls.Add(Me.grpEntry)
        Me.Controls.Add(Me.lstSwapVehicle)
        Me.Controls.Add(Me.grpAction)
        Me.Controls.Add(Me.grpDeviceMsg)
        Me.Controls.Add(Me.grpGeneral)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1100, 643)
        Me.Name = "fServiceR"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Service"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.grpGeneral.ResumeLayout(False)
        Me.grpGeneral.PerformLayout()
        Me.grpComments.ResumeLayout(False)
        Me.grpComments.PerformLayout()
        Me.grpDeviceMsg.ResumeLayout(False)
        Me.grpDeviceMsg.PerformLayout()
        Me.grpAction.ResumeLayout(False)
        Me.grpEntry.ResumeLayout(False)
        Me.grpEntry.PerformLayout()
        Me.grpMonitors.ResumeLayout(False)
        Me.grpMonitors.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
