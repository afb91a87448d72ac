' Declares the fields of a Windows Forms debug form: toolbar and menu items, text boxes for
' camera, relay, HS, controller and sampler firmware and a cell app version, a connection check
' box, disconnect and exit buttons, and private state for device settings, offline snapshots,
' invoice data, adjustments and an options file path. The controls are declared WithEvents, so
' methods of this class can take their events through Handles clauses, while the private members
' carry state that the class's methods share.
Imports PlusCommon.Common
Imports PlusCommon.Common.CommonFileFunctions
Imports PlusCommon.Common.CommonFilePaths
Imports System.IO
Imports TalvaTix.cMainExtensions
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusDomain
Imports BRIDEVEL_DeviceCommon
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class fDebug
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Reassigning a WithEvents field moves any Handles bindings from the old control to the new
    ''' one.
    ''' </summary>
    Friend WithEvents tbutDownloadOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutCableTest As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbutCommandWindow As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtCameraFW As System.Windows.Forms.TextBox
    Friend WithEvents txtRelayFW As System.Windows.Forms.TextBox
    Friend WithEvents txtHSFW As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkForcedRecall As System.Windows.Forms.CheckBox
    Friend WithEvents grpPAM As System.Windows.Forms.GroupBox
    Friend WithEvents txtCellAppVersion As System.Windows.Forms.TextBox
    Friend WithEvents chkConnected As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents butDisconnect As System.Windows.Forms.Button
    Friend WithEvents butExitDebug As System.Windows.Forms.Button
    Friend WithEvents tbutPAM As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tbutDisplayInformation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutPAMOptionsTransfer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtControllerFW As System.Windows.Forms.TextBox
    Friend WithEvents lblControllerFWVersion As System.Windows.Forms.Label
    Friend WithEvents txtSamplerFW As System.Windows.Forms.TextBox
    Friend WithEvents lblSamplerFWVersion As System.Windows.Forms.Label

#Region "Constants"
    ''' <summary>
    ''' Holds only a file name with no directory, so a full path has to be built from it before use.
    ''' </summary>
    Private Const k_sOptionFileName As String = "Options.opt"
    Public Const k_bFormSessionCheck As Long = 60000
    ''' <summary>
    ''' ReadOnly, so it can be set only here or in a constructor and then always refers to the same
    ''' form object.
    ''' </summary>
    Private ReadOnly m_fMainForm As fMain 'Form that created fdebug(just more efficent this way)
    ''' <summary>
    ''' ReadOnly like the main form field, so the client data reference cannot be replaced after
    ''' construction.
    ''' </summary>
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private m_oLocationMe As cLocationDR
    Private m_kDebugFile As String

#End Region
#Region "Member variables"

    'Form variables

    Private m_sSerialNumber As String
    Private m_sSamplerSerialNumber As String
    'Download Date Variables
    Private Const k_iDelayTime As Short = 7

    Private m_SwapOutArgs As Device.ForceSwapoutArgs

    Private m_iInstallStatus As InstallStatusID
    'Client Variables
    'Client Status variables

    'Vehicle Variables

    Private m_oVehicleSnapshot As cOfflineSnapshotDR
    Private m_oClientSnapshot As cOfflineSnapshotDR

    Private m_oInvServiceItem As PlusDataTransfer.cInvoiceServiceInfoDR

    Private m_oClientOptionPrev As String

    Private m_oDeviceSettings As cDeviceOptionDR

    Private m_optionsFile As String 'Location of options file

    ''' <summary>
    ''' Declared without an initializer, so the list is Nothing until something assigns it and must
    ''' be created before items are added.
    ''' </summary>
    Private m_adjustments As List(Of cAdjustment)

#End Region
#Region "Constants"
    'Form constants
    Private Const k_iServiceMinuteLimit As Integer = 119

#End Region
#Region " Form Variables "

    Private m_oReport As cInvoiceReportRecordGeneric

#End Region

End Class
