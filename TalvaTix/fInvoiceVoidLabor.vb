''' <summary>
''' The invoice form fDebug keeps for the service it runs (fServiceR keeps an fInvoice in the same
''' place); fDebug reads its VehicleID when it adds a financial-assistance payment.
''' </summary>
Public Class fInvoiceVoidLabor
    Inherits fInvoice

    Public Sub New(ByVal fMainForm As fMain, ByVal fMdiParent As Form, ByVal oClientData As PlusClientData.IClientData, ByVal fServiceForm As fServiceR)
        MyBase.New(fMainForm, fMdiParent, oClientData, fServiceForm)
    End Sub

End Class
