' Waits for a device to start uploading wireless data and animates a status label meanwhile. The
' constructor starts the timer and opens the wireless connection if the device is not already
' connected. Each tick advances the label and closes the form once the device reports Uploading or
' the tick count passes 60.
Imports L250_DLL.L250

Public Class fMMUWirelessDataCheck
    Private m_oDevice As PlusDeviceHandler.FC250
    Private m_bCheckForWirelessData As Boolean = False
    Private m_iTimeToCheck As Object = 0
    Private m_oWirelessConnectionState As L250_DLL.L250.WirelessConnectionState

    Public Property CheckForWirelessData() As Boolean
        Get
            Return m_bCheckForWirelessData
        End Get
        Set(ByVal NewValue As Boolean)
            m_bCheckForWirelessData = NewValue
        End Set
    End Property
    Public Sub New(ByVal Device As PlusDeviceHandler.FC250)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_oDevice = Device
        Timer1.Start()

        If m_oDevice.GetWirelessConnectionState <> L250_DLL.L250.WirelessConnectionState.Connected Then
            m_oDevice.MMU_StartWdmsConnection()
        End If


    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.m_iTimeToCheck += 1
        ' When three dots are showing, the text is cut back so that this tick shows one, giving a
        ' one-two-three dot cycle.
        If Me.lblWirelessDataCheck.Text = "Checking for wireless data..." Then
            Me.lblWirelessDataCheck.Text = "Checking for wireless data"
        End If
        Me.lblWirelessDataCheck.Text = Me.lblWirelessDataCheck.Text & "."
        If ((Me.m_oDevice.GetWirelessConnectionState = L250_DLL.L250.WirelessConnectionState.Uploading) OrElse (Me.m_iTimeToCheck > 60)) Then
            Me.Close()
        End If

    End Sub

End Class
