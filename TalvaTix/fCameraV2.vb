' Runs one photo capture for a client on an FC250 device and lets the user keep the result. The
' caller must supply the device through SetDeviceObject and set ClientID before Take Picture is
' clicked. Clicking Take Picture starts the capture, shows a wait dialog, then opens a searching
' dialog created with the client data and client ID. That dialog raises PhotoInfoRecieved with the
' photo as Base64 text, or PhotoInfoNotRecieved. A received photo is shown and enables Save. Save
' records the outcome in PhotoSaved and closes the form, and a missing photo closes it with
' PhotoSaved left False.
Imports PlusDeviceHandler
Imports System.IO
Imports PlusClientData
Imports System.ComponentModel

Public Class fCameraV2
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As IClientData
    Private m_iClientID As Long
    Private WithEvents m_oDevice As Device 'fFC250
    Private WithEvents m_oCameraV2SearchingWait As fCameraV2SearchingWait
    Private m_sClientImageDir As String
    Private m_sClientImageFilePath As String
    Private m_bPhotoSaved As Boolean
    Public Delegate Sub CloseFormDelegate(form As Form)
    Public Delegate Sub UpdatePictureBoxDelegate(picture As Image)
    Public Delegate Sub UpdateSaveButtonDelegate(btnStatus As Boolean)

    Public Property ClientID() As Long
        Get
            Return m_iClientID
        End Get
        Set(ByVal value As Long)
            m_iClientID = value
        End Set
    End Property

    Public ReadOnly Property PhotoSaved() As Boolean
        Get
            Return m_bPhotoSaved
        End Get
    End Property

    ''' <summary>
    ''' Stores the device whose events this form listens to, and always returns True.
    ''' </summary>
    Public Function SetDeviceObject(ByRef oDevice As Device) As Object
        m_oDevice = oDevice

        Return True
    End Function

    Private Sub TestComplete(ByVal bResult As Boolean)

        CloseForm(Me)   ' Return to main form
    End Sub

    Private Sub fCameraV2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        butSaveImage.Enabled = False

        Label1.Visible = False
    End Sub

    Private Sub btnTakePicture_Click(sender As Object, e As EventArgs) Handles btnTakePicture.Click

        btnTakePicture.Enabled = False
        butFinish.Enabled = False

        Dim oFC250Device As FC250
        ' CType fails if the stored device is not an FC250, and the following call fails if no
        ' device was set.
        oFC250Device = CType(m_oDevice, FC250)

        oFC250Device.PAM_TakePicture()

        Dim fCameraV2PhotoWaitInstance As fCameraV2PhotoWait
        fCameraV2PhotoWaitInstance = New fCameraV2PhotoWait(0)
        fCameraV2PhotoWaitInstance.ShowDialog()
        fCameraV2PhotoWaitInstance.Dispose()
        ' The searching dialog raises the photo events while its ShowDialog call is blocking. The
        ' handlers therefore update the picture and Save button before the check below runs.
        m_oCameraV2SearchingWait = New fCameraV2SearchingWait(m_oClientData, m_iClientID)
        m_oCameraV2SearchingWait.ShowDialog()
        m_oCameraV2SearchingWait.Dispose()

        Cursor = Cursors.Default
        ' Without a photo to save, the window closes after the one attempt, so taking another
        ' picture needs the window opened again. A photo received stays shown until Save.
        If Not butSaveImage.Enabled Then Me.Close()
    End Sub

    Private Sub btnSaveImage_Click(sender As Object, e As EventArgs) Handles butSaveImage.Click
        'Disable save button
        butSaveImage.Enabled = False

        Cursor = Cursors.WaitCursor
        ' Saving only sets the PhotoSaved flag that the property exposes before the form closes.
        m_bPhotoSaved = True
        Cursor = Cursors.Default

        Me.Close()

    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles butFinish.Click
        Me.Close()
    End Sub

    Private Sub CloseForm(form As Form)
        ' Calls from a non-UI thread are re-posted to the UI thread through Invoke, because
        ' controls may only be touched on the thread that created them.
        If Me.InvokeRequired Then
            Try
                Dim objCloseFormDelegate As New CloseFormDelegate(AddressOf CloseForm)
                Me.Invoke(objCloseFormDelegate, New Object() {form})
            Catch e As Exception

            End Try
        Else
            form.Close()
        End If
    End Sub

    Private Sub UpdatePictureBox(picture As Image)
        If Me.InvokeRequired Then
            Try
                Dim objUpdatePictureBoxDelegate As New UpdatePictureBoxDelegate(AddressOf UpdatePictureBox)
                Me.Invoke(objUpdatePictureBoxDelegate, New Object() {picture})
            Catch e As Exception
            End Try
        Else
            pbDeviceImage.Image = picture
            ' Refresh repaints the picture box at once instead of waiting for the next paint
            ' message.
            pbDeviceImage.Refresh()
        End If
    End Sub

    Private Sub UpdateSaveButton(btnStatus As Boolean)
        If Me.InvokeRequired Then
            Dim objUpdateSaveButtonDelegate As New UpdateSaveButtonDelegate(AddressOf UpdateSaveButton)
            Me.Invoke(objUpdateSaveButtonDelegate, New Object() {btnStatus})
        Else
            Me.butSaveImage.Enabled = btnStatus
        End If
    End Sub

    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As IClientData)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_fMainForm = fMainForm
        m_oClientData = oClientData
        m_bPhotoSaved = False
        ' Fails if oClientData is Nothing. The image path is the client's "images\" folder joined
        ' with "ClientID.bmp".
        m_sClientImageDir = m_oClientData.GetPath("images\")
        m_sClientImageFilePath = Path.Combine(m_sClientImageDir, "ClientID.bmp")
    End Sub


    Private Sub Handle_PhotoInfoReceived(ByVal sender As Object, ByVal sPhotoInfo As String) Handles m_oCameraV2SearchingWait.PhotoInfoRecieved

        ' If the event arrives on another thread, the handler re-invokes itself on the UI thread
        ' and returns, so the body runs once and only on the UI thread.
        If Me.InvokeRequired Then
            Dim cb As New PhotoInfoReceived_Handler_Callback(AddressOf Handle_PhotoInfoReceived)
            Me.Invoke(cb, New Object() {sender, sPhotoInfo})
            Return
        End If

        Dim bytImage() As Byte
        ' FromBase64String throws a FormatException if the received text is not valid Base64.
        bytImage = System.Convert.FromBase64String(sPhotoInfo)

        Dim Image1 As Image

        ' The stream is kept open because Image.FromStream needs its source stream for the
        ' lifetime of the image.
        Dim ms As New MemoryStream(bytImage)
        Image1 = Image.FromStream(ms)

        UpdatePictureBox(Image1)

        butSaveImage.Enabled = True

        Cursor = Cursors.Default
    End Sub

    Private Sub Handle_PhotoInfoNotRecieved(ByVal sender As Object) Handles m_oCameraV2SearchingWait.PhotoInfoNotRecieved
        If Me.InvokeRequired Then
            Dim cb As New PhotoInfoNotRecieved_Handler_Callback(AddressOf Handle_PhotoInfoNotRecieved)
            Me.Invoke(cb, New Object() {sender})
            Return
        End If

        ' With no photo received, PhotoSaved is reset to False and the form closes.
        m_bPhotoSaved = False

        Cursor = Cursors.Default

        Me.Close()
    End Sub

    Public Delegate Sub PhotoInfoReceived_Handler_Callback(ByVal sender As Object, ByVal sPhotoInfo As String)
    Public Delegate Sub PhotoInfoNotRecieved_Handler_Callback(ByVal sender As Object)

    Friend Sub New()
    End Sub
End Class
