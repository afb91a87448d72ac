' Runs the interlock Install, SwapOut and VehicleSwap services for the form's current client,
' vehicle and connected device (m_oInterlock). Install passes a series of gates, each of which can
' abort and re-enable the buttons: recall flags, camera type, the pre-install web check, service
' time, eligibility, phone, invoice item, relay value, options file and final validation. It then
' runs optional camera and firmware steps, builds a cIIDInstallObjs and calls the device. On
' success it does the unit type, direct-pay, relay and contract follow-up. SwapOut and VehicleSwap
' share form state with Install: the event log path and ID, m_bFromSwapOut and m_bFromVehicleSwap.
' That state decides whether the service stays open for Continue or the invoice is closed at once.
Imports LSA_DeviceCommon
Imports PlusClientData.cClientData
Imports PlusCommon
Imports PlusDataTransfer
Imports System.ServiceModel
Imports Ionic.Zip
Imports PlusClientData.GalvoNia
Imports PlusDomain
Imports PlusResource
Imports PlusDeviceHandler
Imports PlusDeviceHandler.Device
Imports UnifiedLocalRepository
Imports UnifiedBusiness.FirmwareRevision

' ReSharper disable once InconsistentNaming
Partial Public Class fServiceR
    Inherits Form

    ''' <summary>
    ''' Each early exit below stops before the device is touched, so nothing is written to the
    ''' interlock unless every gate passes.
    ''' </summary>
    Private Sub Install()
        Dim oServiceCheckFields As New PlusBusi.cServiceCheck.cServiceCheckFields

        ' A pending camera or relay recall blocks the install outright and drops the device
        ' connection.
        If m_bCameraRecall OrElse m_bRelayRecall Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3710))
            Disconnect(True)
            Exit Sub
        End If

        ' The camera type is checked only when a camera is connected and type checking is on. The
        ' message then lists the description of every serviceable camera type so the technician
        ' can see which ones are accepted.
        If m_oInterlock.CameraConnected AndAlso m_bCameraTypeCheck AndAlso Not CameraTypeCheck(m_oInterlock.CameraSerialNumber) Then
            Dim sNonMatchMessage As String = "Camera must be one of the following types for Install service:" & Environment.NewLine

            For Each oType As cUnit_RegionUnitTypeBrandServiceXrefDR In m_oServiceableDeviceTypes
                If oType.IsCamera Then
                    sNonMatchMessage &= oType.Description & Environment.NewLine
                End If
            Next

            MessageBox.Show(sNonMatchMessage)
            Disconnect(True)
            Exit Sub
        End If

        With oServiceCheckFields
            .BrandID = PlusDomain.BrandID.CydeZoAlcoholInterlock
            .ConvictionStateID = m_oClientSnapshot.ConvictionStateID
            .DLNum = m_oClientSnapshot.DLNum
            .DOB = m_oClientSnapshot.DOB
            .FirstName = m_oClientSnapshot.FirstName
            .LastName = m_oClientSnapshot.LastName
            .VIN = m_oClientSnapshot.VIN
            .programTypeID = m_oClientSnapshot.ProgramTypeID
            .ConfigMode = m_oClientData.m_oAppConfig.GetConfigMode
        End With

        ' HMU devices skip the server pre-install check. For other devices a failed check only
        ' warns: answering Yes continues the install, and No returns.
        If Not m_oInterlock.IsHmu Then
            Dim oServiceCheckReturn = PlusBusi.cPlusBusiBase.Create(Of PlusBusi.cServiceCheck)(m_oClientData.GetJurInfo, Nothing).PreInstallCheck(oServiceCheckFields, "PlusClient", m_oClientData.LoginDR.WebUserID)
            If Not oServiceCheckReturn.Result AndAlso MessageBox.Show(oServiceCheckReturn.Message & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3735), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3736), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
        End If

        If Not CheckServiceTimeDifference() Then
            EnableAllButtons()
            Exit Sub
        End If

        Dim sRelayValue As String = ""

        m_fMainForm.ShowStatus(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._347))

        ' The event log path and service ID are cleared before eligibility is checked. A path left
        ' over from an earlier service therefore cannot steer the completion branch near the end
        ' of this method.
        m_sEventLogPath = ""
        m_iEventLogServiceID = 0
        If Not VerifyProgramEligibility(m_iEventLogServiceID) Then
            Showhourglass(Me, False)
            EnableAllButtons()
            Exit Sub
        End If
        ' Phone verification is skipped in the EU and AUS test and production config modes. It is
        ' also skipped once it has passed, because m_bClientPhoneOK keeps that result for later
        ' calls on this form.
        If Not m_oClientData.m_oAppConfig.isConfigModeEUTest AndAlso Not m_oClientData.m_oAppConfig.isConfigModeEUProd AndAlso Not m_oClientData.m_oAppConfig.isConfigModeAUSTest AndAlso Not m_oClientData.m_oAppConfig.isConfigModeAUSProd AndAlso Not m_bClientPhoneOK Then
            If Not VerifyClientPhone() Then
                m_fMainForm.ShowStatus("")
                EnableAllButtons()
                Exit Sub
            Else
                m_bClientPhoneOK = True
            End If
        End If
        VerifyProgramStart()
        ' The invoice service item is required because the install writes its AppointmentID and
        ' later sets its ServiceID.
        If m_oInvServiceItem Is Nothing Then
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._243))
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
            Exit Sub
        End If

        ' This first relay read is only a gate: an empty relay value aborts.
        If GetRelayValue() = "" Then
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._252))
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
            Exit Sub
        End If

        chkTampering.Enabled = False
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        AllowEntryInputs(False)
        ' The client options file must be known before ReviewClientOptions runs.
        If String.IsNullOrWhiteSpace(m_optionsFile) Then
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._228))
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
            Exit Sub
        End If

        ReviewClientOptions()

        If Not ValidateBeforeService() Then
            Showhourglass(Me, False)
            EnableAllButtons()
            Exit Sub
        End If

        ' The relay value is captured again after the options review and validation. After a
        ' successful install it is compared with the current value and written back if the install
        ' changed it.
        sRelayValue = GetRelayValue()

        ' When CheckForPrompt returns True, the invoice is closed and the device disconnected
        ' without installing anything.
        If CheckForPrompt(ServiceID.Install) Then
            m_oInvServiceItem.ServiceID = 9
            OnInvoiceComplete()
            Disconnect(True)
            Exit Sub
        End If


        ' The wireless data check runs only when a wireless camera is connected, the client is
        ' online and the location is not in Australia.
        If m_oInterlock.CameraConnected AndAlso m_oInterlock.IsWirelessCamera() AndAlso m_oClientData.IsOnline() AndAlso Not Me.ClientLocationIsAustralia Then
            Dim bWirelessDataExists As Boolean = True
            m_oClientData.WriteLLF("DBG - Wireless camera detected. Checking for wireless data.")
            ' When the web service reports no wireless data, a device failure is recorded for the
            ' camera serial. Any exception while doing so is swallowed.
            If Not m_oClientData.LSWebService.CheckForWirelessData(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oInterlock.CameraSerialNumber, 5, "IID") Then
                ' 1. wireless data does not exist:
                ' add a device failure for the camera with a message stating that camera wireless data check failed.
                m_oClientData.WriteLLF("DBG - No wireless data found.")
                Try
                    Dim oFailure As New PlusBusi.cDeviceFailureDR
                    With oFailure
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
                    ' The flag is cleared before the save, so a failing save still reports missing
                    ' wireless data to UpdateIMEINumber below. If building the failure record
                    ' throws, the flag stays True.
                    bWirelessDataExists = False
                    SaveDeviceFailure(oFailure)
                Catch ex As Exception
                    'no big deal
                End Try
            End If

            ' The IMEI update is sent only for an FC250 whose camera firmware is at or above 1090,
            ' and it carries the wireless data result.
            If TypeOf m_oInterlock Is FC250 AndAlso CType(m_oInterlock, FC250).CameraFirmwareversion >= 1090 Then
                m_oClientData.LSWebService.UpdateIMEINumber(m_oClientData.DataWebSession, DirectCast(m_oInterlock, FC250).GetIMEINumber, CType(m_oInterlock, FC250).CameraSerialNumber, bWirelessDataExists, m_oClientData.LoginDR.WebUserID, m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID)
            End If

        End If

        ' For an FC250, a firmware update is attempted from the local repository. A Failed result
        ' aborts the install; any other result is followed by a five second pause. If the
        ' repository cannot be read, a status message is shown and the install continues without
        ' updating.
        If TypeOf m_oInterlock Is FC250 Then
            Dim oFirmwareRevision As FirmwareRevisionRepository = Nothing
            If UnifiedLocalRepositoryManager.GetFirmwareRevisionsFromRepository(oFirmwareRevision) Then
                Dim oUpdateResult As eFirmwareUpdateResult = m_oInterlock.CheckForFirmwareUpdateFromRepository(oFirmwareRevision)
                If oUpdateResult = eFirmwareUpdateResult.Failed Then
                    m_fMainForm.ShowStatus("")
                    EnableAllButtons()
                    Exit Sub
                End If
                Threading.Thread.Sleep(5000)
            Else
                m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._2154), False)
            End If

            ' Last known info is cleared only when the device is not handset-only, the handset
            ' firmware is at or above 11180 and no camera is connected.
            If m_oInterlock.HandsetOnlyState = False AndAlso CType(m_oInterlock, FC250).HandsetFirmwareVersion >= 11180 AndAlso m_oInterlock.CameraConnected = False Then
                CType(m_oInterlock, FC250).ClearLastKnownInfo()
            End If
        End If


        ' Collects everything the device's Install needs from form state, the client options and
        ' this location's record.
        Dim oInstallObjs As New cIIDInstallObjs
        With oInstallObjs
            .bIncludeCalibration = chkMonitorCalibration.Checked
            .iClientID = m_iClientID
            .dtNextServiceDate = GetNextServiceDate()
            .iOdometer = m_iOdometer
            .oDeviceOptions = m_oDeviceSettings
            .oClientOptions = m_oClientOption
            .sFirstName = m_sClientFirstName
            .sMiddleName = m_sClientMiddleName
            .sLastName = m_sClientLastName
            .sNameSuffix = m_sClientSuffix
            .sRelaySerial = sRelayValue
            .sHandsetSerial = m_sSerialNumber
            .sPhoneNumber = m_sHomePhone
            .oCal = GetCalibrationSettings()
            ' For example, a non-YOA client at a location with StarterRelayForce on gets a starter
            ' test. A YOA client never does, whatever the location setting. The horn test below
            ' follows the same rule.
            .bStarterTest = (m_iClientTypeID <> PlusDomain.ClientTypeID.YOA AndAlso m_oLocationMe.StarterRelayForce)
            .bHornTest = (m_iClientTypeID <> PlusDomain.ClientTypeID.YOA AndAlso m_oLocationMe.HornRelayForce)
            .iVehicleID = m_iVehicleID
            .spAddress1 = m_oLocationMe.Address1
            .spAddress2 = m_oLocationMe.Address2
            .spPhone = m_oLocationMe.Phone2
            ' With City "C", State "S" and Zip "Z", this gives "C, S Z".
            .spCityStateZip = m_oLocationMe.City & ", " & m_oLocationMe.State & " " & m_oLocationMe.Zip
            .iFeeGroupTypeID = m_iClientFeeGroupTypeID
            .FailedStabilityCausesSwap = m_bFailedStabilityCausesSwap
            .brandID = m_oClientData.LoginDR.BrandId
            .iAppointmentID = m_oInvServiceItem.AppointmentID
        End With

        If TypeOf m_oInterlock Is FC250 Then
            ' The device is given this form as its ParentForm before the device operation runs;
            ' SwapOut and VehicleSwap do the same.
            CType(m_oInterlock, FC250).ParentForm = Me
        End If

        Dim iReturnValue As eDeviceReturnValue
        iReturnValue = m_oInterlock.Install(oInstallObjs)
        ' There are three outcomes. Success runs the follow-up steps. A handset firmware update
        ' closes the invoice and disconnects. Any other value shows an error with the enum name
        ' and closes the invoice.
        If iReturnValue = eDeviceReturnValue.DeviceReturnValueSuccess Then
            If m_oClientData.IsOnline AndAlso m_bConnected AndAlso TypeOf m_oInterlock Is FC250 Then
                ' If the unit type lookup fails, a default is chosen from the login brand. For a
                ' brand other than the three checked, iUnitType stays 0. The Finally block applies
                ' the manufacturer config in every case.
                Dim iUnitType As Object = 0
                Try
                    iUnitType = m_oClientData.LSWebService.IID_GetUnitType(m_oInterlock.HandsetSerialNumber, m_oClientData.GetJurisdictionID)
                Catch ex As Exception
                    If m_oClientData.LoginDR.BrandId = BrandID.Guardian Then
                        iUnitType = eUnitTypeID.FC250_G
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to Guardian")
                    End If
                    If m_oClientData.LoginDR.BrandId = BrandID.CydeZoAlcoholInterlock Then
                        iUnitType = eUnitTypeID.FC250
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to CydeZo")
                    End If
                    If m_oClientData.LoginDR.BrandId = BrandID.Alremex Then
                        iUnitType = eUnitTypeID.FC250_Alremex
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to Alremex")
                    End If
                Finally
                    DirectCast(m_oInterlock, FC250).SetManufacturerConfigFromUnitType(iUnitType)
                End Try
            End If


            Try
                ' When direct pay is enabled, indigent clients get a message instead of an
                ' invoice, except in the PaymentByCheck jurisdiction. Only
                ' EndpointNotFoundException is caught here; other exceptions propagate.
                If m_oClientData.IsOnline AndAlso m_oClientData.LSWebService.CheckDirectPayEnabled(m_oClientData.DataWebSession, m_oClientSnapshot.FeeGroupID, m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID, m_iClientID, 1) Then

                    If m_oClientSnapshot.Indigent AndAlso m_oClientData.GetJurisdictionID <> JurisdictionID.PaymentByCheck Then
                        MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3440), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3441), MessageBoxButtons.OK)
                    Else
                        Dim iContractorInvoiceID As Int32 = m_oClientData.LSWebService.SaveContractorInvoice(m_oClientData.DataWebSession, m_iClientID, m_iVehicleID, m_oClientData.GetLocationIDCur, m_oInterlock.LogServiceDate, ServiceID.Install, m_oClientData.LoginDR.WebUserID, m_oClientData.GetJurisdictionID)
                        ' A positive contractor invoice ID opens the invoice report. For example,
                        ' client 12, location 5 and invoice 40 produce a query with ClientID=12,
                        ' SPIDs=5 and ContractorInvoiceID=40, plus the service date, vehicle and
                        ' ServicePaymentID=3.
                        If iContractorInvoiceID > 0 Then
                            Dim sPdfMorgueReportURL As String = "reporting.aspx?mode=run&ID=816&ClientID=" & m_iClientID & "&SPIDs=" & m_oClientData.GetLocationIDCur & "&BeginDT=" & m_oInterlock.LogServiceDate.ToShortDateString & "&ServiceID=" & ServiceID.Install & "&ContractorInvoiceID=" & iContractorInvoiceID & "&VehicleID=" & m_iVehicleID & "&ServicePaymentID=" & 3
                            Dim oBrowser As fWebBrowser = m_fMainForm.CreateWebBrowserDlg(sPdfMorgueReportURL)
                            AddHandler oBrowser.ServerEvent, AddressOf Handle_ServerEvent
                            oBrowser.DownloadInvoice(True, False)
                        Else
                            MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3626), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3627))
                        End If
                    End If

                End If
            Catch exEndpointNotFound As EndpointNotFoundException
                MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3626), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3627))
                m_oClientData.LogException(exEndpointNotFound, False)
            End Try

            PostInstallLikeServiceCOInstallCheck()

            ' This restores the relay value captured before the install if the device run changed
            ' it.
            If sRelayValue <> GetRelayValue() Then
                SetRelayValue(sRelayValue)
            End If
            RecordInstallChange(eInstallChangeType.INSTALL, m_iVehicleID)
            If m_oClientData.IsOnline Then
                m_oClientData.LSWebService.UpdateClientContractEndDate(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID)
            End If
            SaveClientOption()
            ' When an event log path was set during this run, the service stays open for the
            ' Continue button and comments. Otherwise the invoice is closed straight away.
            If Not String.IsNullOrWhiteSpace(m_sEventLogPath) Then
                MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._2726))
                MarkServiceComplete()
                EnableShowButton(butContinue, True)
                AllowCommentInputs(True)
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._234))
                m_oInvServiceItem.ServiceID = 9
                OnInvoiceComplete()
            End If
            m_fMainForm.ShowStatus("")
        ElseIf iReturnValue = eDeviceReturnValue.DeviceReturnValueHandsetFirmwareUpdated Then
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._249), , m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._2733))
            m_oInvServiceItem.ServiceID = 9
            OnInvoiceComplete()
            Disconnect(True)
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
        Else
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._238) & " " & iReturnValue.ToString)
            OnInvoiceComplete()
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
        End If
    End Sub
    ''' <summary>
    ''' bAlreadyServiced forces a handset swap and keeps the event log of a service already done in
    ''' this session. SwapOut returns early on the same service time, eligibility, invoice and
    ''' validation gates as Install.
    ''' </summary>
    Private Sub SwapOut(Optional ByVal bAlreadyServiced As Boolean = False, Optional ByVal bForce As Boolean = False)
        DebugPrint(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3335))
        If Not CheckServiceTimeDifference() Then
            EnableAllButtons()
            Exit Sub
        End If

        ' The current event log path and ID are held before they are reset below, so a swap after
        ' an earlier service can put them back on success.
        Dim sHoldEventLogPath As String = m_sEventLogPath
        Dim iHoldEventLogServiceID As EventLogServiceID = m_iEventLogServiceID

        m_fMainForm.ShowStatus(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._352))

        m_sEventLogPath = ""
        m_iEventLogServiceID = EventLogServiceID.SwapOut
        If Not VerifyProgramEligibility(m_iEventLogServiceID) Then
            Showhourglass(Me, False)
            EnableAllButtons()
            Exit Sub
        End If

        If m_oInvServiceItem Is Nothing Then
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._243))
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
            Exit Sub
        End If

        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        AllowEntryInputs(False)
        If Not ValidateBeforeService() Then
            Showhourglass(Me, False)
            EnableAllButtons()
            Exit Sub
        End If

        ' When there is no communication with the device, m_bFromSwapOut is set and the swap stops
        ' here.
        If CheckForNoComm() Then
            m_bFromSwapOut = True

            Showhourglass(Me, False)
            EnableAllButtons()
            Exit Sub
        End If

        ' Unlike Install, the prompt result is not used, so the swap continues either way.
        CheckForPrompt(ServiceID.SwapOut)

        ' During a vehicle swap, a device relay serial equal to the literal FR999999 is replaced
        ' by the vehicle snapshot's relay serial as the pre-swap value.
        If m_bFromVehicleSwap AndAlso String.Equals(m_oInterlock.RelaySerialNumber, "FR999999", StringComparison.OrdinalIgnoreCase) Then
            m_sRelaySerialBeforeSwap = m_oVehicleSnapshot.RelaySerial
        Else
            m_sRelaySerialBeforeSwap = m_oInterlock.RelaySerialNumber
        End If

        ' SwapOutInfo is held as Object, so these property assignments are late-bound.
        Dim oSwapOutInfo As Object = New SwapOutInfo
        oSwapOutInfo.ForceSwapHandset = bAlreadyServiced
        oSwapOutInfo.DownloadPhotos = m_bDownloadPhotos
        If TypeOf m_oInterlock Is FC250 Then
            CType(m_oInterlock, FC250).ParentForm = Me
        End If
        Dim iReturnValue As eDeviceReturnValue = m_oInterlock.SwapOut(oSwapOutInfo)
        If iReturnValue = eDeviceReturnValue.DeviceReturnValueSuccess Then
            RecordInstallChange(eInstallChangeType.SWAPOUT, m_iVehicleID)
            ' The held log path comes back only when it was non-empty. Its service ID is restored
            ' unless it was Misc, in which case the ID stays SwapOut.
            If bAlreadyServiced Then
                m_bSwapOutOnMonitor = True
                If Not String.IsNullOrWhiteSpace(sHoldEventLogPath) Then
                    m_sEventLogPath = sHoldEventLogPath
                    If iHoldEventLogServiceID <> EventLogServiceID.Misc Then
                        m_iEventLogServiceID = iHoldEventLogServiceID
                    End If
                End If
            End If
            m_oInterlock.Speaker(True)
            ' A missing COSpeakerUpOnCamera rule counts as False, which means no final download
            ' prompt.
            Dim rrdSpeakerOnCamera As PlusDataTransfer.RegionRuleDetailDR = m_oInterlock.GetRule(eRegionRuleID.COSpeakerUpOnCamera)
            Dim bSpeakerOnCamera As Boolean = False
            If rrdSpeakerOnCamera IsNot Nothing Then
                bSpeakerOnCamera = rrdSpeakerOnCamera.Value
            End If

            If Not String.IsNullOrWhiteSpace(m_sEventLogPath) Then
                ' A final download is offered only when an event log exists, the speaker rule is
                ' on and the user answers Yes.
                If bSpeakerOnCamera AndAlso MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3437), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3436), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    m_bFinalDownload = True

                    ' For CA conviction state clients, the final download also needs the user to
                    ' confirm state authorization. Declining shows a notice, adds a client comment
                    ' when online and clears the flag again.
                    If m_oClientSnapshot.ConvictionStateID = eConvictionState.CA And m_bFinalDownload AndAlso Not (MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3646), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3647), MessageBoxButtons.YesNo) = DialogResult.Yes) Then
                        MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3648))
                        If m_oClientData.IsOnline = True Then m_oClientData.LSWebService.AddClientComment(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID, m_oClientData.LoginDR.FullName & " noted that the final download on " & DateTime.Now.ToShortDateString & " was not authorized by the state.")
                        m_bFinalDownload = False
                    End If

                    ' The event log file is decrypted, deserialized, given the FinalDownload
                    ' service type when the flag is still set, and re-encrypted to the same path.
                    ' The file is rewritten even after a CA decline.
                    Dim oEventLog = Newtonsoft.Json.JsonConvert.DeserializeObject(Of cEventLogSerializable)(cCrypt.Decrypt(System.IO.File.ReadAllText(m_sEventLogPath)))

                    With oEventLog
                        If m_bFinalDownload Then
                            .ServiceType = EventLogServiceID.FinalDownload
                        End If
                    End With
                    cEventLogSerializable.EncryptEventlog(oEventLog, m_sEventLogPath)
                    ' Devices that cache event logs get the same service type on their cache, so
                    ' it matches the file.
                    If m_bFinalDownload AndAlso m_oInterlock.SupportsEventlogCaching Then
                        CType(m_oInterlock, FC250).m_oEventLogCache.ServiceType = EventLogServiceID.FinalDownload
                    End If
                End If
                ' m_bFromSwapOut marks that the open service came from a swap-out; Continue and
                ' comments are then enabled.
                m_bFromSwapOut = True

                MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._2756))
                EnableShowButton(butContinue, True)
                AllowCommentInputs(True)
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._234))
                m_oInvServiceItem.ServiceID = 9
                OnInvoiceComplete()
            End If
        ElseIf iReturnValue = eDeviceReturnValue.DeviceReturnValueHandsetFirmwareUpdated Then
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._2757))
            m_oInvServiceItem.ServiceID = 9
            OnInvoiceComplete()
            Disconnect(True)
        Else
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._238) & " " & iReturnValue.ToString)
            m_oInvServiceItem.ServiceID = 9
            OnInvoiceComplete()
        End If
        m_fMainForm.ShowStatus("")
    End Sub
    ''' <summary>
    ''' The swap runs as a Monitor service on the new vehicle. m_bFromVehicleSwap is set first, and
    ''' SwapOut reads it when choosing the pre-swap relay serial; it is not cleared in this method.
    ''' </summary>
    Private Sub VehicleSwap()
        DebugPrint(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3336))
        ' The vehicle IDs are copied to locals before Monitor runs, so the install changes and
        ' appointment move use the IDs as they were at the start.
        Dim iNewVehicleID As Int64 = m_iNewVehicleID
        Dim iVehicleID As Int64 = m_iVehicleID

        m_bFromVehicleSwap = True
        If TypeOf m_oInterlock Is FC250 Then
            CType(m_oInterlock, FC250).ParentForm = Me
        End If
        Dim iMonitorReturnValue As eDeviceReturnValue
        iMonitorReturnValue = Monitor(iNewVehicleID)
        ' Nothing is recorded unless Monitor succeeds. A handset-only device records a single
        ' handset-only change on the new vehicle. Otherwise a swap-out is recorded on the old
        ' vehicle and an install on the new one, and appointments then move to the new vehicle.
        If iMonitorReturnValue = eDeviceReturnValue.DeviceReturnValueSuccess Then
            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._2160), False)
            If m_oInterlock.HandsetOnlyState Then
                RecordInstallChange(eInstallChangeType.VEHICLESWAP_HANDSETONLY, iNewVehicleID)
            Else
                RecordInstallChange(eInstallChangeType.SWAPOUT, iVehicleID)
                RecordInstallChange(eInstallChangeType.INSTALL, iNewVehicleID)
            End If
            m_oClientData.LSWebService.MoveAppointmentsToNewVehicle(m_oClientData.DataWebSession, iVehicleID, iNewVehicleID, m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID, DateTime.Now)
            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._2161), False)
        End If
    End Sub

End Class
