' Handles the service form's toolbar and menu commands for a connected handset held in
' m_oInterlock, including calibration, memory reset, firmware updates, camera and LED checks,
' switch modes, client images and device-setting dialogs; it also covers connect handling, login
' checks and deinstall eligibility. Most device handlers share one pattern: record whether the
' entry and comment groups are enabled, disable them and all buttons, run the device call, then
' re-enable only the groups that were enabled and turn all buttons back on. Commands that apply
' only to some models are gated with TypeOf checks on FC100, FC200 and FC250. Results reach the
' user through InterlockStatus lines or message boxes built from localized resource text.
' EligibleForDeinstall combines a state-specific rules object, the device event log and user
' prompts into a single Boolean.
Option Explicit On

Imports BRIDEVEL_DeviceCommon
Imports SharedBusiCommon
Imports PlusCommon
Imports SerDeviceComm
Imports ComponentGo
Imports PlusResource
Imports PlusDeviceHandler
Imports PlusDataTransfer
Imports PlusDomain
Imports PlusClientData
Imports PlusBusi
Imports SharedBusi
Imports SharedBusi.ProgramEligibility.SharedProgramEligibilityHelper
Imports System.Deployment.Application

Partial Public Class fServiceR
    Inherits System.Windows.Forms.Form

#Region " Private Declarations "

#End Region

#Region " Buttons "

    '17390 - calibrate/fix unit seq#
    Private Sub tbutDDPService_Click(sender As Object, e As EventArgs) Handles tbutDDPService.Click
        'Purpose : This procedure updates the date of service of a round 1- slim 
        Dim bEntryState As Boolean = grpEntry.Enabled
        Dim bCommentState As Boolean = grpComments.Enabled
        ' Both groups' enabled states were captured before anything is disabled, so at the end
        ' only a group that was enabled before the click is turned back on, while EnableAllButtons
        ' runs regardless of the earlier state.
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.CalibratingUnitThisMayTakeAFewMinutes))

        'now calibrate the unit
        m_oInterlock.Elevation = m_oLocationMe.Elevation
        ' The unit's elevation is copied from the current location just before calibrating, so
        ' Calibrate runs with it set; any result other than Completed is reported as a failure and
        ' the service date is left unchanged.
        Select Case m_oInterlock.Calibrate(New cCalibrationProperties())
            Case Device.eCalibrationResult.Completed
                ' On success the service date becomes the current date and time plus 30 days, so a
                ' calibration done at 10:00 sets it to 10:00 thirty days later, before the
                ' disconnect and connect prompts are shown.
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.CalibrationSuccessful))
                'Update the date of service 
                m_oInterlock.SetServiceDate(DateTime.Now.AddDays(30))
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.ProcessCompleteDisconnectTheHandset))
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.PressConnectWhenReady))
            Case Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.CalibrationFailCheckComPortAndFileSettings))
        End Select

        If bEntryState = True Then AllowEntryInputs(True)
        If bCommentState = True Then AllowCommentInputs(True)
        EnableAllButtons()
    End Sub

    ''' <summary>
    ''' Runs the reset sequence only for the two FC250 24B firmware revisions matched below; any
    ''' other revision just gets a status message and no device command is sent.
    ''' </summary>
    Private Sub tbutFix710_Click(sender As Object, e As EventArgs) Handles tbutFix710.Click
        Dim bEntryState As Boolean = grpEntry.Enabled
        Dim bCommentState As Boolean = grpComments.Enabled

        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()

        Select Case m_oInterlock.GetHandsetFirmwareRevisionID
            Case eFirmwareRevisionID.FC250_24B_Plus, eFirmwareRevisionID.FC250_24B_Pro
                'backup the SN
                Dim sSN As String = m_oInterlock.HandsetSerialNumber

                ' Order matters here: the global event log is downloaded before ResetMemory and
                ' ClearEventLog run, and the serial number saved above is written back only after
                ' the reset and self test.
                m_oInterlock.DownloadEventLog(EventLogServiceID.GlobalEventLog, True, False, False, True, True, False, Nothing, False, False, False)
                m_oInterlock.ResetMemory()
                ' Waits five seconds between the reset and the self test, blocking the UI thread
                ' for that time.
                Threading.Thread.Sleep(5000)
                m_oInterlock.SelfTest(False)         'self test device

                'reset the SN
                m_oInterlock.HandsetSerialNumber = sSN
                ' The clock is synced and the event log cleared only after the serial number is
                ' restored, which ends the sequence.
                m_oInterlock.SyncClock()
                m_oInterlock.ClearEventLog()
            Case Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.NotAFC250Device))
        End Select

        If bEntryState = True Then AllowEntryInputs(True)
        If bCommentState = True Then AllowCommentInputs(True)
        EnableAllButtons()
    End Sub

    ''' <summary>
    ''' Shows stored dates only for FC100, FC200 and FC250 handsets; for any other device type
    ''' nothing is displayed. FC250 reports the calibration start and completion dates separately
    ''' and reads its service date through its own getServiceDate.
    ''' </summary>
    Private Sub tbutDownloadDates_Click(sender As Object, e As EventArgs) Handles tbutDownloadDates.Click
        If TypeOf m_oInterlock Is FC100 OrElse TypeOf m_oInterlock Is FC200 Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.DatesDownloadServiceDate) & m_oInterlock.ServiceDate.ToString)
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.DatesDownloadCalibrationDate) & m_oInterlock.LastCalibrationDate.ToString)
        ElseIf TypeOf m_oInterlock Is FC250 Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.DatesDownloadServiceDate) & CType(m_oInterlock, FC250).getServiceDate)
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.DatesDownloadCalibrationInitDate) & CType(m_oInterlock, FC250).LastCalibrationInitDate.ToString)
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.DatesDownloadCalibrationCompleteDate) & m_oInterlock.LastCalibrationDate.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Runs the device's ignition hookup check under the input lock; no device-type check is made
    ''' here, so any type handling is left to the device object.
    ''' </summary>
    Private Sub tsmiCheckIgnitionHookupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutCheckIgnitionHookup.Click
        Dim bEntryState As Boolean = grpEntry.Enabled
        Dim bCommentState As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        m_oInterlock.CheckIgnitionHookup()
        If bEntryState = True Then AllowEntryInputs(True)
        If bCommentState = True Then AllowCommentInputs(True)
        EnableAllButtons()
    End Sub

    ''' <summary>
    ''' Only FC100 and FC200 handsets get the mode change; others get a critical message box. The 5
    ''' VDC status text is posted before the device call starts.
    ''' </summary>
    Private Sub tsmiChangeIgnitionSwitchModeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutChangeIgnitionSwitchMode.Click
        Dim bEntryState As Boolean = grpEntry.Enabled
        Dim bCommentState As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        If TypeOf m_oInterlock Is FC100 OrElse TypeOf m_oInterlock Is FC200 Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.ChangingIgnitionSwitchModeDoNotConnect5VDCSupplyUntilPrompted))
            m_oInterlock.ChangeIgnitionSwitchMode()
        Else
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MENOTAVAILABLEFORTHISDEVICETYPE), MsgBoxStyle.Critical, m_oClientData.LangResource.GetTextC(ResTextClient.ChangeIgnitionSwitchMode))
        End If
        If bEntryState = True Then AllowEntryInputs(True)
        If bCommentState = True Then AllowCommentInputs(True)
        EnableAllButtons()
    End Sub

    ''' <summary>
    ''' Same gating and flow as the ignition switch mode change, applied to the alternator switch
    ''' mode.
    ''' </summary>
    Private Sub tsmiChangeAlternatorSwitchModeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutChangeAlternatorSwitchMode.Click
        Dim bEntryState As Boolean = grpEntry.Enabled
        Dim bCommentState As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        If TypeOf m_oInterlock Is FC100 OrElse TypeOf m_oInterlock Is FC200 Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.ChangingAlternatorSwitchModeDoNotConnect5VDCSupplyUntilPrompted))
            m_oInterlock.ChangeAlternatorSwitchMode()
        Else
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MENOTAVAILABLEFORTHISDEVICETYPE), MsgBoxStyle.Critical, m_oClientData.LangResource.GetTextC(ResTextClient.ChangeAlternatorSwitchMode))
        End If
        If bEntryState = True Then AllowEntryInputs(True)
        If bCommentState = True Then AllowCommentInputs(True)
        EnableAllButtons()
    End Sub
    ''' <summary>
    ''' Only FC250 handsets accept the hybrid relay setting; the status line here is fixed English
    ''' text rather than a language resource.
    ''' </summary>
    Private Sub EnableHybridRelayToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnableHybridRelayToolStripMenuItem.Click
        Dim bEntryState As Boolean = grpEntry.Enabled
        Dim bCommentState As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        If TypeOf m_oInterlock Is FC250 Then
            CType(m_oInterlock, FC250).SetHybridRelay(True)
            InterlockStatus("Hybrid Relay has been enabled.")
        Else
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MENOTAVAILABLEFORTHISDEVICETYPE), MsgBoxStyle.Critical, m_oClientData.LangResource.GetTextC(ResTextClient.ChangeAlternatorSwitchMode))
        End If
        If bEntryState = True Then AllowEntryInputs(True)
        If bCommentState = True Then AllowCommentInputs(True)
        EnableAllButtons()
    End Sub
    ''' <summary>
    ''' Counterpart of the enable handler, passing False to SetHybridRelay under the same FC250
    ''' check.
    ''' </summary>
    Private Sub DisableHybridRelayToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DisableHybridRelayToolStripMenuItem.Click
        Dim bEntryState As Boolean = grpEntry.Enabled
        Dim bCommentState As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        If TypeOf m_oInterlock Is FC250 Then
            CType(m_oInterlock, FC250).SetHybridRelay(False)
            InterlockStatus("Hybrid Relay has been disabled.")
        Else
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MENOTAVAILABLEFORTHISDEVICETYPE), MsgBoxStyle.Critical, m_oClientData.LangResource.GetTextC(ResTextClient.ChangeAlternatorSwitchMode))
        End If
        If bEntryState = True Then AllowEntryInputs(True)
        If bCommentState = True Then AllowCommentInputs(True)
        EnableAllButtons()
    End Sub


    ''' <summary>
    ''' Prints the camera information under the input lock; the camera display settings handler
    ''' makes the same call.
    ''' </summary>
    Private Sub tbutDetectCameraToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutDetectCamera.Click
        Dim bEntryState As Boolean = grpEntry.Enabled
        Dim bCommentState As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        m_oInterlock.PrintCameraInfo()
        If bEntryState = True Then AllowEntryInputs(True)
        If bCommentState = True Then AllowCommentInputs(True)
        EnableAllButtons()
    End Sub

    ''' <summary>
    ''' Steps both camera LEDs through flash, on and off, green before red, pausing 250 ms after
    ''' each of the six calls, so the UI thread is blocked for about 1.5 seconds and both LEDs end
    ''' off.
    ''' </summary>
    Private Sub tsmiLEDTestToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutCameraLEDTest.Click
        Dim bEntryState As Boolean = grpEntry.Enabled
        Dim bCommentState As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        m_oInterlock.SetCameraLED(eLedTypes.Green, eLedStates.Flash)
        Threading.Thread.Sleep(250)
        m_oInterlock.SetCameraLED(eLedTypes.Red, eLedStates.Flash)
        Threading.Thread.Sleep(250)
        m_oInterlock.SetCameraLED(eLedTypes.Green, eLedStates.On)
        Threading.Thread.Sleep(250)
        m_oInterlock.SetCameraLED(eLedTypes.Red, eLedStates.On)
        Threading.Thread.Sleep(250)
        m_oInterlock.SetCameraLED(eLedTypes.Green, eLedStates.Off)
        Threading.Thread.Sleep(250)
        m_oInterlock.SetCameraLED(eLedTypes.Red, eLedStates.Off)
        Threading.Thread.Sleep(250)

        If bEntryState = True Then AllowEntryInputs(True)
        If bCommentState = True Then AllowCommentInputs(True)
        EnableAllButtons()
    End Sub

    ''' <summary>
    ''' SaveClientImage runs before the Try, so only the later steps are covered by its Catch.
    ''' </summary>
    Private Sub tbutCaptureClientImageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutCaptureClientImage.Click
        m_oInterlock.SaveClientImage()
        Try
            Dim oFT As New cFileTransferThread(m_oClientData)
            ' The local file is named from the form's client ID in the images folder, so client
            ' 123 is written to images\123.bmp.
            Dim sFullFilePath As String = IO.Path.Combine(m_oClientData.GetPath("images\"), m_iClientID & ".bmp")
            Dim bm As Image

            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.CapturingClientImageSavingToDirectory))
            bm = m_oInterlock.GetPicture
            ' When GetPicture returns Nothing, no file is written, the upload is skipped and the
            ' failure message is shown.
            If bm IsNot Nothing Then bm.Save(sFullFilePath)
            If bm Is Nothing OrElse Not oFT.UploadFile(sFullFilePath, FileArea.CompanyLogo, "", True, "") Then
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SavingOfCapturedClientImageFailedPleaseSeeExceptionLogForDetails))
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.SavingOfCapturedClientImageFailedPleaseSeeExceptionLogForDetailsMsg))
            Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.CapturingClientImageSuccessful))
            End If
        Catch ex As Exception
            ' Any exception in the Try ends with the same status line and message box as a missing
            ' picture or a failed upload.
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SavingOfCapturedClientImageFailedPleaseSeeExceptionLogForDetails))
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.SavingOfCapturedClientImageFailedPleaseSeeExceptionLogForDetailsMsg))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the chosen bitmap locally and uploads it to the same file area used for captured
    ''' images; cancelling the dialog does nothing.
    ''' </summary>
    Private Sub tbutUploadClientImage_Click(sender As Object, e As EventArgs) Handles tbutUploadClientImage.Click
        Dim ofd As New OpenFileDialog
        ofd.Filter = "Bitmap Files (*.bmp)|*.bmp"
        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The copy is named after the handset's ClientID in the application startup folder.
            ' An existing file of that name is overwritten.
            Dim sFullFilePath As String = IO.Path.Combine(Application.StartupPath, m_oInterlock.ClientID & ".bmp")
            Dim oFT As New cFileTransferThread(m_oClientData)

            IO.File.Copy(ofd.FileName, sFullFilePath, True)
            ' The success message below is shown only when the upload succeeds.
            If oFT.UploadFile(sFullFilePath, FileArea.CompanyLogo, "", True, "") Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.UploadOfClientImageSuccesfulPleaseUseCaptureClientImageToSaveTheImageToTheHandset), , m_oClientData.LangResource.GetTextC(ResTextClient.UploadSuccessful))
            Else
                MsgBox("Upload of client image failed.", MsgBoxStyle.Critical)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes the same PrintCameraInfo call as the camera detect handler, under the same input lock.
    ''' </summary>
    Private Sub tbutCameraDisplaySettings_Click(sender As Object, e As EventArgs) Handles tbutCameraDisplaySettings.Click
        Dim bEntryState As Boolean = grpEntry.Enabled
        Dim bCommentState As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        m_oInterlock.PrintCameraInfo()
        If bEntryState = True Then AllowEntryInputs(True)
        If bCommentState = True Then AllowCommentInputs(True)
        EnableAllButtons()
    End Sub

    ''' <summary>
    ''' Only FC100 handsets proceed; the handset serial number is then written as the camera serial
    ''' number while the hourglass shows.
    ''' </summary>
    Private Sub tbutCameraUpdateSettings_Click(sender As Object, e As EventArgs) Handles tbutCameraUpdateSettings.Click
        If TypeOf m_oInterlock IsNot FC100 Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.ModuleNotAvailable))
            Return
        End If

        Showhourglass(Me, True)
        m_oInterlock.SetCameraSerialNumber(m_oInterlock.HandsetSerialNumber)
        Showhourglass(Me, False)
    End Sub

    ''' <summary>
    ''' Warm-up times are refused for FC250 handsets; every other type opens the warm-up dialog with
    ''' the device's client options and saving allowed.
    ''' </summary>
    Private Sub WarmupTimes_Click(sender As Object, e As EventArgs) Handles tbutWarmupTimes.Click
        If TypeOf m_oInterlock Is FC250 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MENOTAVAILABLEFORTHISDEVICETYPE), MsgBoxStyle.Critical, "Warm-up Times")
            Exit Sub
        End If
        Dim fwarmup As New fWarmup(m_fMainForm, m_oClientData, m_oInterlock.GetClientOptions, m_oInterlock)
        fwarmup.SetDeviceObject(m_oInterlock)
        fwarmup.AllowSave = True
        fwarmup.ShowDialog()
    End Sub
    '22 Aug 2012 -- For case 14560 - Company wide NOL
    Private Sub RestrictedDrivingTimes_Click(sender As Object, e As EventArgs) Handles tbutRestrictedDriveTimes.Click
        ' Client options are read from the device and assigned after construction, before the
        ' dialog opens with saving allowed.
        Dim o As New fRestrictedDriving(m_fMainForm, m_oClientData, m_oInterlock)
        o.SetDeviceObject(m_oInterlock)
        o.ClientOption = m_oInterlock.GetClientOptions
        o.AllowSave = True
        o.ShowDialog()
    End Sub
    ''' <summary>
    ''' Reads the device clock once and appends it to the localized label in the status area.
    ''' </summary>
    Private Sub TimeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutTime.Click
        InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.CurrentDeviceTimeTime) & m_oInterlock.DeviceTime.ToString)
    End Sub

    ''' <summary>
    ''' Opens the solution dialog owned by this form; no device call is made here.
    ''' </summary>
    Private Sub tsmiDebugCalibration_UpdateBottle_Click(sender As Object, e As EventArgs) Handles tsmiDebugCalibration_UpdateBottle.Click
        Dim solution As New fSolution(m_fMainForm, m_oClientData)
        solution.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' The command window opens only when the text entered in the password dialog equals the fixed
    ''' string exactly. It receives the device, the main form's selected device type, the handset
    ''' port setting and this form's connection flag.
    ''' </summary>
    Private Sub tbutCommandWindow_Click(sender As Object, e As EventArgs) Handles tbutCommandWindow.Click
        Dim stringPh As New fPassword(m_oClientData)
        stringPh.ShowDialog()
        If stringPh.Password = "<COMMAND_WINDOW_PASSWORD>" Then
            Dim dualF As New fCmdWindow(m_oInterlock, m_fMainForm.cbxDeviceType.SelectedValue, m_oClientData)
            dualF.PortName = m_oClientData.SettingsGeneral.HandsetComm
            dualF.Connected = m_bConnected
            dualF.ShowDialog()
        Else
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.AccessDenied))
        End If
    End Sub

    Private Sub tbutTraining_Click(sender As Object, e As EventArgs) Handles tbutTraining.Click
        Dim training As New fTraining(m_oInterlock, m_oClientData)
        training.ShowDialog()
    End Sub

    ''' <summary>
    ''' The loopback test is called through Device rather than through the current handset object,
    ''' so it does not use m_oInterlock.
    ''' </summary>
    Private Sub CableTest_Click(sender As Object, e As EventArgs) Handles tbutCableTest.Click
        Showhourglass(Me, True)
        Device.CableLoopbackTest()
        Showhourglass(Me, False)
    End Sub

    ''' <summary>
    ''' The dry gas detect, purge and sleep handlers each wrap a single device call in the hourglass
    ''' without locking inputs or buttons.
    ''' </summary>
    Private Sub DetectDryGasToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutDetectDryGas.Click
        Showhourglass(Me, True)
        m_oInterlock.DryGasDetect()
        Showhourglass(Me, False)
    End Sub

    Private Sub PurgeSystemToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutPurgeSystem.Click
        Showhourglass(Me, True)
        m_oInterlock.DryGasPurge()
        Showhourglass(Me, False)
    End Sub

    Private Sub EnterSleepMode_Click(sender As Object, e As EventArgs) Handles tbutEnterSleepMode.Click
        Showhourglass(Me, True)
        m_oInterlock.PowerDown()
        Showhourglass(Me, False)
    End Sub

    Private Sub SerialNumberToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutSerialNumber.Click
        Dim bEntryState As Boolean = grpEntry.Enabled
        Dim bCommentState As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        m_oInterlock.DisplaySerialNumbers()
        If bEntryState = True Then AllowEntryInputs(True)
        If bCommentState = True Then AllowCommentInputs(True)
        EnableAllButtons()
    End Sub

    Private Sub VersionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutVersion.Click
        Dim bEntryState As Boolean = grpEntry.Enabled
        Dim bCommentState As Boolean = grpComments.Enabled
        AllowEntryInputs(False)
        AllowCommentInputs(False)
        DisableAllButtons()
        m_oInterlock.DisplayFirmwareVersions()
        If bEntryState = True Then AllowEntryInputs(True)
        If bCommentState = True Then AllowCommentInputs(True)
        EnableAllButtons()
    End Sub

    ''' <summary>
    ''' The repository is checked for an update first when its revisions load; otherwise a status
    ''' message is posted. The plain CheckForFirmwareUpdate call then runs in either case.
    ''' </summary>
    Private Sub UpdateFirmwareToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutUpdateFirmware.Click
        Showhourglass(Me, True)
        DisableAllButtons()

        Dim repository As UnifiedBusiness.FirmwareRevision.FirmwareRevisionRepository = Nothing
        If UnifiedLocalRepository.UnifiedLocalRepositoryManager.GetFirmwareRevisionsFromRepository(repository) Then
            m_oInterlock.CheckForFirmwareUpdateFromRepository(repository)
        Else
            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.UnableToConnectToPlusRepositoryMayNeedLatestComDrvPleaseContactSupport), False)
        End If

        m_oInterlock.CheckForFirmwareUpdate(Nothing, Nothing, Nothing)

        ' The unit-type step runs only for an online, connected FC250 handset.
        If m_oClientData.IsOnline AndAlso m_bConnected AndAlso TypeOf m_oInterlock Is FC250 Then
            ' Starts at 0, so when the web service throws and the brand matches none of the three
            ' below, 0 is the value that gets applied.
            Dim iUnitType As Object = 0
            Try
                iUnitType = m_oClientData.LSWebService.IID_GetUnitType(m_oInterlock.HandsetSerialNumber, CInt(m_oClientData.GetJurisdictionID))
            Catch ex As Exception
                ' On a web service failure a fixed fallback unit type is chosen from the login's
                ' brand; each brand test is separate, and the choice is written to the log.
                If m_oClientData.LoginDR.BrandId = BrandID.RenbeRo Then
                    iUnitType = 50
                    m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to Guardian")
                End If

                If m_oClientData.LoginDR.BrandId = BrandID.CydeZo Then
                    iUnitType = 46
                    m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to CydeZo")
                End If
                If m_oClientData.LoginDR.BrandId = BrandID.Alremex Then
                    iUnitType = 56
                    m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to Alremex")
                End If
            Finally
                ' Finally applies the unit type whether it came from the web service, a brand
                ' fallback or the initial 0.
                CType(m_oInterlock, FC250).SetManufacturerConfigFromUnitType(iUnitType)
            End Try
        End If

        EnableAllButtons()
        Showhourglass(Me, False)
    End Sub

#End Region


    ''' <summary>
    ''' Shows the hourglass and disables every button; ConnectButtonClick hides the hourglass again
    ''' in its Finally.
    ''' </summary>
    Private Sub ButtonClickBegin()
        Showhourglass(Me, True)
        DisableAllButtons()
    End Sub

    ''' <summary>
    ''' Both connect controls are disabled before Connect, so neither can be clicked while the
    ''' attempt runs.
    ''' </summary>
    Private Sub ConnectButtonClick()
        Try
            ButtonClickBegin()
            butConnect.Enabled = False
            tbutConnect.Enabled = False

            Connect()

        Catch ex As Exception
            ' After a failure the form disconnects, and then each connect control is enabled
            ' exactly when m_bConnected is False. The second = is a comparison, so the line reads
            ' Enabled = (m_bConnected = False).
            Disconnect(True)
            butConnect.Enabled = m_bConnected = False
            tbutConnect.Enabled = m_bConnected = False
            m_oClientData.LogException(ex, False)
        Finally
            Showhourglass(Me, False)
        End Try
    End Sub

    ' case 8462  
    Private Sub butConnect_Click(sender As Object, e As EventArgs) Handles butConnect.Click
        ConnectButtonClick()
    End Sub

    ''' <summary>
    ''' On each tick the login is rechecked; once it is invalid the form closes, is disposed and the
    ''' timer stops, and any exception in this check is ignored.
    ''' </summary>
    Private Sub m_tUserSessionTimer_Tick(sender As Object, e As EventArgs) Handles m_tUserSessionTimer.Tick
        Try
            If Not m_oClientData.isLoginValid Then
                Close()
                Dispose(True)
                m_tUserSessionTimer.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub fServiceR_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' case 13768 - InActivity Timer issue
        Try
            ' The same login check runs once when the form is first shown, so a form opened after
            ' the login became invalid closes at once.
            If Not m_oClientData.isLoginValid Then
                Close()
                Dispose(True)
                m_tUserSessionTimer.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Compares field names case-insensitively by upper-casing both sides, so a FieldName of
    ''' "ClientID" matches "clientid"; both strings must be non-Nothing, since ToUpper is called on
    ''' each.
    ''' </summary>
    Public Shared Function CompareError(Item As cValidationError, value As String) As Boolean
        Dim val As Boolean = (Item.FieldName.ToUpper = value.ToUpper)
        Return val
    End Function

    '7 Nov 2011 - case 13765 - DOC changes
    Private Function EligibleForDeinstall(dtProgEndDt As DateTime, sDLNum As String, iStateOfConvictionID As Integer) As Boolean
        ' The eligibility rules come from an object chosen by the state of conviction; when that
        ' object needs no deinstall check, True is returned without reading the device.
        Dim oProgEligibility As ProgramEligibility.SharedProgramEligibility_Base
        oProgEligibility = ProgramEligibility.SharedProgramEligibilityFactory.GetProgramEligibilityObject(cProgramEligibility.StateOfConvictionIDToString(iStateOfConvictionID))

        If Not oProgEligibility.RequiresDeinstallCheck Then
            Return True
        End If


        Dim oEligibilityHelper As New SharedProgramEligibility_DeinstallDR
        Dim oEventLogFileDR As New cEventlogFileDR
        Dim oEventLogData As New cEventLogSerializable
        Dim result As Device.eEventLogDownloadResult

        '18 Jan 2011 - On some early DOC units, the device may not have a global event log. If this is the case, it would be ok to DOC an install
        result = m_oInterlock.GetEventLog(oEventLogData, oEventLogFileDR, False, True, True, False)
        ' If the event log download does not complete, the user's Yes or No decides the result and
        ' no rule check runs.
        If result <> Device.eEventLogDownloadResult.Completed Then
            Dim iMsgResult As MsgBoxResult
            iMsgResult = MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.UnableToRetrieveEventLogPleaseCycleTheUnitPowerAndTryGetEventLogAgainIFTheEventLogIsNotRetrievedOnTheSecondTryYoullNeedToBringInTheEventLogToTheOfficeForManualVerificationPleaseSelectYesIfYoureConfidentThatTheProperOutputsWereReceivedOnScreen), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient.UnableToFindEventLog))
            If iMsgResult = MsgBoxResult.Yes Then
                'User has determined after checking each output that no problems are occured during the download, override the error
                Return True
            Else
                Return False
            End If
        End If


        oEligibilityHelper.EventsToCheck = New List(Of DeviceEvent)
        'Retrieve global event codes
        If oEventLogFileDR.EventLogDetails IsNot Nothing Then
            ' Events come from the event log file details when those exist, keeping each detail's
            ' EventTime; otherwise they come from the serialized log, where only the date part of
            ' each event time is kept.
            For Each drEventDetail As cEventlogFileDetailDR In oEventLogFileDR.EventLogDetails
                oEligibilityHelper.EventsToCheck.Add(New DeviceEvent(drEventDetail.EventType, drEventDetail.EventValue, drEventDetail.EventTime))
            Next
        Else
            For Each grEvent As SerializableEventLogDetailItem In oEventLogData.Events
                oEligibilityHelper.EventsToCheck.Add(New DeviceEvent(grEvent.EventCode, grEvent.EventValue, grEvent.EventDate.Date))
            Next
        End If

        ' The helper carries the state's violation codes, the driver's licence number and the
        ' entered program end date into the rule check.
        oEligibilityHelper.ViolationEventCodes = cProgramEligibility.GetDeinstallViolationCodes(iStateOfConvictionID)
        oEligibilityHelper.sDriversLicense = sDLNum
        oEligibilityHelper.ProgramEndDate = dtProgEndDt

        ' Eligible returns True at once, while NeedsOverride and Ineligible let the user accept
        ' with Yes; the final Return True covers any other result value.
        Select Case oProgEligibility.EligibleForDeinstall(oEligibilityHelper)
            Case eDeinstallEligibilityResult.Eligible
                Return True
            Case eDeinstallEligibilityResult.NeedsOverride
                ' The end date shown is read from the helper after the check, not from the
                ' dtProgEndDt argument.
                If MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ThePermitEndDateIsEarlierThanTheProgEndDtEnteredPleaseSelectYesIfYoureConEndDtAndTheNewProgEndDtIs) & oEligibilityHelper.ProgramEndDate & m_oClientData.LangResource.GetTextC(ResTextClient.PleaseSelectNoIfYoureUncer), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient.UnableToFindEventLog)) = MsgBoxResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            Case eDeinstallEligibilityResult.Ineligible
                Dim strViolationEvents As String = ""
                ' The client's program end date is set from the helper and saved to the manifest
                ' before the prompt, so it is saved whatever the user answers.
                Dim c As cClient = m_oClientData.GetClientLocal(m_iClientID, m_iClientLocationID)

                c.ProgEndDate = oEligibilityHelper.ProgramEndDate.Date
                DebugPrint(m_oClientData.LangResource.GetTextC(ResTextClient.EligibilityForClientIDUpdatingTalvaTixZToSavePendingChanges) & c.ClientID & m_oClientData.LangResource.GetTextC(ResTextClient.ProgramEndDateSetTo) & c.ProgEndDate)
                m_oClientData.GetManifestWork.SaveManifestObject(ManifestItemType.ClientZ, c, 0)

                ' Each violation event becomes one line of description, " - " and time ending in
                ' vbCr, so two events give two lines in the message.
                For Each drEventDetail As DeviceEvent In oEligibilityHelper.out_ViolationEvents
                    strViolationEvents &= UnifiedLocalRepository.EventLog.EventDescription(drEventDetail.EventCode) & " - " & drEventDetail.EventDt & vbCr
                Next

                If MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.UnitDeinstallIneligibleDueToTheFollowingEventsInTheLogTimestampEnd) & vbCr & vbCr & strViolationEvents & vbCr & m_oClientData.LangResource.GetTextC(ResTextClient.IfYoureConfidentPleaseSelectYesTheNewProgEndDtIs) & oEligibilityHelper.ProgramEndDate.Date & m_oClientData.LangResource.GetTextC(ResTextClient.PleaseSelectNoIfYoureUncer), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient.UnableToFindEventLog)) = MsgBoxResult.Yes Then
                    Return True
                Else
                    Return False
                End If
        End Select

        Return True
    End Function

End Class
