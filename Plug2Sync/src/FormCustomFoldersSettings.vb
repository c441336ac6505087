' Lets the user choose five folders (documents, music, pictures, videos and one other), loading
' them from the settings store and saving them back only after checks pass. Load creates any
' default folders whose setting is empty, localizes the control texts, fills the path boxes and
' wires the browse buttons. OK runs two checks in a fixed order: ValidateFolder turns each box's
' Text into a real Path and checks that the folder exists, then the sync check asks the database
' whether that Path is already mapped for the active drive. Each box's Path is the shared state:
' ValidateFolder writes it, and the sync check and SaveSettings read it, so validation must run
' first.
Imports JaldaRel, JaldaRel.CustomUI
Imports JaldaRel.FileSyncCommon
Imports JaldaRel.Log

Public Class FormCustomFoldersSettings

    ''' <summary>
    ''' Validation runs before the sync check because it writes the Path that the check reads.
    ''' Either failure shows a localized message and leaves the form open so the user can correct
    ''' the selected box.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            If Me.ValidateFolders() Then
                If Me.AreFoldersNotYetSynced() Then
                    Me.SaveSettings()
                    Me.Close()
                Else
                    MessageBox.Show(Me, GetString(Me.Name, "AlreadySyncedFolderMessage"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(Me, GetString(Me.Name, "InvalidFolderErrorMessage"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Exceptions from any step, including the settings Save, are only logged, and the form
            ' stays open.
            FTLog.Error(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Text may begin with one of the FTSpecialFoldersNames entries. For a name N followed by
    ''' \Work, Path becomes GetFolderPath for N followed by \Work. The box is passed ByRef and its
    ''' Path is overwritten on every call, whether or not the folder exists.
    ''' </summary>
    Private Function ValidateFolder(ByRef FolderPath As FTPathTextBox) As Boolean
        Dim NewFolder As String
        Dim IsSpecial As Boolean
        Dim SpecFolder As FTFileSyncFolders.FTSpecialFolders

        NewFolder = FolderPath.Text

        IsSpecial = False

        ' This relies on each array index, cast to FTSpecialFolders, being the enum value for the
        ' name at that index. The first matching name wins, so a name that is a prefix of a later
        ' one hides it.
        For i As Integer = FTFileSyncFolders.FTSpecialFoldersNames.GetLowerBound(0) To FTFileSyncFolders.FTSpecialFoldersNames.GetUpperBound(0)
            SpecFolder = CType(i, FTFileSyncFolders.FTSpecialFolders)

            If NewFolder.StartsWith(FTFileSyncFolders.FTSpecialFoldersNames(SpecFolder)) Then
                ' Only the prefix's length is cut off, so the rest of the text, including any
                ' separator, is appended unchanged.
                FolderPath.Path = FTFileSyncFolders.GetFolderPath(SpecFolder) & NewFolder.Substring(FTFileSyncFolders.FTSpecialFoldersNames(SpecFolder).Length)
                IsSpecial = True
                Exit For
            End If
        Next
        ' With no special prefix, the text is taken as a literal path.
        If Not IsSpecial Then
            FolderPath.Path = FolderPath.Text
        End If

        ' Directory.Exists is false for an empty string, so a blank box fails here. The failing
        ' box gets focus with its text selected, ready to be retyped.
        If Not IO.Directory.Exists(FolderPath.Path) Then
            FolderPath.Select()
            FolderPath.SelectAll()

            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks the boxes in the same order as ValidateFolders and stops at the first one already
    ''' mapped, which IsFolderNotYetSynced leaves selected.
    ''' </summary>
    Private Function AreFoldersNotYetSynced() As Boolean
        If Not Me.IsFolderNotYetSynced(Me.TextBoxMyDocs) Then
            Return False
        End If

        If Not Me.IsFolderNotYetSynced(Me.TextBoxMyMusic) Then
            Return False
        End If

        If Not Me.IsFolderNotYetSynced(Me.TextBoxMyPictures) Then
            Return False
        End If

        If Not Me.IsFolderNotYetSynced(Me.TextBoxMyVideos) Then
            Return False
        End If

        If Not Me.IsFolderNotYetSynced(Me.TextBoxOtherFolder) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' A non-empty virtual path for this Path under the active drive's ID means the folder is
    ''' already mapped. A database error is logged and counted as already synced, so OK refuses to
    ''' save instead of saving unchecked folders.
    ''' </summary>
    Private Function IsFolderNotYetSynced(ByRef FolderPath As FTPathTextBox) As Boolean
        Try
            Dim VPath As String
            If ActiveDrive Is Nothing Then Return True ' no drive: the folder is synced with none
            VPath = Database.FTDbProvider.GetFileFoldersVirtualPath(FolderPath.Path, ActiveDrive.DrivePlug2SyncID)
            If Not String.IsNullOrEmpty(VPath) Then
                FolderPath.Select()
                FolderPath.SelectAll()
                Return False
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Stops at the first box that fails, so boxes after it keep the Path set by an earlier call.
    ''' </summary>
    Private Function ValidateFolders() As Boolean
        If Not Me.ValidateFolder(Me.TextBoxMyDocs) Then
            Return False
        End If

        If Not Me.ValidateFolder(Me.TextBoxMyMusic) Then
            Return False
        End If

        If Not Me.ValidateFolder(Me.TextBoxMyPictures) Then
            Return False
        End If

        If Not Me.ValidateFolder(Me.TextBoxMyVideos) Then
            Return False
        End If

        If Not Me.ValidateFolder(Me.TextBoxOtherFolder) Then
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Default folders are created before LoadSettings so that the paths shown for empty settings
    ''' exist. The inner Try keeps a localization failure from skipping LoadSettings. Handlers are
    ''' attached outside the Try, so the buttons work even if loading failed.
    ''' </summary>
    Private Sub FormCustomFoldersSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.CreateDefaultFolders()   'If does not exist
            Try : Me.LoadTexts() : Catch ex As Exception : End Try ' logged there; settings still load
            Me.LoadSettings()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try

        AddHandler Me.ButtonChooseMyDocs.Click, AddressOf Me.Button_Click
        AddHandler Me.ButtonChooseMyMusic.Click, AddressOf Me.Button_Click
        AddHandler Me.ButtonChooseMyPictures.Click, AddressOf Me.Button_Click
        AddHandler Me.ButtonChooseMyVideos.Click, AddressOf Me.Button_Click
        AddHandler Me.ButtonChooseOther.Click, AddressOf Me.Button_Click

        AddHandler Me.TextBoxMyDocs.TextChanged, AddressOf Me.Text_Changed
        AddHandler Me.TextBoxMyMusic.TextChanged, AddressOf Me.Text_Changed
        AddHandler Me.TextBoxMyPictures.TextChanged, AddressOf Me.Text_Changed
        AddHandler Me.TextBoxMyVideos.TextChanged, AddressOf Me.Text_Changed
        AddHandler Me.TextBoxOtherFolder.TextChanged, AddressOf Me.Text_Changed
    End Sub

    ''' <summary>
    ''' Only slots with an empty stored setting get a folder made, at the path FTCustomFolders
    ''' reports for that slot. Folders from non-empty settings are not created here, even if they
    ''' are missing.
    ''' </summary>
    Private Sub CreateDefaultFolders()
        Dim CustomFolders As FTCustomFolders
        With SettingsFormCustomFolders.Default
            CustomFolders = New FTCustomFolders("", .MyDocsPath, .MyMusicPath, .MyPicsPath, .MyVideosPath, .MyOtherFoldersPath)

            If (.MyDocsPath.Length = 0) Then
                Dim p As String = CustomFolders.MyDocuments
                If (Not System.IO.Directory.Exists(p)) Then
                    System.IO.Directory.CreateDirectory(p)
                End If
            End If

            If (.MyMusicPath.Length = 0) Then
                Dim p As String = CustomFolders.MyMusic
                If (Not System.IO.Directory.Exists(p)) Then
                    System.IO.Directory.CreateDirectory(p)
                End If
            End If

            If (.MyPicsPath.Length = 0) Then
                Dim p As String = CustomFolders.MyPictures
                If (Not System.IO.Directory.Exists(p)) Then
                    System.IO.Directory.CreateDirectory(p)
                End If
            End If

            If (.MyVideosPath.Length = 0) Then
                Dim p As String = CustomFolders.MyVideos
                If (Not System.IO.Directory.Exists(p)) Then
                    System.IO.Directory.CreateDirectory(p)
                End If
            End If

            If (.MyOtherFoldersPath.Length = 0) Then
                Dim p As String = CustomFolders.Other
                If (Not System.IO.Directory.Exists(p)) Then
                    System.IO.Directory.CreateDirectory(p)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' A drive with no ID is given a new GUID string before saving, so later lookups keyed by that
    ''' ID have a value to match.
    ''' </summary>
    Private Sub SaveSettings()
        If Not ActiveDrive Is Nothing Then
            If String.IsNullOrEmpty(ActiveDrive.DrivePlug2SyncID) Then
                ActiveDrive.DrivePlug2SyncID = System.Guid.NewGuid().ToString
            End If
        End If

        ' Stores the resolved Path of each box, not its Text, so special-folder prefixes are saved
        ' as real folders. Save persists the values past this session.
        With SettingsFormCustomFolders.Default
            .MyDocsPath = Me.TextBoxMyDocs.Path
            .MyMusicPath = Me.TextBoxMyMusic.Path
            .MyPicsPath = Me.TextBoxMyPictures.Path
            .MyVideosPath = Me.TextBoxMyVideos.Path
            .MyOtherFoldersPath = Me.TextBoxOtherFolder.Path
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Logs, then throws again so the caller knows localization failed. Load swallows that
    ''' exception.
    ''' </summary>
    Private Sub LoadTexts()
        Try
            Me.Text = GetString(Me.Name, "FormCaption")
            EnumSubControls(Me)
        Catch ex As Exception
            FTLog.Error(ex.Message)
            ' Load catches this and still loads the settings.
            Throw New Exception("Error have been already logged in FormDeletionOptions_FillTexts()")
        End Try
    End Sub

    ''' <summary>
    ''' Each control with non-empty text gets a string looked up by the form name and its own
    ''' control name. The method recurses into every child, including ones with empty text, so
    ''' controls inside containers are translated too.
    ''' </summary>
    Private Sub EnumSubControls(ByRef Parent As Control)
        For Each ctrl As Control In Parent.Controls
            If ctrl.Text.Length > 0 Then
                ctrl.Text = GetString(Me.Name, ctrl.Name)
            End If
            EnumSubControls(ctrl)
        Next
    End Sub

    ''' <summary>
    ''' The five stored settings go through FTCustomFolders, and the boxes show the paths it
    ''' resolves, which may differ from the raw stored values.
    ''' </summary>
    Private Sub LoadSettings()
        Dim CustomFolders As FTCustomFolders
        With SettingsFormCustomFolders.Default
            CustomFolders = New FTCustomFolders("", .MyDocsPath, .MyMusicPath, .MyPicsPath, .MyVideosPath, .MyOtherFoldersPath)
        End With
        Me.TextBoxMyDocs.Path = CustomFolders.MyDocuments
        Me.TextBoxMyMusic.Path = CustomFolders.MyMusic
        Me.TextBoxMyPictures.Path = CustomFolders.MyPictures
        Me.TextBoxMyVideos.Path = CustomFolders.MyVideos
        Me.TextBoxOtherFolder.Path = CustomFolders.Other
    End Sub

    ''' <summary>
    ''' The sender's Name is read late-bound to choose the box. The dialog opens at that box's
    ''' current Path, and its selection is written back only when the user confirms with OK.
    ''' </summary>
    Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim FolderDialog As New FolderBrowserDialog()
        Dim dlgResult As DialogResult
        With FolderDialog
            Select Case sender.Name
                Case "ButtonChooseMyDocs"
                    .SelectedPath = Me.TextBoxMyDocs.Path
                Case "ButtonChooseMyMusic"
                    .SelectedPath = Me.TextBoxMyMusic.Path
                Case "ButtonChooseMyPictures"
                    .SelectedPath = Me.TextBoxMyPictures.Path
                Case "ButtonChooseMyVideos"
                    .SelectedPath = Me.TextBoxMyVideos.Path
                Case "ButtonChooseOther"
                    .SelectedPath = Me.TextBoxOtherFolder.Path
            End Select

            dlgResult = .ShowDialog()
            If (dlgResult = Windows.Forms.DialogResult.OK) Then
                Select Case sender.Name
                    Case "ButtonChooseMyDocs"
                        Me.TextBoxMyDocs.Path = .SelectedPath
                    Case "ButtonChooseMyMusic"
                        Me.TextBoxMyMusic.Path = .SelectedPath
                    Case "ButtonChooseMyPictures"
                        Me.TextBoxMyPictures.Path = .SelectedPath
                    Case "ButtonChooseMyVideos"
                        Me.TextBoxMyVideos.Path = .SelectedPath
                    Case "ButtonChooseOther"
                        Me.TextBoxOtherFolder.Path = .SelectedPath
                End Select
            End If
        End With
        ' The dialog is disposed here on every path through the method, whether the user confirmed
        ' or cancelled.
        FolderDialog.Dispose()
    End Sub

    Private Sub Text_Changed(ByVal sender As Object, ByVal e As EventArgs)
        Select Case sender.Name
            Case "TextBoxMyDocs", _
                 "TextBoxMyMusic", _
                 "TextBoxMyPictures", _
                 "TextBoxMyVideos", _
                 "TextBoxOtherFolder"
        End Select
    End Sub

    ''' <summary>
    ''' Defaults are shown here and their folders made. They are checked, and the sync check
    ''' applied, when OK is pressed.
    ''' </summary>
    Private Sub ButtonSetToDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetToDefault.Click
        ' These values replace the boxes' paths only. Nothing reaches the settings until OK passes
        ' both checks.
        Me.TextBoxMyDocs.Path = FTCustomFolders.DefaultMyDocuments
        Me.TextBoxMyMusic.Path = FTCustomFolders.DefaultMyMusic
        Me.TextBoxMyPictures.Path = FTCustomFolders.DefaultMyPictures
        Me.TextBoxMyVideos.Path = FTCustomFolders.DefaultMyVideos
        Me.TextBoxOtherFolder.Path = FTCustomFolders.DefaultOther
        ' CreateDirectory does nothing for a folder that already exists, so clicking this button
        ' again only creates folders that are missing.
        For Each Box As FTPathTextBox In {TextBoxMyDocs, TextBoxMyMusic, TextBoxMyPictures, TextBoxMyVideos, TextBoxOtherFolder}
            IO.Directory.CreateDirectory(Box.Path)
        Next
    End Sub

    ''' <summary>
    ''' Detaches every handler attached in Load, one RemoveHandler for each AddHandler.
    ''' </summary>
    Private Sub FormCustomFoldersSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        RemoveHandler Me.ButtonChooseMyDocs.Click, AddressOf Me.Button_Click
        RemoveHandler Me.ButtonChooseMyMusic.Click, AddressOf Me.Button_Click
        RemoveHandler Me.ButtonChooseMyPictures.Click, AddressOf Me.Button_Click
        RemoveHandler Me.ButtonChooseMyVideos.Click, AddressOf Me.Button_Click
        RemoveHandler Me.ButtonChooseOther.Click, AddressOf Me.Button_Click

        RemoveHandler Me.TextBoxMyDocs.TextChanged, AddressOf Me.Text_Changed
        RemoveHandler Me.TextBoxMyMusic.TextChanged, AddressOf Me.Text_Changed
        RemoveHandler Me.TextBoxMyPictures.TextChanged, AddressOf Me.Text_Changed
        RemoveHandler Me.TextBoxMyVideos.TextChanged, AddressOf Me.Text_Changed
        RemoveHandler Me.TextBoxOtherFolder.TextChanged, AddressOf Me.Text_Changed
    End Sub

    ''' <summary>
    ''' Help failures are logged and do not close or change the form.
    ''' </summary>
    Private Sub ButtonHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonHelp.Click
        Try
            oLib4Team.ShowContextHelp("overview.htm")
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

End Class
