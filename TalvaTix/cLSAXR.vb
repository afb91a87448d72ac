Imports LSA_DeviceCommon
Imports SerDeviceComm

Partial Public Class cLSAXR

#Region "constants"


    Private ReadOnly m_oClientData As PlusClientData.IClientData

    Private m_bConnected As Boolean
    Private m_dSolutionValue As Decimal
    Private m_sDryGasPort As String
    Private m_sEventLogDir As String
    Private m_sEventLogDirAppData As String
    Private m_sLogFilePath As String
    Private m_bFailedCalibration As Boolean
    Private m_bDeathClockSynced As Boolean
    Public Event Peak As PeakEventHandler
    Public Event CalibrateBlow As CalibrateBlowEventHandler
    Public Event DeviceStatus As DeviceStatusEventHandler
    Public Event CountDownTime As CountDownTimeEventHandler
    Public Event PhotoLogCount As PhotoLogCountEventHandler
    Public Event EventLogCount As EventLogCountEventHandler
    Public Event OptionsUploadCount As OptionsUploadCountEventHandler
    Public Event OptionsDownloadCount As OptionsDownloadCountEventHandler
    Public Event FirmwareUpdateCount As FirmwareUpdateCountEventHandler
    Public Event InfoDownloadCount As InfoDownloadCountEventHandler
    Public Event ForceSwapout As ForceSwapoutEventHandler
    Public Event GetUserResponse As GetUserResponseEventHandler
    Public Event CalibrateResult As CalibrateResultEventHandler
    Public Event LogDownload As LogDownloadEventHandler
    ''' <summary>
    ''' Restores the device settings after the device was disposed
    ''' </summary>
    Public Sub FixDisposedDevice()
        ' The cached settings are pushed back onto m_oDevice. If they were never assigned, their
        ' defaults are written instead.
        m_oDevice.DryGasPort = m_sDryGasPort
        m_oDevice.Elevation = m_iElevation
        'self-directing event log folder
        m_oDevice.EventLogPath = m_sEventLogDir
        m_oDevice.EventLogDirAppDataPath = m_sEventLogDirAppData
        m_oDevice.LogFilePath = m_sLogFilePath
        m_oDevice.ConfigMode = m_oClientData.m_oAppConfig.ConfigMode

    End Sub
#End Region

#Region "cert and install"

    ''' <summary>
    ''' Acts only on handsets that report firmware revision 15 or 16. Any other revision is left
    ''' unchanged.
    ''' </summary>
    Private Sub FixDeathClock()
        Dim eFwrev As LSA_DeviceCommon.eFirmwareRevisionID
        Dim sPrevSN As String
        Dim sVehicleID As String
        Dim iCounter As Integer

        m_bDeathClockSynced = True
        eFwrev = m_oDevice.GetHandsetFirmwareRevisionID
        If eFwrev = LSA_DeviceCommon.eFirmwareRevisionID.eLSA_Firmware_Rev_15 _
        Or eFwrev = LSA_DeviceCommon.eFirmwareRevisionID.eLSA_Firmware_Rev_16 _
        Then
            ' The serial number and vehicle ID are read before the memory reset and written back
            ' after it, so the handset keeps its identity.
            sPrevSN = m_oDevice.SerialNumber
            sVehicleID = m_oDevice.VehicleID
            ' The loop makes at most three resets, each followed by a 5 second wait, so it can
            ' block for about 15 seconds. It ends early once the handset reports another revision.
            iCounter = 3
            While (m_oDevice.GetHandsetFirmwareRevisionID = LSA_DeviceCommon.eFirmwareRevisionID.eLSA_Firmware_Rev_15 _
            Or m_oDevice.GetHandsetFirmwareRevisionID = LSA_DeviceCommon.eFirmwareRevisionID.eLSA_Firmware_Rev_16) _
            And iCounter > 0
                m_oDevice.ResetMemory()
                System.Threading.Thread.Sleep(5000)
                iCounter -= 1
            End While
            m_oDevice.PerformSelfTest(New ArrayList)
            m_oDevice.SerialNumber = sPrevSN
            m_oDevice.VehicleID = sVehicleID
            ' This clock sync result is kept so the caller can report a failed repair.
            m_bDeathClockSynced = m_oDevice.SyncClock()
        End If
    End Sub
    ''' <summary>
    ''' install for plus
    ''' </summary>
    Private Function PlusInstall(ByVal oCal As cCalibrationProperties, ByVal bCalibrate As Boolean, sSerialNumber As String, bStarterTest As Boolean, bHornTest As Boolean) As Boolean
        Dim bNeedClock As Object
        Dim bCalibrated As Boolean
        Dim i As Integer

        ' Only check for the clock here and don't do anything about it,
        ' want to first validate that the device is OK
        bNeedClock = (m_oDevice.Time.Year = 2031)

        m_oDevice.DeviceStatus("Begin Install:")
        ' make sure serial number and cal info is good
        If m_oDevice.SerialNumber <> sSerialNumber Then
            Return False
        End If

        ' temperature validation
        If Not VerifyTempSettings() Then
            m_oDevice.DeviceStatus("FAILED - Factory Settings - Temperature")
            Return False
        End If

        If Not VerifyInstallation(bStarterTest, bHornTest) Then
            m_oDevice.DeviceStatus("FAILED - Installation Verification")
            Return False
        End If

        If Not Me.SelfTest() Then
            Return False
        End If

        ' bNeedClock already holds the year read before this sync, so the repair decision does not
        ' depend on what the sync leaves on the clock.
        If Not m_oDevice.SyncClock() Then
            m_oDevice.DeviceStatus("FAILED - Clock Sync")
            Return False
        End If

        'Performed only if the clock is broken. If Year = 2031, code is unable to set the clock, so a fix is applied for firmware versions 15 & 16
        If bNeedClock Then
            FixDeathClock()
            If Not m_bDeathClockSynced Then
                m_oDevice.DeviceStatus("FAILED - Clock Sync")
                Return False
            End If
        End If

        m_oDevice.ClearEventLog()

        ' Install doesn't need to verify options,
        ' the options are verified during QA Audits

        If m_oDevice.SerialNumber <> sSerialNumber Then
            ' This also catches a serial number that FixDeathClock failed to write back. Like the
            ' first serial check, it fails without a status message.
            Return False
        End If

        If bCalibrate Then
            bCalibrated = False
            ' only try to calibrate twice in case there's a timing issue w the valve position
            For i = 2 To 1 Step -1
                ' The serial number is rechecked before each attempt, so calibration runs only
                ' while the expected handset is reported.
                If m_oDevice.SerialNumber <> sSerialNumber Then
                    Return False
                End If
                bCalibrated = Me.m_oDevice.Calibrate(oCal)
                If bCalibrated = True Then Exit For
            Next

            If bCalibrated = False Then
                m_oDevice.DeviceStatus("FAILED - Calibration")
                Return False
            End If
        End If

        Return True
    End Function

#End Region
End Class
