' Holds the state of an invoice form: fixed references to a main form, a service form and a client
' data source, plus invoice items, vehicle, appointment and service identifiers, permission flags
' and loading flags. It also declares the callback delegates and the two events that report debug
' text and a completed invoice.
Imports PlusClientData
Imports PlusDataTransfer
Imports PlusDomain
Imports System.Xml.Serialization
Imports PlusWebCommon

Partial Public Class fQSInvoice
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ReadOnly, so it can be set only here or in a constructor and cannot be swapped later in the
    ''' form's life.
    ''' </summary>
    Private ReadOnly m_fMainForm As fMain
    'need instance of "main" form to inherit settings
    'need instance of the services form to reinstate calendar data

    Private ReadOnly m_oClientData As IClientData
    Private m_iClientTypeID As Integer
    Private m_oLoginDR As cSecurityLocalLoginDR

    Private m_oInvoiceItems As PlusBusi.cQuickService.QSInvoiceItems
    Private m_iFeeGroupID As Integer
    Private m_lVehicleID As Long
    Private m_lNewVehicleID As Long
    Private m_iAppointmentID As Integer
    Private m_sSerialNumber As String

    'service id will be set upon creation of the form...
    Private m_iServiceID As ServiceID
    Private m_iOriginalServiceID As ServiceID
    'business logic will also provide this info

    Private m_oNextAppointment As PlusBusi.cAppointment

    Private m_bAllowViewAdjustment As Boolean
    Private m_bAllowEditPrice As Boolean
    Private m_bAllowRemoveInvoice As Boolean
    Private m_bAllowEditServiceDate As Boolean
    Private m_bAllowZeroQuantiesForDefaults As Boolean
    Private m_bAllowMASkipDate As Boolean
    Private m_dtMissedAppointment As Date

    Private m_dAccountBalance As Decimal
    Private m_bAutoLoading As Boolean

    Private m_iPrevServiceID As Integer


    Private m_isLoading As Boolean
    ''' <summary>
    ''' Nullable, so "not yet determined" stays distinct from an explicit False.
    ''' </summary>
    Private m_bIndigent As Nullable(Of Boolean)
    Private m_dtProgEOPEligibleDate As Nullable(Of Date)

    Private m_iLocationMonitoringIntvl As Integer
    ''' <summary>
    ''' Nullable, so a missing rate can be told apart from a rate of zero.
    ''' </summary>
    Private m_dMonitoringRate As Nullable(Of Double)
    ''' <summary>
    ''' A compile-time constant of 30, shared by every instance and never changed at run time.
    ''' </summary>
    Private Const m_DefaultMonIntvl As Integer = 30
    Private m_iMinServiceDays As Integer
    Private m_iEventLogServiceID As Integer
    Private m_bAllowTaldeToPayment As Boolean

    ''' <summary>
    ''' A public field, so any caller holding the form can read or overwrite it directly.
    ''' </summary>
    Public NextServiceDate As Date       'Used to store the next service date via external program call

    ''' <summary>
    ''' Only the approved callbacks carry a reference number; the failed and cancelled signatures
    ''' pass the sender alone.
    ''' </summary>
    Public Delegate Sub CreditCardChargeOnFileApproved_Handler_Callback(ByVal sender As Object, ByVal sReferenceNumber As String)
    Public Delegate Sub CreditCardChargeOnFileFailed_Handler_Callback(ByVal sender As Object)
    Public Delegate Sub CreditCardChargeOnFileCancelled_Handler_Callback(ByVal sender As Object)
    Public Delegate Sub CreditCardPaymentApproved_Handler_Callback(ByVal sender As Object, ByVal sReferenceNumber As String, ByVal oReturn As PlusDataTransfer.cTaldeToReturn)
    Public Delegate Sub DebugPrintEventHandler(ByVal msg As String)
    ''' <summary>
    ''' Handlers receive the form instance itself, so they can read its public members once the
    ''' invoice is done.
    ''' </summary>
    Public Delegate Sub InvoiceCompleteEventHandler(ByVal frmInvoice As fQSInvoice)
    Public Event DebugPrint As DebugPrintEventHandler
    Public Event InvoiceComplete As InvoiceCompleteEventHandler

    Private ReadOnly m_fServiceForm As fServiceR
    Private _AdditionalPayments As List(Of cPayment)
    Private _LockServiceType As Boolean

End Class
