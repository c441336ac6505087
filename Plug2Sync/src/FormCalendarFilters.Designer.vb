<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCalendarFilters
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
        Me.Label4 = New System.Windows.Forms.Label
        Me.LabelCalendarFilters = New System.Windows.Forms.Label
        Me.CheckBoxSyncPrivate = New System.Windows.Forms.CheckBox
        Me.CheckBoxSyncOnlyWeeks = New System.Windows.Forms.CheckBox
        Me.TextBoxLastWeeks = New System.Windows.Forms.TextBox
        Me.LabelWeeks = New System.Windows.Forms.Label
        Me.CheckBoxWithCategories = New System.Windows.Forms.CheckBox
        Me.ButtonSetDefaults = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ListBoxCategories = New System.Windows.Forms.CheckedListBox
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label4.Location = New System.Drawing.Point(92, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(214, 1)
        Me.Label4.TabIndex = 8
        '
        'LabelCalendarFilters
        '
        Me.LabelCalendarFilters.AutoSize = True
        Me.LabelCalendarFilters.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelCalendarFilters.Location = New System.Drawing.Point(7, 12)
        Me.LabelCalendarFilters.Name = "LabelCalendarFilters"
        Me.LabelCalendarFilters.Size = New System.Drawing.Size(82, 13)
        Me.LabelCalendarFilters.TabIndex = 7
        Me.LabelCalendarFilters.Text = "Calendar Filters"
        '
        'CheckBoxSyncPrivate
        '
        Me.CheckBoxSyncPrivate.Checked = True
        Me.CheckBoxSyncPrivate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSyncPrivate.Location = New System.Drawing.Point(23, 28)
        Me.CheckBoxSyncPrivate.Name = "CheckBoxSyncPrivate"
        Me.CheckBoxSyncPrivate.Size = New System.Drawing.Size(283, 31)
        Me.CheckBoxSyncPrivate.TabIndex = 9
        Me.CheckBoxSyncPrivate.Text = "CheckBox1"
        Me.CheckBoxSyncPrivate.UseVisualStyleBackColor = True
        '
        'CheckBoxSyncOnlyWeeks
        '
        Me.CheckBoxSyncOnlyWeeks.Location = New System.Drawing.Point(23, 65)
        Me.CheckBoxSyncOnlyWeeks.Name = "CheckBoxSyncOnlyWeeks"
        Me.CheckBoxSyncOnlyWeeks.Size = New System.Drawing.Size(283, 21)
        Me.CheckBoxSyncOnlyWeeks.TabIndex = 10
        Me.CheckBoxSyncOnlyWeeks.Text = "CheckBox1"
        Me.CheckBoxSyncOnlyWeeks.UseVisualStyleBackColor = True
        '
        'TextBoxLastWeeks
        '
        Me.TextBoxLastWeeks.Enabled = False
        Me.TextBoxLastWeeks.Location = New System.Drawing.Point(97, 92)
        Me.TextBoxLastWeeks.Name = "TextBoxLastWeeks"
        Me.TextBoxLastWeeks.Size = New System.Drawing.Size(33, 21)
        Me.TextBoxLastWeeks.TabIndex = 11
        Me.TextBoxLastWeeks.Text = "2"
        '
        'LabelWeeks
        '
        Me.LabelWeeks.AutoSize = True
        Me.LabelWeeks.Enabled = False
        Me.LabelWeeks.Location = New System.Drawing.Point(147, 95)
        Me.LabelWeeks.Name = "LabelWeeks"
        Me.LabelWeeks.Size = New System.Drawing.Size(38, 13)
        Me.LabelWeeks.TabIndex = 12
        Me.LabelWeeks.Text = "Label1"
        '
        'CheckBoxWithCategories
        '
        Me.CheckBoxWithCategories.Location = New System.Drawing.Point(23, 128)
        Me.CheckBoxWithCategories.Name = "CheckBoxWithCategories"
        Me.CheckBoxWithCategories.Size = New System.Drawing.Size(283, 31)
        Me.CheckBoxWithCategories.TabIndex = 13
        Me.CheckBoxWithCategories.Text = "CheckBox1"
        Me.CheckBoxWithCategories.UseVisualStyleBackColor = True
        '
        'ButtonSetDefaults
        '
        Me.ButtonSetDefaults.Location = New System.Drawing.Point(12, 305)
        Me.ButtonSetDefaults.Name = "ButtonSetDefaults"
        Me.ButtonSetDefaults.Size = New System.Drawing.Size(108, 24)
        Me.ButtonSetDefaults.TabIndex = 16
        Me.ButtonSetDefaults.Text = "Set to Default"
        Me.ButtonSetDefaults.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(150, 305)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 24)
        Me.ButtonOK.TabIndex = 17
        Me.ButtonOK.Text = "Button1"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(231, 305)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 24)
        Me.ButtonCancel.TabIndex = 18
        Me.ButtonCancel.Text = "Button1"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ListBoxCategories
        '
        Me.ListBoxCategories.CheckOnClick = True
        Me.ListBoxCategories.Enabled = False
        Me.ListBoxCategories.FormattingEnabled = True
        Me.ListBoxCategories.Location = New System.Drawing.Point(46, 165)
        Me.ListBoxCategories.Name = "ListBoxCategories"
        Me.ListBoxCategories.Size = New System.Drawing.Size(232, 124)
        Me.ListBoxCategories.TabIndex = 19
        '
        'FormCalendarFilters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(318, 341)
        Me.Controls.Add(Me.ListBoxCategories)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonSetDefaults)
        Me.Controls.Add(Me.CheckBoxWithCategories)
        Me.Controls.Add(Me.LabelWeeks)
        Me.Controls.Add(Me.TextBoxLastWeeks)
        Me.Controls.Add(Me.CheckBoxSyncOnlyWeeks)
        Me.Controls.Add(Me.CheckBoxSyncPrivate)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LabelCalendarFilters)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormCalendarFilters"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FormCalendarFilters"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LabelCalendarFilters As System.Windows.Forms.Label
    Friend WithEvents CheckBoxSyncPrivate As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSyncOnlyWeeks As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxLastWeeks As System.Windows.Forms.TextBox
    Friend WithEvents LabelWeeks As System.Windows.Forms.Label
    Friend WithEvents CheckBoxWithCategories As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonSetDefaults As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ListBoxCategories As System.Windows.Forms.CheckedListBox
End Class
