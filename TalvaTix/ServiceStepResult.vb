''' <summary>
''' What a service step returns: its result and, for a failure, the lines shown to the user.
''' </summary>
Public Class ServiceStepResult

    Private m_eResult As eServiceStepResult
    Private m_rDetails As List(Of String)

    Public Sub New(ByVal result As eServiceStepResult, Optional ByVal details As List(Of String) = Nothing)
        m_eResult = result
        m_rDetails = details
    End Sub

    ''' <summary>
    ''' True is Success and False is Fail.
    ''' </summary>
    Public Sub New(ByVal bSuccess As Boolean, Optional ByVal details As List(Of String) = Nothing)
        Me.New(If(bSuccess, eServiceStepResult.Success, eServiceStepResult.Fail), details)
    End Sub

    Public ReadOnly Property Result() As eServiceStepResult
        Get
            Return m_eResult
        End Get
    End Property

    ''' <summary>
    ''' Nothing when the step gave no details.
    ''' </summary>
    Public ReadOnly Property Details() As List(Of String)
        Get
            Return m_rDetails
        End Get
    End Property

End Class
