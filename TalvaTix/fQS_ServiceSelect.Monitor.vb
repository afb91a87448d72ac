Imports PlusBusi
Imports PlusClientData
Imports PlusDomain
Imports PlusCommon
Imports PlusDataTransfer
Imports Ionic.Zip
Imports PlusDeviceHandler
Imports PlusClientHelper
Imports SerDeviceComm
Imports Newtonsoft.Json
Imports PlusResource

Partial Public Class fQS_ServiceSelect
    Inherits System.Windows.Forms.Form

#Region "Class variables"

#End Region


#Region "Event Handlers"
    Private Sub btnMonitor_Click(sender As Object, e As EventArgs) Handles btnMonitor.Click
        Dim oLogItem As New cQuickService.QuickServiceLogItem

        'Make sure we're still online before trying to do anything.
        If Not m_oClientData.OnlineCheck() Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.NETWORK_UNAVAILABLE))
            If Not m_oDevice Is Nothing Then
                m_oDevice.Disconnect()
            End If
            bDisconnected = True
            Exit Sub
        End If

        'Get the tampering information
        SetTamperingInformation()

        m_oServiceItems.ServiceID = PlusDomain.ServiceID.SCHEDULED_CAL

        'This is for the log dowload for a scheduled calibration, default it to 1
        'this can change further down once the appointment is validated and some checks are made
        m_oServiceItems.EventLogServiceID = 1

        m_oServiceItems.ForceCalibration = False

        'make sure when we load up the historical cal data, we load in the information for this vehicle
        m_oServiceItems.VehicleID = m_oDevice.VehicleID

        ' Everything below runs only when a valid monitor or recall appointment is found;
        ' otherwise the click does nothing more.
        If FindAndValidateAppointmentForMonitorOrRecall(PlusDomain.EventLogServiceID.QS_MONITOR) Then
            'check if device is recalled but camera is missing
            If m_oClientData.IsOnline() Then
                If (m_oDevice.CameraConnected = False) Then
                    ' The server is asked only when online and no camera is attached; a vehicle
                    ' that needs its camera for a recall cannot go on without one.
                    If m_oClientData.LSWebService.CheckInstalledCameraForRecall(m_oClientData.DataWebSession, m_oServiceItems.VehicleID) Then
                        MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.PLEASE_CONNECT_CAMERA_FOR_RECALL))
                        m_oDevice.Disconnect()
                        bDisconnected = True
                        Close()
                        Exit Sub
                    End If
                End If
            End If

            'Show any system messages for this client, vehicle and location
            m_fMain.ShowSystemMessages(m_oServiceItems.ClientID, SystemMessageTypeID.CLIENT_INSTALL, m_fMain, m_oServiceItems.LocationID, True)         'Pass in true to indicate the message was launched from the fMain (or something similar)
            m_fMain.ShowSystemMessages(m_oServiceItems.VehicleID, SystemMessageTypeID.VEHICLE_INSTALL, m_fMain, m_oServiceItems.LocationID, True)

            'get the rule set for the Unit for Region 0
            'through the web GetRegionRuleDetails
            If m_oDevice.RegionRules.Count = 0 Then
                ' When the rules still cannot be loaded after the retries, bDisconnected is set
                ' and the click ends without closing the form.
                If Not WSUtils.WSRetry(AddressOf GetDeviceRegionRules, 3, 3000) Then
                    bDisconnected = True
                    Exit Sub
                End If
            End If

            ' The presenter gets device progress only while the event log is read; the handler is
            ' detached right after so later device work does not drive this progress bar.
            AddHandler m_oDevice.UpdateProgress, AddressOf m_oPBPresenter.UpdateProgress
            ViewEventlog(False, True, True, True)
            RemoveHandler m_oDevice.UpdateProgress, AddressOf m_oPBPresenter.UpdateProgress

            Dim rule As RegionRuleDetailDR = m_oDevice.GetRule(eRegionRuleID.REQIUIRE_STATE_OF_CONVICTION)
            Dim ReqStateConviction_OLD As Boolean = False
            ' A missing rule counts as not requiring the state of conviction check.
            If Not rule Is Nothing Then
                ReqStateConviction_OLD = rule.Value
            End If

            If (ReqStateConviction_OLD) Then
                ' If the technician answers No, ServiceID and EventLogServiceID keep their
                ' scheduled calibration defaults.
                If (MessageBox.Show(Me, m_oClientData.LangResource.GetTextC(ResTextClient.ASK_TO_SC_OLD), m_oClientData.LangResource.GetTextC(ResTextClient.REQUIRE_STATE_OF_CONVICTION), MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes) Then


                    Dim showconvictiontransfer As Boolean = False

                    ' The transferred question is asked only for conviction state CT; for other
                    ' states showconvictiontransfer stays False and is not needed by the test
                    ' below.
                    If m_oServiceItems.StateOfConvictionID = PlusDomain.RegionID.CT_STATE Then
                        showconvictiontransfer = (MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.ASK_CLIENT_TRANSFERRED), m_oClientData.LangResource.GetTextC(ResTextClient.ASK_CLIENT_TRANSFERRED_Q), MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes)
                    End If

                    ' AndAlso binds tighter than OrElse, so any conviction state other than CT
                    ' always switches to transfer-down, and CT does so only when the technician
                    ' confirms the client was transferred. Otherwise the client is told they are
                    ' not eligible, a client comment is added, and the visit goes on as a
                    ' scheduled calibration.
                    If (m_oServiceItems.StateOfConvictionID = PlusDomain.RegionID.CT_STATE AndAlso showconvictiontransfer OrElse m_oServiceItems.StateOfConvictionID <> PlusDomain.RegionID.CT_STATE) Then
                        ' Clearing IsVehicleSwap here means a transfer-down visit never takes the
                        ' vehicle swap branch further down.
                        m_oServiceItems.IsVehicleSwap = False
                        m_oServiceItems.ServiceID = PlusDomain.ServiceID.VEH_TRANSFER_DWN
                        ' This replaces the default EventLogServiceID of 1 set earlier, so the log
                        ' download for this visit uses the transfer-down value instead of the
                        ' scheduled calibration one.
                        m_oServiceItems.EventLogServiceID = 13


                        Dim oLogItems As New cQuickService.QuickServiceLogItem
                        oLogItems.AppointmentID = m_oServiceItems.AppointmentID
                        oLogItems.ClientID = m_oServiceItems.ClientID
                        oLogItems.QSServiceStepID = Nothing
                        oLogItems.QSServiceStepResultDetails = "Final Download appointment selected. Modifying the EventlogServiceID to Final Download."
                        oLogItems.QSServiceStepResultID = Nothing
                        oLogItems.Serial = m_oDevice.HandsetSerialNumber
                        UploadQSLog(oLogItems)

                    Else
                        'throw msg that they are not eligible
                        MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_NOT_ELIGIBLE_FOR_SERVICE))
                        'add comment for client (we may not be online)
                        m_oClientData.LSWebService.AddClientComment(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID, m_oClientData.LoginDR.FullName + m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_IS_NOT_ELIGIBLE_FOR_SERVICE) _
                            + Date.Now.ToShortDateString + m_oClientData.LangResource.GetTextC(ResTextClient.DUE_TO_TRANSFER_DOWN_FROM_EXTERNAL_RECORDS))
                    End If

                End If
            End If

            ' The empty start value is what the no-unified-options check below tests, so it must
            ' stay empty unless the web call returns something.
            Dim sUnifiedOptions As String = ""

            'Grab the unified options from the web.
            If Not WSUtils.WSRetry(Sub() sUnifiedOptions = GetUnifiedOptionsFile(), 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If

            ' Only this jurisdiction asks about the fee status: Yes sets the client indigent, No
            ' clears it. Nothing is sent when offline.
            If m_oClientData.GetJurisdictionID = JurisdictionID.LION_IN_TX2_TX_CV Then
                If (MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.QS_VERIFY_FEE_STATUS), m_oClientData.LangResource.GetTextC(ResTextClient.QS_CAPTION_VERIFY_FEE_STATUS), MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes) Then
                    If m_oClientData.IsOnline Then
                        m_oClientData.LSWebService.SetClientIndigentStatus(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID, True)
                    End If
                Else
                    If m_oClientData.IsOnline Then
                        m_oClientData.LSWebService.SetClientIndigentStatus(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID, False)
                    End If
                End If
            End If

            ' The VIN checked below comes from this server service check, not from the device.
            Dim oCheckResult = JsonConvert.DeserializeObject(Of cServiceCheck.cServiceCheckFields)(m_oClientData.LSWebService.ClientServiceCheck(m_oClientData.DataWebSession, m_oServiceItems.VehicleID, m_oClientData.GetJurisdictionID))
            Dim bRequireVinVerification As Boolean = False
            If m_oClientData.IsOnline Then
                bRequireVinVerification = m_oClientData.LSWebService.GetVinVerificationEnabled(m_oClientData.GetLocationIDCur)
            End If

            '@US3483 This block will call vinverification screen to verify VIN number
            '        It will always ask VIN when it is null in PlusDB. 
            '        If VIN verification is not needed for the Location (defaultKit config in Plusdb), then we will only use 
            '        one screen fVehicleEdit to ask VIN when it is null. Client has option to enter VIN or try to get it 
            '        from relay via getIdentification command. 
            '        If VIN verification is needed for the Location (defaultKit config), then we will use the 
            '        fVehicleEdit screen in verification mode until a valid VIN is entered. 
            If (bRequireVinVerification) Then

                'The strMsg string is used to construct various VIN Errors and since it needs to be initialized by
                'the Validate_VIN_Format() call, a zero length string simulates a starting value
                Dim strMsg As String = ""

                Dim sVinNumber As String = oCheckResult.VIN
                Dim iMaxSize As Integer = 2000
                cVehicle.Validate_VIN_Format(sVinNumber, iMaxSize, strMsg)

                ' The loop ends only when Validate_VIN_Format leaves strMsg empty. Each pass
                ' re-checks the text typed into the edit screen, and closing that screen without
                ' an update disconnects the device and closes this form.
                While strMsg <> ""
                    MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.NO_VIN_NUMBER_TEXT))

                    Dim oVINVeriScreen As New fVehicleEdit(m_fMain, m_oClientData, m_oServiceItems.ClientID, m_oServiceItems.LocationID, True, Nothing)
                    oVINVeriScreen.VehicleID = m_oServiceItems.VehicleID
                    oVINVeriScreen.FromService = True
                    oVINVeriScreen.OnlineForced = True
                    oVINVeriScreen.ShowDialog(Me)
                    'Check if the VIN value was updated, consistent with other screens which use the verify VIN number logic
                    If oVINVeriScreen.Updated = False Then
                        'The user close the screen without update the required VIN number, we need to close service screen and disconnect device
                        m_oDevice.Disconnect()
                        MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.NEED_VIN_TO_GO_ON))
                        oVINVeriScreen.Dispose()
                        Close()
                        Exit Sub
                    End If
                    Dim sNewVIN As String = oVINVeriScreen.txtVIN.Text
                    oVINVeriScreen.Dispose()
                    iMaxSize = 2000
                    cVehicle.Validate_VIN_Format(sNewVIN, iMaxSize, strMsg)
                End While

            Else
                ' Without location VIN verification the edit screen is shown once and its result
                ' is not checked, so the visit goes on even if the VIN is still empty.
                If oCheckResult.VIN Is Nothing Or oCheckResult.VIN = "" Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.NO_VIN_NUMBER_TEXT))


                    Dim oVINVeriScreen As New fVehicleEdit(m_fMain, m_oClientData, m_oServiceItems.ClientID, m_oServiceItems.LocationID, False, Nothing)
                    oVINVeriScreen.VehicleID = m_oServiceItems.VehicleID
                    oVINVeriScreen.FromService = True
                    oVINVeriScreen.OnlineForced = True
                    oVINVeriScreen.ShowDialog(Me)
                End If
            End If
            'If sUnifiedOptions is still a zero-length string, it means the client does
            'not have any unified options. Write to the eventlog.
            If sUnifiedOptions = "" Then

                '2018-01-18 due to pj4929. 

                oLogItem = New cQuickService.QuickServiceLogItem

                oLogItem.AppointmentID = New Nullable(Of Integer)(m_oServiceItems.AppointmentID)
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "Client had no unified options available for install."
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.HandsetSerialNumber

                UploadQSLog(oLogItem)

                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.QSCLIENT_HAS_NO_UNIFIED_OPTIONS))
                Me.Close() ' if there is no action in unified options, close the form
                Return

            End If

            'Grab the latest unified option for this customer.
            m_oServiceItems.Options = JsonConvert.DeserializeObject(Of SortedDictionary(Of String, Object))(m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID))

            If m_oServiceItems.IsVehicleSwap Then

                Dim oLogItems As New cQuickService.QuickServiceLogItem
                oLogItems.AppointmentID = m_oServiceItems.AppointmentID
                oLogItems.ClientID = m_oDevice.ClientID
                oLogItems.QSServiceStepID = Nothing
                oLogItems.QSServiceStepResultDetails = "Vehicle swap appointment selected. switching service types."
                oLogItems.QSServiceStepResultID = Nothing
                oLogItems.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oLogItems)

                'To avoid getting into a loop, if this service check returns a vehicle swap for their 
                'scheduled calibration, then do the vehicle swap.
                RunVehicleSwap()
                ' Returning here stops the monitor invoice and the scheduled calibration screen
                ' from being created as well as the swap.
                Exit Sub
            End If

            oLogItem = New cQuickService.QuickServiceLogItem

            oLogItem.AppointmentID = 0
            oLogItem.ClientID = m_oDevice.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "Quick Service Monitor " _
                                                & "selected. Relay serial:" _
                                                & m_oDevice.RelaySerialNumber _
                                                & " " _
                                                & "CameraSerial:" _
                                                & m_oDevice.CameraSerialNumber
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oDevice.HandsetSerialNumber

            UploadQSLog(oLogItem)


            ' m_bCloseWithoutStartingService is read right after CreateInvoice; when it is set,
            ' the form closes and no service screen opens.
            CreateInvoice(m_oServiceItems.ServiceID)
            If m_bCloseWithoutStartingService Then
                Me.Hide()
                Close()
            Else
                'Multiple services can be added to the QuickServiceArgs class, but for now they 
                'always start with scheduled calibration, and then they check the unified options
                'and follow through with the specific service, given the unified options.

                Dim listServiceStepsForThisForm = New List(Of Integer)
                listServiceStepsForThisForm.Add(4)
                listServiceStepsForThisForm.Add(105)
                listServiceStepsForThisForm.Add(3)
                listServiceStepsForThisForm.Add(20)

                m_oClientData.WriteLLF("DBG - AppointmentID: " + m_oServiceItems.AppointmentID.ToString)

                Dim oServiceMonitor As New QSService(m_oDevice,
                                                     m_oClientData,
                                                     m_oServiceItems,
                                                     QSServiceID.SCHED_CALIBRATION,
                                                     m_oWebService,
                                                     m_iJurisdictionID,
                                                     m_oTamperingInformation,
                                                     m_oServiceItems.IsHandsetOnlyService,
                                                     False)
                Dim fServiceMonitor As New fQS_Service(m_oClientData, m_oWebService, m_oDevice, oServiceMonitor, fMain, QSInvoiceItems)
                ' When the service form reports ExitService it is never shown; the visit is marked
                ' disconnected and the log writer stops.
                If Not fServiceMonitor.ExitService Then
                    fServiceMonitor.MdiParent = m_fMain
                    AddHandler fServiceMonitor.CloseServiceForm, AddressOf Handle_CloseServiceForm
                    fServiceMonitor.Show()
                Else
                    bDisconnected = True
                    StopLLFWriter()
                End If
                Me.Hide()
                Me.Close()
            End If
        End If
    End Sub
#End Region

    Private Sub RunVehicleSwap()
        Dim bSwapInvoiceExists As Boolean

        ' A swap needs the camera or the relay connected; with neither, the device is disconnected
        ' and nothing else happens.
        If Not m_oDevice.CameraConnected AndAlso Not m_oDevice.RelayConnected Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.CONNECT_CAMERA_OR_RELAY_FOR_SWAP))
            If Not m_oDevice Is Nothing Then
                m_oDevice.Disconnect()
                Exit Sub
            End If
        Else
            If Not WSUtils.WSRetry(Sub() bSwapInvoiceExists = CheckForExistingSwapInvoice(), 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If

            If bSwapInvoiceExists Then
                ' Yes treats the swap as having no invoice, so a new invoice is built and the
                ' prepayment check runs. No reuses the existing invoice and skips both the invoice
                ' dialog and the prepayment check.
                If MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ASK_CREATE_NEW_SWAP_INVOICE), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    bSwapInvoiceExists = False
                Else
                    WSUtils.WSRetry(AddressOf ApplyExistingSwapInvoice, 3, 3000)
                End If
            End If

            If Not WSUtils.WSRetry(AddressOf GetSwapInvoiceItems, 3, 3000) Then
                bDisconnected = True
                Dim oLogItem As New cQuickService.QuickServiceLogItem
                oLogItem = New cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = 0
                oLogItem.ClientID = m_oServiceItems.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "Failed to create the invoice items. Can not create an invoice for this service."
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oLogItem)
                Exit Sub
            End If

            Dim bRecurringPay As Boolean = False
            If QSInvoiceItems.ClientHasActiveCard Then
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT_HAS_ACTIVE_CARD))
            End If

            If Not bSwapInvoiceExists Then
                Dim bRequirePrepayment As Boolean = False
                WSUtils.WSRetry(Sub() bRequirePrepayment = IsPrepaymentRequired(), 3, 3000)
                ' With prepayment required, the account must be paid more than five days ahead.
                ' For example, paid up to three days from now blocks the swap, while six days from
                ' now lets it through.
                If QSInvoiceItems.PaidToDT < Date.Now.AddDays(5) AndAlso bRequirePrepayment Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ACCOUNT_NOT_PAID_UP_FOR_SWAP))
                    m_bCloseWithoutStartingService = True
                    m_oDevice.Disconnect()
                    bDisconnected = True
                    Close()
                    Exit Sub
                End If

                ' For MN, WI and IA, when online, the invoice report is also run and downloaded
                ' before the invoice dialog.
                If m_oClientData.GetJurisdictionID() = JurisdictionID.MN OrElse m_oClientData.GetJurisdictionID() = JurisdictionID.WI OrElse m_oClientData.GetJurisdictionID() = JurisdictionID.IA Then
                    If m_oClientData.IsOnline() Then
                        Dim sReportURL As String = "reporting.aspx?mode=run&ID=897&VehicleID=" & m_oServiceItems.VehicleID & "&LocationID=" & m_oServiceItems.LocationID & "&ServiceID=" & CInt(m_oServiceItems.ServiceID) & "&apptid=" & m_oServiceItems.AppointmentID & "&servicepaymentid=" & ServiceIDToServicePaymentID(CInt(m_oServiceItems.ServiceID))
                        Dim fReport As fWebBrowser = m_fMain.CreateWebBrowserDlg(sReportURL)
                        AddHandler fReport.ServerEvent, AddressOf Handle_ServerEvent
                        fReport.DownloadInvoice(False, True)
                    End If
                End If

                Dim fInvoice As New fQSInvoice(fMain, m_oClientData, PlusDomain.ServiceID.VEHICLE_SWAP, QSInvoiceItems)
                fInvoice.AppointmentID = m_oServiceItems.AppointmentID
                fInvoice.ClientLocationID = m_oClientData.GetLocationIDCur()
                fInvoice.SerialNumber = m_oServiceItems.HandsetSerial
                fInvoice.ClientID = m_oServiceItems.ClientID
                fInvoice.NewVehicleID = m_oServiceItems.SwapToVehicleID
                fInvoice.VehicleID = m_oServiceItems.VehicleID
                WSUtils.WSRetry(Sub() LoadSwapInvoice(fInvoice), 3, 3000)
                fInvoice.ShowDialog()
                ' CUInt throws OverflowException if the dialog returns a negative odometer.
                m_oServiceItems.Odometer = CUInt(fInvoice.Odometer)
                m_oServiceItems.SwapToOdometer = CUInt(fInvoice.SwapToOdometer)
                m_oServiceItems.ForceCalibration = False
                bRecurringPay = fInvoice.bRecurringPay
                ' If the invoice was dropped offline, the form closes before the swap is prepared.
                If fInvoice.bInvoiceDroppedOffline Then
                    Close()
                    Exit Sub
                End If
            End If

            If Not WSUtils.WSRetry(Sub() PrepareVehicleSwap(bSwapInvoiceExists), 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If

            If bRecurringPay Then
                ' The date is built as text and read back with CDate. For example, a MonIntvl of
                ' 30 gives 30 days from today at 11:59pm; without recurring pay the invoice's own
                ' next service date is used.
                m_oServiceItems.NextServiceDate = CDate(Date.Now.AddDays(QSInvoiceItems.MonIntvl).ToShortDateString() & " 11:59pm")
            Else
                m_oServiceItems.NextServiceDate = QSInvoiceItems.NextServiceDate
            End If

            Dim listServiceStepsForThisForm As New List(Of Integer)
            listServiceStepsForThisForm.Add(28)

            Dim oServiceSwap As New QSService(m_oDevice,
                                              m_oClientData,
                                              m_oServiceItems,
                                              QSServiceID.VEHICLE_SWAP,
                                              m_oWebService,
                                              m_iJurisdictionID,
                                              m_oTamperingInformation,
                                              m_oServiceItems.IsHandsetOnlyService,
                                              False)
            Dim fServiceSwap As New fQS_Service(m_oClientData, m_oWebService, m_oDevice, oServiceSwap, fMain, QSInvoiceItems)
            If Not fServiceSwap.ExitService Then
                fServiceSwap.MdiParent = m_fMain
                AddHandler fServiceSwap.CloseServiceForm, AddressOf Handle_CloseServiceForm
                fServiceSwap.Show()
            Else
                bDisconnected = True
                StopLLFWriter()
            End If
            Me.Hide()
            Close()
        End If
    End Sub

    Private Sub fQS_ServiceSelect_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not m_oDevice Is Nothing Then
            m_oDevice.Disconnect()
            m_oDevice.StopLLFWriter()
        End If
    End Sub

    Private Sub fQS_ServiceSelect_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not m_oDevice Is Nothing Then
            m_oDevice.Disconnect()
            m_oDevice.StopLLFWriter()
        End If
    End Sub

    Public Sub StopLLFWriter()
        If Not m_oDevice Is Nothing Then
            m_oDevice.StopLLFWriter()
        End If
    End Sub

    Public Sub CloseAllConnections()
        If Not m_oDevice Is Nothing Then
            m_oDevice.Disconnect()
        End If
    End Sub

    Private Function GetCalibrationSettings() As cCalibrationProperties
        Dim oCalProps As New cCalibrationProperties
        With oCalProps
            ' The stored solution value is divided by 1000, so a setting of 80 becomes 0.080. The
            ' altitude-adjusted value below starts from the same figure.
            .Solution = m_oClientData.SettingsGeneral.SolutionValue / 1000
            ' A location with no tolerance set falls back to 0.005.
            If IsNothing(m_oLocationMe.CalTolerance) Then
                .Tolerance = 0.005D
            Else
                .Tolerance = m_oLocationMe.CalTolerance.Value
            End If
            .DryGasBlowTime = m_oLocationMe.DryGasBlowTime
            .DryGasPurgeTime = m_oLocationMe.DryGasPurgeTime
            .AdjustedSolution = Device.getAltitudeAdjustedSolutionValue(m_oLocationMe.Elevation, m_oClientData.SettingsGeneral.SolutionValue / 1000)
            .DryGasEnable = m_oLocationMe.DryGas
            .Altitude = m_oLocationMe.Elevation
            ' These rise, baseline, temperature and interval limits are fixed for every location;
            ' only the values above come from the location.
            .MinRise = 25
            .MaxRise = 170
            .MinBaseline = 5
            .MaxBaseline = 75
            .MinTemperature = 20
            .MaxTemperature = 50
            .TestInterval = 45
            .VerboseCalibrationInfo = False
            .DualStability = m_oLocationMe.DualStability
        End With
        Return oCalProps
    End Function

End Class
