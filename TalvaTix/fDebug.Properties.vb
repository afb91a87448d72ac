' Exposes the form's install state and client identity as properties over its member fields, and
' declares the device, timers and browser form whose events this form handles.
#Region " Imports "

Imports TalvaTix.fPAMWarning
Imports PlusDataTransfer
Imports TalvaTix.fPAMOptionsDownload
Imports TalvaTix.fPAMOptionsTransfer
Imports TalvaTix.fInfoDownload
Imports PlusResource
Imports PlusDomain

#End Region

Partial Public Class fDebug
    Inherits System.Windows.Forms.Form

#Region " Declarations "

    ''' <summary>
    ''' WithEvents lets methods of this form subscribe to the device's events through Handles
    ''' clauses.
    ''' </summary>
    Private WithEvents m_oInterlock As PlusDeviceHandler.Device

    Private WithEvents m_tUserSessionTimer As System.Windows.Forms.Timer
    Private WithEvents m_frmWeb As fWebBrowser
    ''' <summary>
    ''' The interval is 120000 milliseconds, which is two minutes; a System.Timers.Timer raises
    ''' Elapsed on a pool thread unless a SynchronizingObject is set.
    ''' </summary>
    Private WithEvents printdocs_timer As System.Timers.Timer = New System.Timers.Timer(120000)

#End Region

#Region " Properties "

    'REQ-5436-2
    Public ReadOnly Property IsMailInstall() As Boolean
        Get
            ' Reports the Mail flag of the current location object.
            Return (m_oLocationMe.Mail)
        End Get
    End Property

    Public ReadOnly Property InstallStatus() As PlusDomain.InstallStatusID
        Get
            ' Read-only, so only code inside this class can change the install status.
            Return m_iInstallStatus
        End Get
    End Property

    Public Property ClientID() As Long
        Get
            Return m_iClientID
        End Get
        Set(ByVal value As Long)
            m_iClientID = value
        End Set
    End Property

    Public Property DLNum() As String
        Get
            Return m_sDLNUm
        End Get
        Set(ByVal value As String)
            m_sDLNUm = value
        End Set
    End Property

    'REQ-5436-2
    Public Property ClientLocationID() As PlusDomain.LocationID
        Get
            Return m_iClientLocationID
        End Get
        Set(ByVal value As PlusDomain.LocationID)
            m_iClientLocationID = value
        End Set
    End Property

#End Region

End Class
