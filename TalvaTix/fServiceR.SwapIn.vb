' Runs the swap-in service on the form: it checks preconditions, connects and validates the
' replacement device, lets the device perform the swap-in, then records the outcome. Early checks
' run in order (service time, camera type, relay serial, program eligibility, invoice service
' item), and each failure re-enables the buttons and leaves. When the swap-in follows a swap-out,
' the handset is reconnected and rejected if it is recalled, not installable, or one of the units
' just swapped out. On success the code reports unit type, firmware and direct-pay invoicing to
' the web service, records the install change and saves client options. Other results close the
' invoice item through OnInvoiceComplete.
Imports System.Threading
Imports TalvaTix.fMain
Imports System.ServiceModel

Imports PlusCommon
Imports PlusBusi
Imports PlusDomain
Imports BRIDEVEL_DeviceCommon
Imports PlusDeviceHandler
Imports PlusDeviceHandler.Device
Imports PlusClientData
Imports PlusDataTransfer
Imports SharedBusiCommon

Imports UnifiedBusiness.FirmwareRevision
Imports TalvaTix.basGeneral
Imports UnifiedLocalRepository.UnifiedLocalRepositoryManager
Imports PlusResource
Imports Newtonsoft.Json

Partial Public Class fServiceR
    Inherits System.Windows.Forms.Form

    'Support File-level modification of m_fMainForm (and so we can Set once in begin sub and use in diff subs/funcs)


    Private Sub SwapIn()
        DebugPrint(m_oClientData.LangResource.GetTextC(ResTextClient.DbgSwapInStart))
        If Not CheckServiceTimeDifference() Then
            EnableAllButtons()
            Exit Sub
        End If

        Dim sRelay As String
        Dim oSwapInObjs As cIIDSwapInObjs
        Dim eResult As eDeviceReturnValue

        ' When camera type checking is enabled, a connected camera whose serial fails
        ' CameraTypeCheck is rejected. The message lists the description of every serviceable
        ' device type flagged as a camera, and the handset is disconnected.
        If m_oInterlock.CameraConnected AndAlso m_bCameraTypeCheck AndAlso Not CameraTypeCheck(m_oInterlock.CameraSerialNumber) Then
            Dim sCameraTypes As String = "Camera must be one of the following types for Swap In service:" & Environment.NewLine
            For Each oDeviceType As cUnit_RegionUnitTypeBrandServiceXrefDR In m_oServiceableDeviceTypes
                If oDeviceType.IsCamera Then
                    sCameraTypes = sCameraTypes & oDeviceType.Description & Environment.NewLine
                End If
            Next
            MessageBox.Show(sCameraTypes)
            Disconnect(True)
            Exit Sub
        End If

        If GetRelayValue() = "" Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.RelaySerialRequired), MsgBoxStyle.OkOnly)
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
            Exit Sub
        End If

        m_fMainForm.ShowStatus(m_oClientData.LangResource.GetTextC(ResTextClient.StatusPerformingSwapIn))
        m_sEventLogPath = ""
        m_iEventLogServiceID = EventLogServiceID.SwapIn

        If Not VerifyProgramEligibility(m_iEventLogServiceID) Then
            Showhourglass(Me, False)
            EnableAllButtons()
            Exit Sub
        End If

        ' The invoice service item must exist, because its AppointmentID is passed to the device
        ' and its ServiceID is set on every non-success result.
        If m_oInvServiceItem Is Nothing Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.NoInvoiceServiceItem), MsgBoxStyle.OkOnly)
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
            Exit Sub
        End If

        DebugPrint(m_oClientData.LangResource.GetTextC(ResTextClient.DbgSwapInFromSwapOut) & m_bFromSwapOut.ToString())
        ' After a swap-out, the interlock is rebuilt (up to three InitializeInterlock calls while
        ' it is still Nothing) and reconnected before the new handset is validated.
        If m_bFromSwapOut Then
            Dim iTries As Object = 3
            While m_oInterlock Is Nothing And iTries > 0
                InitializeInterlock()
                iTries -= 1
            End While

            If m_oInterlock IsNot Nothing Then
                ' A USB handset setting connects through "COM1" with "AM". Any other setting is
                ' passed through as the port name with an empty second argument.
                If m_oClientData.SettingsGeneral.HandsetComm = "USB" Then
                    m_bConnected = m_oInterlock.Connect("COM1", "AM", False, True, True, False)
                Else
                    m_bConnected = m_oInterlock.Connect(m_oClientData.SettingsGeneral.HandsetComm, "", False, True, True, False)
                End If
            Else
                m_bConnected = False
            End If
            ' The Disconnect toolbar button follows the connection result, so it stays disabled if
            ' the reconnect failed.
            tbutDisconnect.Enabled = m_bConnected

            If m_bConnected Then
                Dim bInvalidDevice As Boolean = False
                Dim sHandsetSerial As String = m_oInterlock.HandsetSerialNumber
                If CheckForDeviceRecall(sHandsetSerial) Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DeviceRecalled), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.DeviceRecalledTitle))
                    bInvalidDevice = True
                Else
                    Dim oInstalls As cServiceUnitInstallsDR = CheckForInstall(sHandsetSerial, m_oInterlock.RelaySerialNumber, m_oInterlock.CameraSerialNumber)
                    ' Only devices whose verify-install status is Available or Uninstalled may be
                    ' installed. Any other status marks the device invalid.
                    If oInstalls.ServiceVerifyInstallDR.Status <> InstallStatusID.Available AndAlso oInstalls.ServiceVerifyInstallDR.Status <> InstallStatusID.Uninstalled Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DeviceNotAvailableForInstall), MsgBoxStyle.Exclamation)
                        bInvalidDevice = True
                    End If

                    ' For an FC250, any relay or camera install records on file block the swap-in.
                    ' Each record is listed by type and serial between a header and a footer
                    ' before the device is marked invalid.
                    If Not bInvalidDevice AndAlso TypeOf m_oInterlock Is FC250 AndAlso m_oRelayAndCameraInstallInfo.Count > 0 Then
                        Dim sInstalledInfo As String = m_oClientData.LangResource.GetTextC(ResTextClient.RelayCameraInstalledHeader)
                        For Each oInstallInfo As cUnit_RelayCameraInstallInfoDR In m_oRelayAndCameraInstallInfo
                            Dim sDeviceType As String = If(oInstallInfo.isRelay, "Relay", "Camera")
                            sInstalledInfo = sInstalledInfo & vbCrLf & m_oClientData.LangResource.GetTextC(ResTextClient.DeviceTypeLabel) & sDeviceType & vbTab & m_oClientData.LangResource.GetTextC(ResTextClient.SerialNumberLabel) & oInstallInfo.Serial
                        Next
                        sInstalledInfo = sInstalledInfo & vbCrLf & m_oClientData.LangResource.GetTextC(ResTextClient.RelayCameraInstalledFooter)
                        MessageBox.Show(sInstalledInfo, m_oClientData.LangResource.GetTextC(ResTextClient.RelayCameraInstalledTitle), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bInvalidDevice = True
                    End If
                End If

                ' The incoming device must differ from the one swapped out. A match on handset
                ' serial, or on a non-empty relay or camera serial from the swap-out arguments,
                ' marks it invalid.
                If m_SwapOutArgs IsNot Nothing Then
                    If m_sSerialNumber = sHandsetSerial OrElse (Not String.IsNullOrEmpty(m_SwapOutArgs.relaySerialNumber) AndAlso m_SwapOutArgs.relaySerialNumber = m_oInterlock.RelaySerialNumber) OrElse (Not String.IsNullOrEmpty(m_SwapOutArgs.cameraSerialNumber) AndAlso m_SwapOutArgs.cameraSerialNumber = m_oInterlock.CameraSerialNumber) Then
                        bInvalidDevice = True
                    End If
                End If

                ' All invalid-device cases share one exit, which disconnects and re-enables entry,
                ' the relay box and the swap-in button so another device can be tried.
                If bInvalidDevice Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.SwapInDeviceInvalid), MsgBoxStyle.OkOnly)
                    Disconnect(False)
                    grpEntry.Enabled = True
                    txtRelay.Enabled = True
                    EnableShowButton(butSwapin, Not m_bConnected)
                    Exit Sub
                End If

                ' Only a validated handset replaces the stored serial number, and the serial cache
                ' is captured from it.
                m_sSerialNumber = sHandsetSerial
                CaptureSerialCache()
            End If
        End If

        ' For an online FC250 whose client brand matches one specific brand ID, the connected
        ' unit's manufacturer ID must match the matching manufacturing configuration before the
        ' swap-in continues.
        If m_oClientData.IsOnline() AndAlso TypeOf m_oInterlock Is FC250 Then
            Dim iClientBrandID As Integer = m_oClientData.LSWebService.QS_GetClientBrandID(m_oClientData.DataWebSession, m_iClientID, CInt(m_oClientData.GetJurisdictionID()))
            Dim iManufacturerID As Integer = 0
            If iClientBrandID = BrandID.Alremex Then
                ' Re-reads the manufacturer ID on each pass until it is ALREMEX. Answering Yes
                ' disconnects and leaves the method. Answering No asks for the correct device and
                ' reads again.
                While iManufacturerID <> L250_DLL.Protocol.Engineering.ManufacturingConfig.ALREMEX
                    iManufacturerID = CInt(CType(m_oInterlock, FC250).manufacturerID)
                    If iManufacturerID <> L250_DLL.Protocol.Engineering.ManufacturingConfig.ALREMEX Then
                        If MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.WrongManufacturerPrompt), m_oClientData.LangResource.GetTextC(ResTextClient.WrongManufacturerTitle), MessageBoxButtons.YesNo) = DialogResult.Yes Then
                            m_oInterlock.Disconnect()
                            Exit Sub
                        End If
                        MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.ConnectCorrectManufacturer))
                    End If
                End While
            End If
        End If

        ' Firmware handling is skipped for handset-only service. A failed update from the
        ' repository ends the method. A successful check is followed by a five-second pause, and
        ' an unavailable repository only posts a status message to the device.
        If Not bHSOnlyService Then
            Dim oFirmwareRepository As FirmwareRevisionRepository = Nothing
            If GetFirmwareRevisionsFromRepository(oFirmwareRepository) Then
                If m_oInterlock.CheckForFirmwareUpdateFromRepository(oFirmwareRepository) = eFirmwareUpdateResult.Failed Then
                    m_fMainForm.ShowStatus("")
                    EnableAllButtons()
                    Exit Sub
                End If
                Thread.Sleep(5000)
            Else
                m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.FirmwareRepositoryUnavailable), False)
            End If

            ' On an FC250 with handset firmware at or above 11180, not in handset-only state and
            ' with no camera connected, the device's last known information is cleared.
            If TypeOf m_oInterlock Is FC250 AndAlso Not m_oInterlock.HandsetOnlyState AndAlso CType(m_oInterlock, FC250).HandsetFirmwareVersion >= 11180 AndAlso Not m_oInterlock.CameraConnected Then
                CType(m_oInterlock, FC250).ClearLastKnownInfo()
            End If
        End If

        CheckForPrompt(ServiceID.SwapIn)

        ' Connection is checked after CheckForPrompt. When the swap-in does not follow a swap-out,
        ' m_bConnected reflects the earlier connection made on the form.
        If Not m_bConnected Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DeviceNotConnected), MsgBoxStyle.OkOnly)
            m_fMainForm.ShowStatus("")
            EnableAllButtons()
            Exit Sub
        End If

        ' Comment, button and entry inputs stay locked from here until a result path turns them
        ' back on.
        AllowCommentInputs(False)
        DisableAllButtons()
        AllowEntryInputs(False)

        m_oInterlock.Elevation = m_oLocationMe.Elevation

        ' Without a client options file the swap-in cannot continue, since ReviewClientOptions and
        ' the options handed to the device depend on it.
        If String.IsNullOrWhiteSpace(m_optionsFile) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ClientOptionsMissing), MsgBoxStyle.OkOnly)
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

        SetMonitorCalibrationLocked()
        sRelay = GetRelayValue()

        ' For an online wireless camera outside the location checked by ClientLocationIsAustralia,
        ' the web service is asked whether wireless data exists for the camera serial. A miss is
        ' saved as a device failure tied to the appointment and location.
        If m_oInterlock.CameraConnected AndAlso m_oInterlock.IsWirelessCamera() AndAlso m_oClientData.IsOnline() AndAlso Not ClientLocationIsAustralia() Then
            Dim bWirelessDataFound As Boolean = True
            m_oClientData.WriteLLF("DBG - Wireless camera detected. Checking for wireless data.")
            If Not m_oClientData.LSWebService.CheckForWirelessData(m_oClientData.DataWebSession, CInt(m_oClientData.GetJurisdictionID()), m_oInterlock.CameraSerialNumber, 5, "IID") Then
                m_oClientData.WriteLLF("DBG - No wireless data found.")
                Try
                    Dim oDeviceFailure As New cDeviceFailureDR()
                    With oDeviceFailure
                        .DeviceFailureID = 0
                        If m_oInvServiceItem IsNot Nothing Then
                            .AppointmentID = m_oInvServiceItem.AppointmentID
                        Else
                            .AppointmentID = 0
                        End If
                        .SerialNumber = m_oInterlock.CameraSerialNumber
                        .Message = "Camera wireless data check failed."
                        .DeviceFailureDT = DateTime.Now
                        .LocationID = CInt(m_oClientData.SettingsGeneral.LocationID)
                    End With
                    ' The flag is cleared before SaveDeviceFailure, so the IMEI update below still
                    ' reports missing data even if saving the failure throws.
                    bWirelessDataFound = False
                    SaveDeviceFailure(oDeviceFailure)
                Catch ex As Exception
                End Try
            End If

            ' FC250 cameras with firmware at or above 1090 send their IMEI, camera serial and the
            ' wireless-data result to the web service.
            If TypeOf m_oInterlock Is FC250 AndAlso CType(m_oInterlock, FC250).CameraFirmwareversion >= 1090 Then
                m_oClientData.LSWebService.UpdateIMEINumber(m_oClientData.DataWebSession, CType(m_oInterlock, FC250).GetIMEINumber(), CType(m_oInterlock, FC250).CameraSerialNumber, bWirelessDataFound, m_oClientData.LoginDR.WebUserID, CInt(m_oClientData.GetLocationIDCur()), CInt(m_oClientData.GetJurisdictionID()))
            End If
        End If

        DebugPrint(m_oClientData.LangResource.GetTextC(ResTextClient.DbgSwapInCallDevice))

        ' The swap-in arguments gather client identity, vehicle, odometer, device and client
        ' options, calibration choice and settings, relay and handset serials, appointment and
        ' brand for the device call.
        oSwapInObjs = New cIIDSwapInObjs()
        oSwapInObjs.iClientID = m_iClientID
        oSwapInObjs.dtNextServiceDate = GetNextServiceDate()
        oSwapInObjs.iOdometer = m_iOdometer
        oSwapInObjs.oDeviceOptions = m_oDeviceSettings
        oSwapInObjs.oClientOptions = m_oClientOption
        oSwapInObjs.sFirstName = m_sClientFirstName
        oSwapInObjs.sMiddleName = m_sClientMiddleName
        oSwapInObjs.sLastName = m_sClientLastName
        oSwapInObjs.sSuffixName = m_sClientSuffix
        oSwapInObjs.sRelaySerial = sRelay
        oSwapInObjs.bIncludeCalibration = chkMonitorCalibration.Checked
        oSwapInObjs.oCal = GetCalibrationSettings()
        oSwapInObjs.sSerialNumber = m_sSerialNumber
        ' Starter and horn relay tests are requested only for non-commercial clients, and only
        ' when the location forces them.
        oSwapInObjs.bStarterTest = m_iClientTypeID <> ClientTypeID.Commercial AndAlso m_oLocationMe.StarterRelayForce
        oSwapInObjs.bHornTest = m_iClientTypeID <> ClientTypeID.Commercial AndAlso m_oLocationMe.HornRelayForce
        oSwapInObjs.iVehicleID = m_iVehicleID
        oSwapInObjs.iFeeGroupTypeID = m_iClientFeeGroupTypeID
        oSwapInObjs.FailedStabilityCausesSwap = m_bFailedStabilityCausesSwap
        oSwapInObjs.brandID = m_oClientData.LoginDR.BrandId
        oSwapInObjs.iAppointmentID = m_oInvServiceItem.AppointmentID
        oSwapInObjs.bHasCameraInstalled = m_bHasCameraInstalled

        ' An FC250 is given this form as its parent before the swap-in runs.
        If TypeOf m_oInterlock Is FC250 Then
            CType(m_oInterlock, FC250).ParentForm = Me
        End If

        eResult = m_oInterlock.SwapIn(oSwapInObjs)
        DebugPrint(m_oClientData.LangResource.GetTextC(ResTextClient.DbgSwapInDeviceReturned))

        If m_bFromSwapOut AndAlso eResult <> eDeviceReturnValue.Success Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.SwapInFailed), MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.SwapInFailedTitle))
            Disconnect(False)
            txtRelay.Enabled = True
            EnableShowButton(butSwapin, True)
            m_sSerialNumber = ""
            m_sSerialRelay = ""
            m_sSerialCamera = ""
            m_fMainForm.ShowStatus("")
            Exit Sub
        End If

        If eResult = eDeviceReturnValue.Success Then
            ' The unit type is fetched from the web service. If the call throws, three brand IDs
            ' get a fixed fallback. The Finally block applies whatever value results, which stays
            ' 0 for any other brand.
            If m_oClientData.IsOnline() AndAlso m_bConnected AndAlso TypeOf m_oInterlock Is FC250 Then
                Dim oUnitType As Object = 0
                Try
                    oUnitType = m_oClientData.LSWebService.IID_GetUnitType(m_oInterlock.HandsetSerialNumber, CInt(m_oClientData.GetJurisdictionID()))
                Catch ex As Exception
                    If m_oClientData.LoginDR.BrandId = BrandID.Guardian Then
                        oUnitType = 50
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to Brightway")
                    End If
                    If m_oClientData.LoginDR.BrandId = BrandID.CydeZo Then
                        oUnitType = 46
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to CydeZo")
                    End If
                    If m_oClientData.LoginDR.BrandId = BrandID.Alremex Then
                        oUnitType = 56
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to Alremex")
                    End If
                Finally
                    CType(m_oInterlock, FC250).SetManufacturerConfigFromUnitType(CInt(oUnitType))
                End Try
            End If

            If m_oClientData.IsOnline() AndAlso TypeOf m_oInterlock Is FC250 Then
                ' The handset firmware version is reported as text for the handset serial, with a
                ' fixed value of 46 passed alongside it.
                m_oClientData.LSWebService.UpdateFirmwareVersion(m_oClientData.DataWebSession, CInt(m_oClientData.GetJurisdictionID()), m_oInterlock.HandsetSerialNumber, 46, CType(m_oInterlock, FC250).HandsetFirmwareVersion.ToString())
            End If

            ' Only EndpointNotFoundException is caught here. It shows the invoice-failure message
            ' and is logged, while any other web service error leaves the method.
            Try
                If m_oClientData.IsOnline() AndAlso m_oClientData.LSWebService.CheckDirectPayEnabled(m_oClientData.DataWebSession, m_oClientSnapshot.FeeGroupID, CInt(m_oClientData.GetLocationIDCur()), CInt(m_oClientData.GetJurisdictionID()), m_iClientID, 8) Then
                    ' When direct pay is enabled, an indigent client outside the NewYork
                    ' jurisdiction gets a notice instead of a contractor invoice.
                    If m_oClientSnapshot.Indigent AndAlso m_oClientData.GetJurisdictionID() <> JurisdictionID.NewYork Then
                        MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.IndigentDirectPay), m_oClientData.LangResource.GetTextC(ResTextClient.IndigentDirectPayTitle), MessageBoxButtons.OK)
                    Else
                        ' A positive contractor invoice ID leads to a report URL built from
                        ' client, location, service date, invoice and vehicle IDs. That URL is
                        ' opened in a browser dialog whose server events go to Handle_ServerEvent
                        ' before the invoice download starts.
                        Dim iContractorInvoiceID As Integer = m_oClientData.LSWebService.SaveContractorInvoice(m_oClientData.DataWebSession, m_iClientID, m_iVehicleID, CInt(m_oClientData.GetLocationIDCur()), m_oInterlock.LogServiceDate, 8, m_oClientData.LoginDR.WebUserID, CInt(m_oClientData.GetJurisdictionID()))
                        If iContractorInvoiceID > 0 Then
                            Dim sReportUrl As String = "reporting.aspx?mode=run&ID=816&ClientID=" & m_iClientID & "&SPIDs=" & CInt(m_oClientData.GetLocationIDCur()) & "&BeginDT=" & m_oInterlock.LogServiceDate.ToShortDateString() & "&ServiceID=" & 8 & "&ContractorInvoiceID=" & iContractorInvoiceID & "&VehicleID=" & m_iVehicleID & "&ServicePaymentID=" & 19
                            Dim oWebBrowser As fWebBrowser = m_fMainForm.CreateWebBrowserDlg(sReportUrl)
                            AddHandler oWebBrowser.ServerEvent, AddressOf Handle_ServerEvent
                            oWebBrowser.DownloadInvoice(True, False)
                        Else
                            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.ContractorInvoiceFailed), m_oClientData.LangResource.GetTextC(ResTextClient.ContractorInvoiceFailedTitle))
                        End If
                    End If
                End If
            Catch ex As EndpointNotFoundException
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.ContractorInvoiceFailed), m_oClientData.LangResource.GetTextC(ResTextClient.ContractorInvoiceFailedTitle))
                m_oClientData.LogException(ex, False)
            End Try

            PostInstallLikeServiceCOInstallCheck()

            If sRelay <> GetRelayValue() Then
                SetRelayValue(sRelay)
            End If

            ' When the swap-in is part of a vehicle swap, the install change is recorded against
            ' the new vehicle ID instead of the current one.
            If m_bFromVehicleSwap Then
                RecordInstallChange(eInstallChangeType.SwapIn, CStr(m_iNewVehicleID))
            Else
                RecordInstallChange(eInstallChangeType.SwapIn, CStr(m_iVehicleID))
            End If

            SaveClientOption()

            ' A non-empty event log path enables Continue and comment input and ends the swap-out
            ' follow-up state. Without a log, the service item's ServiceID is set to 9 and the
            ' invoice is completed at once.
            If Not String.IsNullOrWhiteSpace(m_sEventLogPath) Then
                EnableShowButton(butContinue, True)
                AllowCommentInputs(True)
                m_bFromSwapOut = False
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.NoEventLogDownloaded), MsgBoxStyle.OkOnly)
                m_oInvServiceItem.ServiceID = 9
                OnInvoiceComplete()
            End If
        ElseIf eResult = eDeviceReturnValue.Aborted Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.SwapInFailed), MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.SwapInFailedTitle))
            m_oInvServiceItem.ServiceID = 9
            OnInvoiceComplete()
            Disconnect(True)
        ElseIf eResult = eDeviceReturnValue.Failure Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DeviceError) & " " & eResult.ToString() & m_oClientData.LangResource.GetTextC(ResTextClient.DeviceErrorNotSwapped), MsgBoxStyle.OkOnly)
            Disconnect(False)
            m_sSerialNumber = "000000"
            m_sSerialRelay = ""
            m_sSerialCamera = ""
            m_oInvServiceItem.ServiceID = 9
            OnInvoiceComplete()
        Else
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DeviceError) & " " & eResult.ToString(), MsgBoxStyle.OkOnly)
            m_oInvServiceItem.ServiceID = 9
            OnInvoiceComplete()
        End If

        ' Every path that reaches here drops the swap-out arguments, so a later swap-in no longer
        ' compares against the devices swapped out.
        m_SwapOutArgs = Nothing
        m_fMainForm.ShowStatus("")
    End Sub

End Class
