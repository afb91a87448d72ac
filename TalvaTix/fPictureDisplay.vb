Public Class fPictureDisplay

    ''' <summary>
    ''' Replaces the designer's spinner image; passing Nothing leaves the picture box blank.
    ''' </summary>
    Sub New(ByVal image As Bitmap)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        pbImage.Image = image
        pbImage.Refresh()
        pbImage.Update()
    End Sub
End Class
