Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports PlusBusi
Imports PlusDomain
Imports PlusDataTransfer
Imports PlusCommon
Imports PlusClientData
Imports PlusResource
Imports PlusWebCommon.Common.Enums

Partial Public Class fHmuInvoice

#Region " Private Variables "
    ''' <summary>
    ''' These three are ReadOnly and can only be assigned in a constructor or initializer, so they
    ''' keep the same objects for the life of the form.
    ''' </summary>
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As IClientData
    Private ReadOnly m_oServiceItems As PlusDeviceHandler.Device.MMUServiceArgs
    Private m_iClientLocationID As LocationID
    Private m_iClientTypeID As Integer
    Private m_iClientID As Long
    Private m_oLoginDR As cSecurityLocalLoginDR
    ''' <summary>
    ''' Declared WithEvents so that handlers marked Handles m_oBusi follow whatever object is
    ''' assigned here. Assigning a new instance detaches the old one's handlers.
    ''' </summary>
    Private WithEvents m_oBusi As cInvoice

    ' The local variables
    Private m_iFeeGroupID As Integer
    Private m_lVehicleID As Long
    Private m_lNewVehicleID As Long
    Private m_iAppointmentID As Integer
    Private m_sSerialNumber As String
    Private m_iServiceID As ServiceID
    Private m_iOriginalServiceID As ServiceID
    Private m_oVehicleSnapshot As cOfflineSnapshotDR
    Private m_colFeeList As List(Of cFeeListLocClientDR)
    Private m_colPaymentTypeList As List(Of cPaymentTypeListDR)
    Private m_colAdjustmentTypeList As List(Of AdjustmentTypeDO)
    Private m_colServiceFeeXref As List(Of cServiceFeeListLocationDR)
    Private m_bDetailValid As Boolean = True
    Private m_bAdjustmentValid As Boolean = True
    Private m_bPaymentValid As Boolean = True
    Private m_bApptModified As Boolean
    Private m_oNextAppointment As cAppointment
    Private m_iNextInvoiceNumber As Integer
    Private m_bAllowViewAdjustment As Boolean
    Private m_bAllowEditPrice As Boolean
    Private m_bAllowRemoveInvoice As Boolean
    Private m_bAllowEditServiceDate As Boolean
    Private m_bAllowNonCCPayment As Boolean
    Private m_bAllowZeroQuantiesForDefaults As Boolean
    Private m_bAllowZeroQuantitites As Boolean
    Private m_dtMissedAppointment As Date
    Private m_dAccountBalance As Decimal
    Private m_bAutoLoading As Boolean
    Private m_iOdometer As Integer
    Private m_iPrevServiceID As Integer
    Private m_isLoading As Boolean  ' Set to True when running code in the Load function.  Prevents event processing in functions called from Load
    ''' <summary>
    ''' Nullable so that Nothing can be told apart from both True and False.
    ''' </summary>
    Private m_bIndigent As Boolean?
    ''' <summary>
    ''' Nullable so that having no date can be told apart from any real date.
    ''' </summary>
    Private m_dtProgEOPEligibleDate As DateTime?
    Private m_InvoiceLoading As Boolean

    ' 2.15.1  Changes to support Minimum and Default monitoring interval.  MonitoringIntvl created in the header table
    ' Client_LastServiceInvoice_Header tables both web and local changed, new SPROCs created
    Private m_MonitoringIntvl As Integer             ' Volatile source, unique per invoice
    Private m_iLocationMonitoringIntvl As Integer    ' Unique per location for each device, misnamed as it is device specific not location specific
    Private m_bMonitorIntervalUpdated As Boolean     ' If true, then UTC commands sent after invoice saved
    Private m_bInvoiceSaved As Boolean              ' Set boolean in save when timer interval is changed, if invoice not saved, then don't send UTC commands
    Private Const m_DefaultMonIntvl As Integer = 30

    Private m_iMinServiceDays As Integer        ' cache the minimum service interval in days, loaded from location constant
    Private m_iEventLogServiceID As Integer     ' cache the serviceID under which event logs are installed
    Private m_dDefaultDate As Date
    Private m_bTaldeToPayment As Boolean
    Private m_bAllowTaldeToPayment As Boolean
    ''' <summary>
    ''' Also WithEvents, so replacing or clearing this field detaches the handlers from the previous
    ''' swipe form.
    ''' </summary>
    Private WithEvents m_oCreditCardSwipe As fCreditCardSwipe
#End Region

#Region " Public Events "
    Public Event DebugPrint As DebugPrintEventHandler
    Public Event InvoiceComplete As InvoiceCompleteEventHandler
#End Region

#Region " Public Variables "
    Private _AdditionalPayments As List(Of cPayment)
    Private _LockServiceType As Boolean
#End Region

End Class
