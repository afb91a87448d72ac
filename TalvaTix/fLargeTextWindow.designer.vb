<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fLargeTextWindow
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
        Me.txtMainBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'txtMainBox
        '
        Me.txtMainBox.Location = New System.Drawing.Point(13, 13)
        Me.txtMainBox.Multiline = True
        Me.txtMainBox.Name = "txtMainBox"
        Me.txtMainBox.ReadOnly = True
        Me.txtMainBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMainBox.Size = New System.Drawing.Size(376, 480)
        Me.txtMainBox.TabIndex = 0
        '
        'fLargeTextWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(401, 505)
        Me.Controls.Add(Me.txtMainBox)
        Me.Name = "fLargeTextWindow"
        Me.Text = "fLargeTextWindow"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtMainBox As System.Windows.Forms.TextBox
End Class
