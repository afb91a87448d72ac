' This form takes a client photo with an attached device, previews it, and saves it as a bitmap
' named by client ID in the client images directory. The caller builds it with the main form and
' client data, then calls SetDeviceObject and sets ClientID before it loads. Load builds the file
' path from ClientID and sets the camera LED through the device. Take Picture captures and shows
' the image. Save writes it to disk, and for FC100/FC200 devices it also clears and stores the
' image on the device before setting PhotoSaved and closing. Small helpers pass UI updates to the
' form's thread with Invoke.
Imports PlusDeviceHandler
Imports PlusResource

Public Class fCamera


    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As PlusClientData.IClientData

    ''' <summary>
    ''' Used as the image file name; client 1234 is saved as "1234.bmp".
    ''' </summary>
    Private m_iClientID As Long
    Public Property ClientID() As Long
        Get
            Return m_iClientID
        End Get
        Set(ByVal value As Long)
            m_iClientID = value
        End Set
    End Property

    ''' <summary>
    ''' Load and both buttons call into this device, so it must be set before the form is shown.
    ''' </summary>
    Private WithEvents m_oDevice As Device

    Private m_sClientImageDir As String
    Private m_sClientImageFilePath As String
    ''' <summary>
    ''' This becomes True only when the save handler finishes without an exception. Exit, a failed
    ''' save, or closing the window leave it False.
    ''' </summary>
    Private m_bPhotoSaved As Boolean

    Public ReadOnly Property PhotoSaved() As Boolean
        Get
            Return m_bPhotoSaved
        End Get
    End Property

    ''' <summary>
    ''' Always returns True. With no declared return type, the result is an Object.
    ''' </summary>
    Public Function SetDeviceObject(ByRef oDevice As Device)

        m_oDevice = oDevice

        Return True
    End Function


    Private Sub TestComplete(ByVal bResult As Boolean)
        CloseForm(Me)
    End Sub

    Private Sub fCamera_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Replaces the "ClientID.bmp" placeholder path from the constructor now that ClientID is
        ' known.
        m_sClientImageFilePath = IO.Path.Combine(m_sClientImageDir, m_iClientID.ToString & ".bmp")

        ' The directory is created here so the later Save has somewhere to write.
        PlusCommon.FileUtil.DirCreate(m_sClientImageDir)
        m_oDevice.SetCameraLED(SerDeviceComm.eLedTypes.camera, SerDeviceComm.eLedStates.flashred) 'turn on the LED

    End Sub

    Private Sub btnTakePicture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTakePicture.Click

        Dim oImage As Image

        ' Disabled while capturing so a second click cannot start another capture. Both branches
        ' below reach the re-enable at the end.
        btnTakePicture.Enabled = False

        m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.StayStillFacingTheCameraWillTake), False)
        m_oDevice.TakePicture()
        m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.PictureTaken), False)

        oImage = m_oDevice.GetPicture()

        ' When the device returns no image, the preview and the Save button stay as they were.
        If oImage IsNot Nothing Then
            UpdatePictureBox(oImage)
            butSaveImage.Enabled = True
        Else
            ' The UI thread pauses for twelve seconds before Take Picture becomes available again.
            System.Threading.Thread.Sleep(12000)
        End If

        btnTakePicture.Enabled = True

    End Sub

    Private Sub btnSaveImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSaveImage.Click

        butSaveImage.Enabled = False           'disallow save button to be pressed twice
        Me.Cursor = Cursors.WaitCursor     'this messes up switching to Drivers & Licenses select form for display only

        Try
            ' With no preview image, no file is written, but the device steps still run and
            ' PhotoSaved is still set.
            If pbDeviceImage.Image IsNot Nothing Then
                pbDeviceImage.Image.Save(m_sClientImageFilePath)
            End If

            ' Only these two device types get the on-device step: the old image is cleared first,
            ' the new one stored, then a five-second wait.
            If TypeOf m_oDevice Is FC100 OrElse TypeOf m_oDevice Is FC200 Then
                lblStatus.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ClearingFaceCamImage)
                m_oDevice.ClearClientImage()

                lblStatus.Text = m_oClientData.LangResource.GetTextC(ResTextClient.StoringFaceCamImage)
                m_oDevice.StoreClientImage()
                System.Threading.Thread.Sleep(5000)
            Else
                lblStatus.Text = m_oClientData.LangResource.GetTextC(ResTextClient.StoringFaceCamImage)
            End If


        Catch ex As Exception
            ' Any exception restores the cursor, shows the failure text and closes the form with
            ' PhotoSaved still False.
            Me.Cursor = Cursors.Default
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.UnableToSaveFaceCamImage), MsgBoxStyle.OkOnly)
            Me.Close()
            Exit Sub
        End Try

        m_bPhotoSaved = True


        Me.Cursor = Cursors.Default
        Me.Close()

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butFinish.Click
        Me.Close()
    End Sub

    Delegate Sub CloseFormDelegate(ByVal form As System.Windows.Forms.Form)
    Private Sub CloseForm(ByVal form As System.Windows.Forms.Form)

        ' Calls from another thread are re-posted to the form's thread. Any exception from Invoke
        ' is ignored.
        If Me.InvokeRequired Then
            Try
                Me.Invoke(New CloseFormDelegate(AddressOf CloseForm), New Object() {form})
            Catch ex As Exception
            End Try
        Else
            form.Close()
        End If

    End Sub

    Delegate Sub UpdatePictureBoxDelegate(ByVal picture As Image)
    Private Sub UpdatePictureBox(ByVal picture As Image)

        If Me.InvokeRequired Then
            Try
                Me.Invoke(New UpdatePictureBoxDelegate(AddressOf UpdatePictureBox), New Object() {picture})
            Catch ex As Exception
            End Try
        Else
            pbDeviceImage.Image = picture
            pbDeviceImage.Refresh()
        End If

    End Sub

    Delegate Sub UpdateSaveButtonDelegate(ByVal btnStatus As Boolean)
    Private Sub UpdateSaveButton(ByVal btnStatus As Boolean)

        If Me.InvokeRequired Then
            ' Unlike the other two helpers, this has no Try, so an exception from Invoke reaches
            ' the caller.
            Me.Invoke(New UpdateSaveButtonDelegate(AddressOf UpdateSaveButton), New Object() {btnStatus})
        Else
            butSaveImage.Enabled = btnStatus
        End If

    End Sub

    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As PlusClientData.IClientData)

        MyBase.New()

        InitializeComponent()

        m_fMainForm = fMainForm
        m_oClientData = oClientData

        m_bPhotoSaved = False

        ' The base images folder comes from client data. The file path here is only a placeholder
        ' until Load runs.
        m_sClientImageDir = m_oClientData.GetPath("images\")
        m_sClientImageFilePath = IO.Path.Combine(m_sClientImageDir, "ClientID.bmp")

    End Sub

    Private Sub fCamera_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Activate and BringToFront run once the window is first shown, so the camera form comes
        ' in front of the main form.
        Me.Activate()
        Me.BringToFront()
    End Sub
End Class
