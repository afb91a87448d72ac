' Holds two routines of the quick-service selection form: a check that refuses to start when a
' connected relay, camera or handset already has installs on record, and the Early Recall button
' handler that leads into the service. The handler validates the session first, then gathers and
' pushes data: online check, appointment lookup, camera-on-vehicle check, region rules, the
' optional indigent question, unified options and invoice creation. Only then does it build a
' QSService and an fQS_Service child form. Both routines share m_oDevice, m_oServiceItems and
' m_oClientData, and they log progress through UploadQSLog.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports PlusResource
Imports PlusDomain
Imports PlusDataTransfer
Imports PlusCommon
Imports PlusBusi
Imports PlusClientData
Imports PlusDeviceHandler.Device
Imports PlusDeviceHandler.FC250
Imports System.Collections.Generic
Imports PlusClientHelper

Imports Newtonsoft.Json

Partial Public Class fQS_ServiceSelect

    Inherits System.Windows.Forms.Form
#Region "Member Vars"


#End Region

    ''' <summary>
    ''' Returns True only when every connected device has no installs on record. A web-service
    ''' failure also returns False, but without any message, so callers cannot tell it apart from a
    ''' blocked start. The warning lines build up in sMessage and are shown once at the end. For
    ''' example, if both the relay and the handset are installed, the text is the L3698 header, then
    ''' a relay line, then a handset line, then the L3699 footer.
    ''' </summary>
    Private Function CheckForInstalledDevices() As Boolean

        Dim nlog As New cQuickService.QuickServiceLogItem
        Dim sMessage As String = m_oClientData.LangResource.GetTextC(ResTextClient.L3698) 'Quick Service cannot be started. The following items are installed to vehicles"
        Dim bFoundInstalled As Boolean = False
        ' Reset on every call, so a forced calibration from an earlier selection does not carry
        ' over.
        m_oServiceItems.ForceCalibration = False

        If m_oDevice.RelayConnected Then
            Dim oInstallsList As New List(Of cInstallDR)
            ' The lookup is keyed by the device's client ID and the R2 device type, not by a
            ' serial. The call runs inside WSUtils.WSRetry with the arguments 3 and 3000, and a
            ' False result from it ends the check.
            Dim bWSSuccess As Boolean = WSUtils.WSRetry(Sub() oInstallsList = m_oClientData.LSWebService.GetInstallsByClientDeviceID(m_oClientData.DataWebSession, m_oDevice.ClientID, PlusDomain.DeviceTypeID.R2), 3, 3000)
            If Not bWSSuccess Then
                Return False
            End If
            If oInstallsList.Count > 0 Then 'we found an install, there is already a relay of this serial installed on wheels
                nlog = Nothing
                nlog = New cQuickService.QuickServiceLogItem
                nlog.AppointmentID = 0
                nlog.ClientID = m_oDevice.ClientID
                nlog.QSServiceStepID = Nothing
                ' Only the first install's vehicle is named in the log, even when the list holds
                ' several.
                nlog.QSServiceStepResultDetails = "This relay can not be installed. It is installed to vehicle: " & oInstallsList.FirstOrDefault().VehicleID.ToString
                nlog.QSServiceStepResultID = Nothing
                nlog.Serial = m_oDevice.RelaySerialNumber
                Me.UploadQSLog(nlog)

                ' The user message shows the serial from m_oServiceItems, while the log entry
                ' above records the serial from m_oDevice.
                sMessage &= ControlChars.NewLine & m_oClientData.LangResource.GetTextC(ResTextClient.L3701) & ControlChars.Tab & m_oClientData.LangResource.GetTextC(ResTextClient.L3703) & m_oServiceItems.RelaySerial
                bFoundInstalled = True
            End If
        End If
        ' Same pattern as the relay block, using the C3 type and the camera serial.
        If m_oDevice.CameraConnected Then
            Dim oInstallsList As New List(Of cInstallDR)
            Dim bWSSuccess As Boolean = WSUtils.WSRetry(Sub() oInstallsList = m_oClientData.LSWebService.GetInstallsByClientDeviceID(m_oClientData.DataWebSession, m_oDevice.ClientID, PlusDomain.DeviceTypeID.C3), 3, 3000)
            If Not bWSSuccess Then
                Return False
            End If
            If oInstallsList.Count > 0 Then 'we found an install, there is already a camera of this serial installed on wheels
                nlog = Nothing
                nlog = New cQuickService.QuickServiceLogItem
                nlog.AppointmentID = 0
                nlog.ClientID = m_oDevice.ClientID
                nlog.QSServiceStepID = Nothing
                nlog.QSServiceStepResultDetails = "This camera can not be installed. It is installed to vehicle: " & oInstallsList.FirstOrDefault().VehicleID.ToString
                nlog.QSServiceStepResultID = Nothing
                nlog.Serial = m_oDevice.CameraSerialNumber
                Me.UploadQSLog(nlog)
                bFoundInstalled = True
                sMessage &= ControlChars.NewLine & m_oClientData.LangResource.GetTextC(ResTextClient.L3702) & ControlChars.Tab & m_oClientData.LangResource.GetTextC(ResTextClient.L3703) & m_oServiceItems.CameraSerial
            End If
        End If
        ' Same pattern again, using the Handset type and the handset serial.
        If m_oDevice.HandsetConnected Then
            Dim oInstallsList As New List(Of cInstallDR)
            Dim bWSSuccess As Boolean = WSUtils.WSRetry(Sub() oInstallsList = m_oClientData.LSWebService.GetInstallsByClientDeviceID(m_oClientData.DataWebSession, m_oDevice.ClientID, PlusDomain.DeviceTypeID.Handset), 3, 3000)
            If Not bWSSuccess Then
                Return False
            End If
            If oInstallsList.Count > 0 Then 'we found an install, there is already a handset of this serial installed on wheels
                nlog = Nothing
                nlog = New cQuickService.QuickServiceLogItem
                nlog.AppointmentID = 0
                nlog.ClientID = m_oDevice.ClientID
                nlog.QSServiceStepID = Nothing
                nlog.QSServiceStepResultDetails = "This handset can not be installed. It is installed to vehicle: " & oInstallsList.FirstOrDefault().VehicleID.ToString
                nlog.QSServiceStepResultID = Nothing
                nlog.Serial = m_oDevice.HandsetSerialNumber
                Me.UploadQSLog(nlog)
                bFoundInstalled = True
                sMessage &= ControlChars.NewLine & m_oClientData.LangResource.GetTextC(ResTextClient.L3704) & ControlChars.Tab & m_oClientData.LangResource.GetTextC(ResTextClient.L3703) & m_oServiceItems.HandsetSerial
            End If
        End If
        ' The footer and dialog appear only once, after all three device types have been checked.
        If bFoundInstalled Then
            sMessage &= ControlChars.NewLine & m_oClientData.LangResource.GetTextC(ResTextClient.L3699) 'please restore the devices to billing before starting quick service
            MessageBox.Show(sMessage, m_oClientData.LangResource.GetTextC(ResTextClient.L3700), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Return True
    End Function

    Private Sub btnEarlyRecall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEarlyRecall.Click

        ' When offline, the handler releases the device if one exists and marks the form
        ' disconnected before leaving.
        If Not m_oClientData.OnlineCheck Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.L3635)) 'Quick Service can not be run without being online.
            If m_oDevice IsNot Nothing Then
                m_oDevice.Disconnect()
            End If
            bDisconnected = True
            Exit Sub
        End If
        SetTamperingInformation()
        ' Records the selection with both the relay and camera serials in the details, and the
        ' handset serial in the Serial field.
        Dim nlog As New cQuickService.QuickServiceLogItem
        nlog.AppointmentID = m_oServiceItems.AppointmentID
        nlog.ClientID = m_oDevice.ClientID
        nlog.QSServiceStepID = Nothing
        nlog.QSServiceStepResultDetails = "Quick Service Early Recall selected. Relay serial:" & m_oDevice.RelaySerialNumber & " CameraSerial:" & m_oDevice.CameraSerialNumber
        nlog.QSServiceStepResultID = Nothing
        nlog.Serial = m_oDevice.HandsetSerialNumber
        Me.UploadQSLog(nlog)
        ' These must be set before the appointment lookup, the unified-option request and
        ' CreateInvoice, because all of them read m_oServiceItems.
        m_oServiceItems.ServiceID = ServiceID.QSEarlyRecall
        m_oServiceItems.EventLogServiceID = EventLogServiceID.EarlyRecall

        ' The lookup is passed EventLogServiceID.Recall, even though the event-log service ID was
        ' just set to EarlyRecall. On failure the device stays connected and the form stays open.
        If Not Me.FindAndValidateAppointmentForMonitorOrRecall(EventLogServiceID.Recall) Then

            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.L3689)) 'There is no appointment for this service at this event time.
            Exit Sub
        End If

        Dim bIsCameraInstalledOnWheels As Boolean = False

        ' The server check runs only when online and no camera is attached. If the vehicle is
        ' reported to still have a camera, the device is disconnected and the form closes.
        If m_oClientData.IsOnline AndAlso Not m_oDevice.CameraConnected Then
            bIsCameraInstalledOnWheels = m_oClientData.LSWebService.CheckInstalledCameraForRecall(m_oClientData.DataWebSession, m_oServiceItems.VehicleID)

        End If

        If bIsCameraInstalledOnWheels Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.L3645))
            m_oDevice.Disconnect()
            bDisconnected = True
            Me.Close()
            Return
        End If

        ' Shows pending system messages for the client and then for the vehicle, both scoped to
        ' the current location.
        m_fMain.ShowSystemMessages(m_oServiceItems.ClientID, SystemMessageTypeID.QuickServiceClient, m_fMain, m_oServiceItems.LocationID, True)
        m_fMain.ShowSystemMessages(m_oServiceItems.VehicleID, SystemMessageTypeID.QuickServiceVehicle, m_fMain, m_oServiceItems.LocationID, True)
        ViewEventlog(False, True, True, True)

        ' Region rules are fetched only when the device has none yet. If the retry fails, the
        ' handler returns with bDisconnected set, but it shows no message and does not close the
        ' form.
        If m_oDevice.RegionRules.Count = 0 Then
            If Not WSUtils.WSRetry(Sub() GetRegionRules(), 3, 3000) Then
                bDisconnected = True
                Return
            End If
        End If

        ' The indigent question is asked only for Oregon. When offline the answer is
        ' not stored.
        If m_oClientData.GetJurisdictionID = JurisdictionID.OR Then
            Dim dr As DialogResult = MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.L3442), m_oClientData.LangResource.GetTextC(ResTextClient.L3443), MessageBoxButtons.YesNo)

            ' Either answer is sent, as True or False, but only when online.
            If dr = Windows.Forms.DialogResult.Yes Then
                If m_oClientData.IsOnline Then
                    m_oClientData.LSWebService.SetClientIndigentStatus(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID, True)
                End If
            Else
                If m_oClientData.IsOnline Then
                    m_oClientData.LSWebService.SetClientIndigentStatus(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID, False)
                End If

            End If
        End If

        Dim sUnifiedOptions As String = ""

        ' A failed request ends the handler with bDisconnected set. The request includes the
        ' service ID assigned above, plus a final argument of 0.
        If Not WSUtils.WSRetry(Sub() sUnifiedOptions = m_oClientData.LSWebService.GetUnifiedOptionFileForClientAndServiceType(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.ServiceID, m_oServiceItems.JurisdictionID, 0), 3, 3000) Then
            bDisconnected = True
            Return
        End If

        ' An empty result means the client has no options for this service. The handler logs this,
        ' tells the user and closes without creating an invoice.
        If sUnifiedOptions = "" Then
            nlog = Nothing
            nlog = New cQuickService.QuickServiceLogItem
            nlog.AppointmentID = m_oServiceItems.AppointmentID
            nlog.ClientID = m_oDevice.ClientID
            nlog.QSServiceStepID = Nothing
            nlog.QSServiceStepResultDetails = "Client had no unified options available for install."
            nlog.QSServiceStepResultID = Nothing
            nlog.Serial = m_oDevice.HandsetSerialNumber
            Me.UploadQSLog(nlog)
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.L3652))
            Me.Close()
            Exit Sub
        Else
            ' The options stored come from a separate QS_GetUnifiedOptionFileForClient call, which
            ' takes no service ID. The earlier result only decides whether the handler continues.
            m_oServiceItems.Options = JsonConvert.DeserializeObject(Of SortedDictionary(Of String, Object))(m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID))

        End If

        ' The invoice is created before the service form is built, and QSInvoiceItems is handed to
        ' that form below.
        Me.CreateInvoice(m_oServiceItems.ServiceID)

        ' When this flag is set, the invoice is still created, but no service form is opened.
        If m_bCloseWithoutStartingService Then
            Me.Hide()
            Me.Close()
        Else
            m_oClientData.WriteLLF("DBG - AppointmentID: " & m_oServiceItems.AppointmentID.ToString)
            ' The final False argument and IsHandsetOnlyService are passed through to QSService
            ' unchanged. The tampering information was gathered at the start of the handler.
            Dim oQS As New QSService(m_oDevice, m_oClientData, m_oServiceItems, QSServiceID.EarlyRecall, m_oWebService, m_iJurisdictionID, m_oTamperingInformation, m_oServiceItems.IsHandsetOnlyService, False)
            Dim frmService As New fQS_Service(m_oClientData, m_oWebService, m_oDevice, oQS, My.Forms.fMain, QSInvoiceItems)

            ' The service form is shown as an MDI child of the main form only if ExitService
            ' reports False. Otherwise the handler marks the form disconnected and stops the LLF
            ' writer.
            If frmService.ExitService() = False Then

                frmService.MdiParent = m_fMain
                ' Handle_CloseServiceForm receives the child's close notification, because this
                ' selection form is hidden and closed right after.
                AddHandler frmService.CloseServiceForm, AddressOf Handle_CloseServiceForm
                frmService.Show()

            Else
                bDisconnected = True
                Call StopLLFWriter()

            End If

            ' In both branches the selection form hides and closes, leaving any shown service form
            ' running on its own.
            Me.Hide()
            Me.Close()
        End If


    End Sub

End Class
