' Keeps the invoice form's detail, adjustment and payment grids and its totals boxes in step with
' the business object m_oBusi. Button handlers build new detail lines, adjustments or payments and
' add them to m_oBusi's collections. Grid edits and m_oBusi's AdjustmentUpdated, PaymentUpdated
' and TotalsUpdated events all lead to UpdateTotals, which rereads the computed amounts into the
' text boxes and prefills the next payment amount. Each grid's row-validation handler sets one of
' three validity flags, and EnableSave enables saving only when all three are true. Grant and
' financial-assistance payment rules apply only when m_oBusi is a SELTEZA.cInvoice.
Option Explicit On

Imports PlusDataTransfer
Imports PlusCommon.cFormatter
Imports PlusCommon
Imports System.Drawing.Printing
Imports PlusDomain
Imports PlusResource
Imports System.Drawing

Partial Public Class fInvoice
    Inherits System.Windows.Forms.Form

#Region "Datagrid View Events"

    ''' <summary>
    ''' Acts only on clicks in the column whose name equals the localized Remove text, and only when
    ''' the row index is 0 or more, so clicks on the header row are ignored.
    ''' </summary>
    Private Sub dgvPayment_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPayment.CellContentClick
        Try
            If Me.dgvPayment.Columns(e.ColumnIndex).Name = m_oClientData.LangResource.GetTextC(ResTextClient.Remove) Then
                If e.RowIndex >= 0 Then
                    Dim oPayment As cPayment
                    oPayment = CType(dgvPayment.Rows(e.RowIndex).DataBoundItem, cPayment)

                    If TypeOf m_oBusi Is SELTEZA.cInvoice Then
                        Dim oInvoice As SELTEZA.cInvoice = CType(m_oBusi, SELTEZA.cInvoice)

                        'Business rules
                        'invoice
                        '  cannot remove grant payment
                        '  can only remove financial assistance payment when allowed
                        RaiseEvent DebugPrint(String.Format("Removing payment: RefNo ={0}, Description={1}, Amt={2}",
                                              oPayment.RefNo, oPayment.Description, oPayment.Amt))

                        ' On a SELTEZA invoice, a grant payment can never be removed. A payment
                        ' found in AdditionalPayments can be removed only when
                        ' m_bAllowRemoveFinancialAssistancePayment is set. Either refusal shows a
                        ' message and returns before the grid is touched.
                        If oPayment.PaymentTypeID = oInvoice.GrantPaymentTypeID OrElse _
                            (AdditionalPayments.Contains(oPayment) AndAlso Not m_bAllowRemoveFinancialAssistancePayment) Then
                            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CannotRemovePayment))
                            Return
                        End If
                    End If

                    ' Payment row validation is detached while the bound list changes, so it does
                    ' not run in the middle of a removal, and is attached again after the removal.
                    RemoveHandler Me.dgvPayment.RowValidated, AddressOf Me.dgvPayment_RowValidated

                    ' A TaldeTo card payment is never removed here; the user only sees the
                    ' calibration message.
                    If oPayment.PaymentTypeID = PlusDomain.PaymentTypeID.TaldeTo_CreditCardPayment AndAlso Me.dgvPayment.Columns(e.ColumnIndex).Name = m_oClientData.LangResource.GetTextC(ResTextClient.Remove) Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ErrorCannotRemoveCalibration))
                    Else
                        ' Removes from the bound list by grid row index, so the grid's row order
                        ' must match the list order.
                        CType(Me.dgvPayment.DataSource, System.Collections.IList).RemoveAt(e.RowIndex)
                    End If

                    AddHandler Me.dgvPayment.RowValidated, AddressOf Me.dgvPayment_RowValidated
                End If
            End If
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the fee selected in cbFee. If a detail line with that FeeID already exists, its
    ''' quantity goes up by one; otherwise a new line is built from the matching fee-list entry.
    ''' Selecting the same fee twice therefore gives one line with its quantity raised, not two
    ''' lines.
    ''' </summary>
    Private Sub butAddService_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAddService.Click
        Try
            Dim iFeeSelected As Integer = cbFee.SelectedItem.FeeID

            Dim oDetail As cInvoiceDetail = m_oBusi.DetailItems.FirstOrDefault(Function(x) x.FeeID = iFeeSelected)

            If oDetail Is Nothing Then
                Dim oFeeDR As cFeeListLocClientDR = m_colFeeList.FirstOrDefault(Function(x) x.FeeID = CInt(cbFee.SelectedItem.FeeID))
                Dim oItemNew As New cInvoiceDetail
                With oItemNew
                    ' Every item created in this form starts with ID -1, as adjustments and
                    ' payments do below.
                    .InvoiceDetailID = -1
                    .FeeID = oFeeDR.FeeID
                    .ServiceID = oFeeDR.ServiceID
                    .Qty = oFeeDR.Qty
                    .Description = oFeeDR.Description
                    .BasePrice = oFeeDR.Price
                    .UnitPrice = oFeeDR.Price
                    .Taxed = oFeeDR.Taxable
                    .AutoPopulated = True
                    ' Zero quantity is allowed on this auto-populated line only when IsUsa is
                    ' false, which is in the AUS and EU configuration modes.
                    .AllowZeroQuantity = IIf(Not IsUsa(), True, False)

                End With
                m_oBusi.DetailItems.Add(oItemNew)

                oDetail = oItemNew
            Else
                oDetail.Qty = oDetail.Qty + 1
            End If

            ' With a positive monitoring rate, rows whose first cell is exactly one of the two
            ' monitoring descriptions have their third cell overwritten. Daily gets the rate and
            ' monthly gets the rate times 30, so a rate of 2.50 gives 75.00. This runs after every
            ' add, so any value typed into those cells is replaced.
            If m_dMonitoringRate.HasValue AndAlso m_dMonitoringRate > 0 Then
                For Each oRow As DataGridViewRow In dgvDetail.Rows
                    If oRow.Cells(0).Value = "Daily Monitoring FC100" Then
                        oRow.Cells(2).Value = m_dMonitoringRate
                    End If
                    If oRow.Cells(0).Value = "Monthly Monitoring FC100" Then
                        oRow.Cells(2).Value = m_dMonitoringRate * 30
                    End If
                Next
            End If

            'FORCE REFRESH ON GRID
            dgvDetail.Refresh()
            ' The business object's totals are recomputed first, then the form's UpdateTotals
            ' copies them into the text boxes; in the reverse order the boxes would show the old
            ' amounts.
            Me.m_oBusi.UpdateTotals()

            UpdateTotals()

        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Builds an adjustment from the amount box, note and selected type. A non-numeric amount is
    ''' stored as 0.
    ''' </summary>
    Private Sub butAddAdjustment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAddAdjustment.Click
        lblAdjustmentError.Text = ""
        Try
            Dim oItem As New cAdjustment
            With oItem
                .AdjustmentID = -1
                If IsNumeric(txtAdjustmentAmt.Text) Then
                    .Amt = CDec(txtAdjustmentAmt.Text)
                Else
                    .Amt = 0
                End If
                .Note = txtAdjustmentNote.Text
                .Description = CStr(Me.cbAdjustmentType.SelectedItem.Description)
                .AdjustmentTypeID = Me.cbAdjustmentType.SelectedItem.AdjustmentTypeID
                .Factor = Me.cbAdjustmentType.SelectedItem.Factor
            End With

            Try
                ' A negative amount with adjustment type value 5 is refused with the
                ' supervisor-override message, and the inputs are kept. If CDbl throws, for
                ' example on an empty amount, the error is swallowed and the adjustment is added
                ' with Amt 0.
                If Me.cbAdjustmentType.SelectedValue = 5 AndAlso CDbl(txtAdjustmentAmt.Text) < 0 Then
                    lblAdjustmentError.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SupervisorOverride)
                    Return
                End If

            Catch ex As Exception

            End Try

            ' The input boxes are reset only after the item has been added.
            Me.m_oBusi.Adjustments.Add(oItem)
            dgvAdjustment.Refresh()
            dgvAdjustment.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
            Me.txtAdjustmentAmt.Text = ""
            Me.cbAdjustmentType.SelectedIndex = 0
            Me.txtAdjustmentNote.Text = ""
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try

    End Sub

    Private Sub AddPayment()
        ' Goes ahead only when there is no service form or its CheckServiceTimeDifference returns
        ' true. Otherwise the method does nothing and the user gets no message here.
        If m_fServiceForm Is Nothing OrElse m_fServiceForm.CheckServiceTimeDifference Then

            ' Credit-card payment types must have a reference number before a payment is created.
            If IsCreditCard(CType(cbPaymentType.SelectedItem.PaymentTypeID, PlusDomain.PaymentTypeID)) Then
                If String.IsNullOrEmpty(txtPaymentReference.Text) Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.EnterPaymentRef))
                    Return
                End If
            End If


            Dim oItem As New cPayment
            With oItem
                .PaymentID = -1
                ' The payment is dated with m_dDefaultDate rather than the current time.
                .PaymentDT = m_dDefaultDate
                If IsNumeric(txtPaymentAmt.Text) Then
                    ' A non-numeric amount is stored as 0 rather than rejected.
                    .Amt = CDec(txtPaymentAmt.Text)
                Else
                    .Amt = 0
                End If
                .Description = CStr(Me.cbPaymentType.SelectedItem.Description)
                .PaymentTypeID = CInt(Me.cbPaymentType.SelectedItem.PaymentTypeID)
                .RefNo = txtPaymentReference.Text
            End With


            Me.m_oBusi.Payments.Add(oItem)


            RaiseEvent DebugPrint(String.Format("Adding payment: RefNo={0}, Description={1}, Amt={2}",
                                  oItem.RefNo, oItem.Description, oItem.Amt))

            dgvPayment.Refresh()
            dgvPayment.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
            ' The entry fields are cleared and the type goes back to the first item, ready for the
            ' next payment.
            Me.txtPaymentAmt.Text = ""
            Me.cbPaymentType.SelectedIndex = 0
            Me.txtPaymentReference.Text = ""
        End If
    End Sub

    Private Sub butAddPayment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAddPayment.Click
        Try
            AddPayment()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub AddTaldeToPayment()
        ' The swipe form is opened modelessly with the amount text that UpdateTotals prepared.
        ' Show returns at once, so this method neither waits for nor adds a payment.
        m_oCreditCardSwipe = New fCreditCardSwipe(m_fMainForm, m_oClientData)
        With m_oCreditCardSwipe
            .ClientLocationID = Me.m_iClientLocationID
            .ClientID = Me.m_iClientID
            .sAmountDue = Me.txtTaldeToAmount.Text
        End With
        m_oCreditCardSwipe.Show()
    End Sub

    Private Sub butTaldeToPayment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butTaldeToPayment.Click
        Try
            AddTaldeToPayment()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' This handler and the two that follow all refresh the displayed totals when the business
    ''' object reports a change.
    ''' </summary>
    Private Sub m_oMgr_AdjustmentUpdated(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oBusi.AdjustmentUpdated
        Try
            UpdateTotals()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub m_oMgr_PaymentUpdated(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oBusi.PaymentUpdated
        Try
            UpdateTotals()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub m_oMgr_TotalsUpdated(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oBusi.TotalsUpdated
        Try
            UpdateTotals()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub UpdateTotals()
        ' AUS and EU configuration modes (the same set that makes IsUsa false) show the next
        ' service date as day/month; all others use month/day.
        Dim sDateFormat As String = "M/d/yyyy"
        If m_oClientData.m_oAppConfig.isConfigModeAUSProd OrElse
            m_oClientData.m_oAppConfig.isConfigModeAUSTest() OrElse
            m_oClientData.m_oAppConfig.isConfigModeEUProd() OrElse
            m_oClientData.m_oAppConfig.isConfigModeEUTest Then
            sDateFormat = "d/M/yyyy"
        End If

        lblPaidThru.Text = m_oBusi.UpdateNextServiceDate(m_oVehicleSnapshot, m_bClientHasActiveCard, m_bAllowNSDChange, m_oClientData.IsOnline, sDateFormat)

        ' m_bAutoLoading is true while the boxes and the date picker are filled by code, and false
        ' again afterwards.
        m_bAutoLoading = True
        txtSubtotal.Text = cFormatter.RoundCurrency(Me.m_oBusi.TaxableAmt + Me.m_oBusi.NonTaxAmt).ToString("C")
        txtTaxes.Text = cFormatter.RoundCurrency(m_oBusi.TotalTax).ToString("C")
        txtPreviousBalance.Text = cFormatter.RoundCurrency(m_oBusi.PrevBal).ToString("C")
        ' The invoice total shown includes the previous balance.
        txtInvoiceTotal.Text = cFormatter.RoundCurrency(Me.m_oBusi.InvoiceAmt + Me.m_oBusi.PrevBal).ToString("C")
        txtTotalAdjustments.Text = cFormatter.RoundCurrency(m_oBusi.TotalAdjustment).ToString("C")
        txtTotalPayments.Text = cFormatter.RoundCurrency(m_oBusi.TotalPayment).ToString("C")
        ' New balance = invoice amount + previous balance − payments + adjustments. For example,
        ' 100 + 20 − 50 + (−10) = 60. The text box shows the rounded value, while
        ' m_dAccountBalance keeps the unrounded one.
        txtNewAccountBalance.Text = cFormatter.RoundCurrency(Me.m_oBusi.InvoiceAmt + Me.m_oBusi.PrevBal - Me.m_oBusi.TotalPayment + Me.m_oBusi.TotalAdjustment).ToString("C")
        m_dAccountBalance = Me.m_oBusi.InvoiceAmt + Me.m_oBusi.PrevBal - Me.m_oBusi.TotalPayment + Me.m_oBusi.TotalAdjustment
        ' The date picker is left unchanged when no next service date is set.
        If Not cNull.IsNullVal(m_oBusi.NextServiceDate) Then
            dtNextServiceDate.Value = m_oBusi.NextServiceDate
        End If


        m_bAutoLoading = False

        If TypeOf m_oBusi Is SELTEZA.cInvoice Then
            Dim oInvoice As SELTEZA.cInvoice = DirectCast(m_oBusi, SELTEZA.cInvoice)

            ' The grant message appears when there is a grant balance or any grant payment total;
            ' otherwise the alert text is cleared.
            If oInvoice.GrantBalance <> 0 Or oInvoice.GrantTotalPaymentAmount <> 0 Then
                Me.lblAlertText.Text = String.Concat(m_oClientData.LangResource.GetTextC(ResTextClient.GrantAmountApplied), oInvoice.GrantTotalPaymentAmount.ToString("C"), m_oClientData.LangResource.GetTextC(ResTextClient.GrantAmountBalance), oInvoice.GrantBalance.ToString("C"), m_oClientData.LangResource.GetTextC(ResTextClient.GrantTxt3))
            Else
                Me.lblAlertText.Text = ""
            End If
            dgvPayment.Refresh()
        End If

        If Me.grpTaldeTo.Visible Then
            ' Prefills the card amount from the new balance. "$0.00" becomes empty, and the dollar
            ' sign and commas are stripped, so "$1,234.50" becomes "1234.50". A balance shown in
            ' parentheses (a negative amount in that format) leaves the box empty.
            Me.txtTaldeToAmount.Text = If(Me.txtNewAccountBalance.Text = "$0.00", "", Me.txtNewAccountBalance.Text.Replace("$", ""))
            Me.txtTaldeToAmount.Text = Me.txtTaldeToAmount.Text.Replace(",", "")

            If Me.txtTaldeToAmount.Text.Contains("(") Then
                txtTaldeToAmount.Text = ""
            End If
        Else
            ' The same prefill rules apply to the ordinary payment amount when the card group is
            ' hidden.
            Me.txtPaymentAmt.Text = If(Me.txtNewAccountBalance.Text = "$0.00", "", Me.txtNewAccountBalance.Text.Replace("$", ""))
            Me.txtPaymentAmt.Text = Me.txtPaymentAmt.Text.Replace(",", "")

            If Me.txtPaymentAmt.Text.Contains("(") Then
                txtPaymentAmt.Text = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' For each detail line whose fee is marked QuantityLinked in the service-fee cross-reference,
    ''' sets the quantity to DaysPaid when DaysPaid is above 0. For example, DaysPaid of 30 sets the
    ''' quantity to 30, and 0 leaves it alone. Totals are then recomputed and shown.
    ''' </summary>
    Private Sub RefreshGrid()
        For Each dgvRow As DataGridViewRow In Me.dgvDetail.Rows

            Dim oDetail As cInvoiceDetail = DirectCast(dgvRow.DataBoundItem, cInvoiceDetail)

            Dim oService As cServiceFeeListLocationDR = m_colServiceFeeXref.FirstOrDefault(Function(y) y.FeeID = oDetail.FeeID)


            If oService IsNot Nothing Then
                If oService.QuantityLinked AndAlso m_oBusi.DaysPaid > 0 Then
                    oDetail.Qty = m_oBusi.DaysPaid
                End If
            End If
        Next

        Me.dgvDetail.Refresh()
        Me.m_oBusi.UpdateTotals()


        UpdateTotals()
    End Sub

    Private Sub dgvDetail_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvDetail.CellValidating
        Try
            ' An empty value in column 1 is rejected and focus stays in the cell.
            If e.ColumnIndex = 1 AndAlso e.FormattedValue Is "" Then
                e.Cancel = True
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.InvoiceEmptyQuantity))
            End If

            ' Column 2 values are parsed with currency style, so "$0.00" parses as 0. For
            ' auto-populated lines, 0 or less is rejected unless m_bAllowZeroQuantiesForDefaults
            ' is set.
            If e.ColumnIndex = 2 Then
                Dim oInvoiceDetail As cInvoiceDetail = DirectCast(dgvDetail.Rows(e.RowIndex).DataBoundItem, cInvoiceDetail)
                If m_bAllowZeroQuantiesForDefaults = False Then
                    If oInvoiceDetail.AutoPopulated And (Double.Parse(CStr(e.FormattedValue), Globalization.NumberStyles.Currency) <= 0) Then
                        e.Cancel = True
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.InvoiceAllowZeroQuantity))
                    Else
                        e.Cancel = False
                    End If
                End If
            End If
        Catch ex As Exception
            ' Text that cannot be parsed ends up here and is also rejected.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.InvoiceUnableQuantity))
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Returns false for the AUS and EU configuration modes and true for all others.
    ''' </summary>
    Private Function IsUsa() As Boolean
        Dim bIsUsa As Boolean = True

        If m_oClientData.m_oAppConfig.isConfigModeAUSProd OrElse
           m_oClientData.m_oAppConfig.isConfigModeAUSTest() OrElse
           m_oClientData.m_oAppConfig.isConfigModeEUProd() OrElse
           m_oClientData.m_oAppConfig.isConfigModeEUTest Then
            bIsUsa = False
        End If
        Return bIsUsa
    End Function

    Private Sub dgvDetail_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDetail.CellValueChanged
        ' Every cell change reruns RefreshGrid, including changes made by code, such as the
        ' monitoring-rate cells set when a service is added.
        RefreshGrid()
    End Sub

    Private Sub dgvDetail_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDetail.RowValidated
        Try
            ' The flag is reset to true, then cleared at the first invalid detail line; later
            ' lines are not checked.
            m_bDetailValid = True
            For Each oItem As DataGridViewRow In dgvDetail.Rows
                Dim oDetail As cInvoiceDetail
                oDetail = CType(oItem.DataBoundItem, cInvoiceDetail)
                If Not oDetail.IsValid Then
                    m_bDetailValid = False
                    Exit For
                End If
            Next

            EnableSave()

            dgvDetail.Refresh()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same first-failure scan as the detail grid, but for adjustments.
    ''' </summary>
    Private Sub dgvAdjustment_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvAdjustment.RowValidated
        Try
            m_bAdjustmentValid = True
            For Each oItem As DataGridViewRow In dgvAdjustment.Rows
                Dim oAdjustment As cAdjustment
                oAdjustment = CType(oItem.DataBoundItem, cAdjustment)
                If Not oAdjustment.IsValid Then
                    m_bAdjustmentValid = False
                    Exit For
                End If
            Next

            EnableSave()

            dgvAdjustment.Refresh()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' On a SELTEZA invoice, entering any cell of a grant payment row makes that row read-only, so
    ''' grant payments cannot be edited.
    ''' </summary>
    Private Sub dgvPayment_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPayment.CellEnter
        Dim oPayment As cPayment
        oPayment = CType(dgvPayment.Rows(e.RowIndex).DataBoundItem, cPayment)

        If TypeOf m_oBusi Is SELTEZA.cInvoice Then
            Dim oInvoice As SELTEZA.cInvoice = CType(m_oBusi, SELTEZA.cInvoice)
            If oPayment.PaymentTypeID = oInvoice.GrantPaymentTypeID Then
                dgvPayment.CurrentCell.ReadOnly = True
                dgvPayment.Rows(e.RowIndex).ReadOnly = True
            End If
        End If
    End Sub

    Private Sub dgvPayment_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPayment.RowValidated
        Try
            m_bPaymentValid = True
            ' Payments are checked only on a SELTEZA invoice, and grant payments are skipped; for
            ' other invoice types the flag stays true.
            If TypeOf m_oBusi Is SELTEZA.cInvoice Then
                Dim oInvoice As SELTEZA.cInvoice = CType(m_oBusi, SELTEZA.cInvoice)
                For Each oItem As DataGridViewRow In dgvPayment.Rows
                    Dim oPayment As cPayment = CType(oItem.DataBoundItem, cPayment)
                    If (Not oPayment.IsValid) AndAlso oPayment.PaymentTypeID <> oInvoice.GrantPaymentTypeID Then
                        m_bPaymentValid = False
                        Exit For
                    End If
                Next
            End If

            EnableSave()

            dgvPayment.Refresh()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try

    End Sub

    Private Sub EnableSave()
        ' Saving is enabled only while the detail, adjustment and payment flags are all true. Each
        ' flag is updated only by its own grid's RowValidated handler.
        If m_bDetailValid AndAlso m_bAdjustmentValid AndAlso m_bPaymentValid Then
            butSave.Enabled = True
        Else
            butSave.Enabled = False
        End If
    End Sub


#End Region

End Class
