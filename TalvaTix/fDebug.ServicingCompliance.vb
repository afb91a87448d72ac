' Runs the Colorado servicing-compliance web calls that go with a service: install or check-in,
' removal, and vehicle change. It saves any letter PDFs that come back to the log directory, shows
' them, and adds any state financial assistance to the invoice as a payment. The same partial form
' also handles several other jobs: it builds calibration settings, warns about long-running
' services, validates the event log before service, keeps the solution-blow label current, shows
' invoice prompts that fill m_oReport, and sets up the form on load. fService_Load fills
' m_oLocationMe, and GetCalibrationSettings reads it afterwards, so load must run first.
Imports PlusDataTransfer
Imports PlusDomain
Imports PlusBusiCommon
Imports PlusResource
Imports PlusBusi
Imports PlusCommon
Imports PlusClientData

Partial Public Class fDebug
    Inherits System.Windows.Forms.Form

#Region "Constants"

    'for checking if cal output is needed

#End Region

#Region "Service Specific Start"

    ''' <summary>
    ''' Returns True when compliance does not apply or the flow reaches its end. Returns False when
    ''' the compliance object has no ClientData, when eligibility is refused, or when the removal
    ''' reason dialog is cancelled. The invoice is changed in place: Indigent, ProgEOPEligibleDate,
    ''' AdditionalPayments and LockServiceType.
    ''' </summary>
    Private Function ProcessCOServicingCompliance(ByVal serviceID As PlusDomain.ServiceID, ByRef invoice As fInvoice) As Boolean

        DebugPrint("Called ProcessCOServicingCompliance")

        Dim oClientBusi As cClient = m_oClientData.GetClientLocal(m_iClientID, m_iClientLocationID)
        ' A missing client, a licence state other than "CO", a ReverseCourt program or an offline
        ' session returns True, so the service goes on with no compliance calls.
        If oClientBusi Is Nothing OrElse oClientBusi.DLState <> "CO" OrElse oClientBusi.ProgramTypeID = ProgramTypeID.ReverseCourt OrElse Not m_oClientData.IsOnline Then
            Return True
        End If

        Dim webservice As cDataWebService = m_oClientData.Plus2WebService

        ' The credentials come from app settings. They are passed to the compliance object
        ' together with the Plus2 endpoint address, the GARNOREN URL from settings, the current
        ' vehicle ID and the jurisdiction.
        Dim UserName As String = System.Configuration.ConfigurationManager.AppSettings("WSUserName")
        Dim PW As String = System.Configuration.ConfigurationManager.AppSettings("WSPassword")

        ' Collects the paths written by SaveServicingComplianceDocs in whichever branch runs
        ' below. The PDFs are shown at the end in the order they were added.
        Dim arrPDFList As New List(Of String)

        DebugPrint("Creating new Servicing Compliance object. URL: " + System.Configuration.ConfigurationManager.AppSettings("GARNORENWebServicesURL"))
        Dim scc As New SharedBusi.COServicingCompliance.ServicingCompliancePlus(UserName, PW, webservice.Endpoint.Address.ToString, System.Configuration.ConfigurationManager.AppSettings("GARNORENWebServicesURL"), m_iVehicleID, m_oClientData.GetJurisdictionID)
        Dim WebServiceErrors As New SharedBusi.COServicingCompliance.WebServiceErrors 'Object used for error handling. Should the codes/message be displayed to user, how is messaging handled, etc?
        ' Stays 0 unless a successful install, check-in or removal call sets it. Only a positive
        ' value produces a payment below.
        Dim FinancialAssistanceAmount As Decimal = 0

        ' The branches below test this mapped event-log ID, except the vehicle-change branch,
        ' which tests the raw serviceID.
        Dim eLServiceID As PlusDomain.EventLogServiceID = m_oClientData.GetDataStatic.GetEventLogServiceXREF(serviceID)

        ' Returns False before any client field is copied into the compliance object.
        If scc.ClientData Is Nothing Then Return False

        With oClientBusi

            ' Only a non-empty licence number and a non-empty VIN overwrite the ClientData fields.
            ' Empty values leave whatever the compliance object already holds.
            If Not String.IsNullOrEmpty(.DLNum) Then scc.ClientData.DriversLicenseNumber = oClientBusi.DLNum
            If Not String.IsNullOrEmpty(m_oVehicleSnapshot.VIN) Then scc.ClientData.VehicleId = m_oVehicleSnapshot.VIN

            DebugPrint("Busi reports vehicle not installed.")
            ' The result of GetInterlockVehicles is not checked here. IsInstalled is read again
            ' below, after this call, to choose between install and check-in.
            If Not scc.IsInstalled Then
                DebugPrint("Calling GetInterlockVehicles")
                scc.GetInterlockVehicles(WebServiceErrors)
            End If

            ' Eight event-log services take the install-or-check-in path. Removal and the ToC
            ' service have their own branches. Any other service skips every web call and goes
            ' straight to the payment and PDF steps.
            Dim servicesToInstallOrCheckIn As New List(Of PlusDomain.EventLogServiceID)
            servicesToInstallOrCheckIn.Add(EventLogServiceID.Install)
            servicesToInstallOrCheckIn.Add(EventLogServiceID.Calibration)
            servicesToInstallOrCheckIn.Add(EventLogServiceID.GPSTracking)
            servicesToInstallOrCheckIn.Add(EventLogServiceID.Inspection)
            servicesToInstallOrCheckIn.Add(EventLogServiceID.Repair)
            servicesToInstallOrCheckIn.Add(EventLogServiceID.PrecisionTest)
            servicesToInstallOrCheckIn.Add(EventLogServiceID.AlcoholTest)
            servicesToInstallOrCheckIn.Add(EventLogServiceID.VehicleUpgrade)

            DebugPrint("Calling InstallOrCheckIn for service " & CInt(eLServiceID))

            If servicesToInstallOrCheckIn.Contains(eLServiceID) Then

                If Not scc.IsInstalled Then

                    DebugPrint("Busi reports vehicle not installed.")

                    ' The eligibility call also fills WebServiceErrors. The error list decides
                    ' below whether the user may override a refusal.
                    Dim interlockEligible As Boolean = scc.InstallEligibility(WebServiceErrors)

                    DebugPrint("CO Eligible?" & CStr(interlockEligible))

                    Dim Indigent As Boolean = False

                    If Not interlockEligible Then

                        ' If any error is fatal, the descriptions of every error, fatal or not,
                        ' are shown one per line and eligibility stays False. With no fatal errors
                        ' the user may answer Yes to go on anyway. For example, ineligible with
                        ' only non-fatal errors plus a Yes answer leads to the install.
                        If WebServiceErrors.ErrorCodes.Any(Function(e) e.IsFatal) Then
                            Dim errormessage As String = ""
                            For Each er As SharedBusi.COServicingCompliance.WebServiceError In WebServiceErrors.ErrorCodes
                                errormessage &= er.Description & vbNewLine
                            Next
                            MsgBox(errormessage, vbOKOnly, m_oClientData.LangResource.GetTextC(2165))
                        Else
                            interlockEligible = (MsgBox(m_oClientData.LangResource.GetTextC(2164), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(2166)) = MsgBoxResult.Yes)
                        End If

                    End If

                    ' A refusal that was not overridden stops here before any install call. The
                    ' invoice is left untouched and LockServiceType is not set.
                    If Not interlockEligible Then Return False

                    Dim installResult As New SharedBusiCommon.COServicingCompliance.InstallResult

                    ' The indigent answer must be set on ClientData before InstallInterlock,
                    ' because that call sends the application for financial assistance.
                    Indigent = (MsgBox(m_oClientData.LangResource.GetTextC(2167), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(2168)) = MsgBoxResult.Yes)
                    scc.ClientData.FinancialAssistApply = Indigent ' we're passing in the 5th question (indigent) from the Client screen.

                    DebugPrint("Installing Interlock in CO")
                    ' On success the letters are saved, Indigent is copied to both the client and
                    ' the invoice, the EOP date is filled, the client is saved to the manifest and
                    ' the assistance amount is kept. On failure none of this happens, and the
                    ' method still ends by returning True.
                    If scc.InstallInterlock(installResult, WebServiceErrors) Then
                        SaveServicingComplianceDocs(arrPDFList, installResult.LetterPDF, installResult.FinancialLetterPDF)

                        .Indigent = Indigent
                        invoice.Indigent = Indigent

                        ' An EOP date the client already has is never replaced. The invoice gets
                        ' the estimated removal date only when the client had none.
                        If .ProgEOPEligibleDate Is Nothing Then
                            .ProgEOPEligibleDate = installResult.EstimatedRemovalDate
                            invoice.ProgEOPEligibleDate = installResult.EstimatedRemovalDate
                        End If

                        m_oClientData.GetManifestWork.SaveManifestObject(ManifestItemType.Client, oClientBusi)

                        FinancialAssistanceAmount = installResult.FinancialAssistanceAmount

                    End If
                Else

                    ' An already installed vehicle is checked in instead. The handling matches the
                    ' install path, except that there are no indigent prompt and no Indigent
                    ' update.
                    Dim checkInResult As New SharedBusiCommon.COServicingCompliance.CheckInResult

                    DebugPrint("Checking in vehicle.")
                    If scc.CheckInVehicle(checkInResult, WebServiceErrors) Then

                        SaveServicingComplianceDocs(arrPDFList, checkInResult.LetterPDF, checkInResult.FinancialLetterPDF)

                        If .ProgEOPEligibleDate Is Nothing Then
                            .ProgEOPEligibleDate = checkInResult.EstimatedRemovalDate
                            invoice.ProgEOPEligibleDate = checkInResult.EstimatedRemovalDate
                        End If

                        m_oClientData.GetManifestWork.SaveManifestObject(ManifestItemType.Client, oClientBusi)

                        FinancialAssistanceAmount = checkInResult.FinancialAssistanceAmount

                    End If

                End If

            ElseIf eLServiceID = EventLogServiceID.Removal Then
                ' Eligibility is asked for before the reason dialog. Cancelling the dialog returns
                ' False whatever the eligibility result was.
                Dim Eligible As Boolean = scc.RemovalEligibility(WebServiceErrors)
                Dim fRemoval As New fRemovalReason(m_fMainForm, m_oClientData)
                Dim RemovalReason As SharedBusi.COServicingCompliance.ServicingCompliance.RemovalReason

                fRemoval.ShowDialog(Me)

                If fRemoval.Selected Then
                    RemovalReason = fRemoval.RemovalReason
                Else
                    Return False
                End If

                ' Uses the same override rule as the install path: fatal errors are only reported,
                ' and non-fatal ones allow a Yes/No override.
                If Not Eligible Then

                    If WebServiceErrors.ErrorCodes.Any(Function(e) e.IsFatal) Then
                        Dim ErrorString As String = ""
                        For Each er As SharedBusi.COServicingCompliance.WebServiceError In WebServiceErrors.ErrorCodes
                            ErrorString &= er.Description & vbNewLine
                        Next
                        MsgBox(ErrorString, vbOKOnly, m_oClientData.LangResource.GetTextC(2165))
                    Else
                        Eligible = (MsgBox(m_oClientData.LangResource.GetTextC(2164), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(2166)) = MsgBoxResult.Yes)
                    End If

                End If

                If Not Eligible Then Return False

                Dim result As New SharedBusiCommon.COServicingCompliance.RemovalResult

                'Perform Interlock Removal here.
                If scc.IsInstalled AndAlso scc.RemoveInterlock(RemovalReason, result, WebServiceErrors) Then
                    SaveServicingComplianceDocs(arrPDFList, result.LetterPDF, result.FinancialLetterPDF)
                    FinancialAssistanceAmount = result.FinancialAssistanceAmount
                End If

            ElseIf serviceID = PlusDomain.ServiceID.ToC Then
                ' Runs only when m_iNewVehicleID is not -1. There are no eligibility or indigent
                ' prompts here, and only an install result sets the assistance amount. The
                ' removal's amount is not recorded.
                If m_iNewVehicleID <> -1 Then
                    Dim InstallState As SharedBusiCommon.COServicingCompliance.RemovalResult = New SharedBusiCommon.COServicingCompliance.RemovalResult

                    'Perform Interlock Removal here.
                    If scc.IsInstalled AndAlso scc.RemoveInterlock(SharedBusi.COServicingCompliance.ServicingCompliance.RemovalReason.VehicleChange, InstallState, WebServiceErrors) Then
                        SaveServicingComplianceDocs(arrPDFList, InstallState.LetterPDF, InstallState.FinancialLetterPDF)
                    End If

                    ' ChangeVehicle must run before IsInstalled is read again, so that the install
                    ' check applies to the new vehicle. The install is tried only when the new
                    ' vehicle is not installed and GetInterlockVehicles returns False.
                    scc.ChangeVehicle(m_iNewVehicleID)
                    If scc.IsInstalled = False Then
                        If scc.GetInterlockVehicles(WebServiceErrors) = False Then
                            Dim installResult As New SharedBusiCommon.COServicingCompliance.InstallResult

                            If scc.InstallInterlock(installResult, WebServiceErrors) Then
                                SaveServicingComplianceDocs(arrPDFList, installResult.LetterPDF, installResult.FinancialLetterPDF)

                                FinancialAssistanceAmount = installResult.FinancialAssistanceAmount
                            End If
                        End If
                    End If
                End If

            End If

            ' A positive amount becomes one payment with ID -1, the StateOfColorado type and the
            ' current time. For example, 150.00 adds a single 150.00 payment. Zero or a negative
            ' amount only writes a debug line.
            If FinancialAssistanceAmount > 0 Then
                DebugPrint("VehicleId=" & scc.ClientData.VehicleId & " Financial assistance amount= " & CStr(FinancialAssistanceAmount))
                invoice.AdditionalPayments.Add(New cPayment(-1, "Financial Assistance - State of Colorado", PlusDomain.PaymentTypeID.StateOfColorado, Date.Now, "", FinancialAssistanceAmount))
            Else
                DebugPrint("VehicleId=" & scc.ClientData.VehicleId & " No financial assistance")
            End If

            ' Set on every path that reaches this point, even when no compliance call succeeded.
            invoice.LockServiceType = True

            ' Each saved PDF opens modally, one after another, at 550x712 with its path as the
            ' title. If one fails to open, an error with that path is shown and the loop moves on
            ' to the next.
            For Each pdf As String In arrPDFList
                Try
                    Using fpdf As New fPDFViewer(pdf, False)
                        fpdf.Size = New System.Drawing.Size(550, 712)
                        fpdf.Text = pdf
                        fpdf.BringToFront()
                        fpdf.ShowDialog(Me)
                    End Using
                Catch ex As Exception
                    MsgBox(m_oClientData.LangResource.GetTextC(3352) & pdf, MsgBoxStyle.Critical, "Error")
                End Try
            Next
            Return True
        End With

    End Function

    ''' <summary>
    ''' Each non-null letter is written to the log directory as clientID_Letter_yyMMdd_HHmmss.pdf,
    ''' e.g. client 1234 gives "1234_Letter_" plus the second-resolution timestamp. A name already
    ''' in the list gets the list count appended. The path is listed whatever SaveToPDFFile returns.
    ''' </summary>
    Private Sub SaveServicingComplianceDocs(ByRef pdfList As IList(Of String), letterPDF As Byte(), financialLetterPDF As Byte())
        Dim LogDir As String = m_oClientData.SettingsGeneral.LogDirectory

        If (letterPDF IsNot Nothing) Then
            Dim PDFName As String = String.Format("{0}_Letter_{1}.pdf", m_iClientID, Date.Now.ToString("yyMMdd_HHmmss"))
            Dim file As String = System.IO.Path.Combine(LogDir, PDFName)
            ' The renamed path is not checked against the list again. The count suffix only
            ' separates it from the name saved in the same second.
            If pdfList.Contains(file) Then file = System.IO.Path.Combine(LogDir, System.IO.Path.GetFileNameWithoutExtension(PDFName) & "_" & CStr(pdfList.Count) & ".pdf")
            SaveToPDFFile(file, letterPDF)
            pdfList.Add(file)
        End If
        If (financialLetterPDF IsNot Nothing) Then
            Dim PDFName As String = String.Format("{0}_FinancialLetter_{1}.pdf", m_iClientID, Date.Now.ToString("yyMMdd_HHmmss"))
            Dim file As String = System.IO.Path.Combine(LogDir, PDFName)
            If pdfList.Contains(file) Then file = System.IO.Path.Combine(LogDir, System.IO.Path.GetFileNameWithoutExtension(PDFName) & "_" & CStr(pdfList.Count) & ".pdf")
            SaveToPDFFile(file, financialLetterPDF)
            pdfList.Add(file)
        End If
    End Sub

    Private Function SaveToPDFFile(ByVal fileName As String, ByVal data As Byte()) As Boolean
        Try
            ' File.Create replaces any existing file of that name. Any exception, such as a
            ' missing directory or a Nothing array, is swallowed and returns False.
            Using writer As New IO.BinaryWriter(IO.File.Create(fileName))
                writer.Write(data)
                writer.Flush()
                writer.Close()
            End Using
        Catch
            Return False
        End Try

        Return True
    End Function

#End Region

    ''' <summary>
    ''' Builds device calibration properties from the general settings and m_oLocationMe.
    ''' m_oLocationMe must already be set, as fService_Load does.
    ''' </summary>
    Public Function GetCalibrationSettings() As SerDeviceComm.cCalibrationProperties
        Dim oCalProps As New SerDeviceComm.cCalibrationProperties
        With oCalProps
            'For 17250, Oregon using mg/L rather than g/210L
            .Solution = m_oClientData.SettingsGeneral.SolutionValue / 1000 ' 200.8 / 1000

            ' The 0.005 default applies only when the location has no tolerance of its own.
            If IsNothing(m_oLocationMe.CalTolerance) Then
                .Tolerance = 0.005D      '0.5%
            Else
                .Tolerance = m_oLocationMe.CalTolerance
            End If

            .DryGasBlowTime = m_oLocationMe.DryGasBlowTime
            .DryGasPurgeTime = m_oLocationMe.DryGasPurgeTime
            .DryGasEnable = m_oLocationMe.DryGas

            ' Uses the same scaled solution value as .Solution, adjusted for the location's
            ' elevation.
            .AdjustedSolution = PlusDeviceHandler.Device.getAltitudeAdjustedSolutionValue(m_oLocationMe.Elevation, m_oClientData.SettingsGeneral.SolutionValue / 1000)

            'BRIDEVEL client default use altitude adjust to check altitude Limit
            .Altitude = m_oLocationMe.Elevation

            ' These rise, baseline, temperature and interval limits are fixed and do not depend on
            ' the location or the jurisdiction.
            .MinRise = 25
            .MaxRise = 170
            .MinBaseline = 5
            .MaxBaseline = 75
            .MinTemperature = 20
            .MaxTemperature = 50
            .TestInterval = 45

            .VerboseCalibrationInfo = m_bVerboseCalibrationInfo
            .DualStability = m_oLocationMe.DualStability
        End With
        Return oCalProps
    End Function

    ''' <summary>
    ''' Always returns True. It only warns the user.
    ''' </summary>
    Public Function CheckServiceTimeDifference() As Boolean

        Dim strInfo As String

        ' A start time still at the default date counts as unset and becomes now. Because of this,
        ' the first call never warns.
        If m_dStartServiceDT = #12:00:00 AM# Then m_dStartServiceDT = Now()

        ' Warns at 119 minutes or more in either direction, because of Math.Abs, while the message
        ' text states 120. For example, a start 125 minutes ago warns.
        If Math.Abs(DateDiff(DateInterval.Minute, m_dStartServiceDT, Now())) >= 119 Then

            strInfo = m_oClientData.LangResource.GetTextC(2681) & 120 & m_oClientData.LangResource.GetTextC(2682) & vbCrLf & vbCrLf
            strInfo = strInfo & m_oClientData.LangResource.GetTextC(2683) & m_dStartServiceDT.ToShortDateString & " " & m_dStartServiceDT.ToShortTimeString & vbCrLf
            strInfo = strInfo & m_oClientData.LangResource.GetTextC(2684) & Now.ToShortDateString & " " & Now.ToShortTimeString

            ' Chooses between two closing texts. In the 125-minute example, 2 hours is under 23,
            ' so text 2686 is used.
            If Math.Abs(DateDiff(DateInterval.Hour, m_dStartServiceDT, Now())) >= 23 Then
                strInfo = strInfo & vbCrLf & vbCrLf & m_oClientData.LangResource.GetTextC(2685) & vbCrLf
            Else
                strInfo = strInfo & vbCrLf & vbCrLf & m_oClientData.LangResource.GetTextC(2686) & vbCrLf
            End If
            MsgBox(strInfo)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns True when the event-log header passes validation or a single mileage error is fixed
    ''' by the user. Otherwise it shows the errors, logs them and returns False.
    ''' </summary>
    Private Function ValidateBeforeService() As Boolean
        Dim oBusiEventLog As cEventLog = cPlusBusiBase.Create(Of cEventLog)(m_oClientData.GetJurInfo(), Nothing)
        Dim afieldsToValidate As New List(Of String)

        ' Calibration and Install also require AppointmentID and NextServiceDate.
        If m_iEventLogServiceID = EventLogServiceID.Calibration Or m_iEventLogServiceID = EventLogServiceID.Install Then
            afieldsToValidate.Add("AppointmentID")
            afieldsToValidate.Add("NextServiceDate")
        End If

        'validate the object!
        Dim oEventLogInfo As cEventLogDR = GetEventLogHeader("")
        Dim lErrors As List(Of cValidationError) = oBusiEventLog.ValidateBeforeService(afieldsToValidate, oEventLogInfo)

        If lErrors.Count > 0 Then
            Dim strMessage As String = cValidationError.ToStringCollection(lErrors, vbNewLine)
            'give the user a chance to enter the data here and continue - only works for mileage right now
            If lErrors.Count = 1 And lErrors(0).Fieldname = "Mileage" Then
                Dim lMileageResult As Long = 0
                If Long.TryParse(InputBox(lErrors(0).ErrorMessage, m_oClientData.LangResource.GetTextC(2687), "0"), lMileageResult) Then
                    If lMileageResult >= 1 And lMileageResult <= 999999 Then
                        m_iOdometer = CInt(lMileageResult)
                        Return True
                    End If
                End If
            End If

            strMessage &= vbNewLine & vbNewLine & m_oClientData.LangResource.GetTextC(2688)
            MsgBox(strMessage, MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(2687))

            'well we didn't do all the error fixing above so lets just log this one for invalid object
            strMessage &= m_oClientData.LangResource.GetTextC(3555)
            ' The logged text holds the shown message followed by the header serialized as JSON.
            strMessage &= cObject.ToJSON(oEventLogInfo)

            Dim derror As New ErrorLogDO
            derror.ErrorMessage = m_oClientData.LangResource.GetTextC(2687)
            derror.ErrorString = strMessage
            m_oClientData.LogError(derror)

            Return False
        End If

        Return True
    End Function

    Private Sub m_oGenSettings_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        ' Only SolutionBlows changes are handled. Other property names are ignored.
        Select Case e.PropertyName
            Case "SolutionBlows"
                ' A window handle has to exist before InvokeRequired and BeginInvoke can marshal
                ' the update to the UI thread.
                If Not Me.IsHandleCreated AndAlso Not Me.IsDisposed Then Me.CreateHandle()

                Dim mymethod As New Action(
                    Sub()
                        lblCurrentBlows.Text = m_oClientData.SettingsGeneral.SolutionBlows
                    End Sub)
                If Me.InvokeRequired Then
                    Me.BeginInvoke(mymethod)
                Else
                    Me.Invoke(mymethod)
                End If
        End Select
    End Sub

    'this may need to be moved to the clientdata/busi/the client form entry point however it is
    'only used by cal in bellavo but not the extra form check, just the check box one.
    Private Sub VerifyProgramStart()
        ' The fVerifyProgramStart dialog opens only when the jurisdiction's cClient reports
        ' VerifyProgramStart.
        Dim c As cClient = cPlusBusiBase.Create(Of cClient)(m_oClientData.GetJurInfo(), Nothing)
        If c.VerifyProgramStart Then
            Dim fVerifyProgStart As New fVerifyProgramStart(m_fMainForm, m_oClientData)
            fVerifyProgStart.ClientID = m_iClientID
            fVerifyProgStart.ClientLocationID = m_iClientLocationID
            fVerifyProgStart.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only for prompt IDs 1 and 2 of Delaware NI, and only when not blocked. Every
    ''' other case returns False.
    ''' </summary>
    Private Function CheckForPrompt(ByVal CheckType As PlusDomain.ServiceID) As Boolean

        ' GetPrompt returns Nothing when no prompt exists for this service, and then the method
        ' returns False.
        Dim oPrompt As cInvoicePromptRecord = Me.GetPrompt(CheckType)

        If IsNothing(oPrompt) = False Then
            Dim PromptBlocked As Boolean = False

            ' A prompt with no No text, no No report type and no positive instant No report shows
            ' an OK-only message and counts as blocked. Otherwise a Yes answer blocks, and a No
            ' answer shows the No text when there is one.
            If String.IsNullOrEmpty(oPrompt.NoText) = True AndAlso String.IsNullOrEmpty(oPrompt.ReportTypeNo) = True AndAlso oPrompt.InstantReportNo < 1 Then
                MsgBox(oPrompt.InvoicePromptText & Environment.NewLine & oPrompt.JurisdictionalText)
                PromptBlocked = True
            Else
                Dim Response = MsgBox(oPrompt.InvoicePromptText & Environment.NewLine & oPrompt.JurisdictionalText, MsgBoxStyle.YesNo)

                If Response = MsgBoxResult.Yes Then
                    If String.IsNullOrEmpty(oPrompt.YesText) = False Then
                        MsgBox(oPrompt.YesText, MsgBoxStyle.Information)
                    End If
                    PromptBlocked = True
                ElseIf String.IsNullOrEmpty(oPrompt.NoText) = False Then
                    MsgBox(oPrompt.NoText)
                End If
            End If

            ' No-side reports run only when the prompt was not blocked, and Yes-side reports only
            ' when it was blocked. If both LogReport and SendReport run, SendReport's values
            ' remain in m_oReport.
            If String.IsNullOrEmpty(oPrompt.ReportTypeNo) = False AndAlso PromptBlocked = False Then 'No = 2
                LogReport(oPrompt.ReportTypeNo)
            End If

            If oPrompt.InstantReportNo > 0 AndAlso PromptBlocked = False Then 'No = 2
                SendReport(oPrompt.InstantReportNo)
            End If

            If String.IsNullOrEmpty(oPrompt.ReportTypeYes) = False Then
                If PromptBlocked = True Then LogReport(oPrompt.ReportTypeYes)
            End If

            If oPrompt.InstantReportYes > 0 Then 'Yes = 1
                If PromptBlocked = True Then SendReport(oPrompt.InstantReportYes)
            End If

            'most clients are limited to 'blow before starting car', not anymore, for WA this Calibration/Install(with cal) can not be done until the invoice paid.
            ' Business direction - ok, problem brought back - business direction
            ' as of May 30th (YYYYMMDD 20130530) we can NO LONGER start the car at install
            ' only at repair now, to implement this code depends on which IDs are listed below.
            'ok, as of may 30th we still can not start the car at cal, at repair or install.  this is from normal install so it may be just this client or all installs (probably all)

            If Not PromptBlocked AndAlso oPrompt.JurisdictionID = JurisdictionID.NIDE AndAlso oPrompt.InvoicePromptID = 2 Then Return True
            If Not PromptBlocked AndAlso oPrompt.JurisdictionID = JurisdictionID.NIDE AndAlso oPrompt.InvoicePromptID = 1 Then Return True 'these need to be in the DB now


            'Check for missed date on install operations until Feb 06.
            If Not PromptBlocked AndAlso oPrompt.JurisdictionID = JurisdictionID.CT Then
                Select Case oPrompt.InvoicePromptID
                    Case 55
                        '"Please check the box in the 9th question (the date the unit was installed) on the entry screen if the date below is correct; otherwise please correct the date."

                End Select
            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns the first invoice prompt of the current location whose service matches, or Nothing
    ''' when there is none.
    ''' </summary>
    Private Function GetPrompt(ByVal iServiceID As PlusDomain.ServiceID) As cInvoicePromptRecord
        Return (From p In m_oClientData.GetDataStatic.GetInvoicePromptList(m_oClientData.GetLocationIDCur()) Where p.ServiceID = iServiceID).FirstOrDefault

    End Function

    Private Sub LogReport(ByVal ReportType As String)
        ' m_oReport is created only on first use. Each later call overwrites the same four fields,
        ' so only the last report is kept.
        If m_oReport Is Nothing Then m_oReport = New cInvoiceReportRecordGeneric
        'Build Report Dialog
        m_oReport.ClientID = m_iClientID 'remove later until multiple files are allowed.
        m_oReport.JurisdictionID = m_oClientData.GetJurisdictionID
        m_oReport.ViolationDate = Date.Now
        m_oReport.ViolationType = ReportType

    End Sub

    Private Sub SendReport(ByVal ReportID As Integer)
        ' Uses the same shared m_oReport as LogReport, but sets ClientID to 0 and stores the
        ' numeric report ID as a string.
        If m_oReport Is Nothing Then m_oReport = New cInvoiceReportRecordGeneric
        'Build Report Dialog
        m_oReport.ClientID = 0 'remove later until multiple files are allowed.
        m_oReport.JurisdictionID = m_oClientData.GetJurisdictionID
        m_oReport.ViolationDate = Date.Now

        m_oReport.ViolationType = CStr(ReportID)

    End Sub

    ''' <summary>
    ''' Order matters: the debug file path and m_oLocationMe are set before the solution check and
    ''' the device log setup.
    ''' </summary>
    Private Sub fService_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'set controls
            HideAllButtons()

            'show hourglass
            Showhourglass(Me, True)

            'set up user session timer(default to 1 minute)
            Me.m_tUserSessionTimer = New Timer
            Me.m_tUserSessionTimer.Interval = 60000
            Me.m_tUserSessionTimer.Enabled = True
            Application.DoEvents()

            'get debug file location
            Dim kDebugFolder As String = Me.m_oClientData.DebugLogFolder()
            Me.m_kDebugFile = IO.Path.Combine(kDebugFolder, "DebugLog.txt")
            SetupDisplay()
            Me.lblCountDown.Text = ""

            Me.lblTimeTillBlow.Visible = False

            m_oLocationMe = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur())

            ' Falls back to an empty cLocationDR, so later reads of m_oLocationMe, including those
            ' in GetCalibrationSettings, never hit Nothing.
            If IsNothing(m_oLocationMe) Then m_oLocationMe = New cLocationDR

            ' The blow limit is 30, or 15 for the two listed jurisdictions. For example, 31 blows
            ' against a limit of 30 triggers the solution dialog.
            Dim iSolutionLimit As Short = 30
            If m_oClientData.GetJurisdictionID() = JurisdictionID.WashingtonCommercial OrElse m_oClientData.GetJurisdictionID() = JurisdictionID.Susquehanna Then
                iSolutionLimit = 15
            End If

            'If solution values mismatch or can't pull the open dt then ask client what the current solutoin is...
            If m_oLocationMe.SolutionValue <> m_oClientData.SettingsGeneral.SolutionValue OrElse
                    m_oClientData.SettingsGeneral.SolutionBlows > iSolutionLimit OrElse
                    DateDiff(DateInterval.Day, m_oClientData.SettingsGeneral.SolutionOpenDT, Date.Now) > 7 Then
                MsgBox(m_oClientData.LangResource.GetTextC(2689), MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(2690))
                Dim fSol As New fSolution(m_fMainForm, m_oClientData)
                fSol.ShowDialog(Me)
            End If

            ' Read after the solution dialog may have run, so the label shows the current count.
            Me.lblCurrentBlows.Text = m_oClientData.SettingsGeneral.SolutionBlows
            BRIDEVEL_DeviceCommon.cLSAX.SetEventLogDirectory(m_oClientData.SettingsGeneral.LogDirectory, m_oClientData.SettingsGeneral.LLFDirectory)

            ' All buttons start disabled and hidden. Connect is the only one shown.
            Me.DisableAllButtons()
            Me.HideAllButtons()

            EnableShowButton(butConnect, True)

        Catch ex As Exception
            ' The exception is logged and rethrown, so the form's load fails. The Finally block
            ' still turns the hourglass off.
            m_oClientData.LogException(ex)
            Throw
        Finally
            'turn off hourglass
            Showhourglass(Me, False)
        End Try
    End Sub

End Class
