''' <summary>
''' The progress view of PlusClientHelper.ProgressPresenter: a bar and the name of the work in
''' progress. The device may report from a worker thread, so each call runs on the form's thread.
''' </summary>
Public Class fProgressBar
    Implements PlusClientHelper.IProgressView

    Public Sub SetProgress(ByVal value As Integer) Implements PlusClientHelper.IProgressView.SetProgress
        If Me.InvokeRequired Then
            Me.Invoke(Sub() SetProgress(value))
            Return
        End If
        pbProgress.Value = value
    End Sub

    Public Sub SetName(ByVal name As String) Implements PlusClientHelper.IProgressView.SetName
        If Me.InvokeRequired Then
            Me.Invoke(Sub() SetName(name))
            Return
        End If
        lblName.Text = name
    End Sub

    Public Sub ShowView() Implements PlusClientHelper.IProgressView.ShowView
        If Me.InvokeRequired Then
            Me.Invoke(Sub() ShowView())
            Return
        End If
        Me.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Hides the view; the presenter keeps it for the next run.
    ''' </summary>
    Public Sub CloseView() Implements PlusClientHelper.IProgressView.CloseView
        If Me.InvokeRequired Then
            Me.Invoke(Sub() CloseView())
            Return
        End If
        Me.Hide()
    End Sub

End Class
