' Enforces jurisdiction-specific program rules around a service visit and builds calibration
' settings for the device. For the state servicing-compliance flow, a ServicingCompliancePlus
' object is built from configuration and the current client and vehicle, then used to install,
' check in or remove the interlock with the state. Any returned letters go through
' SaveServicingComplianceDocs into a shared list of file paths, which the caller then opens for
' the user. A positive financial-assistance amount from the state becomes a credit payment on an
' invoice. Both state methods rely on m_iClientID, m_iClientLocationID, m_iVehicleID and
' m_oVehicleSnapshot being set beforehand.
Option Explicit On
Imports PlusClientData
Imports PlusDeviceHandler
Imports PlusCommon
Imports PlusDomain
Imports PlusDataTransfer
Imports PlusBusi
Imports PlusResource
Imports LSA_DeviceCommon
Imports SerDeviceComm
Imports System.Configuration

Partial Public Class fServiceR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the service may go ahead. Only jurisdiction ID 70 in production config
    ''' mode is checked; every other case passes at once. Example: an LOF service with no license
    ''' errors, one vehicle and a tamper in the log gets an EventLog error and bReRun=True. It skips
    ''' both later LOF blocks unless a SubCategory error exists, then shows the errors plus an extra
    ''' line and returns the user's Yes/No answer.
    ''' </summary>
    Public Function VerifyProgramEligibility(nServiceType As EventLogServiceID) As Boolean
        Dim bReRun As Boolean

        If (m_oClientData.GetJurisdictionID() <> 70) OrElse
           Not m_oClientData.m_oAppConfig.isConfigModeProd Then
            Return True
        End If

        Dim tempError As New List(Of cValidationError)
        ' tempError collects the license-status validation errors, and bReRun is passed so the
        ' call can mark the case as one the user may still override.
        m_oClientData.GetOntarioLicenseStatus(m_sDLNUm, tempError, bReRun, nServiceType)

        If nServiceType = EventLogServiceID.LOF Then
            Dim clientVehicleCount = m_oClientData.GetClientVehicleCount(m_iClientID, m_iClientLocationID)
            ' And binds tighter than Or, so this reads as (no errors And exactly one vehicle) Or
            ' bReRun. Any case already flagged for re-run always downloads the event log.
            If tempError.Count <= 0 And clientVehicleCount = 1 Or bReRun Then
                Dim eventLogFile As New cEventlogFileDR
                Dim eventLogData As New cEventLogSerializable
                ' A failed download blocks the service outright, so an unreadable log never counts
                ' as a clean one.
                If m_oInterlock.GetEventLog(eventLogData, eventLogFile, False, True, True, False) <> Device.eEventLogDownloadResult.Success Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.T_305593), MsgBoxStyle.Critical, m_oClientData.LangResource.GetTextC(ResTextClient.T_305595))
                    Return False
                Else
                    Dim bEligibleBRACFails As Boolean = False
                    Dim oConion As New BELVIZA.cONReport
                    ' Or does not short-circuit, so all five searches run over the log even after
                    ' an earlier one matches.
                    If oConion.SearchForBracFails(eventLogFile) Or
                        oConion.SearchForBracFourHourFails(eventLogFile) Or
                        oConion.SearchForRetestFails(eventLogFile) Or
                        oConion.SearchForRetestSkips(eventLogFile) Or
                        oConion.SearchForTampers(eventLogFile) Then
                        bEligibleBRACFails = True
                    End If
                    If bEligibleBRACFails Then
                        tempError.Add(New cValidationError("EventLog", m_oClientData.LangResource.GetTextC(ResTextClient.T_305596)))
                        bReRun = True
                    Else
                        ' A clean event log passes the LOF service without reaching the
                        ' vehicle-count or error-prompt logic below.
                        Return True
                    End If
                End If
            End If

            'Errors are any outside of the misisng customer number or misisng previous alcohol date, which allows this IID to bypass SCRAM
            If tempError.Where(Function(x) x.FieldName = "SubCategory").ToList.Count > 0 Then
                Return True
            End If

            ' Reached without bReRun only when license errors exist or the vehicle count is not 1.
            ' A single vehicle then adds a VehicleCount error and becomes overridable, while
            ' several vehicles pass.
            If Not bReRun Then
                If clientVehicleCount = 1 Then
                    tempError.Add(New cValidationError("VehicleCount", m_oClientData.LangResource.GetTextC(ResTextClient.T_305597)))
                    bReRun = True
                Else
                    Return True
                End If
            End If

        End If

        ' Non-LOF services also reach this block, so a non-LOF license error without bReRun blocks
        ' the service with no chance to override.
        If tempError.Count > 0 Then
            Dim row As String = cValidationError.ToStringCollection(tempError, vbCrLf)
            If Not bReRun Then
                MsgBox(row, MsgBoxStyle.Exclamation, String.Concat("CydeZo Plus Client", m_oClientData.LangResource.GetTextC(ResTextClient.T_305598)))
                Return False
            Else
                ' Overridable errors get an extra explanatory line, and the user's answer to the
                ' following Yes/No prompt decides the result.
                row += vbCrLf & m_oClientData.LangResource.GetTextC(ResTextClient.T_305599) & vbCrLf
                MsgBox(row, MsgBoxStyle.Exclamation, String.Concat("CydeZo Plus Client", m_oClientData.LangResource.GetTextC(ResTextClient.T_305598)))
                If MsgBoxResult.No = MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.T_305600), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient.T_305601)) Then
                    Return False
                Else
                    Return True
                End If
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Like ProcessCOServicingCompliance() but just check to see if the vehicle is installed and report the installation
    ''' </summary>
    Private Function PostInstallLikeServiceCOInstallCheck() As Boolean

        ' Unlike ProcessCOServicingCompliance, this never prompts for eligibility or financial
        ' assistance and always asks the state for assistance on install.
        DebugPrint("Called PostInstallLikeServiceCOInstallCheck")

        ' check client's state
        ' if not CO, then exit
        Dim oClient As cClient = m_oClientData.GetClientLocal(m_iClientID, m_iClientLocationID)
        ' Clients outside CO, Expansion-program clients and offline sessions skip the state calls
        ' and pass.
        If oClient Is Nothing OrElse
           oClient.DLState <> "CO" OrElse
           oClient.ProgramTypeID = ProgramTypeID.Expansion OrElse
           Not m_oClientData.IsOnline Then
            Return True
        End If

        Dim oWebSvc As cDataWebService = m_oClientData.Plus2WebService()

        Const WS_USER_NAME As String = "WSUserName"
        Const WS_PASSWORD As String = "WSPassword"

        ' Credentials come from appSettings, so a missing key yields Nothing and is passed to the
        ' constructor as is.
        Dim userName As String = ConfigurationManager.AppSettings(WS_USER_NAME)
        Dim password As String = ConfigurationManager.AppSettings(WS_PASSWORD)

        Dim pdfList As New List(Of String)

        ' CO Servicing Compliance stuff
        DebugPrint("Making new CO Servicing Compliance object. URL:" & ConfigurationManager.AppSettings("GARNORENWebServicesURL"))
        Dim servicingCompliance = New SharedBusi.COServicingCompliance.ServicingCompliancePlus(
            userName, password,
            oWebSvc.Endpoint.Address.ToString(),
            ConfigurationManager.AppSettings("GARNORENWebServicesURL"),
            m_iVehicleID, m_oClientData.GetJurisdictionID)
        Dim webErrors As New SharedBusi.COServicingCompliance.WebServiceErrors()
        ' Assigning Nothing to a Decimal gives 0, so the credit step below runs only when the
        ' state returned a positive amount.
        Dim financialAssistanceAmount As Decimal = Nothing
        ' Without ClientData no state call can be built, and this is the only False result after
        ' the early checks.
        If servicingCompliance.ClientData Is Nothing Then
            Return False
        Else
            ' Update clientData object with values gathered from the UI.
            ' Fill in clientData properties
            If Not String.IsNullOrEmpty(oClient.DLNum) Then
                servicingCompliance.ClientData.DriversLicenseNumber = oClient.DLNum
            End If
            If Not String.IsNullOrEmpty(m_oVehicleSnapshot.VIN) Then
                servicingCompliance.ClientData.VehicleId = m_oVehicleSnapshot.VIN
            End If
            ' Checking for other vehicles
            DebugPrint("Calling GetInterlockVehicles from CO")
            ' The install request is sent only when this reports False, so a vehicle the state
            ' already lists is never installed twice.
            Dim hasOtherVehicle As Boolean = servicingCompliance.GetInterlockVehicles(webErrors)
            DebugPrint("CO thinks vehicle is installed?: " & CStr(hasOtherVehicle))
            If Not hasOtherVehicle Then
                ' call install interlock WS
                Dim installResult As New SharedBusiCommon.COServicingCompliance.InstallResult()
                ' Financial assistance is always requested here rather than asked of the user.
                servicingCompliance.ClientData.FinancialAssistApply = True
                DebugPrint("Sending CO install request.")
                If servicingCompliance.InstallInterlock(installResult, webErrors) Then
                    SaveServicingComplianceDocs(pdfList, installResult.LetterPDF, installResult.FinancialLetterPDF)
                    financialAssistanceAmount = installResult.FinancialAssistanceAmount
                End If
            End If
            ' At this point, we've possibly installed.
            ' See if we have any pdfs to show the user
            For Each path In pdfList
                ' Process.Start opens each saved PDF with the shell's default handler. A failure
                ' is reported for that file only and the loop goes on to the next.
                Try
                    Process.Start(path)
                Catch ex As Exception
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.T_305604) & path, MsgBoxStyle.Critical, "Error")
                End Try
            Next
            ' The credit is written into the saved install invoice in the manifest, not into an
            ' invoice being edited, because this runs after the install has already been recorded.
            If (financialAssistanceAmount > 0) Then
                DebugPrint("VehicleId=" & servicingCompliance.ClientData.VehicleId & " Financial assistance amount= " & financialAssistanceAmount)
                ' get the last install transaction and add the additional amount.
                Dim manifestitems = m_oClientData.GetManifestWork.LoadManifestIndex(False)
                Dim installItems = (From x In manifestitems
                                    Where x.TransactionType = ManifestItemType.ClientInstall
                                    Order By x.TransactionDT Descending).ToList
                ' Descending TransactionDT order plus Exit For credits the latest install invoice
                ' whose VehicleID matches m_fInvoice, so m_fInvoice must be set before this runs.
                ' The credit is saved to the manifest invoice, not to a live form.
                For Each installManifest As cManifestItemDR In installItems
                    Dim installInvoice = m_oClientData.GetManifestWork().LoadTransactionObject(Of cInvoice)(installManifest)
                    If installInvoice IsNot Nothing AndAlso installInvoice.VehicleID = m_fInvoice.VehicleID Then
                        installInvoice.Payments.Add(New cPayment(-1, "Financial Assistance - State of Colorado", PayType.Credit, Date.Now, "", financialAssistanceAmount))
                        m_oClientData.GetManifestWork.SaveManifestObject(ManifestItemType.ClientInstall, installInvoice, WebUserID.None)
                        Exit For
                    End If
                Next
            Else
                DebugPrint("VehicleId=" & servicingCompliance.ClientData.VehicleId & " No financial assistance")
            End If
            'no matter what the user chooses, return True
            Return True
        End If
    End Function

    ''' <summary>
    ''' Runs the state call that fits the service: install or check-in for install-type events,
    ''' removal for LOF, and removal plus reinstall on the new vehicle for a company change-out.
    ''' Invoice fields are changed in place, and False means the user or the state stopped the
    ''' service.
    ''' </summary>
    Private Function ProcessCOServicingCompliance(ByVal serviceID As ServiceID, ByRef invoice As fInvoice) As Boolean

        DebugPrint("Called ProcessCOServicingCompliance")

        ' check client's state
        ' if not CO, then exit
        Dim oClient As cClient = m_oClientData.GetClientLocal(m_iClientID, m_iClientLocationID)
        ' Same early exit as the post-install check: non-CO, Expansion, or offline clients pass
        ' without any state call.
        If oClient Is Nothing OrElse
           oClient.DLState <> "CO" OrElse
           oClient.ProgramTypeID = ProgramTypeID.Expansion OrElse
           Not m_oClientData.IsOnline Then
            Return True
        End If

        Dim oWebSvc As cDataWebService = m_oClientData.Plus2WebService()

        Const WS_USER_NAME As String = "WSUserName"
        Const WS_PASSWORD As String = "WSPassword"

        Dim userName As String = ConfigurationManager.AppSettings(WS_USER_NAME)
        Dim password As String = ConfigurationManager.AppSettings(WS_PASSWORD)

        Dim pdfList As New List(Of String)

        Dim servicingCompliance As SharedBusi.COServicingCompliance.ServicingCompliancePlus

        DebugPrint("Creating new Servicing Compliance object. URL: " + ConfigurationManager.AppSettings("GARNORENWebServicesURL"))
        servicingCompliance = New SharedBusi.COServicingCompliance.ServicingCompliancePlus(
            userName, password,
            oWebSvc.Endpoint.Address.ToString(),
            ConfigurationManager.AppSettings("GARNORENWebServicesURL"),
            m_iVehicleID, m_oClientData.GetJurisdictionID)

        Dim webErrors As New SharedBusi.COServicingCompliance.WebServiceErrors()
        Dim financialAssistanceAmount As Decimal = Nothing

        ' The form's ServiceID is mapped to an event-log service ID, because the branches below
        ' test event-log IDs except for the change-out case.
        Dim eLServiceID As EventLogServiceID = m_oClientData.GetDataStatic.GetEventLogServiceXREF(serviceID)

        If servicingCompliance.ClientData Is Nothing Then
            Return False
        Else
            ' Update clientData object with values gathered from the UI.
            ' Fill in clientData properties
            If Not String.IsNullOrEmpty(oClient.DLNum) Then
                servicingCompliance.ClientData.DriversLicenseNumber = oClient.DLNum
            End If
            If Not String.IsNullOrEmpty(m_oVehicleSnapshot.VIN) Then
                servicingCompliance.ClientData.VehicleId = m_oVehicleSnapshot.VIN
            End If

            ' Checking for other vehicles
            DebugPrint("Busi reports vehicle not installed.")
            ' When the object does not yet see the vehicle as installed, the state's vehicle list
            ' is fetched first. Its return value is not used here, and IsInstalled is asked again
            ' before branching.
            If Not servicingCompliance.IsInstalled() Then
                DebugPrint("Calling GetInterlockVehicles")
                servicingCompliance.GetInterlockVehicles(webErrors)
            End If

            ' The eight event types listed here all mean the vehicle should be installed with the
            ' state, or checked in if it already is.
            Dim installEvents As New List(Of EventLogServiceID)
            installEvents.Add(EventLogServiceID.Initial)
            installEvents.Add(EventLogServiceID.Normal)
            installEvents.Add(EventLogServiceID.V25)
            installEvents.Add(EventLogServiceID.L3)
            installEvents.Add(EventLogServiceID.Ind)
            installEvents.Add(EventLogServiceID.LOFU)
            installEvents.Add(EventLogServiceID.BypassCalCor)
            installEvents.Add(EventLogServiceID.LOBSetup)

            'IF TRANSACTION IS TRUE
            DebugPrint("Calling InstallOrCheckIn for service " & eLServiceID)

            If installEvents.Contains(eLServiceID) Then
                ' Install path: eligibility first, then the financial-assistance prompt, then the
                ' install request.
                If Not servicingCompliance.IsInstalled() Then
                    DebugPrint("Busi reports vehicle not installed.")
                    Dim isEligible As Boolean = servicingCompliance.InstallEligibility(webErrors)

                    DebugPrint("CO Eligible?" & CStr(isEligible))

                    Dim isRunDueToFinAssist As Boolean = False
                    If Not isEligible Then
                        ' Any fatal error stops the service and lists every returned error
                        ' description, fatal or not. Non-fatal errors only ask the user whether to
                        ' go on anyway.
                        If webErrors.ErrorCodes.Any(Function(e) e.IsFatal) Then
                            Dim reason As String = ""
                            For Each webError In webErrors.ErrorCodes
                                reason &= webError.Description & vbCrLf
                            Next
                            MsgBox(reason, vbOKOnly, m_oClientData.LangResource.GetTextC(ResTextClient.T_305627))
                            Return False
                        Else
                            isEligible = (MsgBoxResult.Yes = MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.T_305626), vbYesNo, m_oClientData.LangResource.GetTextC(ResTextClient.T_305628)))
                            If Not isEligible Then
                                Return False
                            End If
                        End If
                    End If
                    Dim installResult = New SharedBusiCommon.COServicingCompliance.InstallResult()

                    ' The user's answer to the assistance prompt is sent with the request and, on
                    ' success, also sets Indigent on both the client and the invoice.
                    isRunDueToFinAssist = (MsgBoxResult.Yes = MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.T_305629), vbYesNo, m_oClientData.LangResource.GetTextC(ResTextClient.T_305630)))
                    servicingCompliance.ClientData.FinancialAssistApply = isRunDueToFinAssist

                    ' call install interlock WS
                    DebugPrint("Installing Interlock in CO")
                    If servicingCompliance.InstallInterlock(installResult, webErrors) Then
                        SaveServicingComplianceDocs(pdfList, installResult.LetterPDF, installResult.FinancialLetterPDF)
                        oClient.Indigent = isRunDueToFinAssist
                        invoice.Indigent = isRunDueToFinAssist
                        ' An existing ProgEOPEligibleDate is kept; only an empty one takes the
                        ' state's estimated removal date, on both the client and the invoice.
                        If oClient.ProgEOPEligibleDate Is Nothing Then
                            oClient.ProgEOPEligibleDate = installResult.EstimatedRemovalDate
                            invoice.ProgEOPEligibleDate = installResult.EstimatedRemovalDate
                        End If

                        ' The updated client is saved as a demographics manifest item so the
                        ' Indigent flag and date persist.
                        m_oClientData.GetManifestWork().SaveManifestObject(ManifestItemType.ClientDemographics, oClient, WebUserID.None)
                        financialAssistanceAmount = installResult.FinancialAssistanceAmount
                    End If
                Else ' means we are calling check-in to CO
                    Dim checkInResult = New SharedBusiCommon.COServicingCompliance.CheckInResult()

                    DebugPrint("Checking in vehicle.")
                    ' Check-in updates the same date and demographics as install but leaves
                    ' Indigent unchanged.
                    If servicingCompliance.CheckInVehicle(checkInResult, webErrors) Then

                        SaveServicingComplianceDocs(pdfList, checkInResult.LetterPDF, checkInResult.FinancialLetterPDF)

                        If oClient.ProgEOPEligibleDate Is Nothing Then
                            oClient.ProgEOPEligibleDate = checkInResult.EstimatedRemovalDate
                            invoice.ProgEOPEligibleDate = checkInResult.EstimatedRemovalDate
                        End If

                        m_oClientData.GetManifestWork().SaveManifestObject(ManifestItemType.ClientDemographics, oClient, WebUserID.None)

                        financialAssistanceAmount = checkInResult.FinancialAssistanceAmount
                    End If
                End If
            ElseIf eLServiceID = EventLogServiceID.LOF Then

                ' could call LOF, new vehicle out, trigger in CO removal, check elibility and results
                Dim isEligible = servicingCompliance.RemovalEligibility(webErrors)
                ' RemovalEligibility has already run before this dialog, but a cancelled dialog
                ' returns False before its errors are acted on.
                Dim fakeform As New fRemovalReason(m_fMainForm, m_oClientData)
                fakeform.ShowDialog(Me)
                Dim nReason As SharedBusi.COServicingCompliance.ServicingCompliance.RemovalReason
                If fakeform.Selected Then
                    nReason = fakeform.RemovalReason
                Else
                    Return False
                End If
                If Not isEligible Then
                    If webErrors.ErrorCodes.Any(Function(e) e.IsFatal) Then
                        Dim reason As String = ""
                        For Each webError In webErrors.ErrorCodes
                            reason &= webError.Description & vbCrLf
                        Next
                        MsgBox(reason, vbOKOnly, m_oClientData.LangResource.GetTextC(ResTextClient.T_305627))
                        Return False
                    Else
                        isEligible = (MsgBoxResult.Yes = MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.T_305626), vbYesNo, m_oClientData.LangResource.GetTextC(ResTextClient.T_305628)))
                        If Not isEligible Then
                            Return False
                        End If
                    End If
                End If

                Dim removeResult As New SharedBusiCommon.COServicingCompliance.RemovalResult
                ' AndAlso means RemoveInterlock is sent only for a vehicle the object sees as
                ' installed; otherwise the service still passes with nothing removed.
                If servicingCompliance.IsInstalled AndAlso servicingCompliance.RemoveInterlock(nReason, removeResult, webErrors) Then
                    SaveServicingComplianceDocs(pdfList, removeResult.LetterPDF, removeResult.FinancialLetterPDF)
                    financialAssistanceAmount = removeResult.FinancialAssistanceAmount
                End If

            ElseIf serviceID = ServiceID.CompanyChangeOut AndAlso m_iNewVehicleID <> -1 Then

                ' could call LOF, new vehicle out, trigger in CO removal, check elibility and results
                ' IMPORTANT NOTE: We ignore the RemovalEligibility here
                ' We will call change vehicle 
                '   - with note message (set to ManufacturerChangeout)
                '   - use the note's removal reason
                '   - call InstallEligibility, with errors, and auto-remove if the only error is that the DL already has an interlock
                '   - don't want to code the notes/reason changes, use the Vehihele REmove Reason

                Dim removeResult As New SharedBusiCommon.COServicingCompliance.RemovalResult
                ' Removal eligibility is not checked on this path, and any assistance amount from
                ' the removal is not credited. Only its letters are kept.
                If servicingCompliance.IsInstalled AndAlso
                        servicingCompliance.RemoveInterlock(SharedBusi.COServicingCompliance.ServicingCompliance.RemovalReason.ManufactureChangeOut, removeResult, webErrors) Then
                    SaveServicingComplianceDocs(pdfList, removeResult.LetterPDF, removeResult.FinancialLetterPDF)
                End If
                ' ChangeVehicle must follow the removal so the reinstall below applies to
                ' m_iNewVehicleID rather than the removed vehicle.
                servicingCompliance.ChangeVehicle(m_iNewVehicleID)

                ' AndAlso means GetInterlockVehicles is asked only when the object does not see
                ' the new vehicle as installed. Install runs only when the state also lists none.
                If Not servicingCompliance.IsInstalled AndAlso Not servicingCompliance.GetInterlockVehicles(webErrors) Then   ' Re-Install the same vehicle if the state reports it as removed
                    Dim installResult = New SharedBusiCommon.COServicingCompliance.InstallResult()
                    If servicingCompliance.InstallInterlock(installResult, webErrors) Then
                        SaveServicingComplianceDocs(pdfList, installResult.LetterPDF, installResult.FinancialLetterPDF)
                        financialAssistanceAmount = installResult.FinancialAssistanceAmount
                    End If
                End If

            End If

            If (financialAssistanceAmount > 0) Then
                DebugPrint("VehicleId=" & servicingCompliance.ClientData.VehicleId & " Financial assistance amount= " & financialAssistanceAmount)
                ' Here the credit goes on the open invoice's AdditionalPayments instead of a saved
                ' manifest invoice.
                invoice.AdditionalPayments.Add(New cPayment(-1, "Financial Assistance - State of Colorado", PayType.Credit, Date.Now, "", financialAssistanceAmount))
            Else
                DebugPrint("VehicleId=" & servicingCompliance.ClientData.VehicleId & " No financial assistance")
            End If

            ' Set on every path that gets this far, including service types that matched no
            ' branch.
            invoice.LockServiceType = True

            ' At this point, we've possibly installed.
            ' See if we have any pdfs to show the user
            For Each path In pdfList
                Try
                    ' Each PDF opens in its own modal viewer, so the user closes them one at a
                    ' time in list order, letter before financial letter.
                    Using viewer As fPDFViewer = New fPDFViewer(path, False)
                        viewer.Size = New Size(550, 712)
                        viewer.Text = path
                        viewer.BringToFront()
                        viewer.ShowDialog(Me)
                    End Using
                Catch ex As Exception
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.T_305604) & path, MsgBoxStyle.Critical, "Error")
                End Try
            Next
            Return True
        End If
    End Function

    ''' <summary>
    ''' Writes each non-null PDF into the event-log app-data folder as
    ''' &lt;clientID&gt;_Letter_&lt;timestamp&gt;.pdf or
    ''' &lt;clientID&gt;_FinancialLetter_&lt;timestamp&gt;.pdf, and appends only written paths to
    ''' pdfList for the caller to show.
    ''' </summary>
    Private Sub SaveServicingComplianceDocs(ByRef pdfList As IList(Of String), ByVal letterPDF As Byte(), ByVal financialLetterPDF As Byte())
        Dim saveDirRoot As String = m_oClientData.SettingsGeneral.EventLogDirAppData

        If letterPDF IsNot Nothing Then
            Dim filePath As String = System.IO.Path.Combine(saveDirRoot,
                                              String.Format("{0}_Letter_{1}.pdf", m_iClientID, Date.Now.ToString("yyMMdd_HHmmss")))
            ' Timestamps have one-second resolution, so two saves in the same second give the same
            ' name. The list count is then appended; with two paths already listed, the name gains
            ' "_2" before ".pdf".
            If pdfList.Contains(filePath) Then filePath = System.IO.Path.Combine(saveDirRoot, System.IO.Path.GetFileNameWithoutExtension(filePath) & "_" & CStr(pdfList.Count) & ".pdf")
            ' The path is listed only when SaveToPDFFile reports that the write succeeded.
            If SaveToPDFFile(filePath, letterPDF) Then
                pdfList.Add(filePath)
            End If
        End If
        If financialLetterPDF IsNot Nothing Then
            Dim filePath As String = System.IO.Path.Combine(saveDirRoot,
                                              String.Format("{0}_FinancialLetter_{1}.pdf", m_iClientID, Date.Now.ToString("yyMMdd_HHmmss")))
            If pdfList.Contains(filePath) Then filePath = System.IO.Path.Combine(saveDirRoot, System.IO.Path.GetFileNameWithoutExtension(filePath) & "_" & CStr(pdfList.Count) & ".pdf")
            If SaveToPDFFile(filePath, financialLetterPDF) Then
                pdfList.Add(filePath)
            End If
        End If
    End Sub
    ''' <summary>
    ''' File.Create overwrites an existing file of that name. Any exception, such as an unwritable
    ''' folder, gives False so the caller leaves the path out of the list.
    ''' </summary>
    Private Function SaveToPDFFile(ByVal fileName As String, data As Byte()) As Boolean
        Try
            Using writer As New System.IO.BinaryWriter(System.IO.File.Create(fileName))
                writer.Write(data)
                writer.Flush()
                writer.Close()
            End Using
        Catch
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' With no device communication, the form is set so the service can finish without an event
    ''' log. It is marked complete, Continue and comment inputs are enabled, the log path and status
    ''' are cleared, and Monitor is disabled. Returns the flag so callers can skip device steps.
    ''' </summary>
    Public Function CheckForNoComm() As Boolean

        If m_bNoComm Then
            MarkServiceComplete()
            EnableShowButton(butContinue, True)
            m_sEventLogPath = ""
            AllowCommentInputs(True)
            m_fMainForm.ShowStatus("")
            EnableShowButton(butMonitor, False)
        End If
        Return m_bNoComm

    End Function


    ''' <summary>
    ''' Builds calibration properties from the general settings and the current location, plus fixed
    ''' rise, baseline, temperature and interval limits.
    ''' </summary>
    Public Function GetCalibrationSettings() As cCalibrationProperties
        Dim oProperties As New cCalibrationProperties
        With oProperties
            ' SolutionValue is stored scaled by 1000, so a setting of 80 gives 0.08. The same
            ' scaled value is passed for the altitude adjustment below.
            .Solution = m_oClientData.SettingsGeneral.SolutionValue / 1000
            ' A location without its own CalTolerance uses the default tolerance of 0.005.
            If IsNothing(m_oLocationMe.CalTolerance) Then
                .Tolerance = 0.005
            Else
                .Tolerance = CType(m_oLocationMe.CalTolerance, Decimal)
            End If
            .DryGasBlowTime = m_oLocationMe.DryGasBlowTime
            .DryGasPurgeTime = m_oLocationMe.DryGasPurgeTime
            .DryGasEnable = m_oLocationMe.DryGas
            .AdjustedSolution = Device.getAltitudeAdjustedSolutionValue(m_oLocationMe.Elevation, m_oClientData.SettingsGeneral.SolutionValue / 1000)
            .Altitude = m_oLocationMe.Elevation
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
        Return oProperties
    End Function
End Class
