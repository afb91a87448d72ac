Imports PlusBusi.cQuickService
Imports PlusDomain
Imports PlusDataTransfer
Imports PlusResource

Partial Public Class fQSInvoice
    Inherits System.Windows.Forms.Form

    Private m_iClientLocationID As PlusDomain.LocationID = PlusDomain.LocationID.NULL
    Private m_iClientID As Long = -1

    Private m_colFeeList As New List(Of cFeeListLocClientDR)
    Private m_colPaymentTypeList As New List(Of cPaymentTypeListDR)
    Private m_colAdjustmentTypeList As New List(Of AdjustmentTypeDO)
    Private m_colServiceFeeXref As New List(Of cServiceFeeListLocationDR)  '20230420 US2814
    Private m_bDetailValid As Boolean = True   'until a row of the grid fails validation
    Private m_bAdjustmentValid As Boolean = True   'until a row of the grid fails validation
    Private m_bPaymentValid As Boolean = True   'until a row of the grid fails validation
    Private m_bApptModified As Boolean = False
    Private m_iNextInvoiceNumber As Integer = 0

    Private m_bAllowNonCCPayment As Boolean = False
    Private m_bAllowRemoveFinancialAssistancePayment As Boolean = False

    Private m_iOdometer As Integer = 0
    Private m_iSwapToOdometer As Integer = 0
    Private m_bMissedAppointment As Boolean = False
    Private m_bFormSaved As Boolean = False
    Private m_bMonitorIntervalUpdated = False
    Private m_dDefaultDate As Date = System.DateTime.Now

    Private m_bTaldeToPayment As Boolean = False
    Private bActiveCard As Boolean = False
    Public m_FeeList As String = ""
    Public bInvoiceDroppedOffline As Boolean = False
    Public bRecurringPay As Boolean = False

#Region "Properties"

#End Region


#Region "Procedures"

    Private Sub DisplayNextAppointmentDT()
        If Not m_oNextAppointment Is Nothing Then
            ' AUS and EU modes show the day before the month. Other modes show the month first.
            If m_oClientData.m_oAppConfig.isConfigModeAUSTest() _
            OrElse m_oClientData.m_oAppConfig.isConfigModeAUSProd() _
            OrElse m_oClientData.m_oAppConfig.isConfigModeEUTest() _
            OrElse m_oClientData.m_oAppConfig.isConfigModeEUProd() Then
                lblNextApptDT.Text = m_oNextAppointment.BeginDT.ToShortTimeString & " on " & m_oNextAppointment.BeginDT.ToString("dddd, dd MMMM, yyyy")
            Else
                lblNextApptDT.Text = m_oNextAppointment.BeginDT.ToShortTimeString & " on " & m_oNextAppointment.BeginDT.ToString("dddd, MMMM dd, yyyy")
            End If
        Else
            lblNextApptDT.Text = ""
            ' With no next appointment, the business object's appointment time is cleared to match
            ' the blank label.
            m_oBusi.NextAppointmentDT = Nothing
        End If
    End Sub

    Private Sub butCalendar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCalendar.Click

        Dim oForm As New fCalendar(m_oClientData)

        oForm.DateSelected = m_oBusi.NextServiceDate
        oForm.ShowDialog(Me)
        ' DateSelected is seeded with the current next-service date. If the calendar is closed
        ' without a new pick, that same date is passed back.
        m_oBusi.UpdateMonitorDaysByDate(oForm.DateSelected)

        oForm.Close()
        oForm = Nothing

        RefreshGrid()

    End Sub

    Private Sub dtNextServiceDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtNextServiceDate.ValueChanged
        ' 20230130 US2241 - Invoice display tweaks. Moved the manual date change out of a comment.
        If Not m_bAutoLoading And Not IsNothing(m_oBusi) Then
            'set flag when enabled. Flag prevents reset to default when user changes services
            m_oBusi.ManualServiceDate = dtNextServiceDate.Visible
            ' The paid-through label is rebuilt from the new date each time the user changes it.
            m_oBusi.NextServiceDate = dtNextServiceDate.Value
            lblPaidThru.Text = m_oBusi.QSUpdateNextServiceDate(m_oInvoiceItems)
        End If
    End Sub

    Private Sub SetNextServiceDateVisibility()
        ' When service-date editing is not allowed, the picker keeps its designer visibility.
        If Not m_bAllowEditServiceDate Then Return


        Select Case m_iServiceID
            Case CType(3, ServiceID), CType(16, ServiceID), CType(163, ServiceID)

                '20090209 monitoring services do not begin on final day of coverage
                ' Do not allow date changes when a monitoring service is added to an existing card account.
                If m_oInvoiceItems.ClientHasActiveCard Then
                    dtNextServiceDate.Visible = False
                    lblNextServiceDate.Visible = False
                Else
                    dtNextServiceDate.Visible = True
                    lblNextServiceDate.Visible = True
                    dtNextServiceDate.Enabled = True
                End If

            ' These services never show the date picker.
            Case CType(4, ServiceID), CType(18, ServiceID)
                dtNextServiceDate.Visible = False
                lblNextServiceDate.Visible = False

            Case Else
                'no need to show once the database is updated.
                dtNextServiceDate.Visible = False
                lblNextServiceDate.Visible = False

        End Select
    End Sub

    Private Sub txtOdometer_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOdometer.Leave
        Dim sMsg As String
        Dim iTemp As Integer = 0
        Dim iOrigOdometer As Integer
        Dim iNewOdometer As Integer

        If Not String.IsNullOrWhiteSpace(txtOdometer.Text) Then
            iOrigOdometer = m_iOdometer
            ' Text that does not parse as an Integer, such as a digit string too long for Integer,
            ' is passed to the validator as -1.
            iNewOdometer = If(Integer.TryParse(txtOdometer.Text, iTemp), iTemp, -1)
            sMsg = m_oBusi.ValidateStartingOdometer(iNewOdometer)
            If Not String.IsNullOrEmpty(sMsg) Then
                MsgBox(sMsg)
                txtOdometer.Text = ""
                txtOdometer.Focus()
            Else
                ' Portable breath test kits skip the comparison with the previous reading.
                If m_iServiceID <> ServiceID.PortableBreathTestKit Then
                    If txtOdometer.Text <> iNewOdometer Then txtOdometer.Text = iNewOdometer
                    ' The new reading is compared only when a previous reading above zero exists.
                    If iOrigOdometer > 0 Then
                        sMsg = m_oBusi.ValidateOdometer(iOrigOdometer, iNewOdometer)
                        If Not String.IsNullOrEmpty(sMsg) Then
                            ' Answering No discards the entry and returns focus. Answering Yes
                            ' keeps the new reading.
                            If MsgBox(sMsg, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                                txtOdometer.Text = ""
                                txtOdometer.Focus()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub txtOdometer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOdometer.TextChanged
        Dim i As Integer
        Dim s As String

        s = ""
        ' Only digits are kept, so "12a3" becomes "123". Setting Text raises this event again, and
        ' that second pass finds nothing to strip, so it stops.
        For i = 0 To txtOdometer.Text.Length - 1
            If PlusCommon.cFormatter.IsNumeric(txtOdometer.Text.Substring(i, 1)) Then s = s & txtOdometer.Text.Substring(i, 1)
        Next
        If txtOdometer.Text <> s Then
            txtOdometer.Text = s
            ' The caret moves to the end so typing carries on after the kept digits.
            txtOdometer.SelectionStart = s.Length
            Beep()
        End If
    End Sub

    Private Function CheckForMileageEntry() As Boolean
        'added code to restore check for Odometer entry to save
        'note will handle the validation of this better once finish restructuring codebase - 02/26/2020
        If (Not IsNumeric(txtOdometer.Text)) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.AllVehicleMileageMustBeEnteredNumerical))
            m_fMainForm.ShowStatus("")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' These payment type IDs count as card payments, and CheckForCardReferences requires a
    ''' reference for them.
    ''' </summary>
    Private Function IsCreditCard(iPaymentTypeID As PaymentTypeID) As Boolean
        Dim bCreditCard As Boolean = False
        If iPaymentTypeID = PaymentTypeID.AMERICAN_EXPRESS OrElse iPaymentTypeID = PaymentTypeID.DEBIT_CARD OrElse iPaymentTypeID = PaymentTypeID.MASTERCARD OrElse iPaymentTypeID = PaymentTypeID.CONTRACTOR_CARD OrElse
            iPaymentTypeID = PaymentTypeID.OTHER_CREDIT_CARD OrElse iPaymentTypeID = PaymentTypeID.VISA OrElse iPaymentTypeID = PaymentTypeID.CREDIT_CARD Then
            bCreditCard = True
        End If
        Return bCreditCard
    End Function

    ''' <summary>
    ''' This returns False at the first card payment with an empty reference. An empty grid returns
    ''' True.
    ''' </summary>
    Private Function CheckForCardReferences() As Boolean
        For Each drv As DataGridViewRow In dgvPayment.Rows
            Dim pmt As cPayment = CType(drv.DataBoundItem, cPayment)
            If IsCreditCard(pmt.PaymentTypeID) Then
                If String.IsNullOrEmpty(pmt.RefNo) Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function


    ''' <summary>
    ''' This returns the calendar-day offset that covers five weekdays. From Saturday, 6 days lands
    ''' on Friday, with Monday to Friday in between. From any other day, 7 days lands on the same
    ''' weekday next week, for example Monday to Monday.
    ''' </summary>
    Private Function CalculateFiveBusinessDays() As Integer
        Return If(Today.DayOfWeek = DayOfWeek.Saturday, 6, 7)
    End Function

    Private Sub BindMissedAppointmentFee()
        If m_bMissedAppointment Then
            ' Do not Add Missed Appt Fee if already automatically added.
            If Not m_oBusi.DetailItems.Any(Function(x) x.Description = "Missed Appt Charge") Then
                Dim qMissedAppFee = m_colFeeList.FirstOrDefault(Function(x) x.Description = "Missed Appt Charge")
                If qMissedAppFee Is Nothing Then Return
                Dim oDetailMissedApp As New cInvoiceDetail
                oDetailMissedApp.InvoiceDetailID = -1
                oDetailMissedApp.FeeID = qMissedAppFee.FeeID
                oDetailMissedApp.ServiceID = qMissedAppFee.ServiceID
                oDetailMissedApp.Qty = qMissedAppFee.Qty
                oDetailMissedApp.Description = qMissedAppFee.Description
                oDetailMissedApp.BasePrice = qMissedAppFee.Price
                oDetailMissedApp.UnitPrice = qMissedAppFee.Price
                oDetailMissedApp.Taxed = qMissedAppFee.Taxable
                oDetailMissedApp.AutoPopulated = True
                ' Outside the USA the fee line may have a quantity of zero, which lets the fee be
                ' waived.
                oDetailMissedApp.AllowZeroQuantity = IIf(Not IsUsa(), True, False) '20090604 Adding ability to waive missed appointment fee in aus
                m_oBusi.DetailItems.Add(oDetailMissedApp)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The constructor only stores its arguments. No data is loaded here.
    ''' </summary>
    Public Sub New(ByVal fMainForm As fMain,
                   ByVal oClientData As PlusClientData.IClientData,
                   ByVal oServiceID As ServiceID,
                   ByVal oQuickServiceItems As QSInvoiceItems)
        MyBase.New()

        ' IsMdiContainer is set before InitializeComponent, so child forms can be hosted from the
        ' start.
        IsMdiContainer = True
        InitializeComponent()

        m_fMainForm = fMainForm
        m_oClientData = oClientData
        m_iServiceID = oServiceID
        m_oInvoiceItems = oQuickServiceItems
    End Sub

#End Region

    Private Sub cbPaymentType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPaymentType.SelectedIndexChanged
        'US4268  As a Plus user, I want to process payments for a client against a credit card not on file
        ' An if/else statement has been added and moved the first statement out of the_Click Procedure
        If cbPaymentType.SelectedItem.Description = "TaldeTo Credit Card" Then
            txtPaymentAmt.Enabled = False
            txtPaymentReference.Enabled = False
            butAddPayment.Enabled = False
            txtTaldeToAmount.Enabled = True
            butTaldeToPayment.Enabled = True
            ' A balance of "$0.00" leaves the box empty. Otherwise "$" and "," are removed, so
            ' "$1,234.50" becomes "1234.50". A parenthesised (negative) balance such as "($25.00)"
            ' leaves the box empty, so no amount is offered.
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
            ' The TaldeTo box is reset only when TaldeTo payments are allowed.
            If m_bAllowTaldeToPayment Then
                txtTaldeToAmount.Enabled = False
                butTaldeToPayment.Enabled = False
                txtTaldeToAmount.Text = ""
            End If
            ' The same balance-to-amount rules as the TaldeTo box apply to the ordinary payment
            ' amount.
            txtPaymentAmt.Text = If(txtNewAccountBalance.Text = "$0.00", "", txtNewAccountBalance.Text.Replace("$", ""))
            txtPaymentAmt.Text = txtPaymentAmt.Text.Replace(",", "")
            If txtPaymentAmt.Text.Contains("(") Then
                txtPaymentAmt.Text = ""
            End If
        End If
    End Sub

    Private Sub fQSInvoice_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Every close request, including the window's close box, is cancelled until the invoice
        ' has been saved.
        If Not m_bFormSaved Then
            e.Cancel = True
        End If
    End Sub

    Private Sub Handle_CreditCardPaymentApproved(ByVal sender As Object, ByVal sReferenceNumber As String, ByVal oReturn As cTaldeToReturn) Handles m_oCreditCardSwipe.CreditCardPaymentApproved
        ' The card reader may raise this event off the UI thread. The handler re-runs itself on
        ' the UI thread with the same arguments, then returns, so the payment is added once and
        ' only from the UI thread.
        If Me.InvokeRequired Then
            Dim d As New CreditCardPaymentApproved_Handler_Callback(AddressOf Handle_CreditCardPaymentApproved)
            Me.Invoke(d, New Object() {sender, sReferenceNumber, oReturn})
            Return
        End If
        Dim payment As cPayment = New cPayment()
        With payment
            .PaymentID = -1
            ' Payments are dated with the time captured when the form was created, not the time of
            ' approval.
            .PaymentDT = m_dDefaultDate
            'US4268  As a Plus user, I want to process payments for a client against a credit card not on file
            'Changed to numeric check and decimal
            If (IsNumeric(txtTaldeToAmount.Text)) Then
                ' The amount is read from the TaldeTo box when approval arrives, so that box must
                ' still hold the charged amount at this point. It is cleared only after the
                ' payment is added.
                .Amt = CDec(txtTaldeToAmount.Text)
            Else
                .Amt = 0D
            End If
            .PaymentTypeID = PaymentTypeID.TaldeTo
            .Description = "TaldeTo Credit Card Payment"
            .RefNo = sReferenceNumber
        End With
        ' References longer than 20 characters keep only their first 20. For example, a
        ' 26-character reference is stored as its first 20 characters.
        If payment.RefNo.Length > 20 Then payment.RefNo = payment.RefNo.Substring(0, 20)
        m_oBusi.Payments.Add(payment)
        RaiseEvent DebugPrint(String.Format("Adding payment: RefNo={0}, Description={1}, Amt={2}", payment.RefNo, payment.Description, payment.Amt))
        dgvPayment.Refresh()
        dgvPayment.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
        'reset back to the original state
        txtTaldeToAmount.Text = ""

        '4/29/08 check if the taldeTo web service could store recurring billing
        '6/19/09 - added oReturn.GateID < 796 OrElse and checking response to store to document id
        '10/7/09 - this call will prevent saving of cards repeatedly
        '40417 - changed parameter to logged in user website
        If m_oClientData.LSWebService.CheckForRecurringBillingSave(m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID) Then


            ' The offer to store the card for recurring billing is made only for the two
            ' immobilization services, and only after the web service allows it.
            If ServiceID = PlusDomain.ServiceID.VehicleImmobilization OrElse ServiceID = PlusDomain.ServiceID.VehicleImmobilizationReset Then

                '11/17/08 check if there is already card on file by taldeTo - if so do not ask about saving card.
                ' check if the card is already saved via taldeTo
                '8-10-10 40417 change last parameter to website level
                '20100816 moved here as testing error that the VehicleInfo does not exist when this is performed in StoreTaldeToDiscountFromClient
                If m_oClientData.LSWebService.CheckForActiveOrOnFileCards(m_oClientData.DataWebSession, m_oInvoiceItems.ClientID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID) _
                = False Then


                    '20120622 added prompt to store recurring billing
                    If (MessageBox.Show("Is the authorized signer of the card present and do they want to store this card to the client's account?", "Authorized Signer Present?", MessageBoxButtons.YesNo) = DialogResult.Yes) Then

                        '4/25/08
                        '20100825 changed vehicle id to string of vehicle id
                        m_oClientData.LSWebService.StoreRecurringBillingFromClient(m_oClientData.DataWebSession, oReturn.GateID, oReturn.CCLastFour, oReturn.CardType, m_oClientData.LoginDR.WebUserID, VehicleID.ToString, System.DateTime.Now.ToString, m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID, m_iClientID)

                    End If

                End If

            End If

        End If

    End Sub

    Private Sub Handle_CreditCardChargeOnFileApproved(ByVal sender As Object, ByVal sReferenceNumber As String) Handles m_oChargeCardOnFile.CreditCardChargeOnFileApproved

        ' Same UI-thread marshalling as the swiped-card handler.
        If Me.InvokeRequired Then
            Dim d As New CreditCardChargeOnFileApproved_Handler_Callback(AddressOf Handle_CreditCardChargeOnFileApproved)
            Me.Invoke(d, New Object() {sender, sReferenceNumber})
            Return
        End If

        Dim payment As cPayment = New cPayment()

        With payment
            .PaymentID = -1
            .PaymentDT = m_dDefaultDate
            ' The amount comes from the charge-on-file form as it stands at approval.
            If (IsNumeric(m_oChargeCardOnFile.PaymentAmount)) Then
                .Amt = m_oChargeCardOnFile.PaymentAmount
            Else
                .Amt = 0D
            End If
            .PaymentTypeID = PaymentTypeID.TaldeTo
            .Description = "TaldeTo Credit Card Payment"
            .RefNo = sReferenceNumber
        End With
        ' Same 20-character cut as swiped-card references.
        If payment.RefNo.Length > 20 Then payment.RefNo = payment.RefNo.Substring(0, 20)
        m_oBusi.Payments.Add(payment)
        RaiseEvent DebugPrint(String.Format("Adding payment: RefNo={0}, Description={1}, Amt={2}", payment.RefNo, payment.Description, payment.Amt))
        dgvPayment.Refresh()
        dgvPayment.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
        'reset back to the original state
        txtPaymentAmt.Text = ""

        'Allow them to use charge on file button again once done for first time
        butChargeCard.Enabled = True
        butDoNotCharge.Enabled = True


    End Sub

    Private Sub Handle_CreditCardChargeOnFileFailed(sender As Object) Handles m_oChargeCardOnFile.CreditCardChargeOnFileFailed

        If Me.InvokeRequired Then
            Dim d As New CreditCardChargeOnFileFailed_Handler_Callback(AddressOf Handle_CreditCardChargeOnFileFailed)
            Me.Invoke(d, New Object() {sender})
            Return
        End If

        'show payment type panel
        lblPaymentReference.Enabled = True
        lblPaymentReference.Visible = True
        txtPaymentReference.Enabled = True
        txtPaymentReference.Visible = True
        butAddPayment.Enabled = True
        butAddPayment.Visible = True
        cbPaymentType.Enabled = True
        cbPaymentType.Visible = True
        lblPaymentType.Visible = True
        lblPaymentType.Enabled = True
        txtPaymentAmt.Enabled = True
        txtPaymentAmt.Visible = True
        lblPaymentAmt.Enabled = True
        lblPaymentAmt.Visible = True

        'hide stuff for charge on file
        butChargeCard.Visible = False
        butChargeCard.Enabled = False
        butDoNotCharge.Visible = False
        butDoNotCharge.Enabled = False
        lblChargeCard.Visible = False
        lblChargeCard.Enabled = False

        'US4268  As a Plus user, I want to process payments for a client against a credit card not on file
        If m_bAllowTaldeToPayment Then
            grpTaldeTo.Enabled = True
            grpTaldeTo.Visible = True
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
            ' If TaldeTo payments are allowed, the TaldeTo type is preselected, otherwise Cash. If
            ' no type with that description exists, the selection stays as it was. When the
            ' selection does change, SelectedIndexChanged runs and repeats the field setup.
            Dim oTaldeToType = m_colPaymentTypeList.Where(Function(oPayments) oPayments.Description = "TaldeTo Credit Card").FirstOrDefault
            If oTaldeToType IsNot Nothing Then cbPaymentType.SelectedItem = oTaldeToType
        Else
            txtPaymentAmt.Enabled = True
            txtPaymentReference.Enabled = True
            butAddPayment.Enabled = True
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
            Dim oCashType = m_colPaymentTypeList.Where(Function(oPayments) oPayments.Description = "Cash").FirstOrDefault
            If oCashType IsNot Nothing Then cbPaymentType.SelectedItem = oCashType
        End If
    End Sub

    Private Sub Handle_CreditCardChargeOnFileCancelled(sender As Object) Handles m_oChargeCardOnFile.CreditCardChargeOnFileCancelled

        If Me.InvokeRequired Then
            Dim d As New CreditCardChargeOnFileCancelled_Handler_Callback(AddressOf Handle_CreditCardChargeOnFileCancelled)
            Me.Invoke(d, New Object() {sender})
            Return
        End If

        'Allow charge on file buttons to be used again
        butChargeCard.Enabled = True
        butDoNotCharge.Enabled = True

    End Sub

    Private Sub butChargeCard_Click(sender As Object, e As EventArgs) Handles butChargeCard.Click

        'US4268  As a Plus user, I want to process payments for a client against a credit card not on file
        'Added Next 5 lines
        If txtNewAccountBalance.Text = "$0.00" Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(3620))
            Return
        End If

        ' A new form is made on each click. Because the field is WithEvents, the approved, failed
        ' and cancelled handlers move to the new instance.
        m_oChargeCardOnFile = New fChargeCardOnFile
        m_oChargeCardOnFile.ClientID = m_iClientID
        m_oChargeCardOnFile.BrandID = m_oClientData.LoginDR.BrandId
        m_oChargeCardOnFile.WebUserID = m_oClientData.LoginDR.WebUserID

        '3/7/2021 cannot convert money format to decimal type; remove the $ and , from amount
        Dim sMoneyString As String = txtNewAccountBalance.Text
        sMoneyString = sMoneyString.Replace("$", "")
        sMoneyString = sMoneyString.Replace(",", "")
        m_oChargeCardOnFile.PaymentAmount = CType(sMoneyString, Decimal)
        m_oChargeCardOnFile.MaxValue = CType(sMoneyString, Decimal)

        ' Show is modeless, so this method returns at once. The buttons stay disabled until the
        ' approved or cancelled handler turns them back on, or the failed handler hides them.
        butChargeCard.Enabled = False
        butDoNotCharge.Enabled = False
        m_oChargeCardOnFile.Show()

    End Sub

End Class
