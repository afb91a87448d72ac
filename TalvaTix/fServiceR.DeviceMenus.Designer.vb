Partial Class fServiceR
    Inherits System.Windows.Forms.Form

    Friend WithEvents tbutDebugBackupBattery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutDebugFlow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutSerialNumber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutServiceProvider As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutClientInformation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpecialAutoModesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutUnOverride As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutWarmupTimes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutCheckIgnitionHookup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtRelay As System.Windows.Forms.TextBox
    Friend WithEvents tbutSelectClient As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbutNoCommSwapDeinstall As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbutCleanDevice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lstSwapVehicle As System.Windows.Forms.ComboBox
    Friend WithEvents lblSwapVehicle As System.Windows.Forms.Label
    Friend WithEvents butVehicleSwap As System.Windows.Forms.Button
    Friend WithEvents tbutDownloadDates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents butReinstate As System.Windows.Forms.Button
    Friend WithEvents CameraDiagnosticsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents butInstallRelay As System.Windows.Forms.Button
    Friend WithEvents tbutChangeIgnitionSwitchMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutDetectCamera As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutCameraLEDTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutCameraSelfTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutCaptureClientImage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbutCableTest As System.Windows.Forms.ToolStripButton
    Friend WithEvents DryGasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutDetectDryGas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutPurgeSystem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutEnterSleepMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutOption As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tbutUpdateFirmware As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutDownloadOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtClientName As System.Windows.Forms.Label
    Friend WithEvents txtVehicle As System.Windows.Forms.Label
    Friend WithEvents txtNextServiceDt As System.Windows.Forms.Label
    Friend WithEvents butConnect As System.Windows.Forms.Button
    Friend WithEvents lblLogCount As System.Windows.Forms.Label
    Friend WithEvents txtEOPEligibleDate As System.Windows.Forms.Label
    Friend WithEvents lblEOPEligibleDate As System.Windows.Forms.Label
    Friend WithEvents lblPaidToDate As System.Windows.Forms.Label
    Friend WithEvents lblCurrentBlows As System.Windows.Forms.Label
    Friend WithEvents lblCurrentBlowsLabel As System.Windows.Forms.Label
    Friend WithEvents tbutSolution As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtPaidToDate As System.Windows.Forms.Label
    Friend WithEvents tbutTraining As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbutUploadClientImage As System.Windows.Forms.ToolStripMenuItem

End Class
