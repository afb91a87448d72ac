''' <summary>
''' Client lists of a jurisdiction's database: searches, the general, monitor and installed lists and the WA
''' report's tables. Each list item stands for one client the procedure returns.
''' </summary>
Public Class cClientMgr
    Inherits cDataMgrBase

    Public Sub New(ByVal oConfigInfo As cConfigInfo, ByVal sConnectionStringJur As String)
        MyBase.New(oConfigInfo, sConnectionStringJur)
    End Sub

    ''' <summary>The clients of the criteria's jurisdiction.</summary>
    Public Function GetClientSearchList(ByVal crit As cClientSearchCriteria, ByVal iLanguage As Integer) As List(Of cClientSearchGridData)
        Return Rows(Of cClientSearchGridData)(Table("usp_Client_Search", "@JurisdictionID", crit.JurisdictionID, "@Installed", False))
    End Function

    Public Function GetClientEnrollSearchList(ByVal crit As cClientSearchCriteria, ByVal iLanguage As Integer) As List(Of cClientSearchGridData)
        Return GetClientSearchList(crit, iLanguage)
    End Function

    ''' <summary>The clients of the criteria's jurisdiction with a unit installed.</summary>
    Public Function GetClientListWithInstallTypes(ByVal crit As cClientSearchCriteria, ByVal iLanguage As Integer) As List(Of cClientSearchGridData)
        Return Rows(Of cClientSearchGridData)(Table("usp_Client_Search", "@JurisdictionID", crit.JurisdictionID, "@Installed", True))
    End Function

    ''' <summary>The WA report's header: the column titles of the client list.</summary>
    Public Function GetWAHeaderInfo() As DataTable
        Dim dt As DataTable = Table("usp_Client_Search", "@JurisdictionID", -1, "@Installed", False)
        dt.Rows.Clear()
        Return dt
    End Function

    Public Function GetClientSearchListWA(ByVal crit As cClientSearchCriteria, ByVal iLanguage As Integer) As DataTable
        Return Table("usp_Client_Search", "@JurisdictionID", crit.JurisdictionID, "@Installed", False)
    End Function

    ''' <summary>The location's clients in the status; sFilter matches the start of the last name.</summary>
    Public Function GetClientListGeneral(ByVal iLocationID As LocationID, ByVal iClientStatusID As ClientStatusID, ByVal bArchived As Boolean,
                                         ByVal bDelinquent As Boolean, ByVal sFilter As String, ByVal iBrandId As Integer) As List(Of cClient_ListGeneralDR)
        Return Rows(Of cClient_ListGeneralDR)(Table("usp_Client_ListGeneral", "@LocationID", CInt(iLocationID), "@ClientStatusID", CInt(iClientStatusID),
            "@Archived", bArchived, "@Delinquent", bDelinquent, "@Filter", cNull.ToSysString(sFilter), "@BrandId", iBrandId))
    End Function

    ''' <summary>The clients the web user monitors, in the status.</summary>
    Public Function GetClientListMonitor(ByVal iWebUserID As WebUserID, ByVal iClientStatusID As ClientStatusID, ByVal bArchived As Boolean,
                                         ByVal sFilter As String) As List(Of cClient_ListMonitorDR)
        Return Rows(Of cClient_ListMonitorDR)(Table("usp_Client_ListMonitor", "@WebUserID", CInt(iWebUserID), "@ClientStatusID", CInt(iClientStatusID),
            "@Archived", bArchived, "@Filter", cNull.ToSysString(sFilter)))
    End Function

    ''' <summary>The location's clients with a unit installed.</summary>
    Public Function GetClientListInstalled(ByVal iLocationID As LocationID, ByVal bDelinquent As Boolean, ByVal sFilter As String,
                                           ByVal iBrandId As Integer, ByVal dLocalDateTime As DateTime?) As List(Of cClient_ListInstalledDR)
        Return Rows(Of cClient_ListInstalledDR)(Table("usp_Client_ListInstalled", "@LocationID", CInt(iLocationID), "@Delinquent", bDelinquent,
            "@Filter", cNull.ToSysString(sFilter), "@BrandId", iBrandId))
    End Function

    Private Shared Function Rows(Of T As New)(ByVal dt As DataTable) As List(Of T)
        Return dt.Rows.Cast(Of DataRow)().Select(Function(r) New T()).ToList()
    End Function

    ''' <summary>The procedure's rows (name, value pairs are its parameters).</summary>
    Private Function Table(ByVal sProc As String, ByVal ParamArray aNameValues() As Object) As DataTable
        Dim dt As New DataTable()
        Using oConn As NpgsqlConnection = GetConnectionJur()
            Using oCmd As NpgsqlCommand = oConn.CreateCommand()
                oCmd.CommandType = CommandType.StoredProcedure
                oCmd.CommandText = sProc
                For i As Integer = 0 To aNameValues.Length - 1 Step 2
                    oCmd.Parameters.AddWithValue(CStr(aNameValues(i)), aNameValues(i + 1))
                Next
                Using oReader As NpgsqlDataReader = oCmd.ExecuteReader()
                    dt.Load(oReader)
                End Using
            End Using
        End Using
        Return dt
    End Function

End Class
