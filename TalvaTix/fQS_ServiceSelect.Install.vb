' Runs the Install choice of the quick-service selection form: it checks connectivity and camera
' type, logs the selection, works out the client, vehicle, appointment and service variant
' (install, reinstate or reinstall), runs brand, recall, phone, camera, indigent, options and VIN
' checks, then creates the invoice and opens the service window. All of this state is built up in
' m_oServiceItems, and each later step reads what earlier steps wrote. Web calls wrapped in
' WSUtils.WSRetry end the click when the wrapper returns False, with bDisconnected set. ClientID
' and VehicleID must be settled before the appointment, options, invoice items and invoice are
' fetched or created.
Imports System.Collections.Concurrent
Imports TalvaTix.TestingUtilities
Imports Newtonsoft.Json.JsonConvert
Imports Newtonsoft.Json
Imports PlusClientData.GalvoNia
Imports DryGas_DLL_V2
Imports PlusDeviceHandler
Imports PlusDomain
Imports System.Configuration.Install
Imports PlusClientHelper
Imports System.Drawing.Printing
Imports BRIDEVEL_DeviceCommon
Imports PlusDataTransfer
Imports PlusClientData
Imports PlusCommon
Imports PlusClientHelper.cPIN.PINCharReg
Imports PlusClientHelper.cPIN
Imports PlusBusi
Imports PlusBusiCommon
Imports PlusResource
Imports System.ServiceModel
Imports System.Web.Services
Imports SharedBusi
Imports SharedBusiCommon
Imports UnifiedBusiness
Imports UnifiedLocalRepository

Partial Public Class fQS_ServiceSelect
  Inherits System.Windows.Forms.Form

#Region "Class Level Variables"

#End Region


  ''' <summary>
  ''' Every exit path leaves through Exit Sub or Return, often with Me.Close; only the last block
  ''' hands control to fQS_Service. The whole service flow runs only when CheckForInstalledDevices
  ''' returns True; otherwise the click does nothing after the selection log is uploaded.
  ''' </summary>
  Private Sub btnInstall_Click(sender As Object, e As EventArgs) Handles btnInstall.Click

    ' Offline clicks stop here; the device is disconnected only if one is attached, because
    ' m_oDevice may be Nothing at this point.
    If Not m_oClientData.OnlineCheck Then
      MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.DB_OPERATION_OFFLINE))
      'not connected proceed!
      If Not m_oDevice Is Nothing Then m_oDevice.Disconnect()
      Exit Sub
    End If

    '*********************************************************************
    'Added for Device Simulation 150204
    ' whether or not we are going to test the camera connection
    Dim regRule As PlusDataTransfer.RegionRuleDetailDR = m_oDevice.GetRule(eRegionRuleID.CheckInstallServiceCameraType)
    ' With no region rule the flag keeps whatever value it already had, so the camera type check
    ' may still run from an earlier setting.
    If regRule IsNot Nothing Then
      m_bCameraTypeCheck = CBool(regRule.Value)
    End If

    ' The type check applies only while a camera is attached; a handset with no camera passes
    ' straight through.
    If m_oDevice.CameraConnected Then
      If m_bCameraTypeCheck AndAlso Not CameraTypeCheck(m_oDevice.CameraSerialNumber) Then
        Dim message = "Camera must be one of the following types for Install service:" & Environment.NewLine
        ' The rejection message lists the descriptions of every serviceable device type marked as
        ' a camera, one per line, after the fixed heading.
        For Each deviceType In m_oServiceableDeviceTypes
          If deviceType.IsCamera Then
            message &= deviceType.Description & Environment.NewLine
          End If
        Next
        MessageBox.Show(message)
        ' This path sets bDisconnected but does not call Disconnect or close the form, so the
        ' operator can pick another action.
        bDisconnected = True
        Exit Sub
      End If
    End If

    ' Tampering information is gathered before any client is chosen, because
    ' m_oTamperingInformation is handed to QSService at the end.
    SetTamperingInformation()

    ' This first log entry has no appointment yet (ID 0) and records the relay and camera serials
    ' as read from the device.
    Dim qsiSelectLogItem As New PlusBusi.cQuickService.QuickServiceLogItem()
    qsiSelectLogItem.AppointmentID = 0
    qsiSelectLogItem.ClientID = m_oDevice.ClientID
    qsiSelectLogItem.QSServiceStepID = Nothing
    qsiSelectLogItem.QSServiceStepResultDetails = "Quick Service Install selected. Relay serial:" & m_oDevice.RelaySerialNumber & " CameraSerial:" & m_oDevice.CameraSerialNumber
    qsiSelectLogItem.QSServiceStepResultID = Nothing
    qsiSelectLogItem.Serial = m_oDevice.HandsetSerialNumber

    UploadQSLog(qsiSelectLogItem)

    If CheckForInstalledDevices() = True Then
      Dim liAppointmentDR As List(Of cAppointmentDR) = Nothing

      ' Every appointment for the client is fetched here; the list is reused further down when
      ' looking for an appointment by vehicle.
      If WSUtils.WSRetry(Sub()
                           liAppointmentDR = m_oClientData.LSWebService.GetClientAppointments(m_oClientData.DataWebSession, m_iJurisdictionID,
                                                                                              m_oServiceItems.ClientID, m_oClientData.LoginDR.WebUserID)
                         End Sub, 3, 3000) = False Then
        bDisconnected = True
        Exit Sub
      End If

      ' This keeps appointments with status 1, service 1 or 13, and a start strictly within 15
      ' minutes either side of now. At 10:00 a 9:50 appointment qualifies, but a 10:15 one does
      ' not.
      Dim oApptList As List(Of cAppointmentDR) = (From x In liAppointmentDR Where x.AppointmentStatusID = 1 And x.BeginDT > Date.Now.AddMinutes(-15) And x.BeginDT < Date.Now.AddMinutes(15) And (x.ServiceID = 1 Or x.ServiceID = 13)).ToList

      ' These defaults hold for a walk-in install; the appointment branches below may replace
      ' ServiceID.
      m_oServiceItems.ServiceID = ServiceID.InstallService
      m_oServiceItems.EventLogServiceID = 0
      m_oServiceItems.ForceCalibration = True

      ' An appointment is adopted automatically only when exactly one matches the time window and
      ' the technician confirms it; two or more matches fall through to manual selection.
      If oApptList.Count = 1 AndAlso DialogResult.Yes = MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.QS_CLIENT_CONFIRMVEHICLE) & oApptList.FirstOrDefault.ClientFullName & m_oClientData.LangResource.GetTextC(ResTextClient.QS_APPT_STARTTIME) & oApptList.FirstOrDefault.BeginDT & vbCr & m_oClientData.LangResource.GetTextC(ResTextClient.QS_APPOINTMENT_CONFIRMVEHICLE), m_oClientData.LangResource.GetTextC(ResTextClient.QS_APPOINTMENT_START), MessageBoxButtons.YesNo) Then

        m_oServiceItems.AppointmentID = oApptList.FirstOrDefault.AppointmentID
        m_oServiceItems.VehicleID = oApptList.FirstOrDefault.VehicleID
        m_oServiceItems.ClientID = oApptList.FirstOrDefault.ClientID
        m_oServiceItems.ServiceID = oApptList.FirstOrDefault.ServiceID

        ' An install appointment becomes a reinstate when the server reports installs at this
        ' client and vehicle that were never removed.
        If m_oServiceItems.ServiceID = ServiceID.InstallService Then 'if the appointment is for an install service, check past install services for this client/vehicle.

          Dim bHasUnremovedInstalls As Boolean = False

          If WSUtils.WSRetry(Sub()
                               bHasUnremovedInstalls = m_oClientData.LSWebService.ClientHasUnremovedInstallsAtVehicle(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oServiceItems.ClientID, m_oServiceItems.VehicleID)
                             End Sub, 3, 3000) = False Then

            bDisconnected = True
            Exit Sub
          End If

          If bHasUnremovedInstalls Then
            m_oServiceItems.ServiceID = ServiceID.ReinstateService
          End If
        End If

        ' Only the first two space-separated tokens are used: "Ann Marie Smith" gives first name
        ' "Ann" and last name "Marie".
        Dim asClientNames As String() = oApptList.FirstOrDefault.ClientFullName.Split(" "c)
        If asClientNames.Count > 0 Then
          m_oServiceItems.ClientFirstName = asClientNames.FirstOrDefault
          m_oServiceItems.ClientLastName = If(asClientNames.Count > 1, asClientNames(1), "")
        End If

        Dim qsiLogItem As New PlusBusi.cQuickService.QuickServiceLogItem()
        qsiLogItem.AppointmentID = m_oServiceItems.AppointmentID
        qsiLogItem.ClientID = m_oDevice.ClientID
        qsiLogItem.QSServiceStepID = Nothing
        qsiLogItem.QSServiceStepResultDetails = "Fufilled pre-created appointmentID" & m_oServiceItems.AppointmentID.ToString
        qsiLogItem.QSServiceStepResultID = Nothing
        qsiLogItem.Serial = m_oDevice.HandsetSerialNumber

        UploadQSLog(qsiLogItem)
      End If

      ' This branch runs when no appointment was adopted above; the technician then picks the
      ' client and vehicle by hand.
      If m_oServiceItems.AppointmentID <= 0 Then
        Dim oClientInstalls As List(Of cInstallDR) = Nothing

        Dim qsiLogItem As New PlusBusi.cQuickService.QuickServiceLogItem()
        qsiLogItem.AppointmentID = m_oServiceItems.AppointmentID
        qsiLogItem.ClientID = m_oDevice.ClientID
        qsiLogItem.QSServiceStepID = Nothing
        qsiLogItem.QSServiceStepResultDetails = "No install / reinstate appt found for this time slot. Prompting technican for client information."
        qsiLogItem.QSServiceStepResultID = Nothing
        qsiLogItem.Serial = m_oDevice.HandsetSerialNumber

        UploadQSLog(qsiLogItem)

        ' The dialog is modal, so execution pauses here until the technician finishes or cancels
        ' the client search.
        Dim fmoClerk As New fClientSelection(m_fMain, m_oClientData, 0, ClientSelectionType.Install, m_oWebService)

        fmoClerk.BringToFront()
        fmoClerk.ShowDialog()

        ' Cancellation is recognised only when the dialog has no window handle and returned client
        ' ID 0; both conditions are evaluated.
        If fmoClerk.IsHandleCreated = False And fmoClerk.ClientID = 0 Then
          fmoClerk.Dispose()
          MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.BUSI_NSVC_INSTALLCANCELED))
          Me.Close()
          Exit Sub
        End If

        ' ClientID is copied before the client dialog is disposed, since the vehicle dialog is
        ' built from fmoClerk.ClientID.
        m_oServiceItems.ClientID = fmoClerk.ClientID

        'Prompt user to select a vehicle.
        Dim fVehicleSelectionWindow As New fClientVehicleVerify(m_fMain, m_oClientData, "", fmoClerk.ClientID, -1, ClientSelectionType.Install)
        fmoClerk.Dispose()
        fVehicleSelectionWindow.BringToFront()
        fVehicleSelectionWindow.Focus()
        fVehicleSelectionWindow.ShowDialog()
        ' The vehicle step counts as cancelled when its handle is gone and it returned no client
        ' name or was not marked Correct.
        If fVehicleSelectionWindow.IsHandleCreated = False And (fVehicleSelectionWindow.ClientName Is Nothing Or fVehicleSelectionWindow.ClientName = "" Or fVehicleSelectionWindow.Correct = False) Then
          fVehicleSelectionWindow.Dispose()
          MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.BUSI_NSVC_INSTALLCANCELED))
          Me.Close()
          Exit Sub

        End If
        If m_oClientData.IsOnline Then
          ' Techs may serve only clients of their own brand; a mismatch disconnects the device and
          ' closes the form.
          If m_oClientData.LSWebService.QS_GetClientBrandID(m_oClientData.DataWebSession, fVehicleSelectionWindow.ClientID, m_oClientData.GetJurisdictionID) <> m_oClientData.LoginDR.BrandId Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.qs_wrong_company_tech))
            m_oDevice.Disconnect()
            Me.Close()
            Exit Sub

          End If
        End If

        ' For FC250 handsets the client's brand also decides which manufacturer ID the handset
        ' must report.
        If m_oClientData.IsOnline AndAlso TypeOf m_oDevice Is FC250 Then 'Ensure that the correct handset brand is being used.
          Dim handsetID = m_oClientData.LSWebService.QS_GetClientBrandID(m_oClientData.DataWebSession, fVehicleSelectionWindow.ClientID, m_oClientData.GetJurisdictionID)
          ' Only the two brands listed are matched to a manufacturer; a client of any other brand
          ' skips the handset check.
          Select Case handsetID
            Case PlusDomain.BrandID.Alremex
              If m_oDevice.manufacturerID <> L250_DLL.Protocol.Engineering.ManufacturingConfig.ALREMEX Then
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.qs_wrong_handset_Active5))
                m_oDevice.Disconnect()
                Me.Close()
                Exit Sub
              End If
            Case PlusDomain.BrandID.CydeZo
              If m_oDevice.manufacturerID <> L250_DLL.Protocol.Engineering.ManufacturingConfig.CYDEZO Then
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.qs_wrong_handset_Sagemcom))
                m_oDevice.Disconnect()
                Me.Close()
                Exit Sub
              End If
          End Select
        End If


        'Check if the client has an Install Appointment for this vehicle
        If WSUtils.WSRetry(Sub() oClientInstalls = (From x In m_oClientData.LSWebService.GetVehicleInstalls(m_oClientData.DataWebSession, fVehicleSelectionWindow.VehicleID)).ToList(),
                           3, 3000) = False Then bDisconnected = True : Exit Sub

        ' An install with no RemDate is still on the vehicle, so starting a new one needs explicit
        ' confirmation.
        If (From x In oClientInstalls Where x.RemDate Is Nothing).Count > 0 Then

          ' Answering No ends the click but leaves this form open.
          If DialogResult.No = MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.QS_CONFIRMHASINSTALLEDDEVICE), "", MessageBoxButtons.YesNo) Then Exit Sub

          ' Confirming turns the service into a reinstall; an appointment adopted below can still
          ' replace this ServiceID.
          m_oServiceItems.ServiceID = ServiceID.ReinstallService

        End If

        ' The names from the vehicle dialog are the ones used from here on, and they replace the
        ' names parsed from an appointment.
        m_oServiceItems.VehicleID = fVehicleSelectionWindow.VehicleID
        m_oServiceItems.ClientFirstName = fVehicleSelectionWindow.FirstName
        m_oServiceItems.ClientLastName = fVehicleSelectionWindow.LastName

        'check if client has installed CAMERA Like THIS
        'for device sim
        If m_oClientData.IsOnline Then
          ' A connected camera is refused when the server flags the vehicle's installed camera for
          ' recall.
          If m_oDevice.CameraConnected = True AndAlso m_oClientData.LSWebService.CheckInstalledCameraForRecall(m_oClientData.DataWebSession, m_oServiceItems.VehicleID) Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.QS_RECALL_CAMERA_INVALID_INSTALL))
            m_oDevice.Disconnect()
            bDisconnected = True
            Me.Close()
            Return
          End If
        End If
        'no more than one appointment at a time
        Dim oMyApptCli As cAppointmentDR = (From x In liAppointmentDR Where x.VehicleID = m_oServiceItems.VehicleID And (x.ServiceID = 1 Or x.ServiceID = 13)).ToList.FirstOrDefault

        ' This search uses the unfiltered appointment list, so a vehicle appointment outside the
        ' 15-minute window, or of any status, can still be offered. Only the first match with
        ' service 1 or 13 is considered.
        If Not oMyApptCli Is Nothing AndAlso DialogResult.Yes = MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.QS_INSTALL_CONFIRMVEHICLE) & oMyApptCli.ClientFullName & m_oClientData.LangResource.GetTextC(ResTextClient.QS_INSTALL_APPT_STARTTIME) & oMyApptCli.BeginDT & m_oClientData.LangResource.GetTextC(ResTextClient.QS_INSTALL_APPOINTMENT_CONFIRMVEHICLE), "", MessageBoxButtons.YesNo) Then
          m_oServiceItems.AppointmentID = oMyApptCli.AppointmentID
          m_oServiceItems.ServiceID = oMyApptCli.ServiceID
          ' An adopted install appointment goes through the same unremoved-install check as the
          ' automatic path above.
          If m_oServiceItems.ServiceID = ServiceID.InstallService Then
            Dim hasUnremovedInstalls As Boolean = False
            If WSUtils.WSRetry(Sub() hasUnremovedInstalls = m_oClientData.LSWebService.ClientHasUnremovedInstallsAtVehicle(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oServiceItems.ClientID, m_oServiceItems.VehicleID), 3, 3000) = False Then
              bDisconnected = True
              Exit Sub
            End If

            If hasUnremovedInstalls Then
              m_oServiceItems.ServiceID = ServiceID.ReinstateService
            End If
          End If
        End If


        ' When nothing was adopted, an appointment is created with the current vehicle and
        ' ServiceID; a non-positive result ends the click silently.
        If m_oServiceItems.AppointmentID <= 0 Then
          m_oServiceItems.AppointmentID = CreateAppointment(m_oServiceItems.VehicleID, m_oServiceItems.ServiceID)
          If m_oServiceItems.AppointmentID <= 0 Then
            Exit Sub
          End If
          ' The reinstate check runs after creation, so the new appointment keeps the ServiceID it
          ' was created with even if this switches it.
          If m_oServiceItems.ServiceID = ServiceID.InstallService Then
            Dim hasUnremovedInstalls As Boolean = False
            If WSUtils.WSRetry(Sub() hasUnremovedInstalls = m_oClientData.LSWebService.ClientHasUnremovedInstallsAtVehicle(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oServiceItems.ClientID, m_oServiceItems.VehicleID), 3, 3000) = False Then bDisconnected = True : Exit Sub
            If hasUnremovedInstalls = True Then
              'unlikely
              m_oServiceItems.ServiceID = ServiceID.ReinstateService
            End If
          End If

        End If


        '*********
        'Phone verification
        'hide this for EU clients
        'Not EU or AUS test/prod
        If Not m_oClientData.m_oAppConfig.isConfigModeEUTest AndAlso Not m_oClientData.m_oAppConfig.isConfigModeEUProd AndAlso Not m_oClientData.m_oAppConfig.isConfigModeAUSTest AndAlso Not m_oClientData.m_oAppConfig.isConfigModeAUSProd Then
          ' The home phone shown for verification comes from the vehicle dialog, which is why that
          ' dialog is disposed only after this step.
          Dim fVeriPhone As New fVerifyPhone(m_fMain, m_oClientData, fVehicleSelectionWindow.HomePhone)
          fVeriPhone.ShowDialog(Me)
          ' On success the log uses the service items' client and handset serial; the failure log
          ' below uses the device's values.
          If fVeriPhone.Correct Then
            qsiLogItem = New PlusBusi.cQuickService.QuickServiceLogItem()
            qsiLogItem.AppointmentID = m_oServiceItems.AppointmentID
            qsiLogItem.ClientID = m_oServiceItems.ClientID
            qsiLogItem.QSServiceStepID = Nothing
            qsiLogItem.QSServiceStepResultDetails = "Phone number verified."
            qsiLogItem.QSServiceStepResultID = Nothing
            qsiLogItem.Serial = m_oServiceItems.HandsetSerial

            ' Check-in failures are logged and swallowed, so the service continues even if the
            ' check-in call throws.
            Try
              m_oClientData.CheckInToClientAppointment(m_oServiceItems.ClientID)

            Catch Ex As Exception
              m_oClientData.LogException(Ex, True)
            End Try

            UploadQSLog(qsiLogItem)
          Else
            ' A failed phone check ends the service fully: it is logged, the device is
            ' disconnected and the form closes.
            qsiLogItem = New PlusBusi.cQuickService.QuickServiceLogItem()
            qsiLogItem.AppointmentID = m_oServiceItems.AppointmentID
            qsiLogItem.ClientID = m_oDevice.ClientID
            qsiLogItem.QSServiceStepID = Nothing
            qsiLogItem.QSServiceStepResultDetails = "Phone number not verified. Exiting service."
            qsiLogItem.QSServiceStepResultID = Nothing
            qsiLogItem.Serial = m_oDevice.HandsetSerialNumber

            UploadQSLog(qsiLogItem)

            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.QS_PHONE_UNVERIFIED))
            m_oDevice.Disconnect()
            bDisconnected = True
            Me.Close()
            Exit Sub
          End If


        End If
        ' The vehicle dialog is released here on the normal path, once the phone step no longer
        ' needs HomePhone.
        fVehicleSelectionWindow.Dispose()
      End If

      ' System messages are shown for both the client and the vehicle, so both IDs must be final
      ' by this point.
      m_fMain.ShowSystemMessages(m_oServiceItems.ClientID, SystemMessageTypeID.Client, m_fMain, m_oServiceItems.LocationID, True)
      m_fMain.ShowSystemMessages(m_oServiceItems.VehicleID, SystemMessageTypeID.Vehicle, m_fMain, m_oServiceItems.LocationID, True)

      ' Region rules are loaded only when the device holds none, so rules already loaded are not
      ' fetched again.
      If m_oDevice.RegionRules.Count = 0 Then
        If WSUtils.WSRetry(Sub() RetrieveRegionRules(), 3, 3000) = False Then bDisconnected = True : Exit Sub
      End If
      ' These two serial values are the only ones that trigger CameraNotOrganized; any other
      ' camera serial skips this block.
      If m_oServiceItems.CameraSerial = "00000-1" OrElse m_oServiceItems.CameraSerial = "0000000" Then
        'no camera found or we were unable to determine a version
        'dont check not org and no new camera connected
        'should be all that we accomodate right here
        Dim bFound As Boolean = False

        ' A True result from CameraNotOrganized ends the service with the unsupported-camera
        ' message.
        If WSUtils.WSRetry(Sub() bFound = CameraNotOrganized(), 3, 3000) = False Then bDisconnected = True : Exit Sub

        If bFound Then
          'if so we sorted it and did a system info update there- go on
          'cancel out
          MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.UNSUPPORTED_CAMERA_FOR_SERVICE))
          bDisconnected = True
          Me.Close()
          Exit Sub
        End If
      End If

      'Giant clients CA-2516
      If m_oClientData.GetJurisdictionID() = PlusDomain.JurisdictionID.GemJur Then


        ' In this jurisdiction the answer is always written back: Yes sets the client indigent and
        ' No clears the flag, though only while online and without retry.
        If MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.QS_CLIENT_INDIGENT_PROMPT),
                           m_oClientData.LangResource.GetTextC(ResTextClient.QS_INDIGENT_PROMPT_TITLE),
                           MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
          'Set to indigent because the user wants us to
          If m_oClientData.IsOnline Then
            m_oClientData.LSWebService.SetClientIndigentStatus(m_oClientData.DataWebSession,
                                                               m_oServiceItems.ClientID,
                                                               m_oClientData.GetJurisdictionID,
                                                               m_oClientData.LoginDR.WebUserID,
                                                               True)
          End If
        Else
          'We should update the client as not indigent if they are currently known as indigent
          If m_oClientData.IsOnline Then
            m_oClientData.LSWebService.SetClientIndigentStatus(m_oClientData.DataWebSession,
                                                               m_oServiceItems.ClientID,
                                                               m_oClientData.GetJurisdictionID,
                                                               m_oClientData.LoginDR.WebUserID,
                                                               False)
          End If
        End If
      End If

      Dim sUnifiedOption As String = ""

      ' An empty option file means the client has nothing configured for install, so the service
      ' stops before any invoice work.
      If WSUtils.WSRetry(Sub() sUnifiedOption = GetCustomerUnifiedOptionFile(m_oServiceItems.ClientID), 3, 3000) = False Then bDisconnected = True : Exit Sub

      'Not incomplete options
      If sUnifiedOption = "" Then
        ' The empty-options case is logged first so the stop is visible in the quick-service log.
        Dim qsiLogItem As New PlusBusi.cQuickService.QuickServiceLogItem()
        qsiLogItem.AppointmentID = m_oServiceItems.AppointmentID
        qsiLogItem.ClientID = m_oDevice.ClientID
        qsiLogItem.QSServiceStepID = Nothing
        qsiLogItem.QSServiceStepResultDetails = "Client had no unified options available for install."
        qsiLogItem.QSServiceStepResultID = Nothing
        qsiLogItem.Serial = m_oDevice.HandsetSerialNumber

        UploadQSLog(qsiLogItem)
        MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.QS_SERVICE_NO_UNIFIED_OPTIONS))
        Me.Close()
        Exit Sub
      End If


      'Get all of the information associated with the client.
      m_oServiceItems.Options = JsonConvert.DeserializeObject(Of SortedDictionary(Of String, Object))(m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID))

      'Generate an invoice Item list.
      'Log the invoice items in the event log so that if there are ever problems they can be reproduced.

      'create this DR as the item in a quickservice invoice list
      If WSUtils.WSRetry(Sub() GetInvoiceItems(), 3, 3000) = False Then bDisconnected = True : Exit Sub

      ' Invoice items and usage counts are loaded after Options is set; both run under the same
      ' retry rule as the other web calls.
      If WSUtils.WSRetry(Sub() GetUsageCounts(), 3, 3000) = False Then bDisconnected = True : Exit Sub

      ' The vehicle's service-check fields, including the stored VIN, come back as JSON and are
      ' deserialized here.
      Dim oServiceCheckArg As cServiceCheck.cServiceCheckFields = JsonConvert.DeserializeObject(Of cServiceCheck.cServiceCheckFields)(m_oClientData.LSWebService.ClientServiceCheck(m_oClientData.DataWebSession, m_oServiceItems.VehicleID, m_oClientData.GetJurisdictionID()))

      Dim bVinVerificationEnabed As Boolean = False

      ' Offline, VIN verification counts as disabled and only the empty-VIN check below applies.
      If m_oClientData.IsOnline Then
        bVinVerificationEnabed = m_oClientData.LSWebService.GetVinVerificationEnabled(m_oClientData.GetLocationIDCur)
      End If

      ' With verification on, the technician is held in a loop of editing the vehicle until the
      ' VIN passes Validate_VIN_Format or the edit is abandoned.
      If bVinVerificationEnabed Then
        Dim strVinErr As String = ""
        ' iVinErr starts at 2000 and is reset to that same value before each validation call in
        ' the loop.
        Dim iVinErr As Integer = 2000

        cVehicle.Validate_VIN_Format(oServiceCheckArg.VIN, iVinErr, strVinErr)

        ' The loop ends only when Validate_VIN_Format leaves strVinErr empty, or when the edit
        ' window reports no update.
        While strVinErr <> ""
          MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.QS_DATA_SERVICE_BAD_VIN))
          Dim fVehicleEditWindow As New fVehicleEdit(m_fMain, m_oClientData, m_oServiceItems.ClientID, m_oServiceItems.LocationID, True, Nothing)
          fVehicleEditWindow.VehicleID = m_oServiceItems.VehicleID
          fVehicleEditWindow.FromService = True
          fVehicleEditWindow.OnlineForced = True
          fVehicleEditWindow.ShowDialog(Me)

          ' Closing the editor without saving cancels the whole service and disconnects the
          ' device.
          If fVehicleEditWindow.Updated = False Then
            m_oDevice.Disconnect()
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.QS_DATA_SERVICE_CANCELLED))
            Me.Close()
            Exit Sub
          End If           ' vehicle record has been updated

          ' The re-entered VIN is read from the editor's text box rather than reloaded from the
          ' server.
          Dim sVIN As String = fVehicleEditWindow.txtVIN.Text

          iVinErr = 2000

          cVehicle.Validate_VIN_Format(sVIN, iVinErr, strVinErr)

        End While
      Else
        ' Without verification, a missing VIN opens the editor once, and the result of that edit
        ' is not checked before continuing.
        If oServiceCheckArg.VIN Is Nothing Or oServiceCheckArg.VIN = "" Then
          MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.QS_SERVICE_ENTER_VIN))
          Dim fVehicleEditWindow As New fVehicleEdit(m_fMain, m_oClientData, m_oServiceItems.ClientID, m_oServiceItems.LocationID, False, Nothing)
          fVehicleEditWindow.VehicleID = m_oServiceItems.VehicleID
          fVehicleEditWindow.FromService = True
          fVehicleEditWindow.OnlineForced = True
          fVehicleEditWindow.ShowDialog(Me)
        End If
      End If
      'CA-747
      CreateInvoice(m_oServiceItems.ServiceID)

      ' When m_bCloseWithoutStartingService is set, the invoice is still created but no service
      ' window is opened.
      If m_bCloseWithoutStartingService Then
        Me.Hide()
        Me.Close()
        Exit Sub
      End If

      Dim liQSStartingIDs As New List(Of Integer)
      liQSStartingIDs.Add(1)
      liQSStartingIDs.Add(13)
      liQSStartingIDs.Add(8)

      m_oClientData.WriteLLF("DBG - AppointmentID: " & m_oServiceItems.AppointmentID.ToString)

      ' QSService is always built with QSServiceID.InstallService; a switch to reinstate or
      ' reinstall travels only in m_oServiceItems.ServiceID.
      Dim oQS_Service As New QSService(m_oDevice, m_oClientData, m_oServiceItems, QSServiceID.InstallService, m_oWebService, m_iJurisdictionID, m_oTamperingInformation, m_oServiceItems.IsHandsetOnlyService, False)

      ' The service window receives the invoice items loaded earlier through QSInvoiceItems.
      Dim fServiceWindow As New fQS_Service(m_oClientData, m_oWebService,
                                            m_oDevice, oQS_Service, fMain, QSInvoiceItems)

      ' If the service window reports it should exit at once, it is never shown: the flow is
      ' marked disconnected and the log writer stops.
      If fServiceWindow.ExitService() = False Then
        fServiceWindow.MdiParent = m_fMain

        'Set the invoice items object to fQS_Service
        'Raise an event to return fQS_Service to fMain, so that btnInstall_Click knows what to pass.
        AddHandler fServiceWindow.CloseServiceForm, AddressOf Handle_CloseServiceForm

        ' The service window opens without blocking as an MDI child, and Handle_CloseServiceForm
        ' receives its CloseServiceForm event.
        fServiceWindow.Show()
      Else
        bDisconnected = True
        StopLLFWriter()
      End If
      ' This selection form is hidden and closed on both paths, so control passes to the service
      ' window or back to the main form.
      Me.Hide()
      Me.Close()
    End If


  End Sub

End Class
