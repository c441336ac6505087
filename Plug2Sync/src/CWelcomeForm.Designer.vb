Imports JaldaRel.Utils

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CWelcomeForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.panel = New FTGradientPanel
        Me.btn_remind_later = New System.Windows.Forms.Button
        Me.btn_create_sync = New System.Windows.Forms.Button
        Me.welcome_message = New System.Windows.Forms.Label
        Me.panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'panel
        '
        Me.panel.ColorA = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.panel.ColorB = System.Drawing.Color.White
        Me.panel.Controls.Add(Me.btn_remind_later)
        Me.panel.Controls.Add(Me.btn_create_sync)
        Me.panel.Controls.Add(Me.welcome_message)
        Me.panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panel.Location = New System.Drawing.Point(0, 0)
        Me.panel.Name = "panel"
        Me.panel.Size = New System.Drawing.Size(392, 166)
        Me.panel.TabIndex = 0
        '
        'btn_remind_later
        '
        Me.btn_remind_later.Location = New System.Drawing.Point(139, 118)
        Me.btn_remind_later.Name = "btn_remind_later"
        Me.btn_remind_later.Size = New System.Drawing.Size(96, 23)
        Me.btn_remind_later.TabIndex = 2
        Me.btn_remind_later.Text = "Remind me later"
        Me.btn_remind_later.UseVisualStyleBackColor = True
        '
        'btn_create_sync
        '
        Me.btn_create_sync.Location = New System.Drawing.Point(86, 67)
        Me.btn_create_sync.Name = "btn_create_sync"
        Me.btn_create_sync.Size = New System.Drawing.Size(203, 28)
        Me.btn_create_sync.TabIndex = 1
        Me.btn_create_sync.Text = "Establish partnership and start sync!"
        Me.btn_create_sync.UseVisualStyleBackColor = True
        '
        'welcome_message
        '
        Me.welcome_message.AutoSize = True
        Me.welcome_message.BackColor = System.Drawing.Color.Transparent
        Me.welcome_message.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.welcome_message.Location = New System.Drawing.Point(100, 26)
        Me.welcome_message.Name = "welcome_message"
        Me.welcome_message.Size = New System.Drawing.Size(174, 19)
        Me.welcome_message.TabIndex = 0
        Me.welcome_message.Text = "Welcome to Plug2Sync!"
        '
        'CWelcomeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(392, 166)
        Me.Controls.Add(Me.panel)
        Me.Name = "CWelcomeForm"
        Me.Text = "Plug2Sync - Welcome"
        Me.panel.ResumeLayout(False)
        Me.panel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panel As FTGradientPanel
    Friend WithEvents welcome_message As System.Windows.Forms.Label
    Friend WithEvents btn_create_sync As System.Windows.Forms.Button
    Friend WithEvents btn_remind_later As System.Windows.Forms.Button
End Class
