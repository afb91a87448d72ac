' Drives installation checks of the connected device through the m_oDevice control object, and
' republishes that object's events as events of this class. The constructor reads the log
' directories, the dry-gas port and a scaled solution value from the client settings.
' VerifyInstallation is the entry point: it stamps the service date and resets bypass and grace.
' It then optionally runs CheckIgnitionHookup and a horn pulse, asking the user by message box to
' confirm each one. SelfTest and VerifyTempSettings issue device commands separately and report
' progress through DeviceStatus, and the handlers at the end forward device events to listeners.
Partial Public Class cLSAXR
    Public Const k_Max_Log_Size As Int32 = 2000 '*Num of event log in device. Each event log 5 bytes

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses at the end of the class are wired to whatever
    ''' object this field holds.
    ''' </summary>
    Private WithEvents m_oDevice As New SerDeviceComm.cDevice_Control
    Private m_oEventLogFile As New LSA_DeviceCommon.cEventlogFileDR

    Private m_iElevation As Integer = 0

    Public Enum eLSAXReturn
        Success = 0
        Cancel = -1
        ForceSwapout = 1
        ForceSwapIn = 2
    End Enum


    Sub New(ByVal oClientData As PlusClientData.IClientData)
        m_oClientData = oClientData
        m_sLogFilePath = m_oClientData.SettingsGeneral.LLFDirectory
        m_sEventLogDir = m_oClientData.SettingsGeneral.LogDirectory
        ' A blank or whitespace-only setting falls back to the Logs folder resolved by GetPath;
        ' the AppData directory below uses the same fallback.
        If String.IsNullOrWhiteSpace(m_sEventLogDir) Then
            m_sEventLogDir = m_oClientData.GetPath("Logs\")
        End If

        m_sEventLogDirAppData = m_oClientData.SettingsGeneral.EventLogDirAppData
        If String.IsNullOrWhiteSpace(m_sEventLogDirAppData) Then
            m_sEventLogDirAppData = m_oClientData.GetPath("Logs\")
        End If

        m_sDryGasPort = m_oClientData.SettingsGeneral.DryGasComm
        ' The setting is divided by 1000, so a stored 82 becomes 0.082.
        m_dSolutionValue = m_oClientData.SettingsGeneral.SolutionValue / 1000
    End Sub

#Region " XR Device Verification "

    Public Function SelfTest() As Boolean
        Dim bResult As Boolean
        Dim aErrors As New ArrayList

        m_oDevice.DeviceStatus("Performing Self Test, checking for device failures...")

        ' Perform 1 round of tests if XR
        If m_oDevice.DeviceType = LSA_DeviceCommon.eDeviceType.LSA_XR Then
            ' Do Self test, if test failed, perform the test 2nd time
            m_oDevice.PerformSelfTest(aErrors)
            Threading.Thread.Sleep(2000) '* Give time to device to clean up thing from 1st try
            aErrors.Clear()
        End If

        ' For an XR device the first run's result and errors are discarded after the 2-second
        ' pause, so only this second run decides the outcome; other device types run the test
        ' once.
        bResult = m_oDevice.PerformSelfTest(aErrors)

        If Not bResult Then
            ' Errors collected by the deciding run are reported one status message each, before
            ' the FAILED summary.
            For Each sText As String In aErrors
                m_oDevice.DeviceStatus(sText)
            Next
            m_oDevice.DeviceStatus("Self Test FAILED")
        Else
            m_oDevice.DeviceStatus("Self Test PASSED")
        End If

        Return bResult
    End Function
    Public Overridable Function CheckIgnitionHookup() As Boolean
        Dim iTries As Integer = 15
        Dim bPassed As Boolean = False
        Dim dInitialVoltage As Decimal = 0
        Dim dCurrentVoltage As Decimal

        m_oDevice.DeviceStatus("Turn the ignition switch ALL THE WAY, and hold until the car starts")
        ' The relay is forced off before the baseline is read, so the initial voltage is taken
        ' with the relay open; the loop then blocks, polling once a second, until the ignition
        ' switch reads on.
        m_oDevice.IgnitionRelay = False
        Do While Not m_oDevice.IgnitionSwitch
            Threading.Thread.Sleep(1000)
        Loop

        dInitialVoltage = m_oDevice.CarBatteryVoltage
        m_oDevice.DeviceStatus("Ignition hookup test initial voltage is " & dInitialVoltage & " volts")

        m_oDevice.IgnitionRelay = True

        ' Polls up to 15 times about a second apart, and a swing of more than 1.5 volts in either
        ' direction counts as a pass: for example, 12.6 initial and 10.9 current differ by 1.7.
        ' The last try also sleeps before the loop ends, so a failure takes about 15 seconds.
        Do While iTries > 0
            dCurrentVoltage = m_oDevice.CarBatteryVoltage
            If Math.Abs(dInitialVoltage - dCurrentVoltage) > 1.5 Then
                bPassed = True
                Exit Do
            Else
                Threading.Thread.Sleep(1000)
            End If

            iTries = iTries - 1
        Loop

        If bPassed Then
            ' The IgnitionHookup event is inserted only on a pass.
            m_oDevice.InsertEvent(PlusDomain.EventLogCodeID.IgnitionHookup)
            m_oDevice.DeviceStatus("PASSED - Ignition Hookup Test")
        Else
            m_oDevice.DeviceStatus("FAILED - Ignition Hookup Test")
        End If

        ' Relay off and speaker on run whether or not the test passed; the method then waits for
        ' the switch to read off before powering down, so it returns only after the key is turned
        ' off.
        m_oDevice.IgnitionRelay = False
        m_oDevice.Speaker = True

        m_oDevice.DeviceStatus("Turn the car off, and turn the key to the OFF position")
        Do While m_oDevice.IgnitionSwitch
            Threading.Thread.Sleep(1000)
        Loop
        m_oDevice.PowerDown()

        Return bPassed
    End Function

    ''' <summary>
    ''' Add check on temp threshold devices. If thresholds do not meet, thresholds will be attempted to set again.
    ''' 
    ''' Add for TEMP functionality, added 8/26/2016 per CT131-10.
    ''' </summary>
    ''' <remarks>Needs updated devices to pass testing</remarks>
    Public Function VerifyTempSettings() As Boolean
        Dim iAttempts As Integer = 0
        Dim dTempSet As Decimal
        Dim dTempLLdC As Decimal
        Dim sResponse As String
        Dim aResponse As String()

        'Devices with firmware less than RC36 and after RC39 skip the check
        If m_oDevice.DeviceType <> LSA_DeviceCommon.eDeviceType.LSA_Micropump_III Then
            ' Only Micropump III devices are checked; every other type returns True at once.
            Return True
        End If

        Dim sVer As String = m_oDevice.FirmwareVersion
        ' String.Compare looks only at the first nine characters, so versions sorting below RC36
        ' or above RC39 return True and only 3.05 RC36 through RC39 reach the loop; for example,
        ' 3.05 RC37 is checked while 3.05 RC40 is not.
        If String.Compare(sVer, 0, "3.05 RC29", 0, 9) <= 0 Then
            Return True
        End If
        If String.Compare(sVer, 0, "3.05 RC36", 0, 9) < 0 Then
            Return True
        End If
        If String.Compare(sVer, 0, "3.05 RC39", 0, 9) > 0 Then
            Return True
        End If

        While iAttempts < 3
            m_oDevice.SendCommand("temp")
            Threading.Thread.Sleep(250)
            sResponse = m_oDevice.GetResponse
            ' Runs of three and then two spaces are collapsed so Split yields one token per field:
            ' a reply such as temp  34  -20 becomes temp, 34, -20, and fields 1 and 2 are read.
            If sResponse.Contains("   ") Then
                sResponse = sResponse.Replace("   ", " ")
            End If
            If sResponse.Contains("  ") Then
                sResponse = sResponse.Replace("  ", " ")
            End If
            aResponse = sResponse.Split(" "c)

            Try
                dTempSet = CDec(aResponse(1))
                dTempLLdC = CDec(aResponse(2))
            Catch
                ' A short or unparseable reply sets the set value to 0, which cannot satisfy the
                ' check below, so the attempt counts as failed and the set command is sent.
                dTempSet = CDec(0.0)
            End Try

            ' Success needs a set value of exactly 34 and a second value of 0 or below; otherwise
            ' temp 34 -20 is sent, and the next read checks whether it took.
            If dTempSet = 34 And dTempLLdC <= 0 Then Exit While

            m_oDevice.SendCommand("temp 34 -20")
            iAttempts += 1
        End While

        ' Leaving the loop after three failed reads returns False, while a break on a matching
        ' read leaves iAttempts below 3.
        If iAttempts >= 3 Then
            Return False
        End If

        Return True
    End Function

    Public Function VerifyInstallation(bStarterTest As Boolean, bHornTest As Boolean) As Boolean

        'Allow tests to be skipped when running in development mode
        If System.IO.File.Exists("c:\LS_VerifyInstallation.dbg") Then
            Return True
        End If

        'Don't let user change out unit after log in.
        If m_oDevice.HmbConnected = True Then
            GoTo VerificationForm
        End If

        m_oDevice.ServiceDate = Date.Now
        m_oDevice.ResetBypass()                                                                     'Sends a ResetBypass command so the hand-held unit is protected from use after bypass...
        m_oDevice.ResetGrace()                                                                        'Sends a Reset Grace command so the hand-held unit is protected from use after grace period...

        If bStarterTest Then
            ' The user is asked about the engine only when CheckIgnitionHookup fails, and a Yes
            ' answer still lets verification continue.
            If Not CheckIgnitionHookup() Then
                If MsgBoxResult.No = MsgBox("Did the engine start?", MsgBoxStyle.YesNo, "Starter Relay Test") Then
                    m_oDevice.DeviceStatus("FAILED - Starter Relay Test")
                    Return False
                Else
                    m_oDevice.DeviceStatus("PASSED - Starter Relay Test")
                End If
            End If
        End If

        If bHornTest Then
            ' The horn relay is closed for about half a second, one second after the warning box;
            ' a No answer returns False, and a failed starter test returns before the horn test
            ' runs.
            MsgBox("The horn will be sounding momentarily", , "Horn Relay Test")
            Threading.Thread.Sleep(1000)
            m_oDevice.HornRelay = True

            Threading.Thread.Sleep(500)
            m_oDevice.HornRelay = False
            If MsgBoxResult.No = MsgBox("Did you hear the horn honk?", MsgBoxStyle.YesNo, "Horn Relay Test") Then
                m_oDevice.DeviceStatus("FAILED - Horn Relay Test")
                Return False
            Else
                m_oDevice.DeviceStatus("PASSED - Horn Relay Test")
            End If
        End If

VerificationForm:
        Return True
    End Function

#End Region


    'XR Events
    Public Delegate Sub CalibrateBlowEventHandler()
    Public Delegate Sub CalibrateResultEventHandler(ByVal BracValue As Single, ByVal TestType As Integer, ByVal TestTemp As Decimal, ByVal IsPass As Boolean)
    Public Delegate Sub CountDownTimeEventHandler(ByVal Count As Integer)
    Public Delegate Sub DeviceStatusEventHandler(ByVal Message As String)
    Public Delegate Sub EventLogCountEventHandler(ByVal Count As Integer)
    Public Delegate Sub FirmwareUpdateCountEventHandler(ByVal Count As Integer)
    Public Delegate Sub ForceSwapoutEventHandler(ByVal Message As String)
    Public Delegate Sub GetUserResponseEventHandler(ByVal Message As String)
    Public Delegate Sub InfoDownloadCountEventHandler(ByVal Count As Integer)
    Public Delegate Sub LogDownloadEventHandler(ByVal sFile As String, ByVal bShowLastImage As Boolean)
    Public Delegate Sub OptionsDownloadCountEventHandler(ByVal Count As Integer)
    Public Delegate Sub OptionsUploadCountEventHandler(ByVal Count As Integer)
    Public Delegate Sub PeakEventHandler()
    Public Delegate Sub PhotoLogCountEventHandler(ByVal Count As Integer)

    ''' <summary>
    ''' Each handler below re-raises a device event as this class's own event with the same
    ''' arguments; CalibrateWait surfaces as CountDownTime and StatusMessage as DeviceStatus.
    ''' </summary>
    Private Sub m_oLSAX_Peak() Handles m_oDevice.Peak
        RaiseEvent Peak()
    End Sub

    Private Sub m_oLSAX_CalibrateBlow() Handles m_oDevice.CalibrateBlow
        RaiseEvent CalibrateBlow()
    End Sub

    Private Sub m_oLSAX_CalibrateResult(ByVal BrAC As Single, ByVal Type As Integer, ByVal Temp As Decimal, ByVal IsPass As Boolean) Handles m_oDevice.CalibrateResult
        RaiseEvent CalibrateResult(BrAC, Type, Temp, IsPass)
    End Sub

    Private Sub m_oLSAX_CalibrateWait(ByVal seconds As Integer) Handles m_oDevice.CalibrateWait
        RaiseEvent CountDownTime(seconds)
    End Sub

    Private Sub m_oLSAX_OptionsUpload(ByVal iPercentComplete As Integer) Handles m_oDevice.OptionsUpload
        RaiseEvent OptionsUploadCount(iPercentComplete)
    End Sub

    Private Sub m_oLSAX_OptionsDownload(ByVal iPercentComplete As Integer) Handles m_oDevice.OptionsDownload
        RaiseEvent OptionsDownloadCount(iPercentComplete)
    End Sub

    Private Sub m_oLSAX_FirmwareUpdate(ByVal iPercentComplete As Integer) Handles m_oDevice.FirmwareUpdate
        RaiseEvent FirmwareUpdateCount(iPercentComplete)
    End Sub

    Private Sub m_oLSAX_InfoDownload(ByVal iPercentComplete As Integer) Handles m_oDevice.InfoDownload
        RaiseEvent InfoDownloadCount(iPercentComplete)
    End Sub

    Private Sub m_oLSAX_PhotoLog(ByVal iImage As Integer) Handles m_oDevice.PhotoLog
        RaiseEvent PhotoLogCount(iImage)
    End Sub

    Private Sub m_oLSAX_EventLog(ByVal iEvent As Integer) Handles m_oDevice.EventLog
        RaiseEvent EventLogCount(iEvent)
    End Sub

    Private Sub m_oLSAX_Status(ByVal Status As String) Handles m_oDevice.StatusMessage
        RaiseEvent DeviceStatus(Status)
    End Sub

    Private Sub m_oLSAX_LogDownload(ByVal sFile As String, Optional ByVal bShowLastImage As Boolean = False) Handles m_oDevice.LogDownload
        RaiseEvent LogDownload(sFile, bShowLastImage)
    End Sub
End Class
