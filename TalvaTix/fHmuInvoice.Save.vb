Imports PlusDomain
Imports PlusDeviceHandler
Imports PlusCommon
Imports PlusDataTransfer
Imports PlusClientData
Imports PlusResource

Partial Public Class fHmuInvoice
    Inherits Form

#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

    ''' <summary>
    ''' Copies the GUI into m_oBusi and validates it. Then it saves the appointment, the invoice and
    ''' the monitoring interval, and downloads the printable invoice.
    ''' </summary>
    Private Sub SaveForm()

        ' Set Busi Props to GUI values
        m_oBusi.Note = txtNote.Text
        m_oBusi.AppointmentID = m_iAppointmentID
        m_oBusi.LocationID = m_oClientData.GetLocationIDCur
        m_oBusi.ServiceID = ServiceID
        Dim oItem As cFeeListLocClientDR = cbService.SelectedItem
        m_oBusi.ServiceDescription = oItem.Description
        'Bug fix
        m_oBusi.VehicleID = m_lVehicleID
        m_oBusi.ClientID = m_oServiceItems.ClientID

        ' ???
        ' Calculates the next number first and then uses it. That seems 
        ' like a challange in concurrency, but it is also clear the fact
        ' requirements change regarding Invoice Numbers, forced it to be
        ' this way. It could probably be cleaned up, but it would require
        ' a lot of work by a good developer.
        ' Jira CD-474 Just a consideration for the future.
        ' ???
        m_oBusi.InvoiceNumber = m_fMainForm.GetNextInvoiceNumber(m_oClientData.GetLocationIDCur)
        m_oBusi.Odometer = m_iOdometer ' zero if not set
        m_oBusi.MinServiceDays = m_iMinServiceDays
        m_oBusi.EventLogServiceID = m_iEventLogServiceID
        m_oBusi.InvoiceDate = m_dDefaultDate
        m_oBusi.SerialNumber = m_oServiceItems.MMU_BaseSerial
        m_oBusi.Completed = True
        ' At save, the NextServiceDate chosen through the calendar, the date picker or the
        ' interval is copied back to m_oServiceItems, so both hold the same date.
        m_oServiceItems.MMU_NextServiceDate = m_oBusi.NextServiceDate

        ' The paid-to date is the start date plus the paid days. For example, a start on the 1st
        ' with 30 DaysPaid gives the 31st of a 31-day month.
        m_oBusi.MMUPaidToDT = m_oBusi.BeginPaidToDT.AddDays(m_oBusi.DaysPaid)

        Dim oErrors As List(Of cValidationErrorMulti) = m_oBusi.ValidateInvoice
        Dim sError As String
        If oErrors.Count > 0 Then
            sError = ""
            For Each oError As cValidationError In oErrors
                sError &= oError.ErrorMessage & vbCrLf
            Next
            MsgBox(sError, MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.InfoNext)) 'Info
            ' Nothing has been sent yet, and the form stays open so the listed problems can be
            ' corrected.
            Return
        End If

        ' serialize the invoice for auditing
        Dim jsonInvoice As Object
        ' This JSON is the payload handed to SaveInvoice, so every property must be set above this
        ' line. Anything assigned to m_oBusi after this is not sent.
        jsonInvoice = Newtonsoft.Json.JsonConvert.SerializeObject(m_oBusi)

        ' save appointment
        ' the save invoice occurs on MAIN thread to keep invoice and appointment reference
        ' so the appointment must be saved on the MAIN thread as well

        Try
            ' The appointment is saved before the invoice. It is saved only when one exists and
            ' the next-appointment button was used.
            If Not m_oNextAppointment Is Nothing AndAlso m_bApptModified Then
                m_oClientData.GetDataLocation(m_iClientLocationID)
                WSUtils.WSRetry(Sub() Me.CreateNextAppointment_MainThread(), 3, 3000)
                m_bApptModified = False
            End If


            Dim rtnString As String
            rtnString = m_oClientData.LSWebService.SaveInvoice(m_oClientData.DataWebSession, jsonInvoice,
                                                                m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID)
            Dim rtn As Integer = -1
            ' The service answers with the new invoice ID as text. Anything that is not an integer
            ' is treated as failure and thrown, so the catch shows the same message as other
            ' errors.
            If Integer.TryParse(rtnString, rtn) Then
                ' The flag is set and InvoiceComplete raised only after a numeric result. A failed
                ' save leaves the window open without them.
                m_bInvoiceSaved = True
                ' The interval is saved only after the invoice is saved. CByte throws
                ' OverflowException outside 0 to 255; such a failure is logged and the saved
                ' invoice stands.
                Try
                    m_oClientData.LSWebService.QS_SaveClientMonitoringIntvl(m_oClientData.DataWebSession, m_iClientID, CByte(m_MonitoringIntvl), m_oClientData.GetJurisdictionID())
                Catch exIntvl As Exception
                    m_oClientData.LogException(exIntvl, False)
                End Try
                Dim sInvoiceID = rtnString
                Dim filter As String
                filter = "reporting.aspx?mode=run&ID=676&InvIDs=" & sInvoiceID
                Dim oInvoiceBrowserDlg As fWebBrowser = CreateWebBrowserDlg(filter)
                AddHandler oInvoiceBrowserDlg.ServerEvent, AddressOf HandleServerEvent
                oInvoiceBrowserDlg.DownloadInvoice(False, False)
                RaiseEvent InvoiceComplete(Me)

            Else
                Throw New Exception("Error saving invoice.")
            End If

        Catch ex As Exception
            ' One generic message covers any failure in the appointment save, invoice save or
            ' download. The exception is logged as well.
            m_oClientData.LogException(ex, False)
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ErrorSavingInvoice), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.SaveInvoiceText))
            ' The window stays open while the invoice is not saved, so the save can be tried again.
            If Not m_bInvoiceSaved Then
                Return
            End If
        End Try
        ' The window closes once the invoice is saved, even if a later step failed.
        Me.Close()
    End Sub

#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

    Private Sub butShowAdjustment_Click(sender As Object, e As EventArgs) Handles butShowAdjustment.Click
        lblAdjustmentError.Text = ""
        If grpAdjustment.Visible = True Then
            grpAdjustment.Visible = False
            butShowAdjustment.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ShowAdjustment) 'Show &Adjustment
        Else
            grpAdjustment.Visible = True
            butShowAdjustment.Text = m_oClientData.LangResource.GetTextC(ResTextClient.HideAdjustment) 'Hide &Adjustment
        End If
    End Sub

    Private Sub butCalculateDays_Click(sender As Object, e As EventArgs) Handles butCalculateDays.Click
        If Not IsNumeric(txtCalculateDay.Text) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.InvalidInput), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.InfoNext)) 'Invalid Input, Info
            Return
        End If

        m_oBusi.UpdateMonitorDaysByCash(CDec(txtCalculateDay.Text))
        ' Cleared after the amount is applied, so the next click needs a new entry.
        txtCalculateDay.Text = ""
        RefreshGrid()
    End Sub

    ''' <summary>
    ''' Copies security tokens into flags read elsewhere in the form. Run it before SetupDisplay and
    ''' before any payment-type change.
    ''' </summary>
    Private Sub ProcessSecurity()

        m_bAllowEditPrice = m_oClientData.HasToken(SecTokID.InvoiceAllowPriceChange)
        m_bAllowViewAdjustment = m_oClientData.HasToken(SecTokID.InvoicePermitToView)
        m_bAllowRemoveInvoice = m_oClientData.HasToken(SecTokID.InvoicePermitToRemove)
        m_bAllowEditServiceDate = m_oClientData.HasToken(SecTokID.CanEditServiceDate)
        m_bAllowNonCCPayment = m_oClientData.HasToken(SecTokID.NonCCPayments)
        m_bAllowTaldeToPayment = m_oClientData.HasToken(SecTokID.AllowTaldeToPayment)
        m_bAllowZeroQuantiesForDefaults = m_oClientData.HasToken(SecTokID.TurnONBYP)

        cbService.Enabled = m_oClientData.HasToken(SecTokID.CanChangeServiceType)

    End Sub

    Private Sub cbService_Enter(sender As Object, e As EventArgs) Handles cbService.Enter
        ' Remembers the service shown when the box gained focus, so cbService_SelectedValueChanged
        ' can revert a rejected choice. Assumes an item is selected.
        m_iPrevServiceID = cbService.SelectedItem.ServiceID
    End Sub

    Private Sub cbService_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbService.SelectedValueChanged
        If m_isLoading = True Then
            Return
        End If

        ' A TaldeTo service can be kept only if the invoice opened as TaldeTo. Otherwise the
        ' selection returns to m_iServiceID, not to the previous choice.
        If cbService.SelectedItem.ServiceID = ServiceID.TaldeTo And (m_iOriginalServiceID <> ServiceID.TaldeTo) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CannotChangeService), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.InfoNext))
            ' m_isLoading suppresses this handler while the selection is reset, so the revert does
            ' not re-run validation. FirstOrDefault yields Nothing if no schedulable fee matches,
            ' which clears the selection.
            m_isLoading = True
            cbService.SelectedItem = (From x In m_colFeeList
                                      Where x.Schedulable = True AndAlso x.ServiceID = m_iServiceID).FirstOrDefault
            m_isLoading = False
            Return
        End If

        Dim errors As New List(Of cValidationError)

        ' check vin for base-to-base
        m_oClientData.Val_Check_VehicleInstall(m_iClientID, cbService.SelectedItem.ServiceID, m_lVehicleID, m_iClientLocationID, m_sSerialNumber, errors)
        ' verify the client device shipped to the same location if change to reinstate
        m_oClientData.GetDataLocation(m_iClientLocationID).Val_Check_AllowReInstate(m_iClientID, cbService.SelectedItem.ServiceID, errors)
        If errors.Count > 0 Then
            MsgBox(cValidationError.ToStringCollection(errors, vbCrLf), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.InfoNext)) 'Info
            m_isLoading = True
            cbService.SelectedItem = (From x In m_colFeeList
                                      Where x.Schedulable = True AndAlso x.ServiceID = m_iPrevServiceID).FirstOrDefault
            m_isLoading = False
        End If
        ' Runs after every handled change, including a reverted one.
        dtNextServiceDate.Enabled = False
    End Sub

    Private Sub SetupDisplay()

        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.InvoicesText)
        lblAdjustmentAmt.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AmountText) 'Amount:
        lblAdjustmentInfo.Text = m_oClientData.LangResource.GetTextC(ResTextClient.InfoText) 'Info:
        lblAdjustmentNote.Text = m_oClientData.LangResource.GetTextC(ResTextClient.NoteText) 'Note:
        lblAdjustmentType.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TypeText) 'Type:
        lblCalculateDay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.DaysAvailable) 'Days Available:
        lblFee.Text = m_oClientData.LangResource.GetTextC(ResTextClient.FeeText) 'Fee
        lblNote.Text = m_oClientData.LangResource.GetTextC(ResTextClient.NoteText) 'Note:
        lblPaymentAmt.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AmountText) 'Amount:
        lblPaymentReference.Text = m_oClientData.LangResource.GetTextC(ResTextClient.CheckReferenceNum) 'Check #:
        lblPaymentType.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TypeText) 'Type:
        lblService.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ServiceText) 'Service:
        lblTitleInvoiceTotal.Text = m_oClientData.LangResource.GetTextC(ResTextClient.InvoiceTotal) 'Invoice Total:
        lblTitleNewAccountBalance.Text = m_oClientData.LangResource.GetTextC(ResTextClient.NewAccountBalanceText) 'New Balance:
        lblTitlePreviousBalance.Text = m_oClientData.LangResource.GetTextC(ResTextClient.PreviousBalanceText) 'Previous Bal
        lblTitleSubtotal.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SubTotalText) 'Subtotal:
        lblTitleTaxes.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TaxesText) 'Taxes:
        lblTitleTotalAdjustments.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TotalAdjustmentsText) 'Tot Adjust:
        lblTitleTotalPayments.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TotPayments) 'Tot Payments:

        grpAddPayment.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AddPayment) 'Add Payment
        grpAdjustment.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AddAdjustment) 'Add Adjustment
        grpCalculateDay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.CalculateDays) 'Calculate # of Days
        grpInvoice.Text = m_oClientData.LangResource.GetTextC(ResTextClient.InvoiceText) 'Invoice
        grpTotals.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Totals) 'Totals

        butAddAdjustment.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AddText) 'Add
        butAddPayment.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AddText) 'Add
        butAddService.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AddText) 'Add
        butCalculateDays.Text = m_oClientData.LangResource.GetTextC(ResTextClient.CalculateDays) 'Calculate Days
        butSave.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SaveInvoiceText) 'Save Invoice
        butShowAdjustment.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ShowAdjustmentText) 'Show &Adjustment

        lblAlertText.Text = ""

        ' Needs ProcessSecurity to have run first. Before that the flag is False and the TaldeTo
        ' group stays hidden.
        If Not m_bAllowTaldeToPayment Then
            grpTaldeTo.Visible = False
        Else
            grpTaldeTo.Visible = True
        End If

    End Sub

    Private Sub butCalendar_Click(sender As Object, e As EventArgs) Handles butCalendar.Click

        Dim oInvoiceCalendar As New fCalendar(m_oClientData)

        oInvoiceCalendar.DateSelected = m_oBusi.NextServiceDate
        oInvoiceCalendar.ShowDialog(Me)
        ' Applied however the dialog was dismissed, using whatever DateSelected holds afterwards.
        m_oBusi.UpdateMonitorDaysByDate(oInvoiceCalendar.DateSelected)
        oInvoiceCalendar.Close()
        oInvoiceCalendar = Nothing
        ' Update
        RefreshGrid()

    End Sub

    Private Sub dtNextServiceDate_ValueChanged(sender As Object, e As EventArgs) Handles dtNextServiceDate.ValueChanged
        ' Ignores changes made while loading and before m_oBusi exists.
        If Not m_bAutoLoading And Not IsNothing(m_oBusi) Then
            m_oBusi.ManualServiceDate = dtNextServiceDate.Visible
            m_oBusi.NextServiceDate = dtNextServiceDate.Value
        End If
    End Sub

    Private Function IsCreditCard(ByVal iPaymentTypeID As PaymentTypeID) As Boolean
        Dim bIsCreditCard As Boolean
        Select Case iPaymentTypeID
            ' Every electronic type, including bank account, ACH and TaldeTo, counts here, so each
            ' one needs a reference number.
            Case PaymentTypeID.CreditCard, PaymentTypeID.CashCard, PaymentTypeID.DebitCard,
                 PaymentTypeID.Checking, PaymentTypeID.Savings, PaymentTypeID.ACH, PaymentTypeID.TaldeTo
                bIsCreditCard = True
            Case Else
                bIsCreditcard = False
        End Select

        Return bIsCreditCard
    End Function

    ''' <summary>
    ''' Returns False at the first electronic payment without a RefNo. An empty payment grid returns
    ''' True.
    ''' </summary>
    Private Function CheckForCardReferences() As Boolean
        For Each oRow As DataGridViewRow In dgvPayment.Rows
            Dim oPayment As cPayment = oRow.DataBoundItem

            If IsCreditCard(oPayment.PaymentTypeID) Then
                If String.IsNullOrEmpty(oPayment.RefNo) Then
                    Return False
                End If
            End If
        Next

        Return True

    End Function

    Private Function CalculateFiveBusinessDays() As Integer

        Dim iDays As Integer

        ' Returns 6 when today is Saturday and 7 on any other day; holidays are not considered.
        If Today.DayOfWeek = DayOfWeek.Saturday Then
            iDays = 6
        Else
            iDays = 7
        End If

        Return iDays

    End Function


    ''' <summary>
    ''' Receives the current invoice from fHmuApp. There is a reference to m_oServiceItems
    ''' in Data.vb but I'm uncertain if it is what we want or not as we might only want
    ''' the one invoice that fHmuApp is currently working on, ignoring all others. We
    ''' load m_oBusi from that comning in via $InvoiceInProgress.
    ''' </summary>
    ''' <param name="oMain"></param>
    ''' <param name="oClientData"></param>
    ''' <param name="ServiceID"></param>
    ''' <param name="ServiceArgs"></param>
    Public Sub New(oMain As fMain, oClientData As IClientData, ServiceID As ServiceID, ServiceArgs As Device.MMUServiceArgs)

        IsMdiContainer = True

        ' This call is required by the designer.
        InitializeComponent()

        m_fMainForm = oMain
        m_oClientData = oClientData
        Me.ServiceID = ServiceID
        If ServiceID = ServiceID.Disable Then
            'override default if disabling - there is no active card present at disable stage.
            ServiceArgs.ClientHasActiveCard = False
        End If
        m_oServiceItems = ServiceArgs
    End Sub

    Private Sub fHmuInvoice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Set for the whole load, as fInvoice does, so handlers fired by the setup steps can
            ' tell automatic changes from user edits.
            m_bAutoLoading = True
            ' The service's client, vehicle and appointment; the invoice is dated now (as fInvoice).
            m_iClientID = m_oServiceItems.ClientID
            m_lVehicleID = m_oServiceItems.VehicleID
            m_iAppointmentID = m_oServiceItems.AppointmentID
            m_iClientLocationID = CType(m_oServiceItems.LocationID, LocationID)
            m_dDefaultDate = Date.Now
            ProcessSecurity()
            SetupDisplay()
            SetupInvoice()
            BindDropDowns()
            DisplayNextAppointmentDT()
            InvoiceDoneLoading()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        Finally
            m_iOriginalServiceID = m_iServiceID
            m_bAutoLoading = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing after logging any exception. The dialog receives the decrypted login
    ''' password, and a blank page leaves RequestedPage unset.
    ''' </summary>
    Public Function CreateWebBrowserDlg(Optional sRequestedPage As String = "") As fWebBrowser
        Try
            Dim oFWebBrowser As fWebBrowser = New fWebBrowser(Me, m_fMainForm, m_oClientData)
            oFWebBrowser.UserName = m_oClientData.LoginDR.UserName
            oFWebBrowser.Password = cCrypt.Decrypt(m_oClientData.LoginDR.Password)
            oFWebBrowser.LocationID = m_oClientData.GetLocationIDCur
            oFWebBrowser.LanguageID = m_oClientData.SettingsGeneral.LanguageID
            oFWebBrowser.WebsiteURL = m_oClientData.SettingsGeneral.WebsiteURL
            oFWebBrowser.ProgressBar = m_fMainForm.pbMain
            If Not String.IsNullOrWhiteSpace(sRequestedPage) Then
                oFWebBrowser.RequestedPage = sRequestedPage
            End If

            Return oFWebBrowser
        Catch ex As Exception
            If m_oClientData IsNot Nothing Then
                m_oClientData.LogException(ex, False)
            End If
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Attached to the download browser in SaveForm; server events are received and ignored.
    ''' </summary>
    Private Sub HandleServerEvent(sEvent As String, sEventArgs As Array, oSendingBrowser As fWebBrowser)

    End Sub


    Private Sub InvoiceDoneLoading()
        m_InvoiceLoading = False
    End Sub

    ''' <summary>
    ''' Fills the fee, service, payment and adjustment lists and binds the three grids to the
    ''' invoice, as fInvoice's BindDropDowns does; then shows the totals and the paid-through text.
    ''' </summary>
    Private Sub BindDropDowns()
        m_isLoading = True
        basGeneral.BindCombo(cbFee, m_colFeeList.Where(Function(x) Not x.AdminOnly).ToListDupe, "Description", "FeeID", False)
        basGeneral.BindCombo(cbService, m_colFeeList.Where(Function(x) x.Schedulable OrElse x.ServiceID = m_iServiceID).ToListDupe, "Description", "ServiceID", False)
        cbService.SelectedValue = CInt(m_iServiceID)
        m_isLoading = False
        basGeneral.BindCombo(cbPaymentType, m_colPaymentTypeList.ToListDupe, "Description", "PaymentTypeID", False)
        basGeneral.BindCombo(cbAdjustmentType, m_colAdjustmentTypeList.ToListDupe, "Description", "AdjustmentTypeID", False)

        For Each oGrid As DataGridView In {dgvDetail, dgvAdjustment, dgvPayment}
            oGrid.AutoGenerateColumns = False
            oGrid.AllowUserToAddRows = False
            oGrid.RowHeadersVisible = False
        Next
        dgvDetail.DataSource = m_oBusi.DetailItems
        dgvDetail.Columns.Add(basGeneral.NewGridColumn("Description", "Item", m_oClientData.LangResource.GetTextC(ResTextClient.Item), True, False, ""))
        dgvDetail.Columns.Add(basGeneral.NewGridColumn("Qty", "Qty", "Qty", False, False, "####"))
        dgvDetail.Columns.Add(basGeneral.NewGridColumn("UnitPrice", "UnitPrice", m_oClientData.LangResource.GetTextC(ResTextClient.Price), Not m_bAllowEditPrice, False, "$###0.00##"))
        dgvDetail.Columns.Add(basGeneral.NewGridColumn("LineTotal", "LineTotal", m_oClientData.LangResource.GetTextC(ResTextClient.LineTotal), True, False, "C"))
        If m_bAllowRemoveInvoice Then dgvDetail.Columns.Add(basGeneral.NewGridColumnButton(m_oClientData.LangResource.GetTextC(ResTextClient.Remove), "Remove"))
        dgvAdjustment.DataSource = m_oBusi.Adjustments
        dgvPayment.DataSource = m_oBusi.Payments
        For Each oGrid As DataGridView In {dgvAdjustment, dgvPayment}
            oGrid.Columns.Add(basGeneral.NewGridColumn("Description", "Type", m_oClientData.LangResource.GetTextC(ResTextClient.Item), False, False, ""))
            oGrid.Columns.Add(basGeneral.NewGridColumn("Amt", "Amt", m_oClientData.LangResource.GetTextC(ResTextClient.Amount), False, False, "C"))
            oGrid.Columns.Add(basGeneral.NewGridColumn(If(oGrid Is dgvPayment, "RefNo", "Note"), If(oGrid Is dgvPayment, "RefNo", "Note"), m_oClientData.LangResource.GetTextC(If(oGrid Is dgvPayment, ResTextClient.Reference, ResTextClient.Note)), False, False, ""))
            oGrid.Columns.Add(basGeneral.NewGridColumnButton(m_oClientData.LangResource.GetTextC(ResTextClient.Remove), "Remove"))
        Next

        m_oBusi.UpdateTotals()
        RefreshGrid()
    End Sub

#Enable Warning BC42105 ' Function doesn't return a value on all code paths

    Private Sub cbPaymentType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPaymentType.SelectedIndexChanged

        ' The path is chosen by the item's description text, so renaming that entry changes which
        ' path runs.
        If cbPaymentType.SelectedItem.Description = "TaldeTo Credit Card" Then
            txtPaymentAmt.Enabled = False
            txtPaymentReference.Enabled = False
            butAddPayment.Enabled = False
            txtTaldeToAmount.Enabled = True
            butTaldeToPayment.Enabled = True
            ' Prefills the amount from the new balance: "$1,234.56" becomes "1234.56", and a
            ' "$0.00" balance leaves the box empty.
            If txtNewAccountBalance.Text = "$0.00" Then
                txtTaldeToAmount.Text = ""
            Else
                txtTaldeToAmount.Text = txtNewAccountBalance.Text.Replace("$", "")
            End If
            txtTaldeToAmount.Text = txtTaldeToAmount.Text.Replace(",", "")
            txtPaymentAmt.Text = ""
            ' added to avoid autofill messing up taldeto payments
            If txtTaldeToAmount.Text.Contains("(") Then
                txtTaldeToAmount.Text = ""
            End If
        Else
            txtPaymentAmt.Enabled = True
            txtPaymentReference.Enabled = True
            butAddPayment.Enabled = True
            ' The TaldeTo controls are changed only when the user may use them; otherwise their
            ' group is hidden.
            If m_bAllowTaldeToPayment Then
                txtTaldeToAmount.Enabled = False
                butTaldeToPayment.Enabled = False
                txtTaldeToAmount.Text = ""
            End If
            If txtNewAccountBalance.Text = "$0.00" Then
                txtPaymentAmt.Text = ""
            Else
                txtPaymentAmt.Text = txtNewAccountBalance.Text.Replace("$", "")
            End If
            txtPaymentAmt.Text = txtPaymentAmt.Text.Replace(",", "")
            ' added to avoid autofill messing up taldeto payments
            If txtPaymentAmt.Text.Contains("(") Then
                txtPaymentAmt.Text = ""
            End If
        End If


    End Sub

    Private Sub CreateNextAppointment()

        Dim oAppt As New fHmuAppointment(m_fMainForm, m_oClientData, m_oServiceItems.ClientID, CType(m_oServiceItems.LocationID, LocationID), m_oServiceItems.FeeGroupID)
        oAppt.FromInvoice = True
        oAppt.CurrentServiceID = m_iServiceID
        If m_oNextAppointment Is Nothing Then
            ' The default is the next service date when it is after the invoice date. Otherwise it
            ' is the invoice date plus 30 days.
            If m_oBusi.NextServiceDate > m_dDefaultDate Then
                oAppt.DefaultDate = m_oBusi.NextServiceDate
            Else
                oAppt.DefaultDate = m_dDefaultDate.AddDays(30)
            End If
        Else
            oAppt.Appointment = m_oNextAppointment
        End If
        oAppt.ShowDialog(Me)
        ' If the dialog returns no appointment, the previous one and its date are kept.
        If Not oAppt.Appointment Is Nothing Then
            m_oNextAppointment = oAppt.Appointment
            m_oBusi.NextAppointmentDT = m_oNextAppointment.BeginDT
            butNextAppt.Text = m_oClientData.LangResource.GetTextC(ResTextClient.UpdateAppointment)
        End If
        oAppt.Dispose()

    End Sub

    Private Sub DisplayNextAppointmentDT()
        If Not m_oNextAppointment Is Nothing Then
            ' Australian and EU configurations show the day before the month; all others show the
            ' month before the day.
            If m_oClientData.m_oAppConfig.isConfigModeAUSTest OrElse
                m_oClientData.m_oAppConfig.isConfigModeAUSProd OrElse
                m_oClientData.m_oAppConfig.isConfigModeEUTest OrElse
                m_oClientData.m_oAppConfig.isConfigModeEUProd Then
                lblNextApptDT.Text = m_oNextAppointment.BeginDT.ToShortTimeString & " on " & m_oNextAppointment.BeginDT.ToString("dddd, dd MMMM, yyyy")
            Else
                lblNextApptDT.Text = m_oNextAppointment.BeginDT.ToShortTimeString & " on " & m_oNextAppointment.BeginDT.ToString("dddd, MMMM dd, yyyy")
            End If
        Else
            lblNextApptDT.Text = ""
            ' Keeps the invoice from carrying an appointment date while no appointment is set.
            m_oBusi.NextAppointmentDT = Nothing
        End If
    End Sub

#Enable Warning BC42105 ' Function doesn't return a value on all code paths

    Private Sub butNextAppt_Click(sender As Object, e As EventArgs) Handles butNextAppt.Click
        CreateNextAppointment()
        DisplayNextAppointmentDT()
        ' Set even when the dialog was cancelled, so SaveForm still saves the current appointment.
        m_bApptModified = True 'RM 1479 - Indicator to say appt has been modified
    End Sub

    ''' <summary>
    ''' This can be raised off the UI thread. Invoke runs it again on the UI thread and waits for
    ''' it, so controls are only touched there.
    ''' </summary>
    Private Sub Handle_CreditCardPaymentApproved(sender As Object, sReferenceNumber As String, oReturn As cTaldeToReturn) Handles m_oCreditCardSwipe.CreditCardPaymentApproved
        If InvokeRequired Then
            Dim d As New CreditCardPaymentApproved_Handler_Callback(AddressOf Handle_CreditCardPaymentApproved)
            Invoke(d, New Object() {sender, sReferenceNumber, oReturn})
        Else
            Dim oPayment As New cPayment
            With oPayment
                .PaymentID = -1
                .PaymentDT = m_dDefaultDate
                ' The amount is read from the text box at approval time, so the box must not
                ' change between starting the charge and approval. Non-numeric text records a zero
                ' payment.
                If IsNumeric(txtTaldeToAmount.Text) Then
                    .Amt = CDec(txtTaldeToAmount.Text)
                Else
                    .Amt = 0
                End If
                .PaymentTypeID = PlusDomain.PaymentTypeID.TaldeTo_CreditCardPayment
                .Description = "TaldeTo Credit Card Payment"
                .RefNo = sReferenceNumber
            End With
            ' RefNo keeps only its first 20 characters; for example, a 26-character reference is
            ' cut to 20. sReferenceNumber must not be Nothing, or Length throws.
            If oPayment.RefNo.Length > 20 Then
                oPayment.RefNo = oPayment.RefNo.Substring(0, 20)
            End If
            'bug fix: need to explicitly add the payment... creating the object above will bypass the busi layer.
            m_oBusi.Payments.Add(oPayment)
            RaiseEvent DebugPrint(String.Format("Adding payment: RefNo={0}, Description={1}, Amt={2}", oPayment.RefNo, oPayment.Description, oPayment.Amt))
            dgvPayment.Refresh()
            dgvPayment.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
            ' Cleared only after the amount has been copied into the payment.
            txtTaldeToAmount.Text = ""

            Dim sGateID As String = oReturn.GateID
            Dim sCardType As String = oReturn.CardType
            Dim sCCLastFour As String = oReturn.CCLastFour

            ' The card is offered for recurring billing only when the service allows it, ServiceID
            ' is 290 and the client has no active or on-file card. It is stored only on Yes.
            If m_oClientData.LSWebService.CheckForRecurringBillingSave(m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID) Then 

                If ServiceID = 290 Then

                    If (m_oClientData.LSWebService.CheckForActiveOrOnFileCards(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID) = False) Then 
                        'client does not have a card on file or active
                        Dim iResponse As Integer

                        iResponse = MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.ThisCardNotOnFile), m_oClientData.LangResource.GetTextC(ResTextClient.SaveCreditCardNum), MessageBoxButtons.YesNo)
                        If iResponse = vbYes Then
                            'save the credit card here.                                                 
                            m_oClientData.LSWebService.StoreRecurringBillingFromClient(m_oClientData.DataWebSession, oReturn.GateID, oReturn.CCLastFour, oReturn.CardType, CStr(m_oClientData.LoginDR.WebUserID), VehicleID.ToString, Date.Now.ToString, m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID, m_iClientID)
                        End If

                    End If
                End If
            End If


        End If
    End Sub

    Private Sub txtMonInt_TextChanged(sender As Object, e As EventArgs) Handles txtMonInt.LostFocus
        Dim iMonitoringIntvl As Integer

        If (m_oBusi.ProgramTypeID = ProgramTypeID.LTM) Then
            'for LTM we need to be able to change the monitor interval by up to three months (90 days)
            If Integer.TryParse(txtMonInt.Text, iMonitoringIntvl) AndAlso txtMonInt.Text <= 90 AndAlso txtMonInt.Text >= 7 Then
                m_MonitoringIntvl = iMonitoringIntvl
                ' Setting Value raises dtNextServiceDate_ValueChanged when the date changes. That
                ' handler also sets ManualServiceDate from the picker's visibility.
                dtNextServiceDate.Value = DateTime.Now.AddDays(iMonitoringIntvl)
                m_oBusi.NextServiceDate = DateTime.Now.AddDays(iMonitoringIntvl)
                m_bMonitorIntervalUpdated = True
                UpdateTotals()
            Else
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.InvalidLTMMonitorInterval))
                txtMonInt.Text = ""
            End If

        Else

            'is the typed number a number? If so:        ' is the number less than or equal to the normal monitoring interval
            If Integer.TryParse(txtMonInt.Text, iMonitoringIntvl) AndAlso txtMonInt.Text <= m_iLocationMonitoringIntvl AndAlso txtMonInt.Text >= 7 Then
                dtNextServiceDate.Value = DateTime.Now.AddDays((iMonitoringIntvl))
                m_oBusi.NextServiceDate = DateTime.Now.AddDays((iMonitoringIntvl))
                m_oServiceItems.MMU_NextServiceDate = DateTime.Now.AddDays((iMonitoringIntvl))
                m_bMonitorIntervalUpdated = True
                m_MonitoringIntvl = iMonitoringIntvl    'for tracking when the monitor interval has been updated, setting it less than the min monitor interval
            Else
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.TheMaxMonitorInvervalIs) & m_iLocationMonitoringIntvl.ToString & m_oClientData.LangResource.GetTextC(ResTextClient.PleaseCheckTheNext))
                txtMonInt.Text = ""
            End If
        End If
    End Sub

End Class
