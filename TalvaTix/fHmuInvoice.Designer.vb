<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fHmuInvoice
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpInvoice As System.Windows.Forms.GroupBox
    Friend WithEvents cbAdjustmentType As System.Windows.Forms.ComboBox
    Friend WithEvents cbPaymentType As System.Windows.Forms.ComboBox
    Friend WithEvents cbFee As System.Windows.Forms.ComboBox
    Friend WithEvents dgvDetail As System.Windows.Forms.DataGridView
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents grpAdjustment As System.Windows.Forms.GroupBox
    Friend WithEvents lblAdjustmentType As System.Windows.Forms.Label
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents txtNote As System.Windows.Forms.TextBox
    Friend WithEvents lblFee As System.Windows.Forms.Label
    Friend WithEvents grpAddPayment As System.Windows.Forms.GroupBox
    Friend WithEvents lblPaymentReference As System.Windows.Forms.Label
    Friend WithEvents lblPaymentType As System.Windows.Forms.Label
    Friend WithEvents lblPaymentAmt As System.Windows.Forms.Label
    Friend WithEvents txtPaymentReference As System.Windows.Forms.TextBox
    Friend WithEvents txtPaymentAmt As System.Windows.Forms.TextBox
    Friend WithEvents lblAdjustmentNote As System.Windows.Forms.Label
    Friend WithEvents lblAdjustmentAmt As System.Windows.Forms.Label
    Friend WithEvents txtAdjustmentNote As System.Windows.Forms.TextBox
    Friend WithEvents txtAdjustmentAmt As System.Windows.Forms.TextBox
    Friend WithEvents dgvPayment As System.Windows.Forms.DataGridView
    Friend WithEvents dgvAdjustment As System.Windows.Forms.DataGridView
    Friend WithEvents butAddService As System.Windows.Forms.Button
    Friend WithEvents butAddPayment As System.Windows.Forms.Button
    Friend WithEvents butAddAdjustment As System.Windows.Forms.Button
    Friend WithEvents lblPaidThru As System.Windows.Forms.Label
    Friend WithEvents lblTitleTotalPayments As System.Windows.Forms.Label
    Friend WithEvents lblTitleTotalAdjustments As System.Windows.Forms.Label
    Friend WithEvents lblTitleInvoiceTotal As System.Windows.Forms.Label
    Friend WithEvents lblTitlePreviousBalance As System.Windows.Forms.Label
    Friend WithEvents lblTitleTaxes As System.Windows.Forms.Label
    Friend WithEvents lblTitleSubtotal As System.Windows.Forms.Label
    Friend WithEvents lblTitleNewAccountBalance As System.Windows.Forms.Label
    Friend WithEvents txtTaxes As System.Windows.Forms.TextBox
    Friend WithEvents txtSubtotal As System.Windows.Forms.TextBox
    Friend WithEvents txtNewAccountBalance As System.Windows.Forms.TextBox
    Friend WithEvents txtTotalPayments As System.Windows.Forms.TextBox
    Friend WithEvents txtTotalAdjustments As System.Windows.Forms.TextBox
    Friend WithEvents txtInvoiceTotal As System.Windows.Forms.TextBox
    Friend WithEvents txtPreviousBalance As System.Windows.Forms.TextBox
    Friend WithEvents lblAdjustmentInfo As System.Windows.Forms.Label
    Friend WithEvents lblService As System.Windows.Forms.Label
    Friend WithEvents cbService As System.Windows.Forms.ComboBox
    Friend WithEvents butShowAdjustment As System.Windows.Forms.Button
    Friend WithEvents grpCalculateDay As System.Windows.Forms.GroupBox
    Friend WithEvents lblCalculateDay As System.Windows.Forms.Label
    Friend WithEvents butCalculateDays As System.Windows.Forms.Button
    Friend WithEvents txtCalculateDay As System.Windows.Forms.TextBox
    Friend WithEvents grpTotals As System.Windows.Forms.GroupBox
    Friend WithEvents butNextAppt As System.Windows.Forms.Button
    Friend WithEvents lblNextApptDT As System.Windows.Forms.Label
    Friend WithEvents grpNextAppointment As System.Windows.Forms.GroupBox
    Friend WithEvents butCalendar As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblNextServiceDate As System.Windows.Forms.Label
    Friend WithEvents dtNextServiceDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblAlertText As System.Windows.Forms.Label
    Friend WithEvents lblAdjustmentError As System.Windows.Forms.Label
    Friend WithEvents grpTaldeTo As System.Windows.Forms.GroupBox
    Friend WithEvents txtTaldeToAmount As System.Windows.Forms.TextBox
    Friend WithEvents butTaldeToPayment As System.Windows.Forms.Button
    Friend WithEvents lblClientMonitorInterval As System.Windows.Forms.Label
    Friend WithEvents txtMonInt As System.Windows.Forms.TextBox
End Class
