''' <summary>
''' One step of a service: a name for the step list, an optional description for the status line,
''' and the method that does the work. Result is Nothing until Run has been called.
''' </summary>
Public Class ServiceStep

    Private m_sName As String
    Private m_sDescription As String
    Private m_oRunMethod As Func(Of ServiceStepResult)
    Private m_oResult As ServiceStepResult

    Public Sub New(ByVal name As String, ByVal runMethod As Func(Of ServiceStepResult))
        Me.New(name, Nothing, runMethod)
    End Sub

    Public Sub New(ByVal name As String, ByVal description As String, ByVal runMethod As Func(Of ServiceStepResult))
        m_sName = name
        m_sDescription = description
        m_oRunMethod = runMethod
    End Sub

    ''' <summary>
    ''' The MMU services pass a flag before the run method (False for the steps that only report
    ''' to the server); no runner reads it.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal description As String, ByVal bFlag As Boolean, ByVal runMethod As Func(Of ServiceStepResult))
        Me.New(name, description, runMethod)
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_sName
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return m_sDescription
        End Get
    End Property

    Public ReadOnly Property RunMethod() As Func(Of ServiceStepResult)
        Get
            Return m_oRunMethod
        End Get
    End Property

    Public ReadOnly Property Result() As ServiceStepResult
        Get
            Return m_oResult
        End Get
    End Property

    ''' <summary>
    ''' Runs the step and keeps what it returned in Result. An exception from the step reaches
    ''' the caller, whose runner decides whether to retry.
    ''' </summary>
    Public Sub Run()
        m_oResult = m_oRunMethod.Invoke()
    End Sub

End Class
