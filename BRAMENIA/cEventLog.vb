''' <summary>
''' Turns an uploaded device event log file into a saved event log record and files the source under
''' a status folder. ProcessEventLogUploaded calls ProcessEventLog, which checks the file, reads it
''' into a device event log object, copies header fields onto the caller's cEventLogDR,
''' post-processes the details and saves them through SaveEventLog. The returned status then picks
''' the subfolder the file is moved to. SaveEventLog validates before writing and hands exceptions
''' to ValidateFail instead of throwing. The class's own queries and saves go through a cEventLogMgr
''' that is created lazily and then reused.
''' </summary>
Public Class cEventLog
    Inherits PlusBusi.cEventLog

    ''' <summary>
    ''' Created on the first call to DataMgrBase and reused; DataMgr casts it back to cEventLogMgr,
    ''' so an override of DataMgrBase must return that type or a derived one.
    ''' </summary>
    Dim m_oDataMgr As ALRIREX.cEventLogMgr


    Public Sub New(ByVal oJurInfo As PlusBusiCommon.cJurisdictionInfo, _
          ByVal oConfigInfo As PlusCommon.cConfigInfo)
        MyBase.New(oJurInfo, oConfigInfo)
    End Sub

    Public Sub New()

    End Sub

    Protected Overridable Function DataMgrBase() As ALRIREX.cDataMgrBase

        If m_oDataMgr Is Nothing Then
            m_oDataMgr = New ALRIREX.cEventLogMgr( _
                        ConfigInfo(), GetConnectionStringJur())
        End If
        Return m_oDataMgr

    End Function

    Protected Function DataMgr() As ALRIREX.cEventLogMgr
        Return CType(DataMgrBase(), ALRIREX.cEventLogMgr)
    End Function

    ''' <summary>
    ''' Returns a status and fills sErrorMsg on every failure path; the caller's oEventLogDR is
    ''' changed in place with values from the device file before it is saved.
    ''' </summary>
    Public Function ProcessEventLog(ByVal oEventLogDR As PlusDataTransfer.cEventLogDR, _
                                    ByVal bManualProcess As Boolean, ByVal iWebUserID As PlusDomain.WebUserID, _
                                    ByVal sEventLogDir As String, ByVal sPhotoDir As String, _
                                    ByVal sClientPhotoDir As String, _
                                    ByRef sErrorMsg As String) As PlusBusi.cEventLog.LOGPROCESS_RETURN

        Dim sFilePath As String
        Dim oDeviceEventlogFileDR As BRIDEVEL_DeviceCommon.cEventlogFileDR
        Dim oPostProcessEventLogDetails As List(Of PlusDataTransfer.cEventLogDetailDR)
        Dim oValidationErrors As List(Of PlusCommon.cValidationError)
        Dim oAppt As PlusDomain.Appointment

        ' The photo folder is created before any check, so it exists even when the method returns
        ' File_Not_Found or Held.
        PlusCommon.FileUtil.DirCreate(sPhotoDir)

        sFilePath = System.IO.Path.Combine(sEventLogDir, oEventLogDR.FileName)
        If Not System.IO.File.Exists(sFilePath) Then
            sErrorMsg = String.Concat("EVT file does not exist '", sFilePath, "'")
            Return LOGPROCESS_RETURN.File_Not_Found
        End If

        ' Automatic processing refuses logs flagged DifferentClient and reports Held; a manual run
        ' with bManualProcess True skips this check and continues.
        If Not bManualProcess AndAlso oEventLogDR.DifferentClient Then
            sErrorMsg = "Cant process V1HELD with DifferentClient"
            Return LOGPROCESS_RETURN.Held
        End If

        'Read event log
        oDeviceEventlogFileDR = New BRIDEVEL_DeviceCommon.cEventlogFileDR()
        ' The photo folder here is Path.Combine(sPhotoDir, FileName), and the detail
        ' post-processing below uses the same path with a trailing "\", so both name the
        ' same folder whether or not sPhotoDir ends with a separator.
        oDeviceEventlogFileDR.Read_EventLog(sFilePath, System.IO.Path.Combine(sPhotoDir, oEventLogDR.FileName), sClientPhotoDir)

        ' The detail count check applies only when the header reports a nonzero EventCount: a
        ' header of 12 with 11 parsed details returns Read_Failed, while a header of 0 accepts any
        ' number of details.
        If oDeviceEventlogFileDR Is Nothing Then
            sErrorMsg = "Cant Read_EventLog"
            Return LOGPROCESS_RETURN.Read_Failed

        ElseIf oDeviceEventlogFileDR.EventCount <> 0 AndAlso _
            oDeviceEventlogFileDR.EventCount <> oDeviceEventlogFileDR.EventLogDetails.Count Then

            sErrorMsg = String.Concat("Event detail count does not match ", _
                    oDeviceEventlogFileDR.EventCount.ToString, "!=", _
                    oDeviceEventlogFileDR.EventLogDetails.Count.ToString)
            Return LOGPROCESS_RETURN.Read_Failed
        End If

        'Begin Transmute Eventlog file into PLUS formatted  Event Log
        With oEventLogDR
            .TransactionType = BRIDEVEL_DeviceCommon.cEventLogCode.GetEventlogServiceText( _
                    CType(oDeviceEventlogFileDR.EventLogServiceID, PlusDomain.EventLogServiceID))

            .SPCode = oDeviceEventlogFileDR.LocationID
            ' A ServiceDate already set on the record is kept; only a null one is filled from the
            ' time the log was downloaded.
            If PlusCommon.cNull.IsNullVal(oEventLogDR.ServiceDate) Then
                .ServiceDate = oDeviceEventlogFileDR.LogDownloadDT
            End If
            .EventCount = oDeviceEventlogFileDR.EventCount
            .Technician = oDeviceEventlogFileDR.TechNum
            .ReportType = oDeviceEventlogFileDR.ReportType
            .CameraSerial = oDeviceEventlogFileDR.CameraSerial

        End With

        'Post process event log detail
        oPostProcessEventLogDetails = PostProcessEventLogDetails( _
                oDeviceEventlogFileDR.EventLogDetails, _
                String.Concat(System.IO.Path.Combine(sPhotoDir, oEventLogDR.FileName), "\"), _
                oEventLogDR.Tampering)

        ' A Nothing result from post-processing stops here with Read_Failed before SaveEventLog is
        ' called.
        If oPostProcessEventLogDetails Is Nothing Then
            sErrorMsg = "PostProcessEventLogDetails failed"
            Return LOGPROCESS_RETURN.Read_Failed
        End If

        oValidationErrors = SaveEventLog(oEventLogDR, oPostProcessEventLogDetails, iWebUserID)

        ' The appointment lookup and VehicleSwap run after the save and before the validation
        ' check, so they happen even when SaveEventLog returned errors; the swap needs service ID
        ' 28 and a NewVehicleID other than -1 or 0.
        If oEventLogDR.EventlogServiceID = 1 Then
            oAppt = RepoJur.Appointments.FirstOrDefault(Function(x) x.AppointmentID = oEventLogDR.AppointmentID)

            If oAppt IsNot Nothing AndAlso oAppt.ServiceID = 28 AndAlso oAppt.NewVehicleID <> -1 _
            AndAlso oAppt.NewVehicleID <> 0 Then
                VehicleSwap(oAppt.AppointmentID, oAppt.VehicleID, oAppt.NewVehicleID, iWebUserID)
            End If
        End If

        ' Only the first validation error goes into sErrorMsg, and any number of errors maps to
        ' Read_Failed.
        If oValidationErrors.Count > 0 Then
            sErrorMsg = "Process Event details failed " & oValidationErrors(0).ToString2
            Return LOGPROCESS_RETURN.Read_Failed
        End If


        Return LOGPROCESS_RETURN.OK_Processed

    End Function

    Public Function ProcessEventLogUploaded(ByVal oEventLogDR As PlusDataTransfer.cEventLogDR, _
                                    ByVal bManualProcess As Boolean, ByVal iWebUserID As PlusDomain.WebUserID, _
                                    ByVal sEventLogDir As String, ByVal sPhotoDir As String, _
                                    ByVal sClientPhotoDir As String) As PlusBusi.cEventLog.LOGPROCESS_RETURN
        'Copy file in Eventlog folder to V1Held or Failed or processed dirs

        Dim eRet As PlusBusi.cEventLog.LOGPROCESS_RETURN
        Dim sErr, sNewDir As String
        Dim sSourcePath, sDestPath As String

        sErr = ""
        sNewDir = ""
        ' The error text from ProcessEventLog stays local; callers of this method get only the
        ' status.
        eRet = ProcessEventLog(oEventLogDR, bManualProcess, iWebUserID, sEventLogDir, sPhotoDir, sClientPhotoDir, _
                                sErr)

        Select Case eRet

            ' A missing source file has nothing to move, so the method returns without touching
            ' any folder.
            Case LOGPROCESS_RETURN.File_Not_Found
                Return eRet

            Case LOGPROCESS_RETURN.Held
                sNewDir = "v1held\"

            Case LOGPROCESS_RETURN.Read_Failed
                sNewDir = "failed\"

            Case LOGPROCESS_RETURN.OK_Processed
                sNewDir = "processed\"

        End Select

        ' sNewDir stays empty only for a status not listed above, which leaves the file where it
        ' is.
        If Not String.IsNullOrWhiteSpace(sNewDir) Then
            sSourcePath = System.IO.Path.Combine(sEventLogDir, oEventLogDR.FileName)
            sNewDir = System.IO.Path.Combine(sEventLogDir, sNewDir)
            PlusCommon.FileUtil.DirCreate(sNewDir)
            sDestPath = System.IO.Path.Combine(sNewDir, oEventLogDR.FileName)
            ' File.Move throws when the destination exists, so an older copy with the same name is
            ' deleted first and the newest upload replaces it.
            PlusCommon.FileUtil.FileDelete(sDestPath)
            System.IO.File.Move(sSourcePath, sDestPath)
        End If

        Return eRet

    End Function


    ''' <summary>
    ''' The reporting getters below forward their arguments unchanged to the data manager.
    ''' </summary>
    Public Overridable Function GetEventLogHistory(ByVal iVehicleID As Long, _
                                        ByVal iWebUserID As PlusDomain.WebUserID) As List(Of PlusDataTransfer.cEventLogHistoryDR)
        Return DataMgr.GetEventLogHistory(iVehicleID, iWebUserID)
    End Function

    Public Overridable Function GetEventLogDetailByReportType(ByVal iEventLogID As Integer, _
                                        ByVal iEventLogReportID As PlusDomain.EventLogReportID) As List(Of PlusDataTransfer.cEventLogDetailRptDR)
        Return DataMgr.GetEventLogDetailByReportType(iEventLogID, iEventLogReportID)
    End Function

    Public Overridable Function GetEventLogDetailPhotoViolation(ByVal iEventLogID As Integer) As List(Of PlusDataTransfer.cEventLogDetailPhotoViolationDR)
        Return DataMgr.GetEventLogDetailPhotoViolation(iEventLogID)
    End Function

    Public Overridable Function GetEventLogReportingList(ByVal dStartDate As DateTime, _
                ByVal dEndDate As DateTime, ByVal sLocationIDs As String, _
                ByVal sEventLogCodeIDs As String, ByVal sProgramTypeIDs As String, _
                ByVal iMinEventCount As Integer, _
                                        ByVal iWebUserID As PlusDomain.WebUserID) As List(Of PlusDataTransfer.cEventLogReporting_ListDR)
        Return DataMgr.GetEventLogReportingList(dStartDate, dEndDate, sLocationIDs, sEventLogCodeIDs, _
                                                sProgramTypeIDs, iMinEventCount, iWebUserID)
    End Function

    ''' <summary>
    ''' The detail rows are written only when ValidateEventLog returns an empty list;
    ''' ProcessEventLog treats a non-empty result as failure.
    ''' </summary>
    Public Function SaveEventLog(ByVal oEventLogDR As PlusDataTransfer.cEventLogDR, _
                                ByVal oEventLogDetails As List(Of PlusDataTransfer.cEventLogDetailDR), _
                                ByVal AuditID As PlusDomain.WebUserID) As List(Of PlusCommon.cValidationError)


        Dim sInstallDetailIDs As New List(Of String)
        Dim oValidationErrors As List(Of PlusCommon.cValidationError)

        'Validate Event Log detail
        oValidationErrors = ValidateEventLog(sInstallDetailIDs)

        If oValidationErrors.Count = 0 Then
            Try
                Call DataMgr.SaveEventLog(oEventLogDR, oEventLogDetails, AuditID)

                ' After the save, Reset logs go on to UpdateReceiveMailInstDate and Calibration
                ' logs to UpdateDeinstallMailInstallDate; InspSvcVeh, InspSvcCam and Tampering
                ' logs take no further step.
                Select Case oEventLogDR.EventlogServiceID
                    Case PlusDomain.EventLogServiceID.Reset
                        Call UpdateReceiveMailInstDate(oEventLogDR, oEventLogDetails)

                    Case PlusDomain.EventLogServiceID.Calibration
                        Call UpdateDeinstallMailInstallDate(oEventLogDR, oEventLogDetails)

                    Case PlusDomain.EventLogServiceID.InspSvcVeh _
                        , PlusDomain.EventLogServiceID.InspSvcCam, _
                    PlusDomain.EventLogServiceID.Tampering
                End Select

            Catch ex As Exception
                ' An exception from the save or the follow-up update is not rethrown but passed to
                ' ValidateFail with the returned list and the name "SaveEventLog", so the caller
                ' still gets a list back.
                ValidateFail(oValidationErrors, "SaveEventLog", ex.Message)
            End Try

        End If

        Return oValidationErrors

    End Function

End Class
