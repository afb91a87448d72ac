''' <summary>
''' The command window: sends the command typed to the connected unit and shows its answer. Set
''' PortName and Connected before showing it; it connects on the first command when the form had
''' no connection.
''' </summary>
Public Class fCmdWindow

    Private m_oDevice As PlusDeviceHandler.Device
    Private ReadOnly m_sDeviceType As String
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private m_sPortName As String = ""
    Private m_bConnected As Boolean = False

    ''' <param name="sDeviceType">The device type chosen on the main form; with no device given, the
    ''' window makes one of that type.</param>
    Public Sub New(ByVal oDevice As PlusDeviceHandler.Device, ByVal sDeviceType As String, ByVal oClientData As PlusClientData.IClientData)
        InitializeComponent()
        m_oDevice = oDevice
        m_sDeviceType = sDeviceType
        m_oClientData = oClientData
    End Sub

    Public Property PortName() As String
        Get
            Return m_sPortName
        End Get
        Set(ByVal value As String)
            m_sPortName = value
        End Set
    End Property

    Public Property Connected() As Boolean
        Get
            Return m_bConnected
        End Get
        Set(ByVal value As Boolean)
            m_bConnected = value
        End Set
    End Property

    Private Sub butSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butSend.Click
        Dim sCommand As String = txtCommand.Text.Trim()
        If sCommand = "" Then Return
        Try
            ' The same device for each type as the service forms make.
            If m_oDevice Is Nothing Then
                Select Case CInt(Val(m_sDeviceType))
                    Case PlusDeviceHandler.Device.eDeviceHandlerType.LSA100
                        m_oDevice = PlusDeviceHandler.cDeviceFactory.GetFC100(m_oClientData)
                    Case PlusDeviceHandler.Device.eDeviceHandlerType.LSA200
                        m_oDevice = PlusDeviceHandler.cDeviceFactory.GetFC200(m_oClientData)
                    Case PlusDeviceHandler.Device.eDeviceHandlerType.LSA250
                        m_oDevice = PlusDeviceHandler.cDeviceFactory.GetFC250(m_oClientData, True)
                    Case Else
                        m_oDevice = PlusDeviceHandler.cDeviceFactory.GetDeviceUnknown(m_oClientData, "")
                End Select
            End If
            If Not m_bConnected Then m_bConnected = m_oDevice.Connect(m_sPortName, "", False, False, False, False)
            txtOutput.AppendText("> " & sCommand & vbCrLf)
            If m_oDevice.SendCommand(sCommand) Then
                txtOutput.AppendText(m_oDevice.GetResponse() & vbCrLf)
            Else
                txtOutput.AppendText("(no answer)" & vbCrLf)
            End If
            txtCommand.Clear()
        Catch ex As Exception
            txtOutput.AppendText(ex.Message & vbCrLf)
            m_oClientData.LogException(ex, True)
        End Try
    End Sub

    Private Sub butClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butClose.Click
        Me.Close()
    End Sub

End Class
