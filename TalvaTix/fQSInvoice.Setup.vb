Imports System.ComponentModel

Imports PlusDomain
Imports PlusDataTransfer
Imports PlusBusi
Imports PlusResource


Partial Public Class fQSInvoice
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The invoice business object behind the whole form. SetupInvoice either builds it from the
    ''' web service's response or creates a blank one. The three grids bind to its DetailItems,
    ''' Adjustments and Payments lists, and SaveForm serializes it to JSON. It is declared
    ''' WithEvents so handlers can attach to its events with Handles.
    ''' </summary>
    Private WithEvents m_oBusi As cInvoice

    ''' <summary>
    ''' Declared WithEvents so the form can handle events from the card-swipe dialog with Handles
    ''' clauses.
    ''' </summary>
    Private WithEvents m_oCreditCardSwipe As fCreditCardSwipe
    ''' <summary>
    ''' Declared WithEvents, like the swipe dialog, so events from the card-on-file dialog can be
    ''' handled here.
    ''' </summary>
    Private WithEvents m_oChargeCardOnFile As fChargeCardOnFile

    ''' <summary>
    ''' The vehicle being invoiced. It is passed to IID_LoadInvoice, used to build a fallback
    ''' invoice and the appointment lookup, and written to the invoice again in SaveForm.
    ''' </summary>
    Public Property VehicleID() As Long
        Get
            Return m_lVehicleID
        End Get
        Set(ByVal value As Long)
            m_lVehicleID = value
        End Set
    End Property

    ''' <summary>
    ''' Read only by CreateNextAppointment. For a gas swap, a new follow-up appointment is opened
    ''' for this vehicle instead of VehicleID.
    ''' </summary>
    Public Property NewVehicleID() As Long
        Get
            Return m_lNewVehicleID
        End Get
        Set(ByVal value As Long)
            m_lNewVehicleID = value
        End Set
    End Property

    ''' <summary>
    ''' Backs m_iClientID. The web calls for the daily rate, direct pay, uninvoiced items and
    ''' payment history use it, and SaveForm copies it to the invoice. SetupInvoice builds the
    ''' invoice from m_oInvoiceItems.ClientID instead.
    ''' </summary>
    Public Property ClientID() As Long
        Get
            Return m_iClientID
        End Get
        Set(ByVal value As Long)
            m_iClientID = value
        End Set
    End Property

    ''' <summary>
    ''' SetupDisplay reads this at load to decide whether the odometer fields are shown, so set it
    ''' before the form is shown.
    ''' </summary>
    Public Property ClientTypeID() As Integer
        Get
            Return m_iClientTypeID
        End Get
        Set(ByVal value As Integer)
            m_iClientTypeID = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to IID_LoadInvoice, excluded from the next-appointment search, and written to the
    ''' invoice on save.
    ''' </summary>
    Public Property AppointmentID() As Integer
        Get
            Return m_iAppointmentID
        End Get
        Set(ByVal value As Integer)
            ' Setting an appointment always shows the service selector, and nothing here hides it
            ' again.
            m_iAppointmentID = value
            cbService.Visible = True
            lblService.Visible = True
        End Set
    End Property

    ''' <summary>
    ''' Selects the service-fee cross-reference rows and the default lines during setup. The
    ''' cbService handler changes it once a new choice passes validation. At save it is compared
    ''' with m_iOriginalServiceID to decide whether the appointment's service is updated.
    ''' </summary>
    Public Property ServiceID() As ServiceID
        Get
            Return m_iServiceID
        End Get
        Set(ByVal value As ServiceID)
            m_iServiceID = value
        End Set
    End Property

    ''' <summary>
    ''' Copied onto the invoice during setup and passed to Val_Check_VehicleInstall when the service
    ''' changes.
    ''' </summary>
    Public Property SerialNumber() As String
        Get
            Return m_sSerialNumber
        End Get
        Set(ByVal value As String)
            m_sSerialNumber = value
        End Set
    End Property

    ''' <summary>
    ''' When left at 0, SaveForm asks the main form for the next invoice number of the current
    ''' location.
    ''' </summary>
    Public WriteOnly Property NextInvoiceNumber() As Integer
        Set(ByVal value As Integer)
            m_iNextInvoiceNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Any value other than Date.MinValue makes SetupInvoice mark the invoice as a missed
    ''' appointment. GetInvoiceDetailDefaults then adds the missed-appointment fee to the default
    ''' lines.
    ''' </summary>
    Public WriteOnly Property MissedAppointmentDT() As Date
        Set(ByVal value As Date)
            m_dtMissedAppointment = value
        End Set
    End Property

    ''' <summary>
    ''' SaveForm overwrites this from txtOdometer, so a value set beforehand only lasts until the
    ''' save.
    ''' </summary>
    Public Property Odometer() As Integer
        Get
            Return m_iOdometer
        End Get
        Set(ByVal value As Integer)
            m_iOdometer = value
        End Set
    End Property

    ''' <summary>
    ''' SaveForm refreshes this from txtSwapToOdometer. Integer.TryParse leaves 0 when the text is
    ''' empty or not a whole number.
    ''' </summary>
    Public Property SwapToOdometer() As Integer
        Get
            Return m_iSwapToOdometer
        End Get
        Set(ByVal value As Integer)
            m_iSwapToOdometer = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the business object. It is Nothing until SetupInvoice has run during Load.
    ''' </summary>
    Public ReadOnly Property Invoice() As cInvoice
        Get
            Return m_oBusi
        End Get
    End Property

    ''' <summary>
    ''' The client's location. It selects the fee list, service-fee list, tax rates, location record
    ''' and appointment list during setup.
    ''' </summary>
    Public WriteOnly Property ClientLocationID() As Integer
        Set(ByVal value As Integer)
            ' The integer is cast straight to LocationID without a range check.
            m_iClientLocationID = CType(value, LocationID)
        End Set
    End Property

    ''' <summary>
    ''' Only stored here, then copied onto the invoice in SaveForm.
    ''' </summary>
    Public WriteOnly Property MinServiceDays() As Integer
        Set(ByVal value As Integer)
            m_iMinServiceDays = value
        End Set
    End Property

    ''' <summary>
    ''' Only stored here, then copied onto the invoice in SaveForm.
    ''' </summary>
    Public WriteOnly Property EventLogServiceID() As Integer
        Set(ByVal value As Integer)
            m_iEventLogServiceID = value
        End Set
    End Property

    ''' <summary>
    ''' m_bIndigent is tested with HasValue, so leaving this unset keeps the indigent flag that came
    ''' from the Quick Service items or the loaded invoice.
    ''' </summary>
    Public WriteOnly Property Indigent() As Boolean
        Set(ByVal value As Boolean)
            m_bIndigent = value
        End Set
    End Property

    ''' <summary>
    ''' Copied onto the invoice at the end of SetupInvoice.
    ''' </summary>
    Public WriteOnly Property ProgEOPEligibleDate() As Date
        Set(ByVal value As Date)
            m_dtProgEOPEligibleDate = value
        End Set
    End Property

    ''' <summary>
    ''' The invoice date. It is also the base for the default next monitor date, the monthly-monitor
    ''' day count, the early-service test, the next-appointment search and the proposed follow-up
    ''' date.
    ''' </summary>
    Public Property DefaultDate() As Date
        Get
            Return m_dDefaultDate
        End Get
        Set(ByVal value As Date)
            m_dDefaultDate = value
        End Set
    End Property

    ''' <summary>
    ''' SetupInvoice appends these payments to the invoice. In dgvPayment_CellContentClick a payment
    ''' from this list cannot be removed without the financial-assistance token.
    ''' </summary>
    Public Property AdditionalPayments() As List(Of cPayment)
        Get
            Return _AdditionalPayments
        End Get
        Set(ByVal value As List(Of cPayment))
            _AdditionalPayments = value
        End Set
    End Property

    ''' <summary>
    ''' When True, BindDropDowns disables the service selector whatever the user's tokens allow.
    ''' </summary>
    Public Property LockServiceType() As Boolean
        Get
            Return _LockServiceType
        End Get
        Set(ByVal value As Boolean)
            _LockServiceType = value
        End Set
    End Property

    ''' <summary>
    ''' The steps run in dependency order. ProcessSecurity sets the token flags that SetupDisplay
    ''' and BindDropDowns read. SetupInvoice creates m_oBusi and the lookup lists, which
    ''' BindDropDowns binds to the combos and grids. The rate override comes last because it edits
    ''' grid rows that exist only after binding.
    ''' </summary>
    Private Sub fInvoice_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The flag stays True for the whole load sequence and is cleared once the steps below
            ' have run or failed.
            m_bAutoLoading = True
            ' Reads tokens into flags first, because later setup steps decide visibility and
            ' editability from them.
            ProcessSecurity()
            ' Sets captions and odometer visibility before the invoice exists. SetupDisplay reads
            ' only the client type, the service and the tokens.
            SetupDisplay()
            ' The three adjustment text lines are joined with line breaks into one label.
            lblAdjustmentInfo.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AdjustmentInfoLine1) & vbCrLf & m_oClientData.LangResource.GetTextC(ResTextClient.AdjustmentInfoLine2) & vbCrLf & m_oClientData.LangResource.GetTextC(ResTextClient.AdjustmentInfoLine3)
            ' Must run before BindDropDowns, which dereferences m_oBusi and the fee, payment and
            ' adjustment lists filled here.
            SetupInvoice()
            DisplayNextAppointmentDT()
            ' Also fills the detail grid and sets its columns, so cell indices 0 and 2 below refer
            ' to Description and UnitPrice.
            BindDropDowns()
            ' When offline, the web rate lookup is skipped entirely and the invoice keeps its
            ' existing prices.
            If m_oClientData.IsOnline() Then
                ' The result is nullable. HasValue is checked before any comparison so that no
                ' rate leaves the grid untouched.
                m_dMonitoringRate = m_oClientData.LSWebService.GetClientDailyRate(m_oClientData.DataWebSession, ClientID, CInt(m_oClientData.GetJurisdictionID()), m_oClientData.LoginDR.WebUserID)
                If m_dMonitoringRate.HasValue Then
                    ' A missing rate or one of zero or less leaves all line prices as they were.
                    If m_dMonitoringRate > 0 Then
                        ' This runs after the grid is set up, so it acts on rows already in
                        ' dgvDetail; an empty grid is left unchanged.
                        For Each row As System.Windows.Forms.DataGridViewRow In dgvDetail.Rows
                            ' Rows are matched on the exact text in their first cell, and the
                            ' price is written to the third cell. Only these three labels are
                            ' updated; every other row keeps the price it already had.
                            If row.Cells(0).Value = "Daily Monitoring FC100" Then
                                ' Writing the cell goes through the grid binding to the line's
                                ' UnitPrice. The totals labels are not recalculated here.
                                row.Cells(2).Value = m_dMonitoringRate
                            End If
                            If row.Cells(0).Value = "Daily Monitoring L250" Then
                                row.Cells(2).Value = m_dMonitoringRate
                            End If
                            If row.Cells(0).Value = "Monthly Monitoring FC100" Then
                                ' The monthly price is 30 days at the daily rate, so a daily rate
                                ' of 2.50 gives 75.00.
                                row.Cells(2).Value = m_dMonitoringRate * 30
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            ' Load errors are logged and not rethrown, so the form still opens with whatever steps
            ' finished.
            m_oClientData.LogException(ex, False)
        Finally
            ' This records the service as it stands after loading, so later changes can be
            ' compared against it.
            m_iOriginalServiceID = m_iServiceID
            ' Cleared in Finally so that later user edits are handled normally even when a load
            ' step threw.
            m_bAutoLoading = False
        End Try
    End Sub

#Region "Invoice Handlers"
    ' The invoice's handlers and the helpers they call, built on the Quick Service items
    ' (m_oInvoiceItems) in place of a vehicle snapshot. Quick Service runs online.

    Private Sub ProcessSecurity()
        ' Each flag is read once per form load, so a token granted or revoked while the form is
        ' open has no effect until it is reopened.
        m_bAllowEditPrice = m_oClientData.HasToken(SecTokID.CanEditPrice)
        m_bAllowViewAdjustment = m_oClientData.HasToken(SecTokID.CanViewAdjustments)
        m_bAllowRemoveInvoice = m_oClientData.HasToken(SecTokID.CanRemoveInvoice)
        m_bAllowEditServiceDate = m_oClientData.HasToken(SecTokID.AllowEditServiceDate)
        m_bAllowNonCCPayment = m_oClientData.HasToken(SecTokID.AllowModifyNonCCPayment)
        m_bAllowRemoveFinancialAssistancePayment = m_oClientData.HasToken(SecTokID.AllowRemoveFinancialAssistancePayments)
        m_bAllowTaldeToPayment = m_oClientData.HasToken(SecTokID.AllowRemoveTaldeToPayments)
        m_bAllowZeroQuantiesForDefaults = m_oClientData.HasToken(SecTokID.AllowZeroQuantitiesForDefaults)
        ' BindDropDowns can disable this again for locked services or LockServiceType, but never
        ' re-enables it.
        cbService.Enabled = m_oClientData.HasToken(SecTokID.CanChangeServiceTypeInvoice)
        m_bAllowMASkipDate = m_oClientData.HasToken(SecTokID.CanSkipMAReturnDateValidation)
    End Sub

    Private Sub SetupDisplay()
        ' Every caption comes from the language resource, so the form follows the logged-in user's
        ' language.
        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Rates_Taxes_Fees)
        lblAdjustmentAmt.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Amount)
        lblAdjustmentNote.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Note)
        lblAdjustmentType.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Type)
        lblCalculateDay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Calculate_Day)
        lblFee.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Fee)
        lblNote.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Note)
        lblPaymentAmt.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Amount)
        lblPaymentReference.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Reference)
        lblPaymentType.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Type)
        lblService.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Service)
        lblTitleInvoiceTotal.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Current_Total_Amt_Due)
        lblTitleNewAccountBalance.Text = m_oClientData.LangResource.GetTextC(ResTextClient.New_Account_Balance)
        lblTitlePreviousBalance.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Previous_Balance)
        lblTitleSubtotal.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Subtotal)
        lblTitleTaxes.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Taxes_Fees)
        lblTitleTotalAdjustments.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Total_Adjustments)
        lblTitleTotalPayments.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Total_Payments)
        lblOdometer.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Odometer)
        lblSwapToOdometer.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Swap_To_Odometer)
        lblNextServiceDate.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SetNSDDIversion)
        grpAddPayment.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Add_Payment)
        grpAdjustment.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Adjustment)
        grpCalculateDay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Calculate_Days)
        grpInvoice.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Invoice)
        grpTotals.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Totals)
        butAddAdjustment.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Add)
        butAddPayment.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Add)
        butAddService.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Add)
        butCalculateDays.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Calculate_Days)
        butSave.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Save)
        butShowAdjustment.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Show_All)
        butCalendar.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Calendar)

        ' HMU clients have the odometer hidden; "1" lets CheckForMileageEntry pass for them.
        lblOdometer.Visible = (m_iClientTypeID <> PlusDomain.ClientTypeID.HMU)
        txtOdometer.Visible = lblOdometer.Visible
        ' Assigning the number 1 to Text relies on Visual Basic's implicit conversion to the
        ' string "1".
        If m_iClientTypeID = PlusDomain.ClientTypeID.HMU Then txtOdometer.Text = 1
        ' Swap-to odometer appears only for gas swaps by clients that are not HMU clients.
        lblSwapToOdometer.Visible = (m_iClientTypeID <> PlusDomain.ClientTypeID.HMU AndAlso m_iServiceID = PlusDomain.ServiceID.SWAP_GAS)
        ' Follows the label so the caption and box always show or hide together.
        txtSwapToOdometer.Visible = lblSwapToOdometer.Visible
        ' Starts blank so no message from an earlier state is shown.
        lblAlertText.Text = ""
        ' The TaldeTo payment group appears only for users who hold the TaldeTo payment token.
        grpTaldeTo.Visible = m_bAllowTaldeToPayment
    End Sub

    ''' <summary>
    ''' Builds the lookup lists and the invoice. It loads a saved invoice from the web service, or
    ''' creates a blank one when that fails. It then fills in paid-to and monitor dates, default
    ''' lines, the next appointment, extra payments and the direct-pay layout. The field order
    ''' matters because BindDropDowns and the save path read what is set here.
    ''' </summary>
    Private Sub SetupInvoice()
        ' The Quick Service items carry the client's fee group, paid-to and next service dates and
        ' monitoring interval, which fInvoice takes from the vehicle snapshot.
        m_iLocationMonitoringIntvl = m_oClientData.LSWebService.GetLocationMonitorInterval(m_oClientData.GetJurisdictionID(), m_oClientData.GetLocationIDCur(), m_oClientData.LoginDR.WebUserID)
        ' An interval of zero or less is treated as unset and replaced with m_DefaultMonIntvl. The
        ' replaced value then drives the next monitor date and the manual-date check.
        If m_oInvoiceItems.MonIntvl <= 0 Then
            m_oInvoiceItems.MonIntvl = m_DefaultMonIntvl
        End If
        ' The interval box is shown only for clients with an active card. Otherwise it stays
        ' hidden and txtMonInt_TextChanged cannot fire from user input.
        If m_oInvoiceItems.ClientHasActiveCard Then
            txtMonInt.Visible = True
            lblClientMonitorInterval.Visible = True
            txtMonInt.Text = m_oInvoiceItems.MonIntvl
        End If

        ' With no location record a blank one is used, so the fee group default, ChargeBackDays
        ' and DisallowServicePayments take that record's default values.
        Dim dr As cLocationDR = m_oClientData.GetLocationDR(m_iClientLocationID)
        If dr Is Nothing Then
            dr = New cLocationDR()
        End If
        ' Zero means no fee group, so the location's default group is used instead.
        If m_oInvoiceItems.FeeGroupID = 0 Then
            m_oInvoiceItems.FeeGroupID = dr.DefaultFeeGroupID
        End If

        ' Only fees in the client's fee group are kept, sorted by description. The fee combo, the
        ' service combo, the default lines and added lines all come from this list.
        m_colFeeList = m_oClientData.GetDataStatic().GetFeeList(m_iClientLocationID).Where(Function(x) x.FeeGroupID = m_oInvoiceItems.FeeGroupID).OrderBy(Function(x) x.Description).ToList()
        ' With TaldeTo allowed the card types are taken off the list, otherwise only the TaldeTo type.
        m_colPaymentTypeList = m_oClientData.GetDataStatic().GetPaymentTypeList().Where(Function(x) If(m_bAllowTaldeToPayment, Not PlusData.PaymentTypesCreditCard.Contains(x.PaymentTypeID), x.Description <> "TaldeTo Credit Card")).ToList()
        ' An empty list only raises a message. Setup continues and the payment combo is bound
        ' empty.
        If m_colPaymentTypeList.Count() <= 0 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.NoDataLoaded) & m_oClientData.LangResource.GetTextC(ResTextClient.PaymentTypes))
        End If
        m_colAdjustmentTypeList = m_oClientData.GetDataStatic().GetAdjustmentTypeList()
        If m_colAdjustmentTypeList.Count() <= 0 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.NoDataLoaded) & m_oClientData.LangResource.GetTextC(ResTextClient.adjustmentTypes))
        End If
        ' Cross-reference rows map the current service to the fees billed with it. ServiceID2 is
        ' the fee's service looked up in GetInvoiceDetailDefaults.
        m_colServiceFeeXref = m_oClientData.GetDataStatic().GetServiceFeeList(m_iClientLocationID).Where(Function(x) x.ServiceID = ServiceID).ToList()
        ' With no mapping, a row pointing the service at itself is added, so the service's own fee
        ' becomes the default line.
        If m_colServiceFeeXref.Count = 0 Then
            m_colServiceFeeXref.Add(New cServiceFeeListLocationDR(ServiceID, ServiceID, False))
        End If

        ' Cleared first so a failed or empty load falls through to the blank-invoice branch below.
        m_oBusi = Nothing
        Try
            Dim sResponse As String = m_oClientData.LSWebService.IID_LoadInvoice(m_oClientData.DataWebSession, 0, m_iAppointmentID, m_iClientLocationID, m_lVehicleID, m_iServiceID, m_oInvoiceItems.ClientID, m_oClientData.GetJurisdictionID())
            m_oBusi = cBusiObjBase.FromSerialJur(Of cInvoice)(sResponse, m_oClientData.GetJurInfo())
        Catch
            ' Any exception from the load or deserialization switches the client to offline. The
            ' form then continues with a locally created invoice.
            m_oClientData.SetOnlineStateOff()
        End Try
        ' This fallback runs after an exception or a Nothing result. It fills in only the fields
        ' needed to price and total a new invoice.
        If m_oBusi Is Nothing Then
            m_oBusi = cPlusBusiBase.Create(Of cInvoice)(m_oClientData.GetJurInfo(), Nothing)
            m_oBusi.InvoiceDate = m_dDefaultDate
            m_oBusi.ClientID = m_oInvoiceItems.ClientID
            m_oBusi.VehicleID = m_lVehicleID
            m_oBusi.TaxRates = m_oClientData.GetDataStatic().GetInvoiceTaxList(m_iClientLocationID)
            m_oBusi.Indigent = m_oInvoiceItems.Indigent
            m_oBusi.LocationID = m_iClientLocationID
        End If
        ' Both the opening and the current paid-to date start at the Quick Service items' value,
        ' overwriting anything on a loaded invoice.
        m_oBusi.BeginPaidToDT = m_oInvoiceItems.PaidToDT
        m_oBusi.PaidToDT = m_oInvoiceItems.PaidToDT
        ' Only an unset date is replaced. For example, a default date of 1 March and an interval
        ' of 30 gives 31 March.
        If m_oBusi.NextMonitorDate = Date.MinValue Then
            m_oBusi.NextMonitorDate = m_dDefaultDate.AddDays(m_oInvoiceItems.MonIntvl)
        End If
        m_oBusi.SerialNumber = m_sSerialNumber
        m_oBusi.ChargeBackDays = dr.ChargeBackDays
        ' The missed-appointment state is derived only from whether MissedAppointmentDT was given.
        m_bMissedAppointment = m_dtMissedAppointment <> Date.MinValue
        m_oBusi.MissedAppointment = m_bMissedAppointment

        ' A monthly monitor bills the days from the paid-to date to the invoice date.
        Dim iDaysToAdd As Integer = -1
        ' iDaysToAdd stays -1 for other services, which tells GetInvoiceDetailDefaults not to
        ' change daily quantities. For a monthly monitor paid to 1 January and invoiced on 11
        ' January, it gives 10. A paid-to date after the invoice date gives 0.
        If m_oClientData.GetDataStatic.GetEventLogServiceXREF(ServiceID) = PlusDomain.EventLogServiceID.MonthlyMonitor Then
            iDaysToAdd = Math.Max(0, CInt(DateDiff(DateInterval.Day, m_oInvoiceItems.PaidToDT, m_dDefaultDate)))
        End If
        ' Unlike dr above, this record is for the current location and supplies EarlyServiceDays.
        Dim dr_location As cLocationDR = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur)
        If dr_location Is Nothing Then
            dr_location = New cLocationDR
        End If
        ' Early means the invoice date falls before the next service date less the early days.
        ' With a next service on the 20th and 5 early days, the threshold is the 15th: the 10th is
        ' early, the 15th is not. An unset next service date is never early.
        Dim bEarlyService As Boolean = m_oInvoiceItems.NextServiceDate <> Date.MinValue AndAlso DateDiff(DateInterval.Day, m_dDefaultDate, m_oInvoiceItems.NextServiceDate.AddDays(dr_location.EarlyServiceDays * -1)) > 0

        ' Gives the invoice the filtered fee list so it has fee data when it cannot fetch its own.
        m_oBusi.OfflineFeeList = m_colFeeList
        ' Default lines are built only when the loaded invoice has no lines, so a saved invoice
        ' keeps its own.
        If m_oBusi.DetailItems Is Nothing OrElse m_oBusi.DetailItems.Count <= 0 Then
            m_oBusi.PopulateDetail(GetInvoiceDetailDefaults(iDaysToAdd, bEarlyService), Nothing)
        End If
        ' Applies to every line, loaded or default. IsUsa decides whether zero quantities are
        ' accepted.
        For Each oInvDtl As cInvoiceDetailInt In m_oBusi.DetailItems
            oInvDtl.AllowZeroQuantity = Not IsUsa()
        Next

        ' The next appointment is the first later one, scheduled or without status, that is not this one.
        Dim oNext = (From oAppt In m_oClientData.GetAppointmentList(m_iClientLocationID, m_lVehicleID)
                     Where oAppt.BeginDT.Date > m_dDefaultDate.Date AndAlso oAppt.AppointmentID <> m_iAppointmentID AndAlso (oAppt.AppointmentStatusID = AppointmentStatusID.Scheduled OrElse oAppt.AppointmentStatusID = AppointmentStatusID.NoStatus)
                     Order By oAppt.BeginDT).FirstOrDefault()
        ' When a later appointment exists, a business appointment is built from its fields so
        ' CreateNextAppointment and SaveForm can edit and save it.
        If oNext IsNot Nothing Then
            m_oNextAppointment = cPlusBusiBase.Create(Of cAppointment)(m_oClientData.GetJurInfo(), Nothing)
            m_oNextAppointment.AppointmentID = oNext.AppointmentID
            m_oNextAppointment.BayID = oNext.BayID
            m_oNextAppointment.BeginDT = oNext.BeginDT
            ' The location is the current login location, not the one stored on the found
            ' appointment.
            m_oNextAppointment.LocationID = m_oClientData.GetLocationIDCur
            m_oNextAppointment.NewVehicleID = oNext.NewVehicleID
            m_oNextAppointment.Note = oNext.Note
            m_oNextAppointment.ServiceID = oNext.ServiceID
            m_oNextAppointment.VehicleID = oNext.VehicleID
            ' The invoice records the next appointment's time. CreateNextAppointment updates it
            ' when the user picks another.
            m_oBusi.NextAppointmentDT = m_oNextAppointment.BeginDT
        End If

        ' An explicitly set Indigent value wins over the one copied from the Quick Service items.
        If m_bIndigent.HasValue Then m_oBusi.Indigent = m_bIndigent
        m_oBusi.ProgEOPEligibleDate = m_dtProgEOPEligibleDate
        ' Reset to zero for every invoice opened here.
        m_oBusi.UnInvoicedMonitoringDays = 0
        ' The payments are added as the same objects, which lets dgvPayment_CellContentClick find
        ' them with Contains.
        If AdditionalPayments IsNot Nothing Then
            For Each Payment As cPayment In AdditionalPayments
                m_oBusi.Payments.Add(Payment)
            Next
        End If

        ' The direct-pay result is kept in bActiveCard. CheckSaveWarnings and BindDropDowns read
        ' it later.
        bActiveCard = m_oClientData.LSWebService.CheckForInvoiceDirectPay(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID)
        m_oBusi.bActiveCard = bActiveCard
        ' A client who pays directly is charged through the card buttons instead of a payment entry.
        If bActiveCard Then
            ' Hides every manual payment control, including the TaldeTo group.
            ' butDoNotCharge_Click shows them again.
            For Each oCtl As Control In New Control() {lblPaymentReference, txtPaymentReference, butAddPayment, grpTaldeTo, cbPaymentType, lblPaymentType, txtPaymentAmt, lblPaymentAmt}
                oCtl.Enabled = False
                oCtl.Visible = False
            Next
            For Each oCtl As Control In New Control() {butChargeCard, butDoNotCharge, lblChargeCard}
                oCtl.Enabled = True
                oCtl.Visible = True
            Next
            ' Marks the invoice for recurring payment. The flag is set only on the direct-pay
            ' path.
            bRecurringPay = True
        End If
        ' Applied after the direct-pay layout, so a location that disallows service payments hides
        ' the payment group in either case.
        If dr.DisallowServicePayments Then
            grpAddPayment.Enabled = False
            grpAddPayment.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Builds unsaved default detail rows from m_colServiceFeeXref. The early setup fee and
    ''' missed-appointment fee rows are appended to that shared field, so they stay in it for the
    ''' life of the form. Each mapping contributes at most one line per fee and service pair.
    ''' </summary>
    Private Function GetInvoiceDetailDefaults(ByVal iDaysToAdd As Integer, ByVal bEarlyService As Boolean) As List(Of cInvoiceDetailDR)
        Dim colInvoiceDetailDR As New List(Of cInvoiceDetailDR)
        ' The early setup fee is added only for monitor services invoiced before the early-service
        ' window.
        If bEarlyService AndAlso cInvoice.IsMonitorService(ServiceID) Then
            m_colServiceFeeXref.Add(New cServiceFeeListLocationDR(ServiceID, ServiceID.EarlySetupFee, False))
        End If
        If m_bMissedAppointment Then
            m_colServiceFeeXref.Add(New cServiceFeeListLocationDR(ServiceID.MissedAppointment, ServiceID.MissedAppointment, False))
        End If
        For Each oServiceFeeXRef As cServiceFeeListLocationDR In m_colServiceFeeXref
            ' Looks up the first fee in the client's fee group whose service matches the mapping's
            ' target. A mapping with no such fee adds nothing.
            Dim oFee As cFeeListLocClientDR = m_colFeeList.FirstOrDefault(Function(x) x.ServiceID = oServiceFeeXRef.ServiceID2)
            If oFee Is Nothing Then Continue For
            ' A daily monitor fee is billed for the computed days; with 0 days no line is added.
            If iDaysToAdd <> -1 AndAlso cInvoice.IsMonitorDailyService(oFee.ServiceID) Then
                If iDaysToAdd <= 0 Then Continue For
                ' The quantity is written onto the fee record in m_colFeeList itself. A later
                ' butAddService_Click for that fee therefore starts its new line with this
                ' quantity. For 10 days, the line's Qty is 10.
                oFee.Qty = CType(iDaysToAdd, Int16)
            End If
            ' Two mappings to the same fee and service produce a single line.
            If Not colInvoiceDetailDR.Any(Function(x) x.FeeID = oFee.FeeID AndAlso x.FeeServiceID = oFee.ServiceID) Then
                Dim drInvoiceDetail As New cInvoiceDetailDR
                ' The IDs of -1 mark the row as not yet saved.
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
                ' Marked as auto-populated, like lines added through butAddService_Click.
                drInvoiceDetail.AutoPopulated = True
                drInvoiceDetail.AllowZeroQuantity = Not IsUsa()
                colInvoiceDetailDR.Add(drInvoiceDetail)
            End If
        Next
        Return colInvoiceDetailDR
    End Function

    ''' <summary>
    ''' Binds the fee, service, payment and adjustment combos and builds the three grids. It merges
    ''' uninvoiced and recurring-payment lines into the detail list and computes totals. Load calls
    ''' it after SetupInvoice, and it depends on m_oBusi and the lookup lists.
    ''' </summary>
    Private Sub BindDropDowns()
        If Not m_colFeeList Is Nothing Then
            ' m_isLoading makes cbService_SelectedValueChanged return at once while the combo is
            ' bound and preselected.
            m_isLoading = True
            ' Admin-only fees are not offered as items; only schedulable fees are services.
            basGeneral.BindCombo(cbFee, m_colFeeList.Where(Function(x) Not x.AdminOnly).ToList(), "Description", "FeeID", False)
            Dim colSchedulableFees As List(Of cFeeListLocClientDR) = m_colFeeList.Where(Function(x) x.Schedulable).ToList()
            ' The service combo's value member is ServiceID, which SaveForm reads through
            ' SelectedValue.
            basGeneral.BindCombo(cbService, colSchedulableFees.ToList(), "Description", "ServiceID", False)
            ' The current service is preselected only when it is schedulable in this fee group.
            ' Otherwise the combo keeps the default binding's choice.
            Dim oDefaultService As cFeeListLocClientDR = colSchedulableFees.FirstOrDefault(Function(x) x.ServiceID = m_iServiceID)
            If oDefaultService IsNot Nothing Then
                cbService.SelectedItem = oDefaultService
            End If
            ' These services, or LockServiceType, always lock the selector.
            If m_iServiceID = PlusDomain.ServiceID.Installation OrElse m_iServiceID = PlusDomain.ServiceID.ProcessDIEM_ActiveUserONLY OrElse m_iServiceID = PlusDomain.ServiceID.VehicleReset OrElse m_iServiceID = PlusDomain.ServiceID.LDVCreationOnly OrElse Me.LockServiceType Then
                cbService.Enabled = False
            End If
            m_isLoading = False
        End If

        SetNextServiceDateVisibility()

        ' A payment type with a function code is offered only to users holding that token.
        If Not m_colPaymentTypeList Is Nothing Then
            basGeneral.BindCombo(cbPaymentType, m_colPaymentTypeList.Where(Function(x) String.IsNullOrWhiteSpace(x.FunctionCode) OrElse m_oClientData.HasToken(x.FunctionCode)).ToList(), "Description", "PaymentTypeID", False)
        End If
        If Not m_colAdjustmentTypeList Is Nothing Then
            basGeneral.BindCombo(cbAdjustmentType, m_colAdjustmentTypeList.ToList(), "Description", "AdjustmentTypeID", False)
        End If
        ' Binds the missed-appointment fee after the combos.
        BindMissedAppointmentFee()

        ' A missing location record is replaced by a blank one, so DisallowServicePayments takes
        ' its default.
        Dim oLocationDR As cLocationDR = m_oClientData.GetLocationDR(m_iClientLocationID)
        If oLocationDR Is Nothing Then
            oLocationDR = New cLocationDR
        End If
        With dgvDetail
            .AutoGenerateColumns = False
            .AutoSize = False
            ' Unpaid and uninvoiced items of the client are added to the invoice as past due.
            Dim colUnInvoiced As List(Of cInvoiceDetail) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of cInvoiceDetail))(m_oClientData.LSWebService.CheckForUnInvoicedItems(m_oClientData.DataWebSession, m_iClientID, Me.ServiceID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID))
            If colUnInvoiced IsNot Nothing Then
                For Each oItem As cInvoiceDetail In colUnInvoiced
                    ' Only these two descriptions are relabelled. For example, "Daily Monitoring
                    ' FC100" becomes "PAST DUE: charges on " plus the date plus the original text,
                    ' cut to its first 70 characters.
                    If oItem.Description = "Daily Monitoring FC100" OrElse oItem.Description = "Daily Loss Protection Plan" Then
                        Dim sDescr As String = "PAST DUE: charges on " & CDate(oItem.UnInvoicedDate).Date & " " & oItem.Description
                        oItem.Description = If(sDescr.Length > 70, sDescr.Substring(0, 70), sDescr)
                    End If
                Next
                ' UpdateDetailsWithUnpaidUnInvoicedItems returns the merged list. The grid source
                ' is replaced again a few lines down.
                .DataSource = m_oBusi.UpdateDetailsWithUnpaidUnInvoicedItems(colUnInvoiced)
            End If
            ' For a direct-pay client, a reset with no charge in the last two hours is flagged, and a
            ' vehicle swap with none is recorded as uninvoiced.
            Dim IsUnInvoiced As Boolean = False
            ' Each matching line makes its own web call to check for a recent charge.
            If bActiveCard Then
                For Each invDetail In m_oBusi.DetailItems
                    If invDetail.Description = "Reset/Violation Reset" AndAlso Not m_oClientData.LSWebService.UnInvoicedChargeInLastTwoHours(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID) Then
                        IsUnInvoiced = True
                    End If
                    If invDetail.Description = "Vehicle Swap" AndAlso Not m_oClientData.LSWebService.UnInvoicedChargeInLastTwoHours(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID) Then
                        ' The swap line is written to the uninvoiced table on the server during
                        ' form load, before the invoice is saved.
                        m_oClientData.LSWebService.InsertIntoUnInvoiced(m_oClientData.DataWebSession, m_iClientID, m_lVehicleID, invDetail.FeeID, True, m_oClientData.LoginDR.WebUserID, m_oClientData.GetJurisdictionID)
                    End If
                Next
            End If
            ' This list becomes the grid's source for good. The Remove handler casts it to IList,
            ' and UpdateTotals uses it for the rest of the form.
            .DataSource = m_oBusi.UpdateDetailsForRecurringPaymentsOnline(bActiveCard, IsUnInvoiced, m_colFeeList, oLocationDR.DisallowServicePayments)
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = True
            .RowHeadersVisible = False
            ' The column order fixes the cell indices used elsewhere: 0 is Description and 2 is
            ' UnitPrice.
            .Columns.Add(basGeneral.NewGridColumn("Description", "Item", m_oClientData.LangResource.GetTextC(ResTextClient.Item), True, False, ""))
            .Columns.Add(basGeneral.NewGridColumn("Qty", "Qty", "Qty", False, False, "####"))
            .Columns.Add(basGeneral.NewGridColumn("UnitPrice", "UnitPrice", m_oClientData.LangResource.GetTextC(ResTextClient.Price), Not m_bAllowEditPrice, False, "$###0.00##"))
            .Columns.Add(basGeneral.NewGridColumn("LineTotal", "LineTotal", m_oClientData.LangResource.GetTextC(ResTextClient.LineTotal), True, False, "C"))
            .Columns.Add(basGeneral.NewGridColumnCheckbox("Taxed", "Taxed", m_oClientData.LangResource.GetTextC(ResTextClient.Taxed), True, False))
            ' The Remove button column is added only with the remove-invoice token. The click
            ' handler recognises it by its localized caption.
            If m_bAllowRemoveInvoice Then .Columns.Add(basGeneral.NewGridColumnButton(m_oClientData.LangResource.GetTextC(ResTextClient.Remove), m_oClientData.LangResource.GetTextC(ResTextClient.Remove)))
            .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
        End With
        ' Recomputes the invoice totals after all lines are merged.
        m_oBusi.UpdateTotals()
        ' Appends each line's description followed by a line break to m_FeeList.
        For Each oDetail As cInvoiceDetail In dgvDetail.DataSource
            m_FeeList += oDetail.Description + vbCrLf
        Next

        ' The adjustments toggle and grid are shown only to users who may view adjustments.
        butShowAdjustment.Visible = m_bAllowViewAdjustment
        With dgvAdjustment
            .Visible = m_bAllowViewAdjustment
            .AutoGenerateColumns = False
            ' Binds the invoice's own Adjustments list, so removing a row removes the adjustment.
            .DataSource = m_oBusi.Adjustments
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = True
            .RowHeadersVisible = False
            .Columns.Add(basGeneral.NewGridColumn("Description", "Type", m_oClientData.LangResource.GetTextC(ResTextClient.Item), False, False, ""))
            .Columns.Add(basGeneral.NewGridColumn("Amt", "Amt", m_oClientData.LangResource.GetTextC(ResTextClient.Amount), False, False, "C"))
            .Columns.Add(basGeneral.NewGridColumn("Note", "Note", m_oClientData.LangResource.GetTextC(ResTextClient.Note), False, False, ""))
            ' The Remove button is always present here. Its name is the localized Remove text that
            ' dgvAdjustment_CellContentClick compares against.
            .Columns.Add(basGeneral.NewGridColumnButton(m_oClientData.LangResource.GetTextC(ResTextClient.Remove), m_oClientData.LangResource.GetTextC(ResTextClient.Remove)))
            .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
        End With
        With dgvPayment
            .AutoGenerateColumns = False
            .AutoSize = False
            ' Binds the invoice's Payments list, which already holds any AdditionalPayments.
            .DataSource = m_oBusi.Payments
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = True
            .RowHeadersVisible = False
            .Columns.Add(basGeneral.NewGridColumn("Description", "Type", m_oClientData.LangResource.GetTextC(ResTextClient.Item), False, False, ""))
            .Columns.Add(basGeneral.NewGridColumn("Amt", "Amt", m_oClientData.LangResource.GetTextC(ResTextClient.Amount), False, False, "C"))
            ' The third column shows each payment's RefNo.
            .Columns.Add(basGeneral.NewGridColumn("RefNo", "RefNo", m_oClientData.LangResource.GetTextC(ResTextClient.Reference), False, False, ""))
            .Columns.Add(basGeneral.NewGridColumnButton(m_oClientData.LangResource.GetTextC(ResTextClient.Remove), m_oClientData.LangResource.GetTextC(ResTextClient.Remove)))
            .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
        End With
        ' FindStringExact returns -1 when no item matches, which leaves the current selection as
        ' it is.
        If m_bAllowTaldeToPayment Then
            Dim iIndex As Integer = cbPaymentType.FindStringExact("TaldeTo Credit Card")
            If iIndex > 0 Then cbPaymentType.SelectedIndex = iIndex
        End If
    End Sub

    ''' <summary>
    ''' Removes a detail line when the localized Remove column is clicked. e.RowIndex &gt;= 0
    ''' excludes header clicks.
    ''' </summary>
    Private Sub dgvDetail_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDetail.CellContentClick
        Try
            If Me.dgvDetail.Columns(e.ColumnIndex).Name = m_oClientData.LangResource.GetTextC(ResTextClient.Remove) AndAlso e.RowIndex >= 0 Then
                ' RowValidated is detached so that removing the row does not run row validation.
                ' It is re-attached straight after.
                RemoveHandler Me.dgvDetail.RowValidated, AddressOf Me.dgvDetail_RowValidated
                CType(Me.dgvDetail.DataSource, System.Collections.IList).RemoveAt(e.RowIndex)
                AddHandler Me.dgvDetail.RowValidated, AddressOf Me.dgvDetail_RowValidated
                ' The business totals are recalculated first, then the form's UpdateTotals
                ' refreshes the display from them.
                m_oBusi.UpdateTotals()
                UpdateTotals()
            End If
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the detail grid, but no totals are recalculated after an adjustment is
    ''' removed.
    ''' </summary>
    Private Sub dgvAdjustment_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvAdjustment.CellContentClick
        Try
            If Me.dgvAdjustment.Columns(e.ColumnIndex).Name = m_oClientData.LangResource.GetTextC(ResTextClient.Remove) AndAlso e.RowIndex >= 0 Then
                RemoveHandler Me.dgvAdjustment.RowValidated, AddressOf Me.dgvAdjustment_RowValidated
                CType(Me.dgvAdjustment.DataSource, System.Collections.IList).RemoveAt(e.RowIndex)
                AddHandler Me.dgvAdjustment.RowValidated, AddressOf Me.dgvAdjustment_RowValidated
            End If
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' A payment row is removed only after the grant, financial-assistance and TaldeTo checks allow
    ''' it.
    ''' </summary>
    Private Sub dgvPayment_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPayment.CellContentClick
        Try
            If Me.dgvPayment.Columns(e.ColumnIndex).Name = m_oClientData.LangResource.GetTextC(ResTextClient.Remove) AndAlso e.RowIndex >= 0 Then
                Dim oPayment As cPayment = CType(dgvPayment.Rows(e.RowIndex).DataBoundItem, cPayment)
                ' A grant payment is never removed, a financial assistance payment only with the token.
                If TypeOf m_oBusi Is SELTEZA.cInvoice Then
                    ' Raises DebugPrint with the payment's reference, description and amount
                    ' before the removal checks.
                    RaiseEvent DebugPrint(String.Format("Removing payment: RefNo ={0}, Description={1}, Amt={2}", oPayment.RefNo, oPayment.Description, oPayment.Amt))
                    If oPayment.PaymentTypeID = CType(m_oBusi, SELTEZA.cInvoice).GrantPaymentTypeID OrElse
                        (AdditionalPayments IsNot Nothing AndAlso AdditionalPayments.Contains(oPayment) AndAlso Not m_bAllowRemoveFinancialAssistancePayment) Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CannotRemovePayment))
                        Return
                    End If
                End If
                RemoveHandler Me.dgvPayment.RowValidated, AddressOf Me.dgvPayment_RowValidated
                ' A TaldeTo credit card payment shows a message instead of being removed.
                If oPayment.PaymentTypeID = PlusDomain.PaymentTypeID.TaldeTo_CreditCardPayment Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ErrorCannotRemoveCalibration))
                Else
                    CType(Me.dgvPayment.DataSource, System.Collections.IList).RemoveAt(e.RowIndex)
                End If
                AddHandler Me.dgvPayment.RowValidated, AddressOf Me.dgvPayment_RowValidated
            End If
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the fee chosen in cbFee, or bumps an existing line's quantity. It then reapplies the
    ''' web monitoring rate and recalculates totals.
    ''' </summary>
    Private Sub butAddService_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAddService.Click
        Try
            ' SelectedItem is late-bound, so an empty selection throws. The Catch below logs it
            ' and nothing is added.
            Dim iFeeSelected As Integer = cbFee.SelectedItem.FeeID
            ' A fee already on the invoice gets one more; otherwise a new line is added.
            Dim oDetail As cInvoiceDetail = m_oBusi.DetailItems.FirstOrDefault(Function(x) x.FeeID = iFeeSelected)
            If oDetail Is Nothing Then
                ' The fee is looked up in m_colFeeList by the selected FeeID. The new line copies
                ' its quantity, price, tax flag and service.
                Dim oFeeDR As cFeeListLocClientDR = m_colFeeList.FirstOrDefault(Function(x) x.FeeID = iFeeSelected)
                Dim oItemNew As New cInvoiceDetail
                With oItemNew
                    .InvoiceDetailID = -1
                    .FeeID = oFeeDR.FeeID
                    .ServiceID = oFeeDR.ServiceID
                    .ServiceFeeID = oFeeDR.ServiceID
                    .Qty = oFeeDR.Qty
                    .Description = oFeeDR.Description
                    .BasePrice = oFeeDR.Price
                    .UnitPrice = oFeeDR.Price
                    .Taxed = oFeeDR.Taxable
                    .AutoPopulated = True
                    .AllowZeroQuantity = Not IsUsa()
                End With
                m_oBusi.DetailItems.Add(oItemNew)
            Else
                ' Matching is by FeeID only, so adding a fee already listed raises its Qty by 1
                ' rather than adding a row.
                oDetail.Qty = oDetail.Qty + 1
            End If
            ' Reapplies the web daily rate to the FC100 rows, since a newly added line carries the
            ' fee-list price. For a daily rate of 2.50 the monthly row gets 75.
            If m_dMonitoringRate.HasValue AndAlso m_dMonitoringRate > 0 Then
                For Each oRow As DataGridViewRow In dgvDetail.Rows
                    If oRow.Cells(0).Value = "Daily Monitoring FC100" Then oRow.Cells(2).Value = m_dMonitoringRate
                    If oRow.Cells(0).Value = "Monthly Monitoring FC100" Then oRow.Cells(2).Value = m_dMonitoringRate * 30
                Next
            End If
            ' Refreshed so the grid shows the changed quantity or new line before totals are
            ' recalculated.
            dgvDetail.Refresh()
            Me.m_oBusi.UpdateTotals()
            UpdateTotals()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the adjustment group and switches the button caption between the show and hide
    ''' texts. Any earlier adjustment error is cleared.
    ''' </summary>
    Private Sub butShowAdjustment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butShowAdjustment.Click
        lblAdjustmentError.Text = ""
        grpAdjustment.Visible = Not grpAdjustment.Visible
        butShowAdjustment.Text = m_oClientData.LangResource.GetTextC(If(grpAdjustment.Visible, ResTextClient.fInvoice_butShowAdjustment_Hide, ResTextClient.fInvoice_butShowAdjustment_Show))
    End Sub

    ''' <summary>
    ''' Rejects non-numeric input with a message. Otherwise it passes the amount as a Decimal to
    ''' UpdateMonitorDaysByCash, clears the box and refreshes the grid.
    ''' </summary>
    Private Sub butCalculateDays_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCalculateDays.Click
        If Not IsNumeric(txtCalculateDay.Text) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_butCalculateDays_ValidValue), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.ErrorTitle))
            Exit Sub
        End If
        m_oBusi.UpdateMonitorDaysByCash(CDec(txtCalculateDay.Text))
        txtCalculateDay.Text = ""
        RefreshGrid()
    End Sub

    ''' <summary>
    ''' The service in place when the combo gets focus is remembered, so a rejected choice can be
    ''' put back.
    ''' </summary>
    Private Sub cbService_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cbService.Enter
        m_iPrevServiceID = cbService.SelectedItem.ServiceID
    End Sub

    Private Sub cbService_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbService.SelectedValueChanged
        ' Skips the checks while the combo is being bound or reverted.
        If m_isLoading Then Return
        ' A device-to-device swap can only be chosen when the appointment was already a swap; a
        ' rejected choice goes back to the service held on entry.
        Dim oErr As New List(Of PlusCommon.cValidationError)
        If cbService.SelectedItem.ServiceID = ServiceID.SwapFromDeviceToDevice AndAlso m_iOriginalServiceID <> ServiceID.SwapFromDeviceToDevice Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_cbService_SelectedValueChanged_RemovalErrorMessage), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.ErrorTitle))
            ' The revert sets SelectedItem, which would raise this handler again, so m_isLoading
            ' is held True around it.
            m_isLoading = True
            cbService.SelectedItem = m_colFeeList.FirstOrDefault(Function(x) x.Schedulable AndAlso x.ServiceID = m_iPrevServiceID)
            m_isLoading = False
            Exit Sub
        End If
        ' Both validations add their errors to oErr. Any error reverts the choice and shows all
        ' messages joined by line breaks.
        m_oClientData.Val_Check_VehicleInstall(m_iClientID, cbService.SelectedItem.ServiceID, m_lVehicleID, m_iClientLocationID, m_sSerialNumber, oErr)
        m_oClientData.GetDataLocation(m_iClientLocationID, JurisdictionID.None).Val_Check_AllowReInstate(m_iClientID, cbService.SelectedItem.ServiceID, oErr)
        If oErr.Count > 0 Then
            MsgBox(PlusCommon.cValidationError.ToStringCollection(oErr, vbCrLf), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.ErrorTitle))
            m_isLoading = True
            cbService.SelectedItem = m_colFeeList.FirstOrDefault(Function(x) x.Schedulable AndAlso x.ServiceID = m_iPrevServiceID)
            m_isLoading = False
        Else
            ' Only an accepted choice changes m_iServiceID, which SaveForm compares with
            ' m_iOriginalServiceID.
            m_iServiceID = cbService.SelectedItem.ServiceID
            ' Here the swap-to odometer depends on the Correctional location client type and a
            ' device-to-device swap. SetupDisplay uses the HMU type and gas swaps.
            lblSwapToOdometer.Visible = (m_iClientTypeID <> LocationClientTypeID.Correctional AndAlso m_iServiceID = ServiceID.SwapFromDeviceToDevice)
            txtSwapToOdometer.Visible = lblSwapToOdometer.Visible
        End If
        ' Runs on every change, accepted or reverted, so the next-service-date controls follow the
        ' service.
        SetNextServiceDateVisibility()
    End Sub

    ''' <summary>
    ''' Runs the pre-save checks in order. A hard failure returns False. Soft warnings are collected
    ''' into a single OK/Cancel prompt, whose OK lets the save go on.
    ''' </summary>
    Private Function CheckSaveWarnings() As Boolean
        ' A non-zero amount left in the payment box means a payment was typed but never added, so
        ' the save is stopped.
        If Not String.IsNullOrWhiteSpace(txtPaymentAmt.Text) AndAlso CDbl(txtPaymentAmt.Text) <> 0 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_PaymentAmt_InvalidValueMsg), MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_PaymentAmt_InvalidValueTitle))
            Return False
        End If
        If Not CheckForCardReferences() Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.PID_Fee_Distinct_MultiFees_MainMsg) & vbCrLf & m_oClientData.LangResource.GetTextC(ResTextClient.PID_Fee_Distinct_MultiFees_MainMsg_Title))
            Return False
        End If
        If Not CheckForMileageEntry() Then
            Return False
        End If
        ' A manual next service date may lie at most the location's interval away, or the
        ' client's own interval for a direct-pay client.
        If m_oBusi.ManualServiceDate Then
            ' The difference is absolute, so a past date counts as well. With a location interval
            ' of 30, a date 45 days from now is rejected.
            Dim iDayDiff As Integer = Math.Abs((Date.Now - dtNextServiceDate.Value).Days)
            If Not bActiveCard AndAlso iDayDiff > m_iLocationMonitoringIntvl Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.InvoiceMsg_MonitorDateError1) & m_iLocationMonitoringIntvl & m_oClientData.LangResource.GetTextC(ResTextClient.InvoiceMsg_MonitorDateError2) & Date.Now.Date.ToShortDateString() & m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_ManualDate_Reason), MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.InvoiceMsg_MonitorDateErrorTltle))
                dtNextServiceDate.Focus()
                Return False
            End If
            ' For direct-pay clients only a date beyond today plus the client's interval is
            ' rejected. Earlier dates pass.
            If bActiveCard AndAlso dtNextServiceDate.Value > Date.Now.Date.AddDays(m_oInvoiceItems.MonIntvl) Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.InvoiceMsg_MonitorDateError1) & m_oInvoiceItems.MonIntvl & m_oClientData.LangResource.GetTextC(ResTextClient.InvoiceMsg_MonitorDateError4))
                dtNextServiceDate.Focus()
                Return False
            End If
        End If

        ' Online, at least the location's minimum payment (or the total, if less) must be paid,
        ' counting payments of the last three days.
        Dim dTotal As Decimal = Math.Round(m_oBusi.InvoiceAmt + m_oBusi.PrevBal + m_oBusi.TotalAdjustment, 2, MidpointRounding.AwayFromZero)
        ' The minimum-payment rule applies only when something is owed and the client is online.
        If dTotal > 0 AndAlso m_oClientData.IsOnline Then
            Dim dPaymentsTotal As Decimal = 0
            For Each oRow As DataGridViewRow In dgvPayment.Rows
                Dim dPayment As Decimal
                ' Cell 1 is the Amt column. Each value is parsed as currency in the current
                ' culture, and blank or unparsable cells are skipped.
                If oRow.Cells(1).Value IsNot Nothing AndAlso Not IsDBNull(oRow.Cells(1).Value) AndAlso Decimal.TryParse(oRow.Cells(1).Value.ToString, Globalization.NumberStyles.Currency, Globalization.CultureInfo.CurrentCulture, dPayment) Then
                    dPaymentsTotal += dPayment
                End If
            Next
            ' Payments from the last three days count toward the minimum. For example, 20.00 in
            ' the grid plus 10.00 of recent payments gives 30.00.
            dPaymentsTotal = Math.Round(Math.Round(dPaymentsTotal, 2, MidpointRounding.AwayFromZero) + GetHistoricalPaymentTotalLast3Days(), 2, MidpointRounding.AwayFromZero)
            ' The smaller of the total due and the location minimum is required. With 40.00 due
            ' and a 50.00 minimum, 40.00 must be paid.
            Dim dMinPayment As Decimal = Math.Min(dTotal, Math.Round(m_oClientData.LSWebService.LocationGetMinimumPayment(m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID), 2, MidpointRounding.AwayFromZero))
            ' A minimum of 0 never blocks the save.
            If dMinPayment > 0 AndAlso dMinPayment > dPaymentsTotal Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_MinimumPayment_Message1) & String.Format("{0:N2}", dMinPayment) & m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_MinimumPayment_Message2), MsgBoxStyle.OkOnly, Nothing)
                Return False
            End If
        End If

        Dim sMsg As String = String.Empty
        ' A positive balance with no payment rows only adds a warning.
        If m_dAccountBalance > 0 AndAlso dgvPayment.RowCount <= 0 Then
            sMsg = sMsg & m_oClientData.LangResource.GetTextC(ResTextClient.NoPositivePayments) & vbCrLf
        End If
        ' The missing-appointment warning is skipped when the user changed the appointment or the
        ' service maps to the error log.
        If m_oNextAppointment Is Nothing AndAlso Not m_bApptModified AndAlso m_oClientData.GetDataStatic.GetEventLogServiceXREF(m_iServiceID) <> PlusDomain.EventLogServiceID.ErrorLog Then
            sMsg = sMsg & m_oClientData.LangResource.GetTextC(ResTextClient.NoNextAppt) & vbCrLf
        End If
        If Not String.IsNullOrWhiteSpace(sMsg) Then
            sMsg = sMsg & m_oClientData.LangResource.GetTextC(ResTextClient.MoreThanOneOption)
            ' Cancel returns False and stops the save.
            Return (MsgBox(sMsg, MsgBoxStyle.OkCancel, m_oClientData.LangResource.GetTextC(ResTextClient.MsgBox_titleWarning)) = MsgBoxResult.Ok)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Adds up positive payments whose TransDT falls within 72 hours of now, since AddDays(-3)
    ''' keeps the time of day. Negative amounts are ignored. It returns 0 when there is no business
    ''' object, no rows, or any exception, which is logged. Example: 20.005 + 10 rounds away from
    ''' zero to 30.01.
    ''' </summary>
    Private Function GetHistoricalPaymentTotalLast3Days() As Decimal
        Try
            ' Returns 0 before any web call when no business object is set.
            If (Me.m_oBusi Is Nothing) Then Return 0D

            Dim dtLast3Days As DateTime = DateTime.Now.AddDays(-3)

            Dim oClientPaymentList() As Global.PlusDataTransfer.cInvoiceHistDR = Me.m_oClientData.LSWebService.GetClientPaymentHistoryLast3Days(Me.m_oClientData.DataWebSession, Me.m_iClientID, Me.m_oClientData.GetJurisdictionID)

            ' The web result is converted into a list of history rows before summing.
            Dim colClientPayment As List(Of Global.PlusDataTransfer.cInvoiceHistDR) = PlusBusiCommon.cObject.FromSerialList(Of Global.PlusDataTransfer.cInvoiceHistDR)(oClientPaymentList)
            If (colClientPayment Is Nothing OrElse colClientPayment.Count = 0) Then Return 0D

            Dim dReturn As Decimal = 0D
            For Each oPayment As PlusDataTransfer.cInvoiceHistDR In colClientPayment
                If oPayment.TransDT >= dtLast3Days AndAlso oPayment.PmtAmt > 0 Then
                    dReturn += oPayment.PmtAmt
                End If
            Next
            Return Decimal.Round(dReturn, 2, MidpointRounding.AwayFromZero)
        Catch oEx As Exception
            m_oClientData.LogException(oEx, False)
            Return 0D
        End Try
    End Function

    ''' <summary>
    ''' Copies the form into the invoice, validates it and saves it through the web service with
    ''' the next appointment and a changed monitoring interval. Offline, the invoice is dropped and
    ''' the form closes.
    ''' </summary>
    Private Sub SaveForm()
        ' Copies the form's fields onto the invoice before ValidateInvoice runs, so validation
        ' sees the values about to be saved.
        m_oBusi.Note = txtNote.Text
        m_oBusi.AppointmentID = m_iAppointmentID
        m_oBusi.LocationID = m_oClientData.GetLocationIDCur
        ' SelectedValue is the chosen fee's ServiceID, the value member set in BindDropDowns.
        m_oBusi.ServiceID = cbService.SelectedValue
        Dim oLocationLoginDR As cFeeListLocClientDR = cbService.SelectedItem
        m_oBusi.ServiceDescription = oLocationLoginDR.Description
        m_oBusi.VehicleID = m_lVehicleID
        m_oBusi.ClientID = m_iClientID
        ' A preset number is used when non-zero. Otherwise the main form supplies the next number
        ' for the current location.
        m_oBusi.InvoiceNumber = If(m_iNextInvoiceNumber <> 0, m_iNextInvoiceNumber, m_fMainForm.GetNextInvoiceNumber(m_oClientData.GetLocationIDCur))
        Integer.TryParse(txtSwapToOdometer.Text, m_iSwapToOdometer)
        m_oBusi.SwapToOdometer = m_iSwapToOdometer
        ' An unparsable odometer is stored as 0.
        If Not Integer.TryParse(txtOdometer.Text, m_iOdometer) Then
            m_iOdometer = 0
        End If
        m_oBusi.Odometer = m_iOdometer
        m_oBusi.MinServiceDays = m_iMinServiceDays
        m_oBusi.EventLogServiceID = m_iEventLogServiceID
        m_oBusi.InvoiceDate = m_dDefaultDate
        m_oBusi.BrandID = m_oClientData.LoginDR.BrandId

        ' Validation errors are shown together and the form stays open with nothing saved.
        Dim oErr = m_oBusi.ValidateInvoice
        If oErr.Count > 0 Then
            MsgBox(String.Join(vbCrLf, oErr.Select(Function(x) x.ErrorMessage)), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.ErrorTitle))
            Exit Sub
        End If

        Try
            ' The follow-up appointment is saved only when the user edited it through butNextAppt.
            ' One found during setup is not saved again.
            If m_oNextAppointment IsNot Nothing AndAlso m_bApptModified Then
                m_oClientData.GetDataLocation(m_iClientLocationID, JurisdictionID.None).CreateAppointment(m_oNextAppointment)
            End If
            ' The invoice goes to the web service as JSON. The reply must parse as an integer
            ' invoice ID, or the save is treated as failed.
            Dim sReturn As String = m_oClientData.LSWebService.SaveInvoice(m_oClientData.DataWebSession, Newtonsoft.Json.JsonConvert.SerializeObject(m_oBusi), m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID)
            Dim iInvoiceID As Integer
            If Not Integer.TryParse(sReturn, iInvoiceID) Then
                Throw New Exception("Error saving invoice.")
            End If
            ' The interval is saved only after txtMonInt accepted a new value.
            If m_bMonitorIntervalUpdated Then
                m_oClientData.LSWebService.QS_SaveClientMonitoringIntvl(m_oClientData.DataWebSession, m_iClientID, CByte(m_oInvoiceItems.MonIntvl), m_oClientData.GetJurisdictionID)
            End If
            ' When the service changed from the one at load, the appointment's service is updated
            ' to match.
            If m_iOriginalServiceID <> ServiceID Then
                m_oClientData.UpdateAppointmentService(VehicleID, m_iClientLocationID, AppointmentID, ServiceID)
            End If
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ErrorSavingInvoice), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.SaveInvoiceText))
            ' When online, the form stays open after a failure so the user can retry. When
            ' offline, the invoice is marked dropped and the form closes without raising
            ' InvoiceComplete.
            If m_oClientData.IsOnline Then Exit Sub
            bInvoiceDroppedOffline = True
        End Try

        ' Exposes the invoice's next service date to callers before the form closes.
        NextServiceDate = m_oBusi.NextServiceDate
        m_bFormSaved = True
        If Not bInvoiceDroppedOffline Then
            ' InvoiceComplete is raised only when the invoice was not dropped offline.
            RaiseEvent InvoiceComplete(Me)
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the appointment dialog, shows the result, and marks the appointment as changed.
    ''' SaveForm then creates it and CheckSaveWarnings drops its missing-appointment warning.
    ''' </summary>
    Private Sub butNextAppt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butNextAppt.Click
        Call CreateNextAppointment()
        Call DisplayNextAppointmentDT()
        m_bApptModified = True
    End Sub

    Private Sub CreateNextAppointment()
        ' The dialog gets the main form, the client data, the service form, the client and the
        ' location, and is told it was opened from an invoice.
        Dim fAppt As New fAppointment(m_fMainForm, m_oClientData, m_fServiceForm, m_iClientID, m_iClientLocationID)
        fAppt.FromInvoice = True
        fAppt.CurrentServiceID = m_iServiceID
        ' With no appointment yet the dialog starts one: for a gas swap on the new vehicle, on the
        ' next service date when it is later than today, else 30 days on.
        If m_oNextAppointment Is Nothing Then
            fAppt.VehicleID = If(m_iServiceID = PlusDomain.ServiceID.SWAP_GAS, m_lNewVehicleID, m_lVehicleID)
            fAppt.DefaultDate = If(m_oBusi.NextServiceDate > m_dDefaultDate, m_oBusi.NextServiceDate, m_dDefaultDate.AddDays(30))
        Else
            fAppt.Appointment = m_oNextAppointment
        End If
        ' Shown modally, so the invoice form waits until the dialog closes.
        fAppt.ShowDialog(Me)
        ' A dialog that returns no appointment leaves the current next appointment and button
        ' caption unchanged.
        If fAppt.Appointment IsNot Nothing Then
            m_oNextAppointment = fAppt.Appointment
            m_oBusi.NextAppointmentDT = Me.m_oNextAppointment.BeginDT
            butNextAppt.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Update)
        End If
        ' The dialog is disposed once its appointment has been read.
        fAppt.Dispose()
    End Sub

    ''' <summary>
    ''' The client pays by hand after all: the payment fields come back, preset to TaldeTo or cash.
    ''' </summary>
    Private Sub butDoNotCharge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butDoNotCharge.Click
        ' Restores the manual payment controls hidden by the direct-pay setup and hides the card
        ' buttons.
        For Each oCtl As Control In New Control() {lblPaymentReference, txtPaymentReference, butAddPayment, cbPaymentType, lblPaymentType, txtPaymentAmt, lblPaymentAmt}
            oCtl.Enabled = True
            oCtl.Visible = True
        Next
        For Each oCtl As Control In New Control() {butChargeCard, butDoNotCharge, lblChargeCard}
            oCtl.Enabled = False
            oCtl.Visible = False
        Next
        ' A credit shown in parentheses is not offered as the amount.
        Dim sAmount As String = If(txtNewAccountBalance.Text = "$0.00", "", txtNewAccountBalance.Text.Replace("$", "").Replace(",", ""))
        ' For example, "$1,234.50" becomes "1234.50" and "$0.00" becomes empty.
        If sAmount.Contains("(") Then sAmount = ""
        ' With the TaldeTo token, the amount goes into the TaldeTo box and the ordinary payment
        ' entry stays disabled. Otherwise the amount goes into the cash payment box.
        If m_bAllowTaldeToPayment Then
            grpTaldeTo.Enabled = True
            grpTaldeTo.Visible = True
            txtPaymentAmt.Enabled = False
            txtPaymentReference.Enabled = False
            butAddPayment.Enabled = False
            txtTaldeToAmount.Enabled = True
            butTaldeToPayment.Enabled = True
            txtTaldeToAmount.Text = sAmount
            txtPaymentAmt.Text = ""
            ' Preselects the TaldeTo card type by its exact description. If it is not listed,
            ' FirstOrDefault gives Nothing.
            cbPaymentType.SelectedItem = m_colPaymentTypeList.FirstOrDefault(Function(x) x.Description = "TaldeTo Credit Card")
        Else
            txtPaymentAmt.Text = sAmount
            cbPaymentType.SelectedItem = m_colPaymentTypeList.FirstOrDefault(Function(x) x.Description = "Cash")
        End If
    End Sub

    ''' <summary>
    ''' A new monitoring interval (7 to 90 days on a monitoring program, else 7 days to the
    ''' location's interval) moves the next service date to that many days from now.
    ''' </summary>
    Private Sub txtMonInt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMonInt.LostFocus
        Dim iValue As Integer
        ' The upper bound is 90 for monitoring programs and the location interval otherwise. The
        ' lower bound is 7.
        Dim iMax As Integer = If(m_oBusi.ProgramTypeID = PlusDomain.ProgramType.Monitoring, 90, m_iLocationMonitoringIntvl)
        ' For example, with a location interval of 30, any whole number from 7 to 30 is accepted
        ' and 31 is rejected.
        If Integer.TryParse(Me.txtMonInt.Text, iValue) AndAlso iValue <= iMax AndAlso iValue >= 7 Then
            m_oInvoiceItems.MonIntvl = iValue
            ' Date.Now keeps the time of day, so the new date is counted from the moment of the
            ' change, not from the invoice date.
            Me.dtNextServiceDate.Value = Date.Now.AddDays(iValue)
            Me.m_oBusi.NextServiceDate = Date.Now.AddDays(iValue)
            ' Makes SaveForm save the new interval to the client.
            m_bMonitorIntervalUpdated = True
            UpdateTotals()
        Else
            If m_oBusi.ProgramTypeID = PlusDomain.ProgramType.Monitoring Then
                MessageBox.Show(m_oClientData.LangResource.GetTextC(3600))
            Else
                MessageBox.Show(m_oClientData.LangResource.GetTextC(3601) & m_iLocationMonitoringIntvl.ToString & m_oClientData.LangResource.GetTextC(3602))
            End If
            ' A rejected value clears the box, leaving the interval and next service date
            ' unchanged.
            Me.txtMonInt.Text = ""
        End If
    End Sub

#End Region

End Class
