' Drives the invoice form for one service visit: the constructor gives every state field a default
' and binds the form to the main form, the MDI parent, the client data and the service form, and
' SetupDisplay then localizes captions and shows or hides the odometer and gateway controls by
' client type and service. The appointment, calendar and next-service-date handlers write into
' m_oBusi and redraw their labels. The odometer handlers keep the box numeric and pass entries
' through m_oBusi's validators. Payment handlers build cPayment rows, add them to m_oBusi.Payments
' and refresh dgvPayment. Most handlers use m_oBusi without a null check, so it must be assigned
' before those events can fire.
Imports PlusResource
Imports PlusCommon
Imports PlusDomain
Imports PlusDataTransfer
Imports PlusClientData


Partial Public Class fInvoice
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Defaults are assigned before InitializeComponent, so control events raised while the
    ''' designer code builds the form already find the lists and flags set. The -1 IDs mean no
    ''' client or location is attached yet, and m_dDefaultDate is captured once here to serve as
    ''' every payment date and as the base for appointment defaults.
    ''' </summary>
    Public Sub New(ByVal fMainForm As fMain, ByVal fMdiParent As Form, ByVal oClientData As IClientData, ByVal fServiceForm As fServiceR)
        m_iClientLocationID = -1
        m_iClientID = -1
        m_bClientHasActiveCard = False
        m_colFeeList = New List(Of cFeeListLocClientDR)
        m_colPaymentTypeList = New List(Of cPaymentTypeListDR)
        m_colAdjustmentTypeList = New List(Of PlusDomain.AdjustmentTypeDO)
        m_colServiceFeeXref = New List(Of cServiceFeeListLocationDR)
        m_bDetailValid = True
        m_bAdjustmentValid = True
        m_bPaymentValid = True
        m_bApptModified = False
        m_iNextInvoiceNumber = 0
        m_bAllowNonCCPayment = False
        m_bAllowRemoveFinancialAssistancePayment = False
        m_iOdometer = 0
        m_bIndigent = Nothing
        m_dtProgEOPEligibleDate = Nothing
        m_dDefaultDate = Date.Now
        m_bTaldeToPayment = False
        bActiveCard = False
        m_bMonitorIntervalUpdated = False
        m_dMonitoringRate = Nothing
        m_FeeList = ""
        bRecurringPay = False
        m_bAllowNSDChange = True
        AdditionalPayments = New List(Of cPayment)
        LockServiceType = False

        m_fMainForm = fMainForm
        InitializeComponent()
        ' The form becomes an MDI child only after its controls exist; the client data and service
        ' form references are kept for the later dialogs and gateway calls.
        Me.MdiParent = fMdiParent
        m_oClientData = oClientData
        m_fServiceForm = fServiceForm
    End Sub

    ''' <summary>
    ''' Reads m_iClientTypeID, m_iServiceID and m_bAllowTaldeToPayment, so those must be set before
    ''' this runs; every caption comes from the language resource instead of designer text.
    ''' </summary>
    Private Sub SetupDisplay()
        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Rates_Taxes_Fees)
        lblAdjustmentAmt.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Amount)
        lblAdjustmentInfo.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Adjustment_Info)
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

        ' HMU clients never see the odometer; every other client type does.
        If m_iClientTypeID = PlusDomain.ClientTypeID.HMU Then
            lblOdometer.Visible = False
            txtOdometer.Visible = False
        Else
            lblOdometer.Visible = True
            txtOdometer.Visible = True
        End If

        ' Swap-to odometer appears only for gas swaps by clients that are not HMU clients.
        If m_iClientTypeID <> PlusDomain.ClientTypeID.HMU AndAlso m_iServiceID = PlusDomain.ServiceID.SWAP_GAS Then
            lblSwapToOdometer.Visible = True
            txtSwapToOdometer.Visible = True
        Else
            lblSwapToOdometer.Visible = False
            txtSwapToOdometer.Visible = False
        End If

        If m_iClientTypeID = PlusDomain.ClientTypeID.HMU Then
            ' HMU clients have the odometer hidden. Seeding "1" lets CheckForMileageEntry's
            ' IsNumeric test pass for them.
            txtOdometer.Text = 1
        End If

        ' Any alert left from an earlier load is cleared.
        lblAlertText.Text = ""


        ' The gateway payment group is shown only when m_bAllowTaldeToPayment is set;
        ' cbPaymentType_SelectedIndexChanged checks the same flag before resetting that group's
        ' controls.
        If Not m_bAllowTaldeToPayment Then
            grpTaldeTo.Visible = False
        Else
            grpTaldeTo.Visible = True
        End If

    End Sub


    ''' <summary>
    ''' m_bApptModified is set even when the dialog was skipped or closed without an appointment.
    ''' </summary>
    Private Sub butNextAppt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butNextAppt.Click
        Call CreateNextAppointment()
        Call DisplayNextAppointmentDT()
        m_bApptModified = True
    End Sub
    Private Sub CreateNextAppointment()
        ' The dialog opens when there is no service form, or when the service form's
        ' CheckServiceTimeDifference returns True; otherwise the click does nothing.
        If (m_fServiceForm Is Nothing) OrElse m_fServiceForm.CheckServiceTimeDifference() Then
            Dim fAppt As New fAppointment(m_fMainForm, m_oClientData, m_fServiceForm, m_iClientID, m_iClientLocationID)
            fAppt.FromInvoice = True
            fAppt.CurrentServiceID = m_iServiceID

            ' For a new appointment, a gas swap books against the new vehicle and every other
            ' service against the current one.
            If m_oNextAppointment Is Nothing Then
                If m_iServiceID = PlusDomain.ServiceID.SWAP_GAS Then
                    fAppt.VehicleID = m_lNewVehicleID
                Else
                    fAppt.VehicleID = m_lVehicleID
                End If

                ' The default is the next service date when it is later than m_dDefaultDate,
                ' otherwise 30 days after m_dDefaultDate; an earlier or unset NextServiceDate
                ' therefore lands the default 30 days out.
                If m_oBusi.NextServiceDate > m_dDefaultDate Then
                    fAppt.DefaultDate = m_oBusi.NextServiceDate
                Else
                    fAppt.DefaultDate = m_dDefaultDate.AddDays(30)
                End If
            Else
                ' An existing appointment is passed back in, so the dialog edits it instead of
                ' creating another.
                fAppt.Appointment = m_oNextAppointment
            End If

            fAppt.ShowDialog(Me)

            ' If the dialog returns no appointment, the previous one and NextAppointmentDT stay as
            ' they were; after a first booking the button caption switches to Update.
            If (fAppt.Appointment IsNot Nothing) Then
                m_oNextAppointment = fAppt.Appointment
                m_oBusi.NextAppointmentDT = Me.m_oNextAppointment.BeginDT
                butNextAppt.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Update)
            End If
            fAppt.Dispose()

        End If
    End Sub
    ''' <summary>
    ''' The AUS and EU config modes put the day before the month ("dd MMMM"); all others use "MMMM
    ''' dd". With no appointment the label is cleared and NextAppointmentDT is reset to
    ''' Date.MinValue.
    ''' </summary>
    Private Sub DisplayNextAppointmentDT()

        If Not m_oNextAppointment Is Nothing Then
            If (m_oClientData.m_oAppConfig.isConfigModeAUSTest OrElse m_oClientData.m_oAppConfig.isConfigModeAUSProd OrElse m_oClientData.m_oAppConfig.isConfigModeEUTest OrElse m_oClientData.m_oAppConfig.isConfigModeEUProd) Then
                lblNextApptDT.Text = m_oNextAppointment.BeginDT.ToShortTimeString() & " on " & (m_oNextAppointment.BeginDT.ToString("dddd, dd MMMM, yyyy"))
            Else
                lblNextApptDT.Text = m_oNextAppointment.BeginDT.ToShortTimeString() & " on " & (m_oNextAppointment.BeginDT.ToString("dddd, MMMM dd, yyyy"))
            End If

        Else
            lblNextApptDT.Text = ""
            m_oBusi.NextAppointmentDT = Date.MinValue
        End If

    End Sub

    ''' <summary>
    ''' The calendar opens on the current next service date, and whatever DateSelected holds when it
    ''' closes goes to UpdateMonitorDaysByDate; RefreshGrid then redraws the invoice with the
    ''' recalculated values.
    ''' </summary>
    Private Sub butCalendar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCalendar.Click

        Dim olfCal As New fCalendar(m_oClientData)

        olfCal.DateSelected = m_oBusi.NextServiceDate
        olfCal.ShowDialog(Me)
        m_oBusi.UpdateMonitorDaysByDate(olfCal.DateSelected)

        olfCal.Close()
        olfCal = Nothing

        RefreshGrid()

    End Sub

    Private Sub dtNextServiceDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtNextServiceDate.ValueChanged
        ' Skipped while m_bAutoLoading is set, so values written during loading do not count as
        ' user edits, and while m_oBusi does not exist yet.
        If Not m_bAutoLoading And Not IsNothing(m_oBusi) Then
            ' ManualServiceDate follows the picker's visibility, which
            ' SetNextServiceDateVisibility decides.
            m_oBusi.ManualServiceDate = dtNextServiceDate.Visible
            m_oBusi.NextServiceDate = dtNextServiceDate.Value

            ' The date format handed to UpdateNextServiceDate is month-first by default and
            ' day-first in the AUS and EU modes; the text it returns becomes the paid-through
            ' label.
            Dim updatedDateFormat As String = "M/d/yyyy"
            If (m_oClientData.m_oAppConfig.isConfigModeAUSProd OrElse m_oClientData.m_oAppConfig.isConfigModeAUSTest OrElse m_oClientData.m_oAppConfig.isConfigModeEUProd OrElse m_oClientData.m_oAppConfig.isConfigModeEUTest) Then
                updatedDateFormat = "d/M/yyyy"
            End If

            lblPaidThru.Text = m_oBusi.UpdateNextServiceDate(m_oVehicleSnapshot, m_bClientHasActiveCard, m_bAllowNSDChange, m_oClientData.IsOnline(), updatedDateFormat)

        End If
    End Sub
    ''' <summary>
    ''' Changes nothing when m_bAllowEditServiceDate is False. When editing is allowed, the picker
    ''' and its label are shown and enabled only for winter service calls, key log-ins and device
    ''' calibrations on clients without an active card; all other cases hide them.
    ''' </summary>
    Private Sub SetNextServiceDateVisibility()

        Dim oSnapshotDR As cOfflineSnapshotDR = m_oClientData.GetDataLocation(Me.m_iClientLocationID, 0).GetSnapshotsForClient(Me.m_iClientID).FirstOrDefault()

        If Me.m_bAllowEditServiceDate Then

            Select Case m_iServiceID
                Case PlusDomain.ServiceID.WINTER_SERVICE_CALL, PlusDomain.ServiceID.KEY_LOG_IN, PlusDomain.ServiceID.DEVICE_CALIBRATION
                    If Not m_bClientHasActiveCard Then
                        dtNextServiceDate.Visible = True
                        lblNextServiceDate.Visible = True
                        dtNextServiceDate.Enabled = True
                    Else
                        dtNextServiceDate.Visible = False
                        lblNextServiceDate.Visible = False
                    End If

                Case PlusDomain.ServiceID.LIMITED_TIME_SERVICE, PlusDomain.ServiceID.PROGRAM_REGULAR_SERVICE
                    dtNextServiceDate.Visible = False
                    lblNextServiceDate.Visible = False

                Case Else
                    dtNextServiceDate.Visible = False
                    lblNextServiceDate.Visible = False

            End Select

        End If
    End Sub


#Region "Odometer Events"

    ''' <summary>
    ''' A blank box resets m_iOdometer to 0; m_iOdometer is read here as the previous reading but is
    ''' not written on the non-blank path.
    ''' </summary>
    Private Sub txtOdometer_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOdometer.Leave


        If String.IsNullOrWhiteSpace(txtOdometer.Text) Then

            m_iOdometer = 0

        Else

            Dim iTmp As Integer = 0
            Dim iPreviousOdometer As Integer = m_iOdometer
            ' Text that does not parse as an Integer is passed to ValidateStartingOdometer as -1;
            ' any non-empty message rejects the entry, clears the box and returns focus to it.
            Dim iNewOdometer As Integer = If(Integer.TryParse(txtOdometer.Text, iTmp), iTmp, -1)
            Dim strMessage As String = m_oBusi.ValidateStartingOdometer(iNewOdometer)

            If Not String.IsNullOrEmpty(strMessage) Then

                MsgBox(strMessage)
                Me.txtOdometer.Text = ""
                txtOdometer.Focus()

                Return

            End If


            ' Key-card loads skip both the rewrite of the box and the change check against the
            ' previous reading.
            If m_iServiceID <> PlusDomain.ServiceID.LOAD_KEY_CARD Then

                ' The box is rewritten with the parsed value whenever the comparison finds the
                ' text and the number different.
                If txtOdometer.Text <> iNewOdometer Then

                    txtOdometer.Text = CStr(iNewOdometer)

                End If

                'If there is no previous odometer, don't do a +1 change
                'warning check.
                If iPreviousOdometer > 0 Then

                    ' A non-empty message from ValidateOdometer asks for confirmation: No clears
                    ' the box and refocuses it, Yes keeps the entry.
                    strMessage = m_oBusi.ValidateOdometer(iPreviousOdometer, iNewOdometer)

                    If Not String.IsNullOrEmpty(strMessage) Then

                        If MsgBox(strMessage, MsgBoxStyle.YesNo) = MsgBoxResult.No Then

                            txtOdometer.Text = ""
                            txtOdometer.Focus()

                        End If

                    End If

                End If

            End If

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Each character is kept only if cFormatter.IsNumeric accepts it, so "12a4" becomes "124". The
    ''' caret moves to the end and a beep marks the removal. Assigning Text raises TextChanged
    ''' again, but that second pass finds nothing to strip and stops.
    ''' </summary>
    Private Sub txtOdometer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOdometer.TextChanged

        Dim strCurrently As String = ""
        For i As Integer = 0 To txtOdometer.Text.Length - 1
            If cFormatter.IsNumeric(txtOdometer.Text.Substring(i, 1)) Then
                strCurrently &= txtOdometer.Text.Substring(i, 1)
            End If
        Next
        If txtOdometer.Text <> strCurrently Then
            txtOdometer.Text = strCurrently
            txtOdometer.SelectionStart = strCurrently.Length
            Beep()
        End If

    End Sub


    ''' <summary>
    ''' On failure it shows the localized message, clears the main form's status text and returns
    ''' False; HMU clients pass because SetupDisplay seeds their hidden box with 1.
    ''' </summary>
    Private Function CheckForMileageEntry() As Boolean

        If Not IsNumeric(txtOdometer.Text) Then

            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.You_must_enter_a_valid_mileage_number))
            m_fMainForm.ShowStatus("")
            Return False

        Else
            Return True

        End If

    End Function
    ''' <summary>
    ''' Classifies payment types that need a reference number; CheckForCardReferences is its caller
    ''' here.
    ''' </summary>
    Private Function IsCreditCard(ByVal iPaymentTypeID As PlusDomain.PaymentTypeID) As Boolean

        Select Case iPaymentTypeID

            ' TaldeToCreditCard counts as a card type, so gateway payments also need a reference.
            Case PlusDomain.PaymentTypeID.CREDIT_CARD, PlusDomain.PaymentTypeID.RECURRING_BILLING, PlusDomain.PaymentTypeID.CC_CHARGE_ON_FILE, PlusDomain.PaymentTypeID.MC_CHARGE_ON_FILE, PlusDomain.PaymentTypeID.VISA_CHARGE_ON_FILE, PlusDomain.PaymentTypeID.CC_RECURRING, PlusDomain.PaymentTypeID.TaldeToCreditCard
                Return True

            Case Else
                Return False

        End Select
    End Function
    ''' <summary>
    ''' Returns False at the first card-type row with an empty RefNo, and True when no row fails or
    ''' the grid is empty; every row's DataBoundItem must be a cPayment, or the cast throws.
    ''' </summary>
    Private Function CheckForCardReferences() As Boolean

        For Each dgvRow As DataGridViewRow In dgvPayment.Rows
            Dim oPayment As cPayment = CType(dgvRow.DataBoundItem, cPayment)

            If Me.IsCreditCard(oPayment.PaymentTypeID) AndAlso String.IsNullOrEmpty(oPayment.RefNo) Then

                Return False

            End If

        Next

        Return True
    End Function

    ''' <summary>
    ''' Counts in calendar days from today: a Saturday gives 6, every other day gives 7.
    ''' </summary>
    Private Function CalculateFiveBusinessDays() As Integer

        If Today.DayOfWeek = DayOfWeek.Saturday Then
            Return 6
        Else
            Return 7
        End If

    End Function

#Region "Missed Appointment Fee"

    ''' <summary>
    ''' Runs only when m_dtMissedAppointment is not null, and returns early when a detail with the
    ''' "Missed Appt Charge" description is already on the invoice, so repeated calls never add a
    ''' second fee.
    ''' </summary>
    Private Sub BindMissedAppointmentFee()

        If Not cNull.IsNullVal(m_dtMissedAppointment) Then

            For Each invDetail As cInvoiceDetail In m_oBusi.DetailItems

                If invDetail.Description = "Missed Appt Charge" Then

                    Return

                End If

            Next

            ' m_colFeeList must hold a fee with exactly this description. Otherwise oFeeDef is
            ' Nothing and no fee is added.
            Dim oFeeDef As cFeeListLocClientDR = m_colFeeList.FirstOrDefault(Function(x) x.Description = "Missed Appt Charge")
            If oFeeDef Is Nothing Then
                Return
            End If

            ' InvoiceDetailID -1 marks the row as new; base and unit price both start at the fee
            ' list price, and AutoPopulated flags the row as added by code.
            Dim oInvDetail As New cInvoiceDetail()
            oInvDetail.InvoiceDetailID = -1
            oInvDetail.FeeID = oFeeDef.FeeID
            oInvDetail.ServiceID = oFeeDef.ServiceID
            oInvDetail.Qty = oFeeDef.Qty
            oInvDetail.Description = oFeeDef.Description
            oInvDetail.BasePrice = oFeeDef.Price
            oInvDetail.UnitPrice = oFeeDef.Price
            oInvDetail.Taxed = oFeeDef.Taxable
            oInvDetail.AutoPopulated = True

            m_oBusi.DetailItems.Add(oInvDetail)

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Whichever path is chosen, its amount box is prefilled from the new account balance: "$0.00"
    ''' gives an empty box, other values lose "$" and ",", so "$1,234.50" becomes "1234.50", and a
    ''' balance shown in parentheses also leaves the box empty.
    ''' </summary>
    Private Sub cbPaymentType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPaymentType.SelectedIndexChanged

        ' A TaldeTo payment is entered only through the gateway path, so the manual amount,
        ' reference and Add controls are disabled.
        If cbPaymentType.SelectedItem.Description = "TaldeTo Credit Card" Then
            txtPaymentAmt.Enabled = False
            txtPaymentReference.Enabled = False
            butAddPayment.Enabled = False
            txtTaldeToAmount.Enabled = True
            butTaldeToPayment.Enabled = True
            txtTaldeToAmount.Text = If(txtNewAccountBalance.Text = "$0.00", "", txtNewAccountBalance.Text.Replace("$", ""))
            txtTaldeToAmount.Text = txtTaldeToAmount.Text.Replace(",", "")
            txtPaymentAmt.Text = ""
            If txtTaldeToAmount.Text.Contains("(") Then
                txtTaldeToAmount.Text = ""
            End If
        Else
            txtPaymentAmt.Enabled = True
            txtPaymentReference.Enabled = True
            butAddPayment.Enabled = True
            ' The TaldeTo controls are reset only when that payment path is enabled.
            If m_bAllowTaldeToPayment Then
                txtTaldeToAmount.Enabled = False
                butTaldeToPayment.Enabled = False
                txtTaldeToAmount.Text = ""
            End If
            txtPaymentAmt.Text = If(txtNewAccountBalance.Text = "$0.00", "", txtNewAccountBalance.Text.Replace("$", ""))
            txtPaymentAmt.Text = txtPaymentAmt.Text.Replace(",", "")
            If txtPaymentAmt.Text.Contains("(") Then
                txtPaymentAmt.Text = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Gateway approvals can arrive on another thread; the handler then re-enters itself on the UI
    ''' thread through Invoke with the same arguments and returns, so the payment is added exactly
    ''' once.
    ''' </summary>
    Private Sub Handle_CreditCardPaymentApproved(ByVal sender As Object, ByVal sReferenceNumber As String, ByVal oReturn As cTaldeToReturn) Handles m_oCreditCardSwipe.CreditCardPaymentApproved

        Dim oCallback As CreditCardPaymentApproved_Handler_Callback
        If Me.InvokeRequired Then
            oCallback = New CreditCardPaymentApproved_Handler_Callback(AddressOf Handle_CreditCardPaymentApproved)
            Me.Invoke(oCallback, New Object() {sender, sReferenceNumber, oReturn})
            Return
        End If

        Dim oPayment As New cPayment()
        With oPayment
            .PaymentID = -1
            .PaymentDT = m_dDefaultDate
            ' The amount is read from txtTaldeToAmount before that box is cleared below;
            ' non-numeric text records a payment of 0.
            If IsNumeric(txtTaldeToAmount.Text) Then
                .Amt = CDec(txtTaldeToAmount.Text)
            Else
                .Amt = 0D
            End If
            .PaymentTypeID = PlusDomain.PaymentTypeID.TaldeTo_CreditCardPayment
            .Description = "TaldeTo Credit Card Payment"
            .RefNo = sReferenceNumber
        End With

        ' Reference numbers are cut to their first 20 characters before the payment is stored.
        If oPayment.RefNo.Length > 20 Then
            oPayment.RefNo = oPayment.RefNo.Substring(0, 20)
        End If

        m_oBusi.Payments.Add(oPayment)
        RaiseEvent DebugPrint(String.Format("Adding payment: RefNo={0}, Description={1}, Amt={2}", oPayment.RefNo, oPayment.Description, oPayment.Amt))

        ' The grid is refreshed and its columns resized so the new payment row shows up at once.
        dgvPayment.Refresh()
        dgvPayment.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
        txtTaldeToAmount.Text = ""

        ' Saving the card for recurring billing is offered only when online, when the web
        ' service's check passes, for install or reinstall services, when the client has no active
        ' or on-file card, and when the user answers Yes; the gateway ID, last four digits and
        ' card type come from the approval result.
        If m_oClientData.IsOnline() AndAlso m_oClientData.LSWebService.CheckForRecurringBillingSave(m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID) Then
            If ServiceID = PlusDomain.ServiceID.INSTALL OrElse ServiceID = PlusDomain.ServiceID.REINSTALL Then
                If Not m_oClientData.LSWebService.CheckForActiveOrOnFileCards(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID) AndAlso DialogResult.Yes = MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.Save_Card_For_Recurring_Billing), m_oClientData.LangResource.GetTextC(ResTextClient.Recurring_Billing), MessageBoxButtons.YesNo) Then
                    m_oClientData.LSWebService.StoreRecurringBillingFromClient(m_oClientData.DataWebSession, oReturn.GateID, oReturn.CCLastFour, oReturn.CardType, CStr(m_oClientData.LoginDR.WebUserID), VehicleID.ToString(), Date.Now.ToString(), m_oClientData.GetLocationIDCur(), m_oClientData.GetJurisdictionID(), CStr(m_iClientID))
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Follows the same UI-thread marshaling and 20-character reference limit as the gateway
    ''' handler, but takes the amount from m_oChargeCardOnFile.PaymentAmount, with 0 when it is not
    ''' numeric.
    ''' </summary>
    Private Sub Handle_CreditCardChargeOnFileApproved(ByVal sender As Object, ByVal sReferenceNumber As String) Handles m_oChargeCardOnFile.CreditCardChargeOnFileApproved

        Dim oCallback As CreditCardChargeOnFileApproved_Handler_Callback
        If Me.InvokeRequired Then
            oCallback = New CreditCardChargeOnFileApproved_Handler_Callback(AddressOf Handle_CreditCardChargeOnFileApproved)
            Me.Invoke(oCallback, New Object() {sender, sReferenceNumber})
            Return
        End If

        Dim oPayment As New cPayment()
        With oPayment
            .PaymentID = -1
            .PaymentDT = m_dDefaultDate
            If IsNumeric(m_oChargeCardOnFile.PaymentAmount) Then
                .Amt = m_oChargeCardOnFile.PaymentAmount
            Else
                .Amt = 0D
            End If
            .PaymentTypeID = PlusDomain.PaymentTypeID.TaldeTo_CreditCardPayment
            .Description = "TaldeTo Credit Card Payment"
            .RefNo = sReferenceNumber
        End With

        If oPayment.RefNo.Length > 20 Then
            oPayment.RefNo = oPayment.RefNo.Substring(0, 20)
        End If

        m_oBusi.Payments.Add(oPayment)
        RaiseEvent DebugPrint(String.Format("Adding payment: RefNo={0}, Description={1}, Amt={2}", oPayment.RefNo, oPayment.Description, oPayment.Amt))

        dgvPayment.Refresh()
        dgvPayment.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
        txtPaymentAmt.Text = ""
        ' The charge and do-not-charge buttons are enabled again once the approved payment has
        ' been recorded.
        butChargeCard.Enabled = True
        butDoNotCharge.Enabled = True

    End Sub

End Class
