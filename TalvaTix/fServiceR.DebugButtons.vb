' Partial form code behind the service screen's debug toolbar, which exercises an attached
' interlock through m_oInterlock: it pulses the relays, reads the switches and battery voltages,
' and tests the display, speaker, pump and flow. It also holds helpers that save changed client
' options, warn about ended or suspended programs, fetch invoice numbers, mark overdue
' appointments missed, open or download event logs, record self-test failures and run calibration.
' Most device-test handlers share one sequence. They record whether the entry and comment groups
' were enabled, lock those groups and every button, and run the device call synchronously on the
' UI thread. They then re-enable only the groups that were enabled before and turn the buttons
' back on. Results reach the user through InterlockStatus or message boxes, and several helpers
' depend on m_oVehicleSnapshot being refreshed by UpdateVehicleSnapshot.
Imports System
Imports System.IO
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.Linq
Imports System.Threading
Imports System.Windows.Forms
Imports MelmeVan
Imports BRIDEVEL_DeviceCommon
Imports BRIDEVELMessageBox
Imports Newtonsoft.Json
Imports Omu.ValueInjecter
Imports Plus.ExceptionMgmt
Imports PlusBusi
Imports PlusBusiCommon
Imports PlusClientData
Imports PlusClientHelper
Imports PlusCommon
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusDomain
Imports PlusResource
Imports SerDeviceComm

Partial Public Class fServiceR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Queues the client options for saving only when they differ from the baseline and pass
    ''' validation; an HMU device skips the whole check, and unchanged options fall through without
    ''' doing anything.
    ''' </summary>
    Private Sub SaveClientOption()
        If m_oInterlock.IsHmu Then
            Exit Sub
        End If

        ' The baseline is rebuilt by deserializing the stored copy m_oClientOptionPrev and
        ' compared with EqualsPrivate, so only a real change leads to validation and saving.
        If Not m_oClientOption.EqualsPrivate(cObject.FromSerial(Of BRIDEVEL_DeviceCommon.cClientOptionDR)(m_oClientOptionPrev)) Then
            Dim oOption As cClientOption = cPlusBusiBase.Create(Of cClientOption)(m_oClientData.GetJurInfo())
            oOption.LoadClientOptionDR(m_oClientOption)

            Dim aErrors As List(Of String) = New List(Of String)
            Dim lVals As List(Of cValidationError) = oOption.ValidateClientOption(aErrors)

            ' Any validation error aborts the save. The messages are joined with new lines into
            ' one warning, and m_oClientOption keeps the unsaved edits.
            If (lVals.Count > 0) Then
                MsgBox(cValidationError.ToStringCollection(lVals, vbNewLine), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.VALIDATION_ERROR))
                Return
            End If

            ' The client and jurisdiction IDs are stamped only after validation passes, so the
            ' queued manifest item always carries the current client and jurisdiction.
            m_oClientOption.ClientID = m_iClientID
            m_oClientOption.JurisdictionID = m_oClientData.GetJurisdictionID
            m_oClientData.GetManifestWork.SaveManifestObject(ManifestItemType.CLIENT_OPTION, m_oClientOption)
            Return
        End If

    End Sub

    ''' <summary>
    ''' Returns 0 when the serial is blank or whitespace, or when UpdateVehicleSnapshot reports
    ''' failure. Otherwise it reads the client ID from m_oVehicleSnapshot, which that call has just
    ''' refreshed, so calling this also updates the shared snapshot.
    ''' </summary>
    Private Function GetClientIDbySerial(ByVal sSerial As String) As Long
        If Not String.IsNullOrWhiteSpace(sSerial) AndAlso UpdateVehicleSnapshot(sSerial) Then
            Return m_oVehicleSnapshot.ClientID
        End If

        Return 0
    End Function


    ''' <summary>
    ''' Warning if client's program has ended
    ''' Displayed when currently selected client changes
    ''' </summary>
    Private Sub CheckProgEndDate(ByVal iClientID As Long)
        If (iClientID = 0) Then
            Return
        End If
        ' The snapshot is looked up by m_sSerialNumber, not by iClientID. The ID only decides
        ' whether the check runs at all; a unit not yet installed has no snapshot to check.
        If Not UpdateVehicleSnapshot(m_sSerialNumber) Then Return
        ' Because DateTime is a value type, the cNull.IsNullVal test below is what screens out an
        ' unset end date.
        Dim dtProgEndDate As DateTime = m_oVehicleSnapshot.ProgEndDate

        If Not IsNothing(dtProgEndDate) AndAlso Not cNull.IsNullVal(dtProgEndDate) Then
            ' Only the date parts are compared: an end date of today gives no warning, while one
            ' of yesterday does.
            If dtProgEndDate.Date < DateTime.Today Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2744) &
                    dtProgEndDate.ToString & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2745),
                        MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2746))
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Generates warning if client's program has been suspended
    ''' Displayed when currently selected client changes
    ''' </summary>
    Private Sub CheckProgSuspendDate(ByVal iClientID As Long)
        ' The location comes from the general settings, not from the client, so snapshots are
        ' searched only within this site's location data.
        Dim oLocaion As cDataLocation = m_oClientData.GetDataLocation(m_oClientData.SettingsGeneral.LocationID)
        ' A zero or negative ID falls back to the client ID held by the connected interlock.
        If iClientID <= 0 Then
            iClientID = m_oInterlock.ClientID
        End If
        ' Only the first snapshot found is used. With none, the suspend date stays at the default
        ' DateTime value and the null-value check decides whether a warning can follow.
        Dim oVehicleSnaphsot = oLocaion.GetSnapshotsForClient(iClientID).FirstOrDefault()
        Dim dtProgSuspendDate As DateTime = New DateTime
        If oVehicleSnaphsot IsNot Nothing Then
            dtProgSuspendDate = oVehicleSnaphsot.ProgSuspendDate
        End If
        If Not IsNothing(dtProgSuspendDate) AndAlso Not cNull.IsNullVal(dtProgSuspendDate) Then
            ' Unlike the end-date check, this compares the full time against Now, so a suspension
            ' that began earlier today already warns.
            If dtProgSuspendDate < DateTime.Now Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2747) &
                dtProgSuspendDate.ToString & m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2748),
                MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2749))
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' returns next invoice number for generator
    ''' </summary>
    ''' <remarks>6/20/2013 </remarks>
    Private Function GetNextInvoiceNumber(ByVal iLocationID As LocationID) As Integer

        ' The result is 0 when offline or when the call or parse fails, so callers must treat 0 as
        ' no number obtained.
        Dim iInvoiceNumber As Integer = 0
        If m_oClientData.IsOnline() Then
            ' The web service answers with a quoted string; for example "42" in quotes is trimmed
            ' to 42 and parsed. A network failure or a non-numeric reply both land in the Catch,
            ' which switches the client offline so later IsOnline checks skip the service.
            Try
                ' strips out quotes
                iInvoiceNumber = Integer.Parse(m_oClientData.LSWebService.IID_GetNextInvoiceNumber(m_oClientData.DataWebSession, iLocationID, m_oClientData.GetJurisdictionID).Trim(""""c))
            Catch
                m_oClientData.SetOnlineStateOff()
            End Try
        End If
        Return iInvoiceNumber

    End Function

    ''' <summary>
    ''' Marks every open appointment that began before today as Missed and queues each one through
    ''' the manifest. It returns the BeginDT of the last one processed, or Date.MinValue when none
    ''' qualify.
    ''' </summary>
    Private Function FindMissedAppointmentDT() As DateTime

        Dim lAppointments As List(Of cOfflineAppointmentSnapshotDR) = m_oClientData.GetAppointmentList(m_iClientLocationID, m_iVehicleID)
        ' Only the date is compared, so an open appointment that began earlier today is not
        ' treated as past due.
        Dim lAppsOpenPastDue As List(Of cOfflineAppointmentSnapshotDR) = lAppointments.Where(Function(a) a.AppointmentStatusID = AppointmentStatus.Open AndAlso a.BeginDT.Date < Date.Now.Date).ToList
        If Not lAppsOpenPastDue.Any Then
            Return Date.MinValue
        End If

        Dim dt As DateTime = Date.MinValue
        Dim oWork = m_oClientData.GetManifestWork
        For Each appointment In lAppsOpenPastDue
            ' The status is changed on the snapshot row itself before copying, so the row objects
            ' in lAppointments also show Missed afterwards.
            appointment.AppointmentStatusID = AppointmentStatus.Missed
            Dim oApp = cPlusBusiBase.Create(Of cAppointment)(m_oClientData.GetJurInfo)
            ' InjectFrom copies the matching properties of the snapshot row, including the new
            ' Missed status, into a fresh business object that is then queued.
            oApp.InjectFrom(Of cObjectInjection)(appointment)
            DebugPrint(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3347) & oApp.AppointmentID & m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3348) & oApp.VehicleID & m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3349) & oApp.ServiceID)
            oWork.SaveManifestObject(ManifestItemType.APPOINTMENT, oApp)
            ' The value is overwritten on each pass, so the result follows list order and is not
            ' necessarily the latest date; for rows dated two days ago and then five days ago, the
            ' five-days-ago date is returned.
            dt = appointment.BeginDT
        Next
        Return dt

    End Function

    Public Function ClientLocationIsAustralia() As Boolean
        ' Either the production or the test Australian configuration mode counts as Australia; the
        ' debug text records that the wireless data check is then skipped.
        If m_oClientData.m_oAppConfig.isConfigModeAUSProd() OrElse m_oClientData.m_oAppConfig.isConfigModeAUSTest() Then
            DebugPrint("Client is in Australia - Skip Wireless data check")
            Return True
        Else
            DebugPrint("Client is not in Australia - Run wireless data check")
            Return False
        End If
    End Function

    Private Sub tbutSelectClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutSelectClient.Click
        ' A click while disconnected does nothing.
        If m_bConnected Then
            OnConnect(False)
        End If
    End Sub


    Private Sub tbutSyncTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutSyncTime.Click
        ' The groups' enabled states are captured before locking them so that only groups that
        ' were already enabled are restored; restoring them unconditionally would unlock fields
        ' the form had deliberately disabled.
        Dim bAllowEntryInputs As Boolean = grpEntry.Enabled
        Dim bAllowCommentInputs As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()

        ' The sync runs on the UI thread with all buttons disabled, so no other device command can
        ' be started until it returns.
        m_oInterlock.SyncTime()

        If bAllowEntryInputs Then
            AllowEntryInputs(True)
        End If
        If bAllowCommentInputs Then
            AllowCommentInputs(True)
        End If
        ' The buttons are re-enabled unconditionally, unlike the two input groups.
        EnableAllButtons()
    End Sub

    Private Sub tbutDebugIgnitionRelay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDebugIgnitionRelay.Click
        Dim bAllowEntryInputs As Boolean = grpEntry.Enabled
        Dim bAllowCommentInputs As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()

        ' HMU devices are refused with a critical message instead of the relay test; the caption
        ' names which test was refused.
        If m_oInterlock.IsHmu Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2652), MsgBoxStyle.Critical, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2653))
        Else
            ' The relay is energized, held for two seconds and released. Thread.Sleep blocks the
            ' UI thread, so the first status text may not repaint until the handler finishes.
            m_oInterlock.IgnitionRelay = True
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3505))
            Thread.Sleep(2000)
            m_oInterlock.IgnitionRelay = False
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3506))
        End If
        ' The relay timer is cleared on both branches, including the HMU refusal.
        m_oInterlock.ClearRelayTimer()

        If bAllowEntryInputs Then
            AllowEntryInputs(True)
        End If
        If bAllowCommentInputs Then
            AllowCommentInputs(True)
        End If
        EnableAllButtons()
    End Sub

    Private Sub tbutDebugHornRelay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDebugHornRelay.Click
        Dim bAllowEntryInputs As Boolean = grpEntry.Enabled
        Dim bAllowCommentInputs As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()

        ' Same refusal and two-second pulse as the ignition relay test, applied to the horn relay.
        If m_oInterlock.IsHmu Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2652), MsgBoxStyle.Critical, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2654))
        Else
            m_oInterlock.HornRelay = True
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3507))
            Thread.Sleep(2000)
            m_oInterlock.HornRelay = False
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3508))
        End If
        m_oInterlock.ClearRelayTimer()

        If bAllowEntryInputs Then
            AllowEntryInputs(True)
        End If
        If bAllowCommentInputs Then
            AllowCommentInputs(True)
        End If
        EnableAllButtons()
    End Sub

    Private Sub tbutDebugIgnitionSwitch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDebugIgnitionSwitch.Click
        Dim bAllowEntryInputs As Boolean = grpEntry.Enabled
        Dim bAllowCommentInputs As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()

        If m_oInterlock.IsHmu Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2652), MsgBoxStyle.Critical, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2655))
        Else
            ' Reads the current ignition switch input once and reports whether it is on or off;
            ' nothing is driven.
            If m_oInterlock.IgnitionSwitch Then
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3509))
            Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3510))
            End If
        End If

        If bAllowEntryInputs Then
            AllowEntryInputs(True)
        End If
        If bAllowCommentInputs Then
            AllowCommentInputs(True)
        End If
        EnableAllButtons()
    End Sub

    Private Sub tbutDebugTachometer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDebugTachometer.Click
        Dim bAllowEntryInputs As Boolean = grpEntry.Enabled
        Dim bAllowCommentInputs As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()

        ' On an FC250 the tachometer test applies only to the mechanical engine-run type. This
        ' early exit restores the inputs and buttons.
        If TypeOf (m_oInterlock) Is FC250 AndAlso DirectCast(m_oInterlock, FC250).EngineRunType <> PlusDeviceHandler.FC250.eEngineRunType.erMech Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3511))
            If bAllowEntryInputs Then
                AllowEntryInputs(True)
            End If
            If bAllowCommentInputs Then
                AllowCommentInputs(True)
            End If
            EnableAllButtons()
            Exit Sub
        Else
            ' Reached for non-FC250 devices and for an FC250 with the mechanical engine-run type;
            ' HMU devices are still refused.
            If m_oInterlock.IsHmu Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2652), MsgBoxStyle.Critical, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2656))
            Else
                ' This reuses the on and off status texts of the ignition switch test.
                If m_oInterlock.Tachometer Then
                    InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3509))
                Else
                    InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3510))
                End If
            End If
        End If

        If bAllowEntryInputs Then
            AllowEntryInputs(True)
        End If
        If bAllowCommentInputs Then
            AllowCommentInputs(True)
        End If
        EnableAllButtons()
    End Sub

    Private Sub tbutDebugAlternator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDebugAlternator.Click
        Dim bAllowEntryInputs As Boolean = grpEntry.Enabled
        Dim bAllowCommentInputs As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()

        ' Mirror of the tachometer check: on an FC250 the alternator test runs only for the
        ' electrical engine-run type, and the early exit restores the inputs and buttons itself.
        If TypeOf (m_oInterlock) Is FC250 AndAlso DirectCast(m_oInterlock, FC250).EngineRunType <> PlusDeviceHandler.FC250.eEngineRunType.erElec Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3512))
            If bAllowEntryInputs Then
                AllowEntryInputs(True)
            End If
            If bAllowCommentInputs Then
                AllowCommentInputs(True)
            End If
            EnableAllButtons()
            Exit Sub
        Else
            If m_oInterlock.IsHmu Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2652), MsgBoxStyle.Critical, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2657))
            Else
                If m_oInterlock.AlternatorSwitch Then
                    InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3513))
                Else
                    InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3514))
                End If
            End If
        End If

        If bAllowEntryInputs Then
            AllowEntryInputs(True)
        End If
        If bAllowCommentInputs Then
            AllowCommentInputs(True)
        End If
        EnableAllButtons()
    End Sub

    Private Sub tsmiDebugCarBattery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDebugCarBattery.Click
        Dim bAllowEntryInputs As Boolean = grpEntry.Enabled
        Dim bAllowCommentInputs As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()

        ' The voltage is formatted to two decimals; for example 12.456 is shown as 12.46 between
        ' the prefix and suffix texts.
        InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3515) & String.Format("{0:f2}", m_oInterlock.CarBatteryVoltage) & m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3530))

        If bAllowEntryInputs Then
            AllowEntryInputs(True)
        End If
        If bAllowCommentInputs Then
            AllowCommentInputs(True)
        End If
        EnableAllButtons()
    End Sub

    Private Sub tbutDebugOverrideSwitch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDebugOverrideSwitch.Click
        Dim bAllowEntryInputs As Boolean = grpEntry.Enabled
        Dim bAllowCommentInputs As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()

        ' The override switch cannot be read on HMU devices or on an FC250, and both cases get the
        ' same refusal.
        If m_oInterlock.IsHmu OrElse TypeOf (m_oInterlock) Is FC250 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2652), MsgBoxStyle.Critical, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2658))
        Else
            If m_oInterlock.BypassSwitch Then
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3516))
            Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3517))
            End If
        End If

        If bAllowEntryInputs Then
            AllowEntryInputs(True)
        End If
        If bAllowCommentInputs Then
            AllowCommentInputs(True)
        End If
        EnableAllButtons()
    End Sub

    Private Sub tbutDebugDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDebugDisplay.Click
        Dim bAllowEntryInputs As Boolean = grpEntry.Enabled
        Dim bAllowCommentInputs As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()

        ' On an FC250 the return value of Display(True) chooses the pass or fail text, and the
        ' display is switched off after two seconds without a final message. Other devices ignore
        ' the return value and report on and off instead.
        If TypeOf (m_oInterlock) Is FC250 Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3518))
            If m_oInterlock.Display(True) Then
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3519))
            Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3520))
            End If
            Thread.Sleep(2000)
            m_oInterlock.Display(False)
        Else

            m_oInterlock.Display(True)
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3521))
            Thread.Sleep(2000)
            m_oInterlock.Display(False)
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3522))
        End If

        If bAllowEntryInputs Then
            AllowEntryInputs(True)
        End If
        If bAllowCommentInputs Then
            AllowCommentInputs(True)
        End If
        EnableAllButtons()
    End Sub

    Private Sub tbutDebugSpeaker_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDebugSpeaker.Click
        Dim bAllowEntryInputs As Boolean = grpEntry.Enabled
        Dim bAllowCommentInputs As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()

        ' Same split as the display test: on an FC250 the result of Speaker(True) is reported,
        ' while other devices get fixed on and off messages around the two-second wait.
        If TypeOf (m_oInterlock) Is FC250 Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3518))
            If m_oInterlock.Speaker(True) Then
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3523))
            Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3524))
            End If
            Thread.Sleep(2000)
            m_oInterlock.Speaker(False)
        Else
            m_oInterlock.Speaker(True)
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3525))
            Thread.Sleep(2000)
            m_oInterlock.Speaker(False)
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3526))
        End If

        If bAllowEntryInputs Then
            AllowEntryInputs(True)
        End If
        If bAllowCommentInputs Then
            AllowCommentInputs(True)
        End If
        EnableAllButtons()
    End Sub

    Private Sub tbutDebugPump_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDebugPump.Click
        Dim bAllowEntryInputs As Boolean = grpEntry.Enabled
        Dim bAllowCommentInputs As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()

        ' PumpTest runs to completion before any status is shown, so the opening status text
        ' appears after the test has finished, followed at once by the pass or fail text.
        Dim bValue = m_oInterlock.PumpTest()
        InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3527))
        If bValue Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3528))
        Else
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3529))
        End If

        If bAllowEntryInputs Then
            AllowEntryInputs(True)
        End If
        If bAllowCommentInputs Then
            AllowCommentInputs(True)
        End If
        EnableAllButtons()
    End Sub

    Private Sub tbutDebugBackupBattery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDebugBackupBattery.Click
        Dim bAllowEntryInputs As Boolean = grpEntry.Enabled
        Dim bAllowCommentInputs As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()

        ' Formatted the same way as the car battery reading, with two decimals and the same suffix
        ' text.
        InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3531) & String.Format("{0:f2}", m_oInterlock.BackupBatteryVoltage) & m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3530))

        If bAllowEntryInputs Then
            AllowEntryInputs(True)
        End If
        If bAllowCommentInputs Then
            AllowCommentInputs(True)
        End If
        EnableAllButtons()
    End Sub

    Private Sub tbutDebugFlow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDebugFlow.Click
        Dim bAllowEntryInputs As Boolean = grpEntry.Enabled
        Dim bAllowCommentInputs As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()

        ' A single read of the flow input, reported as one of two status texts.
        If m_oInterlock.Flow Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3532))
        Else
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3533))
        End If

        If bAllowEntryInputs Then
            AllowEntryInputs(True)
        End If
        If bAllowCommentInputs Then
            AllowCommentInputs(True)
        End If
        EnableAllButtons()
    End Sub

    Private Sub tbutOpenEventlog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutOpenEventlog.Click
        Dim ofd As OpenFileDialog
        ofd = New OpenFileDialog()
        ' Only .sevt files are offered. The chosen path is kept in the m_sEventLogPath field, so
        ' it outlives this handler.
        ofd.Filter = "Sevt Log (*.sevt)|*.sevt"
        If ofd.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then

            m_sEventLogPath = ofd.FileName()
            ' An empty file name shows CLIENT2659. A whitespace-only name skips the viewer but
            ' still reaches the delete step below.
            If m_sEventLogPath.Length > 0 Then
                If Not String.IsNullOrWhiteSpace(m_sEventLogPath) Then
                    Dim oSSRS As fSSRS_ReportViewer = New fSSRS_ReportViewer(True, True)
                    ' The file is decrypted and then JSON-deserialized. A Nothing result shows an
                    ' error and disposes the unused viewer, while exceptions from decryption or
                    ' parsing are not caught here.
                    Dim eventLog As cEventLogSerializable = JsonConvert.DeserializeObject(Of cEventLogSerializable)(cCrypt.DecryptEventlog(m_sEventLogPath))
                    If eventLog Is Nothing Then
                        MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3534), m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3535), MessageBoxButtons.OK)
                        oSSRS.Dispose()
                        Exit Sub
                    End If
                    oSSRS.ClientFirstName = eventLog.ClientFirstName
                    oSSRS.ClientLastName = eventLog.ClientLastName
                    oSSRS.client = m_oClientData
                    oSSRS.eventlog = eventLog
                    oSSRS.odometer = eventLog.Odometer
                    ' The viewer is modal, so the cleanup below runs only after the user closes
                    ' it.
                    oSSRS.ShowDialog(Me)
                    ' The photo files and client image listed by the viewer are deleted from disk
                    ' once it closes, so they do not outlive the viewing session.
                    For Each photo As cEventLogPhotoDR In oSSRS.images
                        If IO.File.Exists(photo.FilePath) Then
                            IO.File.Delete(photo.FilePath)
                        End If
                    Next
                    If oSSRS.ClientImageFileName <> "" AndAlso IO.File.Exists(oSSRS.ClientImageFileName) Then
                        IO.File.Delete(oSSRS.ClientImageFileName)
                    End If
                    oSSRS.Dispose()
                End If
                Try
                    ' Only a selected file whose name ends in "OLD" (a case-sensitive match) is
                    ' deleted after viewing. Any error from the delete is swallowed.
                    If m_sEventLogPath.EndsWith("OLD") AndAlso IO.File.Exists(m_sEventLogPath) Then
                        IO.File.Delete(m_sEventLogPath)
                    End If
                Catch ex As Exception
                    ' file wasn't there so move on
                End Try
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2659))
            End If
        End If
    End Sub


    Private Sub tbutDownloadEventlog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDownloadEventlog.Click
        ' The four listed device types ask which download to use. Yes calls ViewEventlog with the
        ' last two flags set and returns, and No uses the same flags as a device type of None.
        If m_oInterlock.DeviceType = eDeviceType.Al7000 Or m_oInterlock.DeviceType = eDeviceType.Al7100PIN Or m_oInterlock.DeviceType = eDeviceType.Al7100Proto3 _
            Or m_oInterlock.DeviceType = eDeviceType.Al8000 Then
            If MsgBoxResult.Yes = MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2661), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2660)) Then
                ViewEventlog(False, False, True, True)
                Return
            End If
            ViewEventlog(False, True, False, False)
        ElseIf m_oInterlock.DeviceType = eDeviceType.None Then
            ViewEventlog(False, True, False, False)
        Else
            ' Every other device type uses a third flag combination with only the third flag set.
            ViewEventlog(False, False, True, False)
        End If
    End Sub


    Private Sub tbutDebugSelfTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDebugSelfTest.Click
        Dim bAllowEntryInputs As Boolean = grpEntry.Enabled
        Dim bAllowCommentInputs As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        Dim aErrors As List(Of String) = New List(Of String)

        ' SelfTest reports problems by adding text to aErrors; an empty list after the call means
        ' nothing is recorded.
        m_oInterlock.SelfTest(False, aErrors)

        ' On failure a device-failure record is built with ID 0, the current service item's
        ' appointment (or 0 when there is none), the handset serial and the errors. For errors A
        ' and B, the message is the prefix text followed by "A, B".
        If aErrors.Count > 0 Then
            Try
                Dim oFault As cDeviceFailureDR = New cDeviceFailureDR()
                With oFault
                    .DeviceFailureID = 0
                    If m_oInvServiceItem IsNot Nothing Then
                        .AppointmentID = m_oInvServiceItem.AppointmentID
                    Else
                        .AppointmentID = 0
                    End If
                    .SerialNumber = m_oInterlock.HandsetSerialNumber()
                    .Message = m_oClientData.LangResource.GetTextC(ResTextClient.ID_AMP_CLI1736) & String.Join(", ", aErrors)
                    .DeviceFailureDT = DateTime.Now
                    .LocationID = m_oClientData.SettingsGeneral.LocationID
                End With
                ' Exceptions while building or saving the failure are swallowed so the inputs and
                ' buttons below are still restored, but an exception from SelfTest itself is not
                ' caught.
                SaveDeviceFailure(oFault)
            Catch ex As Exception
                'ignore.
            End Try
        End If


        If bAllowEntryInputs Then
            AllowEntryInputs(True)
        End If
        If bAllowCommentInputs Then
            AllowCommentInputs(True)
        End If
        EnableAllButtons()
    End Sub

    ''' <summary>
    ''' Returns True unless the device was calibrated within the last five days and the user answers
    ''' No. For example, calibrated three days ago gives a deadline two days ahead, so the user is
    ''' asked; calibrated six days ago returns True without asking.
    ''' </summary>
    Private Function CheckCalibrationDate() As Boolean
        Dim bDoCalibrate = True
        Dim dtCalibrate = m_oInterlock.LastCalibrationDate.AddDays(5)
        If dtCalibrate >= Now Then
            If MsgBoxResult.No = MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2662), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient.CLIENT2663)) Then
                bDoCalibrate = False
            End If
        End If
        Return bDoCalibrate
    End Function

    Private Sub tsmiDebugCalibration_Calibrate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiDebugCalibration_Calibrate.Click
        ' The returned ID is discarded; the call only refreshes the vehicle snapshot for the
        ' handset serial.
        GetClientIDbySerial(m_oInterlock.HandsetSerialNumber())
        Dim oProps As cCalibrationProperties = New cCalibrationProperties
        ' Elevation is pushed to the device before the date check, so it is set even when the user
        ' declines calibration.
        m_oInterlock.Elevation = m_oLocationMe.Elevation
        If CheckCalibrationDate() Then
            oProps = GetCalibrationSettings()
            Dim eResult = m_oInterlock.Calibrate(oProps)
            If eResult = Device.eCalibrationResult.Success Then
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3536))
            Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SVCW3537))
                ' Only an FC250 is told the specific failure result; other devices just get the
                ' failure status text.
                If TypeOf (m_oInterlock) Is FC250 Then
                    DirectCast(m_oInterlock, FC250).NotifyCalibrationFail(eResult)
                End If
            End If
        End If
    End Sub

    Private Sub tbutNoCommSwapDeinstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutNoCommSwapDeinstall.Click
        Try
            ' The hourglass wraps OnConnect(True). Any exception is logged and not rethrown, and
            ' Finally restores the cursor even on failure.
            Showhourglass(Me, True)
            OnConnect(True)
        Catch ex As Exception
            m_oClientData.LogException(ex)
        Finally
            Showhourglass(Me, False)
        End Try
    End Sub

    Private Sub tbutCleanDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutCleanDevice.Click
        ' Unlike the device tests, this handler does not lock inputs or buttons itself; it relies
        ' on DownloadLogAndCleanDevice to do that if needed.
        DownloadLogAndCleanDevice(True)
    End Sub

    Private Sub tbutUnOverride_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutUnOverride.Click
        ' Resets the grace state directly, with no input locking and no status message.
        m_oInterlock.ResetGrace()
    End Sub

End Class
