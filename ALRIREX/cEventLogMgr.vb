''' <summary>
''' Event logs downloaded from a unit: saving one with its details, and the lists read back from them, in the
''' jurisdiction's database.
''' </summary>
Public Class cEventLogMgr
    Inherits cDataMgrBase

    Public Sub New(ByVal oConfigInfo As cConfigInfo, ByVal sConnectionStringJur As String)
        MyBase.New(oConfigInfo, sConnectionStringJur)
    End Sub

    ''' <summary>
    ''' Saves the event log and one detail row per detail in one transaction; returns the new EventLogID.
    ''' </summary>
    Public Function SaveEventLog(ByVal oEventLogDR As cEventLogDR, ByVal oEventLogDetails As List(Of cEventLogDetailDR),
                                 ByVal AuditID As WebUserID) As Integer
        Dim iEventLogID As Integer
        Using oConn As NpgsqlConnection = GetConnectionJur()
            ' The header and every detail insert share this transaction. If any call throws,
            ' Commit is never reached and disposing the uncommitted transaction rolls all of them
            ' back, so no header is left without its details.
            Using oTrans As NpgsqlTransaction = oConn.BeginTransaction()
                Using oCmd As NpgsqlCommand = Command(oConn, "usp_EventLog_Save")
                    oCmd.Parameters.AddWithValue("@VehicleID", cNull.ToDB(oEventLogDR.VehicleID))
                    oCmd.Parameters.AddWithValue("@LocationID", oEventLogDR.LocationID)
                    oCmd.Parameters.AddWithValue("@AppointmentID", cNull.ToDB(oEventLogDR.AppointmentID))
                    oCmd.Parameters.AddWithValue("@EventlogServiceID", oEventLogDR.EventlogServiceID)
                    oCmd.Parameters.AddWithValue("@SerialNumber", cNull.ToDB(oEventLogDR.SerialNumber))
                    oCmd.Parameters.AddWithValue("@ServiceDate", cNull.ToDB(oEventLogDR.ServiceDate))
                    oCmd.Parameters.AddWithValue("@EventCount", oEventLogDR.EventCount)
                    oCmd.Parameters.AddWithValue("@TransactionType", cNull.ToDB(oEventLogDR.TransactionType))
                    oCmd.Parameters.AddWithValue("@Client_FName", cNull.ToDB(oEventLogDR.Client_FName))
                    oCmd.Parameters.AddWithValue("@Client_LName", cNull.ToDB(oEventLogDR.Client_LName))
                    oCmd.Parameters.AddWithValue("@Comments", cNull.ToDB(oEventLogDR.Comments))
                    oCmd.Parameters.AddWithValue("@AuditID", CInt(AuditID))
                    ' Each command is enlisted in the transaction explicitly, and the detail
                    ' commands below reuse the same connection and transaction.
                    oCmd.Transaction = oTrans
                    ' The new EventLogID is the first column of the first row that
                    ' usp_EventLog_Save returns; CInt turns a missing result (Nothing) into 0 and
                    ' throws InvalidCastException on DBNull.
                    iEventLogID = CInt(oCmd.ExecuteScalar())
                End Using
                ' One usp_EventLogDetail_Insert call per item, each keyed by the EventLogID just
                ' returned; an empty list saves only the header.
                For Each oDetail As cEventLogDetailDR In oEventLogDetails
                    Using oCmd As NpgsqlCommand = Command(oConn, "usp_EventLogDetail_Insert")
                        oCmd.Parameters.AddWithValue("@EventLogID", iEventLogID)
                        oCmd.Transaction = oTrans
                        oCmd.ExecuteNonQuery()
                    End Using
                Next
                ' Committed only after the last detail succeeds, so the ID below is returned only
                ' from a committed save.
                oTrans.Commit()
            End Using
        End Using
        Return iEventLogID
    End Function

    Public Function GetEventLogHistory(ByVal iVehicleID As Long, ByVal iWebUserID As WebUserID) As List(Of cEventLogHistoryDR)
        Return Rows(Of cEventLogHistoryDR)("usp_EventLog_History", "@VehicleID", iVehicleID)
    End Function

    ''' <summary>The details of the event log that the report type lists (all of them for a type without codes).</summary>
    Public Function GetEventLogDetailByReportType(ByVal iEventLogID As Integer, ByVal iEventLogReportID As EventLogReportID) As List(Of cEventLogDetailRptDR)
        ' The report type enum is passed as its integer value.
        Return Rows(Of cEventLogDetailRptDR)("usp_EventLogDetail_ByReportType", "@EventLogID", iEventLogID, "@EventLogReportID", CInt(iEventLogReportID))
    End Function

    Public Function GetEventLogDetailPhotoViolation(ByVal iEventLogID As Integer) As List(Of cEventLogDetailPhotoViolationDR)
        Return Rows(Of cEventLogDetailPhotoViolationDR)("usp_EventLogDetail_PhotoViolation", "@EventLogID", iEventLogID)
    End Function

    ''' <summary>
    ''' Event logs serviced in the period at the locations (comma-separated ids) with at least iMinEventCount
    ''' events; the code and program type lists narrow it when not empty.
    ''' </summary>
    Public Function GetEventLogReportingList(ByVal dStartDate As DateTime, ByVal dEndDate As DateTime, ByVal sLocationIDs As String,
                                             ByVal sEventLogCodeIDs As String, ByVal sProgramTypeIDs As String,
                                             ByVal iMinEventCount As Integer, ByVal iWebUserID As WebUserID) As List(Of cEventLogReporting_ListDR)
        ' The code and program type lists go through cNull.ToSysString, while the location list,
        ' the dates and the minimum event count are passed unchanged.
        Return Rows(Of cEventLogReporting_ListDR)("usp_EventLog_ReportingList", "@StartDate", dStartDate, "@EndDate", dEndDate,
            "@LocationIDs", sLocationIDs, "@EventLogCodeIDs", cNull.ToSysString(sEventLogCodeIDs),
            "@ProgramTypeIDs", cNull.ToSysString(sProgramTypeIDs), "@MinEventCount", iMinEventCount)
    End Function

    ''' <summary>
    ''' Builds a stored-procedure command on the caller's connection, so CommandText is the
    ''' procedure name; the caller adds parameters, sets any transaction and disposes the command.
    ''' </summary>
    Private Function Command(ByVal oConn As NpgsqlConnection, ByVal sProc As String) As NpgsqlCommand
        Dim oCmd As NpgsqlCommand = oConn.CreateCommand()
        oCmd.CommandType = CommandType.StoredProcedure
        oCmd.CommandText = sProc
        Return oCmd
    End Function

    ''' <summary>One item per row the procedure returns (name, value pairs are its parameters).</summary>
    Private Function Rows(Of T As New)(ByVal sProc As String, ByVal ParamArray aNameValues() As Object) As List(Of T)
        ' An empty result gives an empty list, never Nothing.
        Dim colRows As New List(Of T)
        Using oConn As NpgsqlConnection = GetConnectionJur()
            Using oCmd As NpgsqlCommand = Command(oConn, sProc)
                ' Arguments come in name, value pairs and i steps 0, 2, 4, so ("@EventLogID", 7,
                ' "@EventLogReportID", 2) adds two parameters; an odd count makes aNameValues(i +
                ' 1) throw IndexOutOfRangeException.
                For i As Integer = 0 To aNameValues.Length - 1 Step 2
                    oCmd.Parameters.AddWithValue(CStr(aNameValues(i)), aNameValues(i + 1))
                Next
                ' The nesting of the Using blocks closes the reader before the command and the
                ' connection are disposed.
                Using oReader As NpgsqlDataReader = oCmd.ExecuteReader()
                    While oReader.Read()
                        ' One new T per row read, so the list's Count equals the number of rows
                        ' returned.
                        colRows.Add(New T())
                    End While
                End Using
            End Using
        End Using
        Return colRows
    End Function

End Class
