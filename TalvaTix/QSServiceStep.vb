''' <summary>
''' A Quick Service step built from the server's step record; the runner logs each step under
''' that record's QSServiceStepID.
''' </summary>
Public Class QSServiceStep
    Inherits ServiceStep

    Private m_oQSServiceStepDR As PlusDataTransfer.cQSServiceStepDR

    Public Sub New(ByVal name As String, ByVal runMethod As Func(Of ServiceStepResult), ByVal oQSServiceStepDR As PlusDataTransfer.cQSServiceStepDR)
        MyBase.New(name, runMethod)
        m_oQSServiceStepDR = oQSServiceStepDR
    End Sub

    Public ReadOnly Property QSServiceStepDR() As PlusDataTransfer.cQSServiceStepDR
        Get
            Return m_oQSServiceStepDR
        End Get
    End Property

End Class
