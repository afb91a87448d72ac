Partial Public Class fDebug

    ''' <summary>
    ''' Adds one device message to the message box and keeps the newest line in view, as the
    ''' device management window shows its messages.
    ''' </summary>
    Private Sub PrintDeviceMsg(ByVal sMessage As String)
        txtDeviceMessage.Text = txtDeviceMessage.Text & sMessage & vbNewLine
        txtDeviceMessage.SelectionStart = txtDeviceMessage.TextLength
        txtDeviceMessage.SelectionLength = 0
        txtDeviceMessage.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' A photo relay connects like a handset but is not serviced here (fServiceR makes the same check).
    ''' </summary>
    Private Function IsSerialPhotoRelay(ByVal sSerial As String) As Boolean
        Return LSA_DeviceCommon.cLSAX.IsSerialPhotoRelay(sSerial)
    End Function

End Class
