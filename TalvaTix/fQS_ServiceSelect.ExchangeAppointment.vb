' Picks or creates the appointment for an Interlock Exchange and then runs the invoicing step for
' the selected service on the quick-service form. FindAndValidateAppointmentForInterlockExchange
' first looks for a pending exchange appointment near the current time. If none is chosen, it
' falls back to the handset's open install record and a technician vehicle check, and calls
' CreateAppointment when still nothing is chosen. The choice is left in m_oServiceItems
' (AppointmentID, VehicleID, ClientID), which CreateInvoice later reads for validation, the report
' URL and the invoice dialog. Each decision is also recorded through UploadQSLog.
Imports PlusResource
Imports PlusBusi
Imports PlusDomain
Imports PlusDeviceHandler
Imports PlusDataTransfer.cSvrResultCodes
Imports PlusDataTransfer
Imports PlusCommon
Imports PlusBusiCommon

Partial Public Class fQS_ServiceSelect
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True once m_oServiceItems holds a usable appointment and False when the exchange
    ''' should stop. AppointmentID is not reset on entry, so a nonzero value already present skips
    ''' the serial fallback below.
    ''' </summary>
    Private Function FindAndValidateAppointmentForInterlockExchange() As Boolean
        Dim QSLog As New PlusBusi.cQuickService.QuickServiceLogItem

        Dim apptList As List(Of cAppointmentDR) = Nothing
        ' If WSRetry reports failure with arguments 3 and 3000, nothing is set and the exchange is
        ' abandoned. apptList is only filled when the call succeeds.
        If (PlusClientData.WSUtils.WSRetry(Sub() apptList = m_oClientData.LSWebService.QS_OpenAppointments(m_oClientData.GetJurisdictionID(), m_oServiceItems.HandsetSerial, Nothing, 24, m_oClientData.DataWebSession), 3, 3000) = False) Then
            Return False
        End If

        ' The service is marked as Interlock Exchange before any appointment is chosen, so every
        ' later return leaves this service ID set.
        m_oServiceItems.ServiceID = ServiceID.Interlock_Exchange

        ' Keeps pending Interlock Exchange appointments whose BeginDT lies strictly within 15
        ' minutes either side of now. With now at 10:00, a 10:10 start qualifies, while 9:40 and
        ' exactly 10:15 do not.
        Dim apptsFound As List(Of cAppointmentDR) = apptList.Where(Function(x) x.AppointmentStatusID = AppointmentStatusID.Pending And x.BeginDT > Date.Now.AddMinutes(-15) And x.BeginDT < Date.Now.AddMinutes(15) And x.ServiceID = ServiceID.Interlock_Exchange).ToList

        '7634
        If apptsFound.Count = 1 Then
            ' A single match needs the technician to confirm it. Answering No leaves AppointmentID
            ' unchanged, which normally sends control into the serial lookup below.
            If Windows.Forms.DialogResult.Yes = MessageBox.Show(m_oClientData.LangResource.GetTextC(3684) & apptsFound.FirstOrDefault.ClientFullName & m_oClientData.LangResource.GetTextC(3685) & apptsFound.FirstOrDefault.BeginDT & vbCr & m_oClientData.LangResource.GetTextC(3686), m_oClientData.LangResource.GetTextC(3687), MessageBoxButtons.YesNo) Then
                m_oServiceItems.AppointmentID = apptsFound.FirstOrDefault.AppointmentID
                m_oServiceItems.VehicleID = apptsFound.First.VehicleID
                m_oServiceItems.ClientID = apptsFound.First.ClientID
                QSLog = New PlusBusi.cQuickService.QuickServiceLogItem
                QSLog.AppointmentID = m_oServiceItems.AppointmentID
                QSLog.ClientID = m_oDevice.ClientID
                QSLog.QSServiceStepID = Nothing
                QSLog.QSServiceStepResultDetails = "Fufilled pre-created appointmentID" & m_oServiceItems.AppointmentID.ToString
                QSLog.QSServiceStepResultID = Nothing
                QSLog.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(QSLog)
            End If
        ElseIf apptsFound.Count > 1 Then
            ' With several matches, no prompt is shown. The first one whose VehicleID equals the
            ' vehicle already in m_oServiceItems is taken. If none matches, AppointmentID stays as
            ' it was and the fallback runs.
            Dim vehicleMatch As List(Of cAppointmentDR) = apptsFound.Where(Function(x) x.VehicleID = m_oServiceItems.VehicleID).ToList
            If vehicleMatch.Count >= 1 Then
                m_oServiceItems.AppointmentID = vehicleMatch.First.AppointmentID
                m_oServiceItems.VehicleID = vehicleMatch.First.VehicleID
                m_oServiceItems.ClientID = vehicleMatch.First.ClientID
            End If
        End If


        ' Fallback path: no appointment was accepted in the time window, so the handset's install
        ' history decides which vehicle it belongs to.
        If m_oServiceItems.AppointmentID = 0 Then
            QSLog = New PlusBusi.cQuickService.QuickServiceLogItem
            QSLog.AppointmentID = 0
            QSLog.ClientID = m_oDevice.ClientID
            QSLog.QSServiceStepID = Nothing
            QSLog.QSServiceStepResultDetails = "No Interlock Exchange appt found for this time slot. Attempting lookup by serial."
            QSLog.QSServiceStepResultID = Nothing
            QSLog.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(QSLog)

            ' Picks the most recent install (by InstDate) for this handset serial that has no
            ' removal date, taken from the installs already held in m_oQSWSResponse. Nothing is
            ' returned when the device has no open install.
            Dim oInstallDR As cInstallDR = (From x In m_oQSWSResponse.Installs Where x.Serial = m_oDevice.HandsetSerialNumber And x.RemDate Is Nothing Select x).OrderByDescending(Function(x) x.InstDate).FirstOrDefault

            If oInstallDR IsNot Nothing Then

                QSLog = New PlusBusi.cQuickService.QuickServiceLogItem
                QSLog.AppointmentID = 0
                QSLog.ClientID = m_oDevice.ClientID
                QSLog.QSServiceStepID = Nothing
                QSLog.QSServiceStepResultDetails = "Serial " & m_oDevice.HandsetSerialNumber & " has an install record in vehicle " & oInstallDR.VehicleID & ". Prompting tech to confirm"
                QSLog.QSServiceStepResultID = Nothing
                QSLog.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(QSLog)

                ' The client argument is the install's VehicleID divided by
                ' VehicleDO.k_ClientVehicleMagic and converted with CLng. The install's VehicleID
                ' is passed alongside as the vehicle to verify.
                Dim fVehVerify As New fClientVehicleVerify(m_fMain, m_oClientData, m_oServiceItems.HandsetSerial, CLng(oInstallDR.VehicleID / VehicleDO.k_ClientVehicleMagic), oInstallDR.VehicleID, ClientSelectionType.ServiceInstall)
                fVehVerify.BringToFront()
                fVehVerify.Focus()
                ' Shown modally, so the checks below read the technician's answer only after the
                ' dialog closes.
                fVehVerify.ShowDialog()


                ' The technician must both confirm and keep the same vehicle as the install
                ' record. A different selection goes to the deinstall recommendation instead.
                If fVehVerify.Correct And fVehVerify.VehicleID = oInstallDR.VehicleID Then
                    QSLog = New PlusBusi.cQuickService.QuickServiceLogItem
                    QSLog.AppointmentID = 0
                    QSLog.ClientID = m_oDevice.ClientID
                    QSLog.QSServiceStepID = Nothing
                    QSLog.QSServiceStepResultDetails = "Technician verified vehicle " & oInstallDR.VehicleID & " as having device " & m_oDevice.HandsetSerialNumber
                    QSLog.QSServiceStepResultID = Nothing
                    QSLog.Serial = m_oDevice.HandsetSerialNumber
                    UploadQSLog(QSLog)

                    ' Searches the whole apptList, not only the time-window matches, so any
                    ' returned appointment for this vehicle is offered regardless of status, time
                    ' or service ID.
                    Dim oInterlockExchangeAppt As cAppointmentDR = (From x In apptList Where x.VehicleID = oInstallDR.VehicleID).FirstOrDefault

                    If oInterlockExchangeAppt IsNot Nothing Then

                        ' Uses the same confirmation prompt as the single-match case. Declining
                        ' leaves AppointmentID at 0, so a new appointment is created below.
                        If Windows.Forms.DialogResult.Yes = MessageBox.Show(m_oClientData.LangResource.GetTextC(3684) & oInterlockExchangeAppt.ClientFullName & m_oClientData.LangResource.GetTextC(3685) & oInterlockExchangeAppt.BeginDT & vbCr & m_oClientData.LangResource.GetTextC(3686), m_oClientData.LangResource.GetTextC(3687), MessageBoxButtons.YesNo) Then
                            m_oServiceItems.AppointmentID = oInterlockExchangeAppt.AppointmentID
                            m_oServiceItems.VehicleID = oInterlockExchangeAppt.VehicleID
                            m_oServiceItems.ClientID = oInterlockExchangeAppt.ClientID

                            QSLog = New PlusBusi.cQuickService.QuickServiceLogItem
                            QSLog.AppointmentID = m_oServiceItems.AppointmentID
                            QSLog.ClientID = m_oDevice.ClientID
                            QSLog.QSServiceStepID = Nothing
                            QSLog.QSServiceStepResultDetails = "Technician verified Interlock Exchange appointment " & m_oServiceItems.AppointmentID & " For vehicle" & m_oServiceItems.VehicleID
                            QSLog.QSServiceStepResultID = Nothing
                            QSLog.Serial = m_oDevice.HandsetSerialNumber
                            UploadQSLog(QSLog)

                        End If
                    End If

                    ' CreateAppointment returns -1 when blocked and 0 when the web call fails.
                    ' Either stops the exchange here.
                    If m_oServiceItems.AppointmentID <= 0 Then
                        ' Reached when no existing appointment was accepted. The instant
                        ' appointment uses the vehicle and client chosen in the verification
                        ' dialog, and those replace the values in m_oServiceItems.
                        m_oServiceItems.AppointmentID = CreateAppointment(fVehVerify.VehicleID, ServiceID.Interlock_Exchange)
                        m_oServiceItems.VehicleID = fVehVerify.VehicleID
                        m_oServiceItems.ClientID = fVehVerify.ClientID
                        If m_oServiceItems.AppointmentID <= 0 Then
                            Return False
                        End If
                    End If
                    ' Success for the serial-lookup path, either with an accepted existing
                    ' appointment or a newly created one.
                    Return True

                Else
                    QSLog = New PlusBusi.cQuickService.QuickServiceLogItem
                    QSLog.AppointmentID = 0
                    QSLog.ClientID = m_oDevice.ClientID
                    QSLog.QSServiceStepID = Nothing
                    QSLog.QSServiceStepResultDetails = "Device installed to " & oInstallDR.VehicleID & " but tech selected vehicle " & fVehVerify.VehicleID & ".  Recommending a deinstall."
                    QSLog.QSServiceStepResultID = Nothing
                    QSLog.Serial = m_oDevice.HandsetSerialNumber
                    UploadQSLog(QSLog)

                    ' Tells the technician the device belongs to another vehicle. The install's
                    ' VehicleID is placed between two localized text pieces, and the exchange
                    ' stops.
                    MessageBox.Show(m_oClientData.LangResource.GetTextC(3681) & oInstallDR.VehicleID & m_oClientData.LangResource.GetTextC(3682))
                    Return False
                End If
            Else
                QSLog = New PlusBusi.cQuickService.QuickServiceLogItem
                QSLog.AppointmentID = 0
                QSLog.ClientID = m_oDevice.ClientID
                QSLog.QSServiceStepID = Nothing
                QSLog.QSServiceStepResultDetails = "No install found for this serial, requesting tech runs an install instead of an Interlock Exchange."
                QSLog.QSServiceStepResultID = Nothing
                QSLog.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(QSLog)

                ' No open install exists for this serial, so the exchange is refused and the
                ' technician is told to run an install instead.
                MessageBox.Show(m_oClientData.LangResource.GetTextC(3683))
                Return False
            End If
        End If

        ' Reached only when the time-window search left a nonzero AppointmentID.
        Return True
    End Function

    ''' <summary>
    ''' Creates an instant appointment for the vehicle and service and returns its ID. It returns -1
    ''' when blocked by the conviction-state rules and 0 when the web call fails; otherwise it
    ''' returns whatever QS_CreateApp gives. Callers treat any value of 0 or less as a stop.
    ''' </summary>
    Private Function CreateAppointment(ByVal iVehicleID As Long, ByVal iServiceType As Integer) As Integer
        Dim QSLog = New PlusBusi.cQuickService.QuickServiceLogItem
        QSLog.AppointmentID = 0
        QSLog.ClientID = m_oServiceItems.ClientID
        QSLog.QSServiceStepID = Nothing
        QSLog.QSServiceStepResultDetails = "Creating instant appointment for vehicle " & iVehicleID & " ServiceID " & iServiceType & "."
        QSLog.QSServiceStepResultID = Nothing
        QSLog.Serial = m_oServiceItems.HandsetSerial
        UploadQSLog(QSLog)

        ' The conviction state for this vehicle must be loaded before
        ' ShouldBlockAutoAppointmentForService is asked, since the block check follows right
        ' after.
        EnsureConvictionStateLoaded(iVehicleID)
        ' Only install, function-simulator and fee-required swap services get an explanation box.
        ' Other blocked service types return -1 with just the log entry.
        If ShouldBlockAutoAppointmentForService(iServiceType) Then
            If iServiceType = ServiceID.Install Or iServiceType = ServiceID.Function_Simulator Then
                MessageBox.Show(
                    "Client not authorized for install. " &
                    "Service cannot continue. Client needs to request a hearing for approval or call CydeZo for more information."
                )
            ElseIf iServiceType = ServiceID.Swap_Install_Fee_Required Then
                MessageBox.Show(
                    "Client not authorized for vehicle swap. " &
                    "Service cannot continue. Client needs to request a hearing for approval or call CydeZo for more information."
                )
            End If

            QSLog = New PlusBusi.cQuickService.QuickServiceLogItem
            QSLog.AppointmentID = 0
            QSLog.ClientID = m_oServiceItems.ClientID
            QSLog.QSServiceStepID = Nothing
            QSLog.QSServiceStepResultDetails = "Blocked instant appointment creation for MA conviction state. Vehicle " & iVehicleID & " ServiceID " & iServiceType & "."
            QSLog.QSServiceStepResultID = Nothing
            QSLog.Serial = m_oServiceItems.HandsetSerial
            UploadQSLog(QSLog)
            Return -1
        End If

        ' Starts at -1 and is overwritten by the web call when WSRetry succeeds.
        Dim appointmentID As Integer = -1

        '***WSCall***
        If (PlusClientData.WSUtils.WSRetry(Sub() appointmentID = m_oClientData.LSWebService.QS_CreateApp(iVehicleID, iServiceType, m_oClientData.DataWebSession), 3, 3000) = False) Then
            ' A failed call returns 0, which callers tell apart from the -1 block result.
            Return 0
        End If

        QSLog = New PlusBusi.cQuickService.QuickServiceLogItem
        QSLog.AppointmentID = appointmentID
        QSLog.ClientID = m_oServiceItems.ClientID
        QSLog.QSServiceStepID = Nothing
        QSLog.QSServiceStepResultDetails = "Instant appointment creation result for vehicleid " & iVehicleID & " ServiceID " & iServiceType & "."
        QSLog.QSServiceStepResultID = Nothing
        QSLog.Serial = m_oServiceItems.HandsetSerial
        UploadQSLog(QSLog)

        Return appointmentID
    End Function

    ''' <summary>
    ''' Validates the invoice items, loads them, and either shows the invoice dialog or takes the
    ''' next service date from the server. It then records the service date. Several exits set
    ''' bDisconnected or close the form, and the remaining steps are then skipped.
    ''' </summary>
    Private Sub CreateInvoice(ByVal iServiceID As ServiceID)

        'Validate invoice items
        Dim bHasInvalidItems As Boolean = False

        '***WSCall***
        If (PlusClientData.WSUtils.WSRetry(Sub() bHasInvalidItems = m_oClientData.LSWebService.QS_IsValidInvoiceItems(m_oServiceItems.VehicleID, CInt(m_oServiceItems.ServiceID), m_oClientData.DataWebSession), 3, 3000) = False) Then
            ' When validation cannot be reached, the whole invoice step is skipped without setting
            ' bDisconnected.
            Exit Sub
        End If

        If bHasInvalidItems Then
            ' Yes keeps the invoice and treats the items as valid. No resets invoice pay dates and
            ' deletes the invoice; the results of those two calls are not checked. The flag then
            ' stays True, so the invoice dialog is skipped further down.
            Dim iReply As MsgBoxResult = MsgBox(m_oClientData.LangResource.GetTextC(3653), MsgBoxStyle.YesNo)
            If iReply = MsgBoxResult.Yes Then
                bHasInvalidItems = False
            Else
                '***WSCall***
                Call PlusClientData.WSUtils.WSRetry(Sub() ResetInvoicePayDates(), 3, 3000)

                '*** WS Call ***
                Call PlusClientData.WSUtils.WSRetry(Sub() DeleteBadInvoice(), 3, 3000)
            End If
        End If


        'Retrieve the items to be invoiced.

        '*** WS call ***
        If (PlusClientData.WSUtils.WSRetry(Sub() GetInvoiceItems(), 3, 3000) = False) Then
            ' Without invoice items there is nothing to invoice. The form is flagged as
            ' disconnected and the step ends after logging.
            Me.bDisconnected = True
            Dim QSLog As New PlusBusi.cQuickService.QuickServiceLogItem
            QSLog.AppointmentID = 0
            QSLog.ClientID = m_oServiceItems.ClientID
            QSLog.QSServiceStepID = Nothing
            QSLog.QSServiceStepResultDetails = "Failed to create the invoice items. Can not create an invoice for this service."
            QSLog.QSServiceStepResultID = Nothing
            QSLog.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(QSLog)
            Exit Sub
        End If

        Dim bNoPhoneNumber As Boolean = False
        ' The result of this retry is ignored. If the call fails, bNoPhoneNumber keeps its False
        ' default and the phone check below does not trigger.
        PlusClientData.WSUtils.WSRetry(Sub() m_oClientData.LSWebService.QS_IsClientPhoneNumberNull(m_oDevice.ClientID, m_oClientData.GetJurisdictionID, bNoPhoneNumber), 3, 3000)

        ' Paid-to dates earlier than five days from now count as near due. For example, a PaidToDT
        ' three days ahead together with no phone number on file stops the service entirely.
        If QSInvoiceItems.PaidToDT < Date.Now.AddDays(5) AndAlso bNoPhoneNumber Then

            MsgBox(m_oClientData.LangResource.GetTextC(3958))
            ' Sets the close-without-service flag before disconnecting the device and closing the
            ' form, so the close path can tell this exit apart.
            m_bCloseWithoutStartingService = True
            Me.m_oDevice.Disconnect()
            Me.bDisconnected = True
            Me.Close()
            Exit Sub
        End If

        If bHasInvalidItems = False Then


            ' Only the listed jurisdictions, and only while online, download the invoice report in
            ' a browser dialog. ServerEvent from that dialog is routed to Handle_ServerEvent.
            If (m_oClientData.GetJurisdictionID = JurisdictionID.NIMI OrElse m_oClientData.GetJurisdictionID = JurisdictionID.TEST OrElse m_oClientData.GetJurisdictionID = JurisdictionID.TEST2) Then
                If m_oClientData.IsOnline Then


                    ' The report URL carries the vehicle, location, numeric service, appointment
                    ' and the service payment ID mapped from the service ID.
                    Dim strReport As String = "reporting.aspx?mode=run&ID=897&VehicleID=" & m_oServiceItems.VehicleID & "&LocationID=" & m_oServiceItems.LocationID & "&ServiceID=" & CInt(m_oServiceItems.ServiceID) & "&apptid=" & m_oServiceItems.AppointmentID & "&servicepaymentid=" & ServiceIDToServicePaymentID(CInt(m_oServiceItems.ServiceID))
                    Dim fWeb As fWebBrowser = m_fMain.CreateWebBrowserDlg(strReport)
                    AddHandler fWeb.ServerEvent, AddressOf Handle_ServerEvent
                    fWeb.DownloadInvoice(False, True)
                End If

            End If

        End If
        ' Stays False when the invoice dialog is skipped, so the recurring-pay date calculation
        ' after SetServiceDate only follows a dialog that reported recurring pay.
        Dim bRecurringPay As Boolean = False

        ' Shows a notice when the client has an active card and the service is an install,
        ' deinstall or no-fee swap.
        If (QSInvoiceItems.ClientHasActiveCard And (iServiceID = ServiceID.Install OrElse iServiceID = ServiceID.Deinstall OrElse iServiceID = ServiceID.Swap_Install_No_Fee)) Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(3574))
        End If

        If bHasInvalidItems = False Then
            Dim fInvoice As fQSInvoice = Nothing
            ' Region rules are fetched only when the device has none yet. A failure marks the form
            ' disconnected and ends the step before the invoice dialog.
            If m_oDevice.RegionRules.Count = 0 Then
                '***WSCall***
                If (PlusClientData.WSUtils.WSRetry(Sub() GetRegionRules(), 3, 3000) = False) Then
                    Me.bDisconnected = True
                    Exit Sub
                End If
            End If

            fInvoice = New fQSInvoice(fMain, m_oClientData, iServiceID, QSInvoiceItems)
            fInvoice.AppointmentID = m_oServiceItems.AppointmentID
            fInvoice.ClientLocationID = m_oClientData.GetLocationIDCur()
            fInvoice.SerialNumber = m_oServiceItems.HandsetSerial
            fInvoice.ClientID = m_oServiceItems.ClientID
            fInvoice.VehicleID = m_oServiceItems.VehicleID

            ' WS Call
            Call PlusClientData.WSUtils.WSRetry(Sub() Call UpdateRegionConfirm(), 3, 3000)

            ' The dialog is modal. Odometer readings, the recurring-pay flag and the next service
            ' date are read from it after it closes.
            fInvoice.ShowDialog()

            m_oServiceItems.Odometer = fInvoice.Odometer
            m_oServiceItems.SwapToOdometer = fInvoice.SwapToOdometer
            m_oServiceItems.ForceCalibration = False
            bRecurringPay = fInvoice.bRecurringPay
            If bRecurringPay = False Then
                ' With recurring pay, the dialog's date is ignored here, and the date is computed
                ' after SetServiceDate below.
                m_oServiceItems.NextServiceDate = fInvoice.NextServiceDate
            End If

            Dim QSLog = New PlusBusi.cQuickService.QuickServiceLogItem
            QSLog.AppointmentID = m_oServiceItems.AppointmentID
            QSLog.ClientID = m_oDevice.ClientID
            QSLog.QSServiceStepID = Nothing
            QSLog.QSServiceStepResultDetails = "bRecurringPay value? : " & bRecurringPay.ToString()
            QSLog.QSServiceStepResultID = Nothing
            QSLog.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(QSLog)

            ' When the invoice went offline, the form closes and SetServiceDate is never called.
            If fInvoice.bInvoiceDroppedOffline Then
                Me.Close()
                Return
            End If
        Else
            ' This call is not wrapped in WSRetry. The returned text has its quote characters
            ' removed, and its first ten characters are joined to an 11:59pm time for Date.Parse.
            ' Remove(10) throws when fewer than ten characters remain.
            Dim TomorrowsDate As String = m_oClientData.LSWebService.QS_GetClientNSD(m_oServiceItems.VehicleID, m_oClientData.GetJurisdictionID, m_oClientData.DataWebSession)
            TomorrowsDate = TomorrowsDate.Replace("""", "")
            Dim d As String = "#" & TomorrowsDate.Remove(10) + " 11:59pm#"
            m_oServiceItems.NextServiceDate = Date.Parse(d)

        End If


        ' The service-date logging, and any recurring-pay date change, happen only when
        ' SetServiceDate reports success.
        If (PlusClientData.WSUtils.WSRetry(Sub() SetServiceDate(), 3, 3000)) Then

            If bRecurringPay Then
                If m_oServiceItems.ServiceID <> ServiceID.Swap_Install_No_Fee Then
                    Dim TomorrowsDate As Date = Date.Now
                    ' Recurring pay moves the next service date to today plus MonIntvl days at
                    ' 11:59pm. With MonIntvl 30, it becomes thirty days from today at 11:59pm.
                    m_oServiceItems.NextServiceDate = CDate(TomorrowsDate.AddDays(QSInvoiceItems.MonIntvl).ToShortDateString & " 11:59pm")
                Else
                    ' A no-fee swap keeps the device's current ServiceDate instead of starting a
                    ' new interval.
                    m_oServiceItems.NextServiceDate = m_oDevice.ServiceDate
                End If
            End If

            Dim QSLog = New PlusBusi.cQuickService.QuickServiceLogItem
            QSLog.AppointmentID = m_oServiceItems.AppointmentID
            QSLog.ClientID = m_oDevice.ClientID
            QSLog.QSServiceStepID = Nothing
            QSLog.QSServiceStepResultDetails = "Invoice indicated service date should be set to " & m_oServiceItems.NextServiceDate.ToShortDateString
            QSLog.QSServiceStepResultID = Nothing
            QSLog.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(QSLog)

        End If

    End Sub

End Class
