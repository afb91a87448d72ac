Imports PlusCommon
Imports Npgsql
''' <summary>
''' Base for data managers using either the common base database or the secondary one given at
''' construction.
''' </summary>
Public Class cDataMgrBase

#Region "Data" 'ZAKŁADKA Z POLAMI TEJ KLASY I WŁAŚCIWOŚCIAMI.

    ''' <summary>
    ''' Database of Config(filename, path, connection string)
    ''' </summary>
    Private m_oConfigInfo As cConfigInfo

    ''' <summary>
    ''' Connection string JUR
    ''' </summary>
    Private m_sConnectionStringJur As String

#End Region 'Data

#Region "Constructor" 'ZAKŁADKA Z KONSTRUKTOREM, DESTRUKTOREM ORAZ INICJALIZATOREM OBIEKTU

    ''' <summary>
    ''' Only derived managers can construct this; oConfigInfo may be Nothing and is then loaded by
    ''' ConfigInfo.
    ''' </summary>
    Protected Sub New(
       ByVal oConfigInfo As cConfigInfo,
       ByVal sConnectionStringJur As String
        )

        m_oConfigInfo = oConfigInfo
        m_sConnectionStringJur = sConnectionStringJur

    End Sub

#End Region 'Constructor

#Region "Helper methods for connecting to DB" 'ZAKŁADKA Z 'INFRASTRUKTURALNYMI' METODAMI KLASY.

    Public ReadOnly Property ConfigInfo As PlusCommon.cConfigInfo
        Get
            ' Loaded on first access when the constructor got Nothing; GetExecutingAssembly names
            ' the assembly holding this class, not the caller's.
            If m_oConfigInfo Is Nothing Then
                m_oConfigInfo = New cConfigInfo(
                   System.Reflection.Assembly.GetExecutingAssembly(),
                   "ConfigMode", "PlusBaseDb", ConfigSource.UseDefault)
            End If
            Return m_oConfigInfo
        End Get

    End Property

    Public Function GetConnectionStringAs(
    ByVal isInBase As Boolean
    ) As String
        'Connection string base:
        If isInBase Then
            Return ConfigInfo.ConnectionStringBase
        Else
            'Connection string jur:
            If Not String.IsNullOrWhiteSpace(m_sConnectionStringJur) Then
                Return m_sConnectionStringJur
            Else
                Return Nothing
            End If
        End If
    End Function

    Public Function GetConnectionAs(
    ByVal isInBase As Boolean
    ) As NpgsqlConnection
        Return SQLHelper.GetConnectionFrom(GetConnectionStringAs(isInBase))
    End Function

    Public Function GetConnectionBase() As NpgsqlConnection
        Return GetConnectionAs(isInBase:=True)
    End Function

    Public Function GetConnectionJur() As NpgsqlConnection
        Return GetConnectionAs(isInBase:=False)
    End Function

#End Region 'Helper methods for connecting to DB

End Class 'cDataMgrBase
