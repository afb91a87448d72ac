''' <summary>
''' The window an MMU service reports to (fHMU_Service). The service runs when the view raises
''' ServiceStarted.
''' </summary>
Public Interface IMMUServiceView
    Sub ShowMessageBox(ByVal message As String)
    Sub UpdateProgress(ByVal progress As Integer, ByVal name As String, ByVal result As eServiceStepResult)
    Sub SetDeviceStateText(ByVal text As String)
    Sub BindSteps(ByVal steps As List(Of String))
    Sub SetupDisplay(ByVal text As String)
    Event ServiceStarted As EventHandler
End Interface
