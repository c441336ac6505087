<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FTDeletionWarningForm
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
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonHelp = New System.Windows.Forms.Button
        Me.LabelMessage = New System.Windows.Forms.Label
        Me.LabelMessage2 = New System.Windows.Forms.Label
        Me.PicRecycleBin = New System.Windows.Forms.PictureBox
        CType(Me.PicRecycleBin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(257, 172)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(89, 26)
        Me.ButtonOK.TabIndex = 0
        Me.ButtonOK.Text = "Yes"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonHelp
        '
        Me.ButtonHelp.Location = New System.Drawing.Point(363, 172)
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ButtonHelp.Size = New System.Drawing.Size(89, 26)
        Me.ButtonHelp.TabIndex = 1
        Me.ButtonHelp.Text = "Help"
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'LabelMessage
        '
        Me.LabelMessage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LabelMessage.Location = New System.Drawing.Point(74, 24)
        Me.LabelMessage.Name = "LabelMessage"
        Me.LabelMessage.Size = New System.Drawing.Size(378, 70)
        Me.LabelMessage.TabIndex = 2
        Me.LabelMessage.Text = "Label1"
        '
        'LabelMessage2
        '
        Me.LabelMessage2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LabelMessage2.Location = New System.Drawing.Point(39, 123)
        Me.LabelMessage2.Name = "LabelMessage2"
        Me.LabelMessage2.Size = New System.Drawing.Size(413, 36)
        Me.LabelMessage2.TabIndex = 3
        Me.LabelMessage2.Text = "Label1"
        '
        'PicRecycleBin
        '
        Me.PicRecycleBin.Image = My.Resources.Resources.recbin
        Me.PicRecycleBin.Location = New System.Drawing.Point(30, 24)
        Me.PicRecycleBin.Name = "PicRecycleBin"
        Me.PicRecycleBin.Size = New System.Drawing.Size(38, 34)
        Me.PicRecycleBin.TabIndex = 4
        Me.PicRecycleBin.TabStop = False
        '
        'FTDeletionWarningForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 210)
        Me.Controls.Add(Me.PicRecycleBin)
        Me.Controls.Add(Me.LabelMessage2)
        Me.Controls.Add(Me.LabelMessage)
        Me.Controls.Add(Me.ButtonHelp)
        Me.Controls.Add(Me.ButtonOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FTDeletionWarningForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FTDeletionWarningForm"
        CType(Me.PicRecycleBin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonHelp As System.Windows.Forms.Button
    Friend WithEvents LabelMessage As System.Windows.Forms.Label
    Friend WithEvents LabelMessage2 As System.Windows.Forms.Label
    Friend WithEvents PicRecycleBin As System.Windows.Forms.PictureBox
End Class
