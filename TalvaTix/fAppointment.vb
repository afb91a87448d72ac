' Schedules or edits one appointment for a single client. A day calendar shows each bay as a
' column, with closed hours, special closings and existing bookings drawn as blocks, and the user
' picks a free time and bay, a service, vehicles and a duration. Callers build the form with a
' constructor, set the write-only properties and show it; Load then fills the calendar through
' SetupScheduleControl and the drop-downs through PopulateAdd, and for a new booking picks the
' first free slot itself. SetApptTime creates or moves the shared m_oAppointment, and
' AddCurrentAppointment mirrors it onto the calendar. SaveAppointment copies the form values into
' m_oAppointment and validates a separate copy; only when no errors remain does it mark the result
' valid and close, so the Appointment property returns the booking.
Imports PlusBusi
Imports PlusCommon
Imports PlusDataTransfer
Imports PlusClientData
Imports SharedBusiCommon
Imports UnifiedBusiness
Imports PlusResource
Imports ComponentGo.Calendars
Imports PlusDomain

''' <summary>
''' The form has two panels: pnlApptMain holds the appointment details and pnlApptSelTime holds the
''' calendar for choosing a time. btnSelectDT_Click and SetApptTime swap their visibility, so only
''' one is shown at a time.
''' </summary>
Public Class fAppointment
#Region "Properties" 

    ''' <summary>
    ''' These write-only inputs are read in Load, so they must be set before the form is shown.
    ''' VehicleID preselects the entry in the vehicle drop-down.
    ''' </summary>
    Public WriteOnly Property VehicleID() As Long
        Set(ByVal value As Long)
            m_lVehicleID = value
        End Set
    End Property

    ''' <summary>
    ''' Load compares this with the HMU client type to hide the vehicle controls.
    ''' </summary>
    Public WriteOnly Property ClientTypeID() As Integer
        Set(ByVal value As Integer)
            m_iClientTypeId = value
        End Set
    End Property

    ''' <summary>
    ''' This is the date the calendar opens on for a new appointment, and it defaults to the moment
    ''' the form was created. An edited appointment opens on its own begin date instead.
    ''' </summary>
    Public WriteOnly Property DefaultDate() As DateTime
        Set(ByVal value As DateTime)
            m_dDefaultDate = value
        End Set
    End Property

    ''' <summary>
    ''' When this is nonzero, ValidateServiceType skips its check for clients that are not
    ''' installed. Load preselects the value in the service list only when it is one of a few listed
    ''' IDs.
    ''' </summary>
    Public WriteOnly Property CurrentServiceID() As Integer
        Set(ByVal value As Integer)
            m_iCurrentServiceID = value
        End Set
    End Property

    ''' <summary>
    ''' When True, Cancel hides the form at once. For a new appointment, Load then opens the time
    ''' picker instead of picking a slot itself.
    ''' </summary>
    Public WriteOnly Property FromInvoice() As Boolean
        Set(ByVal value As Boolean)
            m_bFromInvoice = value
        End Set
    End Property

    ''' <summary>
    ''' When True, Cancel hides the form at once, without the two warning steps.
    ''' </summary>
    Public WriteOnly Property FromReceiveMail() As Boolean
        Set(ByVal value As Boolean)
            m_bFromReceiveMail = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the booking only after SaveAppointment has passed validation and set
    ''' m_bIsValid, so a cancelled or unsaved dialog yields Nothing. Setting the property before
    ''' showing the form puts Load into edit mode.
    ''' </summary>
    Public Property Appointment() As cAppointment
        Get
            If m_bIsValid Then
                Return m_oAppointment
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As cAppointment)
            m_oAppointment = value
        End Set
    End Property

    ''' <summary>
    ''' The installed status drives both ValidateServiceType and the instant-deinstall check in
    ''' SaveAppointment. The shorter constructor sets it to NA.
    ''' </summary>
    Public Property InstallStatus As InstallStatusID

#End Region
#Region "Variables"

    ''' <summary>
    ''' The main window is used to size and place this form below its toolbar and to read the
    ''' configuration mode.
    ''' </summary>
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As IClientData
    Private m_oLoginDR As cSecurityLocalLoginDR
    Private m_lVehicleID As Long
    Private m_lClientID As Long
    Private m_iClientTypeId As Integer
    ''' <summary>
    ''' This is the location whose fee list, client snapshots and vehicles are read, and it stays -1
    ''' only until the constructor sets it. Bays, closings and bookings come from GetLocationIDCur
    ''' instead.
    ''' </summary>
    Private m_iClientLocationID As Integer = -1
    ''' <summary>
    ''' A value of -1 marks a new appointment for SaveAppointment's validation list.
    ''' AddCurrentAppointment looks for the calendar block whose Tag equals this ID.
    ''' </summary>
    Private m_iAppointmentID As Integer
    ''' <summary>
    ''' BindServiceDropDown preselects this service, and nothing shown here changes it.
    ''' </summary>
    Private m_iServiceID As Integer = 4
    ''' <summary>
    ''' BindClientDropDown sets this fee group from the client's snapshot row. A value of 0 makes
    ''' the fee lookups fall back to the group of the first schedulable fee row.
    ''' </summary>
    Private m_iClientFeeGroup As Integer
    Private m_dDefaultDate As DateTime = Now
    ''' <summary>
    ''' This is set only after validation passes, and it gates the Appointment getter.
    ''' </summary>
    Private m_bIsValid As Boolean = False
    ''' <summary>
    ''' While True, cbClient_SelectedValueChanged ignores the changes raised by rebinding the client
    ''' list.
    ''' </summary>
    Private m_bIsLoading As Boolean = False
    Private m_bFromInvoice As Boolean = False
    Private m_bFromReceiveMail As Boolean = False
    Private m_iCurrentServiceID As Integer = 0
    ''' <summary>
    ''' BindAppointments builds this as a deferred query over today's non-cancelled bookings, and
    ''' Load's free-slot search enumerates it.
    ''' </summary>
    Private m_filteredApptList As IEnumerable(Of cOfflineAppointmentSnapshotDR)
    ''' <summary>
    ''' The list holds one entry per bay. ID is the bay ID and ID2 is the zero-based calendar column
    ''' index, in the order SetupBays added the columns.
    ''' </summary>
    Private m_arBays As List(Of cTupleID2)
    Private m_oAppointment As cAppointment
    ''' <summary>
    ''' This counts Cancel presses, so the third press hides the form.
    ''' </summary>
    Private m_iCancelCount As Short = 0
    ''' <summary>
    ''' This may be Nothing, and SaveAppointment then skips the service time check. It is also
    ''' passed on to the vehicle editor.
    ''' </summary>
    Private ReadOnly m_fServiceForm As fServiceR = Nothing

#End Region
#Region "Methods"

    ''' <summary>
    ''' This debug test hook starts tomorrow and tries up to six days. For each bay it walks from
    ''' 8:00 to 16:30 in 30-minute steps and books, through SetApptTime, the first time at which
    ''' FindFirst finds no block. Exit For leaves both the time walk and the bay loop, and bFound
    ''' then ends the day loop.
    ''' </summary>
    Private Sub HandleRanorexSetAppt()
        Dim oAppts As AppointmentCollection = dcSelTime.Appointments
        Dim dt As DateTime = [Now]
        Dim ts As New TimeSpan(8, 0, 0)
        'START RANOREX SHIT
        Dim i As Integer = 0
        Dim bFound As Boolean = False
        While i <= 5 And Not bFound
            ' After a full day's walk dt holds 17:00, so adding a day and resetting to 8:00 below
            ' lands on the next calendar day.
            dt = dt.AddDays(1)
            For Each oResource As Resource In dcSelTime.Resources
                dt = dt.Date + ts
                While dt.Hour < 17
                    If IsNothing(oAppts.FindFirst(dt)) Then
                        SetApptTime(dt, CShort(oResource.Index))
                        bFound = True
                        Exit For
                    End If

                    dt = dt.AddMinutes(30)
                End While
            Next
            i = i + 1
        End While
        'END RANOREX SHIT
    End Sub

    ''' <summary>
    ''' Builds the calendar columns and the closed-hour blocks for the date picked in mcSelectDate.
    ''' A new column starts whenever a row's BayID differs from the previous row's, so the rows of
    ''' one bay must be adjacent or that bay gets two columns.
    ''' </summary>
    Private Sub SetupBays()
        Dim lBayNormalHourList As List(Of cBayNormalHourDR) = m_oClientData.GetDataStatic().GetBayNormalHourList(m_oClientData.GetLocationIDCur())
        Dim oResource As Resource
        Dim bayTuple As cTupleID2
        Dim startTime As DateTime
        ' A fresh list is built on every call, matching the columns that SetupScheduleControl
        ' cleared just before.
        m_arBays = New List(Of cTupleID2)
        ' With no hour rows no columns are added and m_arBays stays empty, which Load reports as a
        ' location without bays.
        If lBayNormalHourList.Count > 0 Then
            Dim iBayIndex As Short = 0
            Dim iPrevBayID As Integer = 0
            For Each dr As cBayNormalHourDR In lBayNormalHourList
                If dr.BayID <> iPrevBayID Then
                    iPrevBayID = dr.BayID
                    m_arBays.Add(New cTupleID2(dr.BayID, iBayIndex))
                    oResource = New Resource
                    oResource.Tag = dr.BayID
                    oResource.Text = dr.Description
                    dcSelTime.Resources.Add(oResource)
                    iBayIndex += 1
                End If
            Next
            iBayIndex = 0
            For Each bayTuple In m_arBays
                Dim iBayID As Integer = bayTuple.ID
                ' DayOfWeek counts Sunday as 0, so DayID runs from 1 for Sunday to 7 for Saturday.
                Dim iDayID As Integer = CInt(mcSelectDate.SelectionStart.DayOfWeek) + 1
                Dim qDR As IEnumerable(Of cBayNormalHourDR) = (From x In lBayNormalHourList Where x.BayID = iBayID _
                                                                AndAlso x.DayID = iDayID)
                Dim qOrderDR As List(Of cBayNormalHourDR) = (From x In qDR Order By x.StartTime).ToList

                ' Closed blocks fill the gaps around the open periods, with times built by joining
                ' the date text to a time text and parsing it with CDate. For open periods
                ' 8:00–12:00 and 13:00–17:00 the loop adds 0:00–8:00 and 12:00–13:00, and the
                ' block after the loop adds 17:00–23:59:59. A day with no rows becomes one closed
                ' block from 0:00 to 23:59:59.
                startTime = CDate(mcSelectDate.SelectionStart.Date & " 00:00:00")
                For Each dr As cBayNormalHourDR In qOrderDR

                    Dim oClosedApt As New ComponentGo.Calendars.Appointment
                    oClosedApt.BackColor = dcSelTime.FreeHourColor
                    oClosedApt.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_StaticARIClosedIconFree)

                    oClosedApt.Start = startTime

                    ' check and see if there is a next one, use first open start time, i.e: ISP2_StaticARIClosedIcon
                    oClosedApt.End = CDate(mcSelectDate.SelectionStart.Date & " " & dr.StartTime.TimeOfDay.ToString)

                    oClosedApt.ResourceIndex = bayTuple.ID2

                    dcSelTime.Appointments.Add(oClosedApt)

                    ' startTime moves to the end of this open period, so the next closed block
                    ' begins where the period stops.
                    startTime = CDate(mcSelectDate.SelectionStart.Date & " " & dr.EndTime.TimeOfDay.ToString)
                Next

                ' This block closes the rest of the day after the last open period, or the whole
                ' day when the bay has no period that day.
                Dim tomApt As New ComponentGo.Calendars.Appointment
                tomApt.BackColor = dcSelTime.FreeHourColor
                tomApt.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_StaticARIClosedIconFree)
                tomApt.Start = startTime
                tomApt.End = CDate(mcSelectDate.SelectionStart.Date & " 23:59:59")
                ' iBayIndex counts up in the same order that m_arBays was filled, so it equals
                ' bayTuple.ID2 for this bay.
                tomApt.ResourceIndex = iBayIndex
                dcSelTime.Appointments.Add(tomApt)
                iBayIndex += 1
            Next bayTuple

        End If
    End Sub

    ''' <summary>
    ''' Draws the bookings for the selected date into each bay column and builds m_filteredApptList
    ''' for the free-slot search. Bookings come from the location's snapshot plus the current
    ''' location's appointment transactions in the manifest, taken in transaction order.
    ''' </summary>
    Private Sub BindAppointments()
        Dim retList As List(Of cOfflineAppointmentSnapshotDR) = m_oClientData.GetDataLocation(m_oClientData.GetLocationIDCur).LoadAppointmentSnapshot
        Dim manList As List(Of PlusDataTransfer.cManifestItemDR) = m_oClientData.GetManifestWork().LoadManifestIndex
        Dim drs As IEnumerable(Of cManifestItemDR) = (From x In manList Where x.TransactionType = ManifestItemEnum.KA_MANIFEST_Appointment)
        Dim drsOrder As List(Of cManifestItemDR) = (From x In drs Order By x.TransactionDT).ToList
        For Each mItem As cManifestItemDR In drsOrder
            Dim appt As cAppointment = m_oClientData.GetManifestWork().LoadTransactionObject(Of cAppointment)(mItem)
            If Not appt Is Nothing Then
                If appt.LocationID = m_oClientData.GetLocationIDCur Then
                    Dim ds As New cOfflineAppointmentSnapshotDR
                    ' GetFeeInfo returns an empty fee row rather than Nothing, so Description can
                    ' be read without a check. When called from Load, m_iClientFeeGroup is still 0
                    ' because BindClientDropDown has not run yet, so the lookup uses the group of
                    ' the first schedulable row.
                    Dim fl As cFeeListLocClientDR = GetFeeInfo(appt.ServiceID, m_iClientFeeGroup)
                    ds.ServiceDesc = fl.Description
                    ds.ServiceID = appt.ServiceID
                    ds.BeginDT = appt.BeginDT
                    ds.EndDT = CDate(appt.EndDT)
                    ds.BayID = appt.BayID
                    ds.AppointmentID = appt.AppointmentID
                    retList.Add(ds)
                End If
            End If
        Next
        ' The filter uses today's date rather than the picked date, matching Load's search, which
        ' starts from the current time. Being deferred, the query reads retList each time it is
        ' enumerated.
        m_filteredApptList = (From a In retList Where a.AppointmentStatusID <> CInt(AppointmentStatusID.Cancelled) AndAlso
                                  Date.Now.Date = a.BeginDT.Date)
        For Each bayTuppy As cTupleID2 In m_arBays
            Dim iBayID As Integer = bayTuppy.ID
            Dim currentDate As Date = mcSelectDate.SelectionStart.Date
            'Search APh Objects
            Dim q As IEnumerable(Of cOfflineAppointmentSnapshotDR) = (From x In retList Where iBayID = x.BayID _
                                      AndAlso x.AppointmentStatusID <> CInt(AppointmentStatusID.Cancelled) AndAlso
                                      currentDate = x.BeginDT.Date)

            For Each dr As cOfflineAppointmentSnapshotDR In q
                Dim appt As New ComponentGo.Calendars.Appointment
                appt.Text = dr.ServiceDesc
                appt.Start = dr.BeginDT
                appt.End = dr.EndDT
                ' The Tag lets AddCurrentAppointment find and update the block of the appointment
                ' being edited instead of drawing a second one.
                appt.ResourceIndex = bayTuppy.ID2
                'Appointment Tag = AppointmentID
                appt.Tag = dr.AppointmentID
                dcSelTime.Appointments.Add(appt)

            Next

        Next

    End Sub

    ''' <summary>
    ''' Adds the location's one-off bay closings as closed blocks and trims the regular blocks they
    ''' overlap. It runs after SetupBays and before BindAppointments, so only closed blocks, not
    ''' bookings, are on the calendar to trim. Closings whose start is after their end are not
    ''' drawn.
    ''' </summary>
    Private Sub AddSpecialClosings()
        Dim retList As List(Of BayClosingDO) = m_oClientData.GetDataStatic.GetBayClosingList(m_oClientData.GetLocationIDCur)
        If (retList.Count > 0) Then
            For Each bayTuppy As cTupleID2 In m_arBays
                Dim iBayID As Integer = bayTuppy.ID
                Dim q As List(Of BayClosingDO) = (From x In retList Where _
                                      x.BayID = iBayID).ToList
                For Each dr As BayClosingDO In q
                    Dim appt As New ComponentGo.Calendars.Appointment
                    appt.BackColor = dcSelTime.FreeHourColor
                    appt.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_StaticARIClosedIconFree)
                    appt.Start = dr.StartDT
                    appt.End = dr.EndDT
                    appt.ResourceIndex = bayTuppy.ID2
                    If appt.Start <= appt.End Then
                        'merge appointments that are inside or outside (appointments, special closings) regular closings. 
                        'For Loop is to remove special closings 
                        For Each bayAppt In dcSelTime.Appointments
                            'Check Date
                            If bayAppt.Start.Date = appt.Start.Date Then
                                ' Blocks are compared only when their start date matches the
                                ' closing's start date and they sit in the same column. If a block
                                ' such as 12:00–13:00 lies entirely inside a closing of
                                ' 11:00–14:00, it is collapsed to zero length, and a ResourceIndex
                                ' of -1 takes it out of every column.
                                If appt.Start <= bayAppt.Start AndAlso appt.End >= bayAppt.End AndAlso bayAppt.ResourceIndex = bayTuppy.ID2 Then
                                    bayAppt.Start = Date.MinValue
                                    bayAppt.End = Date.MinValue
                                    bayAppt.ResourceIndex = -1 'Remove inside appointments with zero minutes (Special closing that takes over entire closing)
                                    bayAppt.Duration = New TimeSpan(0)
                                    bayAppt.LinkWithNext = False
                                    bayAppt.Text = ""
                                ElseIf appt.Start <= bayAppt.Start AndAlso appt.End <= bayAppt.End AndAlso appt.End >= bayAppt.Start AndAlso bayAppt.ResourceIndex = bayTuppy.ID2 Then
                                    ' For example, a closing of 15:00–18:00 over a block of
                                    ' 17:00–23:59:59 leaves the block starting at 18:01.
                                    bayAppt.Start = appt.End.AddMinutes(1) 'merge appointments into special closing
                                    bayAppt.Text = ""
                                ElseIf appt.Start >= bayAppt.Start AndAlso appt.End >= bayAppt.End AndAlso appt.Start <= bayAppt.End AndAlso bayAppt.ResourceIndex = bayTuppy.ID2 Then
                                    ' For example, a closing of 7:00–10:00 over a block of
                                    ' 0:00–8:00 leaves the block ending at 6:59. A closing lying
                                    ' wholly inside a block matches none of these branches and is
                                    ' drawn on top of it.
                                    bayAppt.End = appt.Start.AddMinutes(-1) 'merge appointments after the end of special closing
                                    bayAppt.Text = ""
                                End If
                            End If
                        Next

                        dcSelTime.Appointments.Add(appt)
                    End If
                Next

            Next

        End If
    End Sub

    ''' <summary>
    ''' When a service form is attached, its CheckServiceTimeDifference must return True first,
    ''' otherwise the click does nothing. Each rule below adds to one error list, and any error
    ''' shows a single message and keeps the dialog open. With no errors, m_bIsValid is set and the
    ''' form closes.
    ''' </summary>
    Private Sub SaveAppointment()
        If (m_fServiceForm Is Nothing) OrElse (m_fServiceForm.CheckServiceTimeDifference()) Then
            'Save Appointment
            If Not m_oAppointment Is Nothing Then
                With m_oAppointment
                    .ServiceID = CInt(cbService.SelectedValue)
                    .VehicleID = CType(cbVehicle.SelectedValue, Long?)
                    ' Only a vehicle swap keeps a new vehicle, and every other service stores -1.
                    If cbService.SelectedValue = ServiceID.Installation Then
                        .NewVehicleID = cbNewVehicle.SelectedValue
                    Else
                        .NewVehicleID = -1
                    End If
                    .Note = txtNote.Text
                    ' Duration values count 15-minute units, so a value of 4 ends the appointment
                    ' 60 minutes after it begins. With no duration chosen, the appointment has
                    ' zero length.
                    If cbDuration.SelectedValue Is Nothing Then
                        .EndDT = .BeginDT
                    Else
                        .EndDT = .BeginDT.AddMinutes(15 * cbDuration.SelectedValue)
                    End If
                    .AppointmentStatusID = AppointmentStatusID.Scheduled

                    ' Set replacement code if visible (allow blank codes to be saved)
                    If lstReplacementCode.Visible Then
                        .ReplacementCodeID = lstReplacementCode.SelectedValue
                    End If

                    ' The client is the one given to the constructor, because cbClient is
                    ' disabled.
                    .ClientID = m_lClientID
                End With

                'Validation work on separate object so we don't lose information from the form
                Dim oNewAppt As PlusBusi.cAppointment = cPlusBusiBase.Create(Of PlusBusi.cAppointment)(m_oClientData.GetJurInfo, Nothing)
                With oNewAppt
                    .AppointmentID = m_oAppointment.AppointmentID
                    .BayID = m_oAppointment.BayID
                    .BeginDT = m_oAppointment.BeginDT
                    .EndDT = m_oAppointment.EndDT
                    .LocationID = m_oAppointment.LocationID

                    ' The new vehicle is copied only for a vehicle swap.
                    Select Case m_oAppointment.ServiceID
                        Case ServiceID.Installation
                            .NewVehicleID = m_oAppointment.NewVehicleID
                    End Select

                    .ReplacementCodeID = m_oAppointment.ReplacementCodeID
                    .Note = m_oAppointment.Note
                    .ServiceID = m_oAppointment.ServiceID
                    .VehicleID = m_oAppointment.VehicleID
                    .AppointmentStatusID = AppointmentStatusID.Scheduled
                    .ClientID = m_oAppointment.ClientID
                End With

                Dim lsValidateProperties As New List(Of String)
                ' A new appointment passes "AppointmentID" by name to ValidateAppointment, while
                ' an edit passes an empty list.
                If m_iAppointmentID = -1 Then
                    lsValidateProperties.Add("AppointmentID")
                End If

                Dim oValErrCol As List(Of cValidationError) = oNewAppt.ValidateAppointment(lsValidateProperties,
                                                                                           False)

                ' Validate Service type
                ValidateServiceType(oValErrCol, Me.InstallStatus)

                ' The client's snapshot row at the client's location is used for the
                ' conviction-state rules, which are skipped when no row is found.
                Dim dsClient As cOfflineSnapshotDR =
                    m_oClientData.GetDataLocation(CType(m_iClientLocationID, LocationID)).LoadSnapshotsList().FirstOrDefault(Function(x) x.ClientID = m_lClientID)

                If (Not dsClient Is Nothing) AndAlso
                    (dsClient.ConvictionStateID = ConvictionStateID.ConvictionState_OregonRest) Then
                    ' In this conviction state, install-type services and vehicle swaps are
                    ' refused outright, while a deinstall goes to PreDeInstallCheck. Reading
                    ' Result waits on the UI thread until that check finishes.
                    If (New List(Of Integer) From {ServiceID.Install, ServiceID.InstallOnSpotLearn, ServiceID.Installation}.Contains(oNewAppt.ServiceID)) Then
                        ' Check if client is authorized to have an install
                        If (oNewAppt.ServiceID = ServiceID.Install) OrElse (oNewAppt.ServiceID = ServiceID.InstallOnSpotLearn) Then
                            oValErrCol.Add(New cValidationError("ServiceID", "Client not authorized for install. Service cannot continue. Client needs to request a hearing for approval or call CydeZo for more information."))
                        ElseIf (oNewAppt.ServiceID = ServiceID.Installation) Then
                            oValErrCol.Add(New cValidationError("ServiceID", "Client not authorized for vehicle swap. Service cannot continue. Client needs to request a hearing for approval or call CydeZo for more information."))
                        End If
                    ElseIf (oNewAppt.ServiceID = ServiceID.Deinstall) Then
                        ' Because of AndAlso, the Yes/No prompt appears only when the check fails,
                        ' and the error is added only if the user then answers No. Answering Yes
                        ' lets the deinstall through.
                        If (Not New cServiceCheck(m_oClientData.GetJurInfo(), m_oClientData.m_oAppConfig).PreDeInstallCheck(
                                New cServiceCheck.cServiceCheckFields() With {.ConvictionStateID = dsClient.ConvictionStateID,
                                                                              .FirstName = dsClient.FirstName,
                                                                              .LastName = dsClient.LastName,
                                                                              .DOB = dsClient.DOB,
                                                                              .DLNum = dsClient.DLNum,
                                                                              .VIN = "",
                                                                              .BrandID = BrandID.Cydezo,
                                                                              .programTypeID = CType(dsClient.ProgramTypeID, ProgramTypeID),
                                                                              .ConfigMode = m_oClientData.m_oAppConfig.GetConfigMode(),
                                                                              .ClientID = m_lClientID},
                                "PlusClient", m_oClientData.LoginDR.WebUserID).Result) AndAlso
                            MsgBox("Client not authorized for deinstall. Client needs to request a hearing for approval or call CydeZo for more information." & vbCrLf &
                                      "Continue anyway?",
                                      MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                            oValErrCol.Add(New cValidationError("ServiceID", "Client not authorized for deinstall. Client needs to request a hearing for approval or call CydeZo for more information."))
                        End If
                    End If
                End If

                'Check If State Allows a Instant Deinstall 
                If InstallStatus = InstallStatusID.Installed Then
                    ' For an installed client, a Deinstall or LkverTake service needs the location
                    ' to allow instant deinstall, and the web service is asked on every save.
                    If oNewAppt.ServiceID = ServiceID.Deinstall OrElse oNewAppt.ServiceID = ServiceID.LkverTake Then
                        Dim AllowInstantDeinstall As Boolean = m_oClientData.LSWebService.LocationGetAllowInstantDeinstall(m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID)
                        If AllowInstantDeinstall = False Then
                            oValErrCol.Add(New cValidationError("ServiceID",
                                                                m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_LocationDontAllowInstantDeInstall)))
                        End If
                    End If
                End If

                ' A vehicle swap needs a new vehicle that differs from the current one, and both
                ' errors can be added at once.
                If m_oAppointment.ServiceID = CInt(ServiceID.Installation) Then
                    If m_oAppointment.VehicleID = m_oAppointment.NewVehicleID Then
                        oValErrCol.Add(New cValidationError("NewVehicleID",
                                                            m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentOldEqualsNewVehicle)))
                    End If
                    If m_oAppointment.NewVehicleID Is Nothing Then
                        oValErrCol.Add(New cValidationError("NewVehicleID",
                                                            m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentNoNewVehicle)))
                    End If
                End If

                ' All errors are joined with line breaks into one message. Returning here leaves
                ' m_bIsValid False and the form open for correction.
                If oValErrCol.Count > 0 Then
                    MsgBox(cValidationError.ToStringCollection(oValErrCol, vbCrLf), MsgBoxStyle.Exclamation,
                           m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_AppError))
                    Return
                End If

                m_bIsValid = True
                ' Closing after m_bIsValid is set lets the caller read the Appointment property.
                Me.Close()
            Else
                ' m_oAppointment stays Nothing until a time and bay have been picked through
                ' SetApptTime.
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_AppointmentPleaseSelectDtBay),
                       MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_AppError))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Checks the chosen service against the client's installed status and adds one error on a
    ''' mismatch, returning False in that case. The list is changed in place, and SaveAppointment
    ''' ignores the return value. Installed clients may not book the four install-type services
    ''' below. A client who is not installed and has no current service (m_iCurrentServiceID of 0)
    ''' must book one of them or ReplacementModule.
    ''' </summary>
    Private Function ValidateServiceType(ByRef oValErrCol As List(Of cValidationError),
                                         ByVal eInstallStatus As InstallStatusID) As Boolean
        Dim scheduleInstallServices As List(Of ServiceID) = New List(Of ServiceID) From
                                {ServiceID.Install,
                                 ServiceID.ServiceCheck,
                                 ServiceID.InstallOnSpotLearn,
                                 ServiceID.ToRetest}

        ' Validate Service type when client is in installed status
        If eInstallStatus = InstallStatusID.Installed Then
            If scheduleInstallServices.Contains(CType(m_oAppointment.ServiceID, ServiceID)) Then
                oValErrCol.Add(New cValidationError("NewVehicleID",
                                                    m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentServiceAppropriateInstall)))
                Return False
            End If
        Else
            ' Validate Service type when client is not in installed status
            If m_iCurrentServiceID = 0 AndAlso Not scheduleInstallServices.Contains(CType(m_oAppointment.ServiceID, ServiceID)) Then
                If m_oAppointment.ServiceID <> ServiceID.ReplacementModule Then
                    oValErrCol.Add(New cValidationError("NewVehicleID",
                                                        m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentServiceAppropriate)))
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads the bay hours ordered by BayID and keeps one BayDO per run of equal descriptions. Only
    ''' adjacent duplicates collapse, so a description that reappears after another bay's rows is
    ''' added again.
    ''' </summary>
    Private Sub BindBayListings()
        Dim qOrig As List(Of cBayNormalHourDR) = m_oClientData.GetDataStatic().GetBayNormalHourList(m_oClientData.GetLocationIDCur())
        Dim q As List(Of cBayNormalHourDR) = (From x In qOrig Order By x.BayID).ToList
        Dim l As New List(Of BayDO)
        Dim strTemp As String = ""
        Dim o As BayDO

        For Each dr As cBayNormalHourDR In q

            ' Only use unique bay IDs
            ' Use BayShortD instead of BayID because we can have the same BayID assigned to multiple workstations 
            ' and thus show up multiple times in the database.
            If strTemp <> dr.Description Then
                o = New BayDO
                o.BayID = dr.BayID
                o.Description = dr.Description
                l.Add(o)
                strTemp = dr.Description
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fills cbService from the schedulable fee rows of one fee group at the client's location,
    ''' sorted by description. An empty fee list shows the location's fee-list path. A group with no
    ''' schedulable rows shows an error naming the group and closes the form.
    ''' </summary>
    Private Sub BindServiceDropDown(ByVal iFeeGroupID As Integer)
        ' *** Bind cbServices with FeeList
        Dim q As List(Of cFeeListLocClientDR) = m_oClientData.GetDataStatic().GetFeeList(CType(
                                                     m_iClientLocationID, LocationID))

        If q.Count <= 0 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ciInvDataStatic_CannotFindFeeListForLocation) &
                   m_oClientData.GetLocationPath(CType(m_iClientLocationID, LocationID), "FeeList"),
                   MsgBoxStyle.OkOnly, Nothing)
        Else
            q = (From x In q Where x.Schedulable).ToList
            ' With fee group 0, the group of the first schedulable fee row is used, if there is
            ' one.
            If iFeeGroupID = 0 AndAlso q.Count > 0 Then
                ' For example, when called with 0 and the first schedulable row belongs to group
                ' 2, only group 2 services are listed.
                iFeeGroupID = q(0).FeeGroupID
            End If
            q = (From x In q Where x.FeeGroupID = iFeeGroupID Order By x.Description).ToList

            If q.Count <= 0 Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_BindServiceDropDownIFeeError1) &
                       iFeeGroupID &
                       m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_BindServiceDropDownIFeeError2))
                Close()

            Else
                cbService.DisplayMember = "Description"
                cbService.ValueMember = "ServiceID"
                cbService.DataSource = q.ToListDupe

                ' Setting SelectedValue raises cbService_SelectedValueChanged when the value
                ' changes. That handler shows the service-specific controls and applies the
                ' default duration.
                cbService.SelectedValue = m_iServiceID
            End If

        End If
    End Sub

    ''' <summary>
    ''' The duration IDs are numbers of 15-minute units, which SetApptTime, SaveAppointment and the
    ''' duration handler multiply by 15.
    ''' </summary>
    Private Sub BindDurationDropDown()
        Dim dl As cList = cPlusBusiBase.Create(Of cList)(m_oClientData.GetJurInfo, Nothing)
        cbDuration.DisplayMember = "Description"
        cbDuration.ValueMember = "ID"
        cbDuration.DataSource = dl.GetDurationList.ToListDupe
    End Sub

    ''' <summary>
    ''' Selects the default duration for the chosen service from the fee row that matches the
    ''' service and fee group. When no row matches, the current duration stays. Group 0 falls back
    ''' to the first schedulable row, and First requires such a row to exist.
    ''' </summary>
    Private Sub SetDuration(ByVal iFeeGroupID As Integer)
        If Not cbService.SelectedValue Is Nothing Then
            Dim q As List(Of cFeeListLocClientDR) = m_oClientData.GetDataStatic.GetFeeList(CType(m_iClientLocationID, LocationID))
            If q.Count <= 0 Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ciInvDataStatic_CannotFindFeeListForLocation) &
                       m_oClientData.GetLocationPath(CType(m_iClientLocationID, LocationID), "FeeList"),
                       MsgBoxStyle.OkOnly, Nothing)
            Else
                ' Here the default group comes from the first schedulable row, as in BindServiceDropDown.
                If iFeeGroupID = 0 Then
                    iFeeGroupID = q.First(Function(x) x.Schedulable).FeeGroupID
                End If

                Dim iServiceID As Integer = CInt(cbService.SelectedValue)
                q = (From x In q Where x.Schedulable AndAlso x.ServiceID = iServiceID AndAlso x.FeeGroupID = iFeeGroupID).ToList

                If q.Count > 0 Then
                    ' Changing cbDuration raises its SelectedValueChanged handler, which moves the
                    ' appointment end once an appointment exists.
                    cbDuration.SelectedValue = q(0).Duration
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Binds the client's own vehicles, preselects the VehicleID property value and forces the only
    ''' entry when there is exactly one. It then rebuilds the new-vehicle list, which depends on the
    ''' client.
    ''' </summary>
    Private Sub BindVehicleDropDown()
        ' *** Bind cbVehicles with vehicles that belong to this client
        Dim q As List(Of cTupleLong) = m_oClientData.LoadClientVehicles(m_lClientID, CType(
                                                m_iClientLocationID, LocationID), False)
        cbVehicle.DisplayMember = "Description"
        cbVehicle.ValueMember = "ID"
        cbVehicle.DataSource = q.ToListDupe
        cbVehicle.SelectedValue = m_lVehicleID
        ' Select the 1st Vehicle if only one Vehicle for the selected client 
        If q.Count = 1 Then
            cbVehicle.SelectedIndex = 0
        End If
        BindNewVehicleDropDown()
    End Sub

    ''' <summary>
    ''' Shows the replacement-code list, filtered case-insensitively to one type. Its visibility is
    ''' what makes SaveAppointment store ReplacementCodeID.
    ''' </summary>
    Private Sub BindReplacementCodeDropDown(ByVal sReplacementType As String)
        ' Limit drop-down to the replacement type (i.e. "Replacement", "Deinstall")
        lstReplacementCode.Visible = True
        lblReplacementCode.Visible = True

        Dim q As List(Of ReplacementCodeDO) = m_oClientData.GetDataStatic.GetReplacementCodeList()
        q = (From x In q Where String.Equals(x.ReplacementType, sReplacementType, StringComparison.OrdinalIgnoreCase)).ToList

        lstReplacementCode.DisplayMember = "Description"
        lstReplacementCode.ValueMember = "ReplacementCodeID"
        lstReplacementCode.DataSource = q.ToListDupe
    End Sub

    ''' <summary>
    ''' The candidate new vehicles for a swap are the client's snapshot vehicles with no Serial,
    ''' followed by this client's vehicles from pending manifest transactions in transaction order.
    ''' For any other service the list is hidden together with its label and add button.
    ''' </summary>
    Private Sub BindNewVehicleDropDown()
        If cbService.SelectedValue <> ServiceID.Installation Then
            ' *** Bind cbNewVehicles with vehicles that don't belong to this client
            cbNewVehicle.Visible = False
            lblNewVehicle.Visible = False
            btnAddVehicle.Visible = False
        Else
            cbNewVehicle.Visible = True
            lblNewVehicle.Visible = True
            btnAddVehicle.Visible = True
            Dim engDescTuping As List(Of cTupleID) = Nothing
            ' Bind the drop down with the new Vehicle corresponding to this client, the one which we sold or installed a device to
            Dim NVehicleDR As New List(Of cTupleLong)
            Dim q As List(Of cOfflineSnapshotDR) =
                    m_oClientData.GetDataLocation(CType(m_iClientLocationID, LocationID)).GetSnapshotsForClient(m_lClientID)
            For Each dr As cOfflineSnapshotDR In q
                If String.IsNullOrEmpty(dr.Serial) Then
                    NVehicleDR.Add(New cTupleLong(dr.VehicleID,
                                                  m_oClientData.GetDataStatic().GetVehicleText(dr.VehYear,
                                                                                                 CType(dr.VehicleMakeID, VehicleMakeID),
                                                                                                 dr.Model,
                                                                                                 engDescTuping)))
                End If
            Next
            Dim manList As List(Of PlusDataTransfer.cManifestItemDR) = m_oClientData.GetManifestWork().LoadManifestIndex
            Dim drs As List(Of cManifestItemDR) = (From x In manList Where x.TransactionType = ManifestItemEnum.KA_MANIFEST_Vehicle
                                    Order By x.TransactionDT).ToList

            For Each mItem As cManifestItemDR In drs
                Dim Vehicle As cVehicle = m_oClientData.GetManifestWork().LoadTransactionObject(Of cVehicle)(mItem)
                If Not Vehicle Is Nothing AndAlso Vehicle.ClientID = m_lClientID Then
                    NVehicleDR.Add(New cTupleLong(CLng(Vehicle.VehicleID),
                                                  m_oClientData.GetDataStatic().GetVehicleText(CInt(Vehicle.VehYear),
                                                                                               CType(
                                                                                                   CInt(Vehicle.VehicleMakeID),
                                                                                                   VehicleMakeID), Vehicle.Model,
                                                                                               engDescTuping)))
                End If
            Next

            ' Bind to extra Vehicles
            cbNewVehicle.DisplayMember = "Description"
            cbNewVehicle.ValueMember = "ID"
            cbNewVehicle.DataSource = NVehicleDR.ToListDupe
            ' Select the 1st Vehicle if only one Vehicle for the selected client 
            If NVehicleDR.Count = 1 Then
                cbNewVehicle.SelectedIndex = 0
            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds the client list from the location's snapshot rows plus client transactions in the
    ''' manifest, selects the constructor's client and disables the combo. For that client it also
    ''' fills the address labels and, from the snapshot, records the fee group used by the service
    ''' and duration lookups.
    ''' </summary>
    Private Sub BindClientDropDown()
        ' Prevent btnSelectDT_Click (aka CbBays SelectedIndexChanged) from being fired
        m_bIsLoading = True
        Dim lNameSuffix As List(Of cTupleID) = m_oClientData.GetDataStatic.GetNameSuffixList()
        ' *** Bind cbClients with Clients 
        ' *** For Installed directly or through a sale
        Dim retList As List(Of cOfflineSnapshotDR) = m_oClientData.GetDataLocation(CType(m_iClientLocationID, LocationID)).LoadSnapshotsList()
        Dim clientDDItem As String
        Dim q As List(Of cTupleLong) = New List(Of cTupleLong)
        Dim lngTempID As Long = 0
        If Not (retList Is Nothing) Then
            ' Sorting by ClientID lets lngTempID skip the repeated rows a client can have, keeping
            ' only the first.
            retList = (From r In retList Order By r.ClientID).ToList
            For Each dr As cOfflineSnapshotDR In retList
                If dr.ClientID <> lngTempID Then
                    ' Each entry reads "Last Suffix, First Mid (ID) ", with the suffix and its
                    ' space supplied by GetNameSuffixWithSpace.
                    clientDDItem = dr.LastName & m_oClientData.GetDataStatic.GetNameSuffixWithSpace(dr.NameSuffixID, lNameSuffix)
                    clientDDItem = clientDDItem & ", " & dr.FirstName & " " & dr.MidName
                    clientDDItem = clientDDItem & " (" & dr.ClientID & ") "
                    q.Add(New cTupleLong(dr.ClientID, clientDDItem))
                    If m_lClientID = dr.ClientID Then
                        lblAddressLine1.Text = dr.HomeAddr1
                        ' With a second address line, the city line moves to the third label.
                        ' Otherwise it takes the second label and the third is cleared.
                        If Not String.IsNullOrEmpty(dr.HomeAddr2) Then
                            lblAddressLine2.Text = dr.HomeAddr2
                            lblAddressLine3.Text = dr.City & ", " & dr.State & "  " & dr.Zip
                        Else
                            lblAddressLine2.Text = dr.City & ", " & dr.State & "  " & dr.Zip
                            lblAddressLine3.Text = ""
                        End If
                        m_iClientFeeGroup = dr.FeeGroupID
                    End If
                    lngTempID = dr.ClientID
                End If
            Next
        End If

        'Added for List Is Empty 
        Dim manList As List(Of cManifestItemDR) = m_oClientData.GetManifestWork().LoadManifestIndex()
        Dim manListCount As List(Of cManifestItemDR) = (From x In manList Order By x.TransactionDT).ToList
        If manListCount.Count > 0 Then
            For Each mItem As cManifestItemDR In manListCount
                ' Manifest clients fill the address labels but do not set m_iClientFeeGroup.
                If mItem.TransactionType = ManifestItemEnum.KA_MANIFEST_Client Then
                    Dim oClient As cClient = m_oClientData.GetManifestWork().LoadTransactionObject(Of cClient)(mItem)
                    If Not oClient Is Nothing Then
                        clientDDItem = oClient.LastName & m_oClientData.GetDataStatic.GetNameSuffixWithSpace(CInt(oClient.NameSuffixID), lNameSuffix)
                        clientDDItem = clientDDItem & ", " & oClient.FirstName & " " & oClient.MidName
                        clientDDItem &= " (" & oClient.ClientID & ") "
                        q.Add(New cTupleLong(CLng(oClient.ClientID), clientDDItem))
                        If m_lClientID = oClient.ClientID Then
                            lblAddressLine1.Text = oClient.HomeAddr1
                            If Not String.IsNullOrWhiteSpace(oClient.HomeAddr2) Then
                                lblAddressLine2.Text = oClient.HomeAddr2
                                lblAddressLine3.Text = oClient.City & ", " & oClient.State & "  " & oClient.Zip
                            Else
                                lblAddressLine2.Text = oClient.City & ", " & oClient.State & "  " & oClient.Zip
                                lblAddressLine3.Text = ""
                            End If
                        End If
                    End If
                End If
            Next
        End If
        'END For List Is Empty
        q = (From x In q Order By x.Description).ToList()
        cbClient.DisplayMember = "Description"
        cbClient.ValueMember = "ID"
        cbClient.DataSource = q.ToListDupe()
        cbClient.SelectedValue = m_lClientID
        ' The combo is disabled so the client cannot be changed here. m_bIsLoading is cleared only
        ' after binding, so the change handler stays silent throughout.
        cbClient.Enabled = False
        m_bIsLoading = False
    End Sub

    ''' <summary>
    ''' The order matters: BindClientDropDown sets m_iClientFeeGroup for the service and duration
    ''' steps, and the duration list must exist before SetDuration selects a value in it.
    ''' </summary>
    Private Sub PopulateAdd()
        BindBayListings()
        BindClientDropDown()
        BindVehicleDropDown()
        BindDurationDropDown()

        BindServiceDropDown(m_iClientFeeGroup)

        SetDuration(m_iClientFeeGroup)
    End Sub

    ''' <summary>
    ''' Returns an empty string, which Load puts into lblDateWarnings.
    ''' </summary>
    Private Function Get_DateWarnings() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Keeps the calendar block of the appointment being edited in step with m_oAppointment. An
    ''' existing block whose Tag equals m_iAppointmentID is updated, otherwise a new tagged block is
    ''' added. Nothing changes when no service row is selected, since the block's text is the
    ''' service description.
    ''' </summary>
    Private Sub AddCurrentAppointment()
        If Not m_oAppointment Is Nothing Then
            Dim apt As ComponentGo.Calendars.Appointment = Nothing
            For Each appt As ComponentGo.Calendars.Appointment In dcSelTime.Appointments
                If appt.Tag = m_iAppointmentID Then
                    apt = appt
                    Exit For
                End If
            Next

            Dim dr As cFeeListLocClientDR = DirectCast(cbService.SelectedItem, cFeeListLocClientDR)
            If Not dr Is Nothing Then
                Dim iResource As Integer
                ' Maps the bay ID to its column index, and iResource keeps 0 when no bay matches.
                For Each oTuple As cTupleID2 In m_arBays
                    If oTuple.ID = m_oAppointment.BayID Then
                        iResource = oTuple.ID2
                        Exit For
                    End If
                Next

                If apt Is Nothing Then
                    apt = New ComponentGo.Calendars.Appointment
                    apt.Text = dr.Description

                    apt.Start = m_oAppointment.BeginDT
                    apt.End = CDate(m_oAppointment.EndDT)
                    apt.ResourceIndex = iResource
                    apt.Tag = m_oAppointment.AppointmentID
                    dcSelTime.Appointments.Add(apt)
                Else
                    apt.Text = dr.Description

                    apt.Start = m_oAppointment.BeginDT
                    apt.End = CDate(m_oAppointment.EndDT)
                    apt.ResourceIndex = iResource
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' This is called on a calendar click, from Load and from the test hook, with a column index.
    ''' The first call creates m_oAppointment after checking that the column exists, and closes the
    ''' form if it does not. Later calls only move the begin, end and bay. It then redraws the
    ''' block, clears the calendar selection and returns to the details panel with a label naming
    ''' the time, day and bay.
    ''' </summary>
    Private Sub SetApptTime(ByVal ApptDT As DateTime, ByVal BayIndex As Short)
        Dim oSettings As cSettingsGeneral = m_oClientData.SettingsGeneral
        If m_oAppointment Is Nothing Then
            ' Capture data from the 1st sets of selection 
            'See If there are Bays 
            If (dcSelTime.Resources.Count <= 0) Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentUnableFindBayAppointment), MsgBoxStyle.OkOnly, Nothing)
                Close()
                Return
            ElseIf dcSelTime.Resources.Count <= BayIndex Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentInvalidBay), MsgBoxStyle.OkOnly, Nothing)
                Close()
                Return
            Else
                m_oAppointment = cPlusBusiBase.Create(Of cAppointment)(m_oClientData.GetJurInfo, Nothing)
                With m_oAppointment
                    .BeginDT = ApptDT
                    ' The end is the begin plus 15 minutes per duration unit, so 2 units booked at
                    ' 9:00 end at 9:30.
                    .EndDT = ApptDT.AddMinutes(15 * cbDuration.SelectedValue)
                    ' The resource Tag holds the bay ID set in SetupBays.
                    .BayID = CInt(dcSelTime.Resources(BayIndex).Tag)
                    .NewVehicleID = cbNewVehicle.SelectedValue
                    .ServiceID = CInt(cbService.SelectedValue)
                    .VehicleID = CType(cbVehicle.SelectedValue, Long?)
                    .Note = txtNote.Text
                    .LocationID = CInt(oSettings.LocationID)
                    ' A null-valued ID takes the next number from the general settings and keeps
                    ' it in m_iAppointmentID, so later calls reuse it.
                    If cNull.IsNullVal(m_iAppointmentID) Then
                        .AppointmentID = oSettings.SaveNextAppointmentID()
                        m_iAppointmentID = .AppointmentID
                    Else
                        .AppointmentID = m_iAppointmentID
                    End If
                End With
            End If
        Else
            With m_oAppointment
                .BeginDT = ApptDT
                .EndDT = ApptDT.AddMinutes(15 * cbDuration.SelectedValue)
                .BayID = CInt(dcSelTime.Resources(BayIndex).Tag)
            End With
        End If
        AddCurrentAppointment()

        ' Setting both ends to MinValue clears the highlighted selection.
        dcSelTime.SelectedDateBegin = Date.MinValue
        dcSelTime.SelectedDateEnd = Date.MinValue
        pnlApptMain.Visible = True
        pnlApptSelTime.Visible = False
        dcSelTime.Visible = False
        ' The AUS and EU configuration modes put the day before the month in the label, and all
        ' other modes put the month first.
        If m_oClientData.m_oAppConfig.isConfigModeAUSTest OrElse m_oClientData.m_oAppConfig.isConfigModeAUSProd OrElse
            m_oClientData.m_oAppConfig.isConfigModeEUTest OrElse m_oClientData.m_oAppConfig.isConfigModeEUProd Then
            lblSelectedDTBay.Text = ApptDT.ToShortTimeString & " on " & ApptDT.ToString("dddd, dd MMMM, yyyy") & " in " &
                                    GetBayName(CInt(dcSelTime.Resources(BayIndex).Tag))
        Else
            lblSelectedDTBay.Text = ApptDT.ToShortTimeString & " on " & ApptDT.ToString("dddd, MMMM dd, yyyy") & " in " &
                                    GetBayName(CInt(dcSelTime.Resources(BayIndex).Tag))
        End If
    End Sub

    ''' <summary>
    ''' Looks up the fee row for a service within a fee group, where a group of 0 or less uses the
    ''' group of the first schedulable row. When the list is empty or the service is missing, it
    ''' returns a blank new row, never Nothing, so callers can read it directly.
    ''' </summary>
    Private Function GetFeeInfo(ByVal iServiceID As Integer, ByVal iFeeGroupID As Integer) As cFeeListLocClientDR
        Dim ret As cFeeListLocClientDR = Nothing
        Dim q As List(Of cFeeListLocClientDR) = m_oClientData.GetDataStatic.GetFeeList(CType(m_iClientLocationID, LocationID))

        If q.Count > 0 Then
            q = (From x In q Where x.Schedulable).ToList
            If iFeeGroupID <= 0 Then
                iFeeGroupID = q(0).FeeGroupID
            End If
            q = (From x In q Where x.FeeGroupID = iFeeGroupID).ToList
            ret = q.FirstOrDefault(Function(x) x.ServiceID = iServiceID)
        End If
        If ret Is Nothing Then
            ret = New cFeeListLocClientDR
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Returns the bay's name from its first normal-hours row, or "" for an unknown bay.
    ''' </summary>
    Private Function GetBayName(ByVal iBayID As Integer) As String
        Dim sReturn As String
        Dim q As List(Of cBayNormalHourDR) = m_oClientData.GetDataStatic().GetBayNormalHourList(m_oClientData.GetLocationIDCur())
        q = (From x In q Where x.BayID = iBayID).ToList()
        If q.Count > 0 Then
            sReturn = q(0).Description
        Else
            sReturn = ""
        End If
        Return sReturn
    End Function

    ''' <summary>
    ''' Rebuilds the whole calendar for the date picked in mcSelectDate, and is called by Load and
    ''' on every date change. Both collections are cleared first, so nothing from the previous date
    ''' remains.
    ''' </summary>
    Private Sub SetupScheduleControl()
        If (m_fMainForm.m_oClientData.m_oAppConfig.ConfigMode.ToUpperInvariant() = ConfigMode.AUSTest.ToString().ToUpperInvariant()) OrElse
            (m_fMainForm.m_oClientData.m_oAppConfig.ConfigMode.ToUpperInvariant() = ConfigMode.AUSProd.ToString().ToUpperInvariant()) OrElse
            (m_fMainForm.m_oClientData.m_oAppConfig.ConfigMode.ToUpperInvariant() = ConfigMode.EUProd.ToString().ToUpperInvariant()) OrElse
            (m_fMainForm.m_oClientData.m_oAppConfig.ConfigMode.ToUpperInvariant() = ConfigMode.EUTest.ToString().ToUpperInvariant()) Then
            lblCurrentdate.Text = mcSelectDate.SelectionStart.Date.ToString("dd MMMM, yyyy")
        Else
            lblCurrentdate.Text = mcSelectDate.SelectionStart.Date.ToString("MMMM dd, yyyy")
        End If

        lblDay.Text = mcSelectDate.SelectionStart.Date.ToString("dddd")

        dcSelTime.FirstDate = mcSelectDate.SelectionStart
        dcSelTime.DefaultIcons = DefaultAppointmentIcons.None
        dcSelTime.DragMode = AppointmentDragMode.None
        dcSelTime.Resources.Clear()
        dcSelTime.Appointments.Clear()
        With dcSelTime
            ' *** disable drag and drop and delete functionality
            .BehaviorsOptions = .BehaviorsOptions Or BehaviorOptions.DisableEditInThePlace
            .BehaviorsOptions = .BehaviorsOptions And Not BehaviorOptions.AllowMoveAppointment
            .BehaviorsOptions = .BehaviorsOptions And Not BehaviorOptions.SynchronizeAppointments

            .AvailableResolutions = HoursResolutions.Hours1
            .AllDayVisible = False
            .DateLabelFormat = ""
            .ShowShadows = False

            ' The work hours span the whole day because SetupBays draws the closed periods as
            ' blocks instead of leaving them to the control.
            .WorkHourBegin = New TimeSpan(0, 0, 0)
            .WorkHourEnd = New TimeSpan(24, 0, 0)
            .BehaviorsOptions = .BehaviorsOptions Or BehaviorOptions.SynchronizeTimeSelection

            ' SetupBays must come first, since it fills m_arBays and the columns the later steps
            ' index. Closings run before bookings, so their trimming touches only closed blocks.
            ' The current appointment goes last, so it can reuse a booking's block.
            SetupBays()
            AddSpecialClosings()
            BindAppointments()
            AddCurrentAppointment()
            dcSelTime.Focus()
        End With
    End Sub

#End Region
#Region "Event Handlers"

    Private Sub fAppointment_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        ' KeyPreview is set in Load, so in debug builds an uppercase Q typed anywhere on the form
        ' reaches this handler; the test hook runs only with the DeviceDebugMode setting on.
#If DEBUG Then
        If e.KeyChar = "Q"c AndAlso m_oClientData.IsConfigDeviceDebugMode() Then
            HandleRanorexSetAppt()
        End If
#End If
    End Sub

    ''' <summary>
    ''' Places the form below the main toolbar and above the status strip, then builds the calendar
    ''' and the lists. An edited appointment restores its values and its block. A new one gets the
    ''' first free slot from now, unless it was opened from an invoice, in which case the time
    ''' picker opens.
    ''' </summary>
    Private Sub fAppointment_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Top = m_fMainForm.tsMain.Bottom + m_fMainForm.tsMain.Height - 1
        Me.Left = 2
        Me.Height = m_fMainForm.StatusStrip1.Top - Me.Top + 15
        Me.Width = m_fMainForm.Width - 25

        KeyPreview = True
        Dim bGotoApptDate As Boolean = False
        If Not (m_oAppointment Is Nothing) Then
            ' bGotoApptDate marks that the picker should open when no time has been chosen yet.
            mcSelectDate.SelectionStart = m_oAppointment.BeginDT.Date
        Else
            mcSelectDate.SelectionStart = m_dDefaultDate.Date
            bGotoApptDate = True
        End If

        ' This runs before PopulateAdd, so the calendar is drawn while m_iClientFeeGroup is still
        ' 0.
        SetupScheduleControl()

        lblSelectedDTBay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_AppointmentNoDate)

        PopulateAdd()

        dcSelTime.Visible = False
        pnlApptSelTime.Visible = False

        btnCancel.Visible = True

        ' SetupScheduleControl filled m_arBays, so an empty list means the location has no bay
        ' hours.
        If m_arBays.Count <= 0 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentSelectedLocationHasNoBays), MsgBoxStyle.OkOnly, Nothing)
            Me.Close()

        Else
            lblDateWarnings.Text = Get_DateWarnings()

            If Not m_oAppointment Is Nothing Then  ' editing Current Appointment
                cbService.SelectedValue = m_oAppointment.ServiceID
                cbVehicle.SelectedValue = m_oAppointment.VehicleID
                cbNewVehicle.SelectedValue = m_oAppointment.NewVehicleID
                m_lVehicleID = CLng(m_oAppointment.VehicleID)
                m_iAppointmentID = m_oAppointment.AppointmentID
                txtNote.Text = m_oAppointment.Note
                Dim bayID As Integer = 0
                ' Converts the stored bay ID into its column index for SetApptTime, leaving 0 when
                ' no bay matches.
                For Each bayTuple As cTupleID2 In m_arBays
                    If bayTuple.ID = m_oAppointment.BayID Then
                        bayID = bayTuple.ID2
                        Exit For
                    End If
                Next
                SetApptTime(m_oAppointment.BeginDT, CShort(bayID))
            Else
                m_iAppointmentID = -1
                If m_iCurrentServiceID > 0 Then
                    Select Case m_iCurrentServiceID
                        ' Only these service IDs are preselected, and any other value leaves the
                        ' default service selected.
                        Case 3, 4, 16, 18
                            cbService.SelectedValue = m_iCurrentServiceID
                    End Select
                End If
            End If

            ' An HMU client books without a vehicle choice.
            If m_iClientTypeId = PlusDomain.ClientTypeID.HMU Then
                cbVehicle.Visible = False
                lblVehicle.Visible = False
            End If

            If Not m_bFromInvoice AndAlso m_oAppointment Is Nothing Then
                'Pick 1st Available Bay/Time
                Dim currentBayIndex As Integer = 0
                ' Rounding down to 15 minutes turns 10:37 into 10:30.
                Dim dt As Date = CDate(RoundDateDownToInterval(Date.Now, TimeSpan.FromMinutes(15)))
                Dim bFound As Boolean = False
                ' Search for a starting slot. Each pass checks the bays in m_arBays order at time
                ' dt, and the first bay with no booking starting at or running over dt wins. A
                ' booking that begins at dt or is still running then blocks a slot, so a
                ' 10:00–11:00 booking blocks 10:15. If
                ' every bay has a booking at dt, the search moves 15 minutes later and scans
                ' again.
                Do
                    For Each bayTuple As cTupleID2 In m_arBays
                        currentBayIndex = bayTuple.ID2
                        ' For example, with bay A booked 10:00–11:00 and bay B booked 10:30–10:45,
                        ' both are blocked at 10:30. At 10:45 bay B is free, because its EndDT is
                        ' not later than dt, so bay B is chosen. With no filtered list, the first
                        ' bay wins at once.
                        If Not (m_filteredApptList Is Nothing) AndAlso
                             m_filteredApptList.Any(Function(a) (a.BeginDT = dt OrElse (a.BeginDT < dt AndAlso a.EndDT > dt)) AndAlso
                                                              (a.BayID = bayTuple.ID)) Then
                            bFound = True
                        Else
                            bFound = False
                            Exit For
                        End If
                    Next
                    If bFound Then
                        dt = dt.AddMinutes(15)
                    End If
                Loop While bFound

                ' This runs only for a new appointment, so an edited appointment keeps the time
                ' and bay that SetApptTime set above.
                SetApptTime(dt, CShort(currentBayIndex)) 'current date/time, rounded to nearest 15 minutes - date/time should be open in the filtered list
                btnSelectDT.Enabled = False
            Else
                ' After an edit, SetApptTime has already replaced the no-date text, so the picker
                ' opens only when no time has been set.
                If lblSelectedDTBay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_AppointmentNoDate) Then
                    bGotoApptDate = True
                End If

                If bGotoApptDate Then
                    btnSelectDT_Click(Nothing, Nothing)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Truncates to a whole number of intervals counted from the tick origin, so 10:37:20 with 15
    ''' minutes becomes 10:30:00. The integer division already floors the value, so Math.Floor
    ''' leaves it unchanged. No return type is declared, so the result is an Object that the caller
    ''' converts with CDate.
    ''' </summary>
    Private Function RoundDateDownToInterval(ByVal dt As DateTime, ByVal interval As TimeSpan)
        Return New DateTime(Convert.ToInt64(Math.Floor(dt.Ticks \ interval.Ticks) * interval.Ticks))
    End Function

    ''' <summary>
    ''' Sets the form's captions from the language resources.
    ''' </summary>
    Private Sub SetupDisplay()
        Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentText)
        lblClient.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentCbClient)
        lblVehicle.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentCbVehicle)
        lblAppointmentDT.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentAppointmentScheduledFor)
        btnSelectDT.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_AppointmentSelectDateTimeButton)
        lblService.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentCbService)
        lblDuration.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientDurationLabel)
        lblNewVehicle.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentCbNewVehicle)
        lblNote.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentNote)
        btnSave.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_DlgBtnSave)
        btnCancel.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_DlgBtnCancel)
        btnAddVehicle.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_AppointmentAddNewVehicle)
        lblDateWarnings.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientHasInvalidPreviousServiceDate)
    End Sub

    ''' <summary>
    ''' Cancel hides the form instead of closing it, and m_bIsValid stays False, so Appointment
    ''' returns Nothing. From an invoice or received mail one press is enough. Otherwise the first
    ''' two presses only warn, the third hides the form, and the count is never reset.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If m_bFromInvoice Or m_bFromReceiveMail Then
            Me.Hide()
        Else
            m_iCancelCount += CShort(1)
            If m_iCancelCount >= 3 Then
                Me.Hide()
            Else
                Select Case m_iCancelCount
                    Case 1
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentSaveWarning), MsgBoxStyle.Exclamation, Nothing)
                    Case 2
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientNotBeingScheduled), MsgBoxStyle.Exclamation, Nothing)

                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the vehicle editor modally for this client and disposes of it afterwards. It then
    ''' rebuilds the new-vehicle list so a vehicle added in the editor can be chosen.
    ''' </summary>
    Private Sub butAddVehicle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnAddVehicle.Click

        Using frmVehicle As New fVehicleEdit(m_fMainForm, m_oClientData, m_lClientID, m_oClientData.GetLocationIDCur(), False, m_fServiceForm)
            frmVehicle.ShowDialog(Me)
        End Using

        BindNewVehicleDropDown()

    End Sub

    ''' <summary>
    ''' Keeps the end time and the calendar block in step with a new duration once an appointment
    ''' exists. For example, 3 units move the end to 45 minutes after the begin.
    ''' </summary>
    Private Sub cbDuration_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbDuration.SelectedValueChanged
        If Not m_oAppointment Is Nothing Then
            m_oAppointment.EndDT = m_oAppointment.BeginDT.AddMinutes(15 * cbDuration.SelectedValue)
            AddCurrentAppointment()
        End If
    End Sub

    ''' <summary>
    ''' Switches to the time-picker panel, and Load also calls it directly with Nothing arguments.
    ''' </summary>
    Private Sub btnSelectDT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDT.Click
        pnlApptMain.Visible = False
        pnlApptSelTime.Visible = True
        pnlApptSelTime.Top = pnlApptMain.Top
        dcSelTime.Visible = True
        dcSelTime.Focus()
    End Sub

    ''' <summary>
    ''' Changes are ignored while BindClientDropDown rebinds the list.
    ''' </summary>
    Private Sub cbClient_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbClient.SelectedValueChanged
        If Not m_bIsLoading Then
            m_lClientID = CLng(cbClient.SelectedValue)
            BindVehicleDropDown()
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        SaveAppointment()
    End Sub

    ''' <summary>
    ''' Hides every optional control, then shows only those the chosen service needs. The
    ''' replacement-code list appears only for the AKR2R jurisdiction. The default duration is
    ''' applied last, whatever the service.
    ''' </summary>
    Private Sub cbService_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbService.SelectedValueChanged
        ' Hide controls
        cbNewVehicle.Visible = False
        lblNewVehicle.Visible = False
        btnAddVehicle.Visible = False
        lstReplacementCode.Visible = False
        lblReplacementCode.Visible = False

        ' Show relevant controls (for certain services)
        Select Case cbService.SelectedValue
            Case ServiceID.Installation
                BindNewVehicleDropDown()
            Case ServiceID.ReplacementModule
                lblReplacementCode.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentReplacementReason)
                If m_oClientData.GetJurisdictionID = JurisdictionID.AKR2R Then
                    BindReplacementCodeDropDown("Replacement")
                End If
            Case ServiceID.Deinstall
                lblReplacementCode.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ciISP2_ClientAppointmentDeinstallReason)
                If m_oClientData.GetJurisdictionID = JurisdictionID.AKR2R Then
                    BindReplacementCodeDropDown("Deinstall")
                End If
        End Select

        SetDuration(m_iClientFeeGroup)
    End Sub

    Private Sub dcSelTime_DateTimeClick(ByVal sender As Object,
                                        ByVal e As DateTimeClickEventArgs) Handles dcSelTime.DateTimeClick
        ' A click with a negative resource index does not map to a bay column and is ignored.
        If e.ResourceIndex >= 0 Then
            SetApptTime(e.DateTime, CShort(e.ResourceIndex))
        End If
    End Sub

    Private Sub dcSelTime_Editing(ByVal sender As Object,
                                      ByVal e As EditAppointmentEventArgs) Handles dcSelTime.Editing

        ' Cancelling blocks in-place editing of any calendar block.
        e.Cancel = True
    End Sub

    Private Sub mcSelectDate_DateChanged(ByVal sender As Object,
                                         ByVal e As DateRangeEventArgs) Handles mcSelectDate.DateChanged

        SetupScheduleControl()
    End Sub

#End Region
#Region "New"

    ''' <summary>
    ''' Both form fields are ReadOnly, so they can be assigned only here. m_fServiceForm may be
    ''' Nothing, which SaveAppointment treats as having no time check.
    ''' </summary>
    Public Sub New(ByVal fMainForm As fMain,
                   ByVal oClientData As IClientData,
                   ByVal oServiceForm As fServiceR,
                   ByVal iClientID As Long,
                   ByVal iClientLocationID As LocationID,
                   ByVal instStatus As InstallStatusID)
        MyBase.New()

        m_fMainForm = fMainForm
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        m_fServiceForm = oServiceForm
        m_oClientData = oClientData
        m_lClientID = iClientID
        m_iClientLocationID = CInt(iClientLocationID)
        InstallStatus = instStatus
    End Sub

    Public Sub New(ByVal fMainForm As fMain,
                   ByVal oClientData As IClientData,
                   ByVal oServiceForm As fServiceR,
                   ByVal iClientID As Long,
                   ByVal iClientLocationID As LocationID)
        ' This constructor suits callers that have no installed status. With NA,
        ' ValidateServiceType treats the client as not installed and the instant-deinstall check
        ' is skipped.
        Me.New(fMainForm, oClientData, oServiceForm, iClientID, iClientLocationID, InstallStatusID.NA)
    End Sub
#End Region

End Class
