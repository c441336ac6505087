<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEmailFilters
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
        Me.LabelEmailFilters = New System.Windows.Forms.Label
        Me.CheckBoxSyncPrivate = New System.Windows.Forms.CheckBox
        Me.CheckBoxSyncOnlyMonths = New System.Windows.Forms.CheckBox
        Me.TextBoxLastMonths = New System.Windows.Forms.TextBox
        Me.LabelMonths = New System.Windows.Forms.Label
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
        Me.Label4.Location = New System.Drawing.Point(84, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(222, 1)
        Me.Label4.TabIndex = 8
        '
        'LabelEmailFilters
        '
        Me.LabelEmailFilters.AutoSize = True
        Me.LabelEmailFilters.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelEmailFilters.Location = New System.Drawing.Point(7, 12)
        Me.LabelEmailFilters.Name = "LabelEmailFilters"
        Me.LabelEmailFilters.Size = New System.Drawing.Size(74, 13)
        Me.LabelEmailFilters.TabIndex = 7
        Me.LabelEmailFilters.Text = "E-mail Filters"
        '
        'CheckBoxSyncPrivate
        '
        Me.CheckBoxSyncPrivate.Location = New System.Drawing.Point(23, 28)
        Me.CheckBoxSyncPrivate.Name = "CheckBoxSyncPrivate"
        Me.CheckBoxSyncPrivate.Size = New System.Drawing.Size(283, 31)
        Me.CheckBoxSyncPrivate.TabIndex = 9
        Me.CheckBoxSyncPrivate.Text = "CheckBox1"
        Me.CheckBoxSyncPrivate.UseVisualStyleBackColor = True
        '
        'CheckBoxSyncOnlyMonths
        '
        Me.CheckBoxSyncOnlyMonths.Location = New System.Drawing.Point(23, 65)
        Me.CheckBoxSyncOnlyMonths.Name = "CheckBoxSyncOnlyMonths"
        Me.CheckBoxSyncOnlyMonths.Size = New System.Drawing.Size(283, 21)
        Me.CheckBoxSyncOnlyMonths.TabIndex = 10
        Me.CheckBoxSyncOnlyMonths.Text = "CheckBox1"
        Me.CheckBoxSyncOnlyMonths.UseVisualStyleBackColor = True
        '
        'TextBoxLastMonths
        '
        Me.TextBoxLastMonths.Enabled = False
        Me.TextBoxLastMonths.Location = New System.Drawing.Point(97, 92)
        Me.TextBoxLastMonths.Name = "TextBoxLastMonths"
        Me.TextBoxLastMonths.Size = New System.Drawing.Size(33, 21)
        Me.TextBoxLastMonths.TabIndex = 11
        Me.TextBoxLastMonths.Text = "2"
        '
        'LabelMonths
        '
        Me.LabelMonths.AutoSize = True
        Me.LabelMonths.Enabled = False
        Me.LabelMonths.Location = New System.Drawing.Point(147, 95)
        Me.LabelMonths.Name = "LabelMonths"
        Me.LabelMonths.Size = New System.Drawing.Size(38, 13)
        Me.LabelMonths.TabIndex = 12
        Me.LabelMonths.Text = "Label1"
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
        'FormEmailFilters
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
        Me.Controls.Add(Me.LabelMonths)
        Me.Controls.Add(Me.TextBoxLastMonths)
        Me.Controls.Add(Me.CheckBoxSyncOnlyMonths)
        Me.Controls.Add(Me.CheckBoxSyncPrivate)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LabelEmailFilters)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormEmailFilters"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FormEmailFilters"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LabelEmailFilters As System.Windows.Forms.Label
    Friend WithEvents CheckBoxSyncPrivate As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSyncOnlyMonths As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxLastMonths As System.Windows.Forms.TextBox
    Friend WithEvents LabelMonths As System.Windows.Forms.Label
    Friend WithEvents CheckBoxWithCategories As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonSetDefaults As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ListBoxCategories As System.Windows.Forms.CheckedListBox
End Class
