''' <summary>
''' Training on the connected unit: Start runs a breath alcohol test, as the client would take one,
''' and the unit's messages and the reading show in the list.
''' </summary>
Public Class fTraining

    Private WithEvents m_oDevice As PlusDeviceHandler.Device
    Private ReadOnly m_oClientData As PlusClientData.IClientData

    Public Sub New(ByVal oDevice As PlusDeviceHandler.Device, ByVal oClientData As PlusClientData.IClientData)
        InitializeComponent()
        m_oDevice = oDevice
        m_oClientData = oClientData
    End Sub

    Private Sub butStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butStart.Click
        If m_oDevice Is Nothing OrElse Not m_oDevice.IsConnected Then
            lstMessages.Items.Add("Connect the unit first.")
            Return
        End If
        butStart.Enabled = False
        Try
            m_oDevice.AlcoholTest()
        Catch ex As Exception
            lstMessages.Items.Add(ex.Message)
            m_oClientData.LogException(ex, True)
        End Try
        butStart.Enabled = True
    End Sub

    Private Sub m_oDevice_StatusMessage(ByVal sender As Object, ByVal e As PlusDeviceHandler.Device.StatusMessageEventArgs) Handles m_oDevice.StatusMessage
        If Me.InvokeRequired Then
            Me.Invoke(Sub() m_oDevice_StatusMessage(sender, e))
            Return
        End If
        lstMessages.Items.Add(e.Message)
        lstMessages.TopIndex = lstMessages.Items.Count - 1
    End Sub

    Private Sub butClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butClose.Click
        Me.Close()
    End Sub

End Class
