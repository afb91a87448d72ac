''' <summary>
''' A window that allows large text to be viewed.
''' </summary>
Public Class fLargeTextWindow


    ' ---------------------------------------------------------------------------------
    ' Constructor
    ' ---------------------------------------------------------------------------------
    ''' <summary>
    ''' Initializes a new instance of the <see cref="fLargeTextWindow"/> class.
    ''' </summary>
    Public Sub New(ByVal sFillText As String, Optional ByVal sWindowTitle As String = "Large Window")
        InitializeComponent()
        ' The designer's "fLargeTextWindow" caption is always replaced; with no title given it
        ' reads "Large Window".
        txtMainBox.Text = sFillText
        Me.Text = sWindowTitle
    End Sub

End Class
