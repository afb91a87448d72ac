Namespace My

    Partial Friend Class MyApplication

        'fMain's handlers log what no Try of the program catches.
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Global.Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf Global.TalvaTix.fMain.GeneralUnhandledErrorHandler
            AddHandler System.Windows.Forms.Application.ThreadException, AddressOf Global.TalvaTix.fMain.GeneralThreadUnhandledErrorHandler
            System.Windows.Forms.WindowsFormsSynchronizationContext.AutoInstall = False
            System.Threading.SynchronizationContext.SetSynchronizationContext(New UiContext())
            AddHandler System.Windows.Forms.Application.Idle, AddressOf EnableFormsOfHiddenDialogs
        End Sub

        ' Mono's ShowDialog disables the other open forms and enables them again only when the dialog closes;
        ' the program ends many dialogs with Hide(), which would leave them disabled. At idle, the dialogs
        ' shown are noted, and one that is hidden gives them back, as Windows does when its loop ends.
        Private Shared ReadOnly s_oDisabledByDialog As System.Reflection.FieldInfo = GetType(System.Windows.Forms.Form).GetField("disabled_by_showdialog", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
        Private ReadOnly m_oDialogs As New List(Of System.Windows.Forms.Form)

        Private Sub EnableFormsOfHiddenDialogs(ByVal sender As Object, ByVal e As EventArgs)
            For Each oForm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
                If oForm.Modal AndAlso oForm.Visible AndAlso Not m_oDialogs.Contains(oForm) Then m_oDialogs.Add(oForm)
            Next
            For Each oDialog As System.Windows.Forms.Form In m_oDialogs.Where(Function(f) Not f.Visible).ToList()
                m_oDialogs.Remove(oDialog)
                Dim aDisabled As ArrayList = If(s_oDisabledByDialog Is Nothing, Nothing, TryCast(s_oDisabledByDialog.GetValue(oDialog), ArrayList))
                If aDisabled IsNot Nothing Then
                    For Each oDisabled As System.Windows.Forms.Form In aDisabled
                        oDisabled.Enabled = True
                    Next
                    aDisabled.Clear()
                End If
            Next
        End Sub

        ''' <summary>
        ''' The UI thread's context. Under Mono, a web service call made on the UI thread resumes the framework's own
        ''' awaits (inside HttpWebRequest) through this context while the UI thread waits for the reply, so the call
        ''' would hang until its timeout: those resume on the thread pool (the program has no awaits of its own).
        ''' Everything else (BackgroundWorker events, the client data layer's events) goes to the UI thread.
        ''' </summary>
        Private Class UiContext
            Inherits System.Threading.SynchronizationContext

            Private ReadOnly m_oUi As New System.Windows.Forms.WindowsFormsSynchronizationContext()

            Public Overrides Sub Post(ByVal d As System.Threading.SendOrPostCallback, ByVal state As Object)
                If d.Method.DeclaringType IsNot Nothing AndAlso d.Method.DeclaringType.Namespace = "System.Threading.Tasks" Then
                    System.Threading.ThreadPool.QueueUserWorkItem(Sub(o) d(o), state)
                Else
                    m_oUi.Post(d, state)
                End If
            End Sub

            Public Overrides Sub Send(ByVal d As System.Threading.SendOrPostCallback, ByVal state As Object)
                m_oUi.Send(d, state)
            End Sub

            Public Overrides Function CreateCopy() As System.Threading.SynchronizationContext
                Return Me
            End Function
        End Class
    End Class
End Namespace
