''' <summary>
''' The service-step framework run by MMUService's own runner (started by the view's
''' ServiceStarted, as fHMU_Service starts it), on an FC250 connected to the device simulator.
''' </summary>
Public Class ServiceStepTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own simulator, client and connected FC250. This class has no shared
    ''' fixture.
    ''' </summary>
    Private ReadOnly m_oSim As DeviceSimulator.Simulator
    Private ReadOnly m_oClientData As PlusClientData.cClientData
    Private ReadOnly m_oDevice As PlusDeviceHandler.FC250

    Public Sub New()
        ' Started before anything connects, with DEVICE_SIMULATOR pointing at its port.
        m_oSim = New DeviceSimulator.Simulator(0, 250778, 1115, False, False, 0.08F)
        m_oSim.Start()
        Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" & m_oSim.Port)
        ' The running executable's config file. The client below reads its appSettings.
        Dim oConfig As Configuration.Configuration = Configuration.ConfigurationManager.OpenExeConfiguration(Configuration.ConfigurationUserLevel.None)
        ' Sets six settings: config mode, key, a unique client data folder, and an SFTP address on
        ' loopback port 1.
        For Each oSetting In {Tuple.Create("ConfigMode", "TEST"), Tuple.Create("CryptKey", "test-key"), Tuple.Create("ClientDataDirectory", IO.Path.Combine(IO.Path.GetTempPath(), "stepclient_" & Guid.NewGuid().ToString("N"))),
                              Tuple.Create("QS_SFTPAddress", "127.0.0.1"), Tuple.Create("QS_SFTPPort", "1"), Tuple.Create("QS_SFTPUser", "plus")}   ' an event log server that refuses
            ' A value already there is kept; each is written again so the section is saved.
            Dim sValue As String = If(oConfig.AppSettings.Settings(oSetting.Item1)?.Value, oSetting.Item2)
            ' Removing and then adding writes each key again even when its value is unchanged.
            oConfig.AppSettings.Settings.Remove(oSetting.Item1)
            oConfig.AppSettings.Settings.Add(oSetting.Item1, sValue)
        Next
        ' Only modified sections are saved; RefreshSection then asks the manager to reread
        ' appSettings.
        oConfig.Save(Configuration.ConfigurationSaveMode.Modified)
        Configuration.ConfigurationManager.RefreshSection("appSettings")
        If Configuration.ConfigurationManager.AppSettings("ConfigMode") Is Nothing Then
            ' Mono's RefreshSection reloads nothing once the settings were read: drop its cached configuration.
            Dim oSystem As Object = GetType(Configuration.ConfigurationManager).GetField("configSystem", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)?.GetValue(Nothing)
            ' If either private field is not found, the null-conditional chain skips the reset.
            oSystem?.GetType().GetField("cfg", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.SetValue(oSystem, Nothing)
        End If
        ' Built only after the settings are readable, so the client takes them up.
        m_oClientData = New PlusClientData.cClientData("test")
        m_oDevice = CType(PlusDeviceHandler.cDeviceFactory.GetFC250(m_oClientData, False), PlusDeviceHandler.FC250)
        ' The connect result is not checked here. Tests that need the unit rely on this device.
        m_oDevice.Connect("", "", False, True, True, False)
    End Sub

    ''' <summary>
    ''' Disconnects, stops the device's LLF writer, then stops the simulator.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_oDevice.Disconnect()
        m_oDevice.StopLLFWriter()
        m_oSim.Stop()
    End Sub

    ''' <summary>The view a service reports to; Start does what fHMU_Service does when shown.</summary>
    Private Class TestView
        Implements TalvaTix.IMMUServiceView
        ''' <summary>
        ''' Collects every message box text. Tests assert on its single entry.
        ''' </summary>
        Public ReadOnly Messages As New List(Of String)
        Public Event ServiceStarted As EventHandler Implements TalvaTix.IMMUServiceView.ServiceStarted
        ''' <summary>
        ''' Raises ServiceStarted synchronously. The tests assert right after Start, so they rely on
        ''' the steps having run before it returns.
        ''' </summary>
        Public Sub Start()
            RaiseEvent ServiceStarted(Me, EventArgs.Empty)
        End Sub
        Public Sub ShowMessageBox(message As String) Implements TalvaTix.IMMUServiceView.ShowMessageBox
            Messages.Add(message)
        End Sub
        Public Sub UpdateProgress(progress As Integer, name As String, result As TalvaTix.eServiceStepResult) Implements TalvaTix.IMMUServiceView.UpdateProgress
        End Sub
        Public Sub SetDeviceStateText(text As String) Implements TalvaTix.IMMUServiceView.SetDeviceStateText
        End Sub
        Public Sub BindSteps(steps As List(Of String)) Implements TalvaTix.IMMUServiceView.BindSteps
        End Sub
        Public Sub SetupDisplay(text As String) Implements TalvaTix.IMMUServiceView.SetupDisplay
        End Sub
    End Class

    ''' <summary>An MMU service whose steps the test gives.</summary>
    Private Class TestService
        Inherits TalvaTix.MMUService
        ''' <summary>
        ''' Stays Nothing while the base constructor runs, which is why Steps falls back to an empty
        ''' list.
        ''' </summary>
        Private m_rSteps As List(Of TalvaTix.ServiceStep)
        Public FailureActionsRan As Boolean
        Public Sub New(oDevice As PlusDeviceHandler.FC250, oView As TestView, oClientData As PlusClientData.IClientData, rSteps As List(Of TalvaTix.ServiceStep))
            ' Empty service args and Nothing for the last argument. Only the steps differ from a
            ' real service.
            MyBase.New(oDevice, oView, oClientData, New PlusDeviceHandler.Device.MMUServiceArgs(), Nothing)
            m_rSteps = rSteps
        End Sub
        Public Overrides ReadOnly Property Steps As List(Of TalvaTix.ServiceStep)
            Get
                ' The base constructor reads the step names before the list is set.
                Return If(m_rSteps, New List(Of TalvaTix.ServiceStep))
            End Get
        End Property
        Public Overrides ReadOnly Property Name As String
            Get
                Return "Test service"
            End Get
        End Property
        ''' <summary>
        ''' Only records that the base called it after a failure.
        ''' </summary>
        Protected Overrides Sub ServiceFailureActions()
            FailureActionsRan = True
        End Sub
    End Class

    ''' <summary>
    ''' Builds a step that appends its own name to rRun and returns the given result. rRun then
    ''' lists the steps that ran, in order.
    ''' </summary>
    Private Shared Function RunStep(ByVal rRun As List(Of String), ByVal sName As String, ByVal oResult As TalvaTix.ServiceStepResult) As TalvaTix.ServiceStep
        Return New TalvaTix.ServiceStep(sName, Function()
                                                   rRun.Add(sName)
                                                   Return oResult
                                               End Function)
    End Function

    <Fact>
    Public Sub StepsRunInOrderAndAFailedStepEndsTheService()
        Dim rRun As New List(Of String)
        ' Four steps in a row: one succeeds, two fails with continue, three fails with the detail
        ' "no signal", and four succeeds.
        Dim rSteps As New List(Of TalvaTix.ServiceStep) From {
            RunStep(rRun, "one", New TalvaTix.ServiceStepResult(True)),
            RunStep(rRun, "two", New TalvaTix.ServiceStepResult(TalvaTix.eServiceStepResult.FailWithContinue)),
            RunStep(rRun, "three", New TalvaTix.ServiceStepResult(TalvaTix.eServiceStepResult.Fail, New List(Of String) From {"no signal"})),
            RunStep(rRun, "four", New TalvaTix.ServiceStepResult(True))}
        Dim oView As New TestView()
        Dim oService As New TestService(m_oDevice, oView, m_oClientData, rSteps)

        oView.Start()

        ' FailWithContinue lets three run; Fail stops the run before four.
        Assert.Equal({"one", "two", "three"}, rRun)
        Assert.True(oService.FailureActionsRan)
        Assert.False(oService.serviceSuccess)
        ' One message, carrying the failed step's detail text.
        Assert.Contains("no signal", oView.Messages.Single())
    End Sub

    <Fact>
    Public Sub AStepThatThrowsFailsWithTheExceptionAsItsDetail()
        Dim rRun As New List(Of String)
        Dim rSteps As New List(Of TalvaTix.ServiceStep) From {
            New TalvaTix.ServiceStep("broken", Function() As TalvaTix.ServiceStepResult
                                                   Throw New InvalidOperationException("unit did not answer")
                                               End Function),
            RunStep(rRun, "after", New TalvaTix.ServiceStepResult(True))}
        Dim oView As New TestView()
        Dim oService As New TestService(m_oDevice, oView, m_oClientData, rSteps)

        oView.Start()

        ' The throw ends the service, so the step after it never runs.
        Assert.Empty(rRun)
        ' The exception's message becomes the single message's detail.
        Assert.Contains("unit did not answer", oView.Messages.Single())
    End Sub

    <Fact>
    Public Sub AMonitorVisitFilesItsEventLogUnderTheMonitorService()
        ' A monitor visit on the connected unit must succeed with empty monitor objects.
        Assert.Equal(PlusDeviceHandler.Device.eDeviceReturnValue.Success, m_oDevice.Monitor(New PlusDeviceHandler.Device.cIIDMonitorObjs()))
        ' The device's event log cache must then be filed under the Monitor service.
        Assert.Equal(PlusDomain.EventLogServiceID.Monitor, m_oDevice.m_oEventLogCache.ServiceType)
    End Sub

    ''' <summary>A unit whose stability test is unstable and whose every calibration is aborted; it counts the calibrations.</summary>
    Private Class AbortingFC250
        Inherits PlusDeviceHandler.FC250
        ''' <summary>
        ''' Counts how often Calibrate was called.
        ''' </summary>
        Public Calibrations As Integer
        Public Sub New(oClientData As PlusClientData.IClientData)
            MyBase.New(oClientData)
        End Sub
        ''' <summary>
        ''' Reports UNSTABLE every time, whatever the calibration properties.
        ''' </summary>
        Public Overrides Function StabilityTest(oCal As SerDeviceComm.cCalibrationProperties) As PlusDeviceHandler.Device.eCalibrationResult
            Return PlusDeviceHandler.Device.eCalibrationResult.UNSTABLE
        End Function
        ''' <summary>
        ''' Counts the call and reports Aborted.
        ''' </summary>
        Public Overrides Function Calibrate(oCal As SerDeviceComm.cCalibrationProperties) As PlusDeviceHandler.Device.eCalibrationResult
            Calibrations += 1
            Return PlusDeviceHandler.Device.eCalibrationResult.Aborted
        End Function
    End Class

    ''' <summary>The early recall's stability and calibration steps, run in turn.</summary>
    Private Class RecallCalibration
        Inherits TalvaTix.MMUEarlyRecallReset
        Public Sub New(oDevice As PlusDeviceHandler.FC250, oView As TestView, oClientData As PlusClientData.IClientData)
            MyBase.New(oDevice, oView, oClientData, New PlusDeviceHandler.Device.MMUServiceArgs(), Nothing)
        End Sub
        ''' <summary>
        ''' Runs Stability, ignores its result, and returns Calibration's result.
        ''' </summary>
        Public Function RunStabilityAndCalibration() As TalvaTix.ServiceStepResult
            Stability()
            Return Calibration()
        End Function
    End Class

    <Fact>
    Public Sub AnAbortedEarlyRecallCalibrationIsNotTriedAgain()
        ' Built from the client alone and never connected. The Finally still stops its LLF writer.
        Dim oDevice As New AbortingFC250(m_oClientData)
        Try
            Dim oService As New RecallCalibration(oDevice, New TestView(), m_oClientData)

            ' The aborted calibration fails the step.
            Assert.Equal(TalvaTix.eServiceStepResult.Fail, oService.RunStabilityAndCalibration().Result)
            ' Exactly one calibration: the abort is not retried after the unstable reading.
            Assert.Equal(1, oDevice.Calibrations)
        Finally
            oDevice.StopLLFWriter()
        End Try
    End Sub

    <Fact>
    Public Sub AnMmuFirmwareUpdateThatFailsFailsItsStep()
        ' The local repository names handset firmware 1116, newer than the unit's, whose image is not in the unit's folder.
        Dim oRepository As New UnifiedBusiness.FirmwareRevision.FirmwareRevisionRepository With {.JurisdictionID = 1}
        ' The item's file name is hs_1116.bin, with unit type SL_500_70.
        oRepository.FirmwareRevisionItems.Add(New UnifiedBusiness.FirmwareRevision.FirmwareRevisionItem With {.DeviceDisplayDescription = "1116", .FileName = "hs_1116.bin", .UnitTypeID = PlusDomain.UnitTypeID.SL_500_70})
        ' Written into the current repository root, which this test does not redirect.
        Dim sFile As String = IO.Path.Combine(UnifiedLocalRepository.UnifiedLocalRepositoryManager.UnifiedLocalRepositoryRootFolder, "FirmwareRevisions.json")
        IO.File.WriteAllText(sFile, Newtonsoft.Json.JsonConvert.SerializeObject(oRepository))
        ' A new unique folder that is never created, so the named image cannot be found.
        m_oClientData.SettingsGeneral.FirmwareDirAppData = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' A back end of this test's own, disposed at the end of the Using.
        Using oBackEnd As New ServiceFixture()
            Dim oClientData As PlusClientData.cClientData = oBackEnd.LoggedInClient()
            Dim oService As New TalvaTix.MMUMonitor(m_oDevice, New TestView(), oClientData, New PlusDeviceHandler.Device.MMUServiceArgs(), Nothing)
            ' The step is found by its language text for resource 2943.
            Dim oStep As TalvaTix.ServiceStep = oService.Steps.Single(Function(x) x.Description = oClientData.LangResource.GetTextC(2943))
            ' RunMethod returns the step's function, and the second call runs it.
            Assert.Equal(TalvaTix.eServiceStepResult.Fail, oStep.RunMethod()().Result)
        End Using
        IO.File.Delete(sFile)
    End Sub

    <Fact>
    Public Sub QuickInstallOnAUnitStillHoldingAClientClearsItOnceItsLogIsDownloaded()
        ' A handset still installed on client 5002's vehicle 500201.
        Dim oSim As New DeviceSimulator.Simulator(0, 250779, 1116, False, False, 0.08F, False, 500201)
        oSim.Start()
        Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" & oSim.Port)
        Using oBackEnd As New ServiceFixture()
            Dim oClientData As PlusClientData.cClientData = oBackEnd.LoggedInClient()
            Dim oDevice As PlusDeviceHandler.FC250 = CType(PlusDeviceHandler.cDeviceFactory.GetFC250(oClientData, False), PlusDeviceHandler.FC250)
            Assert.True(oDevice.Connect("", "", False, True, True, False))
            ' A handset-only service on the connected unit's serials, with event log service 1.
            Dim oArgs As New PlusDeviceHandler.Device.QuickServiceArgs With {.HandsetSerial = oDevice.HandsetSerialNumber, .CameraSerial = oDevice.CameraSerialNumber, .IsHandsetOnlyService = True, .EventLogServiceID = 1}
            ' An install quick service using the fixture client's web service.
            Dim oService As New TalvaTix.QSService(oDevice, oClientData, oArgs, PlusDomain.QSServiceID.Install, oClientData.LSWebService, 1, Nothing, True)
            ' The empty-device check must succeed although the unit still holds a client.
            Assert.Equal(TalvaTix.eServiceStepResult.Success, oService.EmptyDeviceCheck().Result)
            ' Reconnects to read the unit again after the check.
            oDevice.Connect("", "", False, True, True, False)
            ' The unit's client is cleared to 0.
            Assert.Equal(0L, oDevice.ClientID)
            ' An install writes the PC's time zone to the unit: its hours, bit 7 set west of UTC (the unit read before held 5).
            Dim iHours As Integer = CInt(TimeZoneInfo.Local.BaseUtcOffset.TotalHours)
            ' For UTC−5, iHours is −5 and the expected value is 5 + &H80 = 133; for UTC+2 it is 2.
            ' CInt rounds a half-hour offset such as 5.5 to the even 6.
            Assert.Equal(Math.Abs(iHours) + If(iHours < 0, &H80, 0), CInt(oDevice.GetHandsetOptions().timeZone))
            oDevice.Disconnect()
            oDevice.StopLLFWriter()
        End Using
        oSim.Stop()
    End Sub

    <Fact>
    Public Sub APumpTestThatFailsLeavesTheIrLedOff()
        ' The serial the older unit answers with, cleared in the Finally.
        Environment.SetEnvironmentVariable("SERIAL_DEVICE_SERIAL", "FC100124")
        Try
            Dim oInterlock As New TalvaTix.cLSAXR(m_oClientData)
            ' Connects the interlock on COM1 with that serial and the temporary folder.
            Assert.True(oInterlock.Connect("COM1", "FC100124", IO.Path.GetTempPath()))
            ' The older unit's receiver reads 1 with the pump on, below the flow the test needs.
            Assert.False(oInterlock.PumpTest())
            ' A separate control line, opened on the same port, reads the LED state.
            Dim oLine As New SerDeviceComm.cDevice_Control()
            Assert.True(oLine.Open(New SerDeviceComm.cFtdiSerialPort("COM1")))
            ' The failed pump test must have left the IR LED off.
            Assert.False(oLine.IrLed)
        Finally
            Environment.SetEnvironmentVariable("SERIAL_DEVICE_SERIAL", Nothing)
        End Try
    End Sub

End Class
