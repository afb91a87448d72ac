' Runs device operations for the debug form's toolbar against the connected interlock object, and
' holds the connect flow, the session checks and three eligibility checks used around servicing.
' Most device clicks are wrapped in an hourglass on/off pair or a
' DisableAllButtons/EnableAllButtons pair, so the form shows it is busy while the call blocks. The
' deinstall and program eligibility checks both download the device event log through m_oInterlock
' first, then judge it against state-specific rules and let the user confirm or refuse. The
' post-install check asks a web service whether the vehicle is registered, requests an install if
' not, opens any returned letters and records financial assistance on the latest matching invoice.
' Shared form state includes m_oInterlock, m_oClientData, the client, location and vehicle IDs,
' m_oVehicleSnapshot and m_fInvoice.
Imports System.Configuration
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports PlusBusi
Imports PlusClientData
Imports PlusCommon
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusDomain
Imports PlusResource
Imports PlusWebCommon
Imports SharedBusi.COServicingCompliance
Imports SharedBusi.ProgramEligibility
Imports LSA_DeviceCommon
Imports UnifiedBusiness
Imports UnifiedLocalRepository

Partial Public Class fDebug
    Inherits Form

    ''' <summary>
    ''' Only FC100 devices take this path: the handset serial number read from the device is written
    ''' back as the camera serial number. Any other device type only gets a localized message.
    ''' </summary>
    Private Sub tbutCameraUpdateSettings_Click(sender As Object, e As EventArgs) Handles tbutCameraUpdateSettings.Click
        If TypeOf m_oInterlock Is FC100 Then
            Showhourglass(Me, True)
            m_oInterlock.SetCameraSerialNumber(m_oInterlock.HandsetSerialNumber)
            Showhourglass(Me, False)
        Else
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient._3553))
        End If
    End Sub

    Private Sub WarmupTimes_Click(sender As Object, e As EventArgs) Handles tbutWarmupTimes.Click
        ' FC250 devices get a critical message instead of the dialog. Other device types open the
        ' warm-up dialog seeded with the device's current client options, with saving allowed.
        If TypeOf (m_oInterlock) Is FC250 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient._2652), MsgBoxStyle.Critical, "Warm-up Times")
        Else
            Dim fWarmup As New fWarmup(m_fMainForm, m_oClientData, m_oInterlock.GetClientOptions, m_oInterlock)
            fWarmup.SetDeviceObject(m_oInterlock)
            fWarmup.AllowSave = True
            fWarmup.ShowDialog()
        End If
    End Sub

    Private Sub RestrictedDrivingTimes_Click(sender As Object, e As EventArgs) Handles tbutRestrictedDriveTimes.Click
        ' The client options are read from the device and assigned before ShowDialog, so the
        ' dialog opens with the device's current values; AllowSave is set first for the same
        ' reason.
        Dim fRestrictedDriving As New fRestrictedDriving(m_fMainForm, m_oClientData, m_oInterlock)
        fRestrictedDriving.SetDeviceObject(m_oInterlock)
        fRestrictedDriving.ClientOption = m_oInterlock.GetClientOptions
        fRestrictedDriving.AllowSave = True
        fRestrictedDriving.ShowDialog()
    End Sub
    Private Sub TimeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutTime.Click
        ' DeviceTime is read from the device at click time and appended to the localized label
        ' before being shown through InterlockStatus.
        InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient._2758) + m_oInterlock.DeviceTime.ToString)
    End Sub
    Private Sub tsmiDebugCalibration_UpdateBottle_Click(sender As Object, e As EventArgs) Handles tsmiDebugCalibration_UpdateBottle.Click '12/09/2014: PlusClient 1.12 - activated the option for the bottle update.

        ' Shown modally with this form as owner, so the debug form stays blocked until the
        ' solution dialog closes.
        Dim fsolution As New fSolution(Me.m_fMainForm, Me.m_oClientData)       'Plus5 006

        fsolution.ShowDialog(Me)

    End Sub

    Private Sub tbutCommandWindow_Click(sender As Object, e As EventArgs) Handles tbutCommandWindow.Click
        ' The command window opens only when the text entered in the password dialog equals the
        ' configured constant. It receives the device, the device type selected on the main form,
        ' the handset port from general settings and the current connection flag; a wrong entry
        ' only shows a message.
        Dim fPassword = New fPassword(m_oClientData)
        fPassword.ShowDialog()
        If fPassword.Password = "<COMMAND_WINDOW_PASSWORD>" Then
            Dim fCommand As New fCmdWindow(m_oInterlock, m_fMainForm.cbxDeviceType.SelectedValue, m_oClientData)
            fCommand.PortName = m_oClientData.SettingsGeneral.HandsetComm
            fCommand.Connected = m_bConnected
            fCommand.ShowDialog()
        Else
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient._2701))
        End If
    End Sub

    Private Sub CableTest_Click(sender As Object, e As EventArgs) Handles tbutCableTest.Click
        Showhourglass(Me, True)
        ' The loopback test is called through Device rather than through the m_oInterlock
        ' instance.
        Device.CableLoopbackTest()
        Showhourglass(Me, False)
    End Sub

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
        ' Serial number and version requests lock the buttons instead of showing the hourglass, so
        ' no second device command can be started while the device responds.
        DisableAllButtons()
        m_oInterlock.DisplaySerialNumbers()
        EnableAllButtons()
    End Sub

    Private Sub VersionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutVersion.Click
        DisableAllButtons()
        m_oInterlock.DisplayFirmwareVersions()
        EnableAllButtons()
    End Sub
    Private Sub UpdateFirmwareToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tbutUpdateFirmware.Click
        Showhourglass(Me, True)
        DisableAllButtons()

        Dim frrRepo As UnifiedBusiness.FirmwareRevision.FirmwareRevisionRepository = Nothing
        ' The repository lookup comes first: if the firmware revisions load, the device is checked
        ' against them; if not, a status message is posted on the device instead.
        If UnifiedLocalRepositoryManager.GetFirmwareRevisionsFromRepository(frrRepo) Then
            m_oInterlock.CheckForFirmwareUpdateFromRepository(frrRepo)
        Else
            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient._2154), False)
        End If
        ' This call runs on both branches above, after the repository path has finished.
        m_oInterlock.CheckForFirmwareUpdate(Nothing, Nothing, Nothing)
        EnableAllButtons()
        Showhourglass(Me, False)
    End Sub

    ''' <summary>
    ''' Shared start of a busy click. Callers must turn the hourglass off and re-enable the buttons
    ''' themselves.
    ''' </summary>
    Private Sub ButtonClickBegin()
        Showhourglass(Me, True)
        DisableAllButtons()
    End Sub

    ''' <summary>
    ''' If Connect throws, the device is disconnected, and the connect button is re-enabled only
    ''' when m_bConnected shows no connection. The exception is logged rather than shown. Finally
    ''' resets only the hourglass.
    ''' </summary>
    Private Sub ConnectButtonClick()
        Try
            ButtonClickBegin()
            butConnect.Enabled = False
            Connect()
        Catch ex As Exception
            Disconnect(True)
            butConnect.Enabled = Not m_bConnected
            m_oClientData.LogException(ex, False)
        Finally
            Showhourglass(Me, False)
        End Try
    End Sub

    Private Sub butConnect_Click(sender As Object, e As EventArgs) Handles butConnect.Click
        ' The exit button is disabled before connecting, so the form cannot be left mid-connect;
        ' it is not re-enabled here.
        butExitDebug.Enabled = False
        ConnectButtonClick()
    End Sub

    ''' <summary>
    ''' Each tick checks the login. Once it is invalid, the form is closed and disposed and the
    ''' timer is stopped. Any exception is swallowed, so a tick never raises.
    ''' </summary>
    Private Shadows Sub m_tUserSessionTimer_Tick(sender As Object, e As EventArgs) Handles m_tUserSessionTimer.Tick
        Try
            If Not m_oClientData.isLoginValid Then
                Me.Close()
                Me.Dispose(True)
                m_tUserSessionTimer.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs the same login check as the timer when the form first appears, so an expired session
    ''' never gets a usable form.
    ''' </summary>
    Private Shadows Sub fDebug_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            If Not m_oClientData.isLoginValid Then
                Me.Close()
                Me.Dispose(True)
                m_tUserSessionTimer.Enabled = False
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Compares case-insensitively by upper-casing both sides; for example "eventlog" matches a
    ''' FieldName of "EventLog".
    ''' </summary>
    Public Shared Function CompareError(Item As cValidationError, value As String) As Boolean
        Return Item.FieldName.ToUpper = value.ToUpper
    End Function


    Private Function EligibleForDeinstall(ByVal dtProgEndDt As Date, ByVal sDLNum As String, ByVal iStateOfConvictionID As Integer) As Boolean
        ' The eligibility object is chosen from the state string of the conviction state ID. When
        ' that state needs no deinstall check, True is returned without touching the device.
        Dim sharedProgEligibilityBase As SharedProgramEligibility_Base = SharedBusi.ProgramEligibility.SharedProgramEligibilityFactory.GetProgramEligibilityObject(cProgramEligibility.StateOfConvictionIDToString(iStateOfConvictionID))
        If Not sharedProgEligibilityBase.RequiresDeinstallCheck Then
            Return True
        End If


        Dim dataDR As New SharedBusi.ProgramEligibility.SharedProgramEligibilityHelper.SharedProgramEligibility_DeinstallDR
        Dim oEventLogDR As cEventlogFileDR = New cEventlogFileDR


        Dim oEventLog As cEventLogSerializable = New cEventLogSerializable
        Dim result As Device.eEventLogDownloadResult
        ' If the event log cannot be downloaded, the user decides: Yes allows the deinstall, No
        ' blocks it.
        result = Me.m_oInterlock.GetEventLog(oEventLog, oEventLogDR, False, True, True, False)
        If result <> Device.eEventLogDownloadResult.SUCCESS Then
            If MsgBox(Me.m_oClientData.LangResource.GetTextC(ResTextClient._2667), MsgBoxStyle.YesNo,
                      Me.m_oClientData.LangResource.GetTextC(ResTextClient._2668)) = MsgBoxResult.Yes Then
                Return True
            Else
                Return False
            End If
        Else
            dataDR.EventsToCheck = New List(Of SharedProgramEligibilityHelper.DeviceEvent)
            ' Detail records from oEventLogDR are used when present. Otherwise the serializable
            ' events are used, and their dates are cut to the date part, while detail records keep
            ' EventTime as given.
            If oEventLogDR.EventLogDetails IsNot Nothing Then
                For Each Event_ As cEventlogFileDetailDR In oEventLogDR.EventLogDetails
                    dataDR.EventsToCheck.Add(New SharedBusi.ProgramEligibility.SharedProgramEligibilityHelper.DeviceEvent(Event_.EventType, Event_.EventValue, Event_.EventTime))
                Next
            Else
                For Each Event_ As SerializableEventLogDetailItem In oEventLog.Events
                    dataDR.EventsToCheck.Add(New SharedBusi.ProgramEligibility.SharedProgramEligibilityHelper.DeviceEvent(Event_.EventCode, Event_.EventValue, Event_.EventDate.Date))
                Next
            End If

            ' The eligibility object receives the state's violation codes, the DL number and the
            ' program end date along with the events.
            dataDR.ViolationEventCodes = cProgramEligibility.GetDeinstallViolationCodes(iStateOfConvictionID)
            dataDR.sDriversLicense = sDLNum
            dataDR.ProgramEndDate = dtProgEndDt
            Dim eEligibilityResult = sharedProgEligibilityBase.EligibleForDeinstall(dataDR)

            ' PASSFAILEDEVENTS has an empty case and falls to the final Return True. NO_EVENT_LOG
            ' and PASSEDCLEANPROGRAM both end in a Yes/No prompt whose answer is returned.
            Select Case eEligibilityResult
                Case SharedProgramEligibilityHelper.eDeinstallEligibilityResult.PASSFAILEDEVENTS
                Case SharedProgramEligibilityHelper.eDeinstallEligibilityResult.NO_EVENT_LOG
                    If MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient._2669) & dataDR.ProgramEndDate & m_oClientData.LangResource.GetTextC(ResTextClient._2670), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient._2668)) = MsgBoxResult.Yes Then
                        Return True
                    Else
                        Return False
                    End If
                Case SharedProgramEligibilityHelper.eDeinstallEligibilityResult.PASSEDCLEANPROGRAM
                    ' For a clean-program result, the local client's program end date is set to
                    ' the date part of dataDR.ProgramEndDate and saved as an offline client
                    ' manifest item before the user is asked.
                    Dim oClient As cClient = m_oClientData.GetClientLocal(m_iClientID, m_iClientLocationID)

                    oClient.ProgEndDate = dataDR.ProgramEndDate.Date
                    DebugPrint(m_oClientData.LangResource.GetTextC(ResTextClient._3350) & oClient.ClientID & m_oClientData.LangResource.GetTextC(ResTextClient._3351) & oClient.ProgEndDate)
                    m_oClientData.GetManifestWork().SaveManifestObject(ManifestItemType.CLIENTOFFLINE, oClient, Nothing)

                    Dim stringforPresentation As String = ""
                    For Each item As SharedProgramEligibilityHelper.DeviceEvent In dataDR.out_ViolationEvents
                        ' Each violation event returned by the eligibility object becomes one
                        ' line, "description - date", separated by vbCr.
                        stringforPresentation &= UnifiedLocalRepository.EventLog.EventDescription(item.EventCode) & " - " & item.EventDt & vbCr
                    Next
                    If MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient._2671) & vbCr & vbCr & stringforPresentation & vbCr & m_oClientData.LangResource.GetTextC(ResTextClient._2672) & dataDR.ProgramEndDate.Date & m_oClientData.LangResource.GetTextC(ResTextClient._2670), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient._2668)) = MsgBoxResult.Yes Then
                        Return True
                    Else
                        Return False
                    End If
            End Select
            ' Reached by PASSFAILEDEVENTS and by any result not handled above.
            Return True

        End If
    End Function
    ''' <summary>
    ''' Only acts when the jurisdiction is DL_FLORIDA and the config is in production mode;
    ''' otherwise it returns True. The license status call fills validationList and may set
    ''' stateSpecificFail, and both drive the rest of the method.
    ''' </summary>
    Public Function VerifyProgramEligibility(nServiceType As EventLogServiceID) As Boolean


        'check DL status
        'check EventLog for FailTamper, FailBrac, FailFourHourBrac, FailRetest, Fail Parallel Sensor, or TStart if there is no start event.
        'Not dealing with other states at this point.
        Dim stateSpecificFail As Boolean
        Dim retValue As Boolean

        If Me.m_oClientData.GetJurisdictionID = JurisdictionID.DL_FLORIDA AndAlso Me.m_oClientData.m_oAppConfig.isConfigModeProd Then
            Dim validationList As New List(Of cValidationError)
            Me.m_oClientData.GetOntarioLicenseStatus(m_sDLNUm, validationList, stateSpecificFail, nServiceType)
            ' RANDOM service adds event log and vehicle count rules on top of the license check.
            If nServiceType = EventLogServiceID.RANDOM Then

                ' If clients has only one vehicle skip the next four hours test.
                Dim vehicleCount = m_oClientData.GetClientVehicleCount(m_iClientID, m_iClientLocationID)
                ' The event log is searched when there are no validation errors and exactly one
                ' vehicle, or when the license check flagged a state-specific fail.
                If (validationList.Count <= 0 And vehicleCount = 1) Or stateSpecificFail Then

                    'Check eventlog for fails
                    Dim oEventLogDR As cEventlogFileDR = New cEventlogFileDR
                    Dim oEventLog As cEventLogSerializable = New cEventLogSerializable
                    Dim result As Device.eEventLogDownloadResult

                    ' Unlike the deinstall check, a failed download here blocks: a message is
                    ' shown and False is returned.
                    result = Me.m_oInterlock.GetEventLog(oEventLog, oEventLogDR, False, True, True, False)
                    If result <> Device.eEventLogDownloadResult.SUCCESS Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient._2673), MsgBoxStyle.Critical _
                                 , m_oClientData.LangResource.GetTextC(ResTextClient._2674))
                        Return False
                    End If

                    Dim bEventLogFail = False
                    Dim EventLogReports As New BELVIZA.cONReport

                    ' Or, not OrElse, is used, so all five searches run even after one finds a
                    ' fail.
                    If EventLogReports.SearchForBracFails(oEventLogDR) Or
                        EventLogReports.SearchForBracFourHourFails(oEventLogDR) Or
                        EventLogReports.SearchForRetestFails(oEventLogDR) Or
                        EventLogReports.SearchForRetestSkips(oEventLogDR) Or
                        EventLogReports.SearchForTampers(oEventLogDR) Then
                        bEventLogFail = True
                    End If

                    ' A fail adds an EventLog error and marks the result state-specific. A clean
                    ' log returns True at once, skipping the later checks even if the license
                    ' check had set stateSpecificFail.
                    If bEventLogFail Then
                        validationList.Add(New cValidationError("EventLog", m_oClientData.LangResource.GetTextC(ResTextClient._2675)))
                        stateSpecificFail = True
                    Else
                        Return True
                    End If
                End If

                ' Any SubCategory error lets the service proceed.
                If validationList.Where(Function(x) x.FieldName = "SubCategory").ToList.Count > 0 Then
                    Return True
                End If
                If stateSpecificFail = False Then
                    If vehicleCount = 1 Then
                        validationList.Add(New cValidationError("VehicleCount", m_oClientData.LangResource.GetTextC(ResTextClient._2676)))
                        stateSpecificFail = True
                    Else
                        Return True
                    End If
                End If

            End If


            ' Without a state-specific fail, any errors are shown and block with False. With one,
            ' extra text is appended and a Yes/No override follows: No returns False, Yes falls
            ' through to True.
            If validationList.Count > 0 Then
                Dim strMsgBoxText = cValidationError.ToStringCollection(validationList, vbCrLf)
                If Not stateSpecificFail Then
                    MsgBox(strMsgBoxText,
                           MsgBoxStyle.Exclamation, "CydeZo Plus Client" & m_oClientData.LangResource.GetTextC(ResTextClient._2677))
                    Return False
                Else
                    strMsgBoxText &= vbCrLf & m_oClientData.LangResource.GetTextC(ResTextClient._2678) & vbCrLf
                    MsgBox(strMsgBoxText,
                           MsgBoxStyle.Exclamation, "CydeZo Plus Client" & m_oClientData.LangResource.GetTextC(ResTextClient._2677))
                    If MsgBoxResult.No = MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient._2679), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient._2680)) Then
                        Return False
                    End If
                End If
            End If
        End If

        Return True

    End Function
    ''' <summary>
    ''' Returns True without doing anything when there is no local client, the DL state is not CO,
    ''' the program is REGISTRATION or the client is offline.
    ''' </summary>
    Private Function PostInstallLikeServiceCOInstallCheck() As Boolean
        'This is normal service - we are basically going to make a call and check for a CO registration, and then sync that with the Registration program
        'and update the reinstall date/coupon amount.  We don't want to block.

        DebugPrint("Called PostInstallLikeServiceCOInstallCheck")

        Dim oClient = Me.m_oClientData.GetClientLocal(m_iClientID, m_iClientLocationID)
        If oClient Is Nothing Then
            Return True
        End If

        If oClient.DLState <> "CO" Then
            Return True
        End If

        If oClient.ProgramTypeID = ProgramTypeID.REGISTRATION Then
            Return True
        End If

        If Not Me.m_oClientData.IsOnline Then
            Return True
        End If

        Dim service = Me.m_oClientData.Plus2WebService

        ' Credentials and the second URL come from app settings; the first URL is the endpoint
        ' address of the existing web service client.
        Dim username As String = ConfigurationManager.AppSettings("WSUserName")
        Dim password As String = ConfigurationManager.AppSettings("WSPassword")

        Dim FilesAffected_ As New List(Of String)

        ' The URL is taken from the config file of the PlusClient.
        DebugPrint("Making new CO Servicing Compliance object. URL:" & ConfigurationManager.AppSettings("GARNORENWebServicesURL"))
        Dim plusservicing As New ServicingCompliancePlus(username, password, service.Endpoint.Address.ToString, ConfigurationManager.AppSettings("GARNORENWebServicesURL"), m_iVehicleID, CInt(Me.m_oClientData.GetJurisdictionID))
        Dim err As New WebServiceErrors


        Dim coinstallfinancialassistanceamount = 0@

        ' This is the only path that returns False; every other outcome returns True.
        If plusservicing.ClientData Is Nothing Then
            'This is a recheck and the vehicle information is not in our RL.  
            Return False
        End If


        ' The local DL number and the snapshot VIN replace the service's values only when they are
        ' non-empty.
        If Not String.IsNullOrEmpty(oClient.DLNum) Then
            plusservicing.ClientData.DriversLicenseNumber = oClient.DLNum
        End If

        If Not String.IsNullOrEmpty(m_oVehicleSnapshot.VIN) Then
            plusservicing.ClientData.VehicleId = m_oVehicleSnapshot.VIN
        End If

        DebugPrint("Calling GetInterlockVehicles from CO")

        Dim ret = plusservicing.GetInterlockVehicles(err)

        DebugPrint("CO thinks vehicle is installed?: " & CStr(ret))

        ' A False answer means the service has no installed vehicle, so an install is requested
        ' with financial assistance applied. On success, the returned letters are saved into
        ' FilesAffected_ and the assistance amount is kept.
        If ret = False Then

            'Install a vehicle
            Dim installresult As New SharedBusiCommon.COServicingCompliance.InstallResult
            plusservicing.ClientData.FinancialAssistApply = True

            DebugPrint("Sending CO install request.")

            If plusservicing.InstallInterlock(installresult, err) Then
                SaveServicingComplianceDocs(FilesAffected_, installresult.LetterPDF, installresult.FinancialLetterPDF)
                coinstallfinancialassistanceamount = installresult.FinancialAssistanceAmount
            Else
                'Handled by ServicingCompliance internal messages (either errors thrown there or DebugPrint messages)
            End If

        End If

        ' Each saved file is opened through the shell. A failure shows the file path and moves on
        ' to the next file.
        For Each lItem In FilesAffected_
            Try

                System.Diagnostics.Process.Start(lItem)

            Catch ex As Exception
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient._3352) & lItem, MsgBoxStyle.Critical, m_oClientData.LangResource.GetTextC(ResTextClient._3554))
            End Try
        Next

        ' A payment is recorded only for a positive amount; zero only writes a debug line.
        If coinstallfinancialassistanceamount > 0 Then
            DebugPrint("VehicleId=" & plusservicing.ClientData.VehicleId & " Financial assistance amount= " & CStr(coinstallfinancialassistanceamount))


            '* Looks like adding a new payment to the invoice doesn't save the invoice. Just like the financial assistance note.
            Dim existingManifest = Me.m_oClientData.GetManifestWork.LoadManifestIndex(False)
            ' Invoices are taken newest first by TransactionDT. The payment goes on the latest
            ' invoice whose VehicleID matches m_fInvoice, which must be set on this path.
            Dim existingInvoices = existingManifest.Where(Function(x) x.TransactionType = ManifestItemType.INVOICE).OrderByDescending(Function(x) x.TransactionDT).ToList

            For Each removeManifestItemDR In existingInvoices
                ' Invoices that fail to load come back as Nothing and are skipped. Exit For makes
                ' sure only the first matching invoice receives the payment.
                Dim existingInvoice = Me.m_oClientData.GetManifestWork.LoadTransactionObject(Of cInvoice)(removeManifestItemDR)
                If existingInvoice IsNot Nothing Then
                    If existingInvoice.VehicleID = m_fInvoice.VehicleID Then
                        existingInvoice.Payments.Add(New cPayment(-1, "Financial Assistance - State of Colorado", PaymentType.FINCLASSISTANCE, Date.Now, "", coinstallfinancialassistanceamount))
                        Me.m_oClientData.GetManifestWork.SaveManifestObject(ManifestItemType.INVOICE, existingInvoice, Nothing)
                        Exit For
                    End If
                End If
            Next
        Else
            DebugPrint("VehicleId=" & plusservicing.ClientData.VehicleId & " No financial assistance")
        End If

        Return True

    End Function


End Class
