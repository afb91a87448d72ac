''' <summary>
''' The window a Quick Service runs in (fQS_Service, fFLT_Service).
''' </summary>
Public Interface iQSServiceView
    Sub ServiceStarted()
    Sub ShowMessageBox(ByVal message As String)
    Sub SetDeviceStateText(ByVal text As String)
    Sub SetupDisplay(ByVal text As String)
    Function ExitService() As Boolean
End Interface
