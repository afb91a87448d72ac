' Saves an invoice from the invoice form and handles the form's related buttons and the service
' selection. The Save button first runs CheckSaveWarnings. That check covers the Massachusetts
' return-date window, unapplied payment text, card references, mileage, the manual service date
' and the minimum payment, and it can end with an OK/Cancel prompt. SaveForm runs only when
' CheckSaveWarnings returns True. SaveForm copies the form's values into m_oBusi, validates it,
' saves the invoice and any swap vehicle through the manifest work object, shows the Spanish or
' English invoice report, and raises InvoiceComplete. ProcessSecurity stores token checks in
' flags, and m_bAllowMASkipDate decides whether the date-window password override is offered. The
' service combo handlers share m_iPrevServiceID and m_isLoading so that a rejected choice can be
' rolled back without re-running validation.
Option Strict Off
Imports System.Deployment.Application
Imports MelmeVan
Imports PlusBusi
Imports PlusClientData
Imports PlusCommon
Imports PlusDataTransfer
Imports PlusDomain
Imports PlusResource
Imports System.IO
Imports System.Configuration
Imports ComponentGo.Core
Imports Microsoft.VisualBasic.ControlChars

Partial Public Class fInvoice
    Inherits Form

#Region "Class level variables"
    ' Global objects and public variables

    ' Security tokens for different form operations

    ' Payment Grid Variables

#End Region

#Region "Button Controls"

    ''' <summary>
    ''' Save does nothing when CheckSaveWarnings returns False. Otherwise the button stays disabled
    ''' for the whole of SaveForm so a second click cannot start another save. Any exception from
    ''' the checks or the save is logged, and the button is re-enabled in the handler as well, so
    ''' the form is never left without a usable Save button.
    ''' </summary>
    Private Sub butSave_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles butSave.Click
        Try
            If CheckSaveWarnings() Then
                butSave.Enabled = False
                SaveForm()
                butSave.Enabled = True
            End If
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
            butSave.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Each click flips the adjustment panel between shown and hidden and clears any old adjustment
    ''' error. The button text is set to the action the next click will perform: hiding the panel
    ''' sets the "Show" text, and showing it sets the "Hide" text.
    ''' </summary>
    Private Sub butShowAdjustment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butShowAdjustment.Click
        ' Change state of grid and button text
        lblAdjustmentError.Text = ""
        If grpAdjustment.Visible Then
            ' Panel currently visible so hide it
            grpAdjustment.Visible = False
            butShowAdjustment.Text = m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_butShowAdjustment_Show)
        Else
            ' Panel currently hidden so show it
            grpAdjustment.Visible = True
            butShowAdjustment.Text = m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_butShowAdjustment_Hide)
        End If
    End Sub

    ''' <summary>
    ''' Passes the number of days typed by the user to m_oBusi.UpdateMonitorDaysByCash. Non-numeric
    ''' input such as "abc" shows a message and changes nothing. Valid input such as "15" is passed
    ''' as 15, after which the box is cleared and the grid is redrawn to show the new values.
    ''' </summary>
    Private Sub butCalculateDays_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCalculateDays.Click
        Dim dCalculateDay As Decimal

        If Not IsNumeric(txtCalculateDay.Text) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_butCalculateDays_ValidValue), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.ErrorTitle))
            Exit Sub
        End If

        ' Option Strict Off allows this implicit string-to-Decimal conversion, and the IsNumeric
        ' check above has already rejected non-numeric text.
        dCalculateDay = txtCalculateDay.Text

        m_oBusi.UpdateMonitorDaysByCash(dCalculateDay)

        txtCalculateDay.Text = ""

        RefreshGrid()
    End Sub

#End Region

#Region "Form Initialize"

    '    Process form security
    Private Sub ProcessSecurity()
        ' Save current security setting on form values

        'Check for security token for editing price
        m_bAllowEditPrice = m_oClientData.HasToken(SecTokID.CanEditPrice)

        'Check for security token for viewing adjustments
        m_bAllowViewAdjustment = m_oClientData.HasToken(SecTokID.CanViewAdjustments)

        'Check for security token for removing e-invoice
        m_bAllowRemoveInvoice = m_oClientData.HasToken(SecTokID.CanRemoveInvoice)

        'Check for security token for editing service date
        m_bAllowEditServiceDate = m_oClientData.HasToken(SecTokID.AllowEditServiceDate)

        ' Secuirty token for editing non-cc payments
        m_bAllowNonCCPayment = m_oClientData.HasToken(SecTokID.AllowModifyNonCCPayment)

        ' Security token for deleting "financial assistance" payments.
        m_bAllowRemoveFinancialAssistancePayment = m_oClientData.HasToken(SecTokID.AllowRemoveFinancialAssistancePayments)

        ' Security token for deleting TaldeTo payments
        m_bAllowTaldeToPayment = m_oClientData.HasToken(SecTokID.AllowRemoveTaldeToPayments)

        ' Set Security for zero default quantities
        m_bAllowZeroQuantiesForDefaults = m_oClientData.HasToken(SecTokID.AllowZeroQuantitiesForDefaults)

        ' The service type combo can only be changed by users holding this token. The MA skip flag
        ' below is read by CheckSaveWarnings to decide whether a password override of the
        ' return-date window is offered.
        cbService.Enabled = m_oClientData.HasToken(SecTokID.CanChangeServiceTypeInvoice)
        m_bAllowMASkipDate = m_oClientData.HasToken(SecTokID.CanSkipMAReturnDateValidation)


    End Sub

    ''' <summary>
    ''' Stores the service selected when the combo gains focus, so the change handler can restore it
    ''' if the new choice is rejected.
    ''' </summary>
    Private Sub cbService_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cbService.Enter

        m_iPrevServiceID = cbService.SelectedItem.ServiceID

    End Sub

    ''' <summary>
    ''' Validates a new service choice and either accepts it into m_iServiceID or restores the
    ''' previous selection.
    ''' </summary>
    Private Sub cbService_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbService.SelectedValueChanged

        ' m_isLoading is set while this handler itself rolls back the selection, so the change
        ' that the rollback raises is ignored here instead of being validated again.
        If m_isLoading Then
            Return
        End If

        ' A swap from device to device can only be chosen when the invoice was opened with that
        ' service. Any other attempt is rejected and the previous service is restored.
        If (cbService.SelectedItem.ServiceID = ServiceID.SwapFromDeviceToDevice And m_iOriginalServiceID <> ServiceID.SwapFromDeviceToDevice) Then ' 20200810 - JIRA 265 
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_cbService_SelectedValueChanged_RemovalErrorMessage), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.ErrorTitle))
            m_isLoading = True
            ' Restores the first schedulable fee entry whose ServiceID matches the service
            ' recorded on Enter. If no entry matches, FirstOrDefault gives Nothing and the combo
            ' ends up with no selection.
            cbService.SelectedItem = m_colFeeList.FirstOrDefault(Function(x) x.Schedulable AndAlso x.ServiceID = m_iPrevServiceID)
            m_isLoading = False
            Exit Sub
            ' 20221020 PLI-227 Correction to properly check if a services can be reinstated
        Else
            Dim oErr As New List(Of cValidationError)
            ' Both checks append to the same error list, so the vehicle-install problems and the
            ' reinstate problems are shown together in a single message.
            m_oClientData.Val_Check_VehicleInstall(m_iClientID, cbService.SelectedItem.ServiceID, m_lVehicleID, m_iClientLocationID, m_sSerialNumber, oErr)

            m_oClientData.GetDataLocation(m_iClientLocationID, JurisdictionID.None).Val_Check_AllowReInstate(m_iClientID, cbService.SelectedItem.ServiceID, oErr)

            If oErr.Count > 0 Then
                MsgBox(cValidationError.ToStringCollection(oErr, NewLine), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.ErrorTitle))
                m_isLoading = True
                cbService.SelectedItem = m_colFeeList.FirstOrDefault(Function(x) x.Schedulable AndAlso x.ServiceID = m_iPrevServiceID)
                m_isLoading = False
            Else
                ' Only a choice that passed validation reaches m_iServiceID. The swap odometer
                ' fields are shown only for a device swap on a non-correctional client type.
                m_iServiceID = cbService.SelectedItem.ServiceID

                lblSwapToOdometer.Visible = (m_iClientTypeID <> LocationClientTypeID.Correctional AndAlso m_iServiceID = ServiceID.SwapFromDeviceToDevice)
                txtSwapToOdometer.Visible = lblSwapToOdometer.Visible
            End If

        End If

        ' This runs after acceptance, after the rejection rollback and after the swap-service
        ' rejection, so the next service date controls always match whatever selection is left.
        SetNextServiceDateVisibility()

    End Sub

#End Region

#Region "Check Save Warnings"

    ' This is a sub that will check to make sure that default totals and default values have been applied 
    '   in line with their management.
    Private Function CheckSaveWarnings() As Boolean

        ' Holds the sum of the payment grid rows plus the historical payments. It is only filled
        ' inside the minimum-payment block further down.
        Dim dPaymentsTotal As Decimal = 0

        'Check to save for the Next Check In date.
        If m_oVehicleSnapshot.ConvictionStateID = StateID.MA AndAlso m_oVehicleSnapshot.ProgramTypeID <> ProgramTypeID.Voluntary AndAlso m_iServiceID <> ServiceID.StaticRamp AndAlso m_iServiceID <> ServiceID.ServiceReminder Then
            ' The Massachusetts window check applies only to non-voluntary programs, and not to
            ' static ramp or service reminder services. It starts from the latest next check-in
            ' date returned by the web service.
            Dim dNextCheckInDate As DateTime = m_oClientData.LSWebService.GetMaxNextCheckInDate(m_oClientData.DataWebSession, m_lVehicleID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID)

            ' For the primary install services the web service date is replaced by 30 days from
            ' today. For example, an install on the 1st of a 31-day month gives a check-in date of
            ' the 31st.
            If m_iServiceID = ServiceID.InstallPrimary Or m_iServiceID = ServiceID.InstallPrimaryCellular Then
                Dim oLocation As cLocationDR = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur())
                dNextCheckInDate = DateTime.Now.Date.AddDays(30)
            End If

            If m_iServiceID <> ServiceID.ServiceReminder Then
                ' DateTime.MinValue is treated as "no check-in date", so the window check is
                ' skipped.
                If dNextCheckInDate <> DateTime.MinValue Then
                    ' The accepted window runs from five days before the check-in date up to the
                    ' check-in date itself, inclusive. For example, with a check-in date of the
                    ' 20th, next service dates from the 15th to the 20th pass, while the 14th or
                    ' the 21st trigger the warning.
                    If (m_oBusi.NextServiceDate.Date < dNextCheckInDate.Date.AddDays(-5)) Or (m_oBusi.NextServiceDate.Date > dNextCheckInDate.Date) Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_CheckSaveWarnings_MANCIWarning1) & dNextCheckInDate.Date.AddDays(-5).ToShortDateString() & m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_CheckSaveWarnings_MANCIWarning2) & dNextCheckInDate.Date.ToShortDateString() & m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_CheckSaveWarnings_MANCIWarning3))
                        ' Only users with the skip token can override. An empty password cancels
                        ' the save. A password matching the fixed value lets the save continue and
                        ' records a client comment. Any other password shows an error and cancels.
                        ' Users without the token are always blocked.
                        If m_bAllowMASkipDate Then
                            Dim oPwdPrompt As New fPassword(m_oClientData)
                            oPwdPrompt.ShowDialog()
                            If oPwdPrompt.Password.Equals(String.Empty) Then
                                Return False
                            ElseIf oPwdPrompt.Password.Equals("<MA_OVERRIDE_PASSWORD>") Then
                                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_CheckSaveWarnings_MANCIWarning4))

                                m_oClientData.LSWebService.AddClientComment(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID, "MA return date window was overridden by technician.")
                            Else
                                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_CheckSaveWarnings_MANCIWarning6))
                                Return False
                            End If

                        Else
                            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_CheckSaveWarnings_MANCIWarning5))
                            Return False
                        End If
                    End If
                End If
            End If
        End If

        ' A non-zero amount left in the payment entry box blocks saving, so that a typed payment
        ' is not silently dropped from the invoice.
        If Not String.IsNullOrWhiteSpace(txtPaymentAmt.Text) AndAlso CDbl(txtPaymentAmt.Text) <> 0 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_PaymentAmt_InvalidValueMsg), MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_PaymentAmt_InvalidValueTitle))
            Return False
        End If

        ' 20191218 - bug 17220 Check the snapshots to confirm that the correct references have been added to the invoice 
        If Not CheckForCardReferences() Then
            ' Shown when CheckForCardReferences finds that the invoice does not carry the
            ' references the snapshots require.
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.PID_Fee_Distinct_MultiFees_MainMsg) & NewLine &
            m_oClientData.LangResource.GetTextC(ResTextClient.PID_Fee_Distinct_MultiFees_MainMsg_Title))
            Return False
        End If

        ' No message is shown here; the save is simply refused when the mileage check returns
        ' False.
        If Not CheckForMileageEntry() Then
            Return False
        End If

        ' For a manually chosen next service date, the whole-day distance from now counts in
        ' either direction. With a location interval of 30, a date 35 days ahead or 35 days back
        ' is rejected unless the client has an active card.
        If m_oBusi.ManualServiceDate Then
            Dim dNow As DateTime = Date.Now
            Dim dNextServiceDate As DateTime = dtNextServiceDate.Value
            Dim iDayDiff As Integer = Math.Abs((dNow - dNextServiceDate).Days)
            If iDayDiff > m_iLocationMonitoringIntvl Then
                If Not bActiveCard Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.InvoiceMsg_MonitorDateError1) & m_iLocationMonitoringIntvl & m_oClientData.LangResource.GetTextC(ResTextClient.InvoiceMsg_MonitorDateError2) & dNow.Date.ToShortDateString() & m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_ManualDate_Reason),
                    MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.InvoiceMsg_MonitorDateErrorTltle))
                    dtNextServiceDate.Focus()
                    dtNextServiceDate.Select()
                    Return False
                End If
            End If

            ' With an active card, the manual date may not be later than today plus the vehicle's
            ' monitoring interval. For example, with MonIntvl 30, a date 31 days ahead is rejected
            ' and focus returns to the date picker.
            If bActiveCard Then
                If dNextServiceDate > DateTime.Now.Date.AddDays(m_oVehicleSnapshot.MonIntvl) Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.InvoiceMsg_MonitorDateError1) & m_oVehicleSnapshot.MonIntvl & m_oClientData.LangResource.GetTextC(ResTextClient.InvoiceMsg_MonitorDateError4))
                    dtNextServiceDate.Focus()
                    dtNextServiceDate.Select()
                    Return False
                End If
            End If

        End If

        ' The amount owed is the invoice amount plus the previous balance plus adjustments,
        ' rounded to cents with midpoint away from zero. For example, 10.005 becomes 10.01.
        Dim dTotal As Decimal = Math.Round(m_oBusi.InvoiceAmt + m_oBusi.PrevBal + m_oBusi.TotalAdjustment, 2, MidpointRounding.AwayFromZero)

        ' Don't enforce minimum payment rules in disconnected mode
        If dTotal > 0 AndAlso m_oClientData.IsOnline = True Then

            ' Column 1 of each payment row holds the amount. Nothing and DBNull cells are skipped.
            ' Text that fails the currency-style parse in the current culture is also skipped
            ' without a message, while text such as "$25.00" parses under en-US.
            For Each oRow As DataGridViewRow In dgvPayment.Rows

                Dim oPaymentvalue As Object = oRow.Cells(1).Value
                If oPaymentvalue IsNot Nothing AndAlso Not IsDBNull(oPaymentvalue) Then

                    ' Convert payment to numeric
                    Dim dPayment As Decimal
                    If Decimal.TryParse(oPaymentvalue.ToString, Globalization.NumberStyles.Currency, Globalization.CultureInfo.CurrentCulture, dPayment) Then
                        dPaymentsTotal += dPayment
                    End If
                End If
            Next
            ' Round payment total to eliminate any floating point issues
            dPaymentsTotal = Math.Round(dPaymentsTotal, 2, MidpointRounding.AwayFromZero)

            ' Add any historical payments made within last 3 days to the payments total
            Dim dMonitorPayment As Decimal = GetHistoricalPaymentTotalLast3Days()

            ' Add the running total for the invoice
            dPaymentsTotal += dMonitorPayment

            ' Round payment total to eliminate any floating point issues
            dPaymentsTotal = Math.Round(dPaymentsTotal, 2, MidpointRounding.AwayFromZero)

            ' The minimum payment is a per-location value from the web service. It is only fetched
            ' when the client is online and the total is positive.
            Dim dMinPayment As Decimal = m_oClientData.LSWebService.LocationGetMinimumPayment(m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID)

            ' Round minimum eliminate any floating point issues
            dMinPayment = Math.Round(dMinPayment, 2, MidpointRounding.AwayFromZero)

            ' Don't allow more than invoice amount for minimum payment
            If dTotal < dMinPayment Then
                ' The minimum is capped at the amount owed. For example, a total of 20 with a
                ' location minimum of 50 requires only 20.
                dMinPayment = dTotal
            End If

            ' For example, a minimum of 20 against 15 in grid and recent historical payments
            ' blocks the save. A minimum of 0 means no minimum-payment rule is applied.
            If dMinPayment > 0 AndAlso dMinPayment > dPaymentsTotal Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_MinimumPayment_Message1) & String.Format("{0:N2}", dMinPayment) & m_oClientData.LangResource.GetTextC(ResTextClient.fInvoice_MinimumPayment_Message2),
                MsgBoxStyle.OkOnly, Nothing)
                Return False
            End If

        End If

        ' If before saving, the client has a positive balance AND
        ' if no positive payments have been entered, and
        ' if no modification to the next appointment/monitors has been made then
        '   prompt user that payment needs to be taken.
        If m_dAccountBalance > 0 And dgvPayment.RowCount <= 0 Or m_oNextAppointment Is Nothing Then

            ' Each warning below adds its own line to this text. The save is only questioned when
            ' at least one line was added.
            Dim sMsg As String = String.Empty

            ' Warns when the client owes money and not a single payment row was entered.
            If m_dAccountBalance > 0 AndAlso dgvPayment.RowCount <= 0 Then
                sMsg = sMsg & m_oClientData.LangResource.GetTextC(ResTextClient.NoPositivePayments) & NewLine
            End If

            ' A missing next appointment is only reported when the appointment was not modified on
            ' the form, and when the service does not map to the error-log event type.
            If m_oNextAppointment Is Nothing AndAlso m_bApptModified = False Then
                If m_oClientData.GetDataStatic.GetEventLogServiceXREF(m_iServiceID) <> PlusDomain.EventLogServiceID.ErrorLog Then
                    sMsg = sMsg & m_oClientData.LangResource.GetTextC(ResTextClient.NoNextAppt) & NewLine
                End If
            End If

            ' The user can still continue: OK returns True and the save goes ahead, while Cancel
            ' returns False. With no warnings the code falls through to the final True.
            If Not String.IsNullOrWhiteSpace(sMsg) Then
                sMsg = sMsg & m_oClientData.LangResource.GetTextC(ResTextClient.MoreThanOneOption)
                Return (MsgBox(sMsg, MsgBoxStyle.OkCancel, m_oClientData.LangResource.GetTextC(ResTextClient.MsgBox_titleWarning)) = MsgBoxResult.Ok)

            End If
        End If

        ' Reached when no check blocked the save and no confirmation prompt was needed.
        Return True

    End Function

#End Region

#Region "Save Form"

    ' This is a sub that will save the form information
    Private Sub SaveForm()
        Dim oLocationLoginDR As cFeeListLocClientDR

        ' When a service form is attached and its time-difference check returns False, nothing is
        ' saved and InvoiceComplete is not raised.
        If (m_fServiceForm Is Nothing) OrElse m_fServiceForm.CheckServiceTimeDifference Then

            'Update next service date if active card is true and manually change is not allowed
            If CBool(m_bClientHasActiveCard) Then
                ' For clients with an active card, a next service date earlier than this time
                ' tomorrow is first recalculated from fresh totals. If the date is still too early
                ' it is pushed out 30 days, and the result is copied back to the date picker so
                ' the screen matches the saved value.
                If Me.m_oBusi.NextServiceDate < DateTime.Now.AddDays(1) Then

                    UpdateTotals()
                    Me.m_oBusi.UpdateNextServiceDate(m_oVehicleSnapshot, m_bClientHasActiveCard, m_bAllowNSDChange, m_oClientData.IsOnline, "M/d/yyy")
                    If Me.m_oBusi.NextServiceDate < DateTime.Now.AddDays(1) Then
                        Me.m_oBusi.NextServiceDate = Me.m_oBusi.NextServiceDate.AddDays(30)
                    End If
                    dtNextServiceDate.Value = Me.m_oBusi.NextServiceDate
                End If
            End If

            ' Set the note
            m_oBusi.Note = txtNote.Text
            ' All form state is copied into m_oBusi before ValidateInvoice, because validation and
            ' saving both work only on that object.
            m_oBusi.AppointmentID = m_iAppointmentID
            m_oBusi.LocationID = m_oClientData.GetLocationIDCur
            m_oBusi.ServiceID = cbService.SelectedValue
            ' Option Strict Off lets the selected combo item be assigned to the fee list type
            ' without a cast. Its Description becomes the invoice's service description.
            oLocationLoginDR = cbService.SelectedItem
            m_oBusi.ServiceDescription = oLocationLoginDR.Description
            m_oBusi.VehicleID = m_lVehicleID
            m_oBusi.ClientID = m_iClientID
            m_oBusi.InvoiceNumber = m_iNextInvoiceNumber
            m_oBusi.SwapToOdometer = txtSwapToOdometer.Text

            ' Odometer text that does not parse as an integer is saved as 0. For example, "12,345"
            ' fails, because the default integer parse does not accept group separators.
            If Not Integer.TryParse(txtOdometer.Text, m_iOdometer) Then
                m_iOdometer = 0
            End If
            m_oBusi.Odometer = m_iOdometer
            m_oBusi.MinServiceDays = m_iMinServiceDays
            m_oBusi.EventLogServiceID = m_iEventLogServiceID
            m_oBusi.InvoiceDate = m_dDefaultDate
            m_oBusi.BrandID = m_oClientData.LoginDR.BrandId

            ' Save values
            Dim oErr As List(Of cValidationErrorMulti) = m_oBusi.ValidateInvoice
            ' All validation messages are joined one per line in a single box, and the method
            ' exits before anything is saved.
            If oErr.Count > 0 Then
                Dim sMsg As String = ""

                For Each oVal As cValidationErrorMulti In oErr
                    sMsg += oVal.ErrorMessage & NewLine
                Next
                MsgBox(sMsg, MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.ErrorTitle))
                Exit Sub
            End If

            ' Save the invoice object
            Dim oManifest As cManifestWork = m_oClientData.GetManifestWork
            ' The invoice is saved through the manifest first. The next appointment is created
            ' only if it exists and was modified on the form.
            oManifest.SaveManifestObject(ManifestItemType.Invoice, m_oBusi, WebUserID.None)
            If m_oNextAppointment IsNot Nothing Then
                If m_bApptModified Then
                    m_oClientData.GetDataLocation(m_iClientLocationID, JurisdictionID.None).CreateAppointment(m_oNextAppointment)
                End If
            End If

            ' 20141213 - Bug 15019
            ' Swap to device
            ' 20220308 - Added a check to make sure the vehicle was not deleted.
            If m_iServiceID = ServiceID.SwapFromDeviceToDevice AndAlso m_lNewVehicleID <> -1 Then

                ' For a device swap, the new vehicle receives the swap odometer and the invoice's
                ' paid-to date with an empty change reason, and is saved through the same
                ' manifest. If the vehicle is not found locally, this step is skipped.
                Dim oVeh As cVehicle = m_oClientData.GetVehicleLocal(m_lNewVehicleID, m_iClientLocationID)
                If oVeh IsNot Nothing Then
                    oVeh.Odometer = m_oBusi.SwapToOdometer
                    oVeh.PaidToDt = m_oBusi.PaidToDT
                    oVeh.PaidToDtChangeReason = ""
                    oManifest.SaveManifestObject(ManifestItemType.Vehicle, oVeh, WebUserID.None)
                End If

            End If

            ' The changed monitoring interval is only sent when online. CByte requires the
            ' interval to fall within 0 to 255.
            If m_bMonitorIntervalUpdated AndAlso m_oClientData.IsOnline Then
                m_oClientData.LSWebService.QS_SaveClientMonitoringIntvl(m_oClientData.DataWebSession, m_iClientID, CByte(m_MonitoringIntvl), m_oClientData.GetJurisdictionID)
            End If

            ' The report viewer is filled with the vehicle snapshot, the location, the saved
            ' invoice, the matching appointment snapshot and the card and franchise flags, and is
            ' shown modally.
            Dim oSSRS As New fSSRS_ReportViewer(False, False)

            Dim oSnapshot As cOfflineSnapshotDR = m_oClientData.GetDataLocation(m_iClientLocationID, JurisdictionID.None).GetSnapshotForVehicle(m_lVehicleID, m_sSerialNumber)
            Dim oLocation As cLocationDR = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur())

            ' Picks the appointment snapshot for the invoice's appointment. It is Nothing when no
            ' match is found.
            Dim oNewAppointmentSnapshot As cOfflineAppointmentSnapshotDR = (From x In m_oClientData.GetAppointmentList(m_iClientLocationID, m_lVehicleID) Where x.AppointmentID = m_oBusi.AppointmentID).FirstOrDefault()

            oSSRS.client = m_oClientData
            Dim dProcessed As Decimal = 0.00D
            Dim bIsFranchLoc As Boolean = False
            ' The franchise flag stays False when offline.
            If m_oClientData.IsOnline() Then
                bIsFranchLoc = m_oClientData.LSWebService.IsFranchiseLocation(m_oClientData.GetLocationIDCur(), m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID)
            End If
            If bActiveCard Then
                dProcessed = m_oClientData.LSWebService.CheckForUnInvoicedItemsWithActiveCard(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID)
            End If

            ' Cannot open file to read invoice - attempting to fix
            ' Use LanguageID to check which report to call
            If SnapshotDR.LanguageID = PlusCommon.LanguageID.Spanish Then
                ' The file checks only write log lines. The report is loaded and shown whether or
                ' not the file exists or could be opened.
                If Not File.Exists(Path.Combine(m_oClientData.GetSSRSDir, "Invoice_ES_Client.rdl")) Then
                    m_oClientData.WriteLLF(Path.Combine(m_oClientData.GetSSRSDir, "Invoice_ES_Client.rdl") & " was not found.")
                Else
                    Try
                        ' The file is opened for reading and disposed straight away, which tests
                        ' that it can be read without keeping it open.
                        File.Open(Path.Combine(m_oClientData.GetSSRSDir, "Invoice_ES_Client.rdl"), FileMode.Open, FileAccess.Read).Dispose()
                        m_oClientData.WriteLLF(Path.Combine(m_oClientData.GetSSRSDir, "Invoice_ES_Client.rdl") & " can be open and read.")
                    Catch ex As Exception
                        m_oClientData.WriteLLF(Path.Combine(m_oClientData.GetSSRSDir, "Invoice_ES_Client.rdl") & " cannot be opened. Unable to display the invoice.")
                    End Try
                End If

                oSSRS.LoadInvoiceES(oSnapshot, oLocation, m_oBusi, m_oClientData, oNewAppointmentSnapshot, bActiveCard, dProcessed, bIsFranchLoc, m_oNextAppointment)
                oSSRS.ShowDialog()
            Else
                If Not File.Exists(Path.Combine(m_oClientData.GetSSRSDir, "Invoice_EN_Client.rdl")) Then
                    m_oClientData.WriteLLF(Path.Combine(m_oClientData.GetSSRSDir, "Invoice_EN_Client.rdl") & " was not found.")
                Else
                    Try
                        File.Open(Path.Combine(m_oClientData.GetSSRSDir, "Invoice_EN_Client.rdl"), FileMode.Open, FileAccess.Read).Dispose()
                        m_oClientData.WriteLLF(Path.Combine(m_oClientData.GetSSRSDir, "Invoice_EN_Client.rdl") & " can be open and read.")
                    Catch ex As Exception
                        m_oClientData.WriteLLF(Path.Combine(m_oClientData.GetSSRSDir, "Invoice_EN_Client.rdl") & " cannot be opened. Unable to display the invoice.")
                    End Try
                End If
                oSSRS.LoadInvoiceEN(oSnapshot, oLocation, m_oBusi, m_oClientData, oNewAppointmentSnapshot, bActiveCard, dProcessed, bIsFranchLoc, m_oNextAppointment)
                oSSRS.ShowDialog()
            End If
            ' Disposed after the modal report window closes.
            oSSRS.Dispose()

            ' Check if the service type of the appointment has changed
            ' Update the appointment with the new service type if necessary
            If m_iOriginalServiceID <> ServiceID Then
                ' When the service differs from the one the invoice was opened with, the
                ' appointment's service is updated before InvoiceComplete is raised for listeners.
                m_oClientData.UpdateAppointmentService(VehicleID, m_iClientLocationID, AppointmentID, ServiceID)
            End If

            ' Raise the save completed event
            RaiseEvent InvoiceComplete(Me)

        End If

    End Sub

#End Region

End Class
