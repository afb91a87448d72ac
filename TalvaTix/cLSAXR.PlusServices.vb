' Runs the service workflows for a connected device (monitor, de-install, receive from factory,
' send out, swap-out, swap-in and early recall) and the handset, relay and camera firmware
' updates. Each workflow drives m_oDevice through a fixed order of checks, event log download,
' clock sync, event log clearing and calibration. It keeps comparing the device serial number with
' one captured at the start, so a device exchanged mid-run stops the workflow. Monitor and early
' recall turn most failures into a forced swap-out by raising ForceSwapout and calling PlusSwapOut
' before returning ForceSwapIn; the other workflows just return False. m_bFailedCalibration is set
' when calibration fails in those two, and later service retries of the monitor read it.
Imports LSA_DeviceCommon
Imports PlusClientData
Imports PlusDataTransfer
Imports PlusDomain
Imports SerDeviceComm

Partial Public Class cLSAXR

#Region " ?"

#End Region

#Region " Read Only Properties "

#End Region

#Region " Internal Procedures "

    ''' <summary>
    ''' Returns Cancel when the serial number no longer matches sSerialNumber, ForceSwapIn after a
    ''' swap-out on any failed check, and Success otherwise; PlusSwapOut's own result is never
    ''' consulted, so ForceSwapIn is returned even if the swap-out itself fails.
    ''' </summary>
    Private Function PlusMonitor(ByVal oCal As cCalibrationProperties, ByVal bCalibrate As Boolean, ByVal bServiceRetry As Boolean, ByVal sSerialNumber As String, ByVal bDualStability As Boolean, ByVal bStarterTest As Boolean, ByVal bHornTest As Boolean) As eLSAXReturn
        ' The year is read before SyncClock runs, so the test uses the device time as it was at
        ' entry; when it is 2031, FixDeathClock runs after each successful clock sync and its
        ' outcome is read from m_bDeathClockSynced.
        Dim bDay31NeedsFixing As Boolean = (m_oDevice.Time.Year = 2031)
        Dim bCalibrationSuccess As Boolean

        m_oDevice.DeviceStatus("Begin Monitor:")

        ' The caller's serial number must match the connected device before anything is written; a
        ' mismatch cancels with no swap-out.
        If m_oDevice.SerialNumber <> sSerialNumber Then
            Return eLSAXReturn.Cancel
        End If

        'Verify Temp Settings
        If Not VerifyTempSettings() Then
            m_oDevice.DeviceStatus("FAILED - Factory Settings - Temperature")
            RaiseEvent ForceSwapout("FAILED - Factory Settings - Temperature")
            PlusSwapOut(False, False)
            Return eLSAXReturn.ForceSwapIn
        End If

        'Verify Installation
        If Not VerifyInstallation(bStarterTest, bHornTest) Then
            m_oDevice.DeviceStatus("FAILED - Installation Verification")
            RaiseEvent ForceSwapout("FAILED - Installation Verification")
            PlusSwapOut(False, False)
            Return eLSAXReturn.ForceSwapIn
        End If

        'Do Self Test
        If (bServiceRetry = False) Or (Not m_bFailedCalibration) Then
            ' The self test is skipped only when this is a service retry and an earlier
            ' calibration failed, since the condition equals Not (bServiceRetry And
            ' m_bFailedCalibration).
            If Not SelfTest() Then
                RaiseEvent ForceSwapout("Device Failure Flag Found")
                PlusSwapOut(False, False)
                Return eLSAXReturn.ForceSwapIn
            End If
        End If

        'Make sure nothing has changed
        If m_oDevice.SerialNumber <> sSerialNumber Then
            Return eLSAXReturn.Cancel
        End If

        If bCalibrate Then
            'Do Stability Test
            Dim bStabilityTestSuccess As Boolean = True

            ' A False here does not fail the device; it only sends the flow into the calibration
            ' loop below, so on such a retry calibration always runs.
            If bServiceRetry And m_bFailedCalibration Then
                'Skip stability test for service retests if a calibration has previously failed to prevent the service retest from failing the device twice.
                'Calibrations get done twice during service retests, so the stability test will fail twice as well.
                bStabilityTestSuccess = False
            Else
                bStabilityTestSuccess = False
                ' With bDualStability two consecutive passes are needed; a failure on either run
                ' leaves bStabilityTestSuccess False and calibration follows. When stability
                ' passes, no calibration is done at all.
                If m_oDevice.StabilityTest(oCal) Then
                    If bDualStability Then
                        If m_oDevice.StabilityTest(oCal) Then bStabilityTestSuccess = True
                    Else
                        bStabilityTestSuccess = True
                    End If
                End If
            End If


            'Make sure nothing has changed
            If m_oDevice.SerialNumber <> sSerialNumber Then
                Return eLSAXReturn.Cancel
            End If

            ' Service retries skip the download. On failure PlusSwapOut gets bEvtLogDownloadFailed
            ' True, so the forced swap-out keeps client data and the event log instead of clearing
            ' them.
            If Not bServiceRetry Then
                If Not DownloadEventLog(EventLogServiceID.Monitor, True, False, False) Then
                    m_oDevice.DeviceStatus("FAILED - Event Log Download")
                    RaiseEvent ForceSwapout("FAILED - Event Log Download")
                    PlusSwapOut(True, False, True)
                    Return eLSAXReturn.ForceSwapIn
                End If
            End If

            'Sync clock
            If Not m_oDevice.SyncClock() Then
                m_oDevice.DeviceStatus("FAILED - Clock Sync")
                RaiseEvent ForceSwapout("FAILED - Clock Sync")
                PlusSwapOut(True, False)
                Return eLSAXReturn.ForceSwapIn
            End If

            If bDay31NeedsFixing Then
                FixDeathClock()
                If Not m_bDeathClockSynced Then
                    m_oDevice.DeviceStatus("FAILED - Clock Sync")
                    RaiseEvent ForceSwapout("FAILED - Clock Sync")
                    PlusSwapOut(True, False)
                    Return eLSAXReturn.ForceSwapIn
                End If
            End If

            'Clear Event Log (but only if device after the clock has been synced)
            m_oDevice.ClearEventLog()

            'If cal fails: start FailCal process
            'Do Calibration
            If Not bStabilityTestSuccess Then

                ' At most two calibration attempts: i takes 2 then 1 and the loop exits on the
                ' first success, so one failure followed by a success still counts as success; the
                ' serial is rechecked before each attempt.
                For i As Integer = 2 To 1 Step -1
                    If m_oDevice.SerialNumber <> sSerialNumber Then
                        Return eLSAXReturn.Cancel
                    End If
                    bCalibrationSuccess = m_oDevice.Calibrate(oCal)

                    If bCalibrationSuccess Then
                        Exit For
                    End If
                Next

                If Not bCalibrationSuccess Then
                    m_oDevice.DeviceStatus("FAILED - Calibration")
                    RaiseEvent ForceSwapout("FAILED - Calibration")
                    ' m_bFailedCalibration stays set for later service retries of this workflow,
                    ' where it skips the self test and forces calibration instead of a stability
                    ' test.
                    m_bFailedCalibration = True
                    PlusSwapOut(True, False)
                    Return eLSAXReturn.ForceSwapIn
                Else
                    Return eLSAXReturn.Success
                End If
            Else
                Return eLSAXReturn.Success
            End If
        Else
            ' Without calibration the same download, clock sync, year fix and event log clear run,
            ' just without the stability test and calibration loop.
            If Not bServiceRetry Then
                If Not DownloadEventLog(EventLogServiceID.Monitor, True, False, False) Then
                    m_oDevice.DeviceStatus("FAILED - Event Log Download")
                    RaiseEvent ForceSwapout("FAILED - Event Log Download")
                    PlusSwapOut(True, False, True)
                    Return eLSAXReturn.ForceSwapIn
                End If
            End If

            If Not m_oDevice.SyncClock() Then
                m_oDevice.DeviceStatus("FAILED - Clock Sync")
                RaiseEvent ForceSwapout("FAILED - Clock Sync")
                PlusSwapOut(True, False)
                Return eLSAXReturn.ForceSwapIn
            Else
                If bDay31NeedsFixing Then
                    FixDeathClock()
                    If Not m_bDeathClockSynced Then
                        m_oDevice.DeviceStatus("FAILED - Clock Sync")
                        RaiseEvent ForceSwapout("FAILED - Clock Sync")
                        PlusSwapOut(True, False)
                        Return eLSAXReturn.ForceSwapIn
                    End If
                End If
                ' ClearEventLog is reached only after a successful sync and year fix, matching the
                ' order in the calibrating branch.
                m_oDevice.ClearEventLog()
            End If
        End If

        ' Reached only when bCalibrate is False, because every path of the calibrating branch
        ' returns from inside it.
        Return eLSAXReturn.Success

    End Function

    ''' <summary>
    ''' Returns True only when SetClientOptions succeeds. The serial number is taken from the device
    ''' at entry, so the checks below only detect a device change during the run.
    ''' </summary>
    Private Function PlusDeInstall(ByVal oCal As cCalibrationProperties, ByVal bIncludeStabilityTest As Boolean, ByVal bServiceRetry As Boolean) As Boolean
        Dim sSerialNumber As String = m_oDevice.SerialNumber

        Dim oClientOptions As cClientOptionDR

        m_oDevice.DeviceStatus("Begin DeInstall:")

        If bIncludeStabilityTest Then
            ' The stability test result is ignored; it does not affect whether de-install
            ' succeeds.
            m_oDevice.StabilityTest(oCal)
        End If

        'Make sure nothing has changed
        If m_oDevice.SerialNumber <> sSerialNumber Then
            Return False
        End If

        ' Service retries skip the DeInstall event log download; failures here only return False,
        ' with no swap-out.
        If Not bServiceRetry Then
            If Not DownloadEventLog(EventLogServiceID.DeInstall, True, False, False) Then
                m_oDevice.DeviceStatus("FAILED - Event Log Download")
                Return False
            End If
        End If

        'Make sure nothing has changed
        If m_oDevice.SerialNumber <> sSerialNumber Then
            Return False
        End If

        'Set Client Options
        oClientOptions = New cClientOptionDR
        oClientOptions.Horn = True
        oClientOptions.Hum = -1      '-1=No change, 1=Off, 2=On
        oClientOptions.RunningRetest = True
        ' PlusReceiveMail writes the same option values; PlusSwapOut writes FlowAmount 13 instead.
        oClientOptions.FlowAmount = 15

        If Not m_oDevice.SetClientOptions(oClientOptions) Then
            m_oDevice.DeviceStatus("FAILED - Set Client Options")
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Compares against HandsetSerialNumber captured at entry rather than m_oDevice.SerialNumber,
    ''' so if the two differ the run ends at the first check with False.
    ''' </summary>
    Private Function PlusReceiveMail(ByVal oCal As cCalibrationProperties, ByVal bIncludeStabilityTest As Boolean) As Boolean
        Dim sSerialNumber As String = HandsetSerialNumber

        Dim oClientOptions As cClientOptionDR

        m_oDevice.DeviceStatus("Begin Receive Mail:")

        If bIncludeStabilityTest Then
            m_oDevice.StabilityTest(oCal)
        End If

        'Make sure nothing has changed
        If m_oDevice.SerialNumber <> sSerialNumber Then
            Return False
        End If

        ' Unlike the other workflows there is no service-retry bypass for this download; its
        ' failure returns False before anything is cleared.
        If Not DownloadEventLog(EventLogServiceID.Receive_from_Factory, True, False, False) Then
            m_oDevice.DeviceStatus("FAILED - Event Log Download")
            Return False
        End If

        ' ServiceDate is written only after a successful download, and the event log is cleared
        ' only after that download has been taken.
        m_oDevice.ServiceDate = Now

        'Make sure nothing has changed
        If m_oDevice.SerialNumber <> sSerialNumber Then
            Return False
        End If

        'Clear Event Log
        If Not m_oDevice.ClearEventLog Then
            m_oDevice.DeviceStatus("FAILED - Clear Event Log")
            Return False
        End If

        'Clear Client Info
        Dim bRet As Boolean = m_oDevice.ClearClientInfo()
        ' Unlike PlusSwapOut, failures of ClearEventLog and ClearClientInfo stop this workflow
        ' with False.
        If Not bRet Then
            m_oDevice.DeviceStatus("FAILED - Set Client Information")
            Return False
        End If

        'Make sure nothing has changed
        If m_oDevice.SerialNumber <> sSerialNumber Then
            Return False
        End If

        'Set Client Options
        oClientOptions = New cClientOptionDR
        oClientOptions.Horn = True
        oClientOptions.Hum = -1    '-1=No change, 1=Off, 2=On
        oClientOptions.RunningRetest = True
        oClientOptions.FlowAmount = 15

        If Not m_oDevice.SetClientOptions(oClientOptions) Then
            m_oDevice.DeviceStatus("FAILED - Set Client Options")
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Same checks as PlusMonitor, but each failure just returns False with no ForceSwapout event
    ''' or swap-out, and there is no stability test, so bCalibrate alone decides whether calibration
    ''' runs.
    ''' </summary>
    Private Function PlusSendMail(ByVal oCal As cCalibrationProperties, ByVal bCalibrate As Boolean, ByVal sSerialNumber As String, ByVal bStarterTest As Boolean, ByVal bHornTest As Boolean) As Boolean
        Dim bDay31NeedsFixing As Boolean = (m_oDevice.Time.Year = 2031)
        Dim bCalibrationSuccess As Boolean

        m_oDevice.DeviceStatus("Begin Send Mail:")

        'Verify Temp Settings
        If Not VerifyTempSettings() Then
            m_oDevice.DeviceStatus("FAILED - Factory Settings - Temperature")
            Return False
        End If

        'Verify Installation
        If Not VerifyInstallation(bStarterTest, bHornTest) Then
            m_oDevice.DeviceStatus("FAILED - Installation Verification")
            Return False
        End If

        'Do Self Test
        If Not SelfTest() Then
            ' No status line is written here on self-test failure, unlike the neighbouring checks.
            Return False
        End If


        'Sync clock
        If Not m_oDevice.SyncClock() Then
            m_oDevice.DeviceStatus("FAILED - Clock Sync")
            Return False
        End If

        If bDay31NeedsFixing Then
            FixDeathClock()
            If Not m_bDeathClockSynced Then
                m_oDevice.DeviceStatus("FAILED - Clock Sync")
                Return False
            End If
        End If

        'Clear Event Log (but only if device after the clock has been synced)
        m_oDevice.ClearEventLog()

        'Make sure nothing has changed
        If m_oDevice.SerialNumber <> sSerialNumber Then
            ' The serial is rechecked only after the clock and event log have already been changed
            ' on the device.
            Return False
        End If
        'Do Calibration
        If bCalibrate Then

            ' At most two attempts, as in PlusMonitor; the serial is rechecked before each.
            For i As Integer = 2 To 1 Step -1
                If m_oDevice.SerialNumber <> sSerialNumber Then
                    Return False
                End If
                bCalibrationSuccess = m_oDevice.Calibrate(oCal)

                If bCalibrationSuccess Then
                    Exit For
                End If
            Next

            If Not bCalibrationSuccess Then 'device failed calibration test
                m_oDevice.DeviceStatus("FAILED - Calibration")
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' With bForceSwap False it downloads the Swap_Out log and, on success, clears client info; a
    ''' service retry skips both unless bEvtLogDownloadFailed is set. With bForceSwap True it clears
    ''' client info and the event log unless bEvtLogDownloadFailed, in which case both are kept.
    ''' Every path past the serial checks then writes the client options.
    ''' </summary>
    Private Function PlusSwapOut(ByVal bForceSwap As Boolean, ByVal bServiceRetry As Boolean, Optional bEvtLogDownloadFailed As Boolean = False) As Boolean
        Dim sSerialNumber As String = m_oDevice.SerialNumber
        Dim oClientOptions As cClientOptionDR

        m_oDevice.DeviceStatus("Begin SwapOut:")

        If Not m_oDevice.SerialNumber = sSerialNumber Then
            Return False
        End If

        If Not bForceSwap Then
            ' GoTo jumps past the download and clearing straight to the serial recheck and the
            ' client options write.
            If bServiceRetry And Not bEvtLogDownloadFailed Then GoTo ClientDataSkip
            If Not DownloadEventLog(EventLogServiceID.Swap_Out, True, False, False) Then
                m_oDevice.DeviceStatus("FAILED - Event Log Download")
                Return False
            Else
                m_oDevice.DeviceStatus("Clearing the client data")
                ' ClearClientInfo's result is not checked here, so a failed clear does not stop
                ' the swap-out.
                m_oDevice.ClearClientInfo()
            End If
        Else
            ' When the caller's event log download failed, nothing is cleared, so the device log
            ' still holds its entries.
            If bEvtLogDownloadFailed = False Then
                m_oDevice.DeviceStatus("Clearing the client data")
                m_oDevice.ClearClientInfo()
                m_oDevice.ClearEventLog()
            End If
        End If

ClientDataSkip:

        If Not m_oDevice.SerialNumber = sSerialNumber Then
            Return False
        End If

        m_oDevice.DeviceStatus("Clearing client options")

        'Clear Client Options 
        oClientOptions = New cClientOptionDR
        oClientOptions.Horn = True
        oClientOptions.Hum = -1                        '-1=No change, 1=Off, 2=On
        oClientOptions.RunningRetest = True
        ' FlowAmount differs from the 15 written by PlusDeInstall and PlusReceiveMail; Horn, Hum
        ' and RunningRetest match those workflows.
        oClientOptions.FlowAmount = 13

        If Not m_oDevice.SetClientOptions(oClientOptions) Then
            m_oDevice.DeviceStatus("FAILED - Set Client Options")
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' The order differs from PlusSendMail: the clock sync runs before the self test and
    ''' ClearEventLog's result is checked. Returns True only when every step passes and the serial
    ''' still matches at the end.
    ''' </summary>
    Private Function PlusSwapIn(ByVal oCal As cCalibrationProperties, ByVal bCalibrate As Boolean, ByVal sSerialNumber As String, ByVal bStarterTest As Boolean, ByVal bHornTest As Boolean) As Boolean
        Dim bDay31NeedsFixing As Boolean = (m_oDevice.Time.Year = 2031)
        Dim bCalibrationSuccess As Boolean

        m_oDevice.DeviceStatus("Begin SwapIn:")

        'Verify Temp Settings
        If Not VerifyTempSettings() Then
            m_oDevice.DeviceStatus("FAILED - Factory Settings - Temperature")
            Return False
        End If

        'Verify Installation
        If Not VerifyInstallation(bStarterTest, bHornTest) Then
            m_oDevice.DeviceStatus("FAILED - Installation Verification")
            Return False
        End If

        'Sync clock
        If Not m_oDevice.SyncClock() Then
            m_oDevice.DeviceStatus("FAILED - Clock Sync")
            Return False
        End If

        'Do Self Test
        If Not SelfTest() Then
            ' Only a status line is written and False returned; no ForceSwapout event is raised
            ' and PlusSwapOut is not called here.
            m_oDevice.DeviceStatus("Self Test Failed...Begin Force Swapout")
            Return False
        End If

        'Make sure nothing has changed
        If m_oDevice.SerialNumber <> sSerialNumber Then
            Return False
        End If

        ' The year was read before SyncClock above, so whether the fix runs depends on the
        ' pre-sync device time.
        If bDay31NeedsFixing Then
            FixDeathClock()
            If Not m_bDeathClockSynced Then
                m_oDevice.DeviceStatus("FAILED - Clock Sync")
                Return False
            End If
        End If

        'Clear Event Log
        If Not m_oDevice.ClearEventLog() Then
            m_oDevice.DeviceStatus("FAILED - Clear Event Log")
            Return False
        End If

        'Do Calibration
        If bCalibrate Then
            ' At most two attempts; when bCalibrate is False the flow goes straight to the final
            ' serial check.
            For i As Integer = 2 To 1 Step -1
                If m_oDevice.SerialNumber <> sSerialNumber Then
                    Return False
                End If
                bCalibrationSuccess = m_oDevice.Calibrate(oCal)

                If bCalibrationSuccess Then
                    Exit For
                End If
            Next

            If Not bCalibrationSuccess Then
                m_oDevice.DeviceStatus("FAILED - Calibration")
                Return False
            End If
        End If

        'Make sure nothing has changed
        If m_oDevice.SerialNumber <> sSerialNumber Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Runs the self test before the temperature check and takes the serial number from the device
    ''' itself. It returns Cancel, ForceSwapIn or Success like PlusMonitor, and the device is
    ''' powered down only on the Success path.
    ''' </summary>
    Private Function PlusEarlyRecall(ByVal oCal As cCalibrationProperties, ByVal bCalibrate As Boolean, ByVal bServiceRetry As Boolean) As eLSAXReturn
        Dim bDay31NeedsFixing As Boolean = (m_oDevice.Time.Year = 2031)
        Dim bStabilityTestSuccess As Boolean
        Dim sSerialNumber As String = m_oDevice.SerialNumber


        m_oDevice.DeviceStatus("Begin Early Recall:")


        'Do Self Test
        If Not SelfTest() Then
            RaiseEvent ForceSwapout("Device Failure Flag Found")
            PlusSwapOut(False, False)
            Return eLSAXReturn.ForceSwapIn
        End If

        'Verify Temp Settings
        If Not VerifyTempSettings() Then
            m_oDevice.DeviceStatus("FAILED - Factory Settings - Temperature")
            RaiseEvent ForceSwapout("FAILED - Factory Settings - Temperature")
            PlusSwapOut(False, False)
            Return eLSAXReturn.ForceSwapIn
        End If

        ' The stability test runs only when calibrating; its result later decides whether
        ' calibration is needed.
        If bCalibrate Then
            'Do Stability Test
            bStabilityTestSuccess = False
            If m_oDevice.StabilityTest(oCal) Then
                bStabilityTestSuccess = True
            End If
        End If


        'Make sure nothing has changed
        If m_oDevice.SerialNumber <> sSerialNumber Then
            Return eLSAXReturn.Cancel
        End If


        If Not bServiceRetry Then
            If Not DownloadEventLog(EventLogServiceID.Early_Recall, True, False, False) Then
                m_oDevice.DeviceStatus("FAILED - Event Log Download")
                RaiseEvent ForceSwapout("FAILED - Event Log Download")
                ' bEvtLogDownloadFailed True makes the forced swap-out leave client data and the
                ' event log in place.
                PlusSwapOut(True, False, True)
                Return eLSAXReturn.ForceSwapIn
            End If
        End If

        'Sync clock
        If Not m_oDevice.SyncClock() Then
            m_oDevice.DeviceStatus("FAILED - Clock Sync")
            RaiseEvent ForceSwapout("FAILED - Clock Sync")
            ' Clock sync failures here call PlusSwapOut with bForceSwap False, which downloads the
            ' Swap_Out event log and clears client info on success, unlike the forced swap-out
            ' PlusMonitor uses.
            PlusSwapOut(False, False)
            Return eLSAXReturn.ForceSwapIn
        End If

        If bDay31NeedsFixing Then
            FixDeathClock()
            If Not m_bDeathClockSynced Then
                m_oDevice.DeviceStatus("FAILED - Clock Sync")
                RaiseEvent ForceSwapout("FAILED - Clock Sync")
                PlusSwapOut(False, False)
                Return eLSAXReturn.ForceSwapIn
            End If
        End If

        'Clear Event Log (but only if device after the clock has been synced)
        m_oDevice.ClearEventLog()


        'Insert early recall event
        m_oDevice.InsertEvent(EventLogCodeID.UserEndTest)

        'If cal fails: start FailCal process

        If bCalibrate AndAlso Not bStabilityTestSuccess Then
            'Do Calibration
            Dim bCalibrationSuccess As Boolean

            ' Calibration runs only when bCalibrate is set and the stability test failed, with at
            ' most two attempts. The UserEndTest event above is inserted after the log clear, so
            ' the clear does not remove it.
            For i As Integer = 2 To 1 Step -1
                If m_oDevice.SerialNumber <> sSerialNumber Then
                    Return eLSAXReturn.Cancel
                End If
                bCalibrationSuccess = m_oDevice.Calibrate(oCal)

                If bCalibrationSuccess Then
                    Exit For
                End If
            Next

            If Not bCalibrationSuccess Then
                m_oDevice.DeviceStatus("FAILED - Calibration")
                RaiseEvent ForceSwapout("FAILED - Calibration")
                ' Sets the same flag PlusMonitor reads on later service retries.
                m_bFailedCalibration = True
                PlusSwapOut(True, False)
                Return eLSAXReturn.ForceSwapIn
            End If

        End If

        'Unpower device 
        m_oDevice.PowerDown()

        ' Every failure path returns before PowerDown, leaving the device powered.
        Return eLSAXReturn.Success
    End Function

#End Region

#Region " .NET 4 Update "

    ''' <summary>
    ''' Reconnects to the other device on the same port: sExpectedId holds the serial of the device
    ''' being left, and the loop repeats until a connection reports a different serial. Each pass
    ''' disconnects first and the user is prompted only on the first pass. Connect is tried at most
    ''' four times (i from 0 to 3); on the fifth pass i is 4 and False is returned after
    ''' disconnecting.
    ''' </summary>
    Private Function SwitchDeviceCommunications(ByVal bToRelay As Boolean) As Boolean

        Dim sHandsetComm As String = m_oClientData.SettingsGeneral.HandsetComm
        Dim sExpectedId As String = String.Empty
        If bToRelay Then
            sExpectedId = HandsetSerialNumber
        Else
            sExpectedId = RelaySerialNumber
        End If

        Dim sActualId As String = sExpectedId
        Dim i As Integer = 0
        Do While sExpectedId = sActualId
            Disconnect()

            If i > 3 Then Return False

            If i = 0 Then
                If bToRelay Then
                    MsgBox("Please connect the communication adapter to the coil cord of the control box, then click OK.", MsgBoxStyle.OkOnly, "Connect Relay")
                Else
                    MsgBox("Please Re-connect Handset and click OK to continue", MsgBoxStyle.OkOnly, "Connect Handset")
                End If
            End If

            If bToRelay Then
                ' A failed Connect leaves sActualId unchanged, so the loop retries; a successful
                ' one ends the loop only if the new serial differs from the one being left.
                If Connect(sHandsetComm, "IC000000", LogFilePath) Then sActualId = RelaySerialNumber
            Else
                If Connect(sHandsetComm, "FI000000", LogFilePath) Then sActualId = HandsetSerialNumber
            End If
            i = i + 1
        Loop

        Return True

    End Function

    ''' <summary>
    ''' Only handset or relay device types are accepted. The file lookup uses the current type, and
    ''' the flash itself is done by the UpdateHandsetFirmware overload that takes a file path.
    ''' </summary>
    Public Function UpdateHandsetFirmware() As Boolean
        Dim sFile As String = String.Empty
        Dim eType As eDeviceType = DeviceType
        If eType <> eDeviceType.Handset And eType <> eDeviceType.Relay Then Return False

        If Not HandsetConnected Then
            m_oDevice.DeviceStatus("Handset update FAILED")
            Return False
        End If

        If Not GetFirmwareUpdateFile(eType, sFile) Then
            MsgBox("Handset firmware file not found.", MsgBoxStyle.Critical, "Handset - Update Firmware")
            Return False
        End If

        m_oDevice.DeviceStatus("Updating handset firmware...")

        If Not UpdateHandsetFirmware(sFile) Then
            m_oDevice.DeviceStatus("Handset update FAILED")
            Return False
        Else
            m_oDevice.DeviceStatus("Handset update complete")
            ' The new revision is recorded in the manifest only after a successful flash.
            Me.UpdateHandsetFirmwareRev()
            Return True
        End If
    End Function

    Public Function UpdateRelayFirmware() As Boolean
        Dim sFile As String = String.Empty
        Dim eType As eDeviceType = DeviceType
        ' For handset or relay types the relay file is requested explicitly; any other type
        ' requests the file for its own DeviceType.
        If eType = eDeviceType.Handset OrElse eType = eDeviceType.Relay Then
            If Not GetFirmwareUpdateFile(eDeviceType.Relay, sFile) Then
                MsgBox("Relay firmware file not found.", MsgBoxStyle.Critical, "Relay - Update Firmware")
                Return False
            End If
        Else
            If Not GetFirmwareUpdateFile(DeviceType, sFile) Then
                MsgBox("Relay firmware file not found.", MsgBoxStyle.Critical, "Relay - Update Firmware")
                Return False
            End If
        End If

        m_oDevice.DeviceStatus("Updating relay firmware...")

        If Not UpdateRelayFirmware(sFile) Then
            m_oDevice.DeviceStatus("Relay update FAILED")
            Return False
        Else
            m_oDevice.DeviceStatus("Relay update complete")
            ' After a successful relay flash the clock is synced before the new revision is saved;
            ' the sync result is not checked.
            Me.SyncClock()
            Me.UpdateRelayFirmwareRev()
            Return True
        End If
    End Function

    Public Function UpdateCameraFirmware() As Boolean
        Dim sFile As String = String.Empty
        Dim oCamInfo As New cDeviceInfoDR

        If Not Me.CameraConnected Then
            m_oDevice.DeviceStatus("Camera update FAILED")
            Return False
        End If

        If Not GetFirmwareUpdateFile(eDeviceType.Camera, sFile) Then
            MsgBox("Camera firmware file not found.", MsgBoxStyle.Critical, "Camera - Update Firmware")
            Return False
        End If

        ' Camera info is read before flashing and written back only after a successful update; on
        ' failure it is not written back.
        Me.GetCameraInfo(oCamInfo)

        m_oDevice.DeviceStatus("Updating camera firmware...")

        If Not UpdateCameraFirmware(sFile) Then
            m_oDevice.DeviceStatus("Camera update FAILED")
            Return False
        Else
            Me.SetCameraInfo(oCamInfo)
            m_oDevice.DeviceStatus("Camera update complete")
            Me.UpdateCameraFirmwareRev()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Filters the location's firmware cross-reference list to entries whose ANN equals the unit
    ''' type for the device type. It takes the first entry after sorting by Description descending,
    ''' so the highest-sorting description wins. Returns False when nothing matches, leaving file
    ''' unchanged, or when the combined path does not exist, leaving file set to that path.
    ''' </summary>
    Private Function GetFirmwareUpdateFile(ByVal type As eDeviceType, ByRef file As String) As Boolean

        Dim oUnitType = LSA_DeviceCommon.cLSAX.GetUnitTypeFromDeviceType(type)
        Dim oFirmwares = From xref In m_oClientData.GetDataStatic().GetFirmwareRevisionXrefList(m_oClientData.SettingsGeneral.LocationID) _
                         Where xref.ANN = oUnitType _
                         Order By xref.Description Descending
        Dim oFirmware As List(Of PlusDataTransfer.cFirmwareRevisionXREF_OfflineListDR) = oFirmwares.ToList

        If oFirmware.Count = 0 Then Return False

        ' The chosen entry's FileName is looked up under FirmwareDirAppData, so a matching entry
        ' whose file was never copied there still fails.
        file = IO.Path.Combine(m_oClientData.SettingsGeneral.FirmwareDirAppData, oFirmware(0).FileName)

        If Not IO.File.Exists(file) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Saves a cUnit with UnitID 0, the handset serial and its current firmware revision ID to the
    ''' manifest; nothing is saved when no handset is connected.
    ''' </summary>
    Public Sub UpdateHandsetFirmwareRev()
        If Me.HandsetConnected Then
            Dim oUnit As PlusBusi.cUnit = PlusBusi.cPlusBusiBase.Create(Of PlusBusi.cUnit)(m_oClientData.GetJurInfo(), Nothing)
            oUnit.UnitID = 0
            oUnit.Serial = Me.HandsetSerialNumber
            oUnit.FirmwareRevisionID = Me.GetHandsetFirmwareRevisionID()

            m_oClientData.GetManifestWork().SaveManifestObject(PlusBusi.ManifestItemType.Unit, oUnit, PlusDomain.WebUserID.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Same as UpdateHandsetFirmwareRev, using the relay's connection state, serial and revision
    ''' ID.
    ''' </summary>
    Public Sub UpdateRelayFirmwareRev()
        If Me.RelayConnected Then
            Dim oUnit As PlusBusi.cUnit = PlusBusi.cPlusBusiBase.Create(Of PlusBusi.cUnit)(m_oClientData.GetJurInfo(), Nothing)
            oUnit.UnitID = 0
            oUnit.Serial = Me.RelaySerialNumber
            oUnit.FirmwareRevisionID = Me.GetRelayFirmwareRevisionID()

            m_oClientData.GetManifestWork().SaveManifestObject(PlusBusi.ManifestItemType.Unit, oUnit, PlusDomain.WebUserID.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Same as UpdateHandsetFirmwareRev, using the camera's connection state, serial and revision
    ''' ID.
    ''' </summary>
    Public Sub UpdateCameraFirmwareRev()
        If Me.CameraConnected Then
            Dim oUnit As PlusBusi.cUnit = PlusBusi.cPlusBusiBase.Create(Of PlusBusi.cUnit)(m_oClientData.GetJurInfo(), Nothing)
            oUnit.UnitID = 0
            oUnit.Serial = Me.CameraSerialNumber
            oUnit.FirmwareRevisionID = Me.GetCameraFirmwareRevisionID()

            m_oClientData.GetManifestWork().SaveManifestObject(PlusBusi.ManifestItemType.Unit, oUnit, PlusDomain.WebUserID.Empty)
        End If
    End Sub

#End Region

End Class
