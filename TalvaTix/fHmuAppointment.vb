' Lets a user pick a date, bay and time slot on a day calendar and choose a service, duration and
' note. The result is an appointment object that the caller reads back through Appointment after
' the form closes. The constructor loads all scheduling data from the web service into
' m_oAppointCreationInfo: bay hours, closings, booked appointments, fees, client rows and
' replacement codes. Every binding method reads from that shared object, and some narrow its lists
' in place. Calendar clicks, the automatic free-slot search and an existing appointment all go
' through SetApptTime, which builds or moves m_oAppointment. Saving validates the service against
' the client's install status before marking the result valid.
Imports PlusClientData
Imports PlusDataTransfer
Imports PlusCommon
Imports PlusDomain
Imports PlusBusi
Imports PlusBusi.cPlusBusiBase
Imports PlusResource
Imports System.Linq
Imports ComponentGo.Calendars
Imports ComponentGo.Core
Imports System.Collections.Generic
Imports PlusClientData.WSUtils
Imports Newtonsoft.Json

Public Class fHmuAppointment


#Region "Variable Declarations"

    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As IClientData
    Private m_oLoginDR As cSecurityLocalLoginDR
    Private m_lVehicleID As Long
    Private m_lClientID As Long
    Private m_iClientTypeId As Integer
    Private m_iClientLocationID As Integer = -1
    ''' <summary>
    ''' Stays -1 for a new appointment until SetApptTime copies the business object's ID into it. It
    ''' is also the Tag value used to find this appointment's entry on the calendar.
    ''' </summary>
    Private m_iAppointmentID As Integer
    ''' <summary>
    ''' Initial value the service combo is set to after binding, so a new appointment starts on PAM
    ''' Daily Monitor unless Load picks another service.
    ''' </summary>
    Private m_iServiceID As Integer = ServiceID.PAM_DailyMonitor
    Private m_iClientFeeGroup As Integer
    ''' <summary>
    ''' Evaluated when the form object is created, so an unset DefaultDate means the calendar opens
    ''' on the construction date.
    ''' </summary>
    Private m_dDefaultDate As DateTime = Now
    ''' <summary>
    ''' Gates the Appointment getter, which returns Nothing until SaveAppointment passes validation.
    ''' A form that is hidden by Cancel therefore yields no appointment.
    ''' </summary>
    Private m_bIsValid As Boolean = False
    ''' <summary>
    ''' True only while BindClientDropDown fills the client combo, so the selection-changed handler
    ''' does not overwrite m_lClientID with whatever item binding selects first.
    ''' </summary>
    Private m_bIsLoading As Boolean = False
    Private m_bFromInvoice As Boolean = False
    Private m_bFromReceiveMail As Boolean = False
    ''' <summary>
    ''' Zero means the caller gave no current service. ValidateServiceType and Load both treat zero
    ''' that way.
    ''' </summary>
    Private m_iCurrentServiceID As Integer = 0
    ''' <summary>
    ''' Today's non-cancelled appointments across all bays, set by BindAppointments. Load uses it to
    ''' find the first free quarter hour.
    ''' </summary>
    Private m_filteredApptList As IEnumerable(Of cApptByLocationDR)
    Private m_oAppointCreationInfo As cAppointmentCreationInfo
    Private m_iFeeGroupID As Integer

    ''' <summary>
    ''' Each entry pairs a bay ID (ID) with its calendar resource column index (ID2), so code can
    ''' translate between the stored BayID and the column the calendar reports.
    ''' </summary>
    Private m_arBays As List(Of cTupleID2)

    Private m_oAppointment As cAppointment
    ''' <summary>
    ''' Counts Cancel presses over the form's life and is never reset. The third press hides the
    ''' form.
    ''' </summary>
    Private m_iCancelCount As Int16 = 0
    Private ReadOnly m_fServiceForm As fServiceR = Nothing

#End Region

#Region " Form Properties "

    ''' <summary>
    ''' These write-only setters must be called before the form is shown, because Load and its
    ''' helpers read the fields only once, at load time.
    ''' </summary>
    Public WriteOnly Property VehicleID() As Long
        Set(ByVal value As Long)
            m_lVehicleID = value
        End Set
    End Property

    Public WriteOnly Property ClientTypeID() As Integer
        Set(ByVal value As Integer)
            m_iClientTypeId = value
        End Set
    End Property

    Public WriteOnly Property DefaultDate() As DateTime
        Set(ByVal value As DateTime)
            m_dDefaultDate = value
        End Set
    End Property

    Public WriteOnly Property CurrentServiceID() As Integer
        Set(ByVal value As Integer)
            m_iCurrentServiceID = value
        End Set
    End Property


    Public WriteOnly Property FromInvoice() As Boolean
        Set(ByVal value As Boolean)
            m_bFromInvoice = value
        End Set
    End Property

    Public WriteOnly Property FromReceiveMail() As Boolean
        Set(ByVal value As Boolean)
            m_bFromReceiveMail = value
        End Set
    End Property

    ''' <summary>
    ''' Set before showing to edit an existing appointment, which makes Load reopen on its date, bay
    ''' and service. Read after closing: Nothing means no validated save happened.
    ''' </summary>
    Public Property Appointment() As cAppointment
        Get
            If m_bIsValid Then
                Appointment = m_oAppointment
            Else
                Appointment = Nothing
            End If
        End Get
        Set(ByVal value As cAppointment)
            m_oAppointment = value
        End Set
    End Property

    ''' <summary>
    ''' Set by the constructor and passed to ValidateServiceType when saving.
    ''' </summary>
    Public Property InstallStatus() As InstallStatusID

#End Region

#Region " Form Methods "

    ''' <summary>
    ''' Debug helper that books the first open half-hour slot between 08:00 and 16:30, starting
    ''' tomorrow and trying up to six days. The first column whose time has no entry from FindFirst
    ''' is used.
    ''' </summary>
    Private Sub HandleRanorexSetAppt()

        Dim apptList As AppointmentCollection = dcSelTime.Appointments
        Dim appt As DateTime = Now
        Dim apptTime As TimeSpan = New TimeSpan(8, 0, 0)

        ' appt ends each day at 17:00 on that date, so AddDays(1) moves it to the following day
        ' before the bays are scanned again.
        For iLoop = 0 To 5
            Dim bFound As Boolean = False
            appt = appt.AddDays(1)

            'Iterate through every resource
            For Each bay As Resource In dcSelTime.Resources

                ' Each bay restarts at 08:00 on the current day. For example, bay 0 tries 08:00,
                ' 08:30 and so on until 17:00, then bay 1 starts again at 08:00.
                appt = appt.Date + apptTime

                Do While (appt.Hour) < 17
                    ' Check that there are no appointments here
                    If IsNothing(apptList.FindFirst(appt)) Then
                        ' We found it
                        SetApptTime(appt, bay.Index)
                        bFound = True
                        ' Exit For leaves the bay loop, not the Do loop. bFound then stops the day
                        ' loop as well.
                        Exit For
                    End If
                    appt = appt.AddMinutes(30)
                Loop

            Next

            If bFound Then
                Exit For
            End If

        Next

    End Sub

    ''' <summary>
    ''' Creates one calendar column per bay and covers every hour outside the bay's normal opening
    ''' hours on the selected weekday with a grey closed block. Rows are expected to arrive grouped
    ''' by BayID, because a new column starts only when BayID differs from the previous row's.
    ''' </summary>
    Private Sub SetupBays()

        m_arBays = New List(Of cTupleID2)

        If m_oAppointCreationInfo.BayNormalHours.Count > 0 Then
            ' resID counts columns as they are added, so a bay's ID2 is its column index in
            ' dcSelTime.Resources.
            Dim resID As Short = 0
            Dim bayID As Integer = 0
            For Each oBayNormalhour As cBayNormalHourDR In m_oAppointCreationInfo.BayNormalHours

                If oBayNormalhour.BayID <> bayID Then
                    bayID = oBayNormalhour.BayID
                    m_arBays.Add(New cTupleID2(oBayNormalhour.BayID, CInt(resID)))

                    Dim oBay As Resource = New Resource
                    oBay.Tag = oBayNormalhour.BayID
                    oBay.Text = oBayNormalhour.Description
                    dcSelTime.Resources.Add(oBay)
                    resID += 1
                End If

            Next

            ' Setup apointments every day
            resID = 0
            For Each arBaysID As cTupleID2 In m_arBays
                Dim arBaysID1 As Integer = arBaysID.ID
                ' DayOfWeek counts Sunday as 0, so adding 1 gives the 1-to-7 numbering compared
                ' with DayID.
                Dim iDayID As Integer = mcSelectDate.SelectionStart.DayOfWeek + 1

                Dim arOneBayNormalHours As IEnumerable(Of cBayNormalHourDR) =
                    m_oAppointCreationInfo.BayNormalHours.Where(Function(x) x.BayID = arBaysID1 AndAlso x.DayID = iDayID)

                Dim arOneBayNormalHoursList As List(Of cBayNormalHourDR) = arOneBayNormalHours.OrderBy(Function(x) x.StartTime).ToList

                ' tim marks where the next closed block begins. It starts at midnight and moves to
                ' each open period's end, so the blocks fill the gaps between open periods.
                Dim tim As DateTime = CStr(mcSelectDate.SelectionStart.Date) & " " & "00:00:00"
                ' Worked example: open 08:00-12:00 and 13:00-17:00 gives closed blocks 00:00-08:00
                ' and 12:00-13:00 here, and 17:00-23:59:59 after the loop. With no open rows for
                ' the weekday, only the final block is added and it closes the whole day.
                For Each oBayNormalhour As cBayNormalHourDR In arOneBayNormalHoursList

                    Dim oAppoint As ComponentGo.Calendars.Appointment
                    oAppoint = New ComponentGo.Calendars.Appointment
                    oAppoint.BackColor = dcSelTime.FreeHourColor
                    oAppoint.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppoitnmentCreateClosedText)
                    oAppoint.Start = tim
                    ' The date string and time string are joined and converted back to a DateTime,
                    ' so the block runs from tim up to the open period's start time.
                    oAppoint.End = CStr(mcSelectDate.SelectionStart.Date) & " " & oBayNormalhour.StartTime.TimeOfDay.ToString
                    oAppoint.ResourceIndex = arBaysID.ID2
                    dcSelTime.Appointments.Add(oAppoint)
                    tim = CStr(mcSelectDate.SelectionStart.Date) & " " & oBayNormalhour.EndTime.TimeOfDay.ToString
                Next

                ' The last block runs from the final open period's end to one second before
                ' midnight.
                Dim oAppointEnd As ComponentGo.Calendars.Appointment
                oAppointEnd = New ComponentGo.Calendars.Appointment
                oAppointEnd.BackColor = dcSelTime.FreeHourColor
                oAppointEnd.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppoitnmentCreateClosedText)
                oAppointEnd.Start = tim
                oAppointEnd.End = CStr(mcSelectDate.SelectionStart.Date) & " " & "23:59:59"
                oAppointEnd.ResourceIndex = resID
                dcSelTime.Appointments.Add(oAppointEnd)

                resID += 1
            Next

        End If

    End Sub

    ''' <summary>
    ''' Adds each bay's booked, non-cancelled appointments on the selected date as calendar entries.
    ''' Each entry is tagged with its AppointmentID, which lets AddCurrentAppointment find and move
    ''' the one being edited instead of drawing it twice.
    ''' </summary>
    Private Sub BindAppointments()

        ' This list compares against today's date from the system clock, not the date chosen on
        ' the calendar, and keeps every bay. It feeds the automatic slot search in Load.
        m_filteredApptList = m_oAppointCreationInfo.AppointmentByLocations.Where(
            Function(x) x.AppointmentStatusID <> AppointmentStatusID.CancelOK AndAlso Date.Now.Date = x.BeginDT.Date)

        For Each arBaysID As cTupleID2 In m_arBays
            Dim arBaysID1 As Integer = arBaysID.ID
            Dim mcSelectionStartDate As Date = mcSelectDate.SelectionStart.Date

            Dim apptList As IEnumerable(Of cApptByLocationDR) = m_oAppointCreationInfo.AppointmentByLocations.Where(
                Function(x) arBaysID1 = x.BayID AndAlso x.AppointmentStatusID <> AppointmentStatusID.CancelOK AndAlso mcSelectionStartDate = x.BeginDT.Date)

            For Each appt As cApptByLocationDR In apptList
                Dim oAppoint As ComponentGo.Calendars.Appointment
                oAppoint = New ComponentGo.Calendars.Appointment

                oAppoint.Text = appt.ServiceDesc
                oAppoint.Start = appt.BeginDT
                oAppoint.End = appt.EndDT
                oAppoint.ResourceIndex = arBaysID.ID2
                oAppoint.Tag = appt.AppointmentID

                dcSelTime.Appointments.Add(oAppoint)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Lays each bay's special closing periods over the calendar. Existing entries in the same
    ''' column that start on the same date are trimmed or emptied first, so the closing block does
    ''' not overlap them.
    ''' </summary>
    Private Sub AddSpecialClosings()

        Dim arClosingHours As List(Of BayClosingDO)

        If m_oAppointCreationInfo.BayClosingHours.Count > 0 Then

            For Each arBaysID As cTupleID2 In m_arBays
                Dim arBaysID1 As Integer = arBaysID.ID

                arClosingHours = m_oAppointCreationInfo.BayClosingHours.Where(Function(x) x.BayID = arBaysID1).ToList

                For Each closingDT In arClosingHours

                    Dim oAppoint As ComponentGo.Calendars.Appointment
                    oAppoint = New ComponentGo.Calendars.Appointment
                    oAppoint.BackColor = dcSelTime.FreeHourColor
                    oAppoint.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppoitnmentCreateClosedText)
                    oAppoint.Start = closingDT.StartDT
                    oAppoint.End = closingDT.EndDT
                    oAppoint.ResourceIndex = arBaysID.ID2

                    ' A closing whose start is after its end is dropped entirely.
                    If oAppoint.Start <= oAppoint.End Then
                        For Each appt As ComponentGo.Calendars.Appointment In dcSelTime.Appointments

                            ' Only entries starting on the closing's start date are compared. An
                            ' entry that lies strictly around the closing matches none of the
                            ' three branches and stays unchanged.
                            If appt.Start.Date = oAppoint.Start.Date Then

                                ' Entry fully inside the closing: it is emptied rather than
                                ' removed, because the collection is being enumerated. Clearing
                                ' its times, moving it to resource -1 and zeroing its duration
                                ' hides it.
                                If oAppoint.Start <= appt.Start AndAlso oAppoint.End >= appt.End AndAlso
                                    appt.ResourceIndex = arBaysID.ID2 Then
                                    appt.Start = Nothing
                                    appt.End = Nothing
                                    appt.ResourceIndex = -1
                                    appt.Duration = New TimeSpan(0)
                                    appt.LinkWithNext = False
                                    appt.Text = ""
                                ElseIf oAppoint.Start <= appt.Start AndAlso oAppoint.End <= appt.End AndAlso
                                    oAppoint.End > appt.Start AndAlso
                                    appt.ResourceIndex = arBaysID.ID2 Then
                                    appt.Start = oAppoint.End.AddMinutes(1)
                                    appt.Text = ""
                                ElseIf oAppoint.Start >= appt.Start AndAlso oAppoint.End >= appt.End AndAlso
                                    oAppoint.Start < appt.End AndAlso
                                    appt.ResourceIndex = arBaysID.ID2 Then
                                    appt.End = oAppoint.Start.AddMinutes(-1)
                                    appt.Text = ""
                                End If

                            End If

                        Next

                        ' Added only after the scan, so the collection is not changed while being
                        ' enumerated. The block is also not compared with itself, which would
                        ' match the first branch and empty it.
                        dcSelTime.Appointments.Add(oAppoint)
                    End If

                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' Copies the form's choices into m_oAppointment, validates them, and on success sets
    ''' m_bIsValid and closes. Any validation error shows a message and keeps the form open so the
    ''' user can correct it.
    ''' </summary>
    Private Sub SaveAppointment()

        ' If this form was opened from service R AND the service R time difference is large OR If this form was opened from Invoice, 
        ' then we don't want to set Appointment time for service R and we don't save the appointment at this moment. We just save it
        ' when service R completes.
        If m_fServiceForm IsNot Nothing AndAlso (Not m_fServiceForm.CheckServiceTimeDifference()) Then
            Exit Sub
        End If

        If Not m_oAppointment Is Nothing Then
            With m_oAppointment
                .ServiceID = cbService.SelectedValue
                ' NewVehicleID only matters for service 28. Any other service stores -1.
                If Not cbService.SelectedValue = CType(28, ServiceID) Then
                    .NewVehicleID = -1
                End If
                .Note = txtNote.Text
                If cbDuration.SelectedValue Is Nothing Then
                    .EndDT = .BeginDT
                Else
                    ' Duration values count quarter hours: a selection of 4 gives an end 60
                    ' minutes after BeginDT.
                    .EndDT = .BeginDT.AddMinutes(15 * cbDuration.SelectedValue)
                End If
                .AppointmentStatusID = AppointmentStatusID.Scheduled

                ' The replacement list is visible only when cbService_SelectedValueChanged bound
                ' it, which happens for services 8 and 52 in jurisdiction JI1.
                If lstReplacementCode.Visible Then
                    .ReplacementCodeID = lstReplacementCode.SelectedValue.Value
                End If

                .ClientID = m_lClientID
            End With

            ' Application message - test to see if it is valid!!!
            Dim oAppointBusi As cAppointment

            ' make sure you use a NEW instance of the business object
            oAppointBusi = Create(Of cAppointment)(m_oClientData.GetJurInfo())
            oAppointBusi.AppointmentID = m_oAppointment.AppointmentID
            oAppointBusi.BayID = m_oAppointment.BayID
            oAppointBusi.BeginDT = m_oAppointment.BeginDT
            oAppointBusi.EndDT = m_oAppointment.EndDT
            oAppointBusi.LocationID = m_oAppointment.LocationID
            Select Case m_oAppointment.ServiceID
                Case CType(28, ServiceID)
                    oAppointBusi.NewVehicleID = m_oAppointment.NewVehicleID
            End Select
            oAppointBusi.ReplacementCodeID = m_oAppointment.ReplacementCodeID
            oAppointBusi.Note = m_oAppointment.Note
            oAppointBusi.ServiceID = m_oAppointment.ServiceID
            oAppointBusi.VehicleID = m_oAppointment.VehicleID
            oAppointBusi.AppointmentStatusID = AppointmentStatusID.Scheduled
            oAppointBusi.ClientID = m_oAppointment.ClientID

            Dim arNullableFields As List(Of String)

            arNullableFields = New List(Of String)
            ' Remove these fields from the list if there is a value
            ' Add Appointment Id if it is -1
            If m_iAppointmentID = -1 Then arNullableFields.Add("AppointmentID")

            Dim oValErrCol As New List(Of cValidationError)

            ' May add an install-status error to the list. Its Boolean result is not needed here,
            ' because the list count decides.
            ValidateServiceType(oValErrCol, InstallStatus)
            ' Service 28 needs a NewVehicleID that is set and differs from VehicleID. Both checks
            ' can add errors in the same save.
            If m_oAppointment.ServiceID = CType(28, ServiceID) Then
                If m_oAppointment.VehicleID = m_oAppointment.NewVehicleID Then
                    oValErrCol.Add(New cValidationError("NewVehicleID",
                        m_oClientData.LangResource.GetTextC(ResTextClient.AppoitnmentVehiclesSame)))
                End If
                If m_oAppointment.NewVehicleID Is Nothing Then
                    oValErrCol.Add(New cValidationError("NewVehicleID",
                        m_oClientData.LangResource.GetTextC(ResTextClient.AppoitnmentNoToVehicle)))
                End If
            End If

            If oValErrCol.Count > 0 Then
                ' All collected errors are joined with line breaks into one warning box.
                MsgBox(cValidationError.ToStringCollection(oValErrCol, vbCrLf),
                    MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.Warning))
                Exit Sub
            Else
                m_bIsValid = True
                Me.Close()
            End If

        Else

            ' Reached when no date, time and bay has been chosen yet, because m_oAppointment is
            ' created only by SetApptTime.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.AppoitnmentCreateNoAppointment),
                   MsgBoxStyle.Exclamation,
                   m_oClientData.LangResource.GetTextC(ResTextClient.Warning))
        End If
    End Sub

    ''' <summary>
    ''' Adds at most one error. A client whose install status is ClientInstalled cannot book any of
    ''' the five install-type services in the list. When no current service was given and the client
    ''' is not ClientInstalled, only install-type services or service 8 are allowed. The
    ''' five-argument constructor passes Error_ as the status, so its appointments fall under the
    ''' second rule.
    ''' </summary>
    Private Function ValidateServiceType(ByRef oValErrCol As List(Of cValidationError),
                                        installStatus As InstallStatusID) As Boolean

        Dim oInvalidServiceList As New List(Of PlusDomain.ServiceID)
        oInvalidServiceList.Add(PlusDomain.ServiceID.Install)
        oInvalidServiceList.Add(PlusDomain.ServiceID.Install_IE)
        oInvalidServiceList.Add(PlusDomain.ServiceID.InstallInspection)
        oInvalidServiceList.Add(CType(127, PlusDomain.ServiceID))
        oInvalidServiceList.Add(PlusDomain.ServiceID.PAM_Install)

        If installStatus = InstallStatusID.ClientInstalled AndAlso
            oInvalidServiceList.Contains(m_oAppointment.ServiceID) Then
            oValErrCol.Add(New cValidationError("NewVehicleID",
                                                m_oClientData.LangResource.GetTextC(ResTextClient.AppoitnmentNoInstall)))
            Return False
        ElseIf m_iCurrentServiceID = 0 AndAlso
            installStatus <> InstallStatusID.ClientInstalled AndAlso
            Not oInvalidServiceList.Contains(m_oAppointment.ServiceID) AndAlso
                (m_oAppointment.ServiceID <> CType(8, ServiceID)) Then
            oValErrCol.Add(New cValidationError("NewVehicleID",
                                                m_oClientData.LangResource.GetTextC(ResTextClient.AppoitnmentBadService)))
            Return False
        End If
        Return True
    End Function

    Private Sub BindBayListings()
        Dim oBays As New List(Of BayDO)
        Dim sNameCheck As String = ""

        For Each oBayNormalhour As cBayNormalHourDR In m_oAppointCreationInfo.BayNormalHours
            If sNameCheck <> oBayNormalhour.Description Then
                Dim oBay As New BayDO
                oBay.BayID = oBayNormalhour.BayID
                oBay.Description = oBayNormalhour.Description
                oBays.Add(oBay)
                sNameCheck = oBayNormalhour.Description
            End If
        Next
    End Sub

    ''' <summary>
    ''' Narrows the shared FeeList in place to schedulable fees of one fee group, sorted by
    ''' description, and closes the form when nothing remains. The service combo itself is bound to
    ''' the fixed six-entry list from MMUServicesForAppointmentCreation.
    ''' </summary>
    Private Sub BindServiceDropDown(ByVal iFeeGroupID As Integer)

        If m_oAppointCreationInfo.FeeList.Count <= 0 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentCreateServ),
                   MsgBoxStyle.OkOnly,
                   m_oClientData.LangResource.GetTextC(CType(3594, ResTextClient)))
            Exit Sub
        End If

        ' Apply filters to list to allow binding relevant data to list
        m_oAppointCreationInfo.FeeList = m_oAppointCreationInfo.FeeList.Where(Function(x) x.Schedulable).ToList

        ' With no fee group given, the first schedulable fee's group is used. This choice is not
        ' passed on, so SetDuration later falls back to the constructor's fee group instead.
        If iFeeGroupID = 0 AndAlso m_oAppointCreationInfo.FeeList.Count > 0 Then
            iFeeGroupID = m_oAppointCreationInfo.FeeList(0).FeeGroupID
        End If

        m_oAppointCreationInfo.FeeList =
            m_oAppointCreationInfo.FeeList.Where(Function(x) x.FeeGroupID = iFeeGroupID).OrderBy(Function(x) x.Description).ToList

        If m_oAppointCreationInfo.FeeList.Count <= 0 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentCreateServGroup) & iFeeGroupID & m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentCreateServSch))
            ' Close inside the binding path ends the form while Load is still running. Load's
            ' later steps act on a closing form.
            Close()
            Exit Sub
        End If

        ' Changing MMU services because there is no trace of this
        ' "ServiceID" in the database presently: we are migrating to 
        ' converting them as BELLAVO services
        Dim mmuServiceIDs As List(Of Integer) = MMUServices()
        Dim fundedMMUServices As List(Of cFeeListLocClientDR) = MMUServicesForAppointmentCreation()

        cbService.DisplayMember = "Description"
        cbService.ValueMember = "ServiceID"
        ' Binding cFeeListLocClientDR items lets AddCurrentAppointment cast SelectedItem back to
        ' that type to read Description.
        cbService.DataSource = fundedMMUServices
        cbService.SelectedValue = m_iServiceID
    End Sub

    ''' <summary>
    ''' The duration list's ID values are quarter-hour counts. SaveAppointment, SetApptTime and the
    ''' duration handler all multiply them by 15 minutes.
    ''' </summary>
    Private Sub BindDurationDropDown()

        Dim oList As cList

        oList = Create(Of cList)(m_oClientData.GetJurInfo())

        cbDuration.DisplayMember = "Description"
        cbDuration.ValueMember = "ID"
        cbDuration.DataSource = oList.GetDurationList.ToListDupe
    End Sub

    ''' <summary>
    ''' Sets the duration combo to the Duration of the first schedulable fee matching the selected
    ''' service and fee group. With no match, the combo keeps its current value. A fee group of 0
    ''' falls back to the group passed to the constructor.
    ''' </summary>
    Private Sub SetDuration(iFeeGroupID As Integer)
        If cbService.SelectedValue Is Nothing Then Return

        If iFeeGroupID = 0 Then
            iFeeGroupID = m_iFeeGroupID
        End If
        Dim iServiceID As Integer = cbService.SelectedValue

        Dim arServiceFees As List(Of cFeeListLocClientDR) =
            m_oAppointCreationInfo.FeeList.Where(
                Function(x) x.Schedulable AndAlso x.ServiceID = iServiceID AndAlso x.FeeGroupID = iFeeGroupID).ToList

        If arServiceFees.Count > 0 Then
            ' When this changes the selection, cbDuration_SelectedValueChanged runs and stretches
            ' an existing appointment's end time to match.
            cbDuration.SelectedValue = arServiceFees(0).Duration
        End If

    End Sub

    ''' <summary>
    ''' Shows the replacement-code controls and fills the list with codes whose ReplacementType
    ''' matches case-insensitively. The filtered list replaces the shared one.
    ''' </summary>
    Private Sub BindReplacementCodeDropDown(ByVal sReplacementType As String)

        lstReplacementCode.Visible = True
        lblReplacementCode.Visible = True

        m_oAppointCreationInfo.ReplacementCodes = m_oAppointCreationInfo.ReplacementCodes.
            Where(Function(x) [String].Equals(x.ReplacementType, sReplacementType, StringComparison.OrdinalIgnoreCase)).ToList

        lstReplacementCode.DisplayMember = "Description"
        lstReplacementCode.ValueMember = "ReplacementCodeID"
        lstReplacementCode.DataSource = m_oAppointCreationInfo.ReplacementCodes.ToListDupe
    End Sub

    ''' <summary>
    ''' Builds one combo entry per client from ClientVehicleInfo, which may hold several vehicle
    ''' rows per client. A new entry is started only when ClientID changes from the previous row.
    ''' For the form's client, the same pass fills the address labels and records the fee group.
    ''' </summary>
    Private Sub BindClientDropDown()

        Dim iClientID As Long = 0
        Dim apptList As New List(Of cTupleLong)
        Dim appt As cAppointment

        m_bIsLoading = True

        appt = Create(Of cAppointment)(m_oClientData.GetJurInfo())

        For Each oFee As cClientVehicleDR In m_oAppointCreationInfo.ClientVehicleInfo

            If iClientID <> oFee.ClientID Then
                Dim clientName As String = oFee.LastName & appt.GetNameSuffixWithSpace(oFee.NameSuffixID,
                                                                                       m_oAppointCreationInfo.NameSuffixes)
                ' Gives entries such as "Smith Jr, Ann Lee (1234) ", in the last-name-first layout
                ' the list is sorted by.
                clientName = clientName & ", " & oFee.FirstName & " " & oFee.MidName & " (" & oFee.ClientID & ") "
                apptList.Add(New cTupleLong(oFee.ClientID, clientName))

                If m_lClientID = oFee.ClientID Then
                    lblAddressLine1.Text = oFee.HomeAddr1
                    ' With a second address line, city, state and zip move down to the third
                    ' label. Otherwise they take the second label and the third is cleared.
                    If Not String.IsNullOrEmpty(oFee.HomeAddr2) Then
                        lblAddressLine2.Text = oFee.HomeAddr2
                        lblAddressLine3.Text = oFee.City & ", " & oFee.State & "  " & oFee.Zip
                    Else
                        lblAddressLine2.Text = oFee.City & ", " & oFee.State & "  " & oFee.Zip
                        lblAddressLine3.Text = ""
                    End If
                    ' PopulateAdd then uses this fee group to bind services and set the duration.
                    m_iClientFeeGroup = oFee.FeeGroupID
                End If

                iClientID = oFee.ClientID
            End If

        Next

        apptList = apptList.OrderBy(Function(x) x.Description).ToList

        cbClient.DisplayMember = "Description"
        cbClient.ValueMember = "ID"
        cbClient.DataSource = apptList.ToListDupe
        cbClient.SelectedValue = m_lClientID
        ' The client is fixed by the constructor, so the combo only shows who the appointment is
        ' for.
        cbClient.Enabled = False

        m_bIsLoading = False

    End Sub

    ''' <summary>
    ''' Order matters: the client pass sets m_iClientFeeGroup, which the service binding and
    ''' duration lookup need. The duration list must be bound before SetDuration can select a value
    ''' in it.
    ''' </summary>
    Private Sub PopulateAdd()
        BindBayListings()
        BindClientDropDown()
        BindDurationDropDown()
        BindServiceDropDown(m_iClientFeeGroup)
        SetDuration(m_iClientFeeGroup)
    End Sub

    Private Function Get_DateWarnings() As String

        Get_DateWarnings = String.Empty

    End Function

    ''' <summary>
    ''' Draws the appointment being edited on the calendar. If an entry tagged with its ID already
    ''' exists, that entry is moved; otherwise a new one is added. Nothing is drawn while no service
    ''' is selected.
    ''' </summary>
    Private Sub AddCurrentAppointment()

        ' Now we will add a selected date with a time rounded to the nearest 15
        '   minutes to the calendar object so that it shows automatically
        '   when the calendar object is made visible
        If Not m_oAppointment Is Nothing Then
            Dim letter As ComponentGo.Calendars.Appointment = Nothing
            Dim iResourceID As Integer
            Dim oService As cFeeListLocClientDR

            For Each appt As ComponentGo.Calendars.Appointment In dcSelTime.Appointments
                If appt.Tag = m_iAppointmentID Then
                    letter = appt
                    Exit For
                End If
            Next

            oService = cbService.SelectedItem

            If oService IsNot Nothing Then

                ' If the appointment's bay is not among the loaded bays, iResourceID stays 0 and
                ' the entry lands in the first column.
                For Each bay As cTupleID2 In m_arBays
                    If bay.ID = m_oAppointment.BayID Then
                        iResourceID = bay.ID2
                        Exit For
                    End If
                Next

                If letter Is Nothing Then
                    letter = New ComponentGo.Calendars.Appointment
                    letter.Text = oService.Description
                    letter.Start = m_oAppointment.BeginDT
                    letter.End = CDate(m_oAppointment.EndDT)
                    letter.ResourceIndex = iResourceID
                    letter.Tag = m_oAppointment.AppointmentID
                    dcSelTime.Appointments.Add(letter)

                Else
                    letter.Text = oService.Description
                    letter.Start = m_oAppointment.BeginDT
                    letter.End = CDate(m_oAppointment.EndDT)
                    letter.ResourceIndex = iResourceID
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Turns a chosen start time and calendar column into the appointment. The first call creates
    ''' m_oAppointment; later calls only move its times and bay. The call then redraws the calendar
    ''' and returns to the main panel. With no bays, or a column past the last bay, it shows a
    ''' message and closes the form.
    ''' </summary>
    Private Sub SetApptTime(ApptDT As DateTime, ByVal BayIndex As Short)

        Dim oSS As cSettingsGeneral = m_oClientData.SettingsGeneral

        If m_oAppointment Is Nothing Then

            If (dcSelTime.Resources.Count <= 0) Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentCreateNoBays),
                       MsgBoxStyle.OkOnly, Nothing)
                Me.Close()
                Exit Sub
            End If

            If dcSelTime.Resources.Count <= BayIndex Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentBayNotFound),
                       MsgBoxStyle.OkOnly, Nothing)
                Me.Close()
                Exit Sub
            End If

            ' Application message - test to see if it is valid!!!
            m_oAppointment = Create(Of cAppointment)(m_oClientData.GetJurInfo())


            ' make sure you use a NEW instance of the business object
            With m_oAppointment
                .BeginDT = ApptDT
                ' For example, a start of 09:00 with duration 3 gives an end of 09:45.
                .EndDT = ApptDT.AddMinutes(15 * cbDuration.SelectedValue)
                ' The resource Tag holds the bay ID set in SetupBays, so the column index becomes
                ' the stored BayID.
                .BayID = dcSelTime.Resources(BayIndex).Tag
                .NewVehicleID = Nothing

                .ServiceID = cbService.SelectedValue
                .VehicleID = Nothing
                .Note = txtNote.Text
                .LocationID = oSS.LocationID
                ' For a new appointment, the business object's own ID is adopted so later calendar
                ' lookups by m_iAppointmentID find this entry. Otherwise the known ID is kept on
                ' the object.
                If cNull.IsNullVal(m_iAppointmentID) Then
                    m_iAppointmentID = .AppointmentID
                Else
                    .AppointmentID = m_iAppointmentID
                End If
            End With

        Else
            With m_oAppointment
                .BeginDT = ApptDT
                .EndDT = ApptDT.AddMinutes(15 * cbDuration.SelectedValue)
                .BayID = dcSelTime.Resources(BayIndex).Tag
            End With

        End If

        AddCurrentAppointment()

        ' Clearing the calendar's selection range keeps the clicked cell from staying highlighted
        ' when the panel is shown again.
        dcSelTime.SelectedDateBegin = Nothing
        dcSelTime.SelectedDateEnd = Nothing

        pnlApptMain.Visible = True
        pnlApptSelTime.Visible = False

        dcSelTime.Visible = False

        ' Show the bay name
        lblSelectedDTBay.Text = ApptDT.ToShortTimeString & " on " & ApptDT.ToString("dddd, MMMM dd, yyyy") & " in " & GetBayName(dcSelTime.Resources(BayIndex).Tag)

    End Sub

    Private Function GetFeeInfo(ByVal iServiceID As Integer, ByVal iFeeGroupID As Integer) As cFeeListLocClientDR

        Dim oFeeListInfo As cFeeListLocClientDR = Nothing

        If m_oAppointCreationInfo.FeeList.Count > 0 Then
            m_oAppointCreationInfo.FeeList = m_oAppointCreationInfo.FeeList.Where(Function(x) x.Schedulable).ToList

            If iFeeGroupID <= 0 Then
                iFeeGroupID = m_oAppointCreationInfo.FeeList(0).FeeGroupID
            End If

            m_oAppointCreationInfo.FeeList =
                m_oAppointCreationInfo.FeeList.Where(Function(x) x.FeeGroupID = iFeeGroupID).ToList

            oFeeListInfo = m_oAppointCreationInfo.FeeList.FirstOrDefault(Function(x) x.ServiceID = iServiceID)
        End If

        If oFeeListInfo Is Nothing Then
            oFeeListInfo = New cFeeListLocClientDR
        End If

        Return oFeeListInfo
    End Function

    ''' <summary>
    ''' Returns the Description of the first normal-hours row for the bay, or an empty string when
    ''' the bay has no rows.
    ''' </summary>
    Private Function GetBayName(ByVal iBayID As Integer) As String
        Dim arBayHours As List(Of cBayNormalHourDR) = m_oAppointCreationInfo.BayNormalHours.Where(Function(x) x.BayID = iBayID).ToList

        If arBayHours.Count > 0 Then
            GetBayName = arBayHours(0).Description
        Else
            GetBayName = ""
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the calendar for the date selected in mcSelectDate: columns and hours first, then
    ''' closed blocks, special closings, booked appointments and finally the appointment being
    ''' edited. Closings must come after the closed blocks they trim. The edited appointment comes
    ''' last so it finds its own tagged booked entry instead of being drawn twice.
    ''' </summary>
    Private Sub SetupScheduleControl()

        lblCurrentdate.Text = mcSelectDate.SelectionStart.Date.ToString("MMMM dd, yyyy")
        lblDay.Text = mcSelectDate.SelectionStart.Date.ToString("dddd")

        dcSelTime.FirstDate = mcSelectDate.SelectionStart

        dcSelTime.DefaultIcons = CType(0, DefaultAppointmentIcons)
        ' With dragging off and dcSelTime_Editing cancelling every edit, entries cannot be moved
        ' or changed. A time is chosen only by clicking.
        dcSelTime.DragMode = AppointmentDragMode.None

        'clear the calender control
        dcSelTime.Resources.Clear()
        dcSelTime.Appointments.Clear()

        dcSelTime.BehaviorsOptions &= CType(2, BehaviorOptions)
        dcSelTime.BehaviorsOptions -= BehaviorOptions.SwapAppointmentsOnDrop
        dcSelTime.BehaviorsOptions -= BehaviorOptions.MouseDragMoveAppointment

        dcSelTime.AvailableResolutions = CType(2048, HoursResolutions)
        dcSelTime.AllDayVisible = False
        dcSelTime.DateLabelFormat = "" 'drop the date label to the top row to make more room

        dcSelTime.ShowShadows = False
        ' Showing all 24 hours keeps the closed blocks, which run from midnight to 23:59:59, fully
        ' on screen.
        dcSelTime.WorkHourBegin = New TimeSpan(0, 0, 0) 'midnight
        dcSelTime.WorkHourEnd = New TimeSpan(24, 0, 0)

        'setup the resources
        dcSelTime.BehaviorsOptions = CType(2, BehaviorOptions)

        SetupBays()

        AddSpecialClosings()

        BindAppointments()

        AddCurrentAppointment()

        dcSelTime.Focus()

    End Sub

#End Region

#Region " Control Events "


    ''' <summary>
    ''' Opened from an invoice or received mail, Cancel hides at once. Otherwise the first two
    ''' presses only show warnings and the third hides the form. Because the form is hidden, not
    ''' saved, Appointment stays Nothing.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        If m_bFromInvoice Or m_bFromReceiveMail Then
            Me.Hide()
            Exit Sub
        End If

        m_iCancelCount = m_iCancelCount + 1

        If m_iCancelCount < 3 Then

            Select Case m_iCancelCount
                Case 1
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentNoCancel),
                           MsgBoxStyle.Exclamation, Nothing)
                Case 2
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentNecessary),
                           MsgBoxStyle.Exclamation, Nothing)
            End Select

        Else
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Keeps the end time at start plus 15 minutes per duration unit and redraws the entry. Before
    ''' any time is chosen there is no appointment to update.
    ''' </summary>
    Private Sub cbDuration_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDuration.SelectedValueChanged
        If Not m_oAppointment Is Nothing Then
            m_oAppointment.EndDT = m_oAppointment.BeginDT.AddMinutes(15 * cbDuration.SelectedValue)
            AddCurrentAppointment()
        End If
    End Sub

    Private Sub btnSelectDT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDT.Click

        pnlApptMain.Visible = False
        pnlApptSelTime.Visible = True

        ' Aligning the calendar panel with the main panel makes the swap appear to happen in
        ' place.
        pnlApptSelTime.Top = pnlApptMain.Top

        dcSelTime.Visible = True
        dcSelTime.Focus()

    End Sub

    Private Sub cbClient_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbClient.SelectedValueChanged
        If Not m_bIsLoading Then
            m_lClientID = cbClient.SelectedValue
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveAppointment()
    End Sub

    ''' <summary>
    ''' Replacement codes apply only to services 8 and 52, and the list appears only in jurisdiction
    ''' JI1. The label text is set in every jurisdiction, but stays hidden unless the list is bound.
    ''' </summary>
    Private Sub cbService_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbService.SelectedValueChanged

        lstReplacementCode.Visible = False
        lblReplacementCode.Visible = False
        Select Case cbService.SelectedValue
            Case CType(8, ServiceID)
                lblReplacementCode.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentRepRepl)
                If m_oClientData.GetJurisdictionID = JurisdictionID.JI1 Then
                    BindReplacementCodeDropDown("Replacement")
                End If

            Case CType(52, ServiceID)
                lblReplacementCode.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentRepDeini)
                If m_oClientData.GetJurisdictionID = JurisdictionID.JI1 Then
                    BindReplacementCodeDropDown("Deinstall")
                End If

        End Select

        ' Each service change also reloads its default duration from the client's fee group.
        SetDuration(m_iClientFeeGroup)

    End Sub

    ''' <summary>
    ''' A click outside any bay column reports a negative resource index and is ignored.
    ''' </summary>
    Private Sub dcSelTime_DateTimeClick(sender As Object,
                                        e As DateTimeClickEventArgs) Handles dcSelTime.DateTimeClick

        If e.ResourceIndex >= 0 Then
            SetApptTime(e.DateTime, e.ResourceIndex)
        End If

    End Sub

    Private Sub dcSelTime_Editing(sender As Object, e As EditAppointmentEventArgs) Handles dcSelTime.Editing
        e.Cancel = True
    End Sub

    Private Sub mcSelectDate_DateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles mcSelectDate.DateChanged
        SetupScheduleControl()
    End Sub

    Private Sub fHmuAppointment_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' ChrW(Keys.Q) is the upper-case Q character, and Load turns KeyPreview on. In debug
        ' builds with the DeviceDebugMode setting on, typing a capital Q in any control, including
        ' the note, runs this slot search.
#If DEBUG Then
        If e.KeyChar = ChrW(Keys.Q) AndAlso m_oClientData.IsConfigDeviceDebugMode() Then HandleRanorexSetAppt()
#End If
    End Sub

    ''' <summary>
    ''' Builds the calendar, binds the dropdowns, then either reopens an existing appointment or
    ''' finds a time for a new one. It closes early when no bays are loaded.
    ''' </summary>
    Private Sub fHmuAppointment_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Make sure it surrounds the parent window exactly
        Me.Top = m_fMainForm.tsMain.Bottom + m_fMainForm.tsMain.Height - 1
        Me.Left = 2
        Me.Height = m_fMainForm.StatusStrip1.Top - Me.Top + 15
        Me.Width = m_fMainForm.Width - 25

        KeyPreview = True
        Dim bSetAppTime As Boolean = False


        If Not m_oAppointment Is Nothing Then
            mcSelectDate.SelectionStart = m_oAppointment.BeginDT.Date
        Else
            mcSelectDate.SelectionStart = m_dDefaultDate.Date
            bSetAppTime = True
        End If

        ' At this point the service combo is not bound yet, so AddCurrentAppointment draws
        ' nothing. The edited appointment appears later, when SetApptTime runs.
        SetupScheduleControl()

        lblSelectedDTBay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentDateTimeToSelect)

        PopulateAdd()

        dcSelTime.Visible = False
        pnlApptSelTime.Visible = False
        btnCancel.Visible = True

        ' m_arBays is always created by SetupBays, so an empty list here means the location
        ' returned no bay hours.
        If m_arBays.Count <= 0 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.AppoitntmentCreateNoDate),
                   MsgBoxStyle.OkOnly, Nothing)
            Close()
            Exit Sub
        End If

        lblDateWarnings.Text = Get_DateWarnings()

        If Not m_oAppointment Is Nothing Then

            ' Enabled here because populate control might alter
            '   selection.

            With m_oAppointment
                cbService.SelectedValue = .ServiceID
                m_iAppointmentID = .AppointmentID
                txtNote.Text = .Note
            End With

            ' Falls back to column 0 when the appointment's bay is not among the loaded bays.
            Dim BIndex As Integer = 0

            For Each bay As cTupleID2 In m_arBays
                If bay.ID = m_oAppointment.BayID Then
                    BIndex = bay.ID2
                    Exit For
                End If
            Next

            SetApptTime(m_oAppointment.BeginDT, BIndex)
        Else ' m_oAppointment is nothing
            m_iAppointmentID = -1
            ' Only services 3, 4, 16 and 18 are carried over from the caller as the initial
            ' selection.
            If m_iCurrentServiceID > 0 Then
                Select Case m_iCurrentServiceID
                    Case CType(3, ServiceID),
                         CType(4, ServiceID),
                         CType(16, ServiceID), CType(18, ServiceID)
                        cbService.SelectedValue = m_iCurrentServiceID
                End Select
            End If
        End If


        If Not m_bFromInvoice AndAlso m_oAppointment Is Nothing Then
            ' Rounds down to the quarter hour, so 10:44 becomes 10:30. It then steps 15 minutes
            ' while every bay already has one of today's non-cancelled appointments beginning
            ' at or running over that time. The first bay without one gets the slot.
            Dim rightNow As Date = CDate(RoundDateDownToInterval(DateTime.Now, TimeSpan.FromMinutes(15)))
            Dim iBay As Integer = 0
            Dim bAppFound As Boolean = False
            Do
                For Each arBaysID As cTupleID2 In m_arBays
                    iBay = arBaysID.ID2
                    If m_filteredApptList IsNot Nothing AndAlso
                        m_filteredApptList.Any(Function(a) (a.BeginDT = rightNow OrElse (a.BeginDT < rightNow AndAlso a.EndDT > rightNow)) AndAlso a.BayID = arBaysID.ID) Then
                        bAppFound = True
                    Else
                        bAppFound = False
                        Exit For
                    End If
                Next
                If bAppFound Then
                    rightNow = rightNow.AddMinutes(15)
                End If
            Loop While bAppFound
            ' After the loop, iBay is the column of the first bay found free, and rightNow is the
            ' first quarter hour at which it was free.
            SetApptTime(rightNow, iBay)
            ' The slot is fixed automatically, so choosing another date and time is disabled.
            btnSelectDT.Enabled = False
        Else
            ' The label still shows the prompt text when no time was set, so the calendar panel is
            ' opened for the user to pick one.
            If lblSelectedDTBay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentDateTimeToSelect) Then
                bSetAppTime = True
            End If
            If bSetAppTime Then
                btnSelectDT_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rounds down to a whole number of intervals since the tick origin. For example, 10:44:30 with
    ''' 15 minutes becomes 10:30:00. The result is returned as Object and converted by CDate at the
    ''' caller.
    ''' </summary>
    Private Function RoundDateDownToInterval(ByVal dt As Date, ByVal interval As TimeSpan) As Object
        Return New DateTime((Decimal.Floor(dt.Ticks / interval.Ticks) * interval.Ticks))
    End Function

    Private Sub SetupDisplay()
        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentCreate)
        lblClient.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentCreateClient)
        lblAppointmentDT.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentCreateAppDateTime)
        btnSelectDT.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentCreateSelDateTime)
        lblService.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentCreateServPerformed)
        lblDuration.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentDurationTime)
        lblNote.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentCreateNote)
        btnSave.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentCreateSave)
        btnCancel.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentCreateCancel)
        lblDateWarnings.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ApponitmentDateWarning)
    End Sub


#End Region 'Control Events

#Region " public functions "

    ''' <summary>
    ''' Returns the six PAM service IDs as integers.
    ''' </summary>
    Public Function MMUServices()
        Return New List(Of Integer) From {ServiceID.PAM_DailyMonitor,
                                          ServiceID.PAM_Deinstall,
                                          ServiceID.PAM_EarlyRecallReset,
                                          ServiceID.PAM_Install,
                                          ServiceID.PAM_InterlockExchange,
                                          ServiceID.PAM_MonthlyMonitor}
    End Function

    ''' <summary>
    ''' Builds the six fixed PAM entries the service combo shows. Only ServiceID and Description are
    ''' set, with literal English descriptions. What is offered therefore does not depend on the fee
    ''' list.
    ''' </summary>
    Public Function MMUServicesForAppointmentCreation()
        Dim mmuServiceList As New List(Of cFeeListLocClientDR)

        'Daily Monitor
        Dim dailyMonitor As New cFeeListLocClientDR
        dailyMonitor.ServiceID = ServiceID.PAM_DailyMonitor
        dailyMonitor.Description = "PAM Daily Monitor"
        mmuServiceList.Add(dailyMonitor)

        'Deinstall
        Dim deinstall As New cFeeListLocClientDR
        deinstall.ServiceID = ServiceID.PAM_Deinstall
        deinstall.Description = "PAM Deinstall"
        mmuServiceList.Add(deinstall)

        'Early Recall Reset
        Dim earlyRecallReset As New cFeeListLocClientDR
        earlyRecallReset.ServiceID = ServiceID.PAM_EarlyRecallReset
        earlyRecallReset.Description = "PAM Early Recall Reset"
        mmuServiceList.Add(earlyRecallReset)

        'Install
        Dim install As New cFeeListLocClientDR
        install.ServiceID = ServiceID.PAM_Install
        install.Description = "PAM Install"
        mmuServiceList.Add(install)

        'Interlock Exchange
        Dim interlockExchange As New cFeeListLocClientDR
        interlockExchange.ServiceID = ServiceID.PAM_InterlockExchange
        interlockExchange.Description = "PAM Interlock Exchange"
        mmuServiceList.Add(interlockExchange)

        'Monthly Monitor
        Dim monthlyMonitor As New cFeeListLocClientDR
        monthlyMonitor.ServiceID = ServiceID.PAM_MonthlyMonitor
        monthlyMonitor.Description = "PAM Monthly Monitor"
        mmuServiceList.Add(monthlyMonitor)

        Return mmuServiceList
    End Function

    ''' <summary>
    ''' Fetches the scheduling data for this jurisdiction, web user, location and client, and
    ''' deserializes the JSON into m_oAppointCreationInfo, which every binding method reads.
    ''' WSUtils.WSRetry runs the call with the arguments 3 and 3000.
    ''' </summary>
    Private Sub FetchDataFromWebservice()
        Dim mmuServiceIDs As List(Of Integer) = MMUServices()

        WSUtils.WSRetry(
                         Function()
                             m_oAppointCreationInfo =
                                 JsonConvert.DeserializeObject(Of cAppointmentCreationInfo)(
                                     m_oClientData.LSWebService.GetAppointmentCreationInfo(
                                         m_oClientData.DataWebSession,
                                         m_oClientData.GetJurisdictionID(),
                                         m_oClientData.LoginDR.WebUserID,
                                         m_iClientLocationID,
                                         m_lClientID))
                             Return True
                         End Function, 3, 3000)

    End Sub


#End Region 'public functions

#Region " constructors "


    ''' <summary>
    ''' Loads the web data during construction, so the client and location fields must be set before
    ''' FetchDataFromWebservice runs. Both then come from these arguments.
    ''' </summary>
    Public Sub New(
        ByVal fMainForm As fMain,
        ByVal oClientData As IClientData,
        ByVal iClientID As Long,
        ByVal iClientLocationID As LocationID,
        ByVal instStatus As InstallStatusID,
        ByVal iFeeGroupID As Integer)

        m_fMainForm = fMainForm

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_oClientData = oClientData
        m_lClientID = iClientID
        m_iClientLocationID = iClientLocationID
        Me.InstallStatus = instStatus
        m_iFeeGroupID = iFeeGroupID

        FetchDataFromWebservice()
    End Sub

    Public Sub New(
        ByVal fMainForm As fMain,
        ByVal oClientData As IClientData,
        ByVal iClientID As Long,
        ByVal iClientLocationID As LocationID,
        ByVal iFeeGroupID As Integer)
        ' Passes Error_ as the install status, so ValidateServiceType's ClientInstalled rule never
        ' applies to appointments made through this constructor.
        Me.New(fMainForm, oClientData, iClientID, iClientLocationID, InstallStatusID.Error_, iFeeGroupID)
    End Sub

#End Region 'constructors


End Class
