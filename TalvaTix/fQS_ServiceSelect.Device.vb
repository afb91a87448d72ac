' Adds one event-raising device field to this partial form class, shared with its other partial
' parts.
Imports PlusDeviceHandler
Imports SharedBusiCommon
Imports PlusBusiCommon
Imports PlusCommon
Imports PlusBusi
Imports PlusClientHelper
Imports PlusDomain
Imports PlusResource
Imports SerDeviceComm

Partial Public Class fQS_ServiceSelect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this field; assigning a new object moves those
    ''' handlers to it.
    ''' </summary>
    Private WithEvents m_oDevice As FC250
End Class
