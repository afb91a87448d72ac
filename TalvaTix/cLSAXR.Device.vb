' Wraps a single device object, m_oDevice, and exposes its readings, switches, relays, firmware,
' camera, event log and option calls as members of cLSAXR, most of them direct pass-throughs. The
' longer routines chain these calls in a fixed order. EarlyRecall writes client fields, runs
' PlusEarlyRecall, then uploads options and the service date. UploadRelayOptions and
' DownloadRelayOptions leave the handset, have the user move the adapter to the relay, exchange
' options there, then reconnect to the handset by serial number. Connect sets m_bConnected and
' Disconnect clears it, m_iElevation caches the last elevation for the calibration routines, and
' several steps block the calling thread with fixed sleeps and modal message boxes.
Option Explicit On
Imports BRIDEVEL_DeviceCommon
Imports PlusClientData.ClientPD
Imports PlusClientData
Imports SerDeviceComm

''' --------------------------------------------------------------------------------------
''' <summary>
''' PLUS+ client wrapper
''' </summary>
''' --------------------------------------------------------------------------------------
Partial Public Class cLSAXR

#Region "Member Declarations"
#End Region

#Region "Properties"
    ''' <summary>
    ''' Copies the client identity, vehicle, location and odometer onto the device, then runs
    ''' PlusEarlyRecall. Options and the next service date are pushed only on Success. Each push
    ''' that fails stops the sequence with Cancel, and the steps already written stay on the device.
    ''' ForceSwapIn clears client info from the device, and any other result is returned without
    ''' further writes.
    ''' </summary>
    Public Function EarlyRecall(ByVal iClientID As Long, ByVal dtNextServiceDate As Date, ByVal iOdometer As Integer,
                                ByVal oClientOptions As cClientOptionDR,
                                ByVal sFirstName As String, ByVal sMiddleName As String, ByVal sLastName As String,
                                ByVal sSuffixName As String, ByVal oDeviceOptions As cDeviceOptionDR,
                                ByVal oCal As cCalibrationProperties, ByVal bIncludeCalibration As Boolean,
                                ByVal iVehicleID As Long, iLocationID As Integer, ByVal Optional bServiceRetry As Boolean = False) As eLSAXReturn
        m_oDevice.ClientID = iClientID
        m_oDevice.VehicleID = iVehicleID
        m_oDevice.LocationID = iLocationID
        m_oDevice.FirstName = sFirstName
        m_oDevice.MiddleName = sMiddleName
        m_oDevice.LastName = sLastName
        m_oDevice.SuffixName = sSuffixName
        ' ProgramNumber is set to a single space before the recall; UploadRelayOptions writes a
        ' handset serial into this same field on a relay.
        m_oDevice.ProgramNumber = " "
        m_oDevice.Odometer = iOdometer

        ' oCal, bIncludeCalibration and bServiceRetry are handed on unchanged; the recall runs
        ' after the fields above are assigned, so they must be set first.
        Dim eReturn As eLSAXReturn = PlusEarlyRecall(oCal, bIncludeCalibration, bServiceRetry)

        If eReturn = eLSAXReturn.Success Then
            Dim oCurr As New cDeviceOptionDR
            Dim CrashFirmware As String = Nothing
            Dim bCrashDetected As Boolean = CheckForFirmwareUpdate(Nothing, Nothing, CrashFirmware)

            ' OptionFile is assigned the settings ID before the upload is attempted, so it is set
            ' even when the upload that follows fails.
            m_oDevice.OptionFile = oDeviceOptions.Settings.OptionSettingID
            m_oDevice.DeviceStatus("Uploading Options File...")
            If Not m_oDevice.SetDeviceOptions(oDeviceOptions) Then
                m_oDevice.DeviceStatus("Failed to upload device options")
                Return eLSAXReturn.Cancel
            End If

            m_oDevice.DeviceStatus("Uploading Client Options...")
            If Not m_oDevice.SetClientOptions(oClientOptions) Then
                m_oDevice.DeviceStatus("Failed to upload client options")
                Return eLSAXReturn.Cancel
            End If

            ' push camera options
            If m_oDevice.DeviceType = eDeviceType.Phoenix And m_oDevice.CameraConnected Then
                m_oDevice.DeviceStatus("Uploading Camera Options...")
                ' This step runs only for Phoenix units with a camera attached; And does not
                ' short-circuit, so CameraConnected is read for every device type. The value sent
                ' as the camera serial is the device's own SerialNumber.
                If Not m_oDevice.SetCameraSerialNumber(m_oDevice.SerialNumber) Then
                    m_oDevice.DeviceStatus("Failed to upload camera options")
                    Return eLSAXReturn.Cancel
                End If
            End If

            ' Pauses one second between the option uploads and reading the firmware version and
            ' setting the service date.
            Threading.Thread.Sleep(1000)
            Dim strRawValue As String = m_oDevice.FirmwareVersion

            ' SetServiceDate may prompt the user repeatedly; a No answer becomes Cancel here even
            ' though both option sets were already uploaded.
            If Not SetServiceDate(dtNextServiceDate) Then
                m_oDevice.DeviceStatus("Failed to set service date")
                Return eLSAXReturn.Cancel
            End If

            m_oDevice.DeviceStatus("Early Recall Complete.")
        ElseIf eReturn = eLSAXReturn.ForceSwapIn Then
            ' On ForceSwapIn no options are uploaded; the client fields assigned at the top are
            ' cleared from the device and ForceSwapIn is returned.
            m_oDevice.ClearClientInfo()
        End If

        Return eReturn

    End Function

#Region "Is _____ Connected"
    Public ReadOnly Property LastCalibrationDate As Date
        Get
            Return m_oDevice.LastCalibrationDate
        End Get
    End Property

    Public Property RelaySerialNumber() As String
        Get
            Return m_oDevice.RelaySerialNumber

        End Get
        Set(ByVal value As String)
            m_oDevice.RelaySerialNumber = value
        End Set
    End Property

    Public Property CameraSerialNumber() As String
        Get
            Return m_oDevice.CameraSerialNumber
        End Get
        Set(ByVal value As String)
            m_oDevice.CameraSerialNumber = value
        End Set
    End Property

    Public Property ServiceDate() As Date
        Get
            Return m_oDevice.ServiceDate
        End Get
        Set(ByVal value As Date)
            m_oDevice.ServiceDate = value
        End Set
    End Property

    Public ReadOnly Property MiddleName() As String
        Get
            Return m_oDevice.MiddleName
        End Get
    End Property

    ''' <summary>
    ''' The device reports the odometer as text. Blank, non-numeric or negative values all yield 0,
    ''' and the rest is converted to Integer implicitly: "12345" gives 12345, "abc" gives 0, "-40"
    ''' gives 0, and a fractional string is rounded by the conversion, so "7.5" gives 8.
    ''' </summary>
    Public ReadOnly Property Odometer As Integer
        Get
            Dim strOdom As String = m_oDevice.Odometer

            If String.IsNullOrWhiteSpace(strOdom) Then
                Return 0
            End If

            If Not IsNumeric(strOdom) Then strOdom = "0"

            Dim iTmpOdometer As Integer = strOdom
            If iTmpOdometer < 0 Then Return 0

            Return iTmpOdometer
        End Get
    End Property

    Public ReadOnly Property PortName() As String
        Get
            Return m_oDevice.PortName
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the trimmed serial in upper case only when it is 8 or 9 characters long
    ''' and its last six characters are numeric; otherwise it returns an empty string. For example "
    ''' ab123456 " gives "AB123456" and "AB12345X" gives "". The setter writes the value unchanged,
    ''' so reading it back can differ from what was set.
    ''' </summary>
    Public Property HandsetSerialNumber As String
        Get
            Dim strSerialNumber As String = m_oDevice.SerialNumber.Trim
            If strSerialNumber.Length = 8 OrElse strSerialNumber.Length = 9 Then
                If IsNumeric(strSerialNumber.Substring(strSerialNumber.Length - 6, 6)) Then
                    Return strSerialNumber.ToUpper
                End If
            End If

            Return ""
        End Get
        Set(ByVal value As String)
            m_oDevice.SerialNumber = value
        End Set
    End Property

    Public Property ProgramNumber As String
        Get
            Return m_oDevice.ProgramNumber
        End Get
        Set(ByVal value As String)
            m_oDevice.ProgramNumber = value
        End Set
    End Property

    Public ReadOnly Property FirmwareVersion() As String
        Get
            Return m_oDevice.FirmwareVersion
        End Get
    End Property

    Public Function GetHandsetFirmwareRevisionID() As eFirmwareRevisionID
        Return m_oDevice.GetHandsetFirmwareRevisionID()
    End Function

    Public Function GetRelayFirmwareRevisionID() As eFirmwareRevisionID
        Return m_oDevice.GetRelayFirmwareRevisionID()
    End Function

    Public Function GetCameraFirmwareRevisionID() As eFirmwareRevisionID
        Return m_oDevice.GetCameraFirmwareRevisionID()
    End Function

    Public ReadOnly Property IgnitionSwitch() As Boolean
        Get
            Return m_oDevice.IgnitionSwitch
        End Get
    End Property

    Public ReadOnly Property AlternatorSwitch() As Boolean
        Get
            Return m_oDevice.AlternatorSwitch
        End Get
    End Property

    Public ReadOnly Property BypassSwitch() As Boolean
        Get
            Return m_oDevice.BypassSwitch
        End Get
    End Property

    Public ReadOnly Property Tachometer As Boolean
        Get
            Return m_oDevice.TachometerSwitch
        End Get
    End Property

    Public ReadOnly Property CarBatteryVoltage() As Decimal
        Get
            Return m_oDevice.CarBatteryVoltage
        End Get
    End Property

    Public ReadOnly Property BackupBatteryVoltage() As Decimal
        Get
            Return m_oDevice.BackupBatteryVoltage
        End Get
    End Property

    Public ReadOnly Property Flow() As Boolean
        Get
            Return (m_oDevice.Flow)
        End Get
    End Property

    Public Property IgnitionRelay() As Boolean
        Get
            Return m_oDevice.IgnitionRelay
        End Get
        Set(ByVal Value As Boolean)
            m_oDevice.IgnitionRelay = Value
        End Set
    End Property

    Public Property HornRelay() As Boolean
        Get
            Return m_oDevice.HornRelay
        End Get
        Set(ByVal Value As Boolean)
            m_oDevice.HornRelay = Value
        End Set
    End Property
    Public Property Speaker() As Boolean
        Get
            Return m_oDevice.Speaker
        End Get
        Set(ByVal Value As Boolean)
            m_oDevice.Speaker = Value
        End Set
    End Property
    Public Property Display() As Boolean
        Get
            Return m_oDevice.Display
        End Get
        Set(ByVal Value As Boolean)
            m_oDevice.Display = Value
        End Set
    End Property
    ''' <summary>
    ''' Runs a pump check that differs by device type. Thor handsets run firmware-dependent handset
    ''' commands and then power down. Other units drive the IR LED and the pump directly and judge
    ''' the receiver readings. PASSED and ClearFailFlags are reached on every path that gets to the
    ''' end, including Thor failures, but the early returns in the non-Thor branch skip them.
    ''' </summary>
    Public Function PumpTest() As Boolean

        Dim bResult As Boolean = False
        Dim iLedValue As Integer

        ' Start Test
        m_oDevice.DeviceStatus("Testing the pump...")

        If m_oDevice.DeviceType = eDeviceType.Thor Then ' handset
            Dim strFirmwareVersion As String = m_oDevice.FirmwareVersion
            ' String.Compare takes the first five characters of the version text and compares them
            ' with "1.104" character by character, not numerically. Versions below "1.104" send
            ' command 12, wait three seconds, then send command 14. "1.106" and above send only
            ' command 14. "1.104" and "1.105" fall to the Else branch and pass without any
            ' command.
            If String.Compare(strFirmwareVersion, 0, "1.104", 0, 5) < 0 Then
                m_oDevice.HandsetClst(12, -1)
                Threading.Thread.Sleep(3000)
                bResult = m_oDevice.HandsetClst(14, -1)
                If Not bResult Then
                    m_oDevice.DeviceStatus("Pump Test FAILED")
                End If
                ' The handset is powered down after the test whether it passed or failed.
                m_oDevice.PowerDown()

            ElseIf String.Compare(strFirmwareVersion, 0, "1.106", 0, 5) >= 0 Then
                bResult = m_oDevice.HandsetClst(14, -1)
                If Not bResult Then
                    m_oDevice.DeviceStatus("Pump Test FAILED")
                End If
                m_oDevice.PowerDown()

            Else
                bResult = True
            End If
        Else ' BRIDEVEL

            ' Channel 2
            iLedValue = m_oDevice.IrLedReceiver
            ' This first reading is only reported in the status; nothing is compared against it.
            m_oDevice.DeviceStatus("Pump Test: Initial channel 2: " & iLedValue)


            ' Stimulate the CO2 sensor
            m_oDevice.IrLed = True

            ' CancelService is checked only once, after the LED is switched on; each exit from
            ' here on switches the LED off again before returning.
            If m_oDevice.CancelService Then
                m_oDevice.DeviceStatus("Pump Test ABORTED")
                m_oDevice.IrLed = False
                Return False
            End If

            ' Measure the leakage
            iLedValue = m_oDevice.IrLedReceiver
            m_oDevice.DeviceStatus("Pump Test: Pump Off: Channel 2: " & iLedValue)
            ' With the LED on and the pump off, a receiver reading above 20 fails the test; a
            ' reading of exactly 20 passes this step.
            If iLedValue > 20 Then
                m_oDevice.DeviceStatus("Pump Test FAILED(ON): " & iLedValue)
                m_oDevice.IrLed = False
                Return False
            End If

            ' Turn on the pump
            m_oDevice.Pump = True
            ' The one-second wait after switching the pump on comes before the reading that is
            ' judged against 180.
            Threading.Thread.Sleep(1000)

            ' Measure flow
            iLedValue = m_oDevice.IrLedReceiver
            m_oDevice.DeviceStatus("Pump Test: Pump On: Channel 2: " & iLedValue)


            ' The pump is switched off and given one second before the reading taken while it ran
            ' is judged.
            m_oDevice.Pump = False
            Threading.Thread.Sleep(1000)

            ' A reading below 180 while the pump ran fails. For example, a pump-off reading of 12
            ' followed by a pump-on reading of 195 passes, while 12 followed by 150 fails here.
            If iLedValue < 180 Then
                m_oDevice.DeviceStatus("Pump Test FAILED(OFF): " & iLedValue)
                m_oDevice.IrLed = False
                Return False
            Else
                m_oDevice.IrLed = False
                bResult = True
            End If
        End If

        ' explicit check for passing pump test
        If bResult Then
            m_oDevice.DeviceStatus("Pump Test PASSED")
        End If

        ' Clear any Fail flags
        m_oDevice.ClearFailFlags()

        Return bResult

    End Function

    ''' <summary>
    ''' Converts the device's client ID text to Long. Blank or non-numeric text gives 0, and
    ''' anything else is converted implicitly on return, so "1024" gives 1024; unlike Odometer,
    ''' negative values are not clamped.
    ''' </summary>
    Public ReadOnly Property ClientID() As Long
        Get
            Dim strClientId As String = m_oDevice.ClientID

            If String.IsNullOrWhiteSpace(strClientId) Then
                Return 0
            End If

            If Not IsNumeric(strClientId) Then strClientId = "0"

            Return strClientId
        End Get
    End Property

    Public ReadOnly Property FirstName() As String
        Get
            Return m_oDevice.FirstName
        End Get
    End Property

    Public ReadOnly Property LastName() As String
        Get
            Return m_oDevice.LastName
        End Get
    End Property

    Public ReadOnly Property Baseline As Integer
        Get
            Return m_oDevice.Baseline
        End Get
    End Property

    Public ReadOnly Property Rise As Integer
        Get
            Return m_oDevice.Rise
        End Get
    End Property
    ''' <summary>
    ''' Returns the same value as PortName; UploadRelayOptions and DownloadRelayOptions read it
    ''' before disconnecting so that they can reconnect on the same port.
    ''' </summary>
    Public ReadOnly Property Port As String
        Get
            Dim strPort As String = m_oDevice.PortName
            Return strPort

        End Get
    End Property

    ''' <summary>
    ''' Reports the same HmbConnected flag that the HmbConnected property returns.
    ''' </summary>
    Public ReadOnly Property IsHmu() As Boolean
        Get
            Return m_oDevice.HmbConnected
        End Get
    End Property

    Public ReadOnly Property IsHandset As Boolean
        Get
            Return m_oDevice.IsHandset
        End Get
    End Property

    Public ReadOnly Property IsRelay As Boolean
        Get
            Return m_oDevice.IsRelay
        End Get
    End Property

    ''' <summary>
    ''' The setter also caches the value in m_iElevation, which StabilityTest and Calibrate pass as
    ''' Altitude. The getter reads the device instead, so the two can differ if the elevation is not
    ''' set through this property.
    ''' </summary>
    Public Property Elevation() As Integer
        Get
            Return m_oDevice.Elevation
        End Get
        Set(ByVal Value As Integer)
            m_oDevice.Elevation = Value
            m_iElevation = Value
        End Set
    End Property

    Public ReadOnly Property DeviceType As eDeviceType
        Get
            Return m_oDevice.DeviceType
        End Get
    End Property
#End Region

    ''' --------------------------------------------------------------------------------------
    ''' <summary>
    ''' Open the device for communication
    ''' </summary>
    ''' --------------------------------------------------------------------------------------
    Public Function Open(ByVal sPort As String) As Boolean
        ' Opens the device on the named port without the serial-number search that Connect
        ' performs and without changing m_bConnected.
        Return (m_oDevice.Open(New cFtdiSerialPort(sPort)))
    End Function

    ''' --------------------------------------------------------------------------------------
    ''' <summary>
    ''' Find and connect to the component with matching serial number
    ''' </summary>
    ''' <param name="sPortName">"USB" or "COM1" or "COM2", etc.</param>
    ''' <param name="sSerialNumber">Desired component serial number</param>
    ''' <param name="sLogDirectory">Logfile will be created here</param>
    ''' --------------------------------------------------------------------------------------
    Public Function Connect(ByVal sPortName As String, ByVal sSerialNumber As String, ByVal sLogDirectory As String) As Boolean
        ' Drops any existing connection first. For "USB", the first name returned by GetPortNames
        ' is used and the fixed search string "AM" replaces sSerialNumber; with no serial ports
        ' present, indexing the empty array throws and the Catch returns False. The three Boolean
        ' arguments are the same fixed values on both paths.
        Try
            m_oDevice.Disconnect()

            ' Connect to specific device
            If sPortName = "USB" Then
                ' search for a device on the first port
                m_bConnected = m_oDevice.Connect(New cFtdiSerialPort(System.IO.Ports.SerialPort.GetPortNames()(0)), "AM", sLogDirectory, False, False, True)
            Else
                ' Comm Adapter only...search for a specific device
                m_bConnected = m_oDevice.Connect(New cFtdiSerialPort(sPortName), sSerialNumber, sLogDirectory, False, False, True)
            End If

            If m_bConnected Then
                ' Open the resource file only if a Handset is connected
                If m_oDevice.IsHandset Then
                    ' The resource directory is the resources folder beside the running
                    ' executable; it is set only when a handset is connected.
                    m_oDevice.ResourceDirectory = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "resources\")
                End If
            Else
                ' disconnect if connection failed...clean up files in use
                Disconnect()
            End If

            ' FixDisposedDevice runs after both the connected and the failed path, but not when an
            ' exception was caught.
            FixDisposedDevice()

        Catch Ex As Exception

            m_bConnected = False

            ' On an exception the connection is dropped and m_bConnected stays False, so the
            ' method returns False rather than throwing.
            Disconnect()

        End Try

        Return (m_bConnected)

    End Function

    ''' --------------------------------------------------------------------------------------
    ''' <summary>
    ''' Disconnect from the component
    ''' </summary>
    ''' --------------------------------------------------------------------------------------
    Public Sub Disconnect()
        m_oDevice.Disconnect()
        m_bConnected = False
    End Sub

    Public Sub CableLoopbackTest()
        m_oDevice.CableLoopbackTest()
    End Sub

    Public Property MonitorEnable As Boolean
        Get
            Return m_oDevice.MonitorEnable
        End Get
        Set(ByVal value As Boolean)
            m_oDevice.MonitorEnable = value
        End Set
    End Property

    Public ReadOnly Property MonitorStatus As eMonitorStatus
        Get
            Return m_oDevice.MonitorStatus
        End Get
    End Property

    Public ReadOnly Property AbortStatus As eAbortStatus
        Get
            Return m_oDevice.AbortStatus
        End Get
    End Property

    Public ReadOnly Property FailureStatus As eFailureStatus
        Get
            Return m_oDevice.FailureStatus
        End Get
    End Property

    Public ReadOnly Property HandsetConnected As Boolean
        Get
            ' Unlike the other pass-through properties, this returns False when m_oDevice is
            ' Nothing instead of dereferencing it.
            Return If(IsNothing(m_oDevice), False, m_oDevice.HandsetConnected)
        End Get
    End Property
    Public ReadOnly Property RelayConnected As Boolean
        Get
            Return m_oDevice.RelayConnected
        End Get
    End Property

    Public ReadOnly Property HmbConnected As Boolean
        Get
            Return m_oDevice.HmbConnected
        End Get
    End Property

    Public ReadOnly Property CameraConnected As Boolean
        Get
            Return m_oDevice.CameraConnected
        End Get
    End Property

    Public ReadOnly Property SupportsDryGas As Boolean
        Get
            Return m_oDevice.SupportsDryGas
        End Get
    End Property

    Public ReadOnly Property CommMode As Boolean
        Get
            ' Any nonzero device CommMode reads as True.
            Return (m_oDevice.CommMode <> 0)
        End Get
    End Property

    Public ReadOnly Property AirFlow As Integer
        Get
            Return m_oDevice.AirFlow
        End Get
    End Property

    Public ReadOnly Property HumTone As Integer
        Get
            Return m_oDevice.HumTone
        End Get
    End Property

    Public ReadOnly Property HumIntensity As Integer
        Get
            Return m_oDevice.HumIntensity
        End Get
    End Property

    Public ReadOnly Property HumStability As Integer
        Get
            Return m_oDevice.HumStability
        End Get
    End Property
#End Region

#Region "Camera Methods"
    Public Function StoreClientImage() As Boolean
        Return m_oDevice.StoreClientImage()
    End Function

    Public Function TakePicture() As Boolean
        Return m_oDevice.TakePicture()
    End Function

    Public Function GetPicture() As Byte()
        Return m_oDevice.GetPicture()
    End Function

    ''' <summary>
    ''' Creates the camera form even when no camera is connected but shows it only when one is, and
    ''' disposes it in both cases after the modal dialog closes. ClientID comes from the converting
    ''' property, so a blank or non-numeric device value reaches the form as 0.
    ''' </summary>
    Public Sub SaveClientImage()

        Dim fClient As New fCamera(Nothing, m_oClientData)
        If (m_oDevice.CameraConnected) Then

            fClient.ClientID = ClientID

            fClient.ShowDialog()

        End If
        fClient.Dispose()
    End Sub

    Public Function SetCameraSerialNumber(ByVal sSerial As String) As Boolean
        Return m_oDevice.SetCameraSerialNumber(sSerial)
    End Function

    Public Function SetCameraLed(ByVal type As eLedTypes, ByVal state As eLedStates) As Boolean
        Return m_oDevice.SetCameraLed(type, state)
    End Function

    Public Function GetCameraInfo(ByRef oInfo As cDeviceInfoDR) As Boolean
        Return m_oDevice.GetCameraInfo(oInfo)
    End Function

    Public Function SetCameraInfo(ByVal oInfo As cDeviceInfoDR) As Boolean
        Return m_oDevice.SetCameraInfo(oInfo)
    End Function

    Public Function GetNumberOfImages(ByRef iCount As Integer) As Boolean
        Return m_oDevice.GetNumberOfImages(iCount)
    End Function
#End Region

    ''' <summary>
    ''' Resets the passed log object once, then tries the device download up to three times,
    ''' stopping at the first non-negative result. A negative result is retried, and three negative
    ''' results return False. An exception ends the method with False and makes no further attempts.
    ''' </summary>
    Public Function GetEventLog(ByRef oEventLogFile As cEventlogFileDR, Optional ByVal bPreview As Boolean = False) As Boolean

        oEventLogFile.InitEventlog()

        m_oDevice.DeviceStatus("Downloading Event Log...")
        Dim iCount As Integer = 3
        Dim bDownloaded As Boolean = False
        Try
            While (iCount > 0)
                iCount -= 1
                Dim iResult As Integer = m_oDevice.GetEventLog(oEventLogFile, bPreview, False)

                If iResult >= 0 Then
                    bDownloaded = True
                    Exit While
                End If

            End While

        Catch ex As Exception
            Return False
        End Try

        If Not bDownloaded Then
            Return (False)
        End If

        Return (True)
    End Function

    ''' <summary>
    ''' Downloads the event log for the service eServiceID into m_oEventLogFile and saves it as an
    ''' ".evt" file in the event log folder; the log is cleared from the device when asked.
    ''' </summary>
    Private Function DownloadEventLog(ByVal eServiceID As PlusDomain.EventLogServiceID, ByVal bClearFromDevice As Boolean, ByVal bPreview As Boolean, ByVal bShowLastImage As Boolean) As Boolean
        If Not GetEventLog(m_oEventLogFile, bPreview) Then Return False
        ' The service ID and the current location are stamped on the downloaded log before it is
        ' written to disk.
        m_oEventLogFile.EventLogServiceID = eServiceID
        m_oEventLogFile.LocationID = m_oClientData.GetLocationIDCur()
        ' The file name is the serial number from the downloaded log, an underscore, the current
        ' local time as fourteen digits from year to second, then ".evt", placed in
        ' m_sEventLogDir. Two downloads for one serial within the same second therefore produce
        ' the same name.
        Dim sFile As String = IO.Path.Combine(m_sEventLogDir, m_oEventLogFile.SerialNumber & "_" & Now.ToString("yyyyMMddHHmmss") & ".evt")
        If Not m_oEventLogFile.Write_EventLog(sFile) Then Return False
        ' The device log is cleared only after the file is written and only outside preview, so a
        ' failed write leaves the log on the device.
        If bClearFromDevice And Not bPreview Then m_oDevice.ClearEventLog()
        Return True
    End Function

    Public Sub ResetMemory()
        m_oDevice.ResetMemory()
    End Sub

    ''' --------------------------------------------------------------------------------------
    ''' <summary>
    ''' Clear the event log of the component immmediately after uploading
    ''' </summary>
    ''' --------------------------------------------------------------------------------------
    Public Sub ClearEventLog()
        m_oDevice.ClearEventLog()
    End Sub

    ''' --------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the path of the log file
    ''' </summary>
    ''' --------------------------------------------------------------------------------------
    Public ReadOnly Property LogFilePath As String
        Get
            Return m_oDevice.LogFilePath
        End Get
    End Property

    ''' --------------------------------------------------------------------------------------
    ''' <summary>
    ''' Simulate device connections
    ''' </summary>
    ''' --------------------------------------------------------------------------------------
    Public Property Simulate() As Boolean
        Get
            Return m_oDevice.Simulate
        End Get
        Set(ByVal Value As Boolean)
            m_oDevice.Simulate = Value
        End Set
    End Property

    ''' --------------------------------------------------------------------------------------
    ''' <summary>
    ''' Displays the serial numbers in the status textbox
    ''' </summary>
    ''' --------------------------------------------------------------------------------------
    Public Sub DisplaySerialNumbers()
        ' Each check is independent, so one status line is written per connected component, in
        ' handset, relay, Hmb, camera order.
        If m_oDevice.HandsetConnected Then
            m_oDevice.DeviceStatus("Handset Serial Number: " & m_oDevice.SerialNumber)
        End If

        If m_oDevice.RelayConnected Then
            m_oDevice.DeviceStatus("Relay Serial Number: " & m_oDevice.RelaySerialNumber)
        End If

        If m_oDevice.HmbConnected Then
            m_oDevice.DeviceStatus("Relay Serial Number: " & m_oDevice.HmbSerialNumber)
        End If

        If m_oDevice.CameraConnected Then
            m_oDevice.DeviceStatus("Camera Serial Number: " & m_oDevice.CameraSerialNumber)
        End If
    End Sub

    ''' --------------------------------------------------------------------------------------
    ''' <summary>
    ''' Display the firmware versions in the status textbox
    ''' </summary>
    ''' --------------------------------------------------------------------------------------
    Public Sub DisplayFirmwareVersions()
        If m_oDevice.HandsetConnected Then
            m_oDevice.DeviceStatus("Handset F/W Version: " & m_oDevice.FirmwareVersion)
        End If

        If m_oDevice.RelayConnected Then
            m_oDevice.DeviceStatus("Relay F/W Version: " & m_oDevice.RelayVersion)
        End If

        If m_oDevice.HmbConnected Then
            m_oDevice.DeviceStatus("Relay F/W Version: " & m_oDevice.HmbVersion)
        End If

        If m_oDevice.CameraConnected Then
            m_oDevice.DeviceStatus("Camera F/W Version: " & m_oDevice.CameraVersion)
        End If
    End Sub

    Public Function UpdateHandsetFirmware(ByVal sFileName As String) As Boolean
        Return m_oDevice.UpdateHandsetFirmware(sFileName)
    End Function

    Public Function UpdateRelayFirmware(ByVal sFileName As String) As Boolean
        Return m_oDevice.UpdateRelayFirmware(sFileName)
    End Function

    Public Function UpdateHmbFirmware(ByVal sFileName As String) As Boolean
        Return m_oDevice.UpdateHmbFirmware(sFileName)
    End Function

    Public Function UpdateCameraFirmware(ByVal sFileName As String) As Boolean
        Return m_oDevice.UpdateCameraFirmware(sFileName)
    End Function

    ''' <summary>
    ''' Detection is reported only as a status message; nothing is returned to the caller.
    ''' </summary>
    Public Sub DryGasDetect()
        If m_oDevice.DryGasDetect() Then
            m_oDevice.DeviceStatus("Dry gas controller detected")
        Else
            m_oDevice.DeviceStatus("Dry gas controller not detected")
        End If
    End Sub

    Public Sub DryGasPurge()
        If m_oDevice.DryGasPurge() Then
            m_oDevice.DeviceStatus("Dry gas controller purged")
        Else
            m_oDevice.DeviceStatus("Dry gas controller not purged")
        End If
    End Sub

    Public Sub ResetBypass()
        m_oDevice.ResetBypass()
    End Sub

    Public Sub ResetGrace()
        m_oDevice.ResetGrace()
    End Sub

    Public Sub PowerDown()
        m_oDevice.PowerDown()
    End Sub

    Public Function SyncTime() As Boolean
        Return (m_oDevice.SyncClock())
    End Function

    Public Function InventoryReceive(ServiceCenterID As Integer) As Boolean
        Return False
    End Function

    Public Sub ChangeIgnitionSwitchMode()
        m_oDevice.ChangeIgnitionSwitchMode()
    End Sub

    Public Sub ChangeAlternatorSwitchMode()
        m_oDevice.ChangeAlternatorSwitchMode()
    End Sub

    Public Function ClearClientInfo() As Boolean
        Return m_oDevice.ClearClientInfo()
    End Function

    ''' <summary>
    ''' Builds fixed limits: solution from m_dSolutionValue, tolerance 0.005, dry gas enabled only
    ''' when the device supports it, altitude from the cached m_iElevation, rise 25 to 170, baseline
    ''' 5 to 75, temperature 20 to 50.
    ''' </summary>
    Public Function StabilityTest() As Boolean
        Dim oCalibrationProperties As New cCalibrationProperties
        With oCalibrationProperties
            .Solution = m_dSolutionValue
            .Tolerance = 0.005D
            .DryGasEnable = m_oDevice.SupportsDryGas
            .Altitude = m_iElevation
            .MinRise = 25
            .MaxRise = 170
            .MinBaseline = 5
            .MaxBaseline = 75
            .MinTemperature = 20
            .MaxTemperature = 50
        End With

        Return (m_oDevice.StabilityTest(oCalibrationProperties))
    End Function

    ''' <summary>
    ''' These limits duplicate those in StabilityTest; changing one method leaves the other
    ''' unchanged, so keep the two in step.
    ''' </summary>
    Public Function Calibrate() As Boolean

        Dim oCalibrationProperties As New cCalibrationProperties
        With oCalibrationProperties

            .Solution = m_dSolutionValue
            .Tolerance = 0.005D
            .DryGasEnable = m_oDevice.SupportsDryGas
            .Altitude = m_iElevation
            .MinRise = 25
            .MaxRise = 170
            .MinBaseline = 5
            .MaxBaseline = 75
            .MinTemperature = 20
            .MaxTemperature = 50

        End With
        Return (m_oDevice.Calibrate(oCalibrationProperties))
    End Function

    Public Function GetServiceDate() As Date
        Return (m_oDevice.ServiceDate)
    End Function

    Public Function GetDeviceTime() As Date
        Return (m_oDevice.Time)
    End Function

    Public Function GetClientOptions() As cClientOptionDR

        Dim oOptions As New cClientOptionDR

        m_oDevice.GetClientOptions(oOptions)

        Return (oOptions)

    End Function

    Public Function SetClientOptions(ByVal oOptions As cClientOptionDR) As Boolean

        Return (m_oDevice.SetClientOptions(oOptions))

    End Function

    ''' <summary>
    ''' Writes the date, calls ResetGrace, waits one second and reads the date back; a match returns
    ''' True. On a mismatch a Yes/No box asks whether to retry: Yes repeats the whole write, and No
    ''' returns False. There is no retry limit, and the box blocks the calling thread while it is
    ''' shown.
    ''' </summary>
    Public Function SetServiceDate(ByVal dServiceDate As Date) As Boolean
        Do

            m_oDevice.ServiceDate = dServiceDate
            m_oDevice.ResetGrace()

            Threading.Thread.Sleep(1000)
            If m_oDevice.ServiceDate = dServiceDate Then
                Return True
            End If

        Loop While vbYes = MsgBox("The service date could not be set in the device." &
                               "Would you like to try setting the service date again?",
                               MsgBoxStyle.YesNo, "Set Service Date")

        Return False

    End Function

    Public Function SyncClock() As Boolean
        Return m_oDevice.SyncClock()
    End Function

    ''' --------------------------------------------------------------------------------------
    ''' <summary>
    ''' Send raw command to the MCU
    ''' </summary>
    ''' <param name="sCmd">Command</param>
    ''' --------------------------------------------------------------------------------------
    Public Function SendCommand(ByVal sCmd As String) As Boolean
        ' Returns False without sending when m_oDevice is Nothing. The reply is read separately,
        ' through GetResponse, after this call.
        Return If(IsNothing(m_oDevice), False, m_oDevice.SendCommand(sCmd))
    End Function

    ''' --------------------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves the response after sending a command directly to the MCU
    ''' </summary>
    ''' --------------------------------------------------------------------------------------
    Public Function GetResponse() As String
        ' An empty string is returned when there is no device object.
        Dim sReturn As String = String.Empty
        If Not IsNothing(m_oDevice) Then
            sReturn = m_oDevice.GetResponse()
        End If
        Return sReturn
    End Function

#Region "Download/Upload/Read/Write Device Options"
    ''' <summary>
    ''' oOptions is passed by reference to the device call, so after it the argument and the return
    ''' value hold the same reference; DownloadRelayOptions relies on this to fill its caller's
    ''' object. Status goes to m_oLSAX_Status rather than DeviceStatus, and exceptions reach the
    ''' caller.
    ''' </summary>
    Public Function DownloadDeviceOptions(Optional ByRef oOptions As cDeviceOptionDR = Nothing) As cDeviceOptionDR
        Try
            m_oLSAX_Status("Downloading Device Options...")
            m_oDevice.GetDeviceOptions(oOptions)

            Return (oOptions)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reports through m_oLSAX_Status, returns the device's upload result unchanged, and passes
    ''' exceptions to the caller.
    ''' </summary>
    Public Function UploadDeviceOptions(oOptions As cDeviceOptionDR) As Boolean
        Try
            m_oLSAX_Status("Uploading Device Options...")
            Return m_oDevice.SetDeviceOptions(oOptions)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function UploadClientOptions(ByVal oOptions As cClientOptionDR) As Boolean
        Try
            m_oLSAX_Status("Uploading Client Options...")
            Return (m_oDevice.SetClientOptions(oOptions))
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' A new options object is created on each call, so no object the caller holds is modified.
    ''' </summary>
    Public Function DownloadClientOptions() As cClientOptionDR
        Try
            Dim oOptions As New cClientOptionDR()
            m_oLSAX_Status("Downloading Client Options...")
            m_oDevice.GetClientOptions(oOptions)

            Return oOptions
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Requires a relay to be connected already and switches no cables. And does not short-circuit,
    ''' so client options are uploaded even when the device options upload fails; the result is True
    ''' only if both succeed.
    ''' </summary>
    Private Function UploadRelayOptionsFirmwareUpdate(oDeviceSetting As cDeviceOptionDR, oClientSetting As cClientOptionDR, ByRef sRelaySerial As String) As Boolean
        'check to see if Relay is attached.
        If RelayConnected Then
            If Not (UploadDeviceOptions(oDeviceSetting) And UploadClientOptions(oClientSetting)) Then Return False
        Else
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Moves the connection from the handset to the relay and back, prompting the user in between.
    ''' The port and handset serial are read before the first Disconnect. Each loop allows four
    ''' connect attempts (iRetry 0 to 3) and prompts only on the first pass. Running out of attempts
    ''' returns False and leaves the wrapper disconnected.
    ''' </summary>
    Public Function UploadRelayOptions(oDeviceSetting As cDeviceOptionDR, oClientSetting As cClientOptionDR, ByRef sRelaySerial As String) As Boolean
        Dim iRetry As Integer = 0

        Dim sPort As String = Port
        Dim sHandsetSerial As String = HandsetSerialNumber
        Dim sConnected As String = sHandsetSerial

        'connect to the coil cord of the Relay
        While sHandsetSerial = sConnected
            ' The loop ends only once a successful Connect reports a serial other than the
            ' handset's; connecting to the handset itself keeps it looping.
            Disconnect()
            If iRetry > 3 Then
                Return False
            ElseIf iRetry = 0 Then
                MsgBox("Please connect the communication adapter to the coil cord of the relay, then click OK.", MsgBoxStyle.OkOnly, "Connect Relay")
            End If

            'the disconnect() command clears the Handset SerialNumber of the 'm_odevice', so sHandset Serial is used to store the serial number.
            If Connect(sPort, "IC000000", m_sLogFilePath) Then sConnected = m_oDevice.SerialNumber

            iRetry += 1


        End While

        ' Both uploads run because And does not short-circuit. The result is stored rather than
        ' checked, so the handset is reconnected even if an upload failed.
        Dim bUploaded As Boolean = UploadDeviceOptions(oDeviceSetting) And UploadClientOptions(oClientSetting)

        'reconnected at the Handset coil cord.
        m_oDevice.SyncClock()
        ' No reconnection has happened yet, so the clock sync and the handset serial written into
        ' ProgramNumber go to the currently connected relay.
        m_oDevice.ProgramNumber = sHandsetSerial

        ' The relay's serial is handed back through sRelaySerial only when the caller passed a
        ' string that is not Nothing.
        If Not IsNothing(sRelaySerial) Then sRelaySerial = sConnected

        iRetry = 0
        'connect at the HmuCable coil cord of the Handset
        While sConnected <> sHandsetSerial
            ' Exits when a Connect made with the stored handset serial reports that serial. Four
            ' failed attempts return False, even though the uploads may have succeeded.
            Disconnect()
            If iRetry > 3 Then
                Return False
            ElseIf iRetry = 0 Then
                MsgBox("Please Re-connect Handset and click OK to continue", MsgBoxStyle.OkOnly, "Connect Handset")
            End If

            If Connect(sPort, sHandsetSerial, m_sLogFilePath) Then sConnected = m_oDevice.SerialNumber
            iRetry += 1

        End While


        FixDisposedDevice()

        ' The result reflects only the two uploads and is reached only after the handset is
        ' connected again.
        Return bUploaded


    End Function

    ''' <summary>
    ''' Follows the same relay-then-handset sequence as UploadRelayOptions but reads options from
    ''' the relay. The handset serial is taken straight from m_oDevice.SerialNumber rather than the
    ''' filtered HandsetSerialNumber. Disconnection goes through m_oDevice.Disconnect, so only the
    ''' Connect calls change m_bConnected.
    ''' </summary>
    Public Function DownloadRelayOptions(ByRef oDeviceSettings As cDeviceOptionDR, ByRef oClientSettings As cClientOptionDR) As Boolean
        Dim sHandsetSerial As String = m_oDevice.SerialNumber
        Dim sConnected As String = sHandsetSerial

        Dim sPort As String = Port

        Dim iRetry As Integer = 0


        'connect to the coil cord of the Relay
        While sHandsetSerial = sConnected
            m_oDevice.Disconnect()

            If iRetry > 3 Then Return False
            If iRetry = 0 Then MsgBox("Please connect the communication adapter to the coil cord of the relay, then click OK.", MsgBoxStyle.OkOnly, "Connect Relay")

            'the disconnect() command clears the Handset SerialNumber of the 'm_odevice', so sHandset Serial is used to store the serial number.
            If Connect(sPort, "IC000000", m_sLogFilePath) Then sConnected = m_oDevice.SerialNumber

            iRetry += 1

        End While

        'download options
        Dim oDR1 As cDeviceOptionDR = DownloadDeviceOptions(oDeviceSettings)
        ' Both downloads run while the relay is connected. DownloadDeviceOptions above received
        ' oDeviceSettings by reference, so the device may already have filled or replaced the
        ' caller's object.
        Dim oDR2 As cClientOptionDR = DownloadClientOptions()

        iRetry = 0
        'reconnect at the HmuCable coil cord of the Handset
        While sConnected <> sHandsetSerial
            m_oDevice.Disconnect()

            ' At most four connect attempts are made before False is returned. In that case
            ' oClientSettings is unchanged, and oDeviceSettings holds whatever the download left
            ' in it.
            If iRetry > 3 Then Return False
            If iRetry = 0 Then MsgBox("Please Re-connect Handset and click OK to continue", MsgBoxStyle.OkOnly, "Connect Handset")

            If Connect(sPort, sHandsetSerial, m_sLogFilePath) Then sConnected = m_oDevice.SerialNumber
            iRetry += 1

        End While

        FixDisposedDevice()

        ' Assigns the downloaded device options to the caller's variable.
        oDeviceSettings = oDR1

        ' Only ProgramTestTimes is copied from the downloaded client options; every other field of
        ' oClientSettings keeps the caller's values. oClientSettings must already refer to an
        ' object.
        oClientSettings.ProgramTestTimes = oDR2.ProgramTestTimes

        ' True here depends only on reconnecting to the handset, not on whether the downloads
        ' filled the options.
        Return True
    End Function

#End Region

End Class
