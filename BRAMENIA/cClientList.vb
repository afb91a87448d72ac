' Serves client list and search queries for the current jurisdiction by passing each call to an
' ALRIREX.cClientMgr data manager. The manager is created on first use from the configuration and
' the jurisdiction connection string, then reused by every later call on the same instance. The
' search methods stamp the criteria with the current jurisdiction and pass the current language.
' The list methods pass their arguments through, and the installed list first normalizes its
' filter.
Imports PlusBusiCommon

<Serializable()> Public Class cClientList
    Inherits PlusBusi.cClientBusi

    ''' <summary>
    ''' Marked NonSerialized so the connection-bound manager is not carried with the serialized
    ''' object; after deserialization it is Nothing and DataMgrBase rebuilds it on the next call.
    ''' </summary>
    <NonSerialized> _
    Dim m_oDataMgr As ALRIREX.cClientMgr

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal oJurInfo As PlusBusiCommon.cJurisdictionInfo, _
                    ByVal oConfigInfo As PlusCommon.cConfigInfo)
        MyBase.New(oJurInfo, oConfigInfo)

    End Sub


    ''' <summary>
    ''' Overridable and typed as the base manager so a subclass can supply its own; DataMgr casts
    ''' the result to cClientMgr, so an override must return a cClientMgr or a derived type, or
    ''' every query fails with InvalidCastException.
    ''' </summary>
    Protected Overridable Function DataMgrBase() As ALRIREX.cDataMgrBase

        If m_oDataMgr Is Nothing Then
            m_oDataMgr = New ALRIREX.cClientMgr( _
                        ConfigInfo(), GetConnectionStringJur())
        End If
        Return m_oDataMgr

    End Function

    Protected Function DataMgr() As ALRIREX.cClientMgr
        Return CType(DataMgrBase(), ALRIREX.cClientMgr)
    End Function

    Public Overridable Function GetClientSearchList( _
                    ByVal crit As PlusDataTransfer.cClientSearchCriteria) As List(Of PlusDataTransfer.cClientSearchGridData)
        Dim iLanguage As Integer

        ' Overwrites the caller's criteria object in place, so any JurisdictionID the caller set
        ' is replaced and the new value stays visible to the caller after the call.
        crit.JurisdictionID = GetJurisdictionID()
        iLanguage = GetLanguage()


        Return DataMgr.GetClientSearchList(crit, iLanguage)

    End Function


    Public Overridable Function GetClientEnrollSearchList( _
                    ByVal crit As PlusDataTransfer.cClientSearchCriteria) As List(Of PlusDataTransfer.cClientSearchGridData)

        crit.JurisdictionID = GetJurisdictionID()
        Dim iLanguage As Integer = GetLanguage()


        Return DataMgr.GetClientEnrollSearchList(crit, iLanguage)

    End Function

    Public Overridable Function GetClientListWithInstallTypes( _
                    ByVal crit As PlusDataTransfer.cClientSearchCriteria) As List(Of PlusDataTransfer.cClientSearchGridData)

        crit.JurisdictionID = GetJurisdictionID()
        Dim iLanguage As Integer = GetLanguage()


        Return DataMgr.GetClientListWithInstallTypes(crit, iLanguage)

    End Function

    Public Overridable Function GetWAReportHeader() As DataTable

        Return DataMgr.GetWAHeaderInfo()

    End Function

    Public Overridable Function GetClientSearchListWA( _
                    ByVal crit As PlusDataTransfer.cClientSearchCriteria) As DataTable

        crit.JurisdictionID = GetJurisdictionID()
        Dim iLanguage As Integer = GetLanguage()

        Return DataMgr.GetClientSearchListWA(crit, iLanguage)

    End Function


    ''' <summary>
    ''' Unlike GetClientListInstalled, the filter is passed on as given, so Nothing or "%" reaches
    ''' the data manager unchanged.
    ''' </summary>
    Public Overridable Function GetClientListGeneral( _
                                     ByVal iLocationID As PlusDomain.LocationID, _
                                    ByVal iClientStatusID As PlusDomain.ClientStatusID, _
                                     ByVal bArchived As Boolean, _
                                     ByVal bDelinquent As Boolean, _
                                     Optional ByVal sFilter As String = "", Optional ByVal iBrandId As Integer = 1) As List(Of PlusDataTransfer.cClient_ListGeneralDR)
        Return DataMgr.GetClientListGeneral(iLocationID, iClientStatusID, _
                    bArchived, bDelinquent, sFilter, iBrandId)
    End Function

    Public Overridable Function GetClientListMonitor( _
                                ByVal iWebUserID As PlusDomain.WebUserID, _
                                 ByVal iClientStatusID As PlusDomain.ClientStatusID, _
                                 ByVal bArchived As Boolean, _
                                 Optional ByVal sFilter As String = "") As List(Of PlusDataTransfer.cClient_ListMonitorDR)
        Return DataMgr.GetClientListMonitor(iWebUserID, iClientStatusID, _
                    bArchived, sFilter)
    End Function


    Public Overridable Function GetClientListInstalled( _
        ByVal iLocationID As PlusDomain.LocationID, _
        ByVal bDelinquent As Boolean, _
        Optional ByVal sFilter As String = "", Optional ByVal iBrandId As Integer = 1, _
            Optional ByVal dLocalDateTime As DateTime? = Nothing) _
        As List(Of PlusDataTransfer.cClient_ListInstalledDR)

        ' A null filter and a lone "%" wildcard both become an empty string, so the data manager
        ' receives a single form for no filter.
        If sFilter Is Nothing OrElse sFilter = "%" Then
            sFilter = ""
        End If
        Return DataMgr.GetClientListInstalled(iLocationID, bDelinquent, _
                    sFilter, iBrandId, dLocalDateTime)
    End Function


End Class
