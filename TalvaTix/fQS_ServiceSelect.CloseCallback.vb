' Declares a delegate type, taking only the sender, for a service form close callback.
Imports PlusResource


Partial Public Class fQS_ServiceSelect
    Inherits System.Windows.Forms.Form

    Public Delegate Sub CloseServiceForm_Handler_Callback(sender As Object)

End Class
