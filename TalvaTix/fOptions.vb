' Declares the controls and private state of a Windows Forms options dialog, marked as
' Designer-generated and split into a partial class. The controls include tab pages named for
' relay, camera and program-test settings, text boxes for timed values with matching labels, and
' checkboxes for on/off choices, weekdays and recall conditions. Every control field is Friend
' WithEvents, so handlers in the class can attach through Handles clauses and code in the same
' assembly can reach the controls directly. The private fields hold a read-only client data
' source, device and client option objects, a file name, a serial number, an edit flag and bypass
' mode constants.
Imports PlusDataTransfer.cDataTransfer
Imports System.Configuration.ConfigurationManager
Imports LSA_DeviceCommon

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class fOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Required by the Windows Form Designer
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because this field is declared WithEvents, assigning a new TextBox to it detaches handlers
    ''' from the old instance and reattaches them to the new one. The same holds for every control
    ''' field below.
    ''' </summary>
    Friend WithEvents txtBlowWaitTime As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The three tab pages declared further down (relay, camera, program test) are TabPage fields
    ''' that a TabControl like this one can host.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbutUploadOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtStartViolationRecordTimeRetest As System.Windows.Forms.TextBox
    Friend WithEvents txtStartHornBlowTimeRetest As System.Windows.Forms.TextBox
    Friend WithEvents txtStartLouderToneTimeRetest As System.Windows.Forms.TextBox
    Friend WithEvents lblViolationRecordTimeStartupDesc As System.Windows.Forms.Label
    Friend WithEvents lblViolationRecordTimeStartup As System.Windows.Forms.Label
    Friend WithEvents lblHornBlowTimeStartupDesc As System.Windows.Forms.Label
    Friend WithEvents lblHornBlowTimeStartup As System.Windows.Forms.Label
    Friend WithEvents lblLouderToneTimeStartupDesc As System.Windows.Forms.Label
    Friend WithEvents lblLouderToneTimeStartup As System.Windows.Forms.Label
    Friend WithEvents lblValues3 As System.Windows.Forms.Label
    Friend WithEvents lblDescription3 As System.Windows.Forms.Label
    Friend WithEvents lblSetting3 As System.Windows.Forms.Label
    Friend WithEvents lblStartup As System.Windows.Forms.Label
    ''' <summary>
    ''' A PrintDocument raises its PrintPage event once per page it prints. WithEvents lets a
    ''' handler in this class draw the page content.
    ''' </summary>
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Printer choices made in a PrintDialog apply to whichever PrintDocument is assigned to its
    ''' Document property.
    ''' </summary>
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents lblBrACNote As System.Windows.Forms.Label
    Friend WithEvents lblSec5 As System.Windows.Forms.Label
    Friend WithEvents lblStartWaitTimeDesc As System.Windows.Forms.Label
    Friend WithEvents lblStartWaitTime As System.Windows.Forms.Label
    Friend WithEvents txtStartWaitTime As System.Windows.Forms.TextBox
    Friend WithEvents chkVtcRetestEnable As System.Windows.Forms.CheckBox
    Friend WithEvents chkVtcStartEnable As System.Windows.Forms.CheckBox
    Friend WithEvents chkBracFailHornEnable As System.Windows.Forms.CheckBox
    Friend WithEvents lblBrACFailHornEnableDesc As System.Windows.Forms.Label
    Friend WithEvents lblBrACFailHornEnable As System.Windows.Forms.Label
    ''' <summary>
    ''' Each TabPage field is a separate control with its own Controls collection, so a control
    ''' belongs to at most one page at a time.
    ''' </summary>
    Friend WithEvents tabPageRelay As System.Windows.Forms.TabPage
    Friend WithEvents tabPageCamera As System.Windows.Forms.TabPage
    Friend WithEvents tabPageProgramTest As System.Windows.Forms.TabPage
    Friend WithEvents txtIdleProtectTime As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxHandsetDisconnectTime As System.Windows.Forms.TextBox
    Friend WithEvents lblIdleProtectTimeDesc As System.Windows.Forms.Label
    Friend WithEvents lblIdleProtectTime As System.Windows.Forms.Label
    Friend WithEvents chkItemTimeProtect As System.Windows.Forms.CheckBox
    Friend WithEvents lblItemTimeProtectDesc As System.Windows.Forms.Label
    Friend WithEvents lblItemTimeProtect As System.Windows.Forms.Label
    Friend WithEvents chkIdleProtect As System.Windows.Forms.CheckBox
    Friend WithEvents lblIdleProtectDesc As System.Windows.Forms.Label
    Friend WithEvents lblIdleProtect As System.Windows.Forms.Label
    Friend WithEvents lblMaxHandsetDisconnectTimeDesc As System.Windows.Forms.Label
    Friend WithEvents lblMaxHandsetDisconnectTime As System.Windows.Forms.Label
    Friend WithEvents chkSpeaker As System.Windows.Forms.CheckBox
    Friend WithEvents lblSpeakerDesc As System.Windows.Forms.Label
    Friend WithEvents lblSpeaker As System.Windows.Forms.Label
    Friend WithEvents lblRelay As System.Windows.Forms.Label
    Friend WithEvents lblSetting11 As System.Windows.Forms.Label
    Friend WithEvents lblDescription11 As System.Windows.Forms.Label
    Friend WithEvents lblValues11 As System.Windows.Forms.Label
    Friend WithEvents chkTrackRetest As System.Windows.Forms.CheckBox
    Friend WithEvents lblTrackRetestDesc As System.Windows.Forms.Label
    Friend WithEvents lblTrackRetest As System.Windows.Forms.Label
    Friend WithEvents chkTrackStartup As System.Windows.Forms.CheckBox
    Friend WithEvents lblTrackStartupDesc As System.Windows.Forms.Label
    Friend WithEvents lblTrackStartup As System.Windows.Forms.Label
    Friend WithEvents lblCamera As System.Windows.Forms.Label
    Friend WithEvents lblSetting12 As System.Windows.Forms.Label
    Friend WithEvents lblDescription12 As System.Windows.Forms.Label
    Friend WithEvents lblValues12 As System.Windows.Forms.Label
    ''' <summary>
    ''' The seven weekday checkboxes that follow share the suffix 6 with this group box. Each
    ''' checkbox keeps its own Checked state independently of the others.
    ''' </summary>
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSunday6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaturday6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFriday6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkThursday6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkWednesday6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTuesday6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonday6 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' There are ten Recall checkboxes here and two more further down, the timed-fail and
    ''' timed-high-BrAC ones. Each one yields a separate Boolean through its Checked property.
    ''' </summary>
    Friend WithEvents chkStartupTestRefusedRecall As System.Windows.Forms.CheckBox
    Friend WithEvents chkMaxSubsequentLockoutsRecall As System.Windows.Forms.CheckBox
    Friend WithEvents chkTooManyFailsRecall As System.Windows.Forms.CheckBox
    Friend WithEvents chkMaxDisconnectsRecall As System.Windows.Forms.CheckBox
    Friend WithEvents chkMaxLockoutsRecall As System.Windows.Forms.CheckBox
    Friend WithEvents chkRetestRefusedRecall As System.Windows.Forms.CheckBox
    Friend WithEvents chkRetestFailedRecall As System.Windows.Forms.CheckBox
    Friend WithEvents chkMaxRunningRetestRecall As System.Windows.Forms.CheckBox
    Friend WithEvents chkMaxStartupRecall As System.Windows.Forms.CheckBox
    Friend WithEvents chkMaxHighBracsRecall As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' TextBox.Text is always a String, so any time value typed here must be parsed before it can
    ''' be used as a number. Empty or non-numeric text has to be handled at that point.
    ''' </summary>
    Friend WithEvents txtRetestBrACWaitTime As System.Windows.Forms.TextBox
    Friend WithEvents Label209 As System.Windows.Forms.Label
    Friend WithEvents lblRetestBrACWaitTimeDesc As System.Windows.Forms.Label
    Friend WithEvents lblRetestBrACWaitTime As System.Windows.Forms.Label
    Friend WithEvents chkTimedHighBracRecall As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimedFailRecall As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The grace and violation-count text boxes come in pairs, timed-high-BrAC and timed-fail. Each
    ''' pair is named to match one of the chkTimed checkboxes nearby.
    ''' </summary>
    Friend WithEvents txtTimedHighBracGrace As System.Windows.Forms.TextBox
    Friend WithEvents txtTimedFailGrace As System.Windows.Forms.TextBox
    Friend WithEvents txtTimedHighBracViolations As System.Windows.Forms.TextBox
    Friend WithEvents txtTimedFailViolations As System.Windows.Forms.TextBox
    Friend WithEvents chkTimedHighBracViolation As System.Windows.Forms.CheckBox
    Friend WithEvents Label205 As System.Windows.Forms.Label
    Friend WithEvents Label206 As System.Windows.Forms.Label
    Friend WithEvents chkTimedFailViolation As System.Windows.Forms.CheckBox
    Friend WithEvents Label207 As System.Windows.Forms.Label
    Friend WithEvents Label208 As System.Windows.Forms.Label
    Friend WithEvents Label212 As System.Windows.Forms.Label
    Friend WithEvents Label213 As System.Windows.Forms.Label

    ''' <summary>
    ''' Label here is the same System.Windows.Forms.Label type as the fully qualified declarations
    ''' above. It is resolved through namespace imports.
    ''' </summary>
    Friend WithEvents lblBreathVolume As Label
    Friend WithEvents lblHighBracLockoutTime As Label
    Friend WithEvents lblBeforeServiceDate As Label

#Region "Class Declarations"

    ''' <summary>
    ''' ReadOnly means this reference can be set only in a constructor or in its declaration. After
    ''' construction the form keeps the same client data object.
    ''' </summary>
    Private ReadOnly m_oClientData As PlusClientData.IClientData

    ''' <summary>
    ''' These two fields are not ReadOnly, so either option object can be replaced at any time.
    ''' Until one is assigned, the field holds Nothing.
    ''' </summary>
    Private m_oDeviceSettings As cDeviceOptionDR
    Private m_oClientSettings As cClientOptionDR

    ''' <summary>
    ''' A String field starts as Nothing rather than an empty string, so code reading it before
    ''' assignment must allow for that.
    ''' </summary>
    Private m_sFileName As String
    ''' <summary>
    ''' Typed as Object, this field accepts any value. Reading it as a number requires a conversion.
    ''' </summary>
    Private m_iProgress As Object
    ''' <summary>
    ''' An Integer field starts at 0 until it is assigned.
    ''' </summary>
    Private m_iPrevRtIdx As Integer
    Private m_sSerialNumber As String
    ''' <summary>
    ''' A Boolean field starts as False, so editing stays off until something sets this flag.
    ''' </summary>
    Private m_bAllowEdit As Boolean

    'Allowed Times Bypass
    Private Const k_iBYPASS_OFF As Integer = 0
    ''' <summary>
    ''' The five bypass constants are the consecutive integers 0 through 4. A bypass mode therefore
    ''' fits in one Integer and can be compared with "=" or a Select Case. New modes need values
    ''' distinct from these.
    ''' </summary>
    Private Const k_iBYPASS_ON As Integer = 1
    Private Const k_iBYPASS_FAILURE As Integer = 2
    Private Const k_iBYPASS_SERVICE_LOCKOUT As Integer = 3
    Private Const k_iBYPASS_ANY_LOCKOUT As Integer = 4
#End Region

End Class
