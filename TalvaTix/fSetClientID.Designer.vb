<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSetClientID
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
        Me.btnSetClientID = New System.Windows.Forms.Button()
        Me.txtClientID = New System.Windows.Forms.TextBox()
        Me.lblClientID = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnSetClientID
        '
        Me.btnSetClientID.Location = New System.Drawing.Point(83, 50)
        Me.btnSetClientID.Name = "btnSetClientID"
        Me.btnSetClientID.Size = New System.Drawing.Size(75, 23)
        Me.btnSetClientID.TabIndex = 0
        Me.btnSetClientID.Text = "Set"
        Me.btnSetClientID.UseVisualStyleBackColor = True
        '
        'txtClientID
        '
        Me.txtClientID.Location = New System.Drawing.Point(74, 24)
        Me.txtClientID.Name = "txtClientID"
        Me.txtClientID.Size = New System.Drawing.Size(176, 20)
        Me.txtClientID.TabIndex = 1
        '
        'lblClientID
        '
        Me.lblClientID.AutoSize = True
        Me.lblClientID.Location = New System.Drawing.Point(21, 27)
        Me.lblClientID.Name = "lblClientID"
        Me.lblClientID.Size = New System.Drawing.Size(47, 13)
        Me.lblClientID.TabIndex = 2
        Me.lblClientID.Text = "ClientID:"
        '
        'fSetClientID
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(274, 91)
        Me.Controls.Add(Me.lblClientID)
        Me.Controls.Add(Me.txtClientID)
        Me.Controls.Add(Me.btnSetClientID)
        Me.Name = "fSetClientID"
        Me.Text = "fSetClientID"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSetClientID As System.Windows.Forms.Button
    Friend WithEvents txtClientID As System.Windows.Forms.TextBox
    Friend WithEvents lblClientID As System.Windows.Forms.Label
End Class
