' Declares the controls and per-instance state of an invoicing form as a designer-generated
' partial class, along with its Dispose override. Dispose releases the designer component
' container before handing off to the base Form. The fields hold client, appointment, vehicle,
' fee, payment, permission and monitoring-interval values. InvoiceComplete and DebugPrint let
' subscribers react to the form without holding a reference to its controls.
Option Explicit On
Option Strict On

Imports TalvaTix.ClientSupport
Imports PlusCommon.PlusSharedEnumerations
Imports PlusCommon.PlusSharedUtilities
Imports PlusDataTransfer
Imports PlusDomain

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class fInvoice
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True and the container was
        ' created; on the finalizer path, where disposing is False, other managed objects must not
        ' be touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs unconditionally, so the form's own window handle and controls are
        ' released even when components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents on each control lets Handles clauses attach event handlers to it, and rebinds
    ''' those handlers whenever the field is reassigned.
    ''' </summary>
    Friend WithEvents panelInvoice As System.Windows.Forms.Panel
    Friend WithEvents panelAdjustment As System.Windows.Forms.Panel
    Friend WithEvents lblAdjustmentInfo As System.Windows.Forms.Label
    Friend WithEvents dgvAdjustment As System.Windows.Forms.DataGridView
    Friend WithEvents grpTaldeTo As System.Windows.Forms.GroupBox
    Friend WithEvents txtTaldeToAmount As System.Windows.Forms.TextBox
    Friend WithEvents butTaldeToPayment As System.Windows.Forms.Button
    Friend WithEvents butChargeCard As System.Windows.Forms.Button
    Friend WithEvents lblChargeCard As System.Windows.Forms.Label
    Friend WithEvents butDoNotCharge As System.Windows.Forms.Button
    Friend WithEvents lblClientMonitorInterval As System.Windows.Forms.Label
    Friend WithEvents txtMonInt As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A ToolTip is a component, not a control, so it is the kind of object the components
    ''' container and Dispose release.
    ''' </summary>
    Friend WithEvents invoiceTips As System.Windows.Forms.ToolTip

#Region " Member Variables"

    ' Parent form
    Private ReadOnly m_fMainForm As fMain

    ' For client data
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private m_iClientLocationID As LocationID
    Private m_iClientTypeID As Integer
    Private m_iClientID As Long                 ' 359941  - Keep original Client ID, needed to recalculate
    ''' <summary>
    ''' Declared as Object rather than Boolean, so it starts as Nothing instead of False, and under
    ''' Option Strict On every read needs an explicit conversion.
    ''' </summary>
    Private m_bClientHasActiveCard As Object
    Private m_oLoginDR As PlusClientData.cSecurityLocalLoginDR

    ' For appointment data
    Private m_iFeeGroupID As Integer
    Private m_lVehicleID As Long
    Private m_lNewVehicleID As Long
    Private m_iAppointmentID As Integer
    Private m_sSerialNumber As String
    Private m_iServiceID As ServiceID
    Private m_iOriginalServiceID As ServiceID            ' 0003310
    Private m_oVehicleSnapshot As cOfflineSnapshotDR
    Private m_colFeeList As List(Of cFeeListLocClientDR)
    Private m_colPaymentTypeList As List(Of cPaymentTypeListDR)
    Private m_colAdjustmentTypeList As List(Of PlusDomain.AdjustmentTypeDO)
    Private m_colServiceFeeXref As List(Of cServiceFeeListLocationDR)     '205532 - 206726
    ''' <summary>
    ''' These validity flags are False by default until set.
    ''' </summary>
    Private m_bDetailValid As Boolean
    Private m_bAdjustmentValid As Boolean
    Private m_bPaymentValid As Boolean

    ' For next appointment
    Private m_bApptModified As Boolean
    Private m_oNextAppointment As PlusBusi.cAppointment

    ' For next service            '213891
    Private m_iNextInvoiceNumber As Integer
    ''' <summary>
    ''' Boolean permission fields default to False, so each of these permissions starts out denied
    ''' until it is set.
    ''' </summary>
    Private m_bAllowViewAdjustment As Boolean
    Private m_bAllowEditPrice As Boolean

    ' 0003539
    Private m_bAllowRemoveInvoice As Boolean
    Private m_bAllowEditServiceDate As Boolean
    Private m_bAllowNonCCPayment As Boolean
    Private m_bAllowRemoveFinancialAssistancePayment As Boolean  '0002363
    Private m_bAllowZeroQuantiesForDefaults As Boolean  ' 354926
    Private m_bAllowZeroQuantities As Boolean

    Private m_bAllowMASkipDate As Boolean                 '430498
    Private m_dtMissedAppointment As DateTime

    ' For client balance
    Private m_dAccountBalance As Decimal

    ' For new account balance
    '91834    Production issue - Invalid operation in fInvoice.
    Private m_bAutoLoading As Boolean

    ' For Financial Assistance
    Private m_iOdometer As Integer                                     '85034
    Private m_iPrevServiceID As Integer
    Private m_isLoading As Boolean
    ''' <summary>
    ''' Nullable, so Nothing (not yet known) stays distinct from an explicit False.
    ''' </summary>
    Private m_bIndigent As Boolean?
    ''' <summary>
    ''' Nothing here means no date is held, rather than Date.MinValue.
    ''' </summary>
    Private m_dtProgEOPEligibleDate As DateTime?

    ''' <summary>
    ''' A compile-time constant of 30, shared by every instance and fixed at run time.
    ''' </summary>
    Private Const m_DefaultMonIntvl As Integer = 30         ' 456050
    Private m_iMinServiceDays As Integer                ' 456050
    Private m_iEventLogServiceID As Integer
    ''' <summary>
    ''' An unassigned Date field holds Date.MinValue, midnight on 1 January of year 1.
    ''' </summary>
    Private m_dDefaultDate As Date
    Private m_bTaldeToPayment As Boolean
    Private m_bAllowTaldeToPayment As Boolean
    ' Add CC process - SC 461138
    Private m_oTaldeToPayment As cPaymentTypeListDR

    ' Charge Card on file   461627
    Private bActiveCard As Boolean

    ' Monitoring Interval # 529465
    Private m_MonitoringIntvl As Integer
    ''' <summary>
    ''' Integer fields default to 0 until assigned.
    ''' </summary>
    Private m_iLocationMonitoringIntvl As Integer
    Private m_bMonitorIntervalUpdated As Boolean
    ''' <summary>
    ''' Nullable, so a missing rate stays distinct from a rate of zero.
    ''' </summary>
    Private m_dMonitoringRate As Double?

    ' Recurring Payment - SC 496881
    Public m_FeeList As String
    ' Recurring Payment - SC 530564
    Public bRecurringPay As Boolean

    ' required for OODOMETER spec at 958
    Public m_bAllowNSDChange As Boolean

#End Region

#Region " Public Events"

    ' Event: invoicing complete
    Public Event InvoiceComplete As InvoiceCompleteEventHandler

    ' Event: debug print
    Public Event DebugPrint As DebugPrintEventHandler
#End Region

#Region " Member Variable - Service Form"
    ' NOB-473
    Private ReadOnly m_fServiceForm As fServiceR
#End Region

End Class
