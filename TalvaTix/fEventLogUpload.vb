' Uploads a device event log file chosen by the user, after letting them review and correct the
' header details read from it. Choosing a file calls SetupDisplay, which reads the file into
' m_oLogFile, fills the form and shows the log in a viewer. It also enables Process.
' butProcess_Click validates the form, copies the edits into a server record and back into
' m_oLogFile, and rewrites the file. If the unit is verified for the jurisdiction, it uploads the
' file and asks the web service to process it. The jurisdiction held in m_oJurDO comes from the
' selected location and must be set before processing can succeed.
Option Explicit On
Option Infer Off

Imports PlusDataTransfer
Imports PlusCommon
Imports PlusDomain
Imports LSA_DeviceCommon
Imports PlusClientData
Imports PlusBusi
Imports PlusBusiCommon

Public Class fEventLogUpload

    ''' <summary>
    ''' Owner for the file dialog and the log viewer; with the client data it is only set by the
    ''' two-argument constructor.
    ''' </summary>
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As IClientData
    Private m_iWebUserID As WebUserID
    ''' <summary>
    ''' Cursor saved by butProcess_Click so it can be put back after the wait cursor.
    ''' </summary>
    Private m_cCursor As Cursor
    Private m_iLocationID As LocationID
    Private m_iJurisdictionID As JurisdictionID
    ''' <summary>
    ''' Starts as an empty list so the location combo can still be bound when the client is offline
    ''' or the fetch fails.
    ''' </summary>
    Private m_oLocationList As New List(Of cLocation_ListWebUserDR)
    ''' <summary>
    ''' Jurisdiction for the current location; Nothing when offline, when the lookup finds nothing,
    ''' or before any lookup has run.
    ''' </summary>
    Private m_oJurDO As JurisdictionDO
    ''' <summary>
    ''' Shared by SetupDisplay, which reads the file into it, and butProcess_Click, which writes the
    ''' edited values back to the same file.
    ''' </summary>
    Private m_oLogFile As New cEventlogFileDR

#Region " Properties "

    Public Property WebUserID() As Integer
        Get
            Return m_iWebUserID
        End Get
        Set(ByVal Value As Integer)
            m_iWebUserID = Value
        End Set
    End Property

#End Region

    '****************************  EVENT HANDLERS  ********************************


#Region " Control Events "


    Private Sub chkTampering_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTampering.CheckedChanged
        '-enforce user entering a comment
        txtTamperComment.Enabled = chkTampering.Checked
    End Sub

    ''' <summary>
    ''' Rejects text that does not parse as a non-negative whole number by clearing the box. The Tag
    ''' holds the previous reading when it is numeric, and an entry below it or more than 5000 above
    ''' it must be confirmed. For example, with Tag 40000, 45001 prompts but 45000 does not.
    ''' </summary>
    Private Sub txtOdometer_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOdometer.Leave
        Dim lOdom As Long

        ' A failed parse gives -1, so empty, too-large and negative input all take this branch.
        If IIf(Int32.TryParse(txtOdometer.Text, lOdom), lOdom, -1) < 0 Then
            MsgBox(m_oClientData.LangResource.GetTextC(1952), , m_oClientData.LangResource.GetTextC(1953)) '"Whole numbers only, please."
            Me.txtOdometer.Text = ""
            Me.txtOdometer.Focus()
            Return
        End If

        If IsNumeric(txtOdometer.Tag) Then
            If CInt(Me.txtOdometer.Text) < CInt(Me.txtOdometer.Tag) Then
                ' Odometer less than last recording, bring up message box
                If MsgBox(m_oClientData.LangResource.GetTextC(1954) & Me.txtOdometer.Text & vbNewLine & m_oClientData.LangResource.GetTextC(1956) & Me.txtOdometer.Tag & vbNewLine & m_oClientData.LangResource.GetTextC(1955), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(1958)) = MsgBoxResult.Yes Then
                    ' Once the user confirms, the numeric previous reading in Tag is replaced, so
                    ' later Leave events skip the range checks unless the new Tag text is numeric.
                    Me.txtOdometer.Tag = m_oClientData.LangResource.GetTextC(2881)

                    Exit Sub
                End If
                ' Answering No returns focus so the reading can be corrected.
                Me.txtOdometer.Focus()
            ElseIf CInt(Me.txtOdometer.Text) > (CInt(Me.txtOdometer.Tag) + 5000) Then
                ' Odometer more than 5000 miles since last recording
                If MsgBox(m_oClientData.LangResource.GetTextC(1954) & Me.txtOdometer.Text & vbNewLine & m_oClientData.LangResource.GetTextC(1957) & Me.txtOdometer.Tag & vbNewLine & m_oClientData.LangResource.GetTextC(1955), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(1958)) = MsgBoxResult.Yes Then
                    Me.txtOdometer.Tag = m_oClientData.LangResource.GetTextC(2881)
                    Exit Sub
                End If
                Me.txtOdometer.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Keeps only the characters cFormatter accepts as numeric and beeps when any were removed.
    ''' </summary>
    Private Sub txtOdometer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOdometer.TextChanged
        '-allow user to enter numeric values only
        Dim strTmp As String = ""

        For i As Integer = 0 To txtOdometer.Text.Length - 1
            If cFormatter.IsNumeric(txtOdometer.Text.Substring(i, 1)) Then
                strTmp = strTmp & txtOdometer.Text.Substring(i, 1)
            End If
        Next
        ' Assigning Text raises TextChanged again, but the filtered text then matches itself, so
        ' the recursion stops after one pass.
        If txtOdometer.Text <> strTmp Then
            txtOdometer.Text = strTmp
            Beep()
        End If

    End Sub

    ''' <summary>
    ''' Same digit filter as the odometer box, applied to the vehicle ID.
    ''' </summary>
    Private Sub txtVehicleID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtVehicleID.TextChanged
        '-allow user to enter numeric values only
        Dim strTmp As String = ""

        For i As Integer = 0 To txtVehicleID.Text.Length - 1
            If cFormatter.IsNumeric(txtVehicleID.Text.Substring(i, 1)) Then
                strTmp = strTmp & txtVehicleID.Text.Substring(i, 1)
            End If
        Next
        If txtVehicleID.Text <> strTmp Then
            txtVehicleID.Text = strTmp
            Beep()
        End If
    End Sub

    Private Sub chkOverrideServiceDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOverrideServiceDate.CheckedChanged
        ' The override date picker is only visible, and only used on processing, while the box is
        ' ticked.
        Me.dtSvcDate.Visible = DirectCast(sender, CheckBox).Checked
    End Sub

    ''' <summary>
    ''' Picking a file and pressing OK loads it at once through SetupDisplay; cancelling leaves the
    ''' form unchanged.
    ''' </summary>
    Private Sub butBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowse.Click
        '-get the event log to upload
        Dim oFileDialog As New OpenFileDialog
        With oFileDialog
            .Title = m_oClientData.LangResource.GetTextC(1959) '"Select an Event Log"
            ' Opens at the root of the system drive (Mono's SystemDirectory is "": the separator keeps it a path).
            .InitialDirectory = IO.Path.GetPathRoot(Environment.SystemDirectory & IO.Path.DirectorySeparatorChar)
            Dim sFilter As String = m_oClientData.LangResource.GetTextC(1960) '"Event log (*.evt)|*.evt"
            ' Where no text is held the lookup gives the id's name, no filter (Filter would throw): all files then.
            If sFilter.Contains("|") Then .Filter = sFilter
            .FilterIndex = 2
            .RestoreDirectory = True

            If .ShowDialog(m_fMainForm) = DialogResult.OK Then
                txtEventLogPath.Text = .FileName
                SetupDisplay()
            End If
        End With
    End Sub


    ''' <summary>
    ''' Checks run in order: required fields and numeric formats, then the next service date. Only
    ''' then is the file rewritten and sent for processing. The form closes after any server
    ''' outcome, but stays open when a check fails.
    ''' </summary>
    Private Sub butProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butProcess.Click
        '-verify all data has been entered and confirm that the unit is in the db before 
        '    processing the event log

        If String.IsNullOrEmpty(Me.txtEventLogPath.Text) Or String.IsNullOrEmpty(Me.txtClientID.Text) Or _
        String.IsNullOrEmpty(Me.txtVehicleID.Text) Or String.IsNullOrEmpty(Me.txtOdometer.Text) Or _
        String.IsNullOrEmpty(Me.txtTechNumber.Text) Or String.IsNullOrEmpty(Me.txtTechName.Text) Or _
        String.IsNullOrEmpty(Me.txtRelay.Text) Or String.IsNullOrEmpty(Me.txtSerial.Text) Or _
        String.IsNullOrEmpty(Me.txtFirstName.Text) Or Not IsNumeric(Me.txtClientID.Text) Or Not IsNumeric(Me.txtVehicleID.Text) Or not IsNumeric(Me.txtOdometer.Text) Or _
        string.IsNullOrEmpty(Me.txtLastName.Text) Then

            ' The Or operators evaluate every test, so one message covers any missing or
            ' non-numeric field.
            MsgBox(m_oClientData.LangResource.GetTextC(1961) & vbNewLine & _
                    m_oClientData.LangResource.GetTextC(1962) & vbNewLine & _
                    m_oClientData.LangResource.GetTextC(1963), MsgBoxStyle.Information, m_oClientData.LangResource.GetTextC(1968))

              Exit Sub
        End If


        '-make sure the next service date is not in the past
        If (Me.dtNextSvcDate.Value.Date < Now.Date) Then
            MsgBox(m_oClientData.LangResource.GetTextC(1964) & vbNewLine & _
                        m_oClientData.LangResource.GetTextC(1965), MsgBoxStyle.Information, m_oClientData.LangResource.GetTextC(1966))
            Exit Sub
        End If

        '-store the current cursor
        m_cCursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor

        '-update the interface
        tslStatus.Text = m_oClientData.LangResource.GetTextC(1967) '"Processing Event Log..."
        butProcess.Enabled = False
        ' Lets the status text and the disabled button repaint before the blocking web service
        ' calls.
        Application.DoEvents()

        Dim oEventlogDR As cEventLogDR

        '-process the event log
        oEventlogDR = New cEventLogDR
        With oEventlogDR
            ' The server record is typed: numeric text is converted here, and the file record
            ' below keeps most values as strings.
            .LocationID = CInt(m_iLocationID)
            .VehicleID = CType(txtVehicleID.Text, Long)
            .Mileage = CInt(txtOdometer.Text)
            .Comments = txtTechComment.Text
            .Tampering = chkTampering.Checked
            .TamperingComments = txtTamperComment.Text
            .Ccomments = txtClientComment.Text
            .RelayNum = txtRelay.Text
            .SerialNumber = txtSerial.Text
            .FileName = IO.Path.GetFileName(Me.txtEventLogPath.Text)
            .TechNum = CInt(txtTechNumber.Text)
            ' The chosen day is pushed to 11:59 PM by rebuilding it from its short date text,
            ' parsed under the current culture. Choosing a day gives that same day at 23:59.
            .NextServiceDate = CDate(dtNextSvcDate.Value.Date.ToShortDateString & " 11:59PM")
            ' Uses the ID of the selected service item, whereas the file record below stores the
            ' combo index.
            .EventlogServiceID = cboServiceID.SelectedItem.ID
            .Client_FName = txtFirstName.Text
            .Client_LName = txtLastName.Text
            .NoComm = False
            .DifferentClient = False
            .IncludeSwapOut = False
            If Me.chkOverrideServiceDate.Checked Then
                .ServiceDate = Me.dtSvcDate.Value
            Else
                ' MinValue marks that the service date was not overridden.
                .ServiceDate = [Date].MinValue
            End If

            'Address fields not currently on form and not needed for upload, so do not set.
        End With
        ' Writes the edited header back into the chosen file, so the copy uploaded below carries
        ' the user's corrections.
        With m_oLogFile
            .LocationID = CStr(m_iLocationID)
            .VehicleID = txtVehicleID.Text
            .ClientID = txtClientID.Text
            .Odometer = CUInt(txtOdometer.Text)
            .TechComments = txtTechComment.Text
            .Tampering = chkTampering.Checked
            .TamperComments = txtTamperComment.Text
            .ClientComments = txtClientComment.Text
            .RelayNumber = txtRelay.Text
            .SerialNumber = txtSerial.Text
            .TechName = txtTechName.Text
            .TechNum = txtTechNumber.Text
            .ServiceDT = Me.dtNextSvcDate.Value
            ' The index is what SetupDisplay later assigns back to SelectedIndex when this file is
            ' reopened.
            .EventLogServiceID = CUShort(Me.cboServiceID.SelectedIndex)
            .FirstName = Me.txtFirstName.Text
            .LastName = Me.txtLastName.Text
            m_oLogFile.Write_EventLog(txtEventLogPath.Text)
        End With
        Dim oDataWebService As cDataWebService = m_oClientData.Plus2WebService
        ' Needs m_oJurDO to be set. It stays Nothing when offline, when the lookup fails, or when
        ' the jurisdiction ID is 0, and then the unit is reported as not found.
        If m_oJurDO IsNot Nothing AndAlso oDataWebService.VerifyUnitExists(m_oClientData.DataWebSession_legacy, txtSerial.Text, m_oJurDO.JurisdictionID) Then
            'Add Send evt file to server's FTP/Eventlogs folder 1st
            'Whether or not to upload bad file is questionable, but it should not be added to the Unprocessed folder as a regular file to be processed. They should find the one they need to upload in the key file and upload it themselves 

            Dim oFileTransferThread As New cFileTransferThread(m_oClientData)
            ' The file is sent to the event log error area before the processing call, whatever
            ' that call returns.
            oFileTransferThread.UploadFile(txtEventLogPath.Text, FileArea.EventLogError, "", True, "")

            ' The integer result is cast to the enum; a value not listed in the cases shows no
            ' message.
            Select Case CType(oDataWebService.ProcessEventLogUploaded(m_oClientData.DataWebSession_legacy, oEventlogDR, True, m_oJurDO.JurisdictionID, m_oClientData.LoginDR.WebUserID), cEventLog.LOGPROCESS_RETURN)
                Case cEventLog.LOGPROCESS_RETURN.Success
                    MsgBox(m_oClientData.LangResource.GetTextC(1969), MsgBoxStyle.Information, m_oClientData.LangResource.GetTextC(1970))
                Case cEventLog.LOGPROCESS_RETURN.SuccessWithLocationChange
                    MsgBox(m_oClientData.LangResource.GetTextC(1971), MsgBoxStyle.Information, m_oClientData.LangResource.GetTextC(1970))
                Case cEventLog.LOGPROCESS_RETURN.SuccessWithVehicleIDChange
                    MsgBox(m_oClientData.LangResource.GetTextC(1972), MsgBoxStyle.Information, m_oClientData.LangResource.GetTextC(1970))
                Case cEventLog.LOGPROCESS_RETURN.SerialNumberInvalid
                    MsgBox(m_oClientData.LangResource.GetTextC(1974), MsgBoxStyle.Information, m_oClientData.LangResource.GetTextC(1973))
                Case cEventLog.LOGPROCESS_RETURN.Failure
                    MsgBox(m_oClientData.LangResource.GetTextC(1975), MsgBoxStyle.Information, m_oClientData.LangResource.GetTextC(1970))
            End Select
        Else
            ' Reached when there is no jurisdiction or the serial number is not verified for it;
            ' nothing is uploaded or processed.
            MsgBox(m_oClientData.LangResource.GetTextC(1976), MsgBoxStyle.Information, m_oClientData.LangResource.GetTextC(1977))
        End If

        '-reset the display
        tslStatus.Text = ""

        '-reset the cursor
        Me.Cursor = m_cCursor
        ' Closes after any attempt that got past validation, successful or not.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Fills the service combo in a fixed order; SetupDisplay's fallback index 1 relies on
    ''' MonitoringCheck being second. It then loads the user's locations when online. Process stays
    ''' disabled until a file has been loaded.
    ''' </summary>
    Private Sub fEventLogUpload_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim oItems As New List(Of PlusCommon.cTupleID)
        oItems.Add(New PlusCommon.cTupleID(EventLogServiceID.Install))
        oItems.Add(New PlusCommon.cTupleID(EventLogServiceID.MonitoringCheck))
        oItems.Add(New PlusCommon.cTupleID(EventLogServiceID.Deinstall))
        oItems.Add(New PlusCommon.cTupleID(EventLogServiceID.SwapOut))
        oItems.Add(New PlusCommon.cTupleID(EventLogServiceID.EarlyRecallReset))
        oItems.Add(New PlusCommon.cTupleID(EventLogServiceID.SwapIn))
        oItems.Add(New PlusCommon.cTupleID(EventLogServiceID.ReceiveMail))
        oItems.Add(New PlusCommon.cTupleID(EventLogServiceID.SendMail))
        oItems.Add(New PlusCommon.cTupleID(EventLogServiceID.InventoryReceive))
        cboServiceID.DataSource = oItems
        cboServiceID.DisplayMember = "Description"
        cboServiceID.ValueMember = "ID"
        ' Selects the first service item (Install) until a file supplies its own index.
        cboServiceID.SelectedIndex = 0

        '-get all locations list
        If m_oClientData.IsOnline Then
            Try
                Dim sLocationList As String = m_oClientData.LSWebService.IID_GetLocationListWebUser(m_oClientData.DataWebSession)
                m_oLocationList = cObject.FromSerialList(Of cLocation_ListWebUserDR)(sLocationList)
            Catch ex As Exception
                ' Any failure fetching locations switches the client offline and leaves the list
                ' empty.
                m_oClientData.SetOnlineStateOff()
            End Try
        End If
        cboLocations.DisplayMember = m_oClientData.LangResource.GetTextC(2882) '"LocationName"
        cboLocations.ValueMember = m_oClientData.LangResource.GetTextC(2883) '"LocationID"
        ' Bound after the member names are set; binding a non-empty list selects its first item,
        ' which runs cboLocations_SelectedIndexChanged and a jurisdiction lookup.
        cboLocations.DataSource = m_oLocationList
        butProcess.Enabled = False
    End Sub


#End Region


    '*****************************************************************************
    '****************************  PUBLIC FUNCTIONS  *****************************
    '*****************************************************************************

    Public Sub New(ByVal oMainForm As fMain, ByVal oClientData As IClientData)
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.MdiParent = oMainForm
        ' Both the owner form and the client data are required by every handler that shows
        ' messages or calls services.
        m_fMainForm = oMainForm
        m_oClientData = oClientData
    End Sub

    ''' <summary>
    ''' Runs only the designer initialization, leaving the main form and client data unset.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Reads the file chosen in txtEventLogPath into m_oLogFile, unpacking into a Temp folder under
    ''' the log photos directory. It then localizes the labels and copies the file's header into the
    ''' inputs. A failed read is reported, but the form is still filled from whatever m_oLogFile
    ''' holds.
    ''' </summary>
    Public Sub SetupDisplay()
        '-set the interface
        Dim logread As Boolean
        logread = m_oLogFile.Read_EventLog(txtEventLogPath.Text, IO.Path.Combine(m_oClientData.GetLogPhotosDir, "Temp"), Nothing)

        If logread = False Then
            MsgBox(m_oClientData.LangResource.GetTextC(1950) & txtEventLogPath.Text, MsgBoxStyle.Critical, m_oClientData.LangResource.GetTextC(1951))
        End If

        Me.Text = m_oClientData.LangResource.GetTextC(1949) ' "Event Log Upload"
        Me.lblEvtLogPath.Text = m_oClientData.LangResource.GetTextC(2826)
        Me.lblService.Text = m_oClientData.LangResource.GetTextC(2827)
        Me.lblLocation.Text = m_oClientData.LangResource.GetTextC(2828)
        Me.lblVehicleID.Text = m_oClientData.LangResource.GetTextC(2829)
        Me.lblJuridiction.Text = m_oClientData.LangResource.GetTextC(2830)
        Me.lblClientID.Text = m_oClientData.LangResource.GetTextC(2831)
        Me.lblClientComment.Text = m_oClientData.LangResource.GetTextC(2832)
        Me.lblTechComment.Text = m_oClientData.LangResource.GetTextC(2833)
        Me.lblTamperComment.Text = m_oClientData.LangResource.GetTextC(2834)
        Me.lblOdometer.Text = m_oClientData.LangResource.GetTextC(2835)
        Me.chkTampering.Text = m_oClientData.LangResource.GetTextC(2836)
        Me.lblServiceDate.Text = m_oClientData.LangResource.GetTextC(2837)
        Me.chkOverrideServiceDate.Text = m_oClientData.LangResource.GetTextC(2838)
        Me.lblNxtSvcDt.Text = m_oClientData.LangResource.GetTextC(2839)
        Me.lblTechNo.Text = m_oClientData.LangResource.GetTextC(2840)
        Me.lblTechName.Text = m_oClientData.LangResource.GetTextC(2841)
        Me.lblRelay.Text = m_oClientData.LangResource.GetTextC(2842)
        Me.lblSerial.Text = m_oClientData.LangResource.GetTextC(2843)
        Me.lblFirstName.Text = m_oClientData.LangResource.GetTextC(2844)
        Me.lblLastname.Text = m_oClientData.LangResource.GetTextC(2845)
        Me.lblSvcIDs.Text = m_oClientData.LangResource.GetTextC(2846) & vbCrLf & _
                            m_oClientData.LangResource.GetTextC(2847) & vbCrLf & _
                            m_oClientData.LangResource.GetTextC(2848) & vbCrLf & _
                            m_oClientData.LangResource.GetTextC(2849) & vbCrLf & _
                            m_oClientData.LangResource.GetTextC(2850) & vbCrLf & _
                            m_oClientData.LangResource.GetTextC(2851) & vbCrLf & _
                            m_oClientData.LangResource.GetTextC(2852) & vbCrLf & _
                            m_oClientData.LangResource.GetTextC(2853) & vbCrLf & _
                            m_oClientData.LangResource.GetTextC(2854) & vbCrLf & _
                            m_oClientData.LangResource.GetTextC(2855) & vbCrLf & _
                            m_oClientData.LangResource.GetTextC(2856) & vbCrLf & _
                            m_oClientData.LangResource.GetTextC(2857) & vbCrLf
        Me.butProcess.Text = m_oClientData.LangResource.GetTextC(2858)
        Me.butBatchZip.Text = m_oClientData.LangResource.GetTextC(2859)
        Me.butBatchEvt.Text = m_oClientData.LangResource.GetTextC(2860)

        ' The location comes from the file; the combo is matched to it further down.
        m_iLocationID = m_oLogFile.LocationID
        txtVehicleID.Text = m_oLogFile.VehicleID
        txtClientID.Text = m_oLogFile.ClientID
        txtOdometer.Text = CStr(m_oLogFile.Odometer)
        txtTechComment.Text = m_oLogFile.TechComments
        chkTampering.Checked = m_oLogFile.Tampering
        txtTamperComment.Text = m_oLogFile.TamperComments
        txtClientComment.Text = m_oLogFile.ClientComments
        txtRelay.Text = m_oLogFile.RelayNumber
        txtSerial.Text = m_oLogFile.SerialNumber
        ' Technician name and number come from the logged-in user, not from the file.
        txtTechName.Text = m_oClientData.LoginDR.FullName
        txtTechNumber.Text = CStr(m_oClientData.LoginDR.WebUserID)
        ' Deliberately in the past, so butProcess_Click refuses to run until a next service date
        ' is chosen.
        dtNextSvcDate.Value = Now.AddDays(-1.0)

        Try
            ' An index outside the combo's range throws, and the catch falls back to Monitoring
            ' Check.
            cboServiceID.SelectedIndex = m_oLogFile.EventLogServiceID
        Catch e As Exception
            cboServiceID.SelectedIndex = 1 'Monitoring Check
        End Try

        txtFirstName.Text = m_oLogFile.FirstName
        txtLastName.Text = m_oLogFile.LastName

        ' Looks up a jurisdiction only when none is held yet; an existing one is kept.
        If m_oJurDO Is Nothing Then
            UpdateJurisdictionForLocation()
        End If
        If Not IsNothing(m_oJurDO) Then
            ' Selecting the matching location raises SelectedIndexChanged, which looks up the
            ' jurisdiction again for that location.
            For Each oItem As cLocation_ListWebUserDR In Me.cboLocations.Items
                If oItem.LocationID = m_iLocationID Then
                    Me.cboLocations.SelectedItem = oItem
                End If
            Next

            txtJurisdiction.Text = m_oJurDO.Name
        End If

        ' The viewer opens modally only when the file was read, and it is disposed once closed.
        If logread Then
            With New fEventLogView(m_fMainForm, m_oClientData)
                .EventLogFile = txtEventLogPath.Text
                .Mileage = m_oLogFile.Odometer
                .ShowDialog(Me)
                .Dispose()
            End With
        End If
        ' Enables Process after any file load, including one whose read failed.
        butProcess.Enabled = True
    End Sub


    ''' <summary>
    ''' Only runs when online. A result whose JurisdictionID is 0 is treated as no jurisdiction.
    ''' When offline, or when the call throws, m_oJurDO keeps whatever it held before, and an
    ''' exception is also shown to the user.
    ''' </summary>
    Private Sub UpdateJurisdictionForLocation()
        If m_oClientData.IsOnline Then
            Try
                Dim sJurisdiction As String = m_oClientData.LSWebService.IID_GetJurisdiction_ByLocation(m_oClientData.DataWebSession, CInt(m_iLocationID))
                m_oJurDO = cObject.FromSerial(Of JurisdictionDO)(sJurisdiction)

                If (Not IsNothing(m_oJurDO)) AndAlso (m_oJurDO.JurisdictionID = 0) Then         ' No Jurisdiction found
                    m_oJurDO = Nothing
                End If

            Catch ex As Exception
                MsgBox(m_oClientData.LangResource.GetTextC(1978) & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Tracks the chosen location and refreshes its jurisdiction. The jurisdiction text is only
    ''' replaced when a jurisdiction is found, so an earlier name can remain on screen.
    ''' </summary>
    Private Sub cboLocations_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboLocations.SelectedIndexChanged
        Dim oItem As cLocation_ListWebUserDR 
        oItem = directcast(cboLocations.SelectedItem ,cLocation_ListWebUserDR)
        m_iLocationID = oItem.LocationID

        UpdateJurisdictionForLocation()

        If Not IsNothing(m_oJurDO) Then
            txtJurisdiction.Text = m_oJurDO.Name
        End If
    End Sub

End Class
