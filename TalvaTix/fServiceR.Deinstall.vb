' Runs the device deinstall and monitor (receive-mail) services for a client's vehicle on the
' service form. Each flow passes a series of gate checks, then locks the inputs and buttons, makes
' one call into the interlock device object and branches on its return value. The flows share form
' state: m_sEventLogPath is cleared before the device call, and a non-empty path on success is
' taken to mean an event log was written. m_iEventLogServiceID tags the service, m_bFinalDownload
' records the end-of-program choice and m_oInvServiceItem receives the outcome. Every early exit
' before the device call re-enables the buttons, except the refused pre-deinstall check, which
' closes the form.
Option Explicit On

Imports TalvaTix.basGeneral
Imports Microsoft.VisualBasic
Imports System
Imports System.Timers
Imports System.Windows.Forms
Imports System.IO
Imports Newtonsoft.Json

Imports PlusCommon
Imports PlusBusiCommon
Imports PlusDeviceHandler
Imports PlusDomain
Imports PlusResource
Imports PlusBusi
Imports PlusClientData
Imports PlusDataTransfer
Imports BRIDEVEL_DeviceCommon
Imports PlusBusiCommon.cArtemisHelper
Imports PlusDeviceHandler.Device

Imports PlusWebCommon

Partial Class fServiceR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deinstalls the device
    ''' </summary>
    Private Sub Deinstall()
        ' In the LS branch the message and report dialog are shown, and the method then goes on to
        ' the remaining checks. The MI branch is evaluated left to right with AndAlso, so the
        ' Yes/No prompt appears only for MI clients who are online. The comment is posted only
        ' when the answer is not Yes.
        If m_oClientData.GetJurisdictionID = JurisdictionID.LS AndAlso m_oClientSnapshot.ProgEOPEligibleDate > Date.Now Then
            MsgBox(m_oClientData.LangResource.GetTextC(3739),
                     MsgBoxStyle.OkOnly,
                     m_oClientData.LangResource.GetTextC(3740))
            'Add Unauthorized Removal template for Florida
            Dim fpw As MelmeVan.fSSRS_ReportViewer
            fpw = New MelmeVan.fSSRS_ReportViewer(False, False) With {.client = m_oClientData}
            fpw.FLUnauthorizedRemoval(m_oClientSnapshot, m_oLocationMe)
            fpw.ShowDialog(Me)
        ElseIf m_oClientData.GetJurisdictionID = PlusDomain.JurisdictionID.MI AndAlso m_oClientData.IsOnline AndAlso
               MessageBox.Show(m_oClientData.LangResource.GetTextC(3444),
                               m_oClientData.LangResource.GetTextC(3445), MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
            'Michigan SOS403 rule #2 requires a popup after deinstalls to let the user know it is mandatory that the de-install be 
            'authorized by the state. The popup fires so the user can notify the state, and a comment is added to the client account noting 
            'why the de-install was not authorized.
            m_oClientData.LSWebService.AddClientComment(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID, m_oClientData.LoginDR.FullName & " noted that the de-install on " & Date.Now.ToShortDateString() & " was not authorized by the state.")
        End If

        ' The web service returns serialized text that FromSerial turns into service-check fields.
        ' Only DeinstallAuthorized is read from it, and it is copied into the locally built fields
        ' below.
        Dim oClientServiceCheck = cObject.FromSerial(Of cServiceCheck.cServiceCheckFields)(
            m_oClientData.LSWebService.ClientServiceCheck(m_oClientData.DataWebSession, m_iVehicleID, m_oClientData.GetJurisdictionID))
        ' Identity and program values come from the vehicle snapshot. The brand is fixed to PLUS,
        ' and the config mode comes from the app config.
        Dim oServiceCheckFields As New cServiceCheck.cServiceCheckFields With {.BrandID = BrandID.PLUS,
                                                                               .ConvictionStateID = m_oVehicleSnapshot.ConvictionStateID,
                                                                               .DLNum = m_oVehicleSnapshot.DLNum,
                                                                               .DOB = m_oVehicleSnapshot.DOB,
                                                                               .FirstName = m_oVehicleSnapshot.FirstName,
                                                                               .LastName = m_oVehicleSnapshot.LastName,
                                                                               .VIN = m_oVehicleSnapshot.VIN,
                                                                               .programTypeID = m_oVehicleSnapshot.ProgramTypeID,
                                                                               .ConfigMode = m_oClientData.m_oAppConfig.GetConfigMode,
                                                                               .DeinstallAuthorized = oClientServiceCheck.DeinstallAuthorized
                                                                              }

        ' The server-side pre-deinstall check runs only when the interlock is not an HMU. HMU
        ' devices go straight to the eligibility checks.
        If Not m_oInterlock.IsHmu Then
            Dim oServiceCheck As cServiceCheck = PlusBusi.cPlusBusiBase.Create(Of cServiceCheck)(m_oClientData.GetJurInfo, Nothing)

            Dim oServiceCheckResult As cServiceCheck.cServiceCheckReturn

            oServiceCheckResult = oServiceCheck.PreDeInstallCheck(oServiceCheckFields, "PlusClient", m_oClientData.LoginDR.WebUserID)

            ' On refusal the form closes and disposes itself and the method exits at once, so
            ' nothing further may touch the form. The buttons are deliberately not re-enabled on
            ' this path.
            If oServiceCheckResult.Result = False Then
                MessageBox.Show(oServiceCheckResult.Message)
                m_oClientData.WriteLLF("DBG - Client is not authorized for deinstall. - " & oServiceCheckResult.Message)
                Me.Close()
                Me.Dispose(True)
                Exit Sub
            End If
            m_oClientData.WriteLLF("DBG - Client is authorized to deinstall. - " & oServiceCheckResult.Message)
        End If

        ' Eligibility is judged from the program end date, licence number and conviction state. A
        ' failure is reported through the device status message rather than a message box.
        If EligibleForDeinstall(m_oVehicleSnapshot.ProgEndDate, m_oVehicleSnapshot.DLNum, m_oVehicleSnapshot.ConvictionStateID) = False Then
            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(2162), False)
            EnableAllButtons()
            Exit Sub
        End If

        ' This first call passes -1 cast to EventLogServiceID. The check runs again further down
        ' with the DEINSTALL id once m_iEventLogServiceID is set.
        If VerifyProgramEligibility(CType(-1, EventLogServiceID)) = False Then
            EnableAllButtons()
            Exit Sub
        End If

        ' The method stops here if the device and PC clocks differ beyond what
        ' CheckServiceTimeDifference accepts.
        If CheckServiceTimeDifference() = False Then
            'MA Jurisdiction requirement to check the time difference between the device and this codemeter PC time
            EnableAllButtons()
            Exit Sub
        End If

        m_fMainForm.ShowStatus(m_oClientData.LangResource.GetTextC(345))

        ' The path is cleared before any device work, so the success branch only sees an event log
        ' produced by this service.
        m_sEventLogPath = ""

        m_iEventLogServiceID = EventLogServiceID.DEINSTALL

        'Allow the user to enter in information but do not allow it to be sent to the device.
        'Depending on the type of device the input boxes may not be used by the user if the
        'information is entered into the device.
        If Not VerifyProgramEligibility(m_iEventLogServiceID) Then
            Showhourglass(Me, False)
            MsgBox(m_oClientData.LangResource.GetTextC(2710), MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(2741))
            Monitor(Nothing)
            EnableAllButtons()
            Exit Sub
        End If

        ' An invoice service item is required, because every failure branch after the device call
        ' writes a ServiceID onto it and completes the invoice.
        If m_oInvServiceItem Is Nothing Then
            MsgBox(m_oClientData.LangResource.GetTextC(243), MsgBoxStyle.OkOnly)
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
            Exit Sub
        End If

        ' The method stops if no relay value is entered.
        If GetRelayValue() = "" Then
            MsgBox(m_oClientData.LangResource.GetTextC(252))
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
            Exit Sub
        End If

        ' Inputs and buttons stay locked from here through the device call. Each gate that fails
        ' below calls EnableAllButtons to undo this.
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        AllowEntryInputs(False)

        ' The path and service id are reset again just before validation and the device call.
        m_sEventLogPath = ""
        m_iEventLogServiceID = EventLogServiceID.DEINSTALL

        If ValidateBeforeService() = False Then
            Showhourglass(Me, False)
            EnableAllButtons()
            Exit Sub
        End If

        ' When CheckForPrompt returns True, the service ends without calling the device. The item
        ' is marked WarnTechSupport, the invoice is completed and the device is disconnected.
        If CheckForPrompt(ServiceID.DEINSTALL) = True Then
            m_oInvServiceItem.ServiceID = Intellilock.ServiceID.WarnTechSupport
            OnInvoiceComplete()
            Disconnect(True)
            Exit Sub
        End If

        ' The method stops if CheckForNoComm reports that the device cannot be reached.
        If CheckForNoComm() Then
            Showhourglass(Me, False)
            EnableAllButtons()
            Exit Sub
        End If

        ' The device's VehicleID is read before UnInstall, so RecordInstallChange receives the
        ' value held before the call.
        Dim strVehicleIDBefore As String = m_oInterlock.VehicleID
        Dim oIIDDeInstallObjs As New PlusDeviceHandler.Device.cIIDUninstallObjs

        'Calibration settings sent to the deinstall command
        oIIDDeInstallObjs.oCal = GetCalibrationSettings()
        ' The stability test follows the monitor-calibration checkbox. Retry is off, and photo
        ' download and the appointment id are passed through.
        oIIDDeInstallObjs.bIncludeStabilityTest = chkMonitorCalibration.Checked
        oIIDDeInstallObjs.bServiceRetry = False
        oIIDDeInstallObjs.bDownloadPhotos = m_bDownloadPhotos
        oIIDDeInstallObjs.iAppointmentID = m_oInvServiceItem.AppointmentID

        ' An FC250 device is given this form as its parent before the call.
        If TypeOf m_oInterlock Is FC250 Then
            CType(m_oInterlock, FC250).ParentForm = Me
        End If

        ' Three outcomes follow: success, calibration verification failure (eDataError) and any
        ' other status.
        Dim iStatus As PlusDeviceHandler.Device.eDeviceReturnValue = m_oInterlock.UnInstall(oIIDDeInstallObjs)

        Select Case iStatus
            Case Device.eDeviceReturnValue.eSuccess 'deinstall was successful        
                ' The relay serial is taken from the device unless it equals FR999999, ignoring
                ' case. In that case the snapshot's relay serial is used instead.
                If String.Equals(m_oInterlock.RelaySerialNumber, "FR999999", StringComparison.OrdinalIgnoreCase) Then
                    m_sRelaySerialBeforeSwap = m_oVehicleSnapshot.RelaySerial
                Else
                    m_sRelaySerialBeforeSwap = m_oInterlock.RelaySerialNumber
                End If

                RecordInstallChange(eInstallChangeType.REMOVED, strVehicleIDBefore)

                ' An empty path after a successful uninstall means no event log was produced. That
                ' path shows a message and routes the invoice to tech support.
                If Not String.IsNullOrWhiteSpace(m_sEventLogPath) Then
                    'Popup to confirm if the client's jurisdiction supports end of program downloads before sending a final upload if yes clicked 
                    Dim oFinalEventlog As RegionRuleDetailDR = m_oInterlock.GetRule(eRegionRuleID.FinalDownloadCaptureXRangeAllRecs)
                    Dim bDownloadAllEOP As Boolean = False
                    ' A missing FinalDownloadCaptureXRangeAllRecs rule counts as False. Otherwise
                    ' the rule's Value is converted with CBool.
                    If Not oFinalEventlog Is Nothing Then bDownloadAllEOP = CBool(oFinalEventlog.Value)
                    If bDownloadAllEOP Then
                        ' Only Yes sets m_bFinalDownload and rewrites the log. Any other answer
                        ' leaves the event log file untouched.
                        Dim eFinalCheck As DialogResult = MessageBox.Show(m_oClientData.LangResource.GetTextC(3437), m_oClientData.LangResource.GetTextC(3436), MessageBoxButtons.YesNo)
                        Select Case eFinalCheck
                            Case Windows.Forms.DialogResult.Yes
                                m_bFinalDownload = True
                                ' For CT_STATE conviction states a second confirmation is
                                ' required. Declining shows a notice, adds a client comment when
                                ' online and clears m_bFinalDownload.
                                If m_oClientSnapshot.ConvictionStateID = PlusDomain.RegionID.CT_STATE And m_bFinalDownload Then
                                    If MessageBox.Show(m_oClientData.LangResource.GetTextC(3646), m_oClientData.LangResource.GetTextC(3647), MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                                        MessageBox.Show(m_oClientData.LangResource.GetTextC(3648))
                                        If m_oClientData.IsOnline Then
                                            m_oClientData.LSWebService.AddClientComment(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID, m_oClientData.LoginDR.FullName & " noted that the final download on " & Date.Now.ToShortDateString() & " was not authorized by the state.")
                                        End If
                                        m_bFinalDownload = False
                                    End If
                                End If

                                ' The log is read, decrypted, deserialized, then re-encrypted to
                                ' the same path. For example, a CT user who declines has
                                ' m_bFinalDownload False, so the file is rewritten with its
                                ' original ServiceType. If they accept, it becomes
                                ' DATADOWNLOADEND.
                                Dim oEventlog As cEventLogSerializable = JsonConvert.DeserializeObject(Of cEventLogSerializable)(cCrypt.Decrypt(System.IO.File.ReadAllText(m_sEventLogPath)))
                                With oEventlog
                                    If m_bFinalDownload Then
                                        .ServiceType = EventLogServiceID.DATADOWNLOADEND
                                    End If
                                End With
                                cEventLogSerializable.EncryptEventlog(oEventlog, m_sEventLogPath)
                                ' When the device caches event logs, the cache's service type is
                                ' also set to DATADOWNLOADEND, reached by casting to FC250.
                                If m_bFinalDownload AndAlso m_oInterlock.SupportsEventlogCaching Then
                                    CType(m_oInterlock, FC250).m_oEventLogCache.ServiceType = PlusDomain.EventLogServiceID.DATADOWNLOADEND
                                End If
                            Case Else

                        End Select
                    End If

                    ' The service is marked complete before Continue and the comment inputs are
                    ' enabled.
                    MarkServiceComplete()

                    EnableShowButton(butContinue, True)
                    AllowCommentInputs(True)
                Else
                    MsgBox(m_oClientData.LangResource.GetTextC(234))
                    m_oInvServiceItem.ServiceID = Intellilock.ServiceID.WarnTechSupport
                    OnInvoiceComplete()
                End If

            ' On calibration verification failure the invoice goes to tech support and the device
            ' is disconnected.
            Case Device.eDeviceReturnValue.eDataError 'Verification of the calibrations failed 
                MsgBox(m_oClientData.LangResource.GetTextC(2717))
                m_oInvServiceItem.ServiceID = Intellilock.ServiceID.WarnTechSupport
                OnInvoiceComplete()
                Disconnect(True)
            Case Else
                ' The numeric status name is appended to the message. Unlike eDataError, this
                ' branch does not disconnect.
                MsgBox(m_oClientData.LangResource.GetTextC(238) & " " & iStatus.ToString)
                m_oInvServiceItem.ServiceID = Intellilock.ServiceID.WarnTechSupport
                OnInvoiceComplete()
        End Select

        ' The status line is cleared after every outcome of the device call.
        m_fMainForm.ShowStatus("")
    End Sub

    ''' <summary>
    ''' Requests the device to be monitored again
    ''' </summary>

    Private Sub ReceiveMail()

        ' Here the clock check runs before the invoice-item check, which is the reverse of the
        ' deinstall order.
        If CheckServiceTimeDifference() = False Then
            'MA Jurisdiction requirement to check the time difference between the device and this codemeter PC time
            EnableAllButtons()
            Exit Sub
        End If

        If m_oInvServiceItem Is Nothing Then
            MsgBox(m_oClientData.LangResource.GetTextC(243), MsgBoxStyle.OkOnly)
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
            Exit Sub
        End If

        m_fMainForm.ShowStatus(m_oClientData.LangResource.GetTextC(349))

        ' The path is cleared so the success branch can tell whether ReceiveMail wrote an event
        ' log.
        m_sEventLogPath = ""

        'Run through validation before allow entry of input
        'Allow the user to enter in information but do not allow it to be sent to the device.
        'Depending on the type of device the input boxes may not be used by the user if the
        'information is entered into the device.
        m_iEventLogServiceID = EventLogServiceID.MONITOR
        ' Eligibility is verified once, with the MONITOR service id.
        If Not VerifyProgramEligibility(m_iEventLogServiceID) Then
            Call Showhourglass(Me, False)
            EnableAllButtons()
            Exit Sub
        End If
        AllowEntryInputs(False)

        AllowCommentInputs(False)

        DisableAllButtons()
        AllowEntryInputs(False)

        If ValidateBeforeService() = False Then
            Call Showhourglass(Me, False)
            EnableAllButtons()
            Exit Sub
        End If

        ' The result of CheckForPrompt is ignored, so the service continues whatever it returns.
        CheckForPrompt(ServiceID.RECEIVEMAIL)

        If CheckForNoComm() Then
            Call Showhourglass(Me, False)
            EnableAllButtons()
            Exit Sub
        End If

        ' Only calibration settings and the stability-test flag are passed for receive mail.
        Dim oIIDReceiveMailObjs As New Device.cIIDReceiveMailObjs
        oIIDReceiveMailObjs.oCal = GetCalibrationSettings()
        oIIDReceiveMailObjs.bIncludeStabilityTest = chkMonitorCalibration.Checked

        ' As in deinstall, an FC250 device gets this form as its parent before the call.
        If TypeOf m_oInterlock Is FC250 Then
            CType(m_oInterlock, FC250).ParentForm = Me
        End If

        ' Three outcomes follow: success, eCriticalError and any other status.
        Dim iStatus As Device.eDeviceReturnValue = m_oInterlock.ReceiveMail(oIIDReceiveMailObjs)

        Select Case iStatus
            Case PlusDeviceHandler.Device.eDeviceReturnValue.eSuccess  'Receive mail successfully completed
                'Check if an event log file exists If it does not exists its deemed as the event log file didn't exists.
                If Not String.IsNullOrWhiteSpace(m_sEventLogPath) Then
                    'Popup to confirm if the client's jurisdiction supports end of program downloads before sending a final upload if yes clicked 
                    Dim oFinalEventlog As RegionRuleDetailDR = m_oInterlock.GetRule(eRegionRuleID.FinalDownloadCaptureXRangeAllRecs)
                    ' The final-download handling repeats the deinstall logic. The rule decides
                    ' whether to ask, a CT conviction state needs a second confirmation, and the
                    ' stored log's ServiceType is rewritten.
                    Dim bDownloadAllEOP As Boolean = False
                    If Not oFinalEventlog Is Nothing Then bDownloadAllEOP = CBool(oFinalEventlog.Value)
                    If bDownloadAllEOP Then
                        Dim eFinalCheck As DialogResult = MessageBox.Show(m_oClientData.LangResource.GetTextC(3437), m_oClientData.LangResource.GetTextC(3436), MessageBoxButtons.YesNo)
                        Select Case eFinalCheck
                            Case Windows.Forms.DialogResult.Yes
                                m_bFinalDownload = True
                                If m_oClientSnapshot.ConvictionStateID = PlusDomain.RegionID.CT_STATE And m_bFinalDownload Then
                                    If MessageBox.Show(m_oClientData.LangResource.GetTextC(3646), m_oClientData.LangResource.GetTextC(3647), MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                                        MessageBox.Show(m_oClientData.LangResource.GetTextC(3648))
                                        If m_oClientData.IsOnline Then
                                            m_oClientData.LSWebService.AddClientComment(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID, m_oClientData.LoginDR.FullName & " noted that the final download on " & Date.Now.ToShortDateString() & " was not authorized by the state.")
                                        End If
                                        m_bFinalDownload = False
                                    End If
                                End If

                                Dim oEventlog As cEventLogSerializable = JsonConvert.DeserializeObject(Of cEventLogSerializable)(cCrypt.Decrypt(System.IO.File.ReadAllText(m_sEventLogPath)))
                                With oEventlog
                                    If m_bFinalDownload Then
                                        .ServiceType = EventLogServiceID.DATADOWNLOADEND
                                    End If
                                End With
                                cEventLogSerializable.EncryptEventlog(oEventlog, m_sEventLogPath)
                                If m_bFinalDownload AndAlso m_oInterlock.SupportsEventlogCaching Then
                                    CType(m_oInterlock, FC250).m_oEventLogCache.ServiceType = PlusDomain.EventLogServiceID.DATADOWNLOADEND
                                End If
                            Case Else

                        End Select
                    End If

                    ' The change is recorded with the form's m_iVehicleID, not a value read from
                    ' the device before the call.
                    RecordInstallChange(eInstallChangeType.REMOVED, m_iVehicleID)

                    ' Success is reported through the device status message. MarkServiceComplete
                    ' is not called on this path.
                    m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(2161), False)
                    EnableShowButton(butContinue, True)
                    AllowCommentInputs(True)
                Else
                    MsgBox(m_oClientData.LangResource.GetTextC(234))
                    m_oInvServiceItem.ServiceID = Intellilock.ServiceID.WarnTechSupport
                    OnInvoiceComplete()
                End If
            ' eCriticalError is treated as a stability-check calibration failure: the invoice goes
            ' to tech support and the device is disconnected.
            Case PlusDeviceHandler.Device.eDeviceReturnValue.eCriticalError  'Failed due to verification of calibration failing during stability check.
                MsgBox(m_oClientData.LangResource.GetTextC(2750))

                m_oInvServiceItem.ServiceID = Intellilock.ServiceID.WarnTechSupport
                OnInvoiceComplete()
                Disconnect(True)

            ' eDataError falls into this branch in receive mail, without a disconnect.
            Case Else  'Some kind of critical error occurred.
                MsgBox(m_oClientData.LangResource.GetTextC(238) & " " & iStatus.ToString)
                m_oInvServiceItem.ServiceID = Intellilock.ServiceID.WarnTechSupport
                OnInvoiceComplete()
        End Select


        ' The status line is cleared once the device call's outcome has been handled.
        m_fMainForm.ShowStatus("")
    End Sub

End Class
