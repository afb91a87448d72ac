Partial Class fDebug
    Inherits System.Windows.Forms.Form

    Friend WithEvents tbutChangeIgnitionSwitchMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutChangeAlternatorSwitchMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpecialToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpecialAutoModesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutUnOverride As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutDDPService As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutFix710 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbutWarmupTimes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutRestrictedDriveTimes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbutCheckIgnitionHookup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutUpdateFirmware As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SyncDeviceClockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnitInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutSerialNumber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutServiceProvider As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutClientInformation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutCleanDevice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutDownloadDates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutEnterSleepMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CameraDiagnosticsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutDetectCamera As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutCameraLEDTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutCameraSelfTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutCaptureClientImage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutUploadClientImage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutCameraDisplaySettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutCameraUpdateSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DryGasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutDetectDryGas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutPurgeSystem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutL250 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents UploadDefaultOptionFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ForceHandsetFirmwareUpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ForceRelayFirmwareUpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ForceCameraFirmwareUpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutEventlog As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tbutOpenEventlog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutDownloadEventlog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutOption As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tbutUploadOption As System.Windows.Forms.ToolStripMenuItem
End Class
