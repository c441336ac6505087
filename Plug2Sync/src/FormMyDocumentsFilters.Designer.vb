<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMyDocumentsFilters
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupLineSyncFilters = New JaldaRel.CustomUI.FTGroupLine()
        Me.LabelSyncPast = New System.Windows.Forms.Label()
        Me.TextBoxFileSize = New System.Windows.Forms.TextBox()
        Me.ComboBoxFileSize = New System.Windows.Forms.ComboBox()
        Me.CheckBoxSkipMediaFiles = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFileSize = New System.Windows.Forms.CheckBox()
        Me.CheckBoxIgnoreSystem = New System.Windows.Forms.CheckBox()
        Me.ButtonSetToDefault = New System.Windows.Forms.Button()
        Me.ButtonHelp = New System.Windows.Forms.Button()
        Me.ButtonClearFilters = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ComboBoxSyncThePast = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'GroupLineSyncFilters
        '
        Me.GroupLineSyncFilters.Location = New System.Drawing.Point(14, 8)
        Me.GroupLineSyncFilters.Name = "GroupLineSyncFilters"
        Me.GroupLineSyncFilters.Size = New System.Drawing.Size(419, 20)
        Me.GroupLineSyncFilters.TabIndex = 0
        Me.GroupLineSyncFilters.Text = "[Synchronization filters]"
        '
        'LabelSyncPast
        '
        Me.LabelSyncPast.AutoSize = True
        Me.LabelSyncPast.Location = New System.Drawing.Point(68, 34)
        Me.LabelSyncPast.Name = "LabelSyncPast"
        Me.LabelSyncPast.Size = New System.Drawing.Size(78, 13)
        Me.LabelSyncPast.TabIndex = 1
        Me.LabelSyncPast.Text = "[Sync the past]"
        '
        'TextBoxFileSize
        '
        Me.TextBoxFileSize.Location = New System.Drawing.Point(139, 124)
        Me.TextBoxFileSize.Name = "TextBoxFileSize"
        Me.TextBoxFileSize.Size = New System.Drawing.Size(58, 20)
        Me.TextBoxFileSize.TabIndex = 2
        '
        'ComboBoxFileSize
        '
        Me.ComboBoxFileSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxFileSize.FormattingEnabled = True
        Me.ComboBoxFileSize.Items.AddRange(New Object() {"KB", "MB", "GB"})
        Me.ComboBoxFileSize.Location = New System.Drawing.Point(203, 124)
        Me.ComboBoxFileSize.Name = "ComboBoxFileSize"
        Me.ComboBoxFileSize.Size = New System.Drawing.Size(46, 21)
        Me.ComboBoxFileSize.TabIndex = 3
        '
        'CheckBoxSkipMediaFiles
        '
        Me.CheckBoxSkipMediaFiles.AutoSize = True
        Me.CheckBoxSkipMediaFiles.Location = New System.Drawing.Point(71, 66)
        Me.CheckBoxSkipMediaFiles.Name = "CheckBoxSkipMediaFiles"
        Me.CheckBoxSkipMediaFiles.Size = New System.Drawing.Size(267, 17)
        Me.CheckBoxSkipMediaFiles.TabIndex = 4
        Me.CheckBoxSkipMediaFiles.Text = "[Do not sync media files(pictures, music and video)]"
        Me.CheckBoxSkipMediaFiles.UseVisualStyleBackColor = True
        '
        'CheckBoxFileSize
        '
        Me.CheckBoxFileSize.AutoSize = True
        Me.CheckBoxFileSize.Location = New System.Drawing.Point(71, 100)
        Me.CheckBoxFileSize.Name = "CheckBoxFileSize"
        Me.CheckBoxFileSize.Size = New System.Drawing.Size(145, 17)
        Me.CheckBoxFileSize.TabIndex = 5
        Me.CheckBoxFileSize.Text = "[Sync only if smaller than]"
        Me.CheckBoxFileSize.UseVisualStyleBackColor = True
        '
        'CheckBoxIgnoreSystem
        '
        Me.CheckBoxIgnoreSystem.AutoSize = True
        Me.CheckBoxIgnoreSystem.Enabled = False
        Me.CheckBoxIgnoreSystem.Location = New System.Drawing.Point(71, 160)
        Me.CheckBoxIgnoreSystem.Name = "CheckBoxIgnoreSystem"
        Me.CheckBoxIgnoreSystem.Size = New System.Drawing.Size(229, 17)
        Me.CheckBoxIgnoreSystem.TabIndex = 6
        Me.CheckBoxIgnoreSystem.Text = "[Ignore system and hidden files and folders]"
        Me.CheckBoxIgnoreSystem.UseVisualStyleBackColor = True
        '
        'ButtonSetToDefault
        '
        Me.ButtonSetToDefault.Location = New System.Drawing.Point(71, 200)
        Me.ButtonSetToDefault.Name = "ButtonSetToDefault"
        Me.ButtonSetToDefault.Size = New System.Drawing.Size(87, 23)
        Me.ButtonSetToDefault.TabIndex = 7
        Me.ButtonSetToDefault.Text = "[Set to default]"
        Me.ButtonSetToDefault.UseVisualStyleBackColor = True
        '
        'ButtonHelp
        '
        Me.ButtonHelp.Location = New System.Drawing.Point(18, 277)
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ButtonHelp.Size = New System.Drawing.Size(75, 23)
        Me.ButtonHelp.TabIndex = 8
        Me.ButtonHelp.Text = "[Help]"
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'ButtonClearFilters
        '
        Me.ButtonClearFilters.Location = New System.Drawing.Point(108, 277)
        Me.ButtonClearFilters.Name = "ButtonClearFilters"
        Me.ButtonClearFilters.Size = New System.Drawing.Size(85, 23)
        Me.ButtonClearFilters.TabIndex = 9
        Me.ButtonClearFilters.Text = "[Clear filters]"
        Me.ButtonClearFilters.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(300, 277)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 10
        Me.ButtonOK.Text = "[OK]"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(384, 277)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 11
        Me.ButtonCancel.Text = "[Cancel]"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ComboBoxSyncThePast
        '
        Me.ComboBoxSyncThePast.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSyncThePast.FormattingEnabled = True
        Me.ComboBoxSyncThePast.Items.AddRange(New Object() {"1 day", "3 days", "1 week", "2 weeks", "1 month", "3 months", "6 months", "All files"})
        Me.ComboBoxSyncThePast.Location = New System.Drawing.Point(210, 34)
        Me.ComboBoxSyncThePast.Name = "ComboBoxSyncThePast"
        Me.ComboBoxSyncThePast.Size = New System.Drawing.Size(96, 21)
        Me.ComboBoxSyncThePast.TabIndex = 12
        '
        'FormMyDocumentsFilters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(474, 312)
        Me.Controls.Add(Me.ComboBoxSyncThePast)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonClearFilters)
        Me.Controls.Add(Me.ButtonHelp)
        Me.Controls.Add(Me.ButtonSetToDefault)
        Me.Controls.Add(Me.CheckBoxIgnoreSystem)
        Me.Controls.Add(Me.CheckBoxFileSize)
        Me.Controls.Add(Me.CheckBoxSkipMediaFiles)
        Me.Controls.Add(Me.ComboBoxFileSize)
        Me.Controls.Add(Me.TextBoxFileSize)
        Me.Controls.Add(Me.LabelSyncPast)
        Me.Controls.Add(Me.GroupLineSyncFilters)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormMyDocumentsFilters"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MyDocumentsFilters"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupLineSyncFilters As JaldaRel.CustomUI.FTGroupLine
    Friend WithEvents LabelSyncPast As System.Windows.Forms.Label
    Friend WithEvents TextBoxFileSize As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxFileSize As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxSkipMediaFiles As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxFileSize As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxIgnoreSystem As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonSetToDefault As System.Windows.Forms.Button
    Friend WithEvents ButtonHelp As System.Windows.Forms.Button
    Friend WithEvents ButtonClearFilters As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ComboBoxSyncThePast As System.Windows.Forms.ComboBox
End Class
