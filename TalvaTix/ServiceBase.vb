''' <summary>
''' A service made of steps (QSService, MMUService). Steps is read again on each use, so a
''' service may build it from its current state.
''' </summary>
Public MustInherit Class ServiceBase

    Public MustOverride ReadOnly Property Steps() As List(Of ServiceStep)

    Public MustOverride ReadOnly Property Name() As String

    ''' <summary>
    ''' The step names in order, for the view's step list.
    ''' </summary>
    Public Function GetStepNames() As List(Of String)
        Return Steps.Select(Function(s) s.Name).ToList()
    End Function

End Class
