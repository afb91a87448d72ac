' Runs the Quick Service deinstall and interlock exchange flows on the service-selection form, and
' enables that form's buttons once a device is connected. Each button handler follows the same
' path: check that the client is online, record the tampering answers, upload a log entry and
' settle the appointment and vehicle. It then loads the region rules and the client's unified
' option file, creates the invoice, and hands a new QSService to an fQS_Service child form before
' this form closes. The handlers share m_oServiceItems, m_oDevice and m_oQSWSResponse;
' EnableButtons must fill m_oQSWSResponse before the deinstall handler reads its Installs. The
' handlers set bDisconnected whenever a WSRetry call fails.
Imports System.IO
Imports PlusClientData.WSUtils
Imports PlusDeviceHandler.IDevice
Imports PlusDeviceHandler.Device

Imports PlusDataTransfer
Imports PlusCommon
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports PlusClientData
Imports PlusDeviceHandler
Imports PlusDomain
Imports PlusBusi
Imports PlusBusi.cQuickService
Imports PlusClientData.Utility
Imports PlusResource
Imports Newtonsoft.Json
Imports ComponentGo

Partial Public Class fQS_ServiceSelect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Settles the deinstall in this order: an appointment within 15 minutes of now, then
    ''' technician vehicle verification, then an instant deinstall if the location allows one. It
    ''' then runs the eligibility checks and offers client options, which can turn the service into
    ''' a Final Download. Every early Exit Sub leaves the form open, except the one for missing
    ''' unified options.
    ''' </summary>
    Private Sub btnDeinstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeinstall.Click

        'Cannot find/initiate deinstall if NOT online and vehicle is NOT connected.
        If Not m_oClientData.OnlineCheck Then
            System.Windows.Forms.MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.NotAvailableOffline))
            If m_oDevice IsNot Nothing Then
                m_oDevice.Disconnect()
            End If
            Exit Sub
        ElseIf Not m_oDevice.CameraConnected AndAlso Not m_oDevice.RelayConnected Then
            System.Windows.Forms.MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.CameraMustBeConnected))
            If m_oDevice IsNot Nothing Then
                m_oDevice.Disconnect()
            End If
            Exit Sub
        End If

        ' Runs before any log or service object is built, so m_oTamperingInformation matches the
        ' Yes/No option when it is later passed to QSService.
        SetTamperingInformation()

        Dim ol As New QuickServiceLogItem
        ol.AppointmentID = m_oServiceItems.AppointmentID
        ol.ClientID = m_oDevice.ClientID
        ol.QSServiceStepID = Nothing
        ol.QSServiceStepResultDetails = "Quick Service Deinstall selected. Relay serial:" & m_oDevice.RelaySerialNumber & " CameraSerial:" & m_oDevice.CameraSerialNumber
        ol.QSServiceStepResultID = Nothing
        ol.Serial = m_oDevice.HandsetSerialNumber
        UploadQSLog(ol)

        Dim dtAppointments As List(Of cAppointmentDR) = Nothing
        ' The appointment list is needed for both the time-window match and the vehicle-verified
        ' lookup; if WSRetry reports failure the form is marked disconnected and nothing further
        ' happens.
        If Not WSRetry(Sub() dtAppointments = m_oClientData.GetClientAppointmentListForLastYear(m_oDevice.ClientID, LocationsShared.eLocationID.Test_Center), 3, 3000) Then
            bDisconnected = True
            Exit Sub
        End If
        Dim i = (From x In m_oQSWSResponse.Installs Where x.Serial = m_oDevice.HandsetSerialNumber And IsNothing(x.RemDate)).ToList

        ' These are set before any appointment choice, so every later path starts as a Deinstall
        ' with calibration off, unless the client-options step below switches it to Final.
        m_oServiceItems.ServiceID = ServiceID.Deinstall
        m_oServiceItems.EventLogServiceID = CInt(PlusDomain.EventLogServiceID.Deinstall)
        m_oServiceItems.ForceCalibration = False

        ' Only assigned deinstall appointments whose start is strictly within 15 minutes either
        ' side of now are kept. Example: at 10:00 a 9:50 or 10:14 start matches; 9:45 and 10:20 do
        ' not.
        Dim dtPossibleAuthorizedAppts = (From x In dtAppointments Where x.AppointmentStatusID = AppointmentStatusID.Assigned And
                                             x.BeginDT > Date.Now.AddMinutes(-15) And x.BeginDT < Date.Now.AddMinutes(15) _
                                             And x.ServiceID = ServiceID.Deinstall).ToList

        ' The install still active for this handset (no removal date) with the latest install date
        ' is taken as the vehicle the device is in.
        Dim oInst = (From x In m_oQSWSResponse.Installs Where x.Serial = m_oDevice.HandsetSerialNumber And x.RemDate Is Nothing).OrderByDescending(Function(x) x.InstDate).FirstOrDefault

        ' The appointment is used only when exactly one match exists, the user answers Yes, and
        ' its vehicle equals the installed vehicle; with two or more matches the user is not
        ' asked.
        If (dtPossibleAuthorizedAppts.Count = 1) Then
            If (System.Windows.Forms.DialogResult.Yes = System.Windows.Forms.MessageBox.Show(
                m_oClientData.LangResource.GetTextC(ResTextClient.fQS_ServiceSelect_AppointmentFoundClientOnly) _
                 & dtPossibleAuthorizedAppts.First.ClientFullName & m_oClientData.LangResource.GetTextC(ResTextClient.fQS_ServiceSelect_AppointmentFoundClientAndTime) _
                 & dtPossibleAuthorizedAppts.First.BeginDT & m_oClientData.LangResource.GetTextC(ResTextClient.fQS_ServiceSelect_AppointmentFoundContinue),
                m_oClientData.LangResource.GetTextC(ResTextClient.fQS_ServiceSelect_AppointmentFoundTitle),
                System.Windows.Forms.MessageBoxButtons.YesNo)) Then

                If (oInst.VehicleID = dtPossibleAuthorizedAppts.First.VehicleID) Then
                    m_oServiceItems.AppointmentID = dtPossibleAuthorizedAppts.First.AppointmentID
                    m_oServiceItems.VehicleID = dtPossibleAuthorizedAppts.First.VehicleID
                    m_oServiceItems.Clientid = dtPossibleAuthorizedAppts.First.ClientID
                End If
            End If
        End If

        ' AppointmentID is still zero or negative when no single match existed, the user said No,
        ' or the vehicles differed.
        If m_oServiceItems.AppointmentID <= 0 Then 'Found an appointment and don't have one, verify client/vehicle
            ' The dialog is given the installed vehicle ID both as is and divided by
            ' VehicleDO.k_ClientVehicleMagic, and its VehicleID is later compared against that
            ' same installed vehicle.
            Dim oVehicleVerify As New fClientVehicleVerify(m_fMain, m_oClientData, m_oServiceItems.HandsetSerial, oInst.VehicleID / VehicleDO.k_ClientVehicleMagic, oInst.VehicleID, ClientSelectionType.Unknown)
            oVehicleVerify.BringToFront()
            oVehicleVerify.Focus()
            oVehicleVerify.ShowDialog()

            ' Verification counts only if the technician confirms and picks the same vehicle the
            ' device is installed in; any other vehicle goes to the recommendation branch below.
            If (oVehicleVerify.Correct And oVehicleVerify.VehicleID = oInst.VehicleID) Then
                Dim oOLI = New QuickServiceLogItem
                oOLI.AppointmentID = 0
                oOLI.ClientID = m_oDevice.ClientID
                oOLI.QSServiceStepID = Nothing
                oOLI.QSServiceStepResultDetails = "Technician verified vehicle " & oInst.VehicleID & " as having device " & m_oDevice.HandsetSerialNumber
                oOLI.QSServiceStepResultID = Nothing
                oOLI.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oOLI)

                ' Takes the first appointment of the past year for the verified vehicle, without
                ' filtering by status, service or time.
                Dim oAppt As PlusDataTransfer.cAppointmentDR = dtAppointments.Where(Function(oAppts) oAppts.VehicleID = oVehicleVerify.VehicleID).FirstOrDefault()
                If oAppt IsNot Nothing AndAlso System.Windows.Forms.DialogResult.Yes = MessageBox.Show("Client " & oAppt.ClientFullName & " has a deinstall appointment for " & oAppt.BeginDT &
                                 vbCr & " Is this the appointment you'd like to service?", "Found possible appointment", MessageBoxButtons.YesNo) Then
                    m_oServiceItems.AppointmentID = oAppt.AppointmentID
                    m_oServiceItems.VehicleID = oAppt.VehicleID
                    m_oServiceItems.Clientid = oAppt.ClientID

                    Dim oLogItem = New QuickServiceLogItem
                    oLogItem.AppointmentID = m_oServiceItems.AppointmentID
                    oLogItem.ClientID = m_oDevice.ClientID
                    oLogItem.QSServiceStepID = Nothing
                    oLogItem.QSServiceStepResultDetails = "Technician verified deinstall appointment " & m_oServiceItems.AppointmentID & " For vehicle" & m_oServiceItems.VehicleID
                    oLogItem.QSServiceStepResultID = Nothing
                    oLogItem.Serial = m_oDevice.HandsetSerialNumber
                    UploadQSLog(oLogItem)
                End If

                ' Still no appointment, so an instant deinstall is allowed only when the location
                ' permits it for this jurisdiction.
                If m_oServiceItems.AppointmentID <= 0 Then
                    If Not m_oClientData.LSWebService.LocationGetAllowInstantDeinstall(m_oServiceItems.LocationID, m_oClientData.GetJurisdictionID) Then
                        System.Windows.Forms.MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.DeinstallationNotAllowedAtThisLocation))
                        Exit Sub
                    Else
                        ' After creating the appointment the list is reloaded so that the vehicle
                        ' and client IDs come from the stored appointment rather than from the
                        ' dialog. If the new ID is not in the list, those fields keep their prior
                        ' values.
                        m_oServiceItems.AppointmentID = CreateAppointment(oVehicleVerify.VehicleID, ServiceID.Deinstall)

                        Dim dtNewAppts As New List(Of cAppointmentDR)
                        WSRetry(Sub() dtNewAppts = m_oClientData.GetClientAppointmentListForLastYear(m_oDevice.ClientID, LocationsShared.eLocationID.Test_Center), 3, 3000)

                        Dim existingAppointment = (From oAppts In dtNewAppts Where oAppts.AppointmentID = m_oServiceItems.AppointmentID).FirstOrDefault

                        If (existingAppointment IsNot Nothing) Then
                            m_oServiceItems.VehicleID = existingAppointment.VehicleID
                            m_oServiceItems.Clientid = existingAppointment.ClientID
                        End If

                        ' A non-positive ID from CreateAppointment ends the deinstall here.
                        If (m_oServiceItems.AppointmentID <= 0) Then
                            Exit Sub
                        End If
                    End If
                End If
            Else
                ' The technician picked a vehicle other than the one holding the device; the
                ' mismatch is logged and shown, and the deinstall stops.
                Dim oLogItem = New QuickServiceLogItem
                oLogItem.AppointmentID = 0
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "Deinstall service - Device installed to " & oInst.VehicleID & " but tech selected vehicle " & oVehicleVerify.VehicleID & ".  Recommending a deinstall."
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oLogItem)

                System.Windows.Forms.MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.RecommendVehicleForDeinstall1) _
                                                     & oInst.VehicleID & m_oClientData.LangResource.GetTextC(ResTextClient.RecommendVehicleForDeinstall2))

                Exit Sub
            End If
        End If

        ' The snapshot for this handset and location supplies the identity fields for both
        ' eligibility checks; without it neither check can run.
        Dim oVehicleSnapshot As cOfflineSnapshotDR
        oVehicleSnapshot = m_oClientData.GetVehicleSnapshotBySerial(m_oServiceItems.HandsetSerial, m_iLocationID)

        If oVehicleSnapshot Is Nothing Then
            MessageBox.Show("Unable to validate deinstall eligibility. Vehicle snapshot not found.")
            Exit Sub
        End If

        Dim oServiceCheckFields = New cServiceCheck.cServiceCheckFields
        ' Only DeinstallAuthorized is read from the server's service-check result; every other
        ' field of oServiceCheckFields comes from the snapshot and the app configuration.
        Dim oAuthorization = PlusBusiCommon.cObject.FromSerial(Of cServiceCheck.cServiceCheckFields)(m_oClientData.LSWebService.ClientServiceCheck(m_oClientData.DataWebSession, m_oServiceItems.VehicleID, m_oClientData.GetJurisdictionID))

        oServiceCheckFields.BrandID = BrandID.Breathalyzer
        oServiceCheckFields.ConvictionStateID = oVehicleSnapshot.ConvictionStateID
        oServiceCheckFields.DLNum = oVehicleSnapshot.DLNum
        oServiceCheckFields.DOB = oVehicleSnapshot.DOB
        oServiceCheckFields.FirstName = oVehicleSnapshot.FirstName
        oServiceCheckFields.LastName = oVehicleSnapshot.LastName
        oServiceCheckFields.VIN = oVehicleSnapshot.VIN
        oServiceCheckFields.programTypeID = oVehicleSnapshot.ProgramTypeID
        oServiceCheckFields.ConfigMode = m_oClientData.m_oAppConfig.GetConfigMode()
        oServiceCheckFields.DeinstallAuthorized = oAuthorization.DeinstallAuthorized
        ' HMU devices skip PreDeInstallCheck entirely and go straight to EligibleForDeinstall.
        If Not m_oDevice.IsHmu Then
            Dim oReturn = cPlusBusiBase.Create(Of cServiceCheck)(m_oClientData.GetJurInfo(), Nothing).PreDeInstallCheck(oServiceCheckFields, "PlusClient", m_oClientData.LoginDR.WebUserID)
            If Not oReturn.Result Then
                ' Button2 makes No the default, so pressing Enter abandons the deinstall; choosing
                ' Yes overrides the failed check and continues.
                Dim Result = System.Windows.Forms.MessageBox.Show(
                            "Client ineligible for deinstall. Please contact Contoso for appointment creation." & vbCrLf & vbCrLf & "Continue anyway?",
                            "Deinstall Authorization",
                            MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                m_oClientData.WriteLLF("DBG - Client is not authorized for deinstall. - " & oReturn.Message)
                If Result = System.Windows.Forms.DialogResult.No Then
                    Exit Sub
                Else
                    m_oClientData.WriteLLF("DBG - Client is not authorized for deinstall - continuing with service")
                End If
            Else
                m_oClientData.WriteLLF("DBG - Client is authorized to deinstall. - " & oReturn.Message)
            End If
        End If

        ' This check has no override: a failure shows the message on the device and stops, even if
        ' the user chose to continue past PreDeInstallCheck.
        If Not EligibleForDeinstall(oVehicleSnapshot.ProgEndDate, oVehicleSnapshot.DLNum, oVehicleSnapshot.ConvictionStateID) Then
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.NotEligibleForDeinstall), False)
            Exit Sub
        End If

        m_fMain.ShowSystemMessages(m_oServiceItems.Clientid, SystemMessageTypeID.User, m_fMain, m_oServiceItems.Locationid, True)
        m_fMain.ShowSystemMessages(m_oServiceItems.VehicleID, SystemMessageTypeID.Vehicle, m_fMain, m_oServiceItems.Locationid, True)

        '' 9/28/2004:  Always view the eventlog regardless of online status. 
        ''             Always display the eventlog by default on deinstall, don't set other windows to maximized.
        '' 8/2/2004:  Without eventlog possible camera info from web, deinstall service cannot progress.
        ViewEventlog(False, True, True, True)

        ' Region rules are fetched only when the device has none cached, so GetRule below has
        ' rules to read.
        If m_oDevice.RegionRules.Count = 0 Then
            If Not WSRetry(Sub() m_oDevice.GetRuleFileForCurrentRegion(), 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If

        Dim rule As PlusDataTransfer.RegionRuleDetailDR
        rule = m_oDevice.GetRule(PlusDomain.eRegionRuleID.SvcClientOptions)
        ' A missing SvcClientOptions rule counts as False, so no client-options prompt appears.
        Dim bSvcOptions As Boolean = False
        If rule IsNot Nothing Then
            bSvcOptions = rule.Value
        End If

        If bSvcOptions Then
            If System.Windows.Forms.MessageBox.Show(
                Me, m_oClientData.LangResource.GetTextC(ResTextClient.ProcessClientOptions),
                m_oClientData.LangResource.GetTextC(ResTextClient.SupportClientOptions),
                    MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                Dim bCanSvcOptions As Boolean = False
                ' Only Colorado_DRIVES convictions need the extra confirmation; for other regions
                ' bCanSvcOptions stays False but is not needed.
                If m_oServiceItems.StateOfConvictionID = PlusDomain.RegionID.Colorado_DRIVES Then
                    bCanSvcOptions = System.Windows.Forms.MessageBox.Show(
                        m_oClientData.LangResource.GetTextC(ResTextClient.ClientOptionServiceModification),
                        m_oClientData.LangResource.GetTextC(ResTextClient.ColoradoModificationBeforeChanges),
                        MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes
                End If

                ' True for any other region, or for Colorado_DRIVES when the technician answered
                ' Yes. Example: Colorado with No goes to the Else branch and adds a client
                ' comment.
                If (m_oServiceItems.StateOfConvictionID = PlusDomain.RegionID.Colorado_DRIVES AndAlso bCanSvcOptions) OrElse
                            m_oServiceItems.StateOfConvictionID <> PlusDomain.RegionID.Colorado_DRIVES Then
                    m_oServiceItems.IsVehicleSwap = False
                    ' Changes the invoice's service to Final Download and the event log service
                    ' ID, while QSService below is still built with QSServiceID.Deinstall.
                    m_oServiceItems.ServiceID = ServiceID.Final
                    m_oServiceItems.EventLogServiceID = CInt(PlusDomain.EventLogServiceID.FinalDownload)
                    Dim ol2 As New QuickServiceLogItem
                    ol2.AppointmentID = m_oServiceItems.AppointmentID
                    ol2.ClientID = m_oServiceItems.Clientid
                    ol2.QSServiceStepID = Nothing
                    ol2.QSServiceStepResultDetails = "Final Download appointment selected. Modifying the EventlogServiceID to Final Download."
                    ol2.QSServiceStepResultID = Nothing
                    ol2.Serial = m_oDevice.HandsetSerialNumber
                    UploadQSLog(ol2)
                Else
                    System.Windows.Forms.MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.CannotProcessClientOptions))
                    m_oClientData.LSWebService.AddClientComment(
                        m_oClientData.DataWebSession, m_oServiceItems.Clientid, m_oClientData.GetJurisdictionID(),
                        m_oClientData.LoginDR.WebUserID, m_oClientData.LoginDR.FullName _
                                                            & m_oClientData.LangResource.GetTextC(ResTextClient.DateStampForClientOptionComment) & Date.Now.ToShortDateString() _
                                                            & m_oClientData.LangResource.GetTextC(ResTextClient.DateStampForClientOptionCommentEnd))
                End If
            End If
        End If

        Dim strNodeSerial As String = ""
        ' An empty string from GetCustomerUnifiedOptionFile means the client has no unified
        ' options; a failed call instead marks the form disconnected.
        If Not WSRetry(Sub() strNodeSerial = GetCustomerUnifiedOptionFile(m_oServiceItems.Clientid), 3, 3000) Then
            bDisconnected = True
            Exit Sub
        End If

        If strNodeSerial = "" Then
            Dim olItem As New QuickServiceLogItem
            olItem.AppointmentID = m_oServiceItems.AppointmentID
            olItem.ClientID = m_oDevice.ClientID
            olItem.QSServiceStepID = Nothing
            olItem.QSServiceStepResultDetails = "Client had no unified options available for install."
            olItem.QSServiceStepResultID = Nothing
            olItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(olItem)

            System.Windows.Forms.MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.NoClientUnifiedOptionsAvailableForDeinstall))
            Close()
            Exit Sub
        Else
            ' The options come from a separate QS_GetUnifiedOptionFileForClient call and are
            ' parsed from JSON into a string-keyed sorted dictionary.
            m_oServiceItems.Options = JsonConvert.DeserializeObject(Of Collections.Generic.SortedDictionary(Of String, Object))(
                    m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.Clientid, m_oServiceItems.JurisdictionID))
        End If
        ' Uses m_oServiceItems.ServiceID, which is Deinstall or, after the client-options step,
        ' Final.
        CreateInvoice(m_oServiceItems.ServiceID)

        ' The invoice is still created when this flag stops the service from starting.
        If m_bCloseWithoutStartingService Then
            Me.Hide()
            Me.Close()
            Exit Sub
        End If

        Dim testList As New List(Of Integer)
        testList.Add(ServiceID.Deinstall)

        m_oClientData.WriteLLF("DBG - AppointmentID: " & m_oServiceItems.AppointmentID.ToString)
        Dim sm As New QSService(m_oDevice, m_oClientData, m_oServiceItems, QSServiceID.Deinstall, m_oWebService, m_iJurisdictionID, m_oTamperingInformation, m_oServiceItems.IsHandsetOnlyService, False)
        Dim sr As New fQS_Service(m_oClientData, m_oWebService, m_oDevice, sm, My.Forms.fMain, QSInvoiceItems)

        ' When the new service form reports ExitService, no child window opens; the session is
        ' marked disconnected and the log writer stops.
        If sr.ExitService = False Then
            sr.MdiParent = m_fMain
            ' Handle_CloseServiceForm is wired before Show so the child form can report its
            ' closing back to this form's code.
            AddHandler sr.CloseServiceForm, AddressOf Handle_CloseServiceForm
            sr.Show()
        Else
            bDisconnected = True
            StopLLFWriter()
        End If

        ' This form closes in every case once the service form has been created.
        Me.Hide()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs the same tail as the deinstall (event log, region rules, options, invoice, service
    ''' form), but the appointment step is FindAndValidateAppointmentForInterlockExchange. There is
    ''' no connected-camera-or-relay requirement, and going offline also marks the form
    ''' disconnected.
    ''' </summary>
    Private Sub btnInterlockExchange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInterlockExchange.Click
        If Not m_oClientData.OnlineCheck() Then
            System.Windows.Forms.MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.NotAvailableOffline))
            If m_oDevice IsNot Nothing Then
                m_oDevice.Disconnect()
            End If
            bDisconnected = True
            Exit Sub
        End If

        SetTamperingInformation()

        Dim ol As New QuickServiceLogItem
        ol.AppointmentID = m_oServiceItems.AppointmentID
        ol.ClientID = m_oDevice.ClientID
        ol.QSServiceStepID = Nothing
        ol.QSServiceStepResultDetails = "Quick Service Interlock Exchange selected. Relay serial:" & m_oDevice.RelaySerialNumber & " CameraSerial:" & m_oDevice.CameraSerialNumber
        ol.QSServiceStepResultID = Nothing
        ol.Serial = m_oDevice.HandsetSerialNumber
        UploadQSLog(ol)

        ' A False result ends the exchange with the form still open.
        If Not FindAndValidateAppointmentForInterlockExchange() Then
            Exit Sub
        End If

        ' The recall lookup runs only when online and no camera is connected; a positive result
        ' disconnects the device and closes the form.
        If m_oClientData.IsOnline AndAlso Not m_oDevice.CameraConnected AndAlso
                m_oClientData.LSWebService.CheckInstalledCameraForRecall(m_oClientData.DataWebSession, m_oServiceItems.VehicleID) Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.InstalledCameraRecall))

            m_oDevice.Disconnect()
            bDisconnected = True
            Me.Close()
            Exit Sub
        End If

        m_fMain.ShowSystemMessages(m_oServiceItems.Clientid, SystemMessageTypeID.User, m_fMain, m_oServiceItems.Locationid, True)
        m_fMain.ShowSystemMessages(m_oServiceItems.VehicleID, SystemMessageTypeID.Vehicle, m_fMain, m_oServiceItems.Locationid, True)

        '' 9/28/2004:  Always view the eventlog regardless of online status. 
        ''             Always display the eventlog by default on deinstall, don't set other windows to maximized.
        '' 8/2/2004:  Without eventlog possible camera info from web, deinstall service cannot progress.
        ViewEventlog(False, True, True, True)

        If m_oDevice.RegionRules.Count = 0 Then
            If Not WSRetry(Sub() m_oDevice.GetRuleFileForCurrentRegion(), 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If

        Dim strNodeSerial As String = ""

        If Not WSRetry(Sub() strNodeSerial = GetCustomerUnifiedOptionFile(m_oServiceItems.Clientid), 3, 3000) Then
            bDisconnected = True
            Exit Sub
        End If

        If strNodeSerial = "" Then

            Dim olItem As New QuickServiceLogItem
            olItem.AppointmentID = m_oServiceItems.AppointmentID
            olItem.ClientID = m_oDevice.ClientID
            olItem.QSServiceStepID = Nothing
            olItem.QSServiceStepResultDetails = "Client had no unified options available for install."
            olItem.QSServiceStepResultID = Nothing
            olItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(olItem)

            System.Windows.Forms.MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.NoClientUnifiedOptionsAvailableForDeinstall))
            Close()
            Exit Sub
        Else
            m_oServiceItems.Options = JsonConvert.DeserializeObject(Of Collections.Generic.SortedDictionary(Of String, Object))(
                    m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.Clientid, m_oServiceItems.JurisdictionID))
        End If

        ' This handler does not set ServiceID, so the invoice uses whatever value m_oServiceItems
        ' already holds.
        CreateInvoice(m_oServiceItems.ServiceID)

        If m_bCloseWithoutStartingService Then
            Me.Hide()
            Me.Close()
            Exit Sub
        End If

        Dim testList As New List(Of Integer)

        testList.Add(ServiceID.Exchange)

        m_oServiceItems.EventLogServiceID = 3

        m_oClientData.WriteLLF("DBG - AppointmentID: " & m_oServiceItems.AppointmentID.ToString)

        ' Unlike the deinstall, the camera-type flag is passed from m_bCameraTypeCheck instead of
        ' False.
        Dim sm As New QSService(m_oDevice, m_oClientData, m_oServiceItems, QSServiceID.Exchange, m_oWebService, m_iJurisdictionID, m_oTamperingInformation, m_oServiceItems.IsHandsetOnlyService, m_bCameraTypeCheck)
        Dim sr As New fQS_Service(m_oClientData, m_oWebService, m_oDevice, sm, My.Forms.fMain, QSInvoiceItems)

        If sr.ExitService = False Then
            sr.MdiParent = m_fMain
            AddHandler sr.CloseServiceForm, AddressOf Handle_CloseServiceForm
            sr.Show()
        Else
            bDisconnected = True
            StopLLFWriter()
        End If

        Me.Hide()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Each connected unit (handset, relay, camera) triggers its own QS_QuickServiceStart call, and
    ''' each call overwrites m_oQSWSResponse, so the camera's response wins when all three are
    ''' connected. The client name shown comes from the last successful response.
    ''' </summary>
    Private Sub EnableButtons()
        Dim bHasInterpreterInstall As Boolean = False
        Dim bHasTechControl As Boolean = False
        Dim bHasRandomIntervals As Boolean = False

        If m_oDevice.HandsetConnected Then
            If Not WSRetry(Sub() m_oQSWSResponse = m_oWebService.QS_QuickServiceStart(m_oClientData.DataWebSession, m_oDevice.HandsetSerialNumber), 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If
        If m_oDevice.RelayConnected Then
            If Not WSRetry(Sub() m_oQSWSResponse = m_oWebService.QS_QuickServiceStart(m_oClientData.DataWebSession, m_oDevice.RelaySerialNumber), 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If
        If m_oDevice.CameraConnected Then
            If Not WSRetry(Sub() m_oQSWSResponse = m_oWebService.QS_QuickServiceStart(m_oClientData.DataWebSession, m_oDevice.CameraSerialNumber), 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If
        ' Both lookups run only when the handset is the only unit connected; a failure of either
        ' stops before any button is enabled.
        If m_oDevice.OnlyHandsetConnected Then
            If Not WSRetry(Sub() bHasInterpreterInstall = m_oClientData.LSWebService.ClientHasInterpreterInstall(m_oClientData.DataWebSession, m_oDevice.ClientID, m_iJurisdictionID), 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If

            If Not WSRetry(Sub() bHasRandomIntervals = m_oClientData.LSWebService.CheckRandomIAL(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.RegionID, PlusDomain.ProductID.Breathalyzer), 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If
        ' If no unit was connected, m_oQSWSResponse keeps whatever it held before this call.
        m_oServiceItems.ClientFirstName = m_oQSWSResponse.oClient.FirstName
        m_oServiceItems.ClientLastName = m_oQSWSResponse.oClient.LastName

        ' Install is turned off while the four service buttons are turned on, whichever units were
        ' found.
        btnMonitor.Enabled = True
        btnEarlyRecall.Enabled = True
        btnDeinstall.Enabled = True
        btnInterlockExchange.Enabled = True
        btnInstall.Enabled = False

        lblAssignedName.Text = m_oServiceItems.ClientFirstName & " " & m_oServiceItems.ClientLastName

        lblCurNSD.Visible = True
        lblCurNSD.Text = "Current Next Service Date: " & m_oDevice.ServiceDate.ToShortDateString

    End Sub
    ''' <summary>
    ''' EnableButtons runs again on every change of the option, so the web service calls repeat each
    ''' time.
    ''' </summary>
    Private Sub optYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optYes.CheckedChanged
        EnableButtons()
        Me.Height = 516
    End Sub
    Private Sub optNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNo.CheckedChanged
        ' Unlike optYes, the button refresh and resize happen only once a device exists.
        If m_oDevice IsNot Nothing Then
            EnableButtons()
            Me.Height = 298
        End If
    End Sub
    ''' <summary>
    ''' With No selected, the three comment fields are cleared rather than copied, so text typed
    ''' before switching to No is not kept.
    ''' </summary>
    Private Sub SetTamperingInformation()
        If optYes.Checked Then
            m_oTamperingInformation.Tampering = True
            m_oTamperingInformation.ClientComments = txtClientComments.Text
            m_oTamperingInformation.TamperingComments = txtTamperingComments.Text
            m_oTamperingInformation.TechnicianComments = txtTechnicianComments.Text
        Else
            m_oTamperingInformation.Tampering = False
            m_oTamperingInformation.ClientComments = ""
            m_oTamperingInformation.TamperingComments = ""
            m_oTamperingInformation.TechnicianComments = ""
        End If
    End Sub
End Class
