Imports PlusDomain.ExtensionMethods
Imports PlusWebCommon
Imports BRIDEVEL_DeviceCommon
Imports SerDeviceComm
Imports System.Threading
Imports System.Web
Imports BRIDEVEL_DeviceCommon.ExtensionMethods
Imports PlusBusi
Imports PlusClientData
Imports PlusCommon
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusDomain
Imports PlusDomain.Validation
Imports PlusResource
Imports PlusWebDownload
Imports SharedBusi
Imports UnifiedLocalRepository
Imports Newtonsoft.Json
Imports Invoice = PlusDataTransfer.cInvoiceDR

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class fServiceR : Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' This is a bare file name with no directory. Where the file is read or written depends on the
    ''' code that combines it with a path.
    ''' </summary>
    Private Const k_sOptionFileName As String = "Options.opt"

    ''' <summary>
    ''' The value is in milliseconds: 60,000 ms is 60 s. It is Public, so other classes can read it.
    ''' </summary>
    Public Const k_bFormSessionCheck As Long = 60000 '1 minute

    ''' <summary>
    ''' ReadOnly fields can only be assigned in a constructor or initializer. They point at the same
    ''' objects for the life of the form.
    ''' </summary>
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As IClientData

    Private m_oLocationMe As cLocationDR

    Private m_kDebugFile As String

    Private m_sSerialNumber As String

    Private Const k_iDelayTime As Short = 7

    ''' <summary>
    ''' This is Public and also starts as DateTime.MinValue. Any outside reader sees that value
    ''' until it is assigned.
    ''' </summary>
    Public m_dtNSDStartFromDevice As DateTime
    Private m_SwapOutArgs As Device.ForceSwapoutArgs
    Private m_iInstallStatus As InstallStatusID

    'Client Info & Options.
    ''' <summary>
    ''' Being nullable gives three states: True, False and Nothing. In a VB If, Nothing tests as
    ''' False, so Nothing and False take the same branch unless HasValue is checked.
    ''' </summary>
    Private m_bIndigent As Boolean?

    Private m_oVehicleSnapshot As cOfflineSnapshotDR
    Private m_oClientSnapshot As cOfflineSnapshotDR

    Private m_oInvServiceItem As cInvoiceServiceInfoDR

    Private m_oClientOptionPrev As String
    Private m_oDeviceSettings As cDeviceOptionDR
    Private m_optionsFile As String

    ''' <summary>
    ''' Reference fields start as Nothing. Adding to this list before it is created throws
    ''' NullReferenceException.
    ''' </summary>
    Private m_adjustments As List(Of cAdjustment)

    'timer used to check that user is not navigating 
    Private Const k_iServiceMinuteLimit As Integer = 119

    Private m_oReport As cInvoiceReportRecordGeneric

    Private m_oPBPresenter As PlusClientHelper.ProgressPresenter

    Private m_fInvoice As fInvoice

    Private retry As fRetry

    Private Const k_Connections_Website As String = "ConnectionsWebsite"
    Private Const k_Connections_SSO As String = "account/signnow/"

    ''' <summary>
    ''' This starts as Nothing. A lookup against it before it is loaded throws rather than matching
    ''' nothing.
    ''' </summary>
    Private m_oServiceableDeviceTypes As List(Of cUnit_RegionUnitTypeBrandServiceXrefDR)


End Class
