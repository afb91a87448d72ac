' Debug and service actions on fDebug, mostly one click handler per button, each working against
' the interlock device held in m_oInterlock. Most handlers follow the same pattern: they call
' DisableAllButtons, read or drive one device feature, report through InterlockStatus or a message
' box, and then call EnableAllButtons. Handlers that pulse an output turn it on, block for two
' seconds with Thread.Sleep on the UI thread, and then turn it off again. Other handlers open an
' encrypted event log in a report viewer and calibrate the device. Two helper functions fetch the
' next invoice number from the web service and cancel appointments that were missed on earlier
' days.
Imports BRIDEVEL_DeviceCommon
Imports PlusBusiCommon
Imports PlusDataTransfer
Imports PlusBusi
Imports UnifiedBusiness
Imports MelmeVan
Imports PlusDeviceHandler
Imports System.Threading
Imports PlusClientData
Imports PlusDomain
Imports PlusCommon
Imports SharedBusiCommon
Imports PlusResource
Imports Omu.ValueInjecter
Imports SharedBusi
Imports SerDeviceComm
Imports Newtonsoft.Json



Partial Public Class fDebug
    Inherits System.Windows.Forms.Form

    'temp stuff

#Region "Helper Functions"

    ''' <summary>
    ''' returns the next unused invoice number 
    ''' We can have 1 invoice per appointment, stored in a cInvoiceServiceInfoDR
    ''' an invoice can have 1 to many cInvoiceLineDR.   
    ''' </summary>
    ''' <param name="iLocationID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetNextInvoiceNumber(ByVal iLocationID As LocationID) As Integer

        ' The web service is only called while the client reports itself online. A failed call or
        ' a failed parse switches the client offline, so later calls skip the service and go
        ' straight to returning 0.
        If m_oClientData.IsOnline = True Then
            Try
                ' The service returns the number inside double quotes, and Chr(34) is the quote
                ' character. For example, a reply of "1042" with its quotes is trimmed to 1042
                ' before Integer.Parse runs.
                Return Integer.Parse(m_oClientData.LSWebService.IID_GetNextInvoiceNumber(m_oClientData.DataWebSession, iLocationID, m_oClientData.GetJurisdictionID).Trim(Chr(34)))
            Catch
                m_oClientData.SetOnlineStateOff()
            End Try
        End If
        ' A result of 0 covers both the offline case and a failed call, so callers cannot tell
        ' those two cases apart.
        Return 0
    End Function

    ''' <summary>
    ''' Check for unresolved missed appointments.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Returns DateTime.MinValue if no missed appointment exists.</remarks>
    Private Function FindMissedAppointmentDT() As DateTime
        Dim AppList = m_oClientData.GetAppointmentList(m_iClientLocationID, m_iVehicleID)
        ' An appointment counts as missed when its status is still NotScheduled and its BeginDT
        ' falls on a calendar day before today. The time of day is ignored, so an appointment from
        ' earlier today is not missed.
        Dim MissedAppList As List(Of cOfflineAppointmentSnapshotDR) = (From client In AppList Where client.AppointmentStatusID = eAppointmentStatus.NotScheduled AndAlso client.BeginDT.Date < Date.Now.Date).ToList
        If MissedAppList.Any = False Then
            Return DateTime.MinValue
        Else
            ' DT stays at MinValue only when the list is empty. Otherwise it ends up holding the
            ' BeginDT of the last item processed, in the order GetAppointmentList returned them,
            ' which is not necessarily the latest date.
            Dim DT As DateTime = DateTime.MinValue
            Dim ManifestWork As cManifestWork = m_oClientData.GetManifestWork
            For Each MissedApp In MissedAppList
                ' Setting Canceled on the snapshot before the copy is what makes the saved
                ' cAppointment carry the canceled status.
                MissedApp.AppointmentStatusID = eAppointmentStatus.Canceled
                Dim App As cAppointment = cPlusBusiBase.Create(Of cAppointment)(m_oClientData.GetJurInfo, Nothing)
                ' InjectFrom copies the snapshot's matching properties onto a new cAppointment,
                ' because SaveManifestObject is handed a cAppointment rather than the snapshot
                ' row.
                App.InjectFrom(Of cObjectInjection)(MissedApp)
                DebugPrint(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3347) & App.AppointmentID & m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3348) & App.VehicleID & m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3349) & App.ServiceID)
                ' Each canceled appointment is queued separately in the manifest work, so several
                ' missed appointments produce several manifest entries.
                ManifestWork.SaveManifestObject(ManifestItemType.cAppointment, App, 0)
                DT = MissedApp.BeginDT
            Next
            Return DT
        End If
    End Function

#End Region


#Region "Relay"

    Private Sub tbutDebugIgnitionRelay_Click(sender As System.Object, e As System.EventArgs) Handles tbutDebugIgnitionRelay.Click
        ' Buttons stay disabled for the whole pulse, which keeps a second click from overlapping
        ' the relay cycle.
        DisableAllButtons()
        ' When IsHmu is true the relay is never touched and only an error box is shown.
        If m_oInterlock.IsHmu = True Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2652), vbCritical, m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2653))
        Else
            ' The relay is held on for 2000 ms and then released. Because the sleep runs on the UI
            ' thread, the form does not respond during that time.
            m_oInterlock.IgnitionRelay = True
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3505))
            Thread.Sleep(2000)
            m_oInterlock.IgnitionRelay = False
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3506))
        End If
        ' ClearRelayTimer runs on both branches, including the HMU branch where no relay was
        ' switched.
        m_oInterlock.ClearRelayTimer()

        EnableAllButtons()
    End Sub

    Private Sub tbutDebugHornRelay_Click(sender As System.Object, e As System.EventArgs) Handles tbutDebugHornRelay.Click
        DisableAllButtons()
        If m_oInterlock.IsHmu = True Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2652), vbCritical, m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2654))
        Else
            ' Same on, wait 2000 ms, off cycle as the ignition relay, applied to the horn relay.
            m_oInterlock.HornRelay = True
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3507))
            Thread.Sleep(2000)
            m_oInterlock.HornRelay = False
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3508))
        End If
        m_oInterlock.ClearRelayTimer()

        EnableAllButtons()
    End Sub

#End Region

#Region "Switch"

    Private Sub tbutDebugIgnitionSwitch_Click(sender As System.Object, e As System.EventArgs) Handles tbutDebugIgnitionSwitch.Click
        DisableAllButtons()
        If m_oInterlock.IsHmu = True Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2652), vbCritical, m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2655))
        Else
            ' Only reads the current ignition switch state and reports one of two status texts;
            ' nothing is written to the device.
            If m_oInterlock.IgnitionSwitch = True Then
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3509))
            Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3510))
            End If
        End If
        EnableAllButtons()
    End Sub

#End Region

#Region "Engine Overrides"

    Private Sub tbutDebugTachometer_Click(sender As System.Object, e As System.EventArgs) Handles tbutDebugTachometer.Click
        DisableAllButtons()
        ' On an FC250 this reading only applies when EngineRunType is Tachometer. Any other run
        ' type shows a notice and returns early, so EnableAllButtons has to be called here because
        ' the final call is skipped.
        If TypeOf m_oInterlock Is PlusDeviceHandler.FC250 AndAlso CType(m_oInterlock, FC250).EngineRunType <> FC250.eEngineRunType.Tachometer Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3511), MsgBoxStyle.OkOnly)
            EnableAllButtons()
            Return
        End If

        If m_oInterlock.IsHmu = True Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2652), vbCritical, m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2656))
        Else
            If m_oInterlock.Tachometer = True Then
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3509))
            Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3510))
            End If
        End If
        EnableAllButtons()
    End Sub

    Private Sub tbutDebugAlternator_Click(sender As System.Object, e As System.EventArgs) Handles tbutDebugAlternator.Click
        DisableAllButtons()
        ' This is the alternator version of the tachometer guard: an FC250 must be set to the
        ' AlternatorSwitch run type before this reading is taken.
        If TypeOf m_oInterlock Is FC250 AndAlso CType(m_oInterlock, FC250).EngineRunType <> FC250.eEngineRunType.AlternatorSwitch Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3512), MsgBoxStyle.OkOnly)
            EnableAllButtons()
            Return
        End If
        If m_oInterlock.IsHmu = True Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2652), vbCritical, m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2657))
        Else
            If m_oInterlock.AlternatorSwitch = True Then
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3513))
            Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3514))
            End If
        End If
        EnableAllButtons()
    End Sub

#End Region

#Region "Car Battery"

    Private Sub tsmiDebugCarBattery_Click(sender As System.Object, e As System.EventArgs) Handles tbutDebugCarBattery.Click
        DisableAllButtons()
        ' {0:f2} fixes the voltage to two decimals, so a reading of 12.3456 is shown as 12.35.
        InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3515) & String.Format("{0:f2}", m_oInterlock.CarBatteryVoltage) & m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3530))
        EnableAllButtons()
    End Sub

#End Region

#Region "Override Switch"

    Private Sub tbutDebugOverrideSwitch_Click(sender As System.Object, e As System.EventArgs) Handles tbutDebugOverrideSwitch.Click
        DisableAllButtons()
        ' The override switch reading is refused both for HMU devices and for every FC250,
        ' whatever its run type.
        If m_oInterlock.IsHmu = True OrElse TypeOf m_oInterlock Is FC250 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2652), vbCritical, m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2658))
        Else
            If m_oInterlock.BypassSwitch = True Then
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3516))
            Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3517))
            End If
        End If
        EnableAllButtons()
    End Sub

#End Region

#Region "Display"

    Private Sub tbutDebugDisplay_Click(sender As System.Object, e As System.EventArgs) Handles tbutDebugDisplay.Click
        DisableAllButtons()
        ' The FC250 path reports whether Display(True) returned success. The other path reports
        ' unconditionally, because it ignores the return value.
        If TypeOf m_oInterlock Is FC250 Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3518))
            If m_oInterlock.Display(True) = True Then
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3519))
            Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3520))
            End If
            Thread.Sleep(2000)
            ' The display is switched off after two seconds on both paths, whether or not
            ' switching it on succeeded.
            m_oInterlock.Display(False)
        Else
            m_oInterlock.Display(True)
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3521))
            Thread.Sleep(2000)
            m_oInterlock.Display(False)
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3522))
        End If
        EnableAllButtons()
    End Sub

#End Region

#Region "Speaker"

    Private Sub tbutDebugSpeaker_Click(sender As System.Object, e As System.EventArgs) Handles tbutDebugSpeaker.Click
        DisableAllButtons()
        ' Same on, wait 2000 ms, off pattern as the display test. Only the FC250 path checks the
        ' result of Speaker(True).
        If TypeOf m_oInterlock Is FC250 Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3518))
            If m_oInterlock.Speaker(True) = True Then
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3523))
            Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3524))
            End If
            Thread.Sleep(2000)
            m_oInterlock.Speaker(False)
        Else
            m_oInterlock.Speaker(True)
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3525))
            Thread.Sleep(2000)
            m_oInterlock.Speaker(False)
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3526))
        End If
        EnableAllButtons()
    End Sub

#End Region

#Region "Pump"

    Private Sub tbutDebugPump_Click(sender As System.Object, e As System.EventArgs) Handles tbutDebugPump.Click
        DisableAllButtons()
        Dim success As Boolean
        ' PumpTest runs to completion before any status is written, so the first message and the
        ' result message appear together afterwards.
        success = m_oInterlock.PumpTest
        InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3527))
        If success = True Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3528))
        Else
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3529))
        End If
        EnableAllButtons()
    End Sub

#End Region
#Region "Backup Battery"

    Private Sub tbutDebugBackupBattery_Click(sender As System.Object, e As System.EventArgs) Handles tbutDebugBackupBattery.Click
        DisableAllButtons()
        ' Formatted the same way as the car battery reading, to two decimals with the same unit
        ' suffix.
        InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3531) & String.Format("{0:f2}", m_oInterlock.BackupBatteryVoltage) & m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3530))
        EnableAllButtons()
    End Sub

#End Region

#Region "Flow"

    Private Sub tbutDebugFlow_Click(sender As System.Object, e As System.EventArgs) Handles tbutDebugFlow.Click
        DisableAllButtons()
        ' Only zero versus non-zero is reported; the actual flow value is not shown.
        If m_oInterlock.Flow <> 0 Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3532))
        Else
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3533))
        End If
        EnableAllButtons()
    End Sub

#End Region

#Region "Event Log"

#Region "Open Event Log"

    Private Sub tbutOpenEventlog_Click(sender As Object, e As EventArgs) Handles tbutOpenEventlog.Click
        'open outside eventlog file
        Dim ofdTemp As New OpenFileDialog()
        ' The dialog lists only .sevt files. The chosen path is kept in the m_sEventLogPath field
        ' and is not a local variable.
        ofdTemp.Filter = "Sevt Log (*.sevt)|*.sevt"

        If ofdTemp.ShowDialog <> DialogResult.Cancel Then
            m_sEventLogPath = ofdTemp.FileName
            ' An empty file name goes to the message in the Else branch and leaves the handler.
            If m_sEventLogPath.Length > 0 Then
                If String.IsNullOrWhiteSpace(m_sEventLogPath) = False Then
                    Dim SSLR As New fSSRS_ReportViewer(True, True)
                    'get eventlog text file
                    Dim oEventLog As cEventLogSerializable = JsonConvert.DeserializeObject(Of cEventLogSerializable)(cCrypt.DecryptEventlog(m_sEventLogPath))
                    If oEventLog Is Nothing Then
                        MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3534), m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3535), MessageBoxButtons.OK)
                        SSLR.Dispose()
                        Exit Sub
                    End If

                    SSLR.ClientFirstName = oEventLog.ClientFirstName
                    SSLR.ClientLastName = oEventLog.ClientLastName
                    SSLR.client = m_oClientData
                    SSLR.eventlog = oEventLog
                    SSLR.odometer = oEventLog.Odometer
                    ' The viewer is shown modally, so the cleanup below runs only after the user
                    ' closes it.
                    SSLR.ShowDialog(Me)
                    ' The viewer's photo files are deleted once viewing ends, and so is the client
                    ' image file when one was produced.
                    For Each evp As cEventLogPhotoDR In SSLR.images
                        If System.IO.File.Exists(evp.FilePath) Then
                            System.IO.File.Delete(evp.FilePath)
                        End If
                    Next
                    If SSLR.ClientImageFileName <> "" AndAlso System.IO.File.Exists(SSLR.ClientImageFileName) Then
                        System.IO.File.Delete(SSLR.ClientImageFileName)
                    End If
                    SSLR.Dispose()
                End If
                Try
                    ' A selected file whose path ends in "OLD" is deleted after viewing. Any error
                    ' while deleting is swallowed, so a locked file is left in place silently.
                    If m_sEventLogPath.EndsWith("OLD") AndAlso System.IO.File.Exists(m_sEventLogPath) Then
                        System.IO.File.Delete(m_sEventLogPath)
                    End If
                Catch ex As Exception

                End Try
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2659))
                Exit Sub
            End If
        End If
    End Sub

#End Region

#Region "Download Event Log"

    Private Sub tbutDownloadEventlog_Click(sender As System.Object, e As System.EventArgs) Handles tbutDownloadEventlog.Click

        ' FullCharge100, FC250, CM250 and AutoCal devices ask the user to choose. Yes selects the
        ' ViewEventlog(False, False, True) call and No selects ViewEventlog(False, True, False).
        If m_oInterlock.DeviceType = eDeviceType.FullCharge100 Or m_oInterlock.DeviceType = eDeviceType.FC250 Or m_oInterlock.DeviceType = eDeviceType.CM250 Or m_oInterlock.DeviceType = eDeviceType.AutoCal Then
            If MsgBoxResult.Yes = MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2661), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2660)) Then
                ViewEventlog(False, False, True)
            Else
                ViewEventlog(False, True, False)
            End If
        ElseIf m_oInterlock.DeviceType = eDeviceType.Intoxilock Then
            ViewEventlog(False, True, False)
        Else
            ViewEventlog(False, False, True)
        End If
    End Sub

#End Region

#End Region

#Region "Self Test"

    Private Sub tbutDebugSelfTest_Click(sender As System.Object, e As System.EventArgs) Handles tbutDebugSelfTest.Click
        DisableAllButtons()
        Dim output As List(Of String) = New List(Of String)
        ' SelfTest fills output. An empty list leads to no record, while any entries are saved as
        ' a single device failure.
        m_oInterlock.SelfTest(False, output)
        If output.Count > 0 Then
            Try
                Dim df As New cDeviceFailureDR
                With df
                    .DeviceFailureID = 0
                    ' When no invoice service item is loaded, the failure is stored with
                    ' AppointmentID 0.
                    If m_oInvServiceItem IsNot Nothing Then
                        .AppointmentID = m_oInvServiceItem.AppointmentID
                    Else
                        .AppointmentID = 0
                    End If
                    .SerialNumber = m_oInterlock.HandsetSerialNumber
                    ' Entries are joined with a comma and a space, so ["A","B"] becomes "A, B",
                    ' placed after the localized prefix.
                    .Message = m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3439) & String.Join(", ", output)
                    .DeviceFailureDT = Date.Now
                    .LocationID = CInt(m_oClientData.SettingsGeneral.LocationID)
                End With
                SaveDeviceFailure(df)

            Catch ex As Exception

            End Try
        End If
        EnableAllButtons()
    End Sub

#End Region

#Region "Calibration"

    ''' <summary>
    ''' checks to see if calibration is overdue
    ''' </summary>
    ''' <returns>true means that calibration can procede</returns>
    ''' <remarks></remarks>
    Private Function CheckCalibrationDate() As Boolean
        Dim result As Boolean = True
        ' The prompt appears only when the last calibration is less than five days old. For
        ' example, calibrated 3 days ago means that date plus 5 days is still in the future, so
        ' the user is asked; calibrated 10 days ago returns True with no prompt.
        If m_oInterlock.LastCalibrationDate.AddDays(5) >= DateTime.Now Then
            ' Answering No is the only way the result becomes False, which makes the caller skip
            ' calibration.
            If MsgBoxResult.No = MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2662), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2663)) Then
                result = False
            End If
        End If
        Return result
    End Function

    Private Sub tsmiDebugCalibration_Calibrate_Click(sender As Object, e As EventArgs) Handles tsmiDebugCalibration_Calibrate.Click
        ' GetClientIDbySerial is given the handset serial before anything else in this handler
        ' runs.
        GetClientIDbySerial(m_oInterlock.HandsetSerialNumber)
        Dim calProps As cCalibrationProperties = New cCalibrationProperties

        ' The location's elevation is pushed to the device before calibration, and this happens
        ' even if the user then declines.
        m_oInterlock.Elevation = m_oLocationMe.Elevation
        If Me.CheckCalibrationDate() = False Then
            Exit Sub
        Else
            ' The default cCalibrationProperties created above is replaced by
            ' GetCalibrationSettings whenever calibration goes ahead.
            calProps = GetCalibrationSettings()
        End If
        Dim result As Device.eCalibrationResult = m_oInterlock.Calibrate(calProps)
        If result = Device.eCalibrationResult.NoErrorDetected Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3536))
        Else
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3537))
            ' Only FC250 devices are passed the failure result through NotifyCalibrationFail;
            ' other types just get the status line.
            If TypeOf m_oInterlock Is FC250 Then
                CType(m_oInterlock, FC250).NotifyCalibrationFail(result)
            End If
        End If
    End Sub

#End Region

#Region "Miscellaneous"

    Private Sub tbutCleanDevice_Click(sender As System.Object, e As System.EventArgs) Handles tbutCleanDevice.Click
        DownloadLogAndCleanDevice(True)
    End Sub

    Private Sub tbutUnOverride_Click(sender As System.Object, e As System.EventArgs) Handles tbutUnOverride.Click
        ' Calls ResetGrace directly, without disabling the buttons first.
        m_oInterlock.ResetGrace()
    End Sub

    Private Sub tbutDDPService_Click(sender As System.Object, e As System.EventArgs) Handles tbutDDPService.Click
        DisableAllButtons()

        InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3538))
        m_oInterlock.Elevation = m_oLocationMe.Elevation
        ' Calibrates with default cCalibrationProperties and skips both the recent-calibration
        ' prompt and GetCalibrationSettings.
        If m_oInterlock.Calibrate(New cCalibrationProperties) = Device.eCalibrationResult.NoErrorDetected Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3539))
            ' On success the next service date is set 30 days from now; for example, run at noon
            ' on day 1, it becomes noon on day 31.
            m_oInterlock.SetServiceDate(Date.Now.AddDays(30))
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3540))
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3541))
        Else
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3542))
        End If

        EnableAllButtons()
    End Sub

    Private Sub tbutFix710_Click(sender As System.Object, e As System.EventArgs) Handles tbutFix710.Click

        DisableAllButtons()
        Dim tempSerial As String
        ' The sequence runs only for firmware revision IDs 32 and 33. Any other revision gets a
        ' status message and the device is left untouched.
        Select Case m_oInterlock.GetHandsetFirmwareRevisionID
            Case 33, 32
                ' The serial is read before ResetMemory and written back after it. The event log
                ' is downloaded first, before the memory reset.
                tempSerial = m_oInterlock.HandsetSerialNumber
                m_oInterlock.DownloadEventLog(EventLogServiceID.FirmwareUpgrade, True, (False), False, True, True, False, Nothing, False, False, False)
                m_oInterlock.ResetMemory()
                ' A five-second pause separates the memory reset from the self test.
                Thread.Sleep(5000)
                m_oInterlock.SelfTest(False)
                m_oInterlock.HandsetSerialNumber = tempSerial
                ' After the serial is restored, the device clock is synchronised and the device's
                ' event log is cleared.
                m_oInterlock.SyncClock()
                m_oInterlock.ClearEventLog()

            Case Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3543))
        End Select

        EnableAllButtons()
    End Sub

    Private Sub tbutDownloadDates_Click(sender As System.Object, e As System.EventArgs) Handles tbutDownloadDates.Click
        ' FC100 and FC200 show two dates, and FC250 also shows its calibration init date. Any
        ' other device type shows nothing, and this handler does not disable the buttons.
        If TypeOf m_oInterlock Is FC100 OrElse TypeOf m_oInterlock Is FC200 Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3544) & m_oInterlock.ServiceDate.ToString)
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3545) & m_oInterlock.LastCalibrationDate.ToString)
        ElseIf TypeOf m_oInterlock Is FC250 Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3544) & CType(m_oInterlock, FC250).getServiceDate())
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3546) & CType(m_oInterlock, FC250).LastCalibrationInitDate.ToString)
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3547) & m_oInterlock.LastCalibrationDate.ToString)
        End If
    End Sub

#Region "Debug Tests"

    Private Sub tsmiCheckIgnitionHookupToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles tbutCheckIgnitionHookup.Click
        DisableAllButtons()
        m_oInterlock.CheckIgnitionHookup()
        EnableAllButtons()
    End Sub

    Private Sub tsmiChangeIgnitionSwitchModeToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles tbutChangeIgnitionSwitchMode.Click
        DisableAllButtons()
        ' Mode changes are offered only for FC100 and FC200; every other type gets the error box.
        If TypeOf m_oInterlock Is FC100 OrElse TypeOf m_oInterlock Is FC200 Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3548))
            m_oInterlock.ChangeIgnitionSwitchMode()
        Else
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2652), vbCritical, m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3040))
        End If
        EnableAllButtons()
    End Sub

    Private Sub tsmiChangeAlternatorSwitchModeToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles tbutChangeAlternatorSwitchMode.Click
        DisableAllButtons()
        If TypeOf m_oInterlock Is FC100 OrElse TypeOf m_oInterlock Is FC200 Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3549))
            m_oInterlock.ChangeAlternatorSwitchMode()
        Else
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2652), vbCritical, m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3041))
        End If
        EnableAllButtons()
    End Sub

    Private Sub tbutDetectCameraToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutDetectCamera.Click
        DisableAllButtons()
        m_oInterlock.PrintCameraInfo()
        EnableAllButtons()
    End Sub

    Private Sub tsmiLEDTestToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutCameraLEDTest.Click
        DisableAllButtons()
        ' Steps through blue on, red on, blue flash, red flash, blue off and red off, 250 ms
        ' apart, which blocks the UI for about 1.5 seconds.
        m_oInterlock.SetCameraLED(eLedTypes.Blue, eLedStates.On)
        Thread.Sleep(250)
        m_oInterlock.SetCameraLED(eLedTypes.Red, eLedStates.On)
        Thread.Sleep(250)
        m_oInterlock.SetCameraLED(eLedTypes.Blue, eLedStates.Flash)
        Thread.Sleep(250)
        m_oInterlock.SetCameraLED(eLedTypes.Red, eLedStates.Flash)
        Thread.Sleep(250)
        m_oInterlock.SetCameraLED(eLedTypes.Blue, eLedStates.Off)
        Thread.Sleep(250)
        m_oInterlock.SetCameraLED(eLedTypes.Red, eLedStates.Off)
        Thread.Sleep(250)
        EnableAllButtons()
    End Sub

    Private Sub tbutCaptureClientImageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutCaptureClientImage.Click
        ' SaveClientImage is called before the picture is fetched, and it sits outside the Try, so
        ' an exception from it is not caught here.
        m_oInterlock.SaveClientImage()
        Try

            Dim FileLoader As New cFileTransferThread(m_oClientData)
            ' The file is written as <m_iClientID>.bmp in the images folder, and any file with
            ' that name is overwritten.
            Dim sFile As String = IO.Path.Combine(m_oClientData.GetPath("images\"), m_iClientID & ".bmp")
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3550))
            ' The Using block disposes the image even when the Return inside it runs.
            Using img As Image = m_oInterlock.GetPicture()
                If img IsNot Nothing Then
                    ' When GetPicture returns Nothing, nothing is saved and nothing is uploaded.
                    img.Save(sFile)
                Else
                    InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3551))
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2664))
                    Return
                End If
            End Using
            ' The saved file is uploaded to the ClientCameraCaptureImage area. A False result and
            ' an exception lead to the same failure status and message.
            If FileLoader.UploadFile(sFile, FileArea.ClientCameraCaptureImage, "", True, "") = False Then
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3551))
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2664))
            Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3552))
            End If
        Catch ex As Exception
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug3551))
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2664))
        End Try
    End Sub

    Private Sub tbutUploadClientImage_Click(sender As Object, e As EventArgs) Handles tbutUploadClientImage.Click
        Dim ImageDialog As New OpenFileDialog
        ImageDialog.Filter = "Bitmap Files (*.bmp)|*.bmp"
        If ImageDialog.ShowDialog = DialogResult.OK Then
            ' The chosen bitmap is copied into the application startup folder as <ClientID>.bmp,
            ' overwriting any existing copy, and that copy is what gets uploaded. The name comes
            ' from m_oInterlock.ClientID rather than m_iClientID.
            Dim sFile As String = IO.Path.Combine(Application.StartupPath, m_oInterlock.ClientID & ".bmp")
            IO.File.Copy(ImageDialog.FileName, sFile, True)
            Dim FileLoader As New cFileTransferThread(m_oClientData)
            If FileLoader.UploadFile(sFile, FileArea.ClientCameraCaptureImage, "", True, "") = False Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2664))
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2665), MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.fDebug2666))
            End If
        End If
    End Sub

    Private Sub tbutCameraDisplaySettings_Click(sender As Object, e As EventArgs) Handles tbutCameraDisplaySettings.Click
        DisableAllButtons()
        ' Performs the same PrintCameraInfo call as the camera detect button.
        m_oInterlock.PrintCameraInfo()
        EnableAllButtons()
    End Sub

#End Region

#End Region

End Class
