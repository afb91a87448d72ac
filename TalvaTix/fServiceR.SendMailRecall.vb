' Runs two device services from the service form, send mail and early recall, and builds event log
' header records. Both services pass the same gates in order: the service time check, program
' eligibility (m_iEventLogServiceID must be set first), an appointment, an options file and
' ValidateBeforeService. Each then snapshots the relay value, optionally reports wireless camera
' status, fills a parameter object and hands it to m_oInterlock. On success the form sets FC250
' unit type config, may auto-invoice, restores the relay value and records the install change.
' Continue is offered only when m_sEventLogPath, cleared at the start of each run, is set after
' the device call; most failures downgrade the appointment to DeviceEMS and complete the invoice.
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusDeviceHandler.Device
Imports PlusBusiCommon
Imports PlusBusi
Imports PlusCommon
Imports PlusDomain
Imports PlusClientData
Imports PlusClientData.cClientData.enumClientDataConstants
Imports PlusResource
Imports TaldeTo
Imports SharedBusi
Imports SharedBusiCommon
Imports System.IO
Imports System.Deployment.Application
Imports System.ServiceModel
Imports Renci.SshNet
Imports ComponentGo.BusinessObjects
Imports System.Threading
Imports System.Drawing.Printing
Imports UnifiedBusiness
Imports UnifiedBusiness.FirmwareRevision
Imports TalvaTix.cLocationMgr
Imports UnifiedBusiness.Models
Imports UnifiedBusiness.Operations
Imports UnifiedLocalRepository
Imports BELVIZA
Imports BRIDEVEL_DeviceCommon
Imports Newtonsoft.Json
Imports PlusWebCommon.WebServices.UnifiedWebService.DownloadService


Partial Public Class fServiceR
    Inherits System.Windows.Forms.Form

#Region "Send Mail"
    ''' <summary>
    ''' Runs the send mail service against the connected interlock, from pre-checks through device
    ''' communication to invoicing and the Continue step.
    ''' </summary>
    Private Sub SendMail()

        ' A failed time check only re-enables the buttons; the status text, the inputs and the
        ' appointment are left untouched.
        If Not CheckServiceTimeDifference() Then
            EnableAllButtons()
            Exit Sub
        End If

        m_fMainForm.ShowStatus(m_oClientData.LangResource.GetTextC(ResTextClient.AttemptingSendMail))

        ' Cleared so that a path left over from an earlier service on this form cannot satisfy the
        ' event log check after the device call; the path has to be set again during this run
        ' before Continue is offered.
        m_sEventLogPath = ""

        ' NOTE: Set the serviceID here BEFORE VerifyProgramEligibility is called
        m_iEventLogServiceID = EventLogServiceID.SendMail
        ' A False result ends the run with the hourglass cleared; no device communication has
        ' happened yet and the appointment is not changed.
        If VerifyProgramEligibility(m_iEventLogServiceID) = False Then
            basGeneral.Showhourglass(Me, False)
            EnableAllButtons()
            Exit Sub
        End If

        ' Every later branch reads or writes m_oInvServiceItem (AppointmentID, ServiceID), so a
        ' missing appointment must end the run before any inputs are locked.
        If m_oInvServiceItem Is Nothing Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentIsMissing))
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
            Exit Sub
        End If

        ' Inputs and buttons stay locked while the service runs; every exit re-enables the
        ' buttons, but the comment inputs come back only on paths that offer Continue.
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        AllowEntryInputs(False)

        'Show error message and end process immediately as device options file is mandatory for all
        'FC250, FC150, FC850 devices.

        'Added null or whitespace check to ensure properly formatted optionsFile prior to attempting service routine
        If String.IsNullOrWhiteSpace(m_optionsFile) Then
            ' Unlike the earlier exits, this one reclassifies the appointment as the DeviceEMS
            ' service and completes the invoice, so the visit is billed as that service and not as
            ' send mail.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.OptionsFileDoesNotExist))
            m_oInvServiceItem.ServiceID = ServiceID.DeviceEMS
            OnInvoiceComplete()
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
            Exit Sub
        End If

        ' Runs only in the send mail path, before validation; EarlyRecall goes straight to
        ' ValidateBeforeService.
        ReviewClientOptions()

        If ValidateBeforeService() = False Then
            basGeneral.Showhourglass(Me, False)
            EnableAllButtons()
            Exit Sub
        End If

        Dim sRelayValue As String
        sRelayValue = GetRelayValue()

        CheckForPrompt(ServiceID.SendMail)

        ' Serials come from the vehicle snapshot, that is from the stored records and not from the
        ' device, and reach the device through installedDevices.
        Dim oDeviceSet As New DeviceSet
        oDeviceSet.HandsetSerial = m_oVehicleSnapshot.Serial
        oDeviceSet.RelaySerial = m_oVehicleSnapshot.RelaySerial
        oDeviceSet.CameraSerial = m_oVehicleSnapshot.CameraSerial

        'Wireless camera check			
        If m_oClientData.IsOnline() AndAlso m_oInterlock.CameraConnected AndAlso m_oInterlock.IsWirelessCamera() AndAlso m_oClientData.IsOnline() AndAlso Not ClientLocationIsAustralia() Then
            ' Runs only when online, with a wireless camera connected and the client location not
            ' Australia. bGoodIMEI starts True and becomes False once the failure record has been
            ' filled, even if saving that record then throws.
            Dim bGoodIMEI As Boolean = True

            m_oClientData.WriteLLF("DBG - Wireless camera detected. Checking for wireless data.")

            ' When the web service finds no wireless data for the camera serial, a device failure
            ' row is built with DeviceFailureID 0, the current time and the general settings
            ' location; any exception while saving it is dropped.
            If Not m_oClientData.LSWebService.CheckForWirelessData(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oInterlock.CameraSerialNumber, 5, "IID") Then
                m_oClientData.WriteLLF("DBG - No wireless data found.")

                Try
                    Dim oFailureDR As New cDeviceFailureDR

                    With oFailureDR
                        .DeviceFailureID = 0
                        If m_oInvServiceItem IsNot Nothing Then
                            .AppointmentID = m_oInvServiceItem.AppointmentID
                        Else
                            .AppointmentID = 0
                        End If
                        .SerialNumber = m_oInterlock.CameraSerialNumber
                        .Message = "Camera wireless data check failed."
                        .DeviceFailureDT = Date.Now
                        .LocationID = m_oClientData.SettingsGeneral.LocationID
                    End With

                    bGoodIMEI = False
                    SaveDeviceFailure(oFailureDR)
                Catch ex As Exception
                    ' Nothing can really be done, so just swallow the error.
                End Try
            End If

            ' IMEI is reported only for FC250 units whose camera firmware version is at least
            ' 1090: 1089 skips the call and 1090 makes it. bGoodIMEI tells the web service whether
            ' the wireless data check passed.
            If TypeOf m_oInterlock Is FC250 Then
                If CType(m_oInterlock, FC250).CameraFirmwareversion >= 1090 Then
                    m_oClientData.LSWebService.UpdateIMEINumber(m_oClientData.DataWebSession, CType(m_oInterlock, FC250).GetIMEINumber(), CType(m_oInterlock, FC250).CameraSerialNumber, bGoodIMEI, m_oClientData.LoginDR.WebUserID, m_oClientData.GetLocationIDCur(), m_oClientData.GetJurisdictionID)
                End If
            End If
        End If

        ' Firmware check applies to FC250 only and exists only in the send mail path. An
        ' Unsuccessful result ends the service as DeviceEMS; any other result continues after a
        ' fixed 5000 ms pause on the UI thread. If the repository cannot be loaded, the device
        ' only shows a message and the service goes on.
        If TypeOf m_oInterlock Is FC250 Then
            Dim repository As FirmwareRevisionRepository = Nothing
            If UnifiedLocalRepositoryManager.GetFirmwareRevisionsFromRepository(repository) Then
                If m_oInterlock.CheckForFirmwareUpdateFromRepository(repository) = eFirmwareUpdateResult.Unsuccessful Then
                    m_oInvServiceItem.ServiceID = ServiceID.DeviceEMS
                    OnInvoiceComplete()
                    m_fMainForm.ShowStatus("")
                    EnableAllButtons()
                    Exit Sub
                End If
                Thread.Sleep(5000)
            Else
                m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.DevFirmwareReplUtilNotFound), False)
            End If

        End If
        ' Bundles the form's client, vehicle, calibration and option state for the device call.
        ' For IID client types the starter and horn tests are forced False; for other types they
        ' follow the location's force settings.
        Dim oSend As New cIIDSendMailObjs
        oSend.bIncludeCalibration = chkMonitorCalibration.Checked
        oSend.iClientID = m_iClientID
        oSend.dtNextServiceDate = GetNextServiceDate()
        oSend.iOdometer = m_iOdometer
        oSend.oDeviceOptions = m_oDeviceSettings
        oSend.oClientOptions = m_oClientOption
        oSend.sFirstName = m_sClientFirstName
        oSend.sMiddleName = m_sClientMiddleName
        oSend.sLastName = m_sClientLastName
        oSend.sSuffixName = m_sClientSuffix
        oSend.sRelaySerial = sRelayValue
        oSend.oCal = GetCalibrationSettings()
        oSend.sSerialNumber = m_sSerialNumber
        oSend.bStarterTest = If(m_iClientTypeID = ClientTypeID.iid, False, m_oLocationMe.StarterRelayForce)
        oSend.bHornTest = If(m_iClientTypeID = ClientTypeID.iid, False, m_oLocationMe.HornRelayForce)
        oSend.iVehicleID = m_iVehicleID
        oSend.installedDevices = oDeviceSet
        oSend.iFeeGroupTypeID = m_iClientFeeGroupTypeID
        oSend.FailedStabilityCausesSwap = m_bFailedStabilityCausesSwap
        oSend.iAppointmentID = m_oInvServiceItem.AppointmentID
        oSend.bHasCameraInstalled = m_bHasCameraInstalled
        If TypeOf m_oInterlock Is FC250 Then
            ' FC250 receives this form as its parent before SendMail is called.
            CType(m_oInterlock, FC250).ParentForm = Me
        End If
        ' Blocking device call. Its result picks one of three branches below: Successful,
        ' UserCancel, or any other value treated as an error.
        Dim eDeviceReturnValue As eDeviceReturnValue = m_oInterlock.SendMail(oSend)

        If eDeviceReturnValue = Device.eDeviceReturnValue.Successful Then
            If m_oClientData.IsOnline AndAlso m_bConnected AndAlso TypeOf (m_oInterlock) Is FC250 Then
                ' Starts at 0. If the web lookup throws, a fixed per-brand fallback is chosen, and
                ' a brand matching none of the three leaves 0. Finally applies whatever value
                ' results, so the manufacturer config is set whether or not the lookup succeeded.
                Dim lUnitType As Object = 0
                Try
                    lUnitType = m_oClientData.LSWebService.IID_GetUnitType(m_oInterlock.HandsetSerialNumber, m_oClientData.GetJurisdictionID)
                Catch ex As Exception
                    If m_oClientData.LoginDR.BrandId = PlusDomain.BrandID.iid Then
                        lUnitType = 50
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to Guardian")
                    End If
                    If m_oClientData.LoginDR.BrandId = PlusDomain.BrandID.CydeZo Then
                        lUnitType = 46
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to CydeZo")
                    End If
                    If m_oClientData.LoginDR.BrandId = PlusDomain.BrandID.Alremex Then
                        lUnitType = 56
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to Alremex")
                    End If
                Finally
                    CType(m_oInterlock, FC250).SetManufacturerConfigFromUnitType(lUnitType)
                End Try
            End If
            'Auto invoicing of Monitor Calibration on CO Install
            Try
                ' Only EndpointNotFoundException is caught here, with the same message as a failed
                ' invoice. Other web service exceptions are not handled in this block.
                If m_oClientData.IsOnline AndAlso m_oClientData.LSWebService.CheckDirectPayEnabled(m_oClientData.DataWebSession, m_oClientSnapshot.FeeGroupID, m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID, m_iClientID, ServiceID.SendMail) Then
                    ' Indigent clients get no voucher, except in New Mexico.
                    If m_oClientSnapshot.Indigent = True AndAlso m_oClientData.GetJurisdictionID <> JurisdictionID.NM Then
                        MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.VoucherNotIssuedThisClientIsIndigent_), m_oClientData.LangResource.GetTextC(ResTextClient.Warning_), MessageBoxButtons.OK)
                    Else
                        ' A returned invoice id above 0 opens the invoice report; 0 or less shows
                        ' the invoice error message.
                        Dim iContInvID As Integer = m_oClientData.LSWebService.SaveContractorInvoice(m_oClientData.DataWebSession, m_iClientID, m_iVehicleID, m_oClientData.GetLocationIDCur, m_oInterlock.LogServiceDate, ServiceID.SendMail, m_oClientData.LoginDR.WebUserID, m_oClientData.GetJurisdictionID)

                        If iContInvID > 0 Then
                            ' Builds a relative report address from the invoice data. For client
                            ' 123, location 7 and invoice 4501 it contains
                            ' "ClientID=123&SPIDs=7&...&ContractorInvoiceID=4501". Enum values
                            ' concatenate as their numbers, and BeginDT uses the current culture's
                            ' short date format.
                            Dim sAddress As String = "reporting.aspx?mode=run&ID=816&ClientID=" & m_iClientID & "&SPIDs=" & m_oClientData.GetLocationIDCur() & "&BeginDT=" & m_oInterlock.LogServiceDate.ToShortDateString() & "&ServiceID=" & ServiceID.SendMail & "&ContractorInvoiceID=" & iContInvID & "&VehicleID=" & m_iVehicleID & "&ServicePaymentID=" & enumServicePaymentID.DeviceMonitorCalibration

                            Dim frmBrowser As fWebBrowser = m_fMainForm.CreateWebBrowserDlg(sAddress)
                            ' The handler is attached before the download so that server events
                            ' raised by the browser dialog reach this form.
                            AddHandler frmBrowser.ServerEvent, AddressOf Handle_ServerEvent
                            frmBrowser.DownloadInvoice(True, False)
                        Else
                            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.ErrorGeneratingAutomaticInvoiceForMonitorCalibration), m_oClientData.LangResource.GetTextC(ResTextClient.MonitorCal))
                        End If
                    End If
                End If
            Catch ex As EndpointNotFoundException
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.ErrorGeneratingAutomaticInvoiceForMonitorCalibration), m_oClientData.LangResource.GetTextC(ResTextClient.MonitorCal))
                m_oClientData.LogException(ex, False)
            End Try

            PostInstallLikeServiceCOInstallCheck()

            If sRelayValue <> GetRelayValue() Then
                SetRelayValue(sRelayValue)
            End If

            ' Client options are saved before the install change is recorded as SendMail.
            SaveClientOption()
            RecordInstallChange(eInstallChangeType.SendMail, m_iVehicleID)

            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.SendMailCompleted), False)

            ' A non-empty event log path enables Continue and reopens the comment inputs. Without
            ' it the visit is downgraded to DeviceEMS and Continue stays hidden.
            If String.IsNullOrWhiteSpace(m_sEventLogPath) = False Then
                EnableShowButton(butContinue, True)
                AllowCommentInputs(True)
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.EventLogDoesNotExist))
                m_oInvServiceItem.ServiceID = ServiceID.DeviceEMS
                OnInvoiceComplete()
            End If

        ElseIf eDeviceReturnValue = Device.eDeviceReturnValue.UserCancel Then
            ' A technician cancel downgrades the visit and also disconnects the device; the
            ' generic error branch below does not disconnect.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.UserCancelled))
            m_oInvServiceItem.ServiceID = ServiceID.DeviceEMS
            OnInvoiceComplete()

            Disconnect(True)
        Else
            ' Appends the enum member name of the device result to the localized error text.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.Error_OnEarlyRecall) & " " & eDeviceReturnValue.ToString)
            m_oInvServiceItem.ServiceID = ServiceID.DeviceEMS
            OnInvoiceComplete()
        End If

        ' Clears the status on every path that reaches the end, including success.
        m_fMainForm.ShowStatus("")

    End Sub
#End Region

#Region "Early Recall"
    ''' <summary>
    ''' Runs the early recall service. It follows the same gate and wireless sequence as SendMail
    ''' but has no ReviewClientOptions, no CheckForPrompt and no firmware update step, and it
    ''' handles the extra swap results.
    ''' </summary>
    Private Sub EarlyRecall()
        If Not CheckServiceTimeDifference() Then
            EnableAllButtons()
            Exit Sub
        End If

        m_fMainForm.ShowStatus(m_oClientData.LangResource.GetTextC(ResTextClient.AttemptingEarlyRecall))

        ' Cleared for the same reason as in SendMail: a fresh path must be produced during this
        ' run.
        m_sEventLogPath = ""

        'NOTE: Set the serviceID here BEFORE VerifyProgramEligibility is called
        m_iEventLogServiceID = EventLogServiceID.ERecall
        If VerifyProgramEligibility(m_iEventLogServiceID) = False Then
            basGeneral.Showhourglass(Me, False)
            EnableAllButtons()
            Exit Sub
        End If

        If m_oInvServiceItem Is Nothing Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentIsMissing))
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
            Exit Sub
        End If

        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        AllowEntryInputs(False)

        'Show error message and end process immediately as device options file is mandatory for all
        'FC250, FC150, FC850 devices

        'Added null or whitespace check to ensure properly formatted optionsFile prior to attempting service routine
        If String.IsNullOrWhiteSpace(m_optionsFile) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.OptionsFileDoesNotExist))
            m_oInvServiceItem.ServiceID = ServiceID.DeviceEMS
            OnInvoiceComplete()
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
            Exit Sub
        End If

        If ValidateBeforeService() = False Then
            basGeneral.Showhourglass(Me, False)
            EnableAllButtons()
            Exit Sub
        End If

        Dim sRelayValue As String
        sRelayValue = GetRelayValue()

        Dim oDeviceSet As New DeviceSet

        oDeviceSet.HandsetSerial = m_oVehicleSnapshot.Serial
        oDeviceSet.RelaySerial = m_oVehicleSnapshot.RelaySerial
        oDeviceSet.CameraSerial = m_oVehicleSnapshot.CameraSerial

        'Wireless camera check			
        If m_oInterlock.CameraConnected AndAlso m_oInterlock.IsWirelessCamera AndAlso m_oClientData.IsOnline AndAlso Not ClientLocationIsAustralia() Then
            ' Same wireless camera handling as in SendMail. The conditions are ordered
            ' differently, but they require the same things.
            Dim bGoodIMEI As Boolean = True

            m_oClientData.WriteLLF("DBG - Wireless camera detected. Checking for wireless data.")

            If Not m_oClientData.LSWebService.CheckForWirelessData(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oInterlock.CameraSerialNumber, 5, "IID") Then
                m_oClientData.WriteLLF("DBG - No wireless data found.")

                Try
                    Dim oFailureDR As New cDeviceFailureDR

                    With oFailureDR
                        .DeviceFailureID = 0
                        If m_oInvServiceItem IsNot Nothing Then
                            .AppointmentID = m_oInvServiceItem.AppointmentID
                        Else
                            .AppointmentID = 0
                        End If
                        .SerialNumber = m_oInterlock.CameraSerialNumber
                        .Message = "Camera wireless data check failed."
                        .DeviceFailureDT = Date.Now
                        .LocationID = m_oClientData.SettingsGeneral.LocationID
                    End With

                    bGoodIMEI = False
                    SaveDeviceFailure(oFailureDR)
                Catch ex As Exception
                    ' Nothing can really be done, so just swallow the error.
                End Try
            End If

            If TypeOf m_oInterlock Is FC250 Then
                If CType(m_oInterlock, FC250).CameraFirmwareversion >= 1090 Then
                    m_oClientData.LSWebService.UpdateIMEINumber(m_oClientData.DataWebSession, CType(m_oInterlock, FC250).GetIMEINumber(), CType(m_oInterlock, FC250).CameraSerialNumber, bGoodIMEI, m_oClientData.LoginDR.WebUserID, m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID)
                End If
            End If
        End If

        ' Unlike the send mail object, this one carries no relay serial or starter and horn test
        ' flags. It adds bDownloadPhotos and passes bServiceRetry as False.
        Dim oSend As New cIIDEarlyRecallObjs
        oSend.iClientID = m_iClientID
        oSend.dtNextServiceDate = GetNextServiceDate()
        oSend.iOdometer = m_iOdometer
        oSend.oClientOptions = m_oClientOption
        oSend.sFirstName = m_sClientFirstName
        oSend.sMiddleName = m_sClientMiddleName
        oSend.sLastName = m_sClientLastName
        oSend.sSuffixName = m_sClientSuffix
        oSend.oDeviceOptions = m_oDeviceSettings
        oSend.oCal = GetCalibrationSettings()
        oSend.bIncludeCalibration = chkMonitorCalibration.Checked
        oSend.iVehicleID = m_iVehicleID
        oSend.iFeeGroupTypeID = m_iClientFeeGroupTypeID
        oSend.installedDevices = oDeviceSet
        oSend.FailedStabilityCausesSwap = m_bFailedStabilityCausesSwap
        oSend.bServiceRetry = False
        oSend.bDownloadPhotos = m_bDownloadPhotos
        oSend.iAppointmentID = m_oInvServiceItem.AppointmentID
        oSend.bHasCameraInstalled = m_bHasCameraInstalled
        If TypeOf m_oInterlock Is FC250 Then
            CType(m_oInterlock, FC250).ParentForm = Me
        End If
        ' Blocking device call whose result may be rewritten below before branching.
        Dim eDeviceReturnValue As eDeviceReturnValue = m_oInterlock.EarlyRecall(oSend)

        'WebLink Driver can only do a recall.
        'WebLink needs to do a SENDMAIL if a recall is not possible.
        If m_bRecall AndAlso eDeviceReturnValue = Device.eDeviceReturnValue.Successful Then

            ' In recall mode a successful recall is turned into a swap: client info is cleared,
            ' the service date is set one month before now, and the result becomes SwapSkipRecall,
            ' so the swap branch runs instead of the success branch.
            m_oInterlock.ClearClientInfo()
            m_oInterlock.SetServiceDate(Now.AddMonths(-1))
            eDeviceReturnValue = Device.eDeviceReturnValue.SwapSkipRecall
        End If

        If eDeviceReturnValue = Device.eDeviceReturnValue.Successful Then
            If m_oClientData.IsOnline AndAlso m_bConnected AndAlso TypeOf (m_oInterlock) Is FC250 Then
                Dim lUnitType As Object = 0
                Try
                    lUnitType = m_oClientData.LSWebService.IID_GetUnitType(m_oInterlock.HandsetSerialNumber, m_oClientData.GetJurisdictionID)
                Catch ex As Exception
                    If m_oClientData.LoginDR.BrandId = PlusDomain.BrandID.iid Then
                        lUnitType = 50
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to Guardian")
                    End If
                    If m_oClientData.LoginDR.BrandId = PlusDomain.BrandID.CydeZo Then
                        lUnitType = 46
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to CydeZo")
                    End If
                    If m_oClientData.LoginDR.BrandId = PlusDomain.BrandID.Alremex Then
                        lUnitType = 56
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to Alremex")
                    End If
                Finally
                    CType(m_oInterlock, FC250).SetManufacturerConfigFromUnitType(lUnitType)
                End Try
            End If
            ' For online FC250 units, the handset firmware version is reported as text. Unlike the
            ' unit type step, this does not depend on m_bConnected.
            If m_oClientData.IsOnline AndAlso TypeOf m_oInterlock Is FC250 Then
                m_oClientData.LSWebService.UpdateFirmwareVersion(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oInterlock.HandsetSerialNumber, PlusDomain.DeviceTypeID.FC250, CType(m_oInterlock, FC250).HandsetFirmwareVersion.ToString)
            End If
            'Auto invoicing of Monitor Calibration on CO Install
            Try
                ' Direct pay is checked for the SendMail service, while the invoice itself is
                ' saved under DeviceServiceFEP_NC1_Monitor with the InstallOnTimeService payment
                ' id.
                If m_oClientData.IsOnline AndAlso m_oClientData.LSWebService.CheckDirectPayEnabled(m_oClientData.DataWebSession, m_oClientSnapshot.FeeGroupID, m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID, m_iClientID, ServiceID.SendMail) Then
                    If m_oClientSnapshot.Indigent = True AndAlso m_oClientData.GetJurisdictionID <> JurisdictionID.NM Then
                        MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.VoucherNotIssuedThisClientIsIndigent_), m_oClientData.LangResource.GetTextC(ResTextClient.Warning_), MessageBoxButtons.OK)
                    Else
                        Dim iContInvID As Integer = m_oClientData.LSWebService.SaveContractorInvoice(m_oClientData.DataWebSession, m_iClientID, m_iVehicleID, m_oClientData.GetLocationIDCur, m_oInterlock.LogServiceDate, ServiceID.DeviceServiceFEP_NC1_Monitor, m_oClientData.LoginDR.WebUserID, m_oClientData.GetJurisdictionID)

                        If iContInvID > 0 Then
                            Dim sAddress As String = "reporting.aspx?mode=run&ID=816&ClientID=" & m_iClientID & "&SPIDs=" & m_oClientData.GetLocationIDCur() & "&BeginDT=" & m_oInterlock.LogServiceDate.ToShortDateString() & "&ServiceID=" & ServiceID.DeviceServiceFEP_NC1_Monitor & "&ContractorInvoiceID=" & iContInvID & "&VehicleID=" & m_iVehicleID & "&ServicePaymentID=" & enumServicePaymentID.InstallOnTimeService

                            Dim frmBrowser As fWebBrowser = m_fMainForm.CreateWebBrowserDlg(sAddress)
                            AddHandler frmBrowser.ServerEvent, AddressOf Handle_ServerEvent
                            frmBrowser.DownloadInvoice(True, False)
                        Else
                            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.ErrorGeneratingAutomaticInvoiceForMonitorCalibration), m_oClientData.LangResource.GetTextC(ResTextClient.MonitorCal))
                        End If
                    End If
                End If
            Catch ex As EndpointNotFoundException
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.ErrorGeneratingAutomaticInvoiceForMonitorCalibration), m_oClientData.LangResource.GetTextC(ResTextClient.MonitorCal))
                m_oClientData.LogException(ex, False)
            End Try

            ' Restores the relay value captured before the recall, as in SendMail.
            If sRelayValue <> GetRelayValue() Then

                SetRelayValue(sRelayValue)

            End If

            ' Recorded as a CGInstall change; this path does not call SaveClientOption.
            RecordInstallChange(eInstallChangeType.CGInstall, m_iVehicleID)

            If String.IsNullOrWhiteSpace(m_sEventLogPath) = False Then
                ' The rule value must be text that Boolean.Parse accepts, such as "True" or
                ' "false"; anything else throws FormatException, which is not caught here.
                If Boolean.Parse(m_oInterlock.GetRule(PlusDomain.eRegionRuleID.FinalDownload).Value) Then
                    If MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.IsthisthefinaldownloadbeforeMT3), m_oClientData.LangResource.GetTextC(ResTextClient.FinalDownload), MessageBoxButtons.YesNo) = DialogResult.Yes Then
                        m_bFinalDownload = True
                        ' For a CO conviction state a second confirmation is required. Answering
                        ' anything but Yes shows a notice, adds a client comment when online, and
                        ' clears m_bFinalDownload.
                        If (m_oClientSnapshot.ConvictionStateID = PlusDomain.StateID.CO And m_bFinalDownload) Then
                            'WI-30462 - USABILITY - Location=COLORADO Add confirmation when clicking download final data that asks technician is they're positive for a state where the service is not authorized					 
                            Dim fAllowFinalDownload As DialogResult = MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Finaldownloadisnotauthorizedthisactionwillbeanoticationdowboadwillbesentasttate), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.FinalDownloadNotAuthorized), MessageBoxButtons.YesNo)
                            If fAllowFinalDownload <> DialogResult.Yes Then
                                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.Downloadrequestunsupportedaretryscheduledfornextbusiness))
                                If m_oClientData.IsOnline() Then
                                    m_oClientData.LSWebService.AddClientComment(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID, m_oClientData.LoginDR.FullName & " noted that the final download on " & Date.Now.ToShortDateString & " was not authorized by the state.")
                                End If
                                m_bFinalDownload = False
                            End If

                        End If

                        ' Runs whenever the first final download prompt got Yes, even if the CO
                        ' confirmation later cleared the flag. In that case ServiceType is left
                        ' alone and the decrypted log is written back unchanged.
                        Dim oEventLogDTO As cEventLogSerializable = JsonConvert.DeserializeObject(Of cEventLogSerializable)(cCrypt.Decrypt(File.ReadAllText(m_sEventLogPath)))

                        With oEventLogDTO
                            If m_bFinalDownload Then
                                .ServiceType = EventLogServiceID.FinalDownload
                            End If
                        End With
#If Not UNITTEST Then
                        ' Re-encrypts the event log to the same path. This step and the cache
                        ' update are left out of UNITTEST builds.
                        cEventLogSerializable.EncryptEventlog(oEventLogDTO, m_sEventLogPath)

                        ' need to update cache of eventlog because we updated an eventlog file
                        If m_bFinalDownload AndAlso m_oInterlock.SupportsEventlogCaching Then
                            ' Keeps the interlock's cached event log in step with the rewritten
                            ' file, so both carry the FinalDownload service type.
                            CType(m_oInterlock, FC250).m_oEventLogCache.ServiceType = EventLogServiceID.FinalDownload
                        End If
#End If
                    End If
                End If
                ' Continue is offered whatever the answers to the final download prompts were.
                EnableShowButton(butContinue, True)
                AllowCommentInputs(True)
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.EventLogDoesNotExist))
                m_oInvServiceItem.ServiceID = ServiceID.DeviceEMS
                OnInvoiceComplete()
            End If


        ElseIf eDeviceReturnValue = Device.eDeviceReturnValue.SwapDevice Then
            ' The swap is handed to SwapOut; the appointment is not downgraded here.
            SwapOut(True, False)
        ElseIf eDeviceReturnValue = Device.eDeviceReturnValue.SwapSkipRecall Then
            'FC250 SwapSkipRecall - Technician doesn't want to spend time downloading the eportable data for possible violation or DRE WI-5588
            RecordInstallChange(eInstallChangeType.SwapOutInstall, m_iVehicleID)
            ' The event log is processed even when the path is empty, which only triggers an
            ' informational message. The two swap flags then make Continue take the swap out
            ' route, unlike the success branch, where an empty path downgrades the visit.
            ProcessEventLog(m_sEventLogPath, False)
            'Does the replace the swap out procedure of going to a different usercontrol
            m_bSwapOutOnMonitor = True
            If String.IsNullOrWhiteSpace(m_sEventLogPath) Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DownloadSkippedContinue))
            End If
            m_bFromSwapOut = True
            EnableShowButton(butContinue, True)
            AllowCommentInputs(True)
        ElseIf eDeviceReturnValue = eDeviceReturnValue.UserCancel Then
            ' Cancel uses the UserCancel text, not SendMail's UserCancelled, and then disconnects
            ' the device.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.UserCancel))
            m_oInvServiceItem.ServiceID = ServiceID.DeviceEMS
            OnInvoiceComplete()

            Disconnect(True)
        Else
            ' Any other device result downgrades the visit to DeviceEMS without disconnecting.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.Error_OnEarlyRecall) & " " & eDeviceReturnValue.ToString)
            m_oInvServiceItem.ServiceID = ServiceID.DeviceEMS
            OnInvoiceComplete()
        End If

        m_fMainForm.ShowStatus("")
    End Sub 'EarlyRecall

    ' Moved the Get Event Log Information to a Function Called on Item EventLog EventLogHeader TechDown
    Private Function GetEventLogHeader(Optional ByVal fileName As String = "") As PlusDataTransfer.cEventLogDR

        ' Builds an event log header from the form's current state, optionally overridden by an
        ' event log file. Comment and tampering fields are read from the controls at call time.
        Dim oEventLog As New cEventLogDR
        Dim eEventlogServiceID As PlusDomain.EventLogServiceID
        Dim iAppointmentID As Integer

        ' Without an appointment the header uses the FSTest service id and appointment 0;
        ' otherwise it uses the service id set by SendMail or EarlyRecall.
        If m_oInvServiceItem IsNot Nothing Then
            eEventlogServiceID = m_iEventLogServiceID
            iAppointmentID = m_oInvServiceItem.AppointmentID
        Else
            eEventlogServiceID = PlusDomain.EventLogServiceID.FSTest
            iAppointmentID = 0
        End If
        oEventLog.LocationID = m_oClientData.GetLocationIDCur
        oEventLog.SerialNumber = m_sSerialNumber
        oEventLog.VehicleID = m_iVehicleID
        oEventLog.ServiceDate = Date.Now
        oEventLog.Comments = txtTechComment.Text
        oEventLog.Ccomments = txtClientComment.Text
        oEventLog.Tampering = chkTampering.Checked
        oEventLog.TamperingComments = txtTamperingComment.Text
        oEventLog.Mileage = m_iOdometer
        oEventLog.Technician = m_oClientData.LoginDR.UserName
        oEventLog.TechNum = m_oClientData.LoginDR.TechNumber
        oEventLog.RelayNum = GetRelayValue()
        oEventLog.Client_FName = m_sClientFirstName
        oEventLog.Client_LName = m_sClientLastName
        oEventLog.NextServiceDate = GetNextServiceDate()
        oEventLog.EventlogServiceID = eEventlogServiceID
        oEventLog.AppointmentID = iAppointmentID

        ' With the default empty fileName the form values are kept. With a file, its service id,
        ' serial, relay number and camera serial replace them, and only the file name is stored,
        ' so "logs\abc.evt" becomes "abc.evt".
        If fileName <> String.Empty Then
            Dim oEventLogFileDR As New cEventlogFileDR

            oEventLogFileDR.Read_EventLog(fileName, m_oClientData.GetLogPhotosDir(), Nothing)
            If Not (IsNothing(oEventLogFileDR)) Then
                oEventLog.FileName = Path.GetFileName(fileName)
                oEventLog.EventlogServiceID = oEventLogFileDR.EventLogServiceID
                oEventLog.SerialNumber = oEventLogFileDR.SerialNumber
                oEventLog.RelayNum = oEventLogFileDR.RelayNumber
                oEventLog.CameraSerial = oEventLogFileDR.CameraSerial
            End If
        End If

        Return oEventLog

    End Function
#End Region


End Class
