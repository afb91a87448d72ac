' Keeps the invoice form's totals, payment entry and save checks in step with the invoice business
' object held in m_oBusi. Its AdjustmentUpdated, PaymentUpdated and TotalsUpdated events all
' funnel into UpdateTotals, which writes the currency boxes, stores the account balance and
' prefills the next payment amount from the new balance. Detail-grid edits run RefreshGrid, which
' ties quantities to paid days, recomputes the business totals and derives the paid-through and
' next-service dates. Per-grid validity flags decide through EnableSave whether Save is enabled,
' and butSave_Click runs CheckSaveWarnings before SaveForm.
Imports PlusClientData
Imports PlusCommon
Imports PlusDataTransfer
Imports PlusDeviceHandler.Device
Imports PlusDomain
Imports PlusResource
Imports TalvaTix.fClientMain
Imports PlusClientHelper
Imports PlusBusi
Imports System.Threading
Imports System.Globalization
Imports Ionic.Zip

Partial Public Class fHmuInvoice
    Inherits System.Windows.Forms.Form

    Private Sub AddPayment()
        ' A credit-card payment type needs a reference number; without one, nothing is added.
        If IsCreditCard(cbPaymentType.SelectedItem.PaymentTypeID) AndAlso String.IsNullOrEmpty(txtPaymentReference.Text) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.NeedReferenceNumber))
            Exit Sub
        End If

        Dim newPayment As New cPayment
        With newPayment
            .PaymentID = -1
            .PaymentDT = m_dDefaultDate
            ' Non-numeric amount text, including an empty box, still adds a payment, but with an
            ' amount of zero.
            If IsNumeric(txtPaymentAmt.Text) Then
                .Amt = CDec(txtPaymentAmt.Text)
            Else
                .Amt = 0
            End If
            .Description = cbPaymentType.SelectedItem.Description
            .PaymentTypeID = cbPaymentType.SelectedItem.PaymentTypeID
            .RefNo = txtPaymentReference.Text
        End With

        m_oBusi.Payments.Add(newPayment)

        RaiseEvent DebugPrint(String.Format("Adding payment: RefNo={0}, Description={1}, Amt={2}", newPayment.RefNo, newPayment.Description, newPayment.Amt))

        dgvPayment.Refresh()
        dgvPayment.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)

        ' The entry boxes are cleared and the type combo goes back to its first item so the next
        ' payment starts blank.
        txtPaymentAmt.Text = ""
        cbPaymentType.SelectedIndex = 0
        txtPaymentReference.Text = ""

    End Sub

    Private Sub butAddPayment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAddPayment.Click
        Try
            AddPayment()
        Catch Ex As Exception
            m_oClientData.LogException(Ex, False)
        End Try
    End Sub

    Private Sub AddTaldeToPayment()
        ' Each click builds a new swipe form and shows it modelessly. The amount due is passed as
        ' the text that UpdateTotals prefilled into txtTaldeToAmount.
        m_oCreditCardSwipe = New fCreditCardSwipe(m_fMainForm, m_oClientData)
        With m_oCreditCardSwipe
            .ClientLocationID = m_iClientLocationID
            .ClientID = m_iClientID
            .sAmountDue = txtTaldeToAmount.Text
        End With

        m_oCreditCardSwipe.Show()
    End Sub

    Private Sub butTaldeToPayment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butTaldeToPayment.Click
        Try
            AddTaldeToPayment()
        Catch Ex As Exception
            m_oClientData.LogException(Ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Adjustment, payment and totals changes raised by m_oBusi all end in UpdateTotals. Errors are
    ''' logged instead of being shown to the user.
    ''' </summary>
    Private Sub m_oMgr_AdjustmentUpdated(ByVal sender As Object, ByVal e As EventArgs) Handles m_oBusi.AdjustmentUpdated
        Try
            UpdateTotals()
        Catch Ex As Exception
            m_oClientData.LogException(Ex, False)
        End Try
    End Sub

    Private Sub m_oMgr_PaymentUpdated(ByVal sender As Object, ByVal e As EventArgs) Handles m_oBusi.PaymentUpdated
        Try
            UpdateTotals()
        Catch Ex As Exception
            m_oClientData.LogException(Ex, False)
        End Try
    End Sub

    Private Sub m_oMgr_TotalsUpdated(ByVal sender As Object, ByVal e As EventArgs) Handles m_oBusi.TotalsUpdated
        Try
            UpdateTotals()
        Catch Ex As Exception
            m_oClientData.LogException(Ex, False)
        End Try
    End Sub

    Private Sub UpdateTotals()
        ' The flag is raised only while the total boxes and the date picker are written. The grant
        ' and prefill steps below run with it cleared.
        m_bAutoLoading = True

        txtSubtotal.Text = cFormatter.RoundCurrency(m_oBusi.TaxableAmt + m_oBusi.NonTaxAmt).ToString("C")
        txtTaxes.Text = cFormatter.RoundCurrency(m_oBusi.TotalTax).ToString("C")
        txtPreviousBalance.Text = cFormatter.RoundCurrency(m_oBusi.PrevBal).ToString("C")
        txtInvoiceTotal.Text = cFormatter.RoundCurrency(m_oBusi.InvoiceAmt + m_oBusi.PrevBal).ToString("C")
        txtTotalAdjustments.Text = cFormatter.RoundCurrency(m_oBusi.TotalAdjustment).ToString("C")
        txtTotalPayments.Text = cFormatter.RoundCurrency(m_oBusi.TotalPayment).ToString("C")
        ' New balance = invoice + previous balance − payments + adjustments. For example, 100 + 20
        ' − 50 + (−10) gives 60.00.
        txtNewAccountBalance.Text = cFormatter.RoundCurrency(m_oBusi.InvoiceAmt + m_oBusi.PrevBal - m_oBusi.TotalPayment + m_oBusi.TotalAdjustment).ToString("C")

        ' The unrounded balance is kept for CheckSaveWarnings, which warns when it is above zero
        ' and no payment rows exist.
        m_dAccountBalance = m_oBusi.InvoiceAmt + m_oBusi.PrevBal - m_oBusi.TotalPayment + m_oBusi.TotalAdjustment

        If cNull.IsNullVal(m_oBusi.NextServiceDate) = False Then
            dtNextServiceDate.Value = m_oBusi.NextServiceDate
        End If

        m_bAutoLoading = False

        ' Only this invoice subtype carries grant figures. The alert label shows them whenever
        ' either the grant balance or the grant payment total is non-zero.
        If TypeOf m_oBusi Is SELTEZA.cInvoice Then
            Dim oMN As SELTEZA.cInvoice = CType(m_oBusi, SELTEZA.cInvoice)
            If oMN.GrantBalance <> 0 Or oMN.GrantTotalPaymentAmount <> 0 Then
                lblAlertText.Text = m_oClientData.LangResource.GetTextC(ResTextClient.GrantBalance) & oMN.GrantTotalPaymentAmount.ToString("C") & m_oClientData.LangResource.GetTextC(ResTextClient.GrantBalanceAppliedLBL) & oMN.GrantBalance.ToString("C") & m_oClientData.LangResource.GetTextC(ResTextClient.GrantBalanceAppliedLBL2)
            Else
                lblAlertText.Text = ""
            End If
            dgvPayment.Refresh()
        End If

        If grpTaldeTo.Visible = True Then
            ' The prefill strips the formatted balance back to a plain number. For example,
            ' "$1,234.50" becomes "1234.50", and "$0.00" leaves the box empty. The same steps at
            ' 139 fill txtPaymentAmt when the group box is hidden.
            txtTaldeToAmount.Text = If(txtNewAccountBalance.Text = "$0.00", "", txtNewAccountBalance.Text.Replace("$", ""))
            txtTaldeToAmount.Text = txtTaldeToAmount.Text.Replace(",", "")
            ' A balance shown in parentheses is negative, so no amount is suggested.
            If txtTaldeToAmount.Text.Contains("(") Then  'Credit Balance
                txtTaldeToAmount.Text = ""
                Exit Sub
            End If
        Else
            txtPaymentAmt.Text = If(txtNewAccountBalance.Text = "$0.00", "", txtNewAccountBalance.Text.Replace("$", ""))
            txtPaymentAmt.Text = txtPaymentAmt.Text.Replace(",", "")

            If txtPaymentAmt.Text.Contains("(") Then
                txtPaymentAmt.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' The loop order matters: each row first takes its quantity from DaysPaid, and only then can a
    ''' monitor row overwrite DaysPaid. A monitor row earlier in the grid therefore feeds linked
    ''' rows that come after it.
    ''' </summary>
    Private Sub RefreshGrid()
        Dim oRow As DataGridViewRow

        For Each oRow In dgvDetail.Rows
            Dim oItem As cInvoiceDetail = DirectCast(oRow.DataBoundItem, cInvoiceDetail)

            Dim oXref As cServiceFeeListLocationDR = m_colServiceFeeXref.FirstOrDefault(Function(x) x.ServiceFeeID = oItem.ServiceFeeID)

            ' A linked fee only follows DaysPaid when DaysPaid is positive; otherwise its typed
            ' quantity stays.
            If oXref IsNot Nothing AndAlso oXref.QuantityLinked AndAlso m_oBusi.DaysPaid > 0 Then
                oItem.Qty = m_oBusi.DaysPaid
            End If

            If oItem.ServiceID = CType(291, ServiceID) Then 'MMU Monitor Months
                m_oBusi.DaysPaid = m_DefaultMonIntvl * oItem.Qty   '!!! Need 30 days/month as this goes into MMUPaidToDT which is AddDays to MMUPaidToDT below
            End If

            If oItem.ServiceID = CType(293, ServiceID) Then 'MMU Monitor Days
                m_oBusi.DaysPaid = oItem.Qty
            End If
        Next

        dgvDetail.Refresh()
        ' Business totals are recomputed after the quantity changes so that UpdateTotals and the
        ' paid-to date both see the new figures.
        m_oBusi.UpdateTotals()

        '8/4/15 New formula for how many days they pay for....

        m_oBusi.MMUPaidToDT = m_oBusi.BeginPaidToDT.AddDays(m_oBusi.DaysPaid)

        ' The unit code converts the monitor interval to days. An unknown code keeps a multiplier
        ' of 1, the same as "D".
        Dim tmpMultiplier As Integer = 1
        Select Case m_oServiceItems.MMU_MonitorIntervalUnit
            Case "D"
                tmpMultiplier = 1
            Case "M"
                tmpMultiplier = m_DefaultMonIntvl
            Case "Y"
                tmpMultiplier = 365
        End Select
        ' For example, an interval of 2 with unit "D" gives today + 3 days − 1 second, which is
        ' 23:59:59 two days from today.
        Dim endOfInvoiceCoverage As DateTime = DateTime.Today.AddDays(m_oServiceItems.MMU_MonitorInterval * tmpMultiplier + 1).AddSeconds(-1)

        '3/30/15 Must extend the Next service date based on the interval unit
        Dim endOfServiceNextDate As DateTime = DateTime.Today.AddDays(m_oServiceItems.MMU_MonitorInterval * tmpMultiplier + 1).AddSeconds(-1)

        ' In the Else branch, the paid-to date plus " 11:59pm" is implicitly converted back to a
        ' DateTime, so the next service date lands at the end of that day.
        If endOfServiceNextDate > endOfInvoiceCoverage Then endOfServiceNextDate = endOfInvoiceCoverage Else endOfServiceNextDate = m_oBusi.MMUPaidToDT.ToShortDateString & " 11:59pm"

        m_oServiceItems.MMU_NextServiceDate = endOfServiceNextDate

        ' A next service date before the year 2000 is treated as unset and replaced with the end
        ' of today.
        If m_oServiceItems.MMU_NextServiceDate.Year < 2000 Then m_oServiceItems.MMU_NextServiceDate = DateTime.Now.ToShortDateString & " 11:59pm"

        ' A client with an active card gets the full interval coverage end, whatever was set
        ' above.
        If m_oServiceItems.ClientHasActiveCard Then
            m_oServiceItems.MMU_NextServiceDate = endOfInvoiceCoverage.ToShortDateString & " 11:59pm"
        End If

        dtNextServiceDate.Value = m_oServiceItems.MMU_NextServiceDate

        lblPaidThru.Text = "Client is currently paid until " & m_oBusi.BeginPaidToDT.ToShortDateString & ". Client will now be paid through " & m_oBusi.MMUPaidToDT.ToShortDateString & ""
        lblPaidThru.Text &= vbNewLine & " This invoice will extend service until " & m_oServiceItems.MMU_NextServiceDate.ToShortDateString

    End Sub

    ''' <summary>
    ''' The column index is checked first: column 1 rejects an empty service-fee choice, and column
    ''' 2 checks the quantity.
    ''' </summary>
    Private Sub dgvDetail_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles dgvDetail.CellValidating
        Try
            If e.ColumnIndex = 1 Then
                If e.FormattedValue Is "" Then
                    e.Cancel = True
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MustChooseServiceFee))
                End If
            End If

            If e.ColumnIndex = 2 Then
                Dim oInvDetail As cInvoiceDetail = DirectCast(dgvDetail.Rows(e.RowIndex).DataBoundItem, cInvoiceDetail)
                ' When zero quantities are allowed for defaults, the quantity is not checked at
                ' all.
                If m_bAllowZeroQuantiesForDefaults = False Then
                    ' Quantity text is parsed with currency styles. Text that cannot be parsed
                    ' throws, and the Catch then shows the fee message and cancels the edit.
                    If oInvDetail.AutoPopulated And Double.Parse(e.FormattedValue, Globalization.NumberStyles.Currency) <= 0 Then
                        e.Cancel = True
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DefaultServiceQty))
                    Else
                        e.Cancel = False
                    End If
                End If
            End If


        Catch Ex As Exception
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ChooseServiceFee))
            e.Cancel = True
        End Try
    End Sub

    Private Sub dgvDetail_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvDetail.CellValueChanged
        ' Every committed cell change re-runs RefreshGrid, so quantities, totals and dates follow
        ' each edit.
        RefreshGrid()
    End Sub

    Private Sub dgvDetail_RowValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Try
            ' The flag starts true and the scan stops at the first invalid row. EnableSave then
            ' combines it with the adjustment and payment flags.
            m_bDetailValid = True
            'Check all rows
            For Each oRow As DataGridViewRow In dgvDetail.Rows
                Dim oItem As cInvoiceDetail = CType(oRow.DataBoundItem, cInvoiceDetail)
                If oItem.IsValid = False Then
                    m_bDetailValid = False
                    Exit For
                End If
            Next

            EnableSave()

            dgvDetail.Refresh()
        Catch Ex As Exception
            m_oClientData.LogException(Ex, False)
        End Try
    End Sub

    Private Sub dgvAdjustment_RowValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Try
            ' The same scheme as the detail grid applies: one invalid adjustment row disables
            ' Save.
            m_bAdjustmentValid = True
            'Check all rows
            For Each oRow As DataGridViewRow In dgvAdjustment.Rows
                Dim oItem As cAdjustment = CType(oRow.DataBoundItem, cAdjustment)
                If oItem.IsValid = False Then
                    m_bAdjustmentValid = False
                    Exit For
                End If
            Next

            EnableSave()

            dgvAdjustment.Refresh()
        Catch Ex As Exception
            m_oClientData.LogException(Ex, False)
        End Try
    End Sub
    Private Sub dgvPayment_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvPayment.CellEnter
        ' Grant payment rows are locked once entered, so their amounts cannot be edited in the
        ' grid.
        Dim oPayment As cPayment = CType(dgvPayment.Rows(e.RowIndex).DataBoundItem, cPayment)
        If TypeOf m_oBusi Is SELTEZA.cInvoice Then
            Dim oMN As SELTEZA.cInvoice = CType(m_oBusi, SELTEZA.cInvoice)
            If oPayment.PaymentTypeID = oMN.GrantPaymentTypeID Then
                dgvPayment.CurrentCell.ReadOnly = True
                dgvPayment.Rows(e.RowIndex).ReadOnly = True
            End If
        End If
    End Sub
    Private Sub dgvPayment_RowValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Try
            ' Rows are only scanned for the grant invoice subtype, so for any other invoice the
            ' payment flag stays true. Grant rows never count as invalid.
            m_bPaymentValid = True

            'Dont check grant amounts
            If TypeOf m_oBusi Is SELTEZA.cInvoice Then
                Dim oMN As SELTEZA.cInvoice = CType(m_oBusi, SELTEZA.cInvoice)
                'Check all rows
                For Each oRow As DataGridViewRow In dgvPayment.Rows
                    Dim oItem As cPayment = CType(oRow.DataBoundItem, cPayment)
                    If oItem.IsValid = False AndAlso oItem.PaymentTypeID <> oMN.GrantPaymentTypeID Then
                        m_bPaymentValid = False
                        Exit For
                    End If
                Next
            End If

            EnableSave()

            dgvPayment.Refresh()
        Catch Ex As Exception
            m_oClientData.LogException(Ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Save is enabled only when the detail, adjustment and payment flags are all true.
    ''' </summary>
    Private Sub EnableSave()
        If m_bDetailValid AndAlso m_bAdjustmentValid AndAlso m_bPaymentValid Then
            butSave.Enabled = True
            Return
        End If
        butSave.Enabled = False
    End Sub

    Private Sub butSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSave.Click
        Try
            If CheckSaveWarnings() = False Then Exit Sub

            ' Disabling the button blocks a second click while SaveForm runs. Finally restores it
            ' even if the save throws.
            butSave.Enabled = False

            Try
                SaveForm()
            Finally
                butSave.Enabled = True
            End Try

        Catch Ex As Exception
            m_oClientData.LogException(Ex, False)
        End Try
    End Sub

    Private Function CheckSaveWarnings() As Boolean
        ' A non-zero amount still sitting in the payment box means money was not added as a
        ' payment, so saving stops. Non-numeric text makes CDbl throw, which the caller logs.
        If String.IsNullOrWhiteSpace(txtPaymentAmt.Text) = False AndAlso CDbl(txtPaymentAmt.Text) <> 0 Then '9/4/15
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.UnappliedFundsPayment), , m_oClientData.LangResource.GetTextC(ResTextClient.UnappliedFundsPaymentTitle))
            Return False
        End If
        If CheckForCardReferences() = False Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ActiveCardNoService) & vbNewLine & m_oClientData.LangResource.GetTextC(ResTextClient.ActiveCardNoServiceLBL2))
            Return False
        End If

        ' The amount due here excludes payments. Payments are compared against it separately
        ' below.
        Dim dHnPDue As Decimal = Decimal.Round(m_oBusi.InvoiceAmt + m_oBusi.PrevBal + m_oBusi.TotalAdjustment, 2, MidpointRounding.AwayFromZero)

        ' The minimum-payment check runs only when something is due and the client is online,
        ' because it calls the web service.
        If dHnPDue > 0 Then
            'This is a POS invoice so the work is being done so let's check the payment
            If m_oClientData.IsOnline Then

                Dim dCurrentPayment As Decimal = 0
                For Each row As DataGridViewRow In dgvPayment.Rows
                    ' The amount is read from column 1 of each payment row. Null, DBNull or
                    ' unparseable cells are skipped rather than failing the check.
                    Dim _cellPayAmnt As Object = row.Cells(1).Value
                    Dim tmpDec As Decimal
                    If _cellPayAmnt IsNot Nothing AndAlso IsDBNull(_cellPayAmnt) = False AndAlso Decimal.TryParse(_cellPayAmnt.ToString(), NumberStyles.Currency, CultureInfo.CurrentCulture, tmpDec) Then
                        dCurrentPayment += tmpDec
                    End If
                Next
                dCurrentPayment = Decimal.Round(dCurrentPayment, 2, MidpointRounding.AwayFromZero)

                ' Payments from the last three days count toward the minimum together with the
                ' ones on this invoice.
                Dim dPriorPayments As Decimal = GetHistoricalPaymentTotalLast3Days()
                Dim dTotalPaid As Decimal = Decimal.Round(dCurrentPayment + dPriorPayments, 2, MidpointRounding.AwayFromZero)

                Dim dMinPayment = m_oClientData.LSWebService.LocationGetMinimumPayment(m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID)
                dMinPayment = Decimal.Round(dMinPayment, 2, MidpointRounding.AwayFromZero)

                ' The minimum is capped at the amount due. For example, with 40.00 due and a
                ' minimum of 50.00, the minimum becomes 40.00, and 30.00 paid blocks the save.
                If dMinPayment > dHnPDue Then dMinPayment = dHnPDue
                If dMinPayment > 0 AndAlso dTotalPaid < dMinPayment Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MinPayReq) & String.Format("{0:N2}", dMinPayment) & m_oClientData.LangResource.GetTextC(ResTextClient.MinPayReq2))
                    Return False
                End If
            End If
        End If

        ' And binds tighter than Or, so this is true when (balance > 0 and no payment rows) or
        ' there is no next appointment. Only the first case adds text, so a missing appointment
        ' alone falls through to Return True.
        If m_dAccountBalance > 0 And dgvPayment.RowCount <= 0 Or m_oNextAppointment Is Nothing Then

            Dim message As String = String.Empty

            If m_dAccountBalance > 0 AndAlso dgvPayment.RowCount <= 0 Then
                message &= m_oClientData.LangResource.GetTextC(ResTextClient.NoPaymentLBL) & vbNewLine
            End If

            If String.IsNullOrWhiteSpace(message) = False Then
                message &= m_oClientData.LangResource.GetTextC(ResTextClient.PaymentWarningMessage)
                Dim result = MsgBox(message, MsgBoxStyle.OkCancel, m_oClientData.LangResource.GetTextC(ResTextClient.PaymentWarning))

                ' OK saves despite the warning, and Cancel stops the save.
                Return (result = MsgBoxResult.Ok)
            End If
        End If

        Return True
    End Function

#Region "Properties"

#End Region

#Region "Events"

#End Region

End Class
