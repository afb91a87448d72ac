''' <summary>
''' The MMU Service window. Connect finds the MMU on the USB link and asks the back end whether it
''' is installed; the buttons then offer the services for that state. A service picks and
''' confirms the client and vehicle, makes an appointment for today, runs in fHMU_Service, and
''' after a successful run the MMU invoice opens.
''' </summary>
Public Class fHMU_ConnectPrompt

    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private ReadOnly m_oWebService As PlusClientData.GalvoNia.ILSWebService
    Private m_oDevice As PlusDeviceHandler.FC250
    ''' <summary>
    ''' The unit's open install; Nothing while the MMU is not installed.
    ''' </summary>
    Private m_oInstall As PlusDataTransfer.cInstallDR

    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As PlusClientData.IClientData, ByVal oWebService As PlusClientData.GalvoNia.ILSWebService)
        InitializeComponent()
        m_fMainForm = fMainForm
        m_oClientData = oClientData
        m_oWebService = oWebService
        MdiParent = fMainForm
    End Sub

    ''' <summary>
    ''' Connects the MMU and enables the services its install state allows. False, with the unit
    ''' disconnected, when the back end cannot be reached or no MMU answers.
    ''' </summary>
    Public Function Connect() As Boolean
        If Not m_oClientData.IsOnline() Then
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.MsgOnlineRequired))
            Return False
        End If
        m_oDevice = DirectCast(PlusDeviceHandler.cDeviceFactory.GetFC250(m_oClientData, False), PlusDeviceHandler.FC250)
        m_oDevice.SetFirmwareRepository(m_oClientData.LoginDR.FWRepo)
        m_oDevice.ParentForm = Me
        If Not m_oDevice.Connect("", "", False, True, True, False) OrElse Not m_oDevice.IsHmu() Then
            m_oDevice.Disconnect()
            MsgBox("No MMU answers. Connect the MMU and try again.", MsgBoxStyle.Exclamation)
            Return False
        End If

        Dim sSerial As String = UnitSerial()
        Dim oStatus As PlusDataTransfer.ClientMMUInstallDR = m_oClientData.LSWebService.GetMMUInstallStatus(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID(), sSerial, m_oDevice.MMUBaseSerialNumber, m_oDevice.PAMSerialNumber)
        m_oInstall = Nothing
        If oStatus IsNot Nothing AndAlso oStatus.InstallStatus = PlusDomain.InstallStatusID.Installed Then
            For Each sUnit As String In {sSerial, m_oDevice.MMUBaseSerialNumber}
                If m_oInstall Is Nothing Then m_oInstall = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.cInstallDR))(m_oClientData.LSWebService.QS_CheckInstallStatus(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID(), sUnit, m_oClientData.LoginDR.WebUserID)).FirstOrDefault()
            Next
        End If

        lblDevice.Text = "Handset " & m_oDevice.HandsetSerialNumber & "   Base " & m_oDevice.MMUBaseSerialNumber & If(m_oDevice.SamplerBoardConnected, "   Sampler " & m_oDevice.PAMV3SamplerBoardSerialNumber, "")
        lblStatus.Text = If(m_oInstall Is Nothing, "Not installed", "Installed in vehicle " & m_oInstall.VehicleID)
        butInstall.Enabled = m_oInstall Is Nothing
        butMonitor.Enabled = m_oInstall IsNot Nothing
        butDeinstall.Enabled = m_oInstall IsNot Nothing
        butInterlockExchange.Enabled = m_oInstall IsNot Nothing
        butEarlyRecallReset.Enabled = m_oInstall IsNot Nothing
        Return True
    End Function

    ''' <summary>
    ''' The serial the back end knows the unit by: the sampler board's where there is one, else the
    ''' handset's.
    ''' </summary>
    Private Function UnitSerial() As String
        Return If(m_oDevice.SamplerBoardConnected, m_oDevice.PAMV3SamplerBoardSerialNumber, m_oDevice.HandsetSerialNumber)
    End Function

    Private Sub butInstall_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butInstall.Click
        RunService(PlusDomain.ServiceID.PAM_Install)
    End Sub

    Private Sub butMonitor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butMonitor.Click
        RunService(PlusDomain.ServiceID.PAM_MonthlyMonitor)
    End Sub

    Private Sub butDeinstall_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butDeinstall.Click
        RunService(PlusDomain.ServiceID.PAM_Deinstall)
    End Sub

    Private Sub butInterlockExchange_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butInterlockExchange.Click
        RunService(PlusDomain.ServiceID.PAM_InterlockExchange)
    End Sub

    Private Sub butEarlyRecallReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butEarlyRecallReset.Click
        RunService(PlusDomain.ServiceID.PAM_EarlyRecallReset)
    End Sub

    Private Sub butClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butClose.Click
        Me.Close()
    End Sub

    Private Sub fHMU_ConnectPrompt_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If m_oDevice IsNot Nothing Then m_oDevice.Disconnect()
    End Sub

    ''' <summary>
    ''' Runs one MMU service; the service disconnects the unit when it ends, so this window closes.
    ''' </summary>
    Private Sub RunService(ByVal iServiceID As PlusDomain.ServiceID)
        Try
            Dim oArgs As PlusDeviceHandler.Device.MMUServiceArgs = GetServiceArgs(iServiceID)
            If oArgs Is Nothing Then Return

            Dim oView As New fHMU_Service()
            Dim oService As MMUService
            Select Case iServiceID
                Case PlusDomain.ServiceID.PAM_Install
                    oService = New MMUInstall(m_oDevice, oView, m_oClientData, oArgs, m_oWebService)
                Case PlusDomain.ServiceID.PAM_MonthlyMonitor
                    oService = New MMUMonitor(m_oDevice, oView, m_oClientData, oArgs, m_oWebService)
                Case PlusDomain.ServiceID.PAM_Deinstall
                    oService = New MMUDeinstall(m_oDevice, oView, m_oClientData, oArgs, m_oWebService)
                Case PlusDomain.ServiceID.PAM_InterlockExchange
                    oService = New MMUInterlockExchange(m_oDevice, oView, m_oClientData, oArgs, m_oWebService)
                Case Else
                    oService = New MMUEarlyRecallReset(m_oDevice, oView, m_oClientData, oArgs, m_oWebService)
            End Select
            oService.ParentForm = oView
            m_oDevice.ParentForm = oView
            ' The view raises ServiceStarted when shown, the service runs, and the view closes.
            oView.ShowDialog(Me)

            If oService.serviceSuccess Then
                Dim oInvoice As New fHmuInvoice(m_fMainForm, m_oClientData, CType(oArgs.ServiceID, PlusDomain.ServiceID), oArgs)
                oInvoice.ShowDialog(Me)
            End If
            Me.Close()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' The client, vehicle, appointment and unit the service runs with. An install (or an install
    ''' recorded without a vehicle) lets the technician pick the client; the other services use the
    ''' install's vehicle. Nothing when the technician does not confirm the vehicle.
    ''' </summary>
    Private Function GetServiceArgs(ByVal iServiceID As PlusDomain.ServiceID) As PlusDeviceHandler.Device.MMUServiceArgs
        Dim lClientID As Long
        Dim lVehicleID As Long = -1
        ' An MMU install is recorded without a vehicle (MMUService.SendInstallChange): the technician picks its client.
        If m_oInstall Is Nothing OrElse m_oInstall.VehicleID <= 0 Then
            Dim oSelect As New fClientSelection(m_fMainForm, m_oClientData, 0, PlusDomain.ClientSelectionType.MMU, m_oWebService)
            oSelect.ShowDialog(Me)
            If oSelect.DialogResult <> DialogResult.OK OrElse oSelect.ClientID <= 0 Then Return Nothing
            lClientID = oSelect.ClientID
            ' The selection turns an install for a client who has an MMU already into a package.
            If m_oInstall Is Nothing AndAlso oSelect.ServiceID = PlusDomain.ServiceID.PackageMMU Then iServiceID = PlusDomain.ServiceID.PackageMMU
        Else
            lVehicleID = m_oInstall.VehicleID
            lClientID = m_oClientData.GetVehicleSnapshotBySerial(m_oInstall.Serial, m_oClientData.GetLocationIDCur()).ClientID
        End If

        Dim oVerify As New fClientVehicleVerify(m_fMainForm, m_oClientData, UnitSerial(), lClientID, lVehicleID, PlusDomain.ClientSelectionType.MMU)
        oVerify.ShowDialog(Me)
        If Not oVerify.Correct OrElse (m_oInstall IsNot Nothing AndAlso m_oInstall.VehicleID > 0 AndAlso oVerify.VehicleID <> m_oInstall.VehicleID) Then Return Nothing

        Dim iLocationID As PlusDomain.LocationID = m_oClientData.GetLocationIDCur()
        Dim oSnapshot As PlusDataTransfer.cOfflineSnapshotDR = m_oClientData.GetDataLocation(iLocationID).GetSnapshotsForClient(oVerify.ClientID).FirstOrDefault(Function(x) x.VehicleID = oVerify.VehicleID)
        Dim oArgs As New PlusDeviceHandler.Device.MMUServiceArgs
        With oArgs
            .ServiceID = iServiceID
            .ClientID = oVerify.ClientID
            .VehicleID = oVerify.VehicleID
            .ClientFirstName = oVerify.FirstName
            .ClientMiddleName = oVerify.MiddleName
            .ClientLastName = oVerify.LastName
            .JurisdictionID = m_oClientData.GetJurisdictionID()
            .LocationID = iLocationID
            .WebUserID = m_oClientData.LoginDR.WebUserID
            .MMU_BaseSerial = m_oDevice.MMUBaseSerialNumber
            .MMU_HandsetSerial = m_oDevice.HandsetSerialNumber
            .PAMV3_SamplerBoardSerial = m_oDevice.PAMV3SamplerBoardSerialNumber
            If oSnapshot IsNot Nothing Then
                .FeeGroupID = oSnapshot.FeeGroupID
                .ClientAccountBalance = oSnapshot.PrevBal
                .ClientHasActiveCard = oSnapshot.ClientHasActiveCard
                .MMU_LossProtection = oSnapshot.ProtPlan
                .MMU_MonitorInterval = oSnapshot.MonIntvl
                .MMU_MonitorIntervalUnit = oSnapshot.MonIntvlUnit
                .MMU_PaidToDate = oSnapshot.PaidToDT
            End If
            ' Without the client's own interval, the location's MMU default (in days) applies.
            If .MMU_MonitorInterval <= 0 Then
                .MMU_MonitorInterval = m_oClientData.LSWebService.GetPAMLocationDefaultMonitoringDays(m_oClientData.DataWebSession, iLocationID, .JurisdictionID, .WebUserID)
                .MMU_MonitorIntervalUnit = "D"
            End If
            .MMU_NextServiceDate = Date.Today.AddDays(.MMU_MonitorInterval)
            .CalibrationRequired = True
            Dim oClientOption = m_oClientData.GetClientOptionLocal(.ClientID, iLocationID)
            If oClientOption IsNot Nothing Then .ProgramTestTimes = oClientOption.ProgramTestTimes
            .CalibrationInfo = GetCalibrationSettings(m_oClientData.GetLocationDR(iLocationID))
            .ServiceProviderInfo = GetServiceProvider(m_oClientData.GetLocationDR(iLocationID))
            .AppointmentID = m_oClientData.LSWebService.QS_CreateInstantAppointment(m_oClientData.DataWebSession, .JurisdictionID, .VehicleID, Date.Now, .ServiceID, iLocationID, .WebUserID)
        End With
        Return oArgs
    End Function

    ''' <summary>
    ''' The calibration settings of the location, as Quick Service sets them.
    ''' </summary>
    Private Function GetCalibrationSettings(ByVal oLocation As PlusDataTransfer.cLocationDR) As SerDeviceComm.cCalibrationProperties
        Dim oCalProps As New SerDeviceComm.cCalibrationProperties
        If oLocation Is Nothing Then oLocation = New PlusDataTransfer.cLocationDR
        With oCalProps
            .Solution = m_oClientData.SettingsGeneral.SolutionValue / 1000
            .Tolerance = If(oLocation.CalTolerance.GetValueOrDefault() = 0, 0.005D, oLocation.CalTolerance.Value)
            .DryGasBlowTime = oLocation.DryGasBlowTime
            .DryGasPurgeTime = oLocation.DryGasPurgeTime
            .AdjustedSolution = PlusDeviceHandler.Device.getAltitudeAdjustedSolutionValue(oLocation.Elevation, .Solution)
            .DryGasEnable = oLocation.DryGas
            .Altitude = oLocation.Elevation
            .MinRise = 25
            .MaxRise = 170
            .MinBaseline = 5
            .MaxBaseline = 75
            .MinTemperature = 20
            .MaxTemperature = 50
            .TestInterval = 45
            .VerboseCalibrationInfo = False
            .DualStability = oLocation.DualStability
        End With
        Return oCalProps
    End Function

    ''' <summary>
    ''' The service provider block the unit shows: the brand and the location's address and phone.
    ''' </summary>
    Private Function GetServiceProvider(ByVal oLocation As PlusDataTransfer.cLocationDR) As L250_DLL.Protocol.ServiceProvider
        Dim oProvider As New L250_DLL.Protocol.ServiceProvider
        oProvider.name = m_oDevice.SetBrandName(m_oClientData.LoginDR.BrandId)
        If oLocation IsNot Nothing Then
            oProvider.contact1 = oLocation.Address1
            oProvider.contact2 = oLocation.Address2
            oProvider.contact3 = oLocation.City & ", " & oLocation.State & " " & oLocation.Zip
            oProvider.phoneNumber = oLocation.Phone2
        End If
        Return oProvider
    End Function

End Class
