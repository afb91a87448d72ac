Partial Class fServiceR
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtLastCalibrationDT As System.Windows.Forms.Label
    Friend WithEvents lblLastCalibration As System.Windows.Forms.Label
    Friend WithEvents grpMonitors As System.Windows.Forms.GroupBox
    Friend WithEvents lblMonitorList As System.Windows.Forms.Label
    Friend WithEvents lblUnitStatus As System.Windows.Forms.Label
    Friend WithEvents lstMonitor As System.Windows.Forms.ListBox
    Friend WithEvents tbutEventlog As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tbutOpenEventlog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutDownloadEventlog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbutRestrictedDriveTimes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbutChangeAlternatorSwitchMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutCommandWindow As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbutCameraDisplaySettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutCameraUpdateSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutDDPService As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutSyncTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutFix710 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintVerboseCalibrationStateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FC250ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionSimulatorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RebuildEventlogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnableDLLDebuggingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SyncDeviceClockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchEngineRunTypeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetRecallFlagToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LightsRelayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetClientIDInDeviceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutL250 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents UploadDefaultOptionFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ForceHandsetFirmwareUpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ForceRelayFirmwareUpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ForceCameraFirmwareUpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetVehicleIDInDeviceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewFlexFieldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tButUpdateData As System.Windows.Forms.ToolStripButton
    Friend WithEvents HybridRelayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnableHybridRelayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisableHybridRelayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
