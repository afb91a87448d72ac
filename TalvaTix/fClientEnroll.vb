' Windows Forms designer declarations for a client enrollment form. It declares controls for
' program type, court and conviction details, contact preferences, a vehicle group and a billing
' group with fee, promotion and discount fields, plus Save and Cancel buttons. It also holds
' form-level state: a main-form reference, a client data interface, a location, client and vehicle
' IDs, and a client object.
Option Strict On
Option Explicit On

Imports PlusDomain


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class fClientEnroll
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' Components are released only when disposing is True, meaning Dispose was called
            ' explicitly rather than from a finalizer. The container can be Nothing, so it is
            ' checked first.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers attach to these controls through Handles clauses, and Friend gives
    ''' other code in the same assembly direct access to them.
    ''' </summary>
    Friend WithEvents lblProgType As System.Windows.Forms.Label
    Friend WithEvents cbProgramType As System.Windows.Forms.ComboBox
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents txtCourtName As System.Windows.Forms.TextBox
    Friend WithEvents cbConvictedCounty As System.Windows.Forms.ComboBox
    Friend WithEvents cbConvictedState As System.Windows.Forms.ComboBox
    Friend WithEvents cbHearAbout As System.Windows.Forms.ComboBox
    Friend WithEvents txtEmployer As System.Windows.Forms.TextBox
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Every control from the remote-start checkbox to the VIN field is named for vehicle data.
    ''' </summary>
    Friend WithEvents grpVehicle As System.Windows.Forms.GroupBox
    Friend WithEvents ckRemoteStart As System.Windows.Forms.CheckBox
    Friend WithEvents cbEngineRun As System.Windows.Forms.ComboBox
    Friend WithEvents lblEngineRun As System.Windows.Forms.Label
    Friend WithEvents cbPlateState As System.Windows.Forms.ComboBox
    Friend WithEvents cbMakeID As System.Windows.Forms.ComboBox
    Friend WithEvents lblMake As System.Windows.Forms.Label
    Friend WithEvents lblYear As System.Windows.Forms.Label
    Friend WithEvents txtYear As System.Windows.Forms.TextBox
    Friend WithEvents lblPlateState As System.Windows.Forms.Label
    Friend WithEvents lblModel As System.Windows.Forms.Label
    Friend WithEvents txtRegisteredTo As System.Windows.Forms.TextBox
    Friend WithEvents txtModel As System.Windows.Forms.TextBox
    Friend WithEvents lblRegisteredTo As System.Windows.Forms.Label
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents txtLicPlate As System.Windows.Forms.TextBox
    Friend WithEvents txtColor As System.Windows.Forms.TextBox
    Friend WithEvents lblLicPlate As System.Windows.Forms.Label
    Friend WithEvents txtVIN As System.Windows.Forms.TextBox
    Friend WithEvents lblVIN As System.Windows.Forms.Label
    ''' <summary>
    ''' The fee textboxes, promotion and discount combos, and Save and Cancel buttons are named for
    ''' billing.
    ''' </summary>
    Friend WithEvents grpBilling As System.Windows.Forms.GroupBox
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents lblBlank As System.Windows.Forms.Label
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents cbMonitorDiscount As System.Windows.Forms.ComboBox
    Friend WithEvents cbPromo As System.Windows.Forms.ComboBox
    Friend WithEvents txtRemovalFee As System.Windows.Forms.TextBox
    Friend WithEvents txtMonitorFee As System.Windows.Forms.TextBox
    Friend WithEvents txtInstallFee As System.Windows.Forms.TextBox
    Friend WithEvents txtPeriod As System.Windows.Forms.TextBox
    Friend WithEvents cbPreferredLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents txtMonInt As System.Windows.Forms.TextBox
    Friend WithEvents cbMonitoringInterval As System.Windows.Forms.ComboBox
    Friend WithEvents lblMonInterval As System.Windows.Forms.Label
    Friend WithEvents cbPreferredContact As System.Windows.Forms.ComboBox
    Friend WithEvents lblPreferredContact As System.Windows.Forms.Label
    Friend WithEvents txtReferral As System.Windows.Forms.TextBox
    Friend WithEvents cbFeeGroupType As System.Windows.Forms.ComboBox
    Friend WithEvents lblFeeGroupType As System.Windows.Forms.Label

    ''' <summary>
    ''' ReadOnly means this can be assigned only here or in a constructor, so it keeps one main-form
    ''' reference for the form's lifetime.
    ''' </summary>
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    ''' <summary>
    ''' Unlike the two fields above, this one is not ReadOnly, so it can be reassigned after
    ''' construction.
    ''' </summary>
    Private m_iLocationID As LocationID

    ''' <summary>
    ''' Both IDs default to zero until assigned.
    ''' </summary>
    Private m_iClientID As Long
    Private m_iVehicleID As Long

    ''' <summary>
    ''' Stays Nothing until assigned, so any use needs an assignment first.
    ''' </summary>
    Private m_oClient As PlusBusi.cClient

End Class
