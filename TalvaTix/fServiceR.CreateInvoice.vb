' Drives service invoicing for a connected vehicle interlock: CreateInvoice runs eligibility
' checks, settles on an appointment (an existing one picked from a dialog, or a new one made in an
' appointment dialog), runs device and recall checks, and then opens the invoice form. It works
' through shared form fields such as m_iClientID, m_iVehicleID, m_iClientLocationID, m_oInterlock
' and m_oInvServiceItem, which earlier steps (VerifyClientDlg among them) must fill in first.
' Online, a browser dialog raises a server event; Handle_ServerEvent loads the invoice info and
' completes the invoice. On a navigation error the form goes offline and retries, either printing
' or rerunning CreateInvoice. The remaining helpers work out next-service dates, the relay combo,
' client warmup options and the device option file.
Imports System.Drawing.Imaging
Imports System.Collections.Generic
Imports System.Configuration
Imports System.Diagnostics.Debug
Imports PlusDataTransfer
Imports PlusDomain
Imports PlusBusi
Imports PlusCommon
Imports PlusBusiCommon
Imports PlusDeviceHandler
Imports Omu.ValueInjecter

Imports PlusCommon.UtilityFunctions.PasswordChecks


Partial Public Class fServiceR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every failed check ends the method early with Exit Sub, so later steps can assume that the
    ''' earlier gates passed. The order matters: eligibility and payment status come first, then
    ''' appointment choice, then the device checks, which need the final ServiceID.
    ''' </summary>
    Private Sub CreateInvoice()

        If (Not Me.CheckServiceTimeDifference) Then Exit Sub

        'Service Required
        If Not Me.CheckClientServiceRequired(m_iClientID) Then Exit Sub
        If Not Me.CheckVehicleServiceRequired(m_iVehicleID, m_iClientID) Then Exit Sub

        Dim bDisallowServicePayments As Boolean = False
        ' Starts at MinValue, so if neither branch assigns it, the date is far in the past and
        ' counts as behind on payment below.
        Dim dpaidtodt As DateTime = DateTime.MinValue


        If m_oClientData.IsOnline Then
            ' Online, both the payment restriction and the paid-to date come from the web service,
            ' scoped to the current location and jurisdiction.
            bDisallowServicePayments = m_oClientData.LSWebService.QS_GetDisallowServicePayments(CInt(m_oClientData.GetLocationIDCur), CInt(m_oClientData.GetJurisdictionID), m_oClientData.LoginDR.WebUserID)
            ' The paid-to date comes back as a JSON string and is deserialized into a DateTime.
            dpaidtodt = Newtonsoft.Json.JsonConvert.DeserializeObject(Of DateTime)(m_oClientData.LSWebService.GetVehiclePaidToDate(m_oClientData.DataWebSession, m_iVehicleID, CInt(m_oClientData.GetLocationIDCur), CInt(m_oClientData.GetJurisdictionID)))
        Else
            Dim oLocationDR As cLocationDR = m_oClientData.GetLocationDR(m_iClientLocationID)
            ' A missing location record is replaced by a new empty one, so reading
            ' DisallowServicePayments below cannot hit a null reference; the type's default values
            ' apply.
            If oLocationDR Is Nothing Then oLocationDR = New cLocationDR

            ' The snapshot is read first and then possibly refreshed by UpdateVehicleSnapshot, and
            ' PaidToDT is read only after that refresh.
            m_oVehicleSnapshot = m_oClientData.GetVehicleSnapshotBySerial(m_oInterlock.HandsetSerialNumber, m_iClientLocationID)


            'This takes care of updating the tablet cache as needed.
            UpdateVehicleSnapshot(m_oInterlock.HandsetSerialNumber)

            bDisallowServicePayments = oLocationDR.DisallowServicePayments
            dpaidtodt = m_oVehicleSnapshot.PaidToDT
        End If

        ' A paid-to date earlier than five days from now counts as behind. Example: if now is the
        ' 10th, a paid-to date of the 14th blocks service, but only when the location disallows
        ' service payments.
        If dpaidtodt < Date.Now.AddDays(5) Then
            If bDisallowServicePayments Then
                MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientIsBehindCanNotPerformService))
                Exit Sub
            End If
        End If


        ' If an existing invoice can be selected for this vehicle, the invoice is completed right
        ' away, and none of the dialogs below are shown.
        If (Me.SelectExistingInvoice(m_iVehicleID)) Then
            OnInvoiceComplete()
        Else


            Dim bDone As Boolean
            Dim eResponse As DialogResult
            Dim frmInvoice As fInvoice
            Dim fAppt As fAppointment

            ' The invoice form is built and given its fields before the appointment is chosen. The
            ' later branches then overwrite AppointmentID, ServiceID, NewVehicleID and DefaultDate
            ' on this same instance.
            frmInvoice = New fInvoice(m_fMainForm, MdiParent, m_oClientData, Me)
            AddHandler frmInvoice.DebugPrint, AddressOf Me.DebugPrint
            AddHandler frmInvoice.InvoiceComplete, AddressOf Me.frmInvoice_InvoiceComplete

            With frmInvoice
                .ClientID = m_iClientID
                .VehicleID = m_iVehicleID
                .ClientLocationID = CInt(m_iClientLocationID)
                .ClientTypeID = CInt(m_iClientTypeID)
                .SerialNumber = m_sSerialNumber
                ' The invoice number comes from the general settings location, not from the
                ' client's location.
                .NextInvoiceNumber = Me.GetNextInvoiceNumber(m_oClientData.SettingsGeneral.LocationID)
                .AppointmentID = 0 'Appointment snapshot
                .MissedAppointmentDT = Me.FindMissedAppointmentDT
                .Odometer = m_iOdometer
                .MinServiceDays = m_oLocationMe.MinServiceDays
                .EventLogServiceID = CInt(m_iEventLogServiceID)
                ' An initial ServiceID mapped from the event log service. An appointment chosen or
                ' created below replaces it.
                .ServiceID = CType(PlusData.EventLogServiceToService(CInt(m_iEventLogServiceID)), ServiceID)
                .DefaultDate = Date.Now
            End With

            Dim lAppointments As List(Of cOfflineAppointmentSnapshotDR)
            Dim lTodaysAppointments As List(Of cOfflineAppointmentSnapshotDR)
            lAppointments = m_oClientData.GetAppointmentList(m_iClientLocationID, m_iVehicleID)

            ' Keeps only scheduled appointments that begin today or later, so past scheduled
            ' appointments never show up in the selection dialog.
            lAppointments = (From x In lAppointments Where x.AppointmentStatusID = PlusDomain.AppointmentStatusID.Scheduled AndAlso Not x.BeginDT.Date < Date.Today Select x).ToList()
            lTodaysAppointments = (From x In lAppointments Where x.BeginDT.Date = Date.Today AndAlso x.AppointmentStatusID = PlusDomain.AppointmentStatusID.Scheduled Select x).ToList()
            Dim appointment As cOfflineAppointmentSnapshotDR
            ' Preselects today's first appointment. If the user closes the dialog without a
            ' selection (-1), this default is kept.
            appointment = lTodaysAppointments.FirstOrDefault


            bDone = False

            ' eResponse starts at the DialogResult default, which is not Cancel, so the loop runs
            ' at least once. It repeats until a valid appointment is picked or the dialog is
            ' cancelled.
            While Not bDone AndAlso Not eResponse = DialogResult.Cancel

                Dim dlgAppt As fAppointmentSelect = New fAppointmentSelect(m_oClientData)
                'new dialog to select from a list of appointments - discard it if cancelled

                If lTodaysAppointments.Count >= 1 Then
                    dlgAppt.AppointmentList = lTodaysAppointments
                    eResponse = dlgAppt.ShowDialog(Me)
                    If Not dlgAppt.SelectedAppointment = -1 Then
                        appointment = lTodaysAppointments.FirstOrDefault(Function(x) x.AppointmentID = dlgAppt.SelectedAppointment)
                    End If

                ElseIf (lTodaysAppointments.Count = 0) And (lAppointments.Count > 0) Then
                    dlgAppt.AppointmentList = lAppointments
                    eResponse = dlgAppt.ShowDialog(Me)
                    If Not dlgAppt.SelectedAppointment = -1 Then
                        ' In the future-appointment branch, appointment starts as Nothing because
                        ' today's list was empty, so the loop keeps showing the dialog until
                        ' something is picked or the user cancels.
                        appointment = lAppointments.FirstOrDefault(Function(x) x.AppointmentID = dlgAppt.SelectedAppointment)
                    End If
                Else
                    eResponse = DialogResult.Cancel
                End If


                If Not eResponse = DialogResult.Cancel Then
                    If appointment IsNot Nothing Then
                        ' An appointment whose service conflicts with the install status is
                        ' rejected with a message, and the loop shows the dialog again.
                        If ValidateServiceType(InstallStatus, appointment.ServiceID) Then
                            bDone = True
                        End If
                    End If

                End If

            End While

            ' Uses the selected appointment. A cancel, or no appointments at all, falls to the
            ' Else branch, which creates a new appointment.
            If appointment IsNot Nothing AndAlso Not eResponse = DialogResult.Cancel Then
                frmInvoice.AppointmentID = appointment.AppointmentID
                frmInvoice.ServiceID = appointment.ServiceID
                frmInvoice.NewVehicleID = appointment.NewVehicleID

                ' Mail locations date the invoice on the appointment's start time instead of now.
                If m_oLocationMe.Mail Then
                    frmInvoice.DefaultDate = appointment.BeginDT
                End If
                m_iNewVehicleID = appointment.NewVehicleID
                ' For an FC250 whose handset reports relay or camera install info, services that
                ' install equipment need the whole system. The message lists each device and
                ' serial, and then the handset is disconnected.
                If (TypeOf (m_oInterlock) Is FC250) AndAlso m_oRelayAndCameraInstallInfo.Count > 0 AndAlso (frmInvoice.ServiceID = ServiceID.CompleteSystem OrElse frmInvoice.ServiceID = ServiceID.ReplaceEquipment OrElse frmInvoice.ServiceID = ServiceID.InstallModule) Then
                    'if handset is needed for this service and handset info includes a relay and/or camera, show message instructing to connect handset
                    Dim sErrorMessage As String
                    sErrorMessage = m_oClientData.LangResource.GetTextC(3698)

                    For Each oItem As cUnit_RelayCameraInstallInfoDR In m_oRelayAndCameraInstallInfo
                        Dim deviceType As String = If(oItem.isRelay = True, "Relay", "Camera")
                        sErrorMessage &= vbCrLf & m_oClientData.LangResource.GetTextC(3734) & deviceType & vbTab & m_oClientData.LangResource.GetTextC(3703) & oItem.Serial
                    Next

                    sErrorMessage &= vbCrLf & m_oClientData.LangResource.GetTextC(3699)

                    MessageBox.Show(sErrorMessage, m_oClientData.LangResource.GetTextC(3688), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Disconnect(True)
                    Exit Sub
                End If


            Else
                ' No usable existing appointment, so the appointment dialog is shown modally to
                ' create one for this client and location.
                fAppt = New fAppointment(m_fMainForm, m_oClientData, Me, m_iClientID, m_iClientLocationID, Me.InstallStatus)

                With fAppt
                    .ClientTypeID = CInt(m_iClientTypeID)
                    .VehicleID = m_iVehicleID ' so the service history report will live outside the appointment dlg
                    .DefaultDate = DateTime.Now.Date
                    ' For a deinstalled unit, the dialog is opened in receive-mail mode.
                    If m_iInstallStatus = InstallStatusID.Deinstall Then
                        .FromReceiveMail = True
                    End If
                    .BringToFront()
                    .TopMost = True
                    .ShowDialog(Me)
                End With

                If fAppt.Appointment IsNot Nothing Then
                    Dim iservicejobid As Integer = 0
                    'online or no record available
                    If m_oClientData.IsOnline Then
                        ' Online, the new appointment is copied into a data record marked Kept and
                        ' sent to the web service, which returns the service job id used as the
                        ' invoice's AppointmentID.
                        Dim otmpappt = New cAppointmentDR
                        Dim oNewApt As PlusBusi.cAppointment = fAppt.Appointment
                        otmpappt.AppointmentStatusID = AppointmentStatusID.Kept
                        otmpappt.BayID = oNewApt.BayID
                        otmpappt.ServiceID = oNewApt.ServiceID
                        otmpappt.ClientID = oNewApt.ClientID
                        otmpappt.VehicleID = oNewApt.VehicleID
                        otmpappt.BeginDT = oNewApt.BeginDT
                        otmpappt.EndDT = oNewApt.EndDT
                        ' A NewVehicleID of zero converts to False and is stored as -1.
                        otmpappt.NewVehicleID = If(CBool(oNewApt.NewVehicleID), CLng(oNewApt.NewVehicleID), -1)
                        otmpappt.Note = oNewApt.Note
                        otmpappt.ReplacementCodeID = oNewApt.ReplacementCodeID

                        oNewApt = Nothing

                        Dim iUserID As Integer = m_oClientData.LoginDR.WebUserID
                        Try
                            ' Any failure here leaves iservicejobid at -1, so the check below
                            ' falls to the offline path and queues the appointment in the
                            ' manifest.
                            iservicejobid = m_oClientData.LSWebService.CreateAppointment(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, otmpappt, iUserID)
                        Catch
                            ' Intentionally set to -1 to see if it is needed and if it was created
                            iservicejobid = -1
                        End Try
                    End If

                    frmInvoice.ServiceID = CType((fAppt.Appointment.ServiceID), ServiceID)
                    frmInvoice.NewVehicleID = CLng(fAppt.Appointment.NewVehicleID)
                    m_iNewVehicleID = CLng(fAppt.Appointment.NewVehicleID)

                    If m_oLocationMe.Mail Then
                        frmInvoice.DefaultDate = fAppt.Appointment.BeginDT
                    End If

                    ' Only a positive server id is used. Offline (id 0) or a failed create (-1)
                    ' uses the local appointment id and saves the appointment to the offline
                    ' manifest for later upload.
                    If iservicejobid > 0 Then
                        frmInvoice.AppointmentID = iservicejobid
                    Else
                        'offline mode
                        frmInvoice.AppointmentID = fAppt.Appointment.AppointmentID
                        'add to offline manifest
                        m_oClientData.GetManifestWork.SaveManifestObject(ManifestItemType.Appointment, fAppt.Appointment, 0)
                    End If

                Else
                    ' If the dialog produced no appointment for a deinstalled unit, the pending
                    ' service item is set to Install and the invoice is completed. AppointmentID
                    ' is still set to 0, so the check further down disconnects and exits.
                    If m_iInstallStatus = InstallStatusID.Deinstall Then
                        'automatically do a full system install on the offline db
                        m_oInvServiceItem.ServiceID = ServiceID.Install
                        OnInvoiceComplete()
                    End If

                    frmInvoice.AppointmentID = 0
                End If


            End If


            'handset info check for complete system and replace equipment
            If (TypeOf (m_oInterlock) Is FC250) AndAlso m_oRelayAndCameraInstallInfo.Count > 0 Then
                If (frmInvoice.ServiceID = ServiceID.CompleteSystem OrElse frmInvoice.ServiceID = ServiceID.ReplaceEquipment OrElse frmInvoice.ServiceID = ServiceID.InstallModule) Then
                    Dim sErrorMessage As String
                    sErrorMessage = m_oClientData.LangResource.GetTextC(3698)

                    For Each oItem As cUnit_RelayCameraInstallInfoDR In m_oRelayAndCameraInstallInfo
                        Dim deviceType As String = If(oItem.isRelay = True, "Relay", "Camera")
                        sErrorMessage &= vbCrLf & m_oClientData.LangResource.GetTextC(3734) & deviceType & vbTab & m_oClientData.LangResource.GetTextC(3703) & oItem.Serial
                    Next

                    sErrorMessage &= vbCrLf & m_oClientData.LangResource.GetTextC(3699)

                    MessageBox.Show(sErrorMessage, m_oClientData.LangResource.GetTextC(3700), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Disconnect(True)
                    Exit Sub
                End If
            End If


            ' With only the handset connected, services that need the full installed system are
            ' refused and the handset is disconnected.
            If (m_oInterlock.HandsetOnlyState) Then
                If frmInvoice.ServiceID = ServiceID.CompleteSystem Or frmInvoice.ServiceID = ServiceID.Reinstall Or frmInvoice.ServiceID = ServiceID.Deinstall Or frmInvoice.ServiceID = ServiceID.ReplaceEquipment Or frmInvoice.ServiceID = ServiceID.ReplaceRelay Then
                    MessageBox.Show(m_oClientData.LangResource.GetTextC(3716))

                    Disconnect(True)
                    Exit Sub
                End If

                ' For FC250 handsets at or above the firmware threshold, and only online, the last
                ' known relay serial is zero-padded to seven digits and checked for a recall.
                If (TypeOf (m_oInterlock) Is FC250) AndAlso m_oClientData.IsOnline AndAlso CType(m_oInterlock, FC250).HandsetFirmwareVersion >= 1115 Then
                    'if r2.0.49, check online regardless of fawl and if there is a recall, show warning and disconnect HS
                    'if r2.0.4a and connected, check online regardless of fawl and if there is recall, show warning and disconnect the HS
                    'if r2.0.4 (firmware slightly less) and disconnected ((not connected) - check online regardless of fawl and if there is recall, show warning and disconnect the HS
                    Dim recallchk As Boolean = False
                    recallchk = CBool((m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID(), CType(m_oInterlock, FC250).GetHandsetStatus.lastKnownRelaySerialNumber.ToString.PadLeft(7, "0"c))) OrElse (m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID(), CType(m_oInterlock, FC250).GetHandsetStatus.lastKnownRelaySerialNumber.ToString.PadLeft(7, "0"c))))
                    If recallchk Then
                        MessageBox.Show("Client has a recalled device installed. Please connect the whole system and try service again.")
                        Disconnect(True)
                        Exit Sub
                    End If
                End If
            End If


            ' The camera recall check blocks service only when the recalled camera is not
            ' currently connected; when it is connected, service continues.
            If (TypeOf (m_oInterlock) Is FC250) AndAlso m_oClientData.IsOnline AndAlso CType(m_oInterlock, FC250).HandsetFirmwareVersion >= 1115 Then
                Dim recallchk As Boolean = False
                recallchk = m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID(), CType(m_oInterlock, FC250).GetHandsetStatus.lastKnownCameraSerialNumber.ToString.PadLeft(7, "0"c))
                If recallchk = True AndAlso Not m_oInterlock.CameraConnected Then
                    MessageBox.Show("Client has a recalled device installed. Please connect the whole system and try service again.")
                    Disconnect(True)
                    Exit Sub
                End If
            End If





            ' An AppointmentID of 0 means no appointment was chosen or created, so nothing else is
            ' loaded and the handset is disconnected.
            If frmInvoice.AppointmentID = 0 Then
                '{dlgChecklist, dlgPrintForms, dlgPrintInvoice) are not loaded
                Disconnect(True)
                Exit Sub
            End If

            ' A fresh adjustments list for each invoice, so adjustments from an earlier invoice
            ' are not applied to this one.
            m_adjustments = New List(Of cAdjustment)  'keep separate updates separate

            'set the EventLogServiceID
            Dim iServiceEventLogID As EventLogServiceID = m_oClientData.GetDataStatic.GetEventLogServiceXREF(frmInvoice.ServiceID)
            frmInvoice.EventLogServiceID = CInt(iServiceEventLogID)

            ' For these three jurisdictions, and only online, a service history report is opened
            ' in a browser dialog. Its ServerEvent is routed to Handle_ServerEvent, which
            ' completes the invoice when the page closes.
            If (m_oClientData.GetJurisdictionID = JurisdictionID.PatriotPA) OrElse (m_oClientData.GetJurisdictionID = JurisdictionID.PatriotNE) OrElse (m_oClientData.GetJurisdictionID = JurisdictionID.MRS5) Then
                Dim sServiceHistoryURL As String

                If m_oClientData.IsOnline Then
                    ' Builds a relative report URL from the vehicle, location, service,
                    ' appointment and the service payment id derived from the service.
                    sServiceHistoryURL = "reporting.aspx?mode=run&ID=897&VehicleID=" & CStr(m_iVehicleID) & "&LocationID=" & CStr(CInt(m_iClientLocationID)) & "&ServiceID=" & CStr(CInt(frmInvoice.ServiceID)) & "&apptid=" & frmInvoice.AppointmentID & "&servicepaymentid=" & ServiceIDToServicePaymentID(CInt(frmInvoice.ServiceID))

                    Dim fWebDialog As fWebBrowser = m_fMainForm.CreateWebBrowserDlg(sServiceHistoryURL)

                    AddHandler fWebDialog.ServerEvent, AddressOf Handle_ServerEvent

                    fWebDialog.DownloadInvoice(False, True) 'this method will raise the ServerEvent when the control has been enabled.
                End If

            End If


            ' The invoice form is stored and shown (non-modally) only when the compliance
            ' processing for this service returns True.
            If ProcessCOServicingCompliance(frmInvoice.ServiceID, frmInvoice) Then
                'only show the checklist if all compliance checks have been processed
                m_fInvoice = frmInvoice
                frmInvoice.Show()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Returns False, after showing a message, when the service conflicts with the install status.
    ''' Example: status Install with service 13 is rejected as already installed. Any status other
    ''' than Install with a non-install service is rejected too, except ReplaceCamera, which is
    ''' always allowed there.
    ''' </summary>
    Private Function ValidateServiceType(installStatus As InstallStatusID, service As Integer) As Boolean
        'req #7267
        Dim installServices = New List(Of ServiceID) From {1, 43, 13, 127} 'full system, full system/registration, replace monitoring equipment, install module (CanBUS)

        If installStatus = InstallStatusID.Install AndAlso installServices.Contains(service) Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(2760))
            Return False
        ElseIf installStatus <> InstallStatusID.Install AndAlso (Not installServices.Contains(service)) AndAlso service <> ServiceID.ReplaceCamera Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(1492))
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the relay serial from the refreshed vehicle snapshot. It returns an empty string if
    ''' the refresh fails or no relay is recorded. The iVehicleID argument is not read; the lookup
    ''' uses m_sSerialNumber.
    ''' </summary>
    Private Function GetVehicleRelay(ByVal iVehicleID As Long) As String
        'query to find the latest relay associated with the company.

        If UpdateVehicleSnapshot(m_sSerialNumber) Then
            If Not IsNothing(m_oVehicleSnapshot.RelaySerial) Then
                Return m_oVehicleSnapshot.RelaySerial.ToString
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Shows the verification dialog. Only when the user confirms does it copy the verified client
    ''' and vehicle details into the form fields and visible text boxes. A failed verification hides
    ''' the general group and returns False.
    ''' </summary>
    Private Function VerifyClientDlg(ByVal iVerifiedVehicleID As Long) As Boolean

        Dim fVerify As fClientVehicleVerify = New fClientVehicleVerify(m_fMainForm, m_oClientData, m_sSerialNumber, m_iClientID, iVerifiedVehicleID, ClientSelectionType.ClientName)
        Dim sDateFormat As String = "MM/dd/yyyy"

        fVerify.ShowDialog(Me)

        If Not fVerify.Correct Then
            grpGeneral.Visible = False
            Return False
        Else

            ' These config modes show dates day-first. All others keep month-first.
            If m_oClientData.m_oAppConfig.isConfigModeAUSProd OrElse m_oClientData.m_oAppConfig.isConfigModeAUSTest OrElse m_oClientData.m_oAppConfig.isConfigModeEUProd OrElse m_oClientData.m_oAppConfig.isConfigModeEUTest Then
                sDateFormat = "dd/MM/yyyy"
            End If

            m_iClientID = fVerify.ClientID
            m_iVehicleID = fVerify.VehicleID
            txtClientName.Text = fVerify.ClientName

            txtVehicle.Text = fVerify.VehicleName
            m_sClientFirstName = fVerify.FirstName
            m_sClientMiddleName = fVerify.MiddleName
            m_sClientLastName = fVerify.LastName
            m_sClientSuffix = fVerify.SuffixName
            m_sHomePhone = fVerify.HomePhone
            m_iOdometer = fVerify.Odometer

            ' The location must be set before PopulateMonitorList, which takes it as an argument.
            m_iClientLocationID = fVerify.ClientLocationID

            If Not cNull.IsNullVal(fVerify.EOPEligibleDate) Then txtEOPEligibleDate.Text = fVerify.EOPEligibleDate.ToString(sDateFormat)

            m_iClientTypeID = CType(fVerify.ClientTypeID, ClientTypeID)
            m_sDLNUm = fVerify.DLNum

            Me.PopulateMonitorList(m_iClientID, m_iClientLocationID)
            grpGeneral.Visible = True
            Me.ResetForm()
            ' Lets the UI repaint the newly visible group before control returns.
            Application.DoEvents()

        End If

        Return True

    End Function
    ''' <summary>
    ''' Medical waiver clients have no vehicle, so the vehicle label and box are hidden and the last
    ''' calibration controls are moved into their place. The positions are not restored for other
    ''' client types.
    ''' </summary>
    Private Sub ResetForm()
        Dim bFlg As Boolean = (m_iClientTypeID <> ClientTypeID.MedicalWaiver)

        lblVehicle.Visible = bFlg
        txtVehicle.Visible = bFlg
        If Not bFlg Then
            lblLastCalibration.Left = lblVehicle.Left
            txtLastCalibrationDT.Left = txtVehicle.Left
        End If
    End Sub

    Private Sub Handle_ServerEventDoc(ByVal sEvent As String, ByVal sEventArgs As System.Array, ByVal oSendingBrowser As fWebBrowser)

    End Sub

    ''' <summary>
    ''' Only CloseParentWindow is handled: its first argument is the invoice id. The invoice service
    ''' info is fetched as JSON, deserialized, and replaced by an empty record if null, and then the
    ''' invoice is completed and the browser closed. Any exception in these steps switches the
    ''' client to offline.
    ''' </summary>
    Private Sub Handle_ServerEvent(ByVal sEvent As String, ByVal sEventArgs As System.Array, ByVal oSendingBrowser As fWebBrowser)

        If sEvent = WebBrowserEvent.CloseParentWindow.ToString Then
            Dim injid As Integer
            Dim serJsonString As String
            Try
                injid = (CInt(sEventArgs(0)))
                serJsonString = m_oClientData.LSWebService.IID_GetInvoiceServiceInfo(m_oClientData.DataWebSession, injid, m_oClientData.GetJurisdictionID)
                m_oInvServiceItem = cObject.FromSerial(Of cInvoiceServiceInfoDR)(serJsonString)

                If m_oInvServiceItem Is Nothing Then
                    m_oInvServiceItem = New cInvoiceServiceInfoDR
                End If

                Me.OnInvoiceComplete()
                If oSendingBrowser IsNot Nothing Then oSendingBrowser.Close()
            Catch
                m_oClientData.SetOnlineStateOff()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' After a navigation error the client goes offline and the browser closes. Then the action is
    ''' retried offline: printing if the URL is the print forms page, otherwise CreateInvoice, which
    ''' now takes its offline branch.
    ''' </summary>
    Private Sub Handle_NavigateError(ByVal sURL As String, ByVal oSendingBrowser As fWebBrowser)
        m_oClientData.SetOnlineStateOff()
        oSendingBrowser.Close()

        ' IndexOf > 0 matches only when the page name appears after the first character. A match
        ' at position 0 goes to the Else branch.
        If sURL.IndexOf("PrintForms.aspx") > 0 Then
            Me.PrintDocuments()
        Else
            Me.CreateInvoice()
        End If

    End Sub

    ''' <summary>
    ''' With no service item, returns the small-datetime minimum. Otherwise the date is the stored
    ''' next service date; if that is null, it is derived from the card interval or from the earlier
    ''' of paid-to and next monitor date. Then it is pushed to 11:59pm on that day.
    ''' </summary>
    Private Function GetNextServiceDate() As DateTime

        If m_oInvServiceItem Is Nothing Then
            GetNextServiceDate = SQLHelper.SqlSmallDateTimeMin
            Exit Function
        End If

        Dim dtNextServiceDue As DateTime

        dtNextServiceDue = m_oInvServiceItem.NextServiceDate

        If cNull.IsNullVal(dtNextServiceDue) Then
            If m_oClientSnapshot.ClientHasActiveCard() Then
                Dim dtNextServiceDueTemp As Date = Now

                ' Example: now is 10:00 on the 1st with MonIntvl 30, so adding 31 days minus one
                ' second gives 09:59:59 on the 1st of the next month. This path returns directly
                ' and skips the 11:59pm step.
                dtNextServiceDueTemp = dtNextServiceDueTemp.AddDays(m_oClientSnapshot.MonIntvl + 1)
                dtNextServiceDue = dtNextServiceDueTemp.AddSeconds(-1)
                Return dtNextServiceDue
            ElseIf (m_oInvServiceItem.PaidToDate < m_oInvServiceItem.NextMonitorDate) Or m_oInvServiceItem.NextMonitorDate = Nothing Then
                dtNextServiceDue = m_oInvServiceItem.PaidToDate
            Else
                dtNextServiceDue = m_oInvServiceItem.NextMonitorDate
            End If
        End If

        If Not cNull.IsNullVal(dtNextServiceDue) Then
            ' Rebuilds the date as text to fix the time at 23:59 on the same day.
            dtNextServiceDue = CDate(dtNextServiceDue.ToShortDateString & " 11:59pm")
        End If

        Return dtNextServiceDue

    End Function


    Private Sub ReviewClientOptions()
        ' Saves a JSON copy of the options before review, so later code can compare the options
        ' against their state before the dialog.
        m_oClientOptionPrev = cObject.ToJSON(m_oClientOption)
        If Not m_iClientTypeID = ClientTypeID.MedicalWaiver Then
            ' The warmup dialog is shown only for non-FC250 interlocks, and only when the user
            ' holds the warmup settings token. AllowSave False means the edits come back through
            ' ClientOption and are not saved by the dialog.
            If (Not m_oInterlock.GetType Is GetType(FC250)) AndAlso (m_oClientData.HasToken(SecTokID.WarmupSettings)) Then
                Dim fSet As fWarmup = New fWarmup(m_fMainForm, m_oClientData, m_oClientOption, m_oInterlock)
                fSet.AllowSave = False
                fSet.ShowDialog(Me)
                m_oClientOption = fSet.ClientOption
                fSet = Nothing
            End If
        End If

    End Sub
    Private Sub LoadRelayList()
        Dim lUnits = m_oClientData.GetDataStatic.GetUnitsByLocation(m_oClientData.SettingsGeneral.LocationID)
        ' Keeps only available units of the relay, old relay, CB and handset types at the current
        ' settings location.
        Dim lfiltedredUnits = (From r As cUnit_ListDR In lUnits Where (r.UnitStatusID = UnitStatusID.Available AndAlso (r.UnitTypeID = UnitTypeID.Relay OrElse r.UnitTypeID = UnitTypeID.Relay_Old OrElse r.UnitTypeID = UnitTypeID.CB OrElse r.UnitTypeID = UnitTypeID.Handset)) Select r)
        Dim lsub = (From r As cUnit_ListDR In lfiltedredUnits Select r).ToList()
        ' A blank first entry lets the combo show no relay selected.
        lsub.Insert(0, New cUnit_ListDR With {.Serial = ""})
        BindCombo(cboRelay, lsub, "Serial", "UnitID", False)
    End Sub

    ''' <summary>
    ''' Picks the client's option setting, builds the device option file from it plus the vehicle's
    ''' engine values, and returns the file path. If no option setting is found, it returns an empty
    ''' string and builds no file.
    ''' </summary>
    Private Function GetOptionFilePath(ByVal iClientID As Long, ByVal iVehicleID As Long) As String
        Dim sSettingsFilePath As String = ""
        Dim iOptionSettingID As Integer = 0
        Dim oClient As cClient = m_oClientData.GetClientLocal(iClientID, m_iClientLocationID)
        Dim oVehicle As cVehicle

        If Not oClient Is Nothing Then
            iOptionSettingID = CInt(oClient.OptionSettingID)
        End If

        Dim oOption As OptionSetting = Nothing
        Dim lsettings As List(Of OptionSetting) = New List(Of OptionSetting)
        ' The location settings are loaded only when the client has an option setting id. With id
        ' 0, lsettings stays empty, so the default lookup below also finds nothing.
        If Not iOptionSettingID = 0 Then
            'get the option settings for the location.
            lsettings = m_oClientData.GetDataStatic.GetOptionSettingsForLocation(m_iClientLocationID)
            oOption = (From x As OptionSetting In lsettings Where x.OptionSettingID = iOptionSettingID Select x).FirstOrDefault

            'If no option setting found then use default
            If oOption Is Nothing Then oOption = m_oClientData.GetOptionSettingById(iOptionSettingID)
        End If
        If oOption Is Nothing Then
            oOption = (From x As OptionSetting In lsettings Where x.LocationID = m_iClientLocationID AndAlso x.DefaultSetting = True Select x).FirstOrDefault
        End If
        Dim odeviceSettings As New BRIDEVEL_DeviceCommon.cDeviceOptionDR

        If Not oOption Is Nothing Then
            oVehicle = m_oClientData.GetVehicleLocal(iVehicleID, m_iClientLocationID)
            If Not oVehicle Is Nothing Then
                odeviceSettings.EngineRun = oVehicle.Engine_Run
                odeviceSettings.MinTachFreq = oVehicle.MinTachFreq
                odeviceSettings.RunLevel = CDec(oVehicle.VoltRunLevel)
                odeviceSettings.RunRise = CDec(oVehicle.VoltRunRise)
            End If

            ' Copies the matching properties of the chosen option setting onto the device
            ' settings.
            StaticValueInjecter.InjectFrom(Of cObjectInjection)(odeviceSettings.Settings, oOption)

            m_oClientOption = m_oClientData.GetClientOptionLocal(iClientID, m_iClientLocationID)

            sSettingsFilePath = m_oClientData.GetPath(k_sOptionFileName)

            Dim sClientOptionFilePath As String = sSettingsFilePath
            Dim oCientOption2 As New BRIDEVEL_DeviceCommon.cClientOptionDR
            PlusDeviceHandler.Device.BuildOptionsFile(sClientOptionFilePath, odeviceSettings, oCientOption2)
            ' Kept for later use by the form, after the file has been written from the same
            ' settings.
            m_oDeviceSettings = odeviceSettings
        End If

        Return sSettingsFilePath
    End Function


End Class
