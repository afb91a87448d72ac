Partial Class fQSInvoice
    Inherits System.Windows.Forms.Form

End Class
