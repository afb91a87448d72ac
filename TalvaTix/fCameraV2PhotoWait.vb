''' <summary>
''' A dialog that closes itself on the first tick of its Timer, which the integer constructor
''' starts. Shared, lazily created resource lookups return its picture image and timer tray location
''' under an optional culture.
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCode()> _
Public Class fCameraV2PhotoWait

    Private Shared resourceMan As System.Resources.ResourceManager
    Private Shared resourceCulture As System.Globalization.CultureInfo

    ''' <summary>
    ''' Timer starts only after InitializeComponent has run, so the dialog lives for one timer
    ''' interval from construction.
    ''' </summary>
    Public Sub New(i As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Timer.Start()
    End Sub

    ''' <summary>
    ''' The first tick closes the form, so the tick fires at most once per shown dialog.
    ''' </summary>
    Private Sub Timer_Tick(sender As Object, e As EventArgs) Handles Timer.Tick
        Me.Close()
    End Sub

    ''' <summary>
    ''' This constructor neither builds the controls nor starts the timer.
    ''' </summary>
    Friend Sub New()
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As System.Resources.ResourceManager
        Get
            ' The manager is built on first access and then reused from the shared field.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                resourceMan = New System.Resources.ResourceManager("TalvaTix.fCameraV2PhotoWait", GetType(fCameraV2PhotoWait).Assembly)
            End If
            Return resourceMan
        End Get
    End Property

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As System.Globalization.CultureInfo
        Get
            ' A Nothing culture lets the ResourceManager fall back to the current UI culture.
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
            ' A missing entry gives Nothing, which CType turns into a default Point.
            Return CType(obj, System.Drawing.Point)
        End Get
    End Property
End Class
