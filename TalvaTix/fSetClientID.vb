' Dialog that edits either the client ID or the vehicle ID of an FC250 device, chosen by the
' eSetType given to the constructor. The constructor casts the device, sets captions through
' SetupDisplay and preloads the text box with the current value. The save click checks the text
' for digits of a fixed length (11 for a client, 13 for a vehicle) and writes it to the device. It
' then reads the value back and reports success or failure, adding a device status message on
' success.
Imports PlusDeviceHandler
Imports PlusResource

Public Class fSetClientID

    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private m_oDevice As FC250
    ''' <summary>
    ''' Fixed at construction; selects the branch in the constructor, SetupDisplay and the save
    ''' click.
    ''' </summary>
    Private typeToSet As eSetType


    Public Enum eSetType
        CLIENT
        VEHICLE
    End Enum

    Public Sub New(ByRef Device As PlusDeviceHandler.Device, oClientData As PlusClientData.IClientData, ByVal type As eSetType)
        InitializeComponent()
        ' TryCast gives Nothing for a device of another type, which the check below catches.
        m_oDevice = TryCast(Device, FC250)
        m_oClientData = oClientData
        typeToSet = type

        ' On a failed cast the user is told and the form closes. Exit Sub skips SetupDisplay, so
        ' the controls keep their designer text.
        If TypeOf (m_oDevice) IsNot FC250 Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.RESTEXT_CLIENT_MUST_BE_IN_SERVICE_MODE_TO_SET_CLIENT_ID))
            Me.Close()
            Exit Sub
        End If

        Call SetupDisplay()

        If typeToSet = eSetType.CLIENT Then
            Me.txtClientID.Text = m_oDevice.ClientID
        ElseIf typeToSet = eSetType.VEHICLE Then
            Me.txtClientID.Text = m_oDevice.VehicleID
        End If
    End Sub

    Public Sub onSaveClick() Handles btnSetClientID.Click
        If typeToSet = eSetType.CLIENT Then
            ' Or evaluates both checks, which is harmless here. "12345678901" passes, while
            ' "1234567890a" or a 10-digit string is rejected.
            If Not IsAllDigits(Me.txtClientID.Text) Or Not (Me.txtClientID.Text.Length = 11) Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RESTEXT_CLIENT_SET_CLIENT_ID_INVALID_DIGITS))
                Exit Sub
            Else
                ' Eleven digits always fit in a Long, so CLng cannot overflow after the checks
                ' above.
                m_oDevice.ClientID = CLng(Me.txtClientID.Text)
            End If

            ' Reads the value back from the device and compares it as a Double. Numbers of 11
            ' digits are exact in a Double, so an unchanged device value is caught.
            If m_oDevice.ClientID = CDbl(Me.txtClientID.Text) Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RESTEXT_CLIENT_SUCCESSFULLY_SET_CLIENT_ID))
                m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.RESTEXT_CLIENT_SET_CLIENT_CLIENTID) + Me.txtClientID.Text, False)
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RESTEXT_CLIENT_FAILED_TO_SET_CLIENT_ID))
                Exit Sub
            End If
        ElseIf typeToSet = eSetType.VEHICLE Then
            If Not IsAllDigits(Me.txtClientID.Text) Or Not (Me.txtClientID.Text.Length = 13) Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RESTEXT_CLIENT_SET_VEHICLE_ID_INVALID_DIGITS))
                Exit Sub
            Else
                ' Stored as text rather than a number, so leading zeros in the 13 digits are kept.
                m_oDevice.VehicleID = Me.txtClientID.Text
            End If

            ' A plain string read-back comparison decides success.
            If m_oDevice.VehicleID = Me.txtClientID.Text Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RESTEXT_CLIENT_SUCCESSFULLY_SET_VEHICLE_ID))
                m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.RESTEXT_CLIENT_SET_VEHICLE_VEHICLEID) + Me.txtClientID.Text, False)
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RESTEXT_CLIENT_FAILED_TO_SET_VEHICLE_ID))
                Exit Sub
            End If
        End If
    End Sub

    Private Sub SetupDisplay()
        If typeToSet = eSetType.CLIENT Then
            Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.RESTEXT_CLIENT_SET_CLIENT_TITLE)
            Me.lblClientID.Text = m_oClientData.LangResource.GetTextC(ResTextClient.RESTEXT_CLIENT_CLIENTID_COLON)
            btnSetClientID.Text = m_oClientData.LangResource.GetTextC(ResTextClient.RESTEXT_CLIENT_SET_CLIENT_ID)
        ElseIf typeToSet = eSetType.VEHICLE Then
            ' The vehicle captions are literal English text, unlike the client branch, which uses
            ' the language resource.
            Me.Text = "Set VehicleID"
            Me.lblClientID.Text = "VehicleID:"
            btnSetClientID.Text = "Set Vehicle ID"
        End If
    End Sub

    ''' <summary>
    ''' Accepts only ASCII 0 to 9. An empty string returns True, so the callers' length checks are
    ''' what reject empty input.
    ''' </summary>
    Private Shared Function IsAllDigits(ByVal s As String) As Boolean
        For Each c As Char In s
            If c < "0"c OrElse c > "9"c Then Return False
        Next
        Return True
    End Function

End Class
