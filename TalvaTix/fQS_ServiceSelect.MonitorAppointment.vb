' Before a monitor start or recall start, these routines tie the current handset to a scheduled
' appointment and record it in the shared m_oServiceItems state (appointment, vehicle and client).
' They fetch appointments from the web service, match them by vehicle, service ID and a window
' around the current time, and ask the technician to confirm the match. When nothing is adopted,
' they look next for a pending vehicle-swap appointment. After that they check the handset's
' newest open install record, verified in a dialog, and finally create a new appointment. Most
' branches report their outcome through UploadQSLog, and a False result tells the caller not to go
' ahead with the service.
Imports TalvaTix.Service_classes
Imports TalvaTix.Screens
Imports TalvaTix.ServiceCalls
Imports PlusClientHelper
Imports PlusDomain
Imports PlusBusi
Imports PlusDataTransfer
Imports PlusClientData
Imports PlusDeviceHandler
Partial Public Class fQS_ServiceSelect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False when the appointment fetch fails, when the technician's vehicle does not match
    ''' the install record, when the serial has no open install, or when creating an appointment
    ''' fails; otherwise it returns True. The fallback stage runs only while
    ''' m_oServiceItems.AppointmentID is still 0, so a nonzero ID left there by the caller skips it.
    ''' </summary>
    Private Function FindAndValidateAppointmentForMonitorOrRecall(ByVal iServiceType As PlusDomain.EventLogServiceID) As Boolean
        Dim oAppointments As List(Of PlusDataTransfer.cAppointmentDR)
        Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem
        ' The Boolean from WSRetry is treated as whether the fetch succeeded, whatever the
        ' variable name suggests; oAppointments is only filled through the lambda.
        Dim monitorStartRuleSatisfied = PlusClientData.WSUtils.WSRetry(Sub() oAppointments = WS.GetMonitorAppointments(m_oClientData.UserSessionID, m_oDevice.ClientID), 3, 3000)

        ' A failed fetch flags the form as disconnected and stops before any matching is
        ' attempted.
        If Not monitorStartRuleSatisfied Then
            bDisconnected = True
            Return False
        End If
        Dim oLookupAppointments As List(Of PlusDataTransfer.cAppointmentDR) = Nothing
        If iServiceType = EventLogServiceID.Monitor_Start Then
            ' The window is exclusive at both ends: at 10:00, appointments beginning at 9:50 or
            ' 10:14 match, while 9:45 and 10:15 do not. The vehicle is compared with the device's
            ' VehicleID converted by CDbl.
            oLookupAppointments = oAppointments.Where(Function(x) x.AppointmentStatusID = PlusDomain.AppointmentStatusID.Scheduled And x.BeginDT > Date.Now.AddMinutes(-15) And x.BeginDT < Date.Now.AddMinutes(15) And x.VehicleID = CDbl(m_oDevice.VehicleID) And (x.ServiceID = 105 Or x.ServiceID = 4)).ToList
        ElseIf iServiceType = EventLogServiceID.Recall_Start Then
            ' Recall uses the same 15-minute window and device vehicle, but only service ID 20.
            ' The lookup list is filled only for Monitor_Start and Recall_Start.
            oLookupAppointments = oAppointments.Where(Function(x) x.AppointmentStatusID = PlusDomain.AppointmentStatusID.Scheduled And x.BeginDT > Date.Now.AddMinutes(-15) And x.VehicleID = CDbl(m_oDevice.VehicleID) And x.BeginDT < Date.Now.AddMinutes(15) And (x.ServiceID = 20)).ToList
        End If
        ' Only a single match triggers the confirmation prompt. With zero matches nothing is set
        ' here, and the fallback below takes over.
        If oLookupAppointments.Count = 1 Then
            ' The label comes from m_oServiceItems.ServiceID, not from iServiceType. Any service
            ' other than monitor is shown as an early recall.
            Dim sMonitorType = If(m_oServiceItems.ServiceID = ServiceID.monitor, "monitor", "early recall")
            If DialogResult.Yes = MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_395 _
                                                                                      ) & oLookupAppointments.FirstOrDefault.ClientFullName & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_306 _
                                                                                      ) & sMonitorType & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_396) & oLookupAppointments.FirstOrDefault.BeginDT & vbCr & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_397),
                  m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_398),
                  MessageBoxButtons.YesNo) Then
                'SAR 22485 if alredy booked appointment exists then use it
                m_oServiceItems.AppointmentID = oLookupAppointments.FirstOrDefault.AppointmentID
                ' If the technician answers No, AppointmentID stays as it was, so the vehicle-swap
                ' and install fallback below still runs.
                m_oServiceItems.VehicleID = oLookupAppointments.First.VehicleID.Value
                m_oServiceItems.ClientID = oLookupAppointments.First.ClientID.Value
                oLogItem = New cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = m_oServiceItems.AppointmentID
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "Fufilled pre-created appointmentID" & m_oServiceItems.AppointmentID.ToString
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oLogItem)
            End If
        ElseIf oLookupAppointments.Count > 1 Then
            'narrow down by vehicleID
            Dim oVehicleSpecificAppointments = oLookupAppointments.Where(Function(x) x.VehicleID = m_oServiceItems.VehicleID).ToList
            ' With several matches there is no prompt, and the first one in list order wins. This
            ' filter uses m_oServiceItems.VehicleID, whereas the lookup above used the device's
            ' vehicle. If none match, AppointmentID is untouched and the fallback runs.
            If oVehicleSpecificAppointments.Count >= 1 Then
                m_oServiceItems.AppointmentID = oVehicleSpecificAppointments.First.AppointmentID
                m_oServiceItems.VehicleID = oVehicleSpecificAppointments.First.VehicleID.Value
                m_oServiceItems.ClientID = oVehicleSpecificAppointments.First.ClientID.Value
            End If

        End If
        If m_oServiceItems.AppointmentID = 0 Then
            'SAR 22590-1  Check if we have a vehicle swap issued
            Dim oVehicleSwapAppointments = oAppointments.Where(Function(x) x.ServiceID = PlusDomain.ServiceID.MonitorWaterfallSwap And x.VehicleID = m_oServiceItems.VehicleID _
                                                    And x.AppointmentStatusID = PlusDomain.AppointmentStatusID.Scheduled).ToList
            ' Swap appointments are not limited to the time window, only to scheduled status and
            ' the current vehicle. AndAlso keeps the prompt from showing when the list is empty.
            If oVehicleSwapAppointments.Count >= 1 AndAlso DialogResult.Yes = MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_612) & oVehicleSwapAppointments.First.ClientFullName & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_305) & oVehicleSwapAppointments.First.BeginDT & vbCr & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_613), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_411), MessageBoxButtons.YesNo) Then

                'SAR 22485 if alredy booked appointment exists then use it
                'Just convert the vehicle swap appt to a monitor start servicei
                'Set type for swap ( upon completion, this will generate the new record )
                m_oServiceItems.AppointmentID = oVehicleSwapAppointments.First.AppointmentID
                m_oServiceItems.IsVehicleSwap = True
                m_oServiceItems.ServiceID = ServiceID.MonitorWaterfallSwap
                m_oServiceItems.EventLogServiceID = EventLogServiceID.Monitor_Start
                ' The new vehicle comes from NewVehicleID.Value, so a swap appointment is expected
                ' to carry one.
                m_oServiceItems.SwapToVehicleID = oVehicleSwapAppointments.First.NewVehicleID.Value
                ' Accepting the swap returns at once, with no log entry and no install-record
                ' check.
                Return True

            Else
                oLogItem = New cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = 0
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "No monitor appt found for this time slot. Attempting lookup by serial."
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oLogItem)

                'NO matching monitor appt. See if the serial was actually installed ( earliest, non-removed ).  # earliest,as we have previously seen customers install monitor in vehicle a, then cancel because they buy another car. Incorrect, non-removed cuz installs actually occur after cancellation (SAR 17925)
                ' Although this is a completely separate issue (dupe installs for same client), the fix for
                ' the dupe client issue prevents this from occurring as well.

                Dim oInstalls = m_oQSWSResponse.Installs.Where(Function(x) x.Serial = m_oDevice.HandsetSerialNumber And Not x.RemDate.HasValue)
                ' Removed installs (RemDate set) are excluded, and the newest InstDate wins among
                ' the rest. FirstOrDefault yields Nothing when the serial has no open install.
                Dim oMostRecentInstall = oInstalls.OrderByDescending(Function(x) x.InstDate).FirstOrDefault
                If Not oMostRecentInstall Is Nothing Then
                    oLogItem = New cQuickService.QuickServiceLogItem
                    oLogItem.AppointmentID = 0
                    oLogItem.ClientID = m_oDevice.ClientID
                    oLogItem.QSServiceStepID = Nothing
                    oLogItem.QSServiceStepResultDetails = "Serial " & m_oDevice.HandsetSerialNumber & " has an install record in vehicle " & oMostRecentInstall.VehicleID & ". Prompting tech to confirm"
                    oLogItem.QSServiceStepResultID = Nothing
                    oLogItem.Serial = m_oDevice.HandsetSerialNumber
                    UploadQSLog(oLogItem)

                    ' The client ID passed to the dialog is the install's vehicle ID divided by
                    ' VehicleDO.k_ClientVehicleMagic, rounded by CLng to the nearest whole number
                    ' with halves going to even.
                    Dim fVerify = New fClientVehicleVerify(m_fMain, m_oClientData, m_oServiceItems.HandsetSerial, CLng(oMostRecentInstall.VehicleID / VehicleDO.k_ClientVehicleMagic), oMostRecentInstall.VehicleID, PlusDomain.ClientSelectionType.SerialNumber)
                    fVerify.BringToFront()
                    fVerify.Focus()
                    ' ShowDialog blocks, so Correct, VehicleID and ClientID are read only after
                    ' the technician closes the dialog.
                    fVerify.ShowDialog()
                    ' The technician must both confirm the vehicle and pick the same vehicle the
                    ' install record names; anything else goes to the deinstall branch.
                    If fVerify.Correct And fVerify.VehicleID = oMostRecentInstall.VehicleID Then
                        oLogItem = New cQuickService.QuickServiceLogItem
                        oLogItem.AppointmentID = 0
                        oLogItem.ClientID = m_oDevice.ClientID
                        oLogItem.QSServiceStepID = Nothing
                        oLogItem.QSServiceStepResultDetails = "Technician verified vehicle " & oMostRecentInstall.VehicleID & " as having device " & m_oDevice.HandsetSerialNumber
                        oLogItem.QSServiceStepResultID = Nothing
                        oLogItem.Serial = m_oDevice.HandsetSerialNumber
                        UploadQSLog(oLogItem)


                        ' Unlike the first lookup, this one ignores status and time and takes the
                        ' first monitor or service-20 appointment for the verified vehicle.
                        Dim oAppointment = oAppointments.Where(Function(x) x.VehicleID = fVerify.VehicleID And (x.ServiceID = PlusDomain.ServiceID.monitor Or x.ServiceID = 20)).FirstOrDefault
                        If Not oAppointment Is Nothing Then
                            If DialogResult.Yes = MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_934) & oAppointment.ClientFullName & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_407) & oAppointment.BeginDT & vbCr & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_935),
                                  m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_936),
                                  MessageBoxButtons.YesNo) Then
                                'SAR 22485 if alredy booked appointment exists then use it
                                m_oServiceItems.AppointmentID = oAppointment.AppointmentID
                                m_oServiceItems.VehicleID = oAppointment.VehicleID.Value
                                m_oServiceItems.ClientID = oAppointment.ClientID.Value
                                oLogItem = New cQuickService.QuickServiceLogItem
                                oLogItem.AppointmentID = m_oServiceItems.AppointmentID
                                oLogItem.ClientID = m_oDevice.ClientID
                                oLogItem.QSServiceStepID = Nothing
                                oLogItem.QSServiceStepResultDetails = "Technician verified monitor appointment " & m_oServiceItems.AppointmentID & " For vehicle" & m_oServiceItems.VehicleID
                                oLogItem.QSServiceStepResultID = Nothing
                                oLogItem.Serial = m_oDevice.HandsetSerialNumber
                                UploadQSLog(oLogItem)

                            End If
                        End If
                        ' If no existing appointment was adopted, a new one is created. Its type
                        ' follows m_oServiceItems.ServiceID: monitor creates a monitor
                        ' appointment, and any other service creates a Recallap appointment.
                        If m_oServiceItems.AppointmentID <= 0 Then
                            If m_oServiceItems.ServiceID = ServiceID.monitor Then
                                m_oServiceItems.AppointmentID = CreateAppointment(fVerify.VehicleID, PlusDomain.ServiceID.monitor)
                            Else
                                m_oServiceItems.AppointmentID = CreateAppointment(fVerify.VehicleID, PlusDomain.ServiceID.Recallap)
                            End If
                            ' The vehicle and client come from the dialog, so they are set even
                            ' when creation fails and the method returns False.
                            m_oServiceItems.VehicleID = fVerify.VehicleID
                            m_oServiceItems.ClientID = fVerify.ClientID
                            ' An ID of 0 or less from CreateAppointment means creation failed.
                            If m_oServiceItems.AppointmentID <= 0 Then Return False
                        End If
                    Else
                        oLogItem = New cQuickService.QuickServiceLogItem
                        oLogItem.AppointmentID = 0
                        oLogItem.ClientID = m_oDevice.ClientID
                        oLogItem.QSServiceStepID = Nothing
                        ' This entry is also written when the technician rejects the vehicle in
                        ' the dialog, in which case fVerify.VehicleID may equal the installed
                        ' vehicle.
                        oLogItem.QSServiceStepResultDetails = "Device installed to " & oMostRecentInstall.VehicleID & " but tech selected vehicle " & fVerify.VehicleID & ".  Recommending a deinstall."
                        oLogItem.QSServiceStepResultID = Nothing
                        oLogItem.Serial = m_oDevice.HandsetSerialNumber
                        UploadQSLog(oLogItem)

                        MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_937) & oMostRecentInstall.VehicleID & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_938))
                        ' A vehicle mismatch always ends the flow; the technician is told which
                        ' vehicle holds the device.
                        Return False
                    End If
                Else
                    oLogItem = New cQuickService.QuickServiceLogItem
                    oLogItem.AppointmentID = 0
                    oLogItem.ClientID = m_oDevice.ClientID
                    oLogItem.QSServiceStepID = Nothing
                    ' With no open install for the serial, a monitor or recall cannot be tied to a
                    ' vehicle, so the technician is asked to run an install instead.
                    oLogItem.QSServiceStepResultDetails = "No install found for this serial, requesting tech runs an install instead of a monitor."
                    oLogItem.QSServiceStepResultID = Nothing
                    oLogItem.Serial = m_oDevice.HandsetSerialNumber
                    UploadQSLog(oLogItem)
                    MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.N_939))
                    Return False
                End If
            End If
        End If
        ' Reached when the first stage set an appointment, or when the install path adopted or
        ' created one.
        Return True
    End Function

End Class
