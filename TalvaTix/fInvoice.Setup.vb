' Builds the invoice form's business object and its supporting lists, and handles row removal in
' the detail and adjustment grids. SetupInvoice settles the vehicle snapshot, monitoring intervals
' and direct-pay status, then filters the fee, payment, adjustment and service-fee lists. It then
' loads the invoice from the web service when online, or builds it from the snapshot.
' Service-specific date rules follow, and default detail lines come from GetInvoiceDetailDefaults,
' which calls AddAdministrationFee to grow the shared m_colServiceFeeXref before matching entries
' against m_colFeeList. Both lists must therefore be filled before detail defaults are requested.
Imports PlusCommon
Imports PlusCommon.cNull
Imports PlusCommon.Extensions
Imports PlusBusi
Imports PlusBusi.Common
Imports PlusBusi.Interfaces
Imports PlusBusiCommon
Imports PlusClientData
Imports ServiceStack.Text
Imports PlusDomain
Imports PlusDataTransfer
Imports PlusDevice
Imports PlusDevice.Extensions
Imports PlusResource


Partial Public Class fInvoice
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole setup in a fixed order: the snapshot's fee group must be final before the fee
    ''' list is filtered, and the fee and service-fee lists must exist before detail defaults are
    ''' generated. Messages for missing data are only warnings, so setup always continues to the
    ''' end.
    ''' </summary>
    Private Sub SetupInvoice()
        Dim oDataLocation As cDataLocation = m_oClientData.GetDataLocation(m_iClientLocationID, 0)

        ' Get Vehicle Info
        m_oVehicleSnapshot = oDataLocation.GetSnapshotForVehicle(m_lVehicleID, m_sSerialNumber)
        ' When the location has no valid snapshot for this vehicle and serial, the manifest
        ' supplies one. The client's first offline snapshot then fills in the fee group and the
        ' card status.
        If m_oVehicleSnapshot Is Nothing OrElse Not m_oVehicleSnapshot.isValid() Then
            m_oVehicleSnapshot = m_oClientData.GetVehicleSnapshotFromManifest(m_lVehicleID)

            Dim oClientSnapshot As cOfflineSnapshotDR = oDataLocation.GetSnapshotsForClient(m_iClientID).FirstOrDefault()
            ' The client snapshot's fee group is copied only when the manifest snapshot has none
            ' (zero), so an existing group is kept.
            If m_oVehicleSnapshot.FeeGroupID = 0 AndAlso oClientSnapshot IsNot Nothing AndAlso oClientSnapshot.isValid Then
                m_oVehicleSnapshot.FeeGroupID = oClientSnapshot.FeeGroupID
            End If
            If oClientSnapshot IsNot Nothing AndAlso oClientSnapshot.isValid Then
                m_bClientHasActiveCard = oClientSnapshot.ClientHasActiveCard()
            End If
            ' A ClientID of zero means no client could be resolved; the user is told, but setup
            ' goes on with that snapshot.
            If m_oVehicleSnapshot.ClientID = 0 Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.UnableToLoadClient))
            End If
        End If
        'Set up the application in the invoice's busiobj

        If m_oClientData.IsOnline Then
            ' Online, the client's interval comes from the web service; a zero or negative answer
            ' falls back to the location's default monitoring days.
            m_MonitoringIntvl = m_oClientData.LSWebService.QS_GetlientMonitoringIntvl(m_oClientData.DataWebSession,
                                                                                      m_iClientID,
                                                                                      CType(m_oClientData.GetJurisdictionID(), Integer))
            If m_MonitoringIntvl <= 0 Then
                m_MonitoringIntvl = m_oClientData.LSWebService.GetLocationDefaultMonitoringDays(m_oClientData.DataWebSession,
                                                                                                m_oClientData.GetLocationIDCur(),
                                                                                                m_oClientData.GetJurisdictionID(),
                                                                                                m_oClientData.LoginDR.WebUserID)
            End If
            m_iLocationMonitoringIntvl = m_oClientData.LSWebService.GetLocationMonitorInterval(m_oClientData.GetJurisdictionID(),
                                                                           m_oClientData.GetLocationIDCur(),
                                                                           m_oClientData.LoginDR.WebUserID)
        Else
            ' Offline, the snapshot interval is used, then the location's MonitorInterval, then 0
            ' if the location row is missing; for example, MonIntvl 0 with a location interval of
            ' 30 gives 30.
            m_MonitoringIntvl = m_oVehicleSnapshot.MonIntvl
            If m_MonitoringIntvl <= 0 Then
                m_MonitoringIntvl = If(m_oClientData.GetLocationDR(m_iClientLocationID)?.MonitorInterval, 0)
            End If
            m_iLocationMonitoringIntvl = If(m_oClientData.GetLocationDR(m_iClientLocationID)?.MonitorInterval, 0)
        End If
        ' Online, this result replaces any card flag taken from the client snapshot above.
        If m_oClientData.IsOnline Then
            m_bClientHasActiveCard = m_oClientData.LSWebService.CheckForInvoiceDirectPay(m_oClientData.DataWebSession,
                                   m_iClientID,
                                   m_oClientData.GetJurisdictionID(),
                                   m_oClientData.LoginDR.WebUserID)
        End If

        ' The monitoring interval box is shown only for clients with an active card.
        If m_bClientHasActiveCard Then
            txtMonInt.Visible = True
            lblClientMonitorInterval.Visible = True
            txtMonInt.Text = m_MonitoringIntvl
        End If
        ' A new empty row is used when the location is unknown, so later reads of
        ' DefaultFeeGroupID, ChargeBackDays and DisallowServicePayments get default values instead
        ' of failing on Nothing.
        Dim dr As cLocationDR = m_oClientData.GetLocationDR(m_iClientLocationID)
        If dr Is Nothing Then
            dr = New cLocationDR()
        End If

        'Don't want to override an existing fee group - for example, a customer may show up at a station
        'that is not their home station, on a different fee group
        If m_oVehicleSnapshot.FeeGroupID = 0 Then
            m_oVehicleSnapshot.FeeGroupID = dr.DefaultFeeGroupID
        End If

        'Get the fee list for the app/vehicle
        m_colFeeList = m_oClientData.GetDataStatic().GetFeeList(m_iClientLocationID).Where(Function(x)
                                                                                               ' Only fees in the snapshot's fee group are kept, so
                                                                                               ' the fee group must already be settled above; the
                                                                                               ' result is sorted by description for display.
                                                                                               Return x.FeeGroupID = m_oVehicleSnapshot.FeeGroupID
                                                                                           End Function) _
                                                                        .OrderBy(Function(x) x.Description).ToList()

        m_colPaymentTypeList = m_oClientData.GetDataStatic().GetPaymentTypeList()

        ' With TaldeTo allowed, the card types in PaymentTypesCreditCard are taken off the
        ' selectable list. Otherwise only the TaldeTo type is taken off. In both cases the TaldeTo
        ' type is kept in m_oTaldeToPayment.
        If (m_bAllowTaldeToPayment) Then
            'taldeTo integration associates payments with client id rather than invoiceID
            Dim colPaymentTypes As New List(Of cPaymentTypeListDR)

            For Each drPaymentType As cPaymentTypeListDR In m_colPaymentTypeList
                If Not (PlusData.PaymentTypesCreditCard.Contains(drPaymentType.PaymentTypeID)) Then
                    colPaymentTypes.Add(drPaymentType)
                End If
                If (drPaymentType.Description = "TaldeTo Credit Card") Then
                    m_oTaldeToPayment = drPaymentType
                End If
            Next
            ' The filtered list replaces the full one; if no entry has that description,
            ' m_oTaldeToPayment keeps whatever it held before.
            m_colPaymentTypeList = colPaymentTypes
        Else
            Dim colPaymentTypes As New List(Of cPaymentTypeListDR)

            For Each drPaymentType As cPaymentTypeListDR In m_colPaymentTypeList
                If (drPaymentType.Description <> "TaldeTo Credit Card") Then
                    colPaymentTypes.Add(drPaymentType)
                Else
                    m_oTaldeToPayment = drPaymentType
                End If
            Next
            m_colPaymentTypeList = colPaymentTypes
        End If

        ' An empty payment type list only produces a warning; the form still opens.
        If m_colPaymentTypeList.Count() <= 0 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.NoDataLoaded) & m_oClientData.LangResource.GetTextC(ResTextClient.PaymentTypes))
        End If

        'get adjustment types
        m_colAdjustmentTypeList = m_oClientData.GetDataStatic().GetAdjustmentTypeList()
        If m_colAdjustmentTypeList.Count() <= 0 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.NoDataLoaded) & m_oClientData.LangResource.GetTextC(ResTextClient.adjustmentTypes))
        End If

        'Get a list of ServiceFee for this Location
        m_colServiceFeeXref = m_oClientData.GetDataStatic().GetServiceFeeList(m_iClientLocationID).Where(Function(x) x.ServiceID = ServiceID).ToList()
        ' With no cross reference for this service, a self-reference (ServiceID to ServiceID) is
        ' added so that the service's own fee is still looked up when detail defaults are built.
        If m_colServiceFeeXref.Count = 0 Then
            m_colServiceFeeXref.Add(New cServiceFeeListLocationDR(ServiceID, ServiceID, False))
        End If


        'Setup the invoice
        If String.IsNullOrEmpty(m_oVehicleSnapshot.MonIntvlUnit) Then
            ' "d" is the DateAdd interval code for days, used by both next-monitor-date
            ' calculations below.
            m_oVehicleSnapshot.MonIntvlUnit = "d"
        End If
        ' A zero interval falls back to m_DefaultMonIntvl, so the next monitor date is never
        ' computed with a zero interval.
        If m_oVehicleSnapshot.MonIntvl = 0 Then
            m_oVehicleSnapshot.MonIntvl = m_DefaultMonIntvl
        End If

        ' Cleared so that a skipped or failed online load leads to the local build below.
        m_oBusi = Nothing

        If m_oClientData.IsOnline Then
            Try
                ' Any exception during the online load switches the client offline and leaves
                ' m_oBusi as Nothing, so the invoice is built locally instead.
                Dim sResponse As String = m_oClientData.LSWebService.IID_LoadInvoice(m_oClientData.DataWebSession, 0, m_iAppointmentID, m_iClientLocationID, m_oVehicleSnapshot.VehicleID, m_iServiceID, m_oVehicleSnapshot.ClientID, m_oClientData.GetJurisdictionID())
                m_oBusi = cBusiObjBase.FromSerialJur(Of cInvoice)(sResponse, m_oClientData.GetJurInfo())
                m_oBusi.BeginPaidToDT = m_oVehicleSnapshot.PaidToDT
            Catch
                m_oClientData.SetOnlineStateOff()
            End Try
        End If


        '200708 - Comments shouldn't follow applications around, only payments should. built a flag for which payments
        'we want to carry payments over
        If m_oBusi Is Nothing Then
            ' Local build: the invoice takes its amounts, flags and dates from the snapshot.
            ' NextMonitorDate is the default date plus the interval in its unit; with unit "d" and
            ' MonIntvl 30, it lands 30 days after the default date.
            m_oBusi = cPlusBusiBase.Create(Of cInvoice)(m_oClientData.GetJurInfo(), Nothing)
            m_oBusi.InvoiceDate = m_dDefaultDate
            m_oBusi.ClientID = m_oVehicleSnapshot.ClientID
            m_oBusi.VehicleID = m_oVehicleSnapshot.VehicleID
            m_oBusi.TaxRates = m_oClientData.GetDataStatic().GetInvoiceTaxList(m_iClientLocationID)
            m_oBusi.PrevBal = m_oVehicleSnapshot.PrevBal

            m_oBusi.MonitorDiscount = m_oVehicleSnapshot.MonitorDiscount
            m_oBusi.ProtPlan = m_oVehicleSnapshot.ProtPlan
            m_oBusi.NextMonitorDate = DateAdd(m_oVehicleSnapshot.MonIntvlUnit, CType(m_oVehicleSnapshot.MonIntvl, Double), CObj(m_dDefaultDate))

            m_oBusi.ProgramTypeID = m_oVehicleSnapshot.ProgramTypeID
            m_oBusi.Indigent = m_oVehicleSnapshot.Indigent


            'If there's no paid to date check it
            If IsNullVal(m_oVehicleSnapshot.PaidToDT) Or ServiceID = ServiceID.NewVehicleSetup Then
                m_oVehicleSnapshot.PaidToDT = m_dDefaultDate
                m_oVehicleSnapshot.NextServiceDate = m_dDefaultDate
            End If
            m_oBusi.BeginPaidToDT = m_oVehicleSnapshot.PaidToDT

            'If the client says they are Indian, place them on Indigent pricing
            m_oBusi.Indian = Not System.String.IsNullOrEmpty(m_oVehicleSnapshot.IndianNum)


            m_oBusi.LocationID = m_iClientLocationID
            m_oBusi.PaidToDT = m_oVehicleSnapshot.PaidToDT
        End If

        '2/11/16 -- Added to disregard the PaidToDT from Mail Invoices
        'First Time Install from mail order device should keep the monitoring dates coming from the server
        If ServiceID = Global.PlusDomain.ServiceID.FirstTimeInstall Then
            ' Mail installs discard the server's paid-to date and start both invoice dates at the
            ' default date.
            If m_fServiceForm.IsMailInstall Then
                m_oVehicleSnapshot.PaidToDT = m_dDefaultDate
                m_oVehicleSnapshot.NextServiceDate = m_dDefaultDate

                m_oBusi.BeginPaidToDT = m_dDefaultDate
                m_oBusi.PaidToDT = m_dDefaultDate
            End If
        End If

        If ServiceID = ServiceID.NewVehicleSetup Then
            m_oBusi.BeginPaidToDT = m_dDefaultDate
        End If

        ' Monitor invoices take their paid-to and next monitor dates straight from the snapshot,
        ' overriding anything loaded or computed earlier.
        If ServiceID = ServiceID.MonitorInvoice Then
            m_oBusi.BeginPaidToDT = m_oVehicleSnapshot.PaidToDT
            m_oBusi.PaidToDT = m_oVehicleSnapshot.PaidToDT
            m_oBusi.NextMonitorDate = m_oVehicleSnapshot.NextServiceDate

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            If m_oVehicleSnapshot.ConvictionStateID = RegionID.IL AndAlso m_oVehicleSnapshot.ProgramTypeID <> ProgramTypeID.Voluntary Then
                ' For IL convictions outside the voluntary program, the next service date is
                ' locked against change.
                m_bAllowNSDChange = False
            End If
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        End If

        ' Date.MinValue means the date was never set, for example by an online load; it is then
        ' computed the same way as in the local build.
        If m_oBusi.NextMonitorDate = Date.MinValue Then
            m_oBusi.NextMonitorDate = DateAdd(m_oVehicleSnapshot.MonIntvlUnit, CType(m_oVehicleSnapshot.MonIntvl, Double), CObj(m_dDefaultDate))
        End If


        m_oBusi.SerialNumber = m_sSerialNumber
        m_oBusi.ChargeBackDays = dr.ChargeBackDays

        ' A missed appointment date being present is what flags the invoice as a missed
        ' appointment.
        m_oBusi.MissedAppointment = Not IsNullVal(m_dtMissedAppointment)

        'If we are doing a monitor invoice, calculate the days to bill for
        Dim iDaysToAdd As Integer = -1

        '11/12/2015  Task# 2855 Fix for incorrect number of days to bill for when after Late Monitors from IL.
        Dim eEventLogServiceXREF As EventLogServiceID = m_oClientData.GetDataStatic.GetEventLogServiceXREF(ServiceID)

        ' Only monthly monitor services bill by days: the days from PaidToDT to the default date,
        ' so paid-to 10 days ago gives 10, and a future paid-to date gives 0. Other services keep
        ' -1, which GetInvoiceDetailDefaults reads as "leave quantities unchanged".
        If eEventLogServiceXREF = PlusDomain.EventLogServiceID.MonthlyMonitor Then
            'LSFY-2880

            iDaysToAdd = DateDiff(DateInterval.Day, m_oVehicleSnapshot.PaidToDT, m_dDefaultDate)

            If iDaysToAdd < 0 Then iDaysToAdd = 0
        End If

        ' Early service is flagged when the default date falls before NextServiceDate minus the
        ' location's EarlyServiceDays. With the next service in 20 days and 7 early days, 20 - 7 =
        ' 13 > 0, so the service is early. The current location is used here, not the client
        ' location.
        Dim bEarlyService As Boolean = False
        'Get the location Early Service days and add those to the AllowZeroQuantity data points
        Dim dr_location = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur)

        If dr_location Is Nothing Then
            dr_location = New cLocationDR
        End If

        If Not IsNullVal(m_oVehicleSnapshot.NextServiceDate) Then
            If DateDiff(DateInterval.Day, m_dDefaultDate, CDate(m_oVehicleSnapshot.NextServiceDate).AddDays(dr_location.EarlyServiceDays * -1)) > 0 Then
                bEarlyService = True
            End If
        End If

        m_oBusi.OfflineFeeList = m_colFeeList
        ' Default detail lines are generated only offline or when the loaded invoice came without
        ' any lines; a loaded invoice with lines keeps them.
        If Not m_oClientData.IsOnline OrElse m_oBusi.DetailItems Is Nothing OrElse m_oBusi.DetailItems.Count <= 0 Then
            m_oBusi.PopulateDetail(GetInvoiceDetailDefaults(iDaysToAdd, bEarlyService), Nothing)
        End If
        m_oBusi.SetupInvoiceViaApp(m_oVehicleSnapshot)
        ' Zero quantities are allowed on every line outside the USA and refused inside it,
        ' including lines that came from the server.
        For Each oInvDtl As cInvoiceDetailInt In m_oBusi.DetailItems
            oInvDtl.AllowZeroQuantity = IIf(Not IsUsa(), True, False)
        Next

        'set next appointment
        Dim lstAppointments = (From oAppt In m_oClientData.GetAppointmentList(m_iClientLocationID, m_lVehicleID)
                               Where oAppt.BeginDT.Date > m_dDefaultDate.Date
                               Order By oAppt.BeginDT).ToList()
        ' Candidates are appointments dated after today's date, in start order; the first one that
        ' is not this appointment and is scheduled or has no status becomes the next appointment.
        For Each appointment In lstAppointments
            If appointment.AppointmentID <> m_iAppointmentID AndAlso (appointment.AppointmentStatusID = AppointmentStatusID.Scheduled OrElse appointment.AppointmentStatusID = AppointmentStatusID.NoStatus) Then
                m_oNextAppointment = cPlusBusiBase.Create(Of cAppointment)(m_oClientData.GetJurInfo(), Nothing)
                m_oNextAppointment.AppointmentID = appointment.AppointmentID
                m_oNextAppointment.BayID = appointment.BayID
                m_oNextAppointment.BeginDT = appointment.BeginDT
                m_oNextAppointment.LocationID = m_oClientData.GetLocationIDCur
                m_oNextAppointment.NewVehicleID = appointment.NewVehicleID
                m_oNextAppointment.Note = appointment.Note
                m_oNextAppointment.ServiceID = appointment.ServiceID
                m_oNextAppointment.VehicleID = appointment.VehicleID
                Exit For
            End If
        Next
        If m_oNextAppointment IsNot Nothing Then
            m_oBusi.NextAppointmentDT = m_oNextAppointment.BeginDT
        End If

        ' These values from the form replace the Indigent flag the invoice got from the snapshot.
        m_oBusi.Indigent = m_bIndigent
        m_oBusi.ProgEOPEligibleDate = m_dtProgEOPEligibleDate

        m_oBusi.UnInvoicedMonitoringDays = 0

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Add additional payments to ExistingPayments collection
        For Each Payment As cPayment In AdditionalPayments
            ' Payments passed in from outside are appended to whatever payments the invoice
            ' already holds.
            m_oBusi.Payments.Add(Payment)
        Next
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        '200708 - Invoices now come in preset from the server, the vehicle snapshot profiles are pulled along 
        ' with the service. So we adjust accordingly. Busi obj now compares the client's cur options to what was transmitted
        ' to the server, if a field changes we pass a warning message back
        If m_oClientData.IsOnline Then
            ' The form's bActiveCard drives which payment controls are shown below. Offline, only
            ' the business object's flag is cleared; the form field is not assigned here.
            bActiveCard = m_oClientData.LSWebService.CheckForInvoiceDirectPay(m_oClientData.DataWebSession,
                                                                            m_iClientID,
                                                                            m_oClientData.GetJurisdictionID(),
                                                                            m_oClientData.LoginDR.WebUserID)

            m_oBusi.bActiveCard = bActiveCard
        Else
            m_oBusi.bActiveCard = False
        End If

        'check whether the client has an Active Direct Pay Card
        If m_iServiceID = ServiceID.InvoiceCorrection Then
            ' Invoice corrections never use the direct-pay path, whatever the card check returned.
            bActiveCard = False
            m_oBusi.bActiveCard = False
        End If


        'Setup ButtonPress or Payment options based on whether they can Direct Pay
        If bActiveCard Then
            ' With an active card, manual payment entry is hidden and replaced by the charge and
            ' do-not-charge buttons, and the payment is marked as recurring.
            lblPaymentReference.Enabled = False
            lblPaymentReference.Visible = False
            txtPaymentReference.Enabled = False
            txtPaymentReference.Visible = False

            butAddPayment.Enabled = False
            butAddPayment.Visible = False
            grpTaldeTo.Enabled = False
            grpTaldeTo.Visible = False

            cbPaymentType.Enabled = False
            cbPaymentType.Visible = False
            lblPaymentType.Visible = False
            lblPaymentType.Enabled = False

            txtPaymentAmt.Enabled = False
            txtPaymentAmt.Visible = False
            lblPaymentAmt.Enabled = False
            lblPaymentAmt.Visible = False

            butChargeCard.Enabled = True
            butChargeCard.Visible = True
            butDoNotCharge.Enabled = True
            butDoNotCharge.Visible = True
            lblChargeCard.Visible = True
            lblChargeCard.Enabled = True

            bRecurringPay = True
        End If

        'Allow Service Payments
        If dr.DisallowServicePayments Then
            ' A location setting can hide the whole add-payment group, regardless of card status.
            grpAddPayment.Enabled = False
            grpAddPayment.Visible = False
        End If

        'Set the toolit for Invoice Dates
        invoiceTips.SetToolTip(grpInvoice, m_oBusi.GetInvoiceDatesTooltip())
    End Sub


    ''' <summary>
    ''' Builds default detail rows from m_colServiceFeeXref by matching each entry's ServiceID2 to a
    ''' fee in m_colFeeList. It first adds early-setup, administrative and missed-appointment
    ''' entries to that shared list, so those additions stay after the call returns.
    ''' </summary>
    Private Function GetInvoiceDetailDefaults(ByVal iDaysToAdd As Integer, ByVal bEarlyService As Boolean) As List(Of cInvoiceDetailDR)
        Dim colInvoiceDetailDR As New List(Of cInvoiceDetailDR)

        ' The early setup fee applies only to monitor services when the service is early.
        If bEarlyService AndAlso cInvoice.IsMonitorService(ServiceID) Then
            m_colServiceFeeXref.Add(New cServiceFeeListLocationDR(ServiceID, ServiceID.EarlySetupFee, False))
        End If

        'Add the administration fee is required
        Dim dLastAdminFeeDate As DateTime = m_oVehicleSnapshot.LastAdminFeeDT
        AddAdministrationFee(dLastAdminFeeDate)

        If Not IsNullVal(m_dtMissedAppointment) Then
            m_colServiceFeeXref.Add(New cServiceFeeListLocationDR(ServiceID.MissedAppointment, ServiceID.MissedAppointment, False))
        End If

        For Each oServiceFeeXRef As cServiceFeeListLocationDR In m_colServiceFeeXref
            '5/10/2016 Early Service Fees were being captured on this list
            'since their serviceid was the same as the original service.
            'We should update the fee on the array and then look for the fees on invoice detail. 
            Dim oFee As cFeeListLocClientDR = m_colFeeList.FirstOrDefault(Function(x) x.ServiceID = oServiceFeeXRef.ServiceID2)

            ' Cross references with no matching fee in the current fee group add no line.
            If oFee IsNot Nothing Then

                ' When days are being billed, daily monitor fees take the day count as quantity,
                ' and zero days drops the fee entirely. Qty is written onto the fee list item
                ' itself, so the value stays in m_colFeeList.
                If iDaysToAdd <> -1 AndAlso cInvoice.IsMonitorDailyService(oFee.ServiceID) Then
                    If iDaysToAdd <= 0 Then
                        Continue For
                    End If
                    oFee.Qty = CType(iDaysToAdd, Int16)
                End If

                'Added Condition on Linq to check for FeeServiceXREF 10/28/2015
                If Not colInvoiceDetailDR.Any(Function(x) x.FeeID = oFee.FeeID AndAlso x.FeeServiceID = oFee.ServiceID) Then
                    ' One line per fee and fee-service pair, so duplicate cross references do not
                    ' duplicate lines. IDs are set to -1 rather than taken from any saved invoice,
                    ' and price, tax and cost are copied from the fee.
                    Dim drInvoiceDetail As New cInvoiceDetailDR
                    drInvoiceDetail.InvoiceDetailID = -1
                    drInvoiceDetail.InvoiceID = -1
                    drInvoiceDetail.FeeID = oFee.FeeID
                    drInvoiceDetail.ServiceID = oFee.ServiceID
                    drInvoiceDetail.Description = oFee.Description
                    drInvoiceDetail.Qty = oFee.Qty
                    drInvoiceDetail.UnitPrice = oFee.Price
                    drInvoiceDetail.BasePrice = oFee.Price
                    drInvoiceDetail.Taxed = oFee.Taxable
                    drInvoiceDetail.Cost = oFee.Cost
                    drInvoiceDetail.FeeServiceID = oFee.ServiceID
                    drInvoiceDetail.AutoPopulated = True
                    drInvoiceDetail.AllowZeroQuantity = IIf(Not IsUsa(), True, False)
                    colInvoiceDetailDR.Add(drInvoiceDetail)
                End If

            End If

        Next

        Return colInvoiceDetailDR
    End Function

    ''' <summary>
    ''' Adds an administrative fee cross reference for each fee defined for the vehicle's conviction
    ''' state. Nothing is added when that state is not in the offline state list. Fees are also
    ''' added only when more than 25 days have passed since the last admin fee: 30 days adds them,
    ''' and exactly 25 does not.
    ''' </summary>
    Private Sub AddAdministrationFee(ByVal dLastAdminFeeDate As DateTime)
        Dim oRegion As RegionDO = m_oClientData.GetDataStatic.GetRegionOfflineList(RegionTypeID.State).FirstOrDefault(Function(x)
                                                                                                                          Return x.RegionID = m_oVehicleSnapshot.ConvictionStateID
                                                                                                                      End Function)

        Dim lstAdminFees As List(Of AdministrativeFeeDO) = m_oClientData.GetDataStatic.GetAdministrativeFeeList()
        Dim lstApplicableFees As List(Of AdministrativeFeeDO)

        If oRegion Is Nothing Then
            lstApplicableFees = New List(Of AdministrativeFeeDO)
        Else
            lstApplicableFees = (lstAdminFees.Where(Function(af) af.RegionID = m_oVehicleSnapshot.ConvictionStateID)).ToList()
        End If

        If lstApplicableFees.Count > 0 AndAlso DateDiff(DateInterval.Day, dLastAdminFeeDate, m_dDefaultDate.Date) > 25 Then
            For Each oFee As AdministrativeFee In lstApplicableFees
                m_colServiceFeeXref.Add(New cServiceFeeListLocationDR(ServiceID, oFee.ServiceID, False))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes a detail row when its Remove column is clicked, matching the column by its localized
    ''' name. RowValidated is unhooked during the removal so validation does not run on the row
    ''' being removed. Totals are recomputed on the business object first, then on the form.
    ''' Failures are logged, not shown.
    ''' </summary>
    Private Sub dgvDetail_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDetail.CellContentClick
        Try
            If Me.dgvDetail.Columns(e.ColumnIndex).Name = m_oClientData.LangResource.GetTextC(ResTextClient.Remove) AndAlso e.RowIndex >= 0 Then
                RemoveHandler Me.dgvDetail.RowValidated, AddressOf Me.dgvDetail_RowValidated
                'this will fail if there is something in the column of a disallowed class
                CType(Me.dgvDetail.DataSource, System.Collections.IList).RemoveAt(e.RowIndex)
                AddHandler Me.dgvDetail.RowValidated, AddressOf Me.dgvDetail_RowValidated

                m_oBusi.UpdateTotals()
                UpdateTotals()
            End If
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try

    End Sub


    ''' <summary>
    ''' Removes an adjustment row the same way as the detail grid, with RowValidated unhooked during
    ''' removal; no totals are recomputed here, and failures are only logged.
    ''' </summary>
    Private Sub dgvAdjustment_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvAdjustment.CellContentClick
        Try
            If Me.dgvAdjustment.Columns(e.ColumnIndex).Name = m_oClientData.LangResource.GetTextC(ResTextClient.Remove) AndAlso e.RowIndex >= 0 Then
                RemoveHandler Me.dgvAdjustment.RowValidated, AddressOf Me.dgvAdjustment_RowValidated
                'this will fail if there is something in the column of a disallowed class
                CType(Me.dgvAdjustment.DataSource, System.Collections.IList).RemoveAt(e.RowIndex)
                AddHandler Me.dgvAdjustment.RowValidated, AddressOf Me.dgvAdjustment_RowValidated
            End If

        Catch ex As Exception
            m_oClientData.LogException(ex, False)

        End Try

    End Sub

End Class
