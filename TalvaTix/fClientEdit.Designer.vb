<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fClientEdit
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
        Me.tlpFields = New System.Windows.Forms.TableLayoutPanel()
        Me.butSave = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tlpFields
        '
        Me.tlpFields.Location = New System.Drawing.Point(12, 12)
        Me.tlpFields.Size = New System.Drawing.Size(380, 370)
        Me.tlpFields.ColumnCount = 2
        Me.tlpFields.AutoScroll = True
        Me.tlpFields.Name = "tlpFields"
        Me.tlpFields.TabIndex = 0
        '
        'butSave
        '
        Me.butSave.Location = New System.Drawing.Point(236, 392)
        Me.butSave.Size = New System.Drawing.Size(75, 23)
        Me.butSave.Text = "Save"
        Me.butSave.UseVisualStyleBackColor = True
        Me.butSave.Name = "butSave"
        Me.butSave.TabIndex = 1
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(317, 392)
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Name = "butCancel"
        Me.butCancel.TabIndex = 2
        '
        'fClientEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(404, 427)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butSave)
        Me.Controls.Add(Me.tlpFields)
        Me.AcceptButton = Me.butSave
        Me.CancelButton = Me.butCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Client"
        Me.Name = "fClientEdit"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tlpFields As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
End Class
