Imports System.Threading
Imports System.IO
Imports ComponentGo.Calendars
Imports System.Deployment.Application
Imports System.ServiceModel
Imports SharedBusi
Imports SharedBusiCommon
Imports PlusBusi
Imports PlusCommon
Imports PlusDeviceHandler
Imports PlusDataTransfer
Imports LSA_DeviceCommon
Imports PlusClientData
Imports PlusClientHelper
Imports PlusWebCommon
Imports System.Configuration
Imports System.Web.Services
Imports PlusDomain
Imports PlusResource
Imports System.Linq

Partial Public Class fServiceR
    Inherits System.Windows.Forms.Form

    ' Cached serial numbers for the camera/relay, captured while the devices
    ' were connected, so we can prefer this captured pair at install postback.

    ' Helper function to force a start service time diff check
    Public Function CheckServiceTimeDifference() As Boolean
        ' If start time is empty, set it to current time
        If m_dStartServiceDT = Nothing Then
            ' A DateTime compared with Nothing matches its default value, so the first call starts
            ' the clock and can never warn.
            m_dStartServiceDT = Now()
        End If

        ' DateDiff counts minute boundaries crossed, not elapsed time, so 10:00:59 to 11:59:00
        ' already counts as 119 and warns.
        If Math.Abs(DateDiff(DateInterval.Minute, m_dStartServiceDT, Now())) >= 119 Then
            Dim sMsg As String = m_oClientData.LangResource.GetTextC(ResTextClient.BELLAVO_60) & 120 & m_oClientData.LangResource.GetTextC(ResTextClient.BELLAVO_61) & vbNewLine & vbNewLine
            sMsg &= m_oClientData.LangResource.GetTextC(ResTextClient.BELLAVO_62) & m_dStartServiceDT.ToShortDateString & " " & m_dStartServiceDT.ToShortTimeString & vbNewLine
            sMsg &= m_oClientData.LangResource.GetTextC(ResTextClient.BELLAVO_63) & Now().ToShortDateString & " " & Now.ToShortTimeString
            ' if user starts service > 23 hours ago
            If Math.Abs(DateDiff(DateInterval.Hour, m_dStartServiceDT, Now())) >= 23 Then
                sMsg &= vbNewLine & vbNewLine & m_oClientData.LangResource.GetTextC(ResTextClient.BELLAVO_64) & vbNewLine
            Else
                sMsg &= vbNewLine & vbNewLine & m_oClientData.LangResource.GetTextC(ResTextClient.BELLAVO_65) & vbNewLine
            End If
            MsgBox(sMsg, MsgBoxStyle.OkOnly)
        End If

        ' The function always returns True, whether or not it showed a warning.
        Return True
    End Function

    ' Validate the event log data before the service is started
    Private Function ValidateBeforeService() As Boolean
        Dim oBusiEventLog As cEventLog = cPlusBusiBase.Create(Of cEventLog)(m_oClientData.GetJurInfo())
        Dim lstSkipFields As New List(Of String)

        ' Removal services skip the appointment and next-service-date checks.
        If m_iEventLogServiceID = EventLogServiceID.FinalRemoval Or m_iEventLogServiceID = EventLogServiceID.Removal Then
            lstSkipFields.Add("AppointmentID")
            lstSkipFields.Add("NextServiceDate")
        End If

        Dim oEventLogDR As cEventLogDR = GetEventLogHeader("")
        Dim lstErrors As List(Of cValidationError) = oBusiEventLog.ValidateBeforeService(lstSkipFields, oEventLogDR)
        If lstErrors.Count <= 0 Then
            Return True
        End If

        Dim sErrors As String = cValidationError.ToStringCollection(lstErrors, vbNewLine)
        Dim oErrorLog As ErrorLogDO

        'A single mileage error can be corrected by entering the odometer reading
        If lstErrors.Count = 1 And lstErrors(0).FieldName = "Mileage" Then
            Dim iParsed As Long = 0
            ' Cancel or non-numeric input becomes -1, and the default "0" is also outside 1 to
            ' 999999, so both fall through to the error path. An accepted value returns True
            ' without revalidating.
            Dim iOdometer As Long = If(Long.TryParse(InputBox(lstErrors(0).ErrorMessage, m_oClientData.LangResource.GetTextC(ResTextClient.BELLAVO_66), "0"), iParsed), iParsed, -1)
            If iOdometer >= 1 And iOdometer <= 999999 Then
                m_iOdometer = CInt(iOdometer)
                Return True
            End If
        End If

        sErrors = sErrors & vbNewLine & vbNewLine & m_oClientData.LangResource.GetTextC(ResTextClient.BELLAVO_67)
        MsgBox(sErrors, MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.BELLAVO_66))

        ' The event log header JSON goes only to the error log, not to the message box shown
        ' before it.
        sErrors &= "data:"
        sErrors &= PlusBusiCommon.cObject.ToJSON(oEventLogDR)
        oErrorLog = New ErrorLogDO
        oErrorLog.ErrorMessage = m_oClientData.LangResource.GetTextC(ResTextClient.BELLAVO_66)
        oErrorLog.ErrorString = sErrors
        m_oClientData.LogError(oErrorLog)

        Return False
    End Function

    ' Showing solution information
    Private Sub m_oGenSettings_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        If e.PropertyName IsNot Nothing AndAlso e.PropertyName = "SolutionBlows" Then
            ' The handle must exist before Invoke or BeginInvoke can marshal to the UI thread.
            If Not Me.IsHandleCreated AndAlso Not Me.IsDisposed Then
                Me.CreateHandle()
            End If
            Dim oMethod As Action = Sub()
                                        Me.lblCurrentBlows.Text = m_oClientData.SettingsGeneral.SolutionBlows.ToString
                                    End Sub
            ' Off the UI thread the label update is queued asynchronously. On the UI thread Invoke
            ' runs it immediately.
            If Me.InvokeRequired Then
                Me.BeginInvoke(oMethod)
            Else
                Me.Invoke(oMethod)
            End If
        End If
    End Sub

    Private Sub tbutSolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutSolution.Click
        Dim oForm As New fSolution(m_fMainForm, m_oClientData)

        oForm.ShowDialog(Me)
    End Sub

    Private Sub VerifyProgramStart()
        Dim oBusiClient As cClient = cPlusBusiBase.Create(Of cClient)(m_oClientData.GetJurInfo())
        If oBusiClient.VerifyProgramStart() Then
            Dim oFormProgram As fVerifyProgramStart
            oFormProgram = New fVerifyProgramStart(m_fMainForm, m_oClientData)

            oFormProgram.ClientID = m_iClientID
            oFormProgram.ClientLocationID = m_iClientLocationID
            oFormProgram.ShowDialog(Me)
        End If
    End Sub

    Private Sub PopulateMonitorList(ByVal iClientID As Long, ByVal iLocationID As LocationID)
        'Ck if this client has any monitors that need to offline
        'Monitor list for this client
        Dim lstClientMonitorList As List(Of cClientMonitor_OfflineDR)
        lstClientMonitorList = m_oClientData.GetDataStatic.GetClientMonitorOfflineList(iLocationID)
        ' The location-wide offline list is narrowed to this client.
        lstClientMonitorList = (From oClientMonitor As cClientMonitor_OfflineDR In lstClientMonitorList
                                Where oClientMonitor.ClientID = iClientID).ToList

        Dim lstUsername As List(Of cTupleID) = m_oClientData.GetDataStatic.GetMonitorOfflineList(iLocationID)

        Dim oUser As cTupleID
        Dim lstMonitorNames As List(Of String) = New List(Of String)
        If lstClientMonitorList.Count > 0 Then
            For Each oCM As cClientMonitor_OfflineDR In lstClientMonitorList
                ' Monitors are matched by WebUserID. An unknown user or a blank name is left out
                ' of the list.
                oUser = lstUsername.Where(Function(m) m.ID = oCM.WebUserID).FirstOrDefault
                If oUser IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(oUser.Description) Then
                    lstMonitorNames.Add(oUser.Description)
                End If
            Next
        End If

        'Do not display monitor label if there are no monitors
        lblMonitorList.Visible = lstMonitorNames.Count > 0
        lstMonitor.Visible = lblMonitorList.Visible
        grpMonitors.Visible = lblMonitorList.Visible

        If lstMonitorNames.Count > 0 Then
            ' The list is refilled only when there are names. With none, the controls are hidden
            ' instead.
            lstMonitor.Items.Clear()
            For Each sMonitor As String In lstMonitorNames
                lstMonitor.Items.Add(sMonitor)
            Next
        End If


    End Sub
    Private Function CheckForPrompt(ByVal CheckType As ServiceID) As Boolean
        Dim oPromptRecord As cInvoicePromptRecord = GetPrompt(CheckType)

        If Not oPromptRecord Is Nothing Then
            Dim bMsgPrinted As Boolean = False
            ' A prompt with no No text, no No report and no instant No report is shown as a plain
            ' message, and that counts as printed.
            If String.IsNullOrEmpty(oPromptRecord.NoText) AndAlso String.IsNullOrEmpty(oPromptRecord.ReportTypeNo) _
                AndAlso oPromptRecord.InstantReportNo < 1 Then
                'just print a message
                MsgBox(oPromptRecord.InvoicePromptText + Environment.NewLine + oPromptRecord.JurisdictionalText)
                bMsgPrinted = True
            Else
                'normal prompting and print happens here
                If MsgBox(oPromptRecord.InvoicePromptText + Environment.NewLine + oPromptRecord.JurisdictionalText, MsgBoxStyle.YesNo) = vbYes Then
                    If Not String.IsNullOrEmpty(oPromptRecord.YesText) Then
                        MsgBox(oPromptRecord.YesText, MsgBoxStyle.Information)
                    End If
                    bMsgPrinted = True
                Else
                    If Not String.IsNullOrEmpty(oPromptRecord.NoText) Then
                        MsgBox(oPromptRecord.NoText)
                    End If
                End If
            End If

            'depending on whether msg printed answers if report should be queued
            If Not String.IsNullOrEmpty(oPromptRecord.ReportTypeNo) AndAlso Not bMsgPrinted Then
                'queue the user specified report up for the next printing
                LogReport(oPromptRecord.ReportTypeNo)
            End If

            'special case for Georgia 6 wording
            If oPromptRecord.InstantReportNo > 0 AndAlso Not bMsgPrinted Then
                'print a pre-defined invoice-like report now
                SendReport(oPromptRecord.InstantReportNo)
            End If


            'the following options assume the if printed=true
            If Not String.IsNullOrEmpty(oPromptRecord.ReportTypeYes) Then
                If bMsgPrinted Then
                    LogReport(oPromptRecord.ReportTypeYes)
                End If
            End If
            'special case for Georgia 6 wording
            If oPromptRecord.InstantReportYes > 0 Then
                If bMsgPrinted Then
                    SendReport(oPromptRecord.InstantReportYes)
                End If
            End If

            'if we get to this point and no message was printed, then 
            'for 6-2, go ahead and fail the unit for no/incomplete Calibration
            If Not bMsgPrinted AndAlso (oPromptRecord.JurisdictionID = JurisdictionID.NIDE AndAlso oPromptRecord.InvoicePromptID = 2) Then
                Return True
            ElseIf Not bMsgPrinted AndAlso (oPromptRecord.JurisdictionID = JurisdictionID.NIDE AndAlso oPromptRecord.InvoicePromptID = 1) Then
                Return True
                'for 62-5 handle appropriately
            ElseIf Not bMsgPrinted AndAlso (oPromptRecord.JurisdictionID = JurisdictionID.CT) Then
                Select Case oPromptRecord.InvoicePromptID
                End Select
            Else
                'no other jurisdiction does this by default yet
            End If
        End If

        Return False
    End Function

    Private Function GetPrompt(ByVal iServiceID As ServiceID) As cInvoicePromptRecord
        ' This takes the first prompt for the service at the current location, or Nothing when
        ' there is none.
        Return (From oInfo In m_oClientData.GetDataStatic.GetInvoicePromptList(m_oClientData.GetLocationIDCur()) _
                           Where oInfo.ServiceID = iServiceID).FirstOrDefault
    End Function

    ''' <summary>
    ''' LogReport and SendReport fill the same m_oReport, so whichever runs last determines its
    ''' contents.
    ''' </summary>
    Private Sub LogReport(ByVal ReportType As String)
        If m_oReport Is Nothing Then
            m_oReport = New cInvoiceReportRecordGeneric
        End If

        m_oReport.ClientID = m_iClientID
        m_oReport.JurisdictionID = m_oClientData.GetJurisdictionID()
        m_oReport.ViolationDate = Date.Now()
        m_oReport.ViolationType = ReportType
    End Sub

    Private Sub SendReport(ByVal ReportID As Integer)
        If m_oReport Is Nothing Then
            m_oReport = New cInvoiceReportRecordGeneric
        End If

        ' Instant reports are stored with ClientID 0, unlike queued ones.
        m_oReport.ClientID = 0
        m_oReport.JurisdictionID = m_oClientData.GetJurisdictionID()
        m_oReport.ViolationDate = Date.Now()
        m_oReport.ViolationType = ReportID
    End Sub

    Private Sub fService_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            HideAllButtons()
            Showhourglass(Me, True)

            ' Initialize a new timer to be used to update the Web user's session
            m_tUserSessionTimer = New System.Windows.Forms.Timer()

            ' Set the timer one minute
            m_tUserSessionTimer.Interval = 60000

            ' Set it to enabled
            m_tUserSessionTimer.Enabled = True

            m_kDebugFile = Path.Combine(m_oClientData.DebugLogFolder, "DebugLog.txt")

            ' Need this, otherwise the hour glass will not be displayed while processing takes place
            Application.DoEvents()

            SetupDisplay()

            lblCountDown.Text = ""
            lblTimeTillBlow.Visible = False

            m_oLocationMe = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur())
            If m_oLocationMe Is Nothing Then
                'only use new 
                m_oLocationMe = New cLocationDR
            End If

            ' At least 30 blows are allowed, or 15 in Arizona and Tucson. Beyond that the solution
            ' change dialog is forced.
            Dim minSolutionBlows As Int16 = 30
            If m_oClientData.GetJurisdictionID() = JurisdictionID.Arizona Or m_oClientData.GetJurisdictionID() = JurisdictionID.Tucson Then
                minSolutionBlows = 15
            End If

            If m_oClientData.m_oAppConfig.ConfigMode.ToUpper() = ConfigMode.Production.ToString _
                    OrElse m_oClientData.m_oAppConfig.ConfigMode = ConfigMode.Beta.ToString _
                    OrElse m_oClientData.m_oAppConfig.ConfigMode.ToUpper() = ConfigMode.ProductionFeatureTesting.ToString _
                    OrElse m_oClientData.m_oAppConfig.ConfigMode.ToUpper() = ConfigMode.Development.ToString Then
                ' Any one condition triggers the solution prompt: a solution value differing from
                ' the location's, blows over the minimum (such as 31 of 30), or a solution opened
                ' 8 or more days ago.
                If m_oLocationMe.SolutionValue <> m_oClientData.SettingsGeneral.SolutionValue _
                        OrElse m_oClientData.SettingsGeneral.SolutionBlows > minSolutionBlows _
                        OrElse DateDiff(DateInterval.Day, m_oClientData.SettingsGeneral.SolutionOpenDT, Now()) > 7 Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.EventLog_54), , m_oClientData.LangResource.GetTextC(ResTextClient.BELLAVO_71))
                    Dim oSolution As New fSolution(m_fMainForm, m_oClientData)
                    oSolution.ShowDialog(Me)
                End If
            End If

            lblCurrentBlows.Text = CStr(m_oClientData.SettingsGeneral.SolutionBlows)

            LSA_DeviceCommon.cLSAX.SetEventLogDirectory(m_oClientData.SettingsGeneral.EventLogDirAppData, m_oClientData.SettingsGeneral.LLFDirectory)

            ' The relay fields get the 999999 value and are then hidden, so this value never comes
            ' from user entry.
            txtRelay.Text = "IF999999"
            txtRelay.Visible = False
            cboRelay.Visible = True
            cboRelay.SelectedText = "IF999999"
            txtRelay.Visible = False
            lblRelay.Visible = False
            cboRelay.Visible = False

            DisableAllButtons()
            HideAllButtons()
            EnableShowButton(butConnect, True)

        Catch ex As Exception
            m_oClientData.LogException(ex, False)
            ' The exception is logged and then rethrown so the load still fails, while Finally
            ' always restores the cursor.
            Throw
        Finally
            Showhourglass(Me, False)
        End Try

    End Sub

    ' Returns True for serial values that are undefined sentinels
    ' rather than usable serial numbers.
    Private Shared Function IsPlaceholderSerial(ByVal sSerial As String) As Boolean
        ' Whitespace, any text containing ERROR in any case, or these exact trimmed values count
        ' as placeholders. For example, " error 5 " and "0000000" do, but "00000001" does not.
        If String.IsNullOrWhiteSpace(sSerial) Then Return True
        Dim s As String = sSerial.Trim()
        If s.IndexOf("ERROR", StringComparison.OrdinalIgnoreCase) >= 0 Then Return True
        Return (s = "00000-1" OrElse s = "0000000" OrElse s = "000000" OrElse s = "-1")
    End Function

    ' Snapshot the relay/camera serials while the devices are connected,
    ' so they can be used as a fallback when the install change is recorded.
    Private Sub CaptureSerialCache()
        ' Both caches are cleared first so a serial from an earlier connection cannot carry over.
        ' For an FC100 or no device they stay empty, which disables the fallbacks in
        ' RecordInstallChange.
        m_sSerialRelay = ""
        m_sSerialCamera = ""

        ' Skip a FC100 - its hardware serial switch would make captured
        ' serials unreliable, so the fall-forward logic in write-install
        ' should be a no-op.
        If TypeOf m_oInterlock Is FC100 OrElse m_oInterlock Is Nothing Then Return

        ' Serials are only read while the part reports as connected.
        If m_oInterlock.RelayConnected Then
            Dim sRelay As String = m_oInterlock.RelaySerialNumber
            ' The relay cache also rejects the two 999999 values, which are the same ones the
            ' FC100 relay path skips.
            If Not IsPlaceholderSerial(sRelay) _
                AndAlso Not String.Equals(sRelay.Trim(), "FR999999", StringComparison.OrdinalIgnoreCase) _
                AndAlso Not String.Equals(sRelay.Trim(), "IF999999", StringComparison.OrdinalIgnoreCase) Then
                m_sSerialRelay = sRelay.Trim()
            End If
        End If

        If m_oInterlock.CameraConnected Then
            Dim sCamera As String = m_oInterlock.CameraSerialNumber
            If Not IsPlaceholderSerial(sCamera) Then
                m_sSerialCamera = sCamera.Trim()
            End If
        End If

    End Sub

    Public Sub RecordInstallChange(ByVal changeType As eInstallChangeType, ByVal vehicleId As String)

        Dim sRelaySN As String = ""
        Dim bUsedFallback As Boolean = False
        Dim lstSerials As New List(Of String)

        Dim sHandsetSN As String = m_oInterlock.HandsetSerialNumber.ToUpper()
        ' An FC100 with an empty or ERROR handset records only the stored serial number. No relay
        ' or camera entries are added on this path.
        If (TypeOf m_oInterlock Is FC100 And (sHandsetSN.Contains("ERROR") Or sHandsetSN.Equals(""))) Then
            lstSerials.Add(m_sSerialNumber)
        Else

            ''Install Audit log
            ' When the live handset value is a placeholder sentinel, fall back
            ' to the cached serial number; otherwise the live value is used.

            Dim sHandset As String = m_oInterlock.HandsetSerialNumber
            ' Cached relay and camera serials are only used when the handset itself fell back
            ' here, because both later fallbacks require bUsedFallback.
            If IsPlaceholderSerial(sHandset) AndAlso Not (TypeOf m_oInterlock Is FC100) Then
                ' Fallback only if we have a cached serial AND the cached
                ' value actually validates. Otherwise we should write the
                ' placeholder rather than a fabricated mapping.
                If Not IsPlaceholderSerial(m_sSerialNumber) AndAlso m_oInterlock.ValidateHandsetSerial(m_sSerialNumber.Trim()) Then
                    m_oClientData.WriteLLF("DBG - INSTALLCHG-FALLBACK | ChangeType=" & changeType.ToString() _
                        & " | Live=[" & sHandset & "] | Fallback=[" & m_sSerialNumber.Trim() & "]")
                    lstSerials.Add(m_sSerialNumber.Trim())
                    bUsedFallback = True
                Else
                    m_oClientData.WriteLLF("DBG - INSTALLCHG-UNRESOLVED | ChangeType=" & changeType.ToString() _
                        & " | Live=[" & sHandset & "] | m_sSerialNumber=[" & m_sSerialNumber & "]")
                    lstSerials.Add(sHandset)
                End If
            Else
                If Not IsPlaceholderSerial(m_sSerialNumber) _
                    AndAlso Not String.Equals(sHandset.Trim(), m_sSerialNumber.Trim(), StringComparison.OrdinalIgnoreCase) Then
                    ' Genuine field swap/clone: trust what's on the wire.
                    m_oClientData.WriteLLF("DBG - INSTALLCHG-MISMATCH | ChangeType=" & changeType.ToString() _
                        & " | Live=[" & sHandset & "] | m_sSerialNumber=[" & m_sSerialNumber & "] | writing live value")
                End If
                ' A mismatch between live and stored serials is only logged, and the live value is
                ' still the one written.
                lstSerials.Add(sHandset)
            End If

            ' Relay snapshot: use cached serial if live value is one of our sentinels.
            If bUsedFallback AndAlso m_sSerialRelay <> "" Then
                If Not m_oInterlock.RelayConnected OrElse IsPlaceholderSerial(m_oInterlock.RelaySerialNumber) Then
                    m_oClientData.WriteLLF("DBG - INSTALLCHG-FALLBACK | Component=Relay | ChangeType=" & changeType.ToString() _
                        & " | Live=[" & m_oInterlock.RelaySerialNumber & "] | Cached=[" & m_sSerialRelay & "]")
                    lstSerials.Add(m_sSerialRelay)
                Else
                    ' Use the live value
                    lstSerials.Add(m_oInterlock.RelaySerialNumber)
                End If
            ElseIf m_oInterlock.RelayConnected Then
                lstSerials.Add(m_oInterlock.RelaySerialNumber)
            End If

            'We don't need to handle version 206 vs version 210 installations here as this is done in our interlock objects
            'However we do need to handle the case where we are installing the relay for the FC100
            ' shells.  Even though we have not done an extensive job in setting up the FC100
            If TypeOf m_oInterlock Is FC100 Then
                sRelaySN = m_oInterlock.RelaySerialNumber
                If Not String.Equals(sRelaySN, "IF999999", StringComparison.OrdinalIgnoreCase) AndAlso Not String.Equals(sRelaySN, "FR999999", StringComparison.OrdinalIgnoreCase) Then
                    m_oClientData.WriteLLF("DBG - 100 relay - installing serial " + sRelaySN)
                    lstSerials.Add(sRelaySN)
                Else
                    ' The serial captured before a swap is used once, because it is cleared after
                    ' the records are saved.
                    If m_sRelaySerialBeforeSwap <> "" Then
                        sRelaySN = m_sRelaySerialBeforeSwap
                        lstSerials.Add(sRelaySN)
                    Else
                        m_oClientData.WriteLLF("DBG - Skipping 100 relay install, found serial " + sRelaySN)
                    End If
                End If
            End If

            ' Camera snapshot: use cached serial if live value is a sentinel.
            If bUsedFallback AndAlso m_sSerialCamera <> "" AndAlso Not (TypeOf m_oInterlock Is FC100) Then
                If Not m_oInterlock.CameraConnected OrElse IsPlaceholderSerial(m_oInterlock.CameraSerialNumber) Then
                    m_oClientData.WriteLLF("DBG - INSTALLCHG-FALLBACK | Component=Camera | ChangeType=" & changeType.ToString() _
                        & " | Live=[" & m_oInterlock.CameraSerialNumber & "] | Cached=[" & m_sSerialCamera & "]")
                    lstSerials.Add(m_sSerialCamera)
                Else
                    lstSerials.Add(m_oInterlock.CameraSerialNumber)
                End If
            ElseIf m_oInterlock.CameraConnected And Not (TypeOf m_oInterlock Is FC100) Then
                lstSerials.Add(m_oInterlock.CameraSerialNumber)
            End If
        End If

        ' One timestamp and one next-service date are shared by every record in this call.
        Dim dtChangeDate As DateTime = DateTime.Now
        Dim dtNextService As DateTime = GetNextServiceDate()
        ' This keeps the local wall-clock ticks but labels them with a zero offset, so 14:00 local
        ' is stored as 14:00 +00:00 rather than converted.
        Dim dtNextServiceDate As DateTimeOffset = New DateTimeOffset(dtNextService.Ticks, TimeSpan.Zero)
        Dim iBELLAVOWebUserID As Integer = m_oClientData.LoginDR.WebUserID

        ' Each serial becomes its own manifest record. The handset path always adds one entry, so
        ' at least one record is saved per call.
        For Each sSerial In lstSerials
            Dim oChange As New cInstallChangeDR With {
                .Action = changeType,
                .dtChangeDate = dtChangeDate,
                .dtNextServiceDate = dtNextServiceDate,
                .LocationID = m_oLocationMe.LocationID,
                .Serial = sSerial,
                .VehicleID = vehicleId,
                .WebUserID = iBELLAVOWebUserID
            }

            ' Special handling for when a FC100 relay was swapped with a new serial
            ' Record the change with the old relay serial number
            If sSerial = sRelaySN AndAlso changeType = eInstallChangeType.Install Then
                oChange.Action = eInstallChangeType.InstallRemoveOthers
            End If

            'When swapping a vehicle record both the swapped to and swapped from vehicle ID on the device
            ' The insert stored procedure will determine which to update
            If (changeType = eInstallChangeType.Swap) Then
                oChange.VehicleID = m_iVehicleID
                oChange.SwapToVehicleID = vehicleId
            End If

            'If we have the possibility of doing an INSTALL_REMOVE_OTHERS then fire off
            'an install remove all and act as if the work has been done
            If m_bFlexFieldMismatch AndAlso changeType <> eInstallChangeType.Remove Then
                m_oClientData.WriteLLF("Flexfield mismatch with the install table. Sending an INSTALL_REMOVE_OTHERS install change.")
                oChange.Action = eInstallChangeType.InstallRemoveOthers
            End If

            m_oClientData.GetManifestWork().SaveManifestObject(ManifestItemType.eInstallChange, oChange, m_oClientData.LoginDR.WebUserID)
        Next

        m_sRelaySerialBeforeSwap = ""

    End Sub


#Region "Variable declarations"

#End Region

End Class
