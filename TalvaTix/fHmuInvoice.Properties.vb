Partial Public Class fHmuInvoice

    Public Property VehicleID() As Long
        Get
            Return m_lVehicleID
        End Get
        Set(ByVal value As Long)
            m_lVehicleID = value
        End Set
    End Property

    ''' <summary>
    ''' Payments added to the invoice from outside it (such as grants); they cannot be removed here.
    ''' </summary>
    Public Property AdditionalPayments() As List(Of PlusDataTransfer.cPayment)
        Get
            Return _AdditionalPayments
        End Get
        Set(ByVal value As List(Of PlusDataTransfer.cPayment))
            _AdditionalPayments = value
        End Set
    End Property

    ''' <summary>
    ''' Saves the next appointment chosen on this invoice, as the service invoice does.
    ''' </summary>
    Private Sub CreateNextAppointment_MainThread()
        m_oClientData.GetDataLocation(m_iClientLocationID, PlusDomain.JurisdictionID.None).CreateAppointment(m_oNextAppointment)
    End Sub

End Class
