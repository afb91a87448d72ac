''' <summary>
''' Message dialog driven by the MessageBoxArgs found in PlusDeviceHandler.Device.m_oMessageBoxArgs
''' at construction. Its message and title fill the label and caption. Its MessageBoxType decides on
''' load which button set is visible. Each button handler closes the form and writes the matching
''' DialogResult into the captured args. Because the field is read only once, it must hold the
''' wanted arguments before the form is created.
''' </summary>
Public Class fRetry
    Private ReadOnly m As PlusDeviceHandler.Device.MessageBoxArgs

    Public Sub New()
        MyBase.new()

        ' Read before InitializeComponent, but the label and caption can only be assigned after
        ' it, once the controls exist.
        m = PlusDeviceHandler.Device.m_oMessageBoxArgs
        InitializeComponent()

        Label1.Text = m.Message
        Me.Text = m.Title
    End Sub

    Private Sub Settings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Label1.Text = m.Message
        Me.Text = m.Title

        ' A type outside these three cases leaves the designer's default button visibility in
        ' place.
        Select Case m.MessageBoxType
            Case PlusDeviceHandler.Device.eMessageBoxType.YES_NO_BOX
                Me.btnYes.Visible = True
                Me.btnNo.Visible = True
                Me.btnOK.Visible = False
                Me.btnCancel.Visible = False
                Me.btnOKOnly.Visible = False
            Case PlusDeviceHandler.Device.eMessageBoxType.OK_CANCEL_BOX
                Me.btnYes.Visible = False
                Me.btnNo.Visible = False
                Me.btnOK.Visible = True
                Me.btnCancel.Visible = True
                Me.btnOKOnly.Visible = False
            Case PlusDeviceHandler.Device.eMessageBoxType.OK_BOX
                Me.btnYes.Visible = False
                Me.btnNo.Visible = False
                Me.btnOK.Visible = False
                Me.btnOKOnly.Visible = True
                Me.btnCancel.Visible = False
        End Select
        ' Centers after the buttons are sized and shown, so the dialog opens mid-screen.
        Call CenterToScreen()
    End Sub

    Private Function btnNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) As PlusDeviceHandler.Device.MessageBoxArgs Handles btnNo.Click
        ' When this runs as a click handler, the returned value is discarded. The answer survives
        ' only in m.DialogResult.
        Me.Close()
        m.DialogResult = DialogResult.No
        Return m
    End Function

    Private Function btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) As PlusDeviceHandler.Device.MessageBoxArgs Handles btnYes.Click
        Me.Close()
        m.DialogResult = DialogResult.Yes
        Return m
    End Function

    Private Sub fRetry_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        ' Repaints the form when it loses focus.
        Me.Invalidate()
    End Sub

    Private Function btnCancel_Click(sender As System.Object, e As System.EventArgs) As PlusDeviceHandler.Device.MessageBoxArgs Handles btnCancel.Click
        Me.Close()
        m.DialogResult = DialogResult.Cancel
        Return m
    End Function

    Private Function btnOK_Click(sender As System.Object, e As System.EventArgs) As PlusDeviceHandler.Device.MessageBoxArgs Handles btnOK.Click
        Me.Close()
        m.DialogResult = DialogResult.OK
        Return m
    End Function

    Private Function btnOKOnly_Click(sender As System.Object, e As System.EventArgs) As PlusDeviceHandler.Device.MessageBoxArgs Handles btnOKOnly.Click
        Me.Close()
        ' The OK-only button reports the same OK result as the OK button of the OK/Cancel set.
        m.DialogResult = DialogResult.OK
        Return m
    End Function

End Class
