''' <summary>
''' The window a Fleet Service runs in. Fleet services are Quick Services of the fleet service
''' types, so this is the Quick Service window: it lists the service's steps, runs them and
''' reports through CloseServiceForm when it closes.
''' </summary>
Public Class fFLT_Service
    Inherits fQS_Service

    Public Sub New(ByVal ClientData As PlusClientData.cClientData, ByVal WebService As PlusClientData.GalvoNia.ILSWebService, ByVal device As PlusDeviceHandler.Device, ByVal service As QSService, ByVal mainForm As fMain, ByVal QSInvoiceItems As PlusBusi.cQuickService.QSInvoiceItems)
        MyBase.New(ClientData, WebService, device, service, mainForm, QSInvoiceItems)
    End Sub

End Class
