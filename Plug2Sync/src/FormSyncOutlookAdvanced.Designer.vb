<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Class FormSyncOutlookAdvanced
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
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonHelp = New System.Windows.Forms.Button
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.ButtonEmailFilters = New System.Windows.Forms.Button
        Me.ButtonTaskFilters = New System.Windows.Forms.Button
        Me.ButtonJournalFilters = New System.Windows.Forms.Button
        Me.ButtonContactFilters = New System.Windows.Forms.Button
        Me.ButtonCalendarFilters = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(302, 290)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(76, 24)
        Me.ButtonOK.TabIndex = 23
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(384, 290)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(76, 24)
        Me.ButtonCancel.TabIndex = 22
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonHelp
        '
        Me.ButtonHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonHelp.Location = New System.Drawing.Point(12, 290)
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ButtonHelp.Size = New System.Drawing.Size(89, 24)
        Me.ButtonHelp.TabIndex = 24
        Me.ButtonHelp.Text = "Help"
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Enabled = False
        Me.CheckBox1.Location = New System.Drawing.Point(20, 28)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(268, 17)
        Me.CheckBox1.TabIndex = 27
        Me.CheckBox1.Text = "Show All Outlook Data Files (not available in demo)"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Enabled = False
        Me.CheckBox2.Location = New System.Drawing.Point(20, 63)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(216, 17)
        Me.CheckBox2.TabIndex = 28
        Me.CheckBox2.Text = "Show All Profiles (not available in demo)"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'ButtonEmailFilters
        '
        Me.ButtonEmailFilters.Location = New System.Drawing.Point(166, 78)
        Me.ButtonEmailFilters.Name = "ButtonEmailFilters"
        Me.ButtonEmailFilters.Size = New System.Drawing.Size(108, 24)
        Me.ButtonEmailFilters.TabIndex = 33
        Me.ButtonEmailFilters.Text = "Email Filters..."
        Me.ButtonEmailFilters.UseVisualStyleBackColor = True
        '
        'ButtonTaskFilters
        '
        Me.ButtonTaskFilters.Location = New System.Drawing.Point(20, 78)
        Me.ButtonTaskFilters.Name = "ButtonTaskFilters"
        Me.ButtonTaskFilters.Size = New System.Drawing.Size(108, 24)
        Me.ButtonTaskFilters.TabIndex = 32
        Me.ButtonTaskFilters.Text = "Task Filters..."
        Me.ButtonTaskFilters.UseVisualStyleBackColor = True
        '
        'ButtonJournalFilters
        '
        Me.ButtonJournalFilters.Location = New System.Drawing.Point(309, 32)
        Me.ButtonJournalFilters.Name = "ButtonJournalFilters"
        Me.ButtonJournalFilters.Size = New System.Drawing.Size(108, 24)
        Me.ButtonJournalFilters.TabIndex = 31
        Me.ButtonJournalFilters.Text = "Journal Filters..."
        Me.ButtonJournalFilters.UseVisualStyleBackColor = True
        '
        'ButtonContactFilters
        '
        Me.ButtonContactFilters.Location = New System.Drawing.Point(166, 32)
        Me.ButtonContactFilters.Name = "ButtonContactFilters"
        Me.ButtonContactFilters.Size = New System.Drawing.Size(108, 24)
        Me.ButtonContactFilters.TabIndex = 30
        Me.ButtonContactFilters.Text = "Contact Filters..."
        Me.ButtonContactFilters.UseVisualStyleBackColor = True
        '
        'ButtonCalendarFilters
        '
        Me.ButtonCalendarFilters.Location = New System.Drawing.Point(20, 32)
        Me.ButtonCalendarFilters.Name = "ButtonCalendarFilters"
        Me.ButtonCalendarFilters.Size = New System.Drawing.Size(108, 24)
        Me.ButtonCalendarFilters.TabIndex = 29
        Me.ButtonCalendarFilters.Text = "Calendar Filters..."
        Me.ButtonCalendarFilters.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ButtonJournalFilters)
        Me.GroupBox1.Controls.Add(Me.ButtonEmailFilters)
        Me.GroupBox1.Controls.Add(Me.ButtonContactFilters)
        Me.GroupBox1.Controls.Add(Me.ButtonTaskFilters)
        Me.GroupBox1.Controls.Add(Me.ButtonCalendarFilters)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(448, 119)
        Me.GroupBox1.TabIndex = 34
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Synchronization filters"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBox2)
        Me.GroupBox2.Controls.Add(Me.CheckBox1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 157)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(448, 101)
        Me.GroupBox2.TabIndex = 35
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "What to show in the Outlook Folder Tree"
        '
        'FormSyncOutlookAdvanced
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(472, 326)
        Me.Controls.Add(Me.ButtonHelp)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSyncOutlookAdvanced"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Plug2Sync - Advanced settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonHelp As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonEmailFilters As System.Windows.Forms.Button
    Friend WithEvents ButtonTaskFilters As System.Windows.Forms.Button
    Friend WithEvents ButtonJournalFilters As System.Windows.Forms.Button
    Friend WithEvents ButtonContactFilters As System.Windows.Forms.Button
    Friend WithEvents ButtonCalendarFilters As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
End Class
