' A form that lets a user work with a breath-interlock handset through a cLSAXR device object.
' Each action button connects to the handset, reads from it or sends to it, then disconnects in
' its Finally block, so no connection outlives a click. While connected, events raised by the
' device object append status text, update a countdown label and save calibration blows. Receiving
' a device looks up its active install by handset serial, first through the web service and
' otherwise from local static data.
#Region "Imports"

Imports System.Timers

Imports PlusCommon
Imports PlusCommon.SQLHelper
Imports PlusBusi
Imports PlusBusiCommon.cObject
Imports PlusDataTransfer
Imports PlusClientData
Imports PlusResource

#End Region

Public Class fDeviceManagement

    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As IClientData
    ''' <summary>
    ''' Set only by Connect and Disconnect. Each Finally block reads it so that Disconnect runs only
    ''' after a successful Connect.
    ''' </summary>
    Private m_bConnected As Boolean
    ''' <summary>
    ''' WithEvents wires the handlers below to this object when the constructor assigns it.
    ''' </summary>
    Private WithEvents m_oInterlock As cLSAXR
    Private m_tCountDownDataTimer As System.Timers.Timer
    ''' <summary>
    ''' The value shown in the countdown label when the device first reports a count of 1.
    ''' </summary>
    Private m_iCurrentCount As Integer = 0
    ''' <summary>
    ''' Added to every count the device reports, so the label reads this many seconds higher than
    ''' the device count.
    ''' </summary>
    Private Const k_iDelayTime As Int16 = 2

#Region "Device Data"

    ''' <summary>
    ''' Opens the handset using the comm setting and directory from general settings, and stores the
    ''' result in m_bConnected. On failure the user gets a notice, and callers skip their device
    ''' work because the flag is False.
    ''' </summary>
    Private Sub Connect()
        Dim oList As cSettingsGeneral
        Dim sPort As String = ""
        oList = m_oClientData.SettingsGeneral
        m_bConnected = m_oInterlock.Connect(oList.HandsetComm, sPort, m_oClientData.SettingsGeneral.LLFDirectory)
        If Not m_bConnected Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.TXTCLI698), , m_oClientData.LangResource.GetTextC(ResTextClient.txtCLI662_CB_Notice))
        End If
    End Sub

    ''' <summary>
    ''' Any exception from the device is swallowed. If Disconnect throws, the assignment after it is
    ''' skipped and the flag stays as it was.
    ''' </summary>
    Private Sub Disconnect()
        Try
            m_oInterlock.Disconnect()
            m_bConnected = False
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "Device Action"

    ''' <summary>
    ''' Copies owner, calibration, odometer, program and serial values from the handset into the
    ''' text boxes, but only when Connect succeeded.
    ''' </summary>
    Private Sub butViewOwner_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butViewOwner.Click
        Try
            Showhourglass(Me, True)

            Connect()
            If (m_bConnected) Then
                txtClientID.Text = m_oInterlock.ClientID
                txtFirstName.Text = m_oInterlock.FirstName
                txtLastName.Text = m_oInterlock.LastName
                txtLocationID.Text = "033"
                txtLastCalDate.Text = m_oInterlock.LastCalibrationDate
                txtOdometer.Text = m_oInterlock.Odometer
                txtProgram.Text = m_oInterlock.ProgramNumber
                txtSerial.Text = m_oInterlock.HandsetSerialNumber

                'Eventlog
                chkEventlogExists.Checked = True
            End If

        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        Finally
            If m_bConnected Then Disconnect()
            Showhourglass(Me, False)
        End Try
    End Sub

    Private Sub butInventoryReceive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butInventoryReceive.Click
        Try
            Showhourglass(Me, True)

            Connect()
            If (m_bConnected) Then
                Dim oList As cSettingsGeneral
                oList = m_oClientData.SettingsGeneral
                ' CInt throws if LocationID is not numeric. The Catch below logs it, and the
                ' Finally disconnects the handset. A False result means the handset refused the receive.
                If Not m_oInterlock.InventoryReceive(CInt(oList.LocationID)) Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.TXTCLI699))
                End If
            End If

        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        Finally
            If m_bConnected Then Disconnect()
            Showhourglass(Me, False)
        End Try
    End Sub
    ''' <summary>
    ''' Only shows a message and does not touch the device.
    ''' </summary>
    Private Sub butDiagnostic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butDiagnostic.Click
        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.TXTCLI700))
    End Sub
    Private Sub fDeviceManagement_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
    ''' <summary>
    ''' Returns the install rows for a serial. The web service is tried first when online. If that
    ''' call throws, the client is switched offline, so the local path runs. The local path also
    ''' runs when the service returns Nothing.
    ''' </summary>
    Private Function GetActiveInstallList(ByVal sSerial As String) As List(Of cInstallDR)

        Dim oList As List(Of cInstallDR) = Nothing

        If m_oClientData.IsOnline() Then
            Try
                oList = FromSerialList(Of cInstallDR)(
                    m_oClientData.LSWebService.IID_GetInstallActiveDetail_BySerial(
                        m_oClientData.DataWebSession, sSerial, m_oClientData.GetJurisdictionID()))
            Catch
                m_oClientData.SetOnlineStateOff()
            End Try
        End If

        ' Or evaluates both sides. This branch runs either when offline or when the online lookup
        ' produced no list.
        If Not m_oClientData.IsOnline() Or oList Is Nothing Then
            ' The serial comparison ignores case, so "ab12" matches an install stored as "AB12".
            oList = (From Z In m_oClientData.GetDataStatic().GetInstallList(m_oClientData.GetLocationIDCur()) Where
                     String.Equals(Z.Serial, sSerial, StringComparison.OrdinalIgnoreCase)).ToList
            ' Loads the manifest index and keeps only entries with transaction type 4, oldest
            ' first by TransactionDT.
            Dim oManifestList As List(Of cManifestItemDR) = CType(m_oClientData.GetManifestWork(), cManifestDir).LoadManifestIndex(False)
            Dim ml As List(Of cManifestItemDR) = (From Z In oManifestList Order By Z.TransactionDT _
                       Where Z.TransactionType = 4).ToList()

            For Each oItem As cManifestItemDR In ml
                ' Each entry's stored object is loaded as an event log. Entries that fail to load
                ' as one come back as Nothing and are skipped.
                Dim oEventLogDR As cEventLogDR = CType(m_oClientData.GetManifestWork(), cManifestDir).LoadTransactionObject(Of cEventLogDR)(oItem)
                If oEventLogDR IsNot Nothing Then
                    If oEventLogDR.SerialNumber = sSerial Then

                    End If
                End If
            Next
            ' Keeps only rows whose RemDate is not after SqlSmallDateTimeMin. This filter applies
            ' only to locally sourced lists, not to the web service result.
            oList = oList.Where(Function(x) x.RemDate <= SqlSmallDateTimeMin).ToList
        End If

        Return oList

    End Function

#Region "Device Events"

    ''' <summary>
    ''' Runs on each calibration blow. It saves the solution blow count and clears the countdown
    ''' display.
    ''' </summary>
    Private Sub m_oLSA_AX_CalibrateBlow() Handles m_oInterlock.CalibrateBlow
        Try

            m_oClientData.SettingsGeneral.SaveSolutionBlows()
            lblCountDown.Text = ""
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' A count of 1 starts the one-second timer only if it is not already running. For example,
    ''' Count 1 shows 2 + 1 = 3. Any other count is shown directly plus the delay, so Count 5 shows
    ''' 7. DoEvents lets the label repaint while the device is still reporting.
    ''' </summary>
    Private Sub m_oLSA_AX_CountDownTime(Count As Integer) Handles m_oInterlock.CountDownTime
        If Count = 1 Then
            If Not m_tCountDownDataTimer.Enabled Then
                m_iCurrentCount = k_iDelayTime + Count
                m_tCountDownDataTimer.Interval = 1000
                m_tCountDownDataTimer.Enabled = True
                lblCountDown.Text = m_iCurrentCount
                Application.DoEvents()
            End If
        Else
            lblCountDown.Text = Count + k_iDelayTime
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Appends each device message on its own line. It then moves the caret to the end and scrolls,
    ''' so the newest message stays visible.
    ''' </summary>
    Private Sub m_oLSA_AX_DeviceStatus(Message As String) Handles m_oInterlock.DeviceStatus
        Try

            txtDeviceMessage.Text = txtDeviceMessage.Text & Message & vbNewLine
            txtDeviceMessage.Focus()
            txtDeviceMessage.SelectionStart = txtDeviceMessage.TextLength + 1
            txtDeviceMessage.SelectionLength = 0
            txtDeviceMessage.ScrollToCaret()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub m_oLSA_AX_ForceSwapout(Message As String) Handles m_oInterlock.ForceSwapout
        Try
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.TXTCLI701), MsgBoxStyle.Exclamation)
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub m_oLSA_AX_LogDownload(FileName As String, bShowLastImage As Boolean) Handles m_oInterlock.LogDownload
    End Sub

    ''' <summary>
    ''' Opens the service form only when exactly one install matches the handset serial. If there is
    ''' no match, or more than one, the click does nothing beyond connecting and disconnecting.
    ''' </summary>
    Private Sub butReceive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butReceive.Click
        Try
            Showhourglass(Me, True)

            Connect()
            If (m_bConnected) Then
                ' The serial is read from the handset while it is connected, before the lookup may
                ' hit the web service.
                Dim InstallList As List(Of cInstallDR) = Me.GetActiveInstallList(m_oInterlock.HandsetSerialNumber)
                If (InstallList.Count > 0) Then
                    'Should always be only 1 active device for a serial
                    If (InstallList.Count = 1) Then
                        Dim f As New fServiceR(Me.m_fMainForm, Me.m_oClientData)
                        f.Show()
                        f.WindowState = FormWindowState.Maximized
                        Dim iInstallType As Int32 = InstallList(0).InstallTypeID
                        Select Case iInstallType
                            Case 1
                            Case 2
                            Case 3
                        End Select


                    End If
                End If
            End If
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        Finally
            If m_bConnected Then Disconnect()
            Showhourglass(Me, False)
        End Try
    End Sub


#End Region

#End Region

#Region "New"
    ''' <summary>
    ''' InitializeComponent must run first so the controls exist before SetupDisplay sets their
    ''' text. The device object is created with the client data so that its events reach the
    ''' handlers above.
    ''' </summary>
    Public Sub New(ByVal fParent As fMain, ByVal oClientData As IClientData)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MdiParent = fParent
        m_fMainForm = fParent
        m_oClientData = oClientData
        m_oInterlock = New cLSAXR(oClientData)
        SetupDisplay()
    End Sub

    ''' <summary>
    ''' Fills every label and button caption from the language resource. It then creates the
    ''' countdown timer with AutoReset on but disabled, so the timer runs only once the device
    ''' reports a count of 1.
    ''' </summary>
    Private Sub SetupDisplay()
        GroupBox1.Text = m_oClientData.LangResource.GetTextC(ResTextClient.txtCLI45_CB_Action)
        butReceive.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXTCLI702)
        butViewOwner.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXTCLI703)
        butInventoryReceive.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXTCLI704)
        Label1.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXTCLI705)
        Label2.Text = m_oClientData.LangResource.GetTextC(ResTextClient.txtcli51_CB_FirstName)
        Label3.Text = m_oClientData.LangResource.GetTextC(ResTextClient.txtcli50_CB_LastName)
        Label4.Text = m_oClientData.LangResource.GetTextC(ResTextClient.txtcli695_CB_LocationID)
        Label8.Text = m_oClientData.LangResource.GetTextC(ResTextClient.txtCLI26_GR_SerialNumber)
        Label5.Text = m_oClientData.LangResource.GetTextC(ResTextClient.txtcli532_CB_LastCalibrationDate)
        Label7.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXTCLI83)
        Label9.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXTCLI706)
        lblTimeTillBlow.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXTCLI707)
        grpDeviceMsg.Text = m_oClientData.LangResource.GetTextC(ResTextClient.txtCLI703_CB_DeviceMessageIn)
        m_tCountDownDataTimer = New System.Timers.Timer()
        m_tCountDownDataTimer.AutoReset = True
        m_tCountDownDataTimer.Enabled = False

    End Sub


#End Region

End Class
