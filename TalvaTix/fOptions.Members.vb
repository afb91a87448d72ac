Partial Public Class fOptions
    Inherits System.Windows.Forms.Form

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

#Region "Constants And Members"
#End Region

End Class
