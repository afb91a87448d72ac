<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMMUWirelessDataCheck
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblWirelessDataCheck = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'lblWirelessDataCheck
        '
        Me.lblWirelessDataCheck.AutoSize = True
        Me.lblWirelessDataCheck.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWirelessDataCheck.Location = New System.Drawing.Point(12, 9)
        Me.lblWirelessDataCheck.Name = "lblWirelessDataCheck"
        Me.lblWirelessDataCheck.Size = New System.Drawing.Size(626, 55)
        Me.lblWirelessDataCheck.TabIndex = 1
        Me.lblWirelessDataCheck.Text = "Checking for wireless data..."
        '
        'fMMUWirelessDataCheck
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(653, 81)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblWirelessDataCheck)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fMMUWirelessDataCheck"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PAM Wireless Data Check"
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblWirelessDataCheck As System.Windows.Forms.Label
End Class
