<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fRebuildEventlogFromLLF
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
        Me.txtEventsJson = New System.Windows.Forms.TextBox()
        Me.txtImagesJson = New System.Windows.Forms.TextBox()
        Me.btnRebuild = New System.Windows.Forms.Button()
        Me.lblImages = New System.Windows.Forms.Label()
        Me.lblEvents = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtEventsJson
        '
        Me.txtEventsJson.Location = New System.Drawing.Point(13, 23)
        Me.txtEventsJson.MaxLength = 2147483647
        Me.txtEventsJson.Multiline = True
        Me.txtEventsJson.Name = "txtEventsJson"
        Me.txtEventsJson.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtEventsJson.Size = New System.Drawing.Size(431, 567)
        Me.txtEventsJson.TabIndex = 0
        '
        'txtImagesJson
        '
        Me.txtImagesJson.Location = New System.Drawing.Point(498, 23)
        Me.txtImagesJson.MaxLength = 2147483647
        Me.txtImagesJson.Multiline = True
        Me.txtImagesJson.Name = "txtImagesJson"
        Me.txtImagesJson.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtImagesJson.Size = New System.Drawing.Size(431, 567)
        Me.txtImagesJson.TabIndex = 1
        '
        'btnRebuild
        '
        Me.btnRebuild.Location = New System.Drawing.Point(849, 606)
        Me.btnRebuild.Name = "btnRebuild"
        Me.btnRebuild.Size = New System.Drawing.Size(75, 23)
        Me.btnRebuild.TabIndex = 2
        Me.btnRebuild.Text = "Rebuild"
        Me.btnRebuild.UseVisualStyleBackColor = True
        '
        'lblImages
        '
        Me.lblImages.AutoSize = True
        Me.lblImages.Location = New System.Drawing.Point(498, 4)
        Me.lblImages.Name = "lblImages"
        Me.lblImages.Size = New System.Drawing.Size(41, 13)
        Me.lblImages.TabIndex = 3
        Me.lblImages.Text = "Images"
        '
        'lblEvents
        '
        Me.lblEvents.AutoSize = True
        Me.lblEvents.Location = New System.Drawing.Point(12, 4)
        Me.lblEvents.Name = "lblEvents"
        Me.lblEvents.Size = New System.Drawing.Size(40, 13)
        Me.lblEvents.TabIndex = 4
        Me.lblEvents.Text = "Events"
        '
        'fRebuildEventlogFromLLF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(969, 641)
        Me.Controls.Add(Me.lblEvents)
        Me.Controls.Add(Me.lblImages)
        Me.Controls.Add(Me.btnRebuild)
        Me.Controls.Add(Me.txtImagesJson)
        Me.Controls.Add(Me.txtEventsJson)
        Me.Name = "fRebuildEventlogFromLLF"
        Me.Text = "RebuildEventlogFromLLF"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtEventsJson As System.Windows.Forms.TextBox
    Friend WithEvents txtImagesJson As System.Windows.Forms.TextBox
    Friend WithEvents btnRebuild As System.Windows.Forms.Button
    Friend WithEvents lblImages As System.Windows.Forms.Label
    Friend WithEvents lblEvents As System.Windows.Forms.Label
End Class
