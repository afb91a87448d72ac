Namespace My

    Partial Friend Class MyApplication

        'fMain's handlers log what no Try of the program catches.
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Global.Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf Global.TalvaTix.fMain.GeneralUnhandledErrorHandler
            AddHandler System.Windows.Forms.Application.ThreadException, AddressOf Global.TalvaTix.fMain.GeneralThreadUnhandledErrorHandler
        End Sub
    End Class
End Namespace
