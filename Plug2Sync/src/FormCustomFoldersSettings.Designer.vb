<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCustomFoldersSettings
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
        Me.GroupLineCustomFolders = New JaldaRel.CustomUI.FTGroupLine()
        Me.LabelMyDocs = New System.Windows.Forms.Label()
        Me.TextBoxMyDocs = New JaldaRel.CustomUI.FTPathTextBox()
        Me.ButtonChooseMyDocs = New System.Windows.Forms.Button()
        Me.LabelMyMusic = New System.Windows.Forms.Label()
        Me.TextBoxMyMusic = New JaldaRel.CustomUI.FTPathTextBox()
        Me.ButtonChooseMyMusic = New System.Windows.Forms.Button()
        Me.LabelMyPics = New System.Windows.Forms.Label()
        Me.TextBoxMyPictures = New JaldaRel.CustomUI.FTPathTextBox()
        Me.ButtonChooseMyPictures = New System.Windows.Forms.Button()
        Me.LabelMyVideos = New System.Windows.Forms.Label()
        Me.TextBoxMyVideos = New JaldaRel.CustomUI.FTPathTextBox()
        Me.ButtonChooseMyVideos = New System.Windows.Forms.Button()
        Me.LabelOther = New System.Windows.Forms.Label()
        Me.TextBoxOtherFolder = New JaldaRel.CustomUI.FTPathTextBox()
        Me.ButtonChooseOther = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonSetToDefault = New System.Windows.Forms.Button()
        Me.ButtonHelp = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'GroupLineCustomFolders
        '
        Me.GroupLineCustomFolders.Location = New System.Drawing.Point(16, 12)
        Me.GroupLineCustomFolders.Name = "GroupLineCustomFolders"
        Me.GroupLineCustomFolders.Size = New System.Drawing.Size(440, 19)
        Me.GroupLineCustomFolders.TabIndex = 0
        Me.GroupLineCustomFolders.Text = "Custom Folders"
        '
        'LabelMyDocs
        '
        Me.LabelMyDocs.AutoSize = True
        Me.LabelMyDocs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMyDocs.Location = New System.Drawing.Point(28, 39)
        Me.LabelMyDocs.Name = "LabelMyDocs"
        Me.LabelMyDocs.Size = New System.Drawing.Size(81, 13)
        Me.LabelMyDocs.TabIndex = 1
        Me.LabelMyDocs.Text = "My Documents:"
        '
        'TextBoxMyDocs
        '
        Me.TextBoxMyDocs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxMyDocs.Location = New System.Drawing.Point(36, 56)
        Me.TextBoxMyDocs.Name = "TextBoxMyDocs"
        Me.TextBoxMyDocs.Path = Nothing
        Me.TextBoxMyDocs.Size = New System.Drawing.Size(372, 21)
        Me.TextBoxMyDocs.TabIndex = 2
        '
        'ButtonChooseMyDocs
        '
        Me.ButtonChooseMyDocs.Location = New System.Drawing.Point(415, 55)
        Me.ButtonChooseMyDocs.Name = "ButtonChooseMyDocs"
        Me.ButtonChooseMyDocs.Size = New System.Drawing.Size(37, 23)
        Me.ButtonChooseMyDocs.TabIndex = 3
        Me.ButtonChooseMyDocs.Text = "..."
        Me.ButtonChooseMyDocs.UseVisualStyleBackColor = True
        '
        'LabelMyMusic
        '
        Me.LabelMyMusic.AutoSize = True
        Me.LabelMyMusic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMyMusic.Location = New System.Drawing.Point(28, 82)
        Me.LabelMyMusic.Name = "LabelMyMusic"
        Me.LabelMyMusic.Size = New System.Drawing.Size(54, 13)
        Me.LabelMyMusic.TabIndex = 4
        Me.LabelMyMusic.Text = "My Music:"
        '
        'TextBoxMyMusic
        '
        Me.TextBoxMyMusic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxMyMusic.Location = New System.Drawing.Point(36, 99)
        Me.TextBoxMyMusic.Name = "TextBoxMyMusic"
        Me.TextBoxMyMusic.Path = Nothing
        Me.TextBoxMyMusic.Size = New System.Drawing.Size(372, 21)
        Me.TextBoxMyMusic.TabIndex = 5
        '
        'ButtonChooseMyMusic
        '
        Me.ButtonChooseMyMusic.Location = New System.Drawing.Point(415, 98)
        Me.ButtonChooseMyMusic.Name = "ButtonChooseMyMusic"
        Me.ButtonChooseMyMusic.Size = New System.Drawing.Size(37, 23)
        Me.ButtonChooseMyMusic.TabIndex = 6
        Me.ButtonChooseMyMusic.Text = "..."
        Me.ButtonChooseMyMusic.UseVisualStyleBackColor = True
        '
        'LabelMyPics
        '
        Me.LabelMyPics.AutoSize = True
        Me.LabelMyPics.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMyPics.Location = New System.Drawing.Point(28, 128)
        Me.LabelMyPics.Name = "LabelMyPics"
        Me.LabelMyPics.Size = New System.Drawing.Size(66, 13)
        Me.LabelMyPics.TabIndex = 7
        Me.LabelMyPics.Text = "My Pictures:"
        '
        'TextBoxMyPictures
        '
        Me.TextBoxMyPictures.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxMyPictures.Location = New System.Drawing.Point(36, 145)
        Me.TextBoxMyPictures.Name = "TextBoxMyPictures"
        Me.TextBoxMyPictures.Path = Nothing
        Me.TextBoxMyPictures.Size = New System.Drawing.Size(372, 21)
        Me.TextBoxMyPictures.TabIndex = 8
        '
        'ButtonChooseMyPictures
        '
        Me.ButtonChooseMyPictures.Location = New System.Drawing.Point(415, 144)
        Me.ButtonChooseMyPictures.Name = "ButtonChooseMyPictures"
        Me.ButtonChooseMyPictures.Size = New System.Drawing.Size(37, 23)
        Me.ButtonChooseMyPictures.TabIndex = 9
        Me.ButtonChooseMyPictures.Text = "..."
        Me.ButtonChooseMyPictures.UseVisualStyleBackColor = True
        '
        'LabelMyVideos
        '
        Me.LabelMyVideos.AutoSize = True
        Me.LabelMyVideos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMyVideos.Location = New System.Drawing.Point(28, 171)
        Me.LabelMyVideos.Name = "LabelMyVideos"
        Me.LabelMyVideos.Size = New System.Drawing.Size(59, 13)
        Me.LabelMyVideos.TabIndex = 10
        Me.LabelMyVideos.Text = "My Videos:"
        '
        'TextBoxMyVideos
        '
        Me.TextBoxMyVideos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxMyVideos.Location = New System.Drawing.Point(36, 188)
        Me.TextBoxMyVideos.Name = "TextBoxMyVideos"
        Me.TextBoxMyVideos.Path = Nothing
        Me.TextBoxMyVideos.Size = New System.Drawing.Size(372, 21)
        Me.TextBoxMyVideos.TabIndex = 11
        '
        'ButtonChooseMyVideos
        '
        Me.ButtonChooseMyVideos.Location = New System.Drawing.Point(415, 187)
        Me.ButtonChooseMyVideos.Name = "ButtonChooseMyVideos"
        Me.ButtonChooseMyVideos.Size = New System.Drawing.Size(37, 23)
        Me.ButtonChooseMyVideos.TabIndex = 12
        Me.ButtonChooseMyVideos.Text = "..."
        Me.ButtonChooseMyVideos.UseVisualStyleBackColor = True
        '
        'LabelOther
        '
        Me.LabelOther.AutoSize = True
        Me.LabelOther.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOther.Location = New System.Drawing.Point(28, 216)
        Me.LabelOther.Name = "LabelOther"
        Me.LabelOther.Size = New System.Drawing.Size(96, 13)
        Me.LabelOther.TabIndex = 13
        Me.LabelOther.Text = "Other File Folders:"
        '
        'TextBoxOtherFolder
        '
        Me.TextBoxOtherFolder.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxOtherFolder.Location = New System.Drawing.Point(36, 233)
        Me.TextBoxOtherFolder.Name = "TextBoxOtherFolder"
        Me.TextBoxOtherFolder.Path = Nothing
        Me.TextBoxOtherFolder.Size = New System.Drawing.Size(372, 21)
        Me.TextBoxOtherFolder.TabIndex = 14
        '
        'ButtonChooseOther
        '
        Me.ButtonChooseOther.Location = New System.Drawing.Point(415, 232)
        Me.ButtonChooseOther.Name = "ButtonChooseOther"
        Me.ButtonChooseOther.Size = New System.Drawing.Size(37, 23)
        Me.ButtonChooseOther.TabIndex = 15
        Me.ButtonChooseOther.Text = "..."
        Me.ButtonChooseOther.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(294, 297)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 16
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(378, 297)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 17
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonSetToDefault
        '
        Me.ButtonSetToDefault.Location = New System.Drawing.Point(102, 297)
        Me.ButtonSetToDefault.Name = "ButtonSetToDefault"
        Me.ButtonSetToDefault.Size = New System.Drawing.Size(83, 23)
        Me.ButtonSetToDefault.TabIndex = 18
        Me.ButtonSetToDefault.Text = "Set to default"
        Me.ButtonSetToDefault.UseVisualStyleBackColor = True
        '
        'ButtonHelp
        '
        Me.ButtonHelp.Location = New System.Drawing.Point(12, 297)
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ButtonHelp.Size = New System.Drawing.Size(75, 23)
        Me.ButtonHelp.TabIndex = 19
        Me.ButtonHelp.Text = "Help"
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'FormCustomFoldersSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(464, 332)
        Me.Controls.Add(Me.GroupLineCustomFolders)
        Me.Controls.Add(Me.LabelMyDocs)
        Me.Controls.Add(Me.TextBoxMyDocs)
        Me.Controls.Add(Me.ButtonChooseMyDocs)
        Me.Controls.Add(Me.LabelMyMusic)
        Me.Controls.Add(Me.TextBoxMyMusic)
        Me.Controls.Add(Me.ButtonChooseMyMusic)
        Me.Controls.Add(Me.LabelMyPics)
        Me.Controls.Add(Me.TextBoxMyPictures)
        Me.Controls.Add(Me.ButtonChooseMyPictures)
        Me.Controls.Add(Me.LabelMyVideos)
        Me.Controls.Add(Me.TextBoxMyVideos)
        Me.Controls.Add(Me.ButtonChooseMyVideos)
        Me.Controls.Add(Me.LabelOther)
        Me.Controls.Add(Me.TextBoxOtherFolder)
        Me.Controls.Add(Me.ButtonChooseOther)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonSetToDefault)
        Me.Controls.Add(Me.ButtonHelp)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormCustomFoldersSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Plug2Sync - Custom Folder Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupLineCustomFolders As JaldaRel.CustomUI.FTGroupLine
    Friend WithEvents LabelMyDocs As System.Windows.Forms.Label
    Friend WithEvents TextBoxMyDocs As JaldaRel.CustomUI.FTPathTextBox
    Friend WithEvents ButtonChooseMyDocs As System.Windows.Forms.Button
    Friend WithEvents ButtonChooseMyMusic As System.Windows.Forms.Button
    Friend WithEvents TextBoxMyMusic As JaldaRel.CustomUI.FTPathTextBox
    Friend WithEvents LabelMyMusic As System.Windows.Forms.Label
    Friend WithEvents ButtonChooseMyVideos As System.Windows.Forms.Button
    Friend WithEvents TextBoxMyVideos As JaldaRel.CustomUI.FTPathTextBox
    Friend WithEvents LabelMyVideos As System.Windows.Forms.Label
    Friend WithEvents ButtonChooseMyPictures As System.Windows.Forms.Button
    Friend WithEvents TextBoxMyPictures As JaldaRel.CustomUI.FTPathTextBox
    Friend WithEvents LabelMyPics As System.Windows.Forms.Label
    Friend WithEvents ButtonChooseOther As System.Windows.Forms.Button
    Friend WithEvents TextBoxOtherFolder As JaldaRel.CustomUI.FTPathTextBox
    Friend WithEvents LabelOther As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonSetToDefault As System.Windows.Forms.Button
    Friend WithEvents ButtonHelp As System.Windows.Forms.Button
End Class
