' A wait form polls the web service on each Timer tick for the reference photo of one client. When
' the service returns a non-empty string, it raises PhotoInfoRecieved with that string and closes.
' When the retry count reaches zero, it raises PhotoInfoNotRecieved and closes instead. The
' constructor must store the client data and ID before the timer starts, because each tick reads
' them. Shared resource lookups return its image and tray location.
Imports PlusClientData.cClientData

<Global.System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCode()> _
Public Class fCameraV2SearchingWait
    Public Sub New(oClientData As PlusClientData.cClientData, lClientID As Long)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_oClientData = oClientData
        m_lClientID = lClientID
        ' Polling begins only once both fields are set, so the first tick already has a service
        ' and an ID.
        Timer.Start()
    End Sub
    Private m_oClientData As PlusClientData.cClientData
    Private m_lClientID As Long
    ''' <summary>
    ''' This holds the last service result, so callers can still read it after the event fires.
    ''' </summary>
    Public m_sReferencePhoto As String
    ''' <summary>
    ''' Starting at 6, ticks 1 to 6 each call the service, and tick 7 sees 0 and reports failure.
    ''' </summary>
    Private m_iRetries As Integer = 6

    Private Shared resourceMan As System.Resources.ResourceManager
    Private Shared resourceCulture As System.Globalization.CultureInfo

    Public Event PhotoInfoRecieved(sender As Object, sPhotoString As String)
    Public Event PhotoInfoNotRecieved(sender As Object)

    Private Sub Timer_Tick(sender As Object, e As EventArgs) Handles Timer.Tick
        If m_iRetries = 0 Then
            RaiseEvent PhotoInfoNotRecieved(Me)
            Me.Close()
            Exit Sub
        End If

        m_sReferencePhoto = m_oClientData.LSWebService.PAM_CheckIfReferencePhotoExists(m_lClientID)
        ' In Visual Basic, Nothing compares equal to "", so a Nothing result also counts as no
        ' photo yet.
        If Not m_sReferencePhoto = "" Then
            RaiseEvent PhotoInfoRecieved(Me, Me.m_sReferencePhoto)

            Me.Close()
        End If
        ' The count still drops after a successful close, but the form has already asked to close
        ' by then.
        m_iRetries -= 1
    End Sub

    ''' <summary>
    ''' This constructor sets no client data and starts no polling.
    ''' </summary>
    Friend Sub New()
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As System.Resources.ResourceManager
        Get
            ' The manager is created on first use and cached for all later lookups.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                resourceMan = New System.Resources.ResourceManager("TalvaTix.fCameraV2SearchingWait", GetType(fCameraV2SearchingWait).Assembly)
            End If
            Return resourceMan
        End Get
    End Property

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(value As System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    Friend Shared ReadOnly Property PictureBox1_Image() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("PictureBox1.Image", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property Timer_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("Timer.TrayLocation", resourceCulture)
            ' A missing entry converts to a default Point instead of raising an error.
            Return CType(obj, System.Drawing.Point)
        End Get
    End Property

End Class
