''' <summary>
''' Declares an empty class that adds no members or behavior of its own.
''' </summary>
Public Class fPAMv2ConnectHelp

End Class
