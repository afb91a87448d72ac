' Handles the service-selection form's events and the device checks behind it. Closing is
' marshalled to the UI thread, the engine run type button opens a presenter-driven view, and
' server shutdown events close the browser that sent them. ViewEventlog downloads the device event
' log with progress shown, displays it in a report viewer, and then deletes the temporary images
' and file. EligibleForDeinstall and CameraTypeCheck ask the device or the web service whether a
' deinstall or a unit may go ahead. The conviction-state helpers load and test
' m_oServiceItems.StateOfConvictionID, and ShouldBlockAutoAppointmentForService depends on that
' value.
Imports System.IO
Imports LSA_DeviceCommon
Imports TalvaTix.ViewServiceItemsPresenter
Imports Newtonsoft.Json
Imports PlusBusi
Imports PlusClientData
Imports PlusClientHelper
Imports PlusCommon
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusDeviceHandler.Device
Imports PlusDomain
Imports PlusResource
Imports PlusWebCommon
Imports SharedBusi.ProgramEligibility
Imports SharedBusi.ProgramEligibility.SharedProgramEligibilityHelper
Imports UnifiedBusiness.FirmwareRevision

Partial Public Class fQS_ServiceSelect
    Inherits System.Windows.Forms.Form

    'variables 

#Region "Event handlers"
    ''' <summary>
    ''' Sender is late bound, so any control or form with InvokeRequired, Invoke, Hide and Close can
    ''' be passed.
    ''' </summary>
    Private Sub Handle_CloseServiceForm(ByVal sender As Object)
        ' When called from a worker thread, the method re-enters itself on the UI thread through
        ' Invoke, so Hide and Close only run on the thread that owns the form.
        If sender.InvokeRequired Then
            Dim d As New CloseServiceForm_Handler_Callback(AddressOf Handle_CloseServiceForm)
            sender.invoke(d, New Object() {sender})
        Else
            sender.Hide()
            sender.close()
        End If
    End Sub
#End Region

#Region "Buttons"
    Private Sub butChangeEngineRunType_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butChangeEngineRunType.Click

        ' The view gets the client data and the presenter gets the device, and ShowView starts the
        ' interaction, so the view is never shown directly here.
        Dim view As New fEngineRunType(m_oClientData)
        Dim _Presenter As New EngineRunTypePresenter(view, m_oDevice)
        _Presenter.ShowView()

    End Sub
#End Region

    ' Note that ServicePayment IDs do not match ServiceIDs, so they need to be crossed
    Private Function ServiceIDToServicePaymentID(iServiceID As Integer) As Integer

        ' Several service IDs share a payment ID: 3, 4, 18 and 105 all give 1, while 1 gives 3.
        ' Any ID not listed falls through the Select and returns the Integer default of 0.
        Select Case iServiceID
            Case 1
                Return 3
            Case 3
                Return 1
            Case 4
                Return 1
            Case 18
                Return 1
            Case 105
                Return 1
            Case 28
                Return 9
            Case 8
                Return 4
            Case 20
                Return 8
            Case 52
                Return 2
        End Select
    End Function

    Private Sub Handle_ServerEvent(ByVal sEvent As String, ByVal sEventArgs As Array, ByVal oSendingBrowser As fWebBrowser)

        ' Only the Shutdown event is acted on, and every other event string is ignored.
        Select Case sEvent

            Case JQESDeviceServerEvent.Shutdown
                oSendingBrowser.Hide()
                oSendingBrowser.Close()

        End Select
    End Sub

    Private Function ViewEventlog(ByVal bClearFromDevice As Boolean, ByVal bServicePreviewMode As Boolean, ByVal bDownloadPhotos As Boolean, ByVal bShowLastImage As Boolean) As Boolean

        ' Returns False only when access is denied. Every path past this check returns True, even
        ' when the download fails.
        If Not m_oClientData.HasToken(SecTokID.AllowEventLogAccess) Then
            m_fMain.ShowStatus(m_oClientData.LangResource.GetTextC(ResTextClient.ACCESS_DENIED))
            Return False
        End If

        ' Images are requested when the jurisdiction requires a camera or the service items fall
        ' in a camera fee group.
        Dim bWithImages As Boolean = (m_oClientData.GetJurDO().CameraRequired OrElse m_oServiceItems.InCameraFeeGroupType)
        Dim bSuccess As Boolean
        Dim sEventLogFile As String
        'get eventlog file
        AddHandler m_oDevice.UpdateProgress, AddressOf m_oPBPresenter.UpdateProgress
        ' The progress handler is attached just for this call and removed straight after, so
        ' progress updates reach the presenter only while the download runs. The download counts
        ' as a success for any result other than Failed.
        bSuccess = (m_oDevice.DownloadEventLog(0, bClearFromDevice, sEventLogFile, bServicePreviewMode, True, True, False, Nothing, False, bWithImages, bShowLastImage).result <> LSA_DeviceCommon.eEventLogDLResult.Failed)
        RemoveHandler m_oDevice.UpdateProgress, AddressOf m_oPBPresenter.UpdateProgress

        ' When no file path came back, this waits 5 seconds before going on to the failure
        ' message.
        If String.IsNullOrWhiteSpace(sEventLogFile) Then System.Threading.Thread.Sleep(5000)

        If bSuccess AndAlso (Not String.IsNullOrWhiteSpace(sEventLogFile)) Then
            ' The report definition check only writes to the log. The viewer is shown whether or
            ' not the file exists or opens.
            If Not System.IO.File.Exists(Path.Combine(m_oClientData.GetSSRSDir(), "Eventlog_Summary_Offline.rdl")) Then
                m_oClientData.WriteLLF(Path.Combine(m_oClientData.GetSSRSDir(), "Eventlog_Summary_Offline.rdl") + " was not found.")
            Else
                Try
                    System.IO.File.Open(Path.Combine(m_oClientData.GetSSRSDir(), "Eventlog_Summary_Offline.rdl"), FileMode.Open, FileAccess.Read).Dispose()
                    m_oClientData.WriteLLF(Path.Combine(m_oClientData.GetSSRSDir(), "Eventlog_Summary_Offline.rdl") + " can be open and read.")
                Catch ex As Exception
                    m_oClientData.WriteLLF(Path.Combine(m_oClientData.GetSSRSDir(), "Eventlog_Summary_Offline.rdl") + " cannot be opened. Unable to display the invoice.")
                End Try
            End If

            '21777
            Dim reportViewer As MelmeVan.fSSRS_ReportViewer
            ' The two-argument constructor is used only when photos are to be downloaded.
            If bDownloadPhotos Then
                reportViewer = New MelmeVan.fSSRS_ReportViewer(True, True)
            Else
                reportViewer = New MelmeVan.fSSRS_ReportViewer(True)
            End If

            With reportViewer
                .ClientFirstName = m_oServiceItems.ClientFirstName
                .ClientLastName = m_oServiceItems.ClientLastName
                .client = m_oClientData
                ' A device that caches event logs supplies the cached log. Otherwise the
                ' downloaded file is read, decrypted and deserialized, so the file must hold
                ' encrypted JSON.
                If m_oDevice.SupportsEventlogCaching Then
                    .eventlog = m_oDevice.m_oEventLogCache
                Else
                    .eventlog = JsonConvert.DeserializeObject(Of cEventLogSerializable)(cCrypt.Decrypt(IO.File.ReadAllText(sEventLogFile)))
                End If
                .odometer = m_oDevice.Odometer
            End With
            'ssrs report       rpt "Eventlog_Summary_Offline.rdl" 
            reportViewer.ShowDialog(Me)
            'invoice images need to be deleted for eventlog previews especially, 
            'otherwise 2 down/uploads will not work.
            '21777
            For Each image In reportViewer.images
                ' Images are removed after the dialog closes because, per the existing note,
                ' leftover files stop a second download and upload from working.
                If System.IO.File.Exists(image.FilePath) Then
                    System.IO.File.Delete(image.FilePath)
                End If
            Next

            If reportViewer.ClientImageFileName <> "" AndAlso System.IO.File.Exists(reportViewer.ClientImageFileName) Then
                System.IO.File.Delete(reportViewer.ClientImageFileName)
            End If
            reportViewer.Dispose()
            ' The local event log file is deleted only when the log was not cleared from the
            ' device.
            If bClearFromDevice = False Then
                FileUtil.FileDelete(sEventLogFile)
                sEventLogFile = ""
            End If


            'event log failed
        Else
            ' In preview mode the tech gets a Yes/No prompt. Otherwise a plain OK message is
            ' shown.
            If bServicePreviewMode Then
                If MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.EVENTLOG_DOWNLOAD_FAILED), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient.EVENTLOG_DOWNLOAD_FAILED_MSGBOXT)) = MsgBoxResult.Yes Then
                    sEventLogFile = ""
                End If
            Else
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.EVENTLOG_DOWNLOAD_FAILED), m_oClientData.LangResource.GetTextC(ResTextClient.EVENTLOG_DOWNLOAD_FAILED_MSGBOXT), MessageBoxButtons.OK)
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Loads the conviction state only when none is set (zero or less) and a real vehicle ID is
    ''' given. An already set state is never overwritten.
    ''' </summary>
    Private Sub EnsureConvictionStateLoaded(ByVal iVehicleID As Long)
        'fix for Growth 508.  On opening a service directly from a Repair or Deinstall appointment.
        If m_oServiceItems.StateOfConvictionID <= 0 AndAlso iVehicleID > 0 Then
            Dim vi As cVehicleItemDR = Nothing
            ' The local vehicle lookup goes through WSUtils.WSRetry with 3 and 3000. The state is
            ' copied only when that call reports success, so vi is never read on failure.
            If WSUtils.WSRetry(Sub() vi = m_oClientData.GetVehicleLocal(iVehicleID), 3, 3000) Then
                m_oServiceItems.StateOfConvictionID = vi.ConvictionStateID
            End If
        End If
    End Sub

    Private Function IsMAConvictionState() As Boolean
        ' Only conviction state MA gives True here.
        Return m_oServiceItems.StateOfConvictionID = PlusDomain.RegionID.MA_STATE
    End Function

    Private Function ShouldBlockAutoAppointmentForService(ByVal iServiceType As Integer) As Boolean
        Dim bShouldBlockAutoAppointment As Boolean
        ' Only service types 1, 13 and 28 can be blocked. For example, type 13 in an MA conviction
        ' state returns True, type 13 elsewhere returns False, and type 5 returns False in any
        ' state.
        bShouldBlockAutoAppointment = (iServiceType = 1 OrElse iServiceType = 13 OrElse iServiceType = 28)

        If bShouldBlockAutoAppointment = False Then
            Return False
        End If

        Return IsMAConvictionState()
    End Function

    ''' <summary>
    ''' Performs Deinstall eligibility checks and shows messages to the tech
    ''' </summary>
    ''' <param name="dtProgEndDt"></param>
    ''' <param name="sDLNum"></param>
    ''' <param name="iStateOfConvictionID"></param>
    ''' <returns></returns>
    ''' <remarks>This was moved this out of the presenter</remarks>
    Private Function EligibleForDeinstall(ByVal dtProgEndDt As DateTime, ByVal sDLNum As String, ByVal iStateOfConvictionID As Integer) As Boolean
        ' The eligibility rules are chosen by the conviction state's string form. States whose
        ' rules need no deinstall check return True at once.
        Dim oPR = SharedProgramEligibilityFactory.GetProgramEligibilityObject(Plusbusi.cProgramEligibility.StateOfConvictionIDToString(iStateOfConvictionID))

        If Not oPR.RequiresDeinstallCheck() Then
            Return True
        End If

        Dim p1 As New SharedProgramEligibility_DeinstallDR
        Dim eFileDR As New cEventlogFileDR
        Dim eData As New cEventLogSerializable

        ' If the event log cannot be fetched, the tech decides: answering Yes to the failure
        ' prompt lets the deinstall go ahead.
        If m_oDevice.GetEventLog(eData, eFileDR, False, True, True, False) <> eEventLogDownloadResult.Success Then
            Return MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.EVENTLOG_DOWNLOAD_FAILED), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient.EVENTLOG_DOWNLOAD_FAILED_MSGBOXT)) = MsgBoxResult.Yes
        End If

        'Eligibility uses start up & shut down event codes for deinstall
        p1.EventsToCheck = New List(Of DeviceEvent)
        ' Detail rows from the file record take priority. Otherwise the deserialized events are
        ' used, with their timestamps cut to the date alone.
        If eFileDR.EventLogDetails IsNot Nothing Then
            For Each dr In eFileDR.EventLogDetails
                p1.EventsToCheck.Add(New DeviceEvent(dr.EventType, dr.EventValue, dr.EventTime))
            Next
        Else
            For Each oEvent In eData.Events
                p1.EventsToCheck.Add(New DeviceEvent(oEvent.EventCode, oEvent.EventValue, oEvent.EventDate.Date))
            Next
        End If

        p1.ViolationEventCodes = cProgramEligibility.GetDeinstallViolationCodes(iStateOfConvictionID)
        p1.sDriversLicense = sDLNum
        p1.ProgramEndDate = dtProgEndDt

        Dim result = oPR.EligibleForDeinstall(p1)


        ' Eligible returns True. The unknown-duration and locally-eligible results ask the tech to
        ' confirm. Any other result falls through to the final Return True.
        Select Case result
            Case eDeinstallEligibilityResult.Eligible
                Return True
            Case eDeinstallEligibilityResult.ProgramDurationUnknown
                Return (MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ENTER_PROGRAM_END_DATE_MSG) & p1.ProgramEndDate & m_oClientData.LangResource.GetTextC(ResTextClient.YES_NO_MSG), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient.BTN_WAIT_DURATION_EXPIRED)) = MsgBoxResult.Yes)
            Case eDeinstallEligibilityResult.LocalEligible
                'info will sync after deinstall service completes and will update cal due date on installs from active locations.
                Dim oClientLocal As cClient = m_oClientData.GetClientLocal(m_oServiceItems.ClientID, m_iLocationID)
                ' The estimated end date is saved to the local client record through the manifest,
                ' using 0 as the manifest ID, before the tech is asked.
                If Not oClientLocal Is Nothing Then
                    oClientLocal.ProgEndDate = p1.ProgramEndDate.Date
                    m_oClientData.GetManifestWork().SaveManifestObject(ManifestItemType.tblClient, oClientLocal, 0) 'No Manifest for QS so use 0
                End If
                Dim sEvents As String = ""
                ' Builds one line per violation event, showing its description and time, separated
                ' by carriage returns, for the confirmation message.
                For Each oDeviceEvent In p1.out_ViolationEvents
                    sEvents &= UnifiedLocalRepository.EventLog.EventDescription(oDeviceEvent.EventCode) & " - " & oDeviceEvent.EventDt & vbCr
                Next
                Return (MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.LOCALLY_ELIGIBLE_MSG) & vbCr & vbCr & sEvents & vbCr & m_oClientData.LangResource.GetTextC(ResTextClient.ESTIMATED_PROGRAM_END_DT_MSG) & p1.ProgramEndDate.Date & m_oClientData.LangResource.GetTextC(ResTextClient.YES_NO_MSG), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient.BTN_WAIT_DURATION_EXPIRED)) = MsgBoxResult.Yes)
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Each call reloads m_oServiceableDeviceTypes from the web service for the current
    ''' jurisdiction, replacing the field's previous contents, and then makes a second call to get
    ''' the serial number's unit type.
    ''' </summary>
    Function CameraTypeCheck(sSerialNumber As String) As Boolean

        'code to check the camera type is compatible for the region.
        m_oServiceableDeviceTypes = JsonConvert.DeserializeObject(Of List(Of cUnit_RegionUnitTypeBrandServiceXrefDR))(m_oClientData.LSWebService.GetUnitTypesForJurisdiction(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID))

        ' identify unit type
        Dim iUnitTypeID As Integer = m_oClientData.LSWebService.IID_GetUnitType(sSerialNumber, m_oClientData.GetJurisdictionID)

        ' Returns True as soon as any serviceable entry has the same unit type ID. If the list has
        ' no match, it returns False.
        For Each dr In m_oServiceableDeviceTypes
            If dr.UnitTypeID = iUnitTypeID Then
                Return True
            End If
        Next

        Return False

    End Function
End Class
