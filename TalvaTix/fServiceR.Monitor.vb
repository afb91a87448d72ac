' Runs one monitor service on the connected interlock from the service form and acts on the
' device's result. The method first runs a chain of guard checks; each one that fails re-enables
' the buttons and returns Success without touching the device. If all pass, it may check the
' camera's wireless data, builds a monitor input object from form state, and calls the device's
' Monitor. The result then leads to one of four outcomes: completion (unit type, firmware, direct
' pay, final download), swap out, swap in, or a no-charge invoice. The event log path is cleared
' before the device run and checked afterwards; an empty path after success is handled as a failed
' memory download.
Imports PlusDataTransfer.cRegionRuleDR
Imports PlusDomain
Imports PlusResource
Imports PlusCommon.cJSONUtility

Imports Newtonsoft.Json
Imports PlusBusi.cUtilityBusiness
Imports LSA_DeviceCommon
Imports System.Linq
Imports System.IO

Partial Public Class fServiceR
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' newVehicleId, when given, replaces m_iVehicleID as the vehicle sent to the device. It also
    ''' selects Vehicle Swap (service 28) rather than Install Service (3) for direct pay, and it
    ''' skips recording an Installed change.
    ''' </summary>
    Private Function Monitor(Optional ByVal newVehicleId As Long? = Nothing) As PlusDeviceHandler.Device.eDeviceReturnValue

        ' Passed to the IMEI update. It stays False when the wireless check is skipped, fails, or
        ' finds no data.
        Dim CheckWirelessData As Boolean = False

        'If there's a service time difference, don't continue.
        If (Not CheckServiceTimeDifference()) Then
            EnableAllButtons()
            Return PlusDeviceHandler.Device.eDeviceReturnValue.Success
        End If

        m_fMainForm.ShowStatus(m_oClientData.LangResource.GetTextC(ResTextClient.S_LOADING_DATA))
        ' Cleared so that a path left over from an earlier run cannot be read as this run's
        ' download in the success and swap-in branches.
        m_sEventLogPath = ""

        ' The service ID is set to service start before the eligibility check, so eligibility is
        ' judged against a service start.
        m_iEventLogServiceID = EventLogServiceID.ServiceStart
        If Not VerifyProgramEligibility(m_iEventLogServiceID) Then
            EnableAllButtons()
            Return PlusDeviceHandler.Device.eDeviceReturnValue.Success
        End If

        ' Nothing past this point checks m_oInvServiceItem for Nothing again, and later lines read
        ' its AppointmentID and ServiceID directly.
        If m_oInvServiceItem Is Nothing Then
            Microsoft.VisualBasic.MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.S_CONTACT_DESK_CLERK), MsgBoxStyle.OkOnly)
            m_fMainForm.ShowStatus("")
            EnableAllButtons()

            Return PlusDeviceHandler.Device.eDeviceReturnValue.Success
        End If

        If GetRelayValue() = String.Empty Then
            Microsoft.VisualBasic.MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.S_ENTER_RELAY_SERIAL_NUMBER), MsgBoxStyle.OkOnly)
            m_fMainForm.ShowStatus("")
            EnableAllButtons()

            Return PlusDeviceHandler.Device.eDeviceReturnValue.Success
        End If

        ' Inputs are locked from here on. The early returns below re-enable only the buttons;
        ' entry and comment inputs stay disabled on those paths.
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()

        AllowEntryInputs(False)

        ' With no options file, the user sees the communication-failed text and the device is
        ' never called.
        If String.IsNullOrWhiteSpace(m_optionsFile) = True Then
            Microsoft.VisualBasic.MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.S_COMM_FAILED), MsgBoxStyle.OkOnly)
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
            Return PlusDeviceHandler.Device.eDeviceReturnValue.Success
        End If

        'WO:25507 and WO:24406 compare settings in client options XML
        ReviewClientOptions()

        ' The hourglass turns on here. Each exit from here through the device call turns it off
        ' again.
        Showhourglass(Me, True)
        'Validate before service and land here if yes
        If Not ValidateBeforeService() Then
            Showhourglass(Me, False)
            EnableAllButtons()
            Return PlusDeviceHandler.Device.eDeviceReturnValue.Success
        End If

        If CheckForNoComm() Then
            Showhourglass(Me, False)
            EnableAllButtons()
            Return PlusDeviceHandler.Device.eDeviceReturnValue.Success
        End If

        ' The installed device set comes from the vehicle snapshot, meaning the serials on record,
        ' not serials read from the device.
        Dim oDevSet As New PlusDeviceHandler.Device.DeviceSet
        oDevSet.HandsetSerial = m_oVehicleSnapshot.Serial
        oDevSet.RelaySerial = m_oVehicleSnapshot.RelaySerial
        oDevSet.CameraSerial = m_oVehicleSnapshot.CameraSerial

        ' The wireless check runs only when all four hold: a camera is connected, it is wireless,
        ' the client is online, and the location is not in Australia.
        If m_oInterlock.CameraConnected AndAlso m_oInterlock.IsWirelessCamera() AndAlso m_oClientData.IsOnline() AndAlso Not ClientLocationIsAustralia() Then
            m_oClientData.WriteLLF("DBG - Wireless camera detected. Checking for wireless data.")

            ' Check for wireless data using SDS
            Dim bRetVal As Boolean = m_oClientData.LSWebService.CheckForWirelessData(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID(), m_oInterlock.CameraSerialNumber, 5, "IID")

            ' A failed check is stored as a new device failure (ID 0) with the camera serial and
            ' the current time. Any exception while saving is swallowed, so the service continues
            ' either way.
            If bRetVal = False Then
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

                    SaveDeviceFailure(oFailure)
                    CheckWirelessData = False

                Catch ex As Exception
                End Try
            Else
                CheckWirelessData = True
                m_oClientData.WriteLLF("DBG - Wireless data found.")
            End If

            ' Only an FC250 with camera firmware 1090 or higher reports its IMEI, together with
            ' the wireless result found above.
            If TypeOf m_oInterlock Is PlusDeviceHandler.FC250 Then
                If CType(m_oInterlock, PlusDeviceHandler.FC250).CameraFirmwareversion >= 1090 Then
                    m_oClientData.LSWebService.UpdateIMEINumber(m_oClientData.DataWebSession, CType(m_oInterlock, PlusDeviceHandler.FC250).GetIMEINumber(), CType(m_oInterlock, PlusDeviceHandler.FC250).CameraSerialNumber, CheckWirelessData, m_oClientData.LoginDR.WebUserID, m_oClientData.GetLocationIDCur(), m_oClientData.GetJurisdictionID())
                End If
            End If
        Else
            m_oClientData.WriteLLF("DBG - Skipping wireless data check due to no camera or non-wireless camera.")
        End If

        ' Monitor inputs are collected from form fields and the calibration checkbox into one
        ' object that the device's Monitor receives.
        Dim oMInts As New PlusDeviceHandler.Device.cIIDMonitorObjs
        oMInts.bIncludeCalibration = chkMonitorCalibration.Checked
        oMInts.dtNextServiceDate = GetNextServiceDate()
        oMInts.iOdometer = m_iOdometer
        oMInts.oClientOptions = m_oClientOption
        oMInts.iClientID = m_iClientID
        oMInts.sFirstName = m_sClientFirstName
        oMInts.sMiddleName = m_sClientMiddleName
        oMInts.sLastName = m_sClientLastName
        oMInts.sSuffixName = m_sClientSuffix
        oMInts.oDeviceOptions = m_oDeviceSettings
        oMInts.sSerialNumber = m_sSerialNumber
        oMInts.oCal = GetCalibrationSettings()

        ' Starter and horn relay tests are forced only for non-enforcement clients at a location
        ' that forces them. For an enforcement client, both are False whatever the location
        ' setting.
        oMInts.bStarterTest = (m_iClientTypeID <> ClientTypeID.Enforcement AndAlso m_oLocationMe.StarterRelayForce)
        oMInts.bHornTest = (m_iClientTypeID <> ClientTypeID.Enforcement AndAlso m_oLocationMe.HornRelayForce)
        ' If newVehicleId is Nothing, m_iVehicleID is used. For example, Nothing with m_iVehicleID
        ' 12 gives 12, while 40 gives 40.
        oMInts.iVehicleID = If(newVehicleId, m_iVehicleID)
        oMInts.iFeeGroupTypeID = m_iClientFeeGroupTypeID
        oMInts.installedDevices = oDevSet
        oMInts.FailedStabilityCausesSwap = m_bFailedStabilityCausesSwap
        oMInts.bServiceRetry = False
        oMInts.bDownloadPhotos = m_bDownloadPhotos
        oMInts.iAppointmentID = m_oInvServiceItem.AppointmentID
        oMInts.bHasCameraInstalled = m_bHasCameraInstalled
        ' An FC250 receives this form as its ParentForm before Monitor runs.
        If TypeOf m_oInterlock Is PlusDeviceHandler.FC250 Then
            CType(m_oInterlock, PlusDeviceHandler.FC250).ParentForm = Me
        End If

        Dim ret As PlusDeviceHandler.Device.eDeviceReturnValue = m_oInterlock.Monitor(oMInts)
        Showhourglass(Me, False)


        ' On a recall, a successful monitor becomes a swap-in. Client info is cleared and the
        ' service date is set one month back, so a run that returned Success continues in the
        ' ForceSwapIn branch instead of the Success branch.
        If m_bRecall AndAlso (ret = PlusDeviceHandler.Device.eDeviceReturnValue.Success) Then
            m_oInterlock.ClearClientInfo()
            m_oInterlock.SetServiceDate((Date.Now.AddMonths(-1)))
            ret = PlusDeviceHandler.Device.eDeviceReturnValue.ForceSwapIn
        End If

        ' A camera recall or bad camera only counts if a camera is connected, and a relay recall
        ' only counts if a relay is connected. If ForceCameraOrRelaySwap returns False, the method
        ' returns Success at once and skips all result handling and the status clear.
        If ((m_bCameraRecall OrElse BadCameraDetected()) AndAlso m_oInterlock.CameraConnected) OrElse (m_bRelayRecall AndAlso m_oInterlock.RelayConnected) Then
            If Not ForceCameraOrRelaySwap() Then
                Return PlusDeviceHandler.Device.eDeviceReturnValue.Success
            Else
                If (TypeOf m_oInterlock Is PlusDeviceHandler.FC250) And (m_bCameraRecall = True) Then
                    DirectCast(m_oInterlock, PlusDeviceHandler.FC250).UploadWavFile()
                End If
            End If
        End If

        If ret = PlusDeviceHandler.Device.eDeviceReturnValue.Success Then
            m_oClientData.WriteLLF("DBG - Monitor returned success.")

            ' The unit type comes from the web service. If that call throws, it falls back by
            ' brand: Guardian 50, Lifesaver 46, Monitech 56. Any other brand stays at 0. The
            ' Finally applies whichever value resulted, on success and failure alike.
            If m_oClientData.IsOnline AndAlso m_bConnected AndAlso TypeOf m_oInterlock Is PlusDeviceHandler.FC250 Then
                Dim iUnitType = 0
                Try
                    iUnitType = m_oClientData.LSWebService.IID_GetUnitType(m_oInterlock.HandsetSerialNumber, m_oClientData.GetJurisdictionID())
                Catch ex As Exception
                    If m_oClientData.LoginDR.BrandId = BrandID.Guardian Then
                        iUnitType = 50
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to Guardian")
                    End If
                    If m_oClientData.LoginDR.BrandId = BrandID.Lifesaver Then
                        iUnitType = 46
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to LifeSafer")
                    End If

                    If m_oClientData.LoginDR.BrandId = BrandID.Monitech Then
                        iUnitType = 56
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to Monitech")
                    End If
                Finally
                    CType(m_oInterlock, PlusDeviceHandler.FC250).SetManufacturerConfigFromUnitType(iUnitType)
                End Try
            End If

            If m_oClientData.IsOnline AndAlso TypeOf m_oInterlock Is PlusDeviceHandler.FC250 Then
                ' Online FC250 devices report their handset firmware version to the web service.
                m_oClientData.LSWebService.UpdateFirmwareVersion(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID(), m_oInterlock.HandsetSerialNumber, 46, CType(m_oInterlock, PlusDeviceHandler.FC250).HandsetFirmwareVersion.ToString())
            End If

            'Check for automatic direct pay
            Try
                ' Direct pay is checked only when online. The service ID follows newVehicleId:
                ' Nothing gives 3 with InstallService, and a vehicle ID gives 28 with VehicleSwap.
                If m_oClientData.IsOnline() Then
                    Dim iServiceID As Integer
                    Dim iServicePayID As PlusDomain.eServicePayment
                    If newVehicleId Is Nothing Then
                        iServiceID = 3 'Install Service
                        iServicePayID = PlusDomain.eServicePayment.InstallService
                    Else
                        iServiceID = 28 'Vehicle Swap
                        iServicePayID = PlusDomain.eServicePayment.VehicleSwap
                    End If
                    If m_oClientData.LSWebService.CheckDirectPayEnabled(m_oClientData.DataWebSession, m_oClientSnapshot.FeeGroupID, m_oClientData.GetLocationIDCur(), m_oClientData.GetJurisdictionID(), m_iClientID, iServiceID) Then
                        ' Indigent clients get a warning and no invoice, except in New
                        ' Mexico, where the invoice is still created.
                        If m_oClientSnapshot.Indigent AndAlso
                                Not m_oClientData.GetJurisdictionID() = JurisdictionID.NM Then
                            MessageBox.Show(Me, m_oClientData.LangResource.GetTextC(ResTextClient.S_INDIGENT_CLIENT_WARN), m_oClientData.LangResource.GetTextC(ResTextClient.S_DETECTED_INDIGENT_CLIENT), MessageBoxButtons.OK)
                        Else
                            ' The invoice is dated with the interlock's log service date. Only a
                            ' positive invoice ID leads to a report download; zero or below shows
                            ' the no-result message.
                            Dim iInvoiceID As Integer = m_oClientData.LSWebService.SaveContractorInvoice(m_oClientData.DataWebSession, m_iClientID, m_iVehicleID, m_oClientData.GetLocationIDCur, m_oInterlock.LogServiceDate, iServiceID, m_oClientData.LoginDR.WebUserID, m_oClientData.GetJurisdictionID())

                            If iInvoiceID > 0 Then

                                Dim sRptPath As String
                                ' Builds the report query from the client, location, service date,
                                ' service, invoice, vehicle and payment IDs. For example, client
                                ' 5, location 9, service 3 and invoice 77 give ClientID=5,
                                ' SPIDs=9, ServiceID=3 and ContractorInvoiceID=77.
                                sRptPath = "reporting.aspx?mode=run&ID=816&ClientID=" & m_iClientID & "&SPIDs=" & CInt(m_oClientData.GetLocationIDCur()) & "&BeginDT=" & m_oInterlock.LogServiceDate.ToShortDateString & "&ServiceID=" & iServiceID & "&ContractorInvoiceID=" & iInvoiceID & "&VehicleID=" & m_iVehicleID & "&ServicePaymentID=" & CInt(iServicePayID)

                                Dim oWeb As fWebBrowser
                                oWeb = m_fMainForm.CreateWebBrowserDlg(sRptPath)
                                ' The server event handler is attached before the download starts,
                                ' so events raised during the download reach Handle_ServerEvent.
                                AddHandler oWeb.ServerEvent, AddressOf Handle_ServerEvent
                                oWeb.DownloadInvoice(True, False)

                            Else
                                'An error occurred, possibly while retrieving the invoice. The result will either be on the report itself,
                                'or in the server logs. Generally, this entire message should not occur, as if online, will error out before
                                'offering to create the iit in the first place.
                                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.S_DIRECT_PAY_NO_RESULT), m_oClientData.LangResource.GetTextC(ResTextClient.S_OOPS))
                            End If
                        End If
                    End If
                End If
            Catch ex As ServiceModel.EndpointNotFoundException
                ' Only an unreachable endpoint is caught here. Any other exception from the
                ' direct-pay block propagates out of Monitor, and the steps after it do not run.
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.S_DIRECT_PAY_NO_RESULT), m_oClientData.LangResource.GetTextC(ResTextClient.S_OOPS))
                m_oClientData.LogException(ex, False)
            End Try

            ' An Installed change is recorded only for a plain install, not for a vehicle swap.
            If newVehicleId Is Nothing Then
                RecordInstallChange(PlusDataTransfer.eInstallChangeType.Installed, m_iVehicleID)
            End If

            SaveClientOption()

            ' A non-empty event log path means the memory download happened. The final-download
            ' handling and the service completion depend on it.
            If String.IsNullOrWhiteSpace(m_sEventLogPath) = False Then
                'Ask webuser if the final download or not
                Dim oCauGaurdRuleDR = m_oInterlock.GetRule(eRegionRuleID.CauGuardDetailHireChange)

                Dim bIsCAUGuardEnabled As Boolean = False
                ' The CAU guard rule's Value is used as the flag when the rule exists; otherwise
                ' the flag stays False.
                If Not (oCauGaurdRuleDR Is Nothing) Then
                    bIsCAUGuardEnabled = oCauGaurdRuleDR.Value
                End If

                ' Calibration-on-the-spot always counts as a final download with no prompt. For
                ' other services, the Yes/No prompt appears only when the CAU guard rule is
                ' enabled, because OrElse and AndAlso short-circuit.
                If m_oInvServiceItem.ServiceID = ServiceID.CalibrationOnTheSpot OrElse
                    (bIsCAUGuardEnabled AndAlso MessageBox.Show(Me, m_oClientData.LangResource.GetTextC(ResTextClient.S_FINAL_DOWNLOAD_MSG), m_oClientData.LangResource.GetTextC(ResTextClient.S_FINAL_DOWNLOAD_TITLE), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes) Then
                    m_bFinalDownload = True

                    ' For conviction state CT a second confirmation is required. Declining shows
                    ' the no-certificate message, adds a client comment when online, and reverts
                    ' to a normal download.
                    If m_oClientSnapshot.ConvictionStateID = PlusDomain.RegionID.CT_STATE And m_bFinalDownload = True Then
                        If MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.S_FINAL_DOWNLOAD_CONV), m_oClientData.LangResource.GetTextC(ResTextClient.S_FINAL_DOWNLOAD_CONV_TITLE), MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.S_IIT_NO_CERT_MSG))

                            If m_oClientData.IsOnline() Then
                                m_oClientData.LSWebService.AddClientComment(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID, m_oClientData.LoginDR.FullName & " noted that the final download on " & DateTime.Now.ToShortDateString() & " was not authorized by the state.")
                            End If

                            m_bFinalDownload = False
                        End If
                    End If

                    ' The event log file is decrypted, deserialized, updated and encrypted back to
                    ' the same path. This runs whenever the condition above held, including when a
                    ' CT decline reset the flag; in that case ServiceType is left as it was.
                    Dim oEventLog As LSA_DeviceCommon.cEventLogSerializable = JsonConvert.DeserializeObject(Of LSA_DeviceCommon.cEventLogSerializable)(PlusCommon.cCrypt.Decrypt(File.ReadAllText(m_sEventLogPath)))
                    With oEventLog
                        If m_bFinalDownload Then
                            .ServiceType = EventLogServiceID.FinalDownload
                        End If
                    End With
                    LSA_DeviceCommon.cEventLogSerializable.EncryptEventlog(oEventLog, m_sEventLogPath)

                    'If our device supports eventlog caching, then also mark our local copy for final download
                    If m_oInterlock.SupportsEventlogCaching AndAlso m_bFinalDownload Then
                        CType(m_oInterlock, PlusDeviceHandler.FC250).m_oEventLogCache.ServiceType = EventLogServiceID.FinalDownload
                    End If

                End If

                ' The service is marked complete only after the event log file has been rewritten.
                ' Then Continue and the comment inputs become available.
                MarkServiceComplete()
                EnableShowButton(butContinue, True)
                AllowCommentInputs(True)
            Else
                ' With no event log, the service becomes no-charge before the invoice is
                ' completed.
                Microsoft.VisualBasic.MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.S_NOMEMORYDOWNLOAD), MsgBoxStyle.OkOnly)
                m_oInvServiceItem.ServiceID = PlusDomain.ServiceID.NoCharge

                OnInvoiceComplete()
            End If

        ElseIf ret = PlusDeviceHandler.Device.eDeviceReturnValue.ForceSwapOut Then
            m_oClientData.WriteLLF("DBG - Monitor returned force swap out")
            ' Client options are saved before SwapOut, matching the success branch, which also
            ' saves before completing.
            SaveClientOption()

            SwapOut(True, False)

        ElseIf ret = PlusDeviceHandler.Device.eDeviceReturnValue.ForceSwapIn Then
            ' During a vehicle swap, a device relay serial equal to FR999999 (case-insensitive) is
            ' not kept; the relay serial on the vehicle snapshot is used instead.
            If m_bFromVehicleSwap AndAlso String.Equals(m_oInterlock.RelaySerialNumber, "FR999999", StringComparison.OrdinalIgnoreCase) = True Then
                m_sRelaySerialBeforeSwap = m_oVehicleSnapshot.RelaySerial
            Else
                m_sRelaySerialBeforeSwap = m_oInterlock.RelaySerialNumber
            End If
            ' The vehicle is recorded as pending install before the event log is processed.
            RecordInstallChange(PlusDataTransfer.eInstallChangeType.PendingInstall, m_iVehicleID)

            m_oClientData.WriteLLF("DBG - Monitor returned force swap in.")
            ' ProcessEventLog is called even when the path is empty. The missing-event-log message
            ' is shown after it, not in place of it.
            ProcessEventLog(m_sEventLogPath, False)
            m_bSwapOutOnMonitor = True
            If String.IsNullOrWhiteSpace(m_sEventLogPath) Then
                Microsoft.VisualBasic.MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.S_SWAPIN_NO_EVENTLOG), MsgBoxStyle.OkOnly)
            End If
            ' These flags and the re-enabled relay entry let the user enter the replacement relay
            ' and continue into the swap-in.
            m_bFromSwapOut = True
            txtRelay.Enabled = True
            grpEntry.Enabled = True
            EnableShowButton(butContinue, True)
            AllowCommentInputs(True)
        ElseIf ret = -1 Then
            Microsoft.VisualBasic.MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.S_BAD_UNIT_FOR_SWAP), MsgBoxStyle.OkOnly)
            m_oInvServiceItem.ServiceID = PlusDomain.ServiceID.NoCharge
            OnInvoiceComplete()
            Disconnect(True)

        Else
            ' Any other result shows the failure text followed by the enum name of the result,
            ' then completes the invoice as no charge.
            Microsoft.VisualBasic.MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.S_SERVICE_FAILED) & " " & ret.ToString, MsgBoxStyle.OkOnly)
            m_oInvServiceItem.ServiceID = PlusDomain.ServiceID.NoCharge

            OnInvoiceComplete()
        End If

        ' The status is cleared on every path that reaches here, and the device result is
        ' returned. A recall may already have changed that result to ForceSwapIn.
        m_fMainForm.ShowStatus("")
        Return ret
    End Function
End Class
