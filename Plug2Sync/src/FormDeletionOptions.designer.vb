<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDeletionOptions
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
        Me.ButtonHelp = New System.Windows.Forms.Button()
        Me.ButtonSetToDefault = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CheckBoxMoveItemToDeletedItems = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDeleteFilesPermanently = New System.Windows.Forms.CheckBox()
        Me.RadioButtonLeaveOnCurrent = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDeleteOnCurrent = New System.Windows.Forms.RadioButton()
        Me.LabelWhenFileArrivesToCurrentComputer = New System.Windows.Forms.Label()
        Me.GroupLineDeletionsFromOtherDevices = New JaldaRel.CustomUI.FTGroupLine()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.RadioButtonLeaveOnDrive = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDeleteOnDrive = New System.Windows.Forms.RadioButton()
        Me.LabelWhenFileWasDeletedOnCurrentComputer = New System.Windows.Forms.Label()
        Me.GroupLineDeletionsFromCurrentComputer = New JaldaRel.CustomUI.FTGroupLine()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonHelp
        '
        Me.ButtonHelp.Location = New System.Drawing.Point(18, 292)
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ButtonHelp.Size = New System.Drawing.Size(75, 23)
        Me.ButtonHelp.TabIndex = 0
        Me.ButtonHelp.Text = "Help"
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'ButtonSetToDefault
        '
        Me.ButtonSetToDefault.Location = New System.Drawing.Point(108, 292)
        Me.ButtonSetToDefault.Name = "ButtonSetToDefault"
        Me.ButtonSetToDefault.Size = New System.Drawing.Size(83, 23)
        Me.ButtonSetToDefault.TabIndex = 1
        Me.ButtonSetToDefault.Text = "Set to default"
        Me.ButtonSetToDefault.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(300, 292)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(384, 292)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CheckBoxMoveItemToDeletedItems)
        Me.Panel1.Controls.Add(Me.CheckBoxDeleteFilesPermanently)
        Me.Panel1.Controls.Add(Me.RadioButtonLeaveOnCurrent)
        Me.Panel1.Controls.Add(Me.RadioButtonDeleteOnCurrent)
        Me.Panel1.Controls.Add(Me.LabelWhenFileArrivesToCurrentComputer)
        Me.Panel1.Controls.Add(Me.GroupLineDeletionsFromOtherDevices)
        Me.Panel1.Location = New System.Drawing.Point(0, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(479, 175)
        Me.Panel1.TabIndex = 8
        '
        'CheckBoxMoveItemToDeletedItems
        '
        Me.CheckBoxMoveItemToDeletedItems.Location = New System.Drawing.Point(56, 124)
        Me.CheckBoxMoveItemToDeletedItems.Name = "CheckBoxMoveItemToDeletedItems"
        Me.CheckBoxMoveItemToDeletedItems.Size = New System.Drawing.Size(353, 33)
        Me.CheckBoxMoveItemToDeletedItems.TabIndex = 18
        Me.CheckBoxMoveItemToDeletedItems.Text = "[When Outlook item deletion arrives  to the current computer, move current comput" & _
    "er item to Deleted Items folder]"
        Me.CheckBoxMoveItemToDeletedItems.UseVisualStyleBackColor = True
        '
        'CheckBoxDeleteFilesPermanently
        '
        Me.CheckBoxDeleteFilesPermanently.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBoxDeleteFilesPermanently.Location = New System.Drawing.Point(102, 70)
        Me.CheckBoxDeleteFilesPermanently.Name = "CheckBoxDeleteFilesPermanently"
        Me.CheckBoxDeleteFilesPermanently.Size = New System.Drawing.Size(353, 32)
        Me.CheckBoxDeleteFilesPermanently.TabIndex = 17
        Me.CheckBoxDeleteFilesPermanently.Text = "[Do not move to the Recycle Bin (delete permanently)]"
        Me.CheckBoxDeleteFilesPermanently.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBoxDeleteFilesPermanently.UseVisualStyleBackColor = True
        '
        'RadioButtonLeaveOnCurrent
        '
        Me.RadioButtonLeaveOnCurrent.Enabled = False
        Me.RadioButtonLeaveOnCurrent.Location = New System.Drawing.Point(56, 100)
        Me.RadioButtonLeaveOnCurrent.Name = "RadioButtonLeaveOnCurrent"
        Me.RadioButtonLeaveOnCurrent.Size = New System.Drawing.Size(399, 17)
        Me.RadioButtonLeaveOnCurrent.TabIndex = 16
        Me.RadioButtonLeaveOnCurrent.TabStop = True
        Me.RadioButtonLeaveOnCurrent.Text = "[Leave it on the current computer]"
        Me.RadioButtonLeaveOnCurrent.UseVisualStyleBackColor = True
        '
        'RadioButtonDeleteOnCurrent
        '
        Me.RadioButtonDeleteOnCurrent.Location = New System.Drawing.Point(56, 46)
        Me.RadioButtonDeleteOnCurrent.Name = "RadioButtonDeleteOnCurrent"
        Me.RadioButtonDeleteOnCurrent.Size = New System.Drawing.Size(399, 17)
        Me.RadioButtonDeleteOnCurrent.TabIndex = 15
        Me.RadioButtonDeleteOnCurrent.TabStop = True
        Me.RadioButtonDeleteOnCurrent.Text = "[Delete it on the current computer]"
        Me.RadioButtonDeleteOnCurrent.UseVisualStyleBackColor = True
        '
        'LabelWhenFileArrivesToCurrentComputer
        '
        Me.LabelWhenFileArrivesToCurrentComputer.AutoSize = True
        Me.LabelWhenFileArrivesToCurrentComputer.Location = New System.Drawing.Point(36, 24)
        Me.LabelWhenFileArrivesToCurrentComputer.Name = "LabelWhenFileArrivesToCurrentComputer"
        Me.LabelWhenFileArrivesToCurrentComputer.Size = New System.Drawing.Size(282, 13)
        Me.LabelWhenFileArrivesToCurrentComputer.TabIndex = 14
        Me.LabelWhenFileArrivesToCurrentComputer.Text = "[When file or folder delition arrives to the current computer]"
        '
        'GroupLineDeletionsFromOtherDevices
        '
        Me.GroupLineDeletionsFromOtherDevices.Location = New System.Drawing.Point(16, 0)
        Me.GroupLineDeletionsFromOtherDevices.Name = "GroupLineDeletionsFromOtherDevices"
        Me.GroupLineDeletionsFromOtherDevices.Size = New System.Drawing.Size(455, 19)
        Me.GroupLineDeletionsFromOtherDevices.TabIndex = 13
        Me.GroupLineDeletionsFromOtherDevices.Text = "[Deletions from other devices]"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.RadioButtonLeaveOnDrive)
        Me.Panel2.Controls.Add(Me.RadioButtonDeleteOnDrive)
        Me.Panel2.Controls.Add(Me.LabelWhenFileWasDeletedOnCurrentComputer)
        Me.Panel2.Controls.Add(Me.GroupLineDeletionsFromCurrentComputer)
        Me.Panel2.Location = New System.Drawing.Point(0, 190)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(471, 87)
        Me.Panel2.TabIndex = 9
        '
        'RadioButtonLeaveOnDrive
        '
        Me.RadioButtonLeaveOnDrive.Enabled = False
        Me.RadioButtonLeaveOnDrive.Location = New System.Drawing.Point(56, 66)
        Me.RadioButtonLeaveOnDrive.Name = "RadioButtonLeaveOnDrive"
        Me.RadioButtonLeaveOnDrive.Size = New System.Drawing.Size(399, 17)
        Me.RadioButtonLeaveOnDrive.TabIndex = 11
        Me.RadioButtonLeaveOnDrive.TabStop = True
        Me.RadioButtonLeaveOnDrive.Text = "[Leave it on the drive (ignore deletion from current computer)]"
        Me.RadioButtonLeaveOnDrive.UseVisualStyleBackColor = True
        '
        'RadioButtonDeleteOnDrive
        '
        Me.RadioButtonDeleteOnDrive.Enabled = False
        Me.RadioButtonDeleteOnDrive.Location = New System.Drawing.Point(56, 46)
        Me.RadioButtonDeleteOnDrive.Name = "RadioButtonDeleteOnDrive"
        Me.RadioButtonDeleteOnDrive.Size = New System.Drawing.Size(399, 17)
        Me.RadioButtonDeleteOnDrive.TabIndex = 10
        Me.RadioButtonDeleteOnDrive.TabStop = True
        Me.RadioButtonDeleteOnDrive.Text = "[Delete it on the drive]"
        Me.RadioButtonDeleteOnDrive.UseVisualStyleBackColor = True
        '
        'LabelWhenFileWasDeletedOnCurrentComputer
        '
        Me.LabelWhenFileWasDeletedOnCurrentComputer.Location = New System.Drawing.Point(36, 24)
        Me.LabelWhenFileWasDeletedOnCurrentComputer.Name = "LabelWhenFileWasDeletedOnCurrentComputer"
        Me.LabelWhenFileWasDeletedOnCurrentComputer.Size = New System.Drawing.Size(419, 16)
        Me.LabelWhenFileWasDeletedOnCurrentComputer.TabIndex = 9
        Me.LabelWhenFileWasDeletedOnCurrentComputer.Text = "[When file or folder was deleted on the current computer]"
        Me.LabelWhenFileWasDeletedOnCurrentComputer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupLineDeletionsFromCurrentComputer
        '
        Me.GroupLineDeletionsFromCurrentComputer.Location = New System.Drawing.Point(16, 0)
        Me.GroupLineDeletionsFromCurrentComputer.Name = "GroupLineDeletionsFromCurrentComputer"
        Me.GroupLineDeletionsFromCurrentComputer.Size = New System.Drawing.Size(455, 19)
        Me.GroupLineDeletionsFromCurrentComputer.TabIndex = 8
        Me.GroupLineDeletionsFromCurrentComputer.Text = "[Deletions on current computer]"
        '
        'FormDeletionOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(474, 332)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonSetToDefault)
        Me.Controls.Add(Me.ButtonHelp)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormDeletionOptions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FormDeletionOptions"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonHelp As System.Windows.Forms.Button
    Friend WithEvents ButtonSetToDefault As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CheckBoxMoveItemToDeletedItems As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDeleteFilesPermanently As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButtonLeaveOnCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDeleteOnCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents LabelWhenFileArrivesToCurrentComputer As System.Windows.Forms.Label
    Friend WithEvents GroupLineDeletionsFromOtherDevices As JaldaRel.CustomUI.FTGroupLine
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents RadioButtonLeaveOnDrive As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDeleteOnDrive As System.Windows.Forms.RadioButton
    Friend WithEvents LabelWhenFileWasDeletedOnCurrentComputer As System.Windows.Forms.Label
    Friend WithEvents GroupLineDeletionsFromCurrentComputer As JaldaRel.CustomUI.FTGroupLine
End Class
