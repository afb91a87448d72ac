''' <summary>The DHSMV report queue (reports to the FL licensing agency) in the jurisdiction's database.</summary>
Public Class cFLReportMgr
    Inherits cDataMgrBase

    Public Sub New(ByVal oConfigInfo As cConfigInfo, ByVal sConnectionStringJur As String)
        MyBase.New(oConfigInfo, sConnectionStringJur)
    End Sub

    ''' <summary>
    ''' True only when the first column of the procedure's first row converts to a number above
    ''' zero, with 0 as the fallback given to cNull.ToSysInt32; e.g. a returned 1 gives True and 0
    ''' gives False. cProcCall.Execute disposes the connection, so each call opens a fresh one.
    ''' </summary>
    Private Function Done(ByVal sProc As String, ByVal oParams As Object) As Boolean
        Return cNull.ToSysInt32(cProcCall.Execute(GetConnectionJur(), sProc, oParams), 0) > 0
    End Function

    Public Function GetDHSMVQueueList(ByVal iStatus As DHSMVReportStatusID, ByVal dBeginDT As DateTime, ByVal dEndDT As DateTime, ByVal iLocationID As LocationID,
                                      ByVal SrchClientID As String, ByVal SrchDLNum As String, ByVal SrchDate As DateTime, ByVal SrchFirstName As String,
                                      ByVal SrchLastName As String) As List(Of cDHSMVQueue_ListDR)
        ' Each anonymous-type property becomes an @parameter of its name; SrchDate has no explicit
        ' name, so it is sent as @SrchDate. The status and location enums go as Int32, and Nothing
        ' strings go as DBNull.
        Return cProcCall.Rows(Of cDHSMVQueue_ListDR)(GetConnectionJur(), "usp_DHSMVQueue_List", New With {.StatusID = iStatus, .BeginDT = dBeginDT,
            .EndDT = dEndDT, .LocationID = iLocationID, .ClientID = SrchClientID, .DLNum = SrchDLNum, SrchDate, .FirstName = SrchFirstName, .LastName = SrchLastName})
    End Function

    Public Sub DHSMVData_InsertCollection(ByVal colInserts As List(Of cDHSMVData_InsertDR))
        ' Each insert is its own call on its own connection with no transaction, so a failure
        ' part-way leaves the earlier rows inserted; an empty list does nothing.
        For Each oInsert As cDHSMVData_InsertDR In colInserts
            ' The public properties of the item itself become the procedure's parameters.
            cProcCall.Execute(GetConnectionJur(), "usp_DHSMVData_Insert", oInsert)
        Next
    End Sub

    Public Function GetDHSMVReportData_ClientSwap(ByVal iOldClientID As Long, ByVal iNewClientID As Long) As List(Of cDHSMVReportDataDR)
        ' Result columns fill the cDHSMVReportDataDR properties of the same name, ignoring case; a
        ' null column, or one without a writable property, leaves the default.
        Return cProcCall.Rows(Of cDHSMVReportDataDR)(GetConnectionJur(), "usp_DHSMVReportData_ClientSwap", New With {.OldClientID = iOldClientID, .NewClientID = iNewClientID})
    End Function

    Public Function GetDHSMVReportData_Change(ByVal iClientID As Long) As List(Of cDHSMVReportDataDR)
        Return cProcCall.Rows(Of cDHSMVReportDataDR)(GetConnectionJur(), "usp_DHSMVReportData_Change", New With {.ClientID = iClientID})
    End Function

    Public Function GetDHSMVReportData_Lockout(ByVal iVehicleID As Long, ByVal sComment As String, ByVal iWebUserID As WebUserID) As List(Of cDHSMVReportDataDR)
        Return cProcCall.Rows(Of cDHSMVReportDataDR)(GetConnectionJur(), "usp_DHSMVReportData_Lockout", New With {.VehicleID = iVehicleID, .Comment = sComment, .WebUserID = CInt(iWebUserID)})
    End Function

    Public Function ApproveReport(ByVal iDHSMVReportID As Integer) As Boolean
        ' Approve, hide, resend, update and correct each return True only when their procedure's
        ' scalar result is positive, through Done.
        Return Done("usp_DHSMVReport_Approve", New With {.DHSMVReportID = iDHSMVReportID})
    End Function

    Public Function HideReport(ByVal iDHSMVReportID As Integer, ByVal bHide As Boolean) As Boolean
        Return Done("usp_DHSMVReport_Hide", New With {.DHSMVReportID = iDHSMVReportID, .Hide = bHide})
    End Function

    Public Function ResendReport(ByVal iDHSMVReportID As Integer) As Boolean
        Return Done("usp_DHSMVReport_Resend", New With {.DHSMVReportID = iDHSMVReportID})
    End Function

    Public Function UpdateReport(ByVal iDHSMVReportID As Integer, ByVal sReportText As String) As Boolean
        Return Done("usp_DHSMVReport_Update", New With {.DHSMVReportID = iDHSMVReportID, .RptText = sReportText})
    End Function

    ''' <summary>A report the agency refused, corrected: its text replaced and queued again.</summary>
    Public Function CorrectFailedReport(ByVal iDHSMVReportID As Integer, ByVal sReportText As String) As Boolean
        Return Done("usp_DHSMVReport_CorrectFailed", New With {.DHSMVReportID = iDHSMVReportID, .RptText = sReportText})
    End Function

    Public Sub SaveClientComment(ByVal iDHSMVReportID As Integer, ByVal sComment As String, ByVal iAuditID As WebUserID)
        ' The procedure's result is discarded, so a failure shows only as an exception.
        cProcCall.Execute(GetConnectionJur(), "usp_DHSMVReport_SaveClientComment", New With {.DHSMVReportID = iDHSMVReportID, .Comment = sComment, .AuditID = CInt(iAuditID)})
    End Sub

    ''' <summary>Records the agency's answer to a sent report (sent, answered, return code).</summary>
    Public Function GetDHSMVQueue_Update(ByVal iDHSMVReportID As Integer, ByVal dDateSent As DateTime, ByVal iDHSMVReturnCodeID As DHSMVReturnCodeID,
                                         ByVal dDateReturned As DateTime) As cDHSMVQueue_UpdateDR
        ' FirstOrDefault gives Nothing when the procedure returns no row, so callers must check
        ' before using the result; the return code enum is sent as Int32.
        Return cProcCall.Rows(Of cDHSMVQueue_UpdateDR)(GetConnectionJur(), "usp_DHSMVQueue_Update", New With {.DHSMVReportID = iDHSMVReportID, .DateSent = dDateSent,
            .DHSMVReturnCodeID = iDHSMVReturnCodeID, .DateReturned = dDateReturned}).FirstOrDefault()
    End Function

End Class
