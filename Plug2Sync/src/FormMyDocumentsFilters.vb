Imports JaldaRel.FileSyncCommon.FTFileSyncFolders
Imports JaldaRel.Log

Public Class FormMyDocumentsFilters

#Region "Public Properties"
    ''' <summary>
    ''' Load reads DataType, so it must be set before the form is shown.
    ''' </summary>
    Private dataTypeValue As FTSpecialFolders
    Public Property DataType() As FTSpecialFolders
        Get
            Return dataTypeValue
        End Get
        Set(ByVal value As FTSpecialFolders)
            dataTypeValue = value
        End Set
    End Property
#End Region

#Region "Set Title"
    Private Sub SetCaption()
        ' Any other type keeps the generic caption set by LoadTexts.
        Select Case DataType
            Case FTSpecialFolders.MyDocuments
                Me.Text = GetString(Me.Name, "FormCaption2")
            Case FTSpecialFolders.MyMusic
                Me.Text = GetString(Me.Name, "FormCaption3")
            Case FTSpecialFolders.MyPictures
                Me.Text = GetString(Me.Name, "FormCaption4")
            Case FTSpecialFolders.MyVideos
                Me.Text = GetString(Me.Name, "FormCaption5")
            Case FTSpecialFolders.Other
                Me.Text = GetString(Me.Name, "FormCaption6")
            Case Else
        End Select
    End Sub
#End Region

#Region "- - - - -   L A N G U A G E   L O A D I N G   - - - - - "
    Private Sub LoadTexts()
        Try
            Me.Text = GetString(Me.Name, "FormCaption")
            'Enumerate all controls in the form and change texts in caption; children in sub-children
            EnumSubControls(Me)
        Catch ex As System.Exception
            FTLog.Error(ex.Message)
            ' Load catches this and still loads the settings and the caption.
            Throw New Exception("Error have been already logged in FormDeletionOptions_FillTexts()")
        End Try
    End Sub

    Private Sub EnumSubControls(ByRef Parent As Control)
        Dim ControlWork As Control
        For Each ControlWork In Parent.Controls
            ' Only controls that already have text are localized, looked up by control name.
            ' TextBoxFileSize starts empty, so it is skipped only while LoadTexts runs before
            ' LoadSettings fills it.
            If ControlWork.Text.Length > 0 Then
                ControlWork.Text = GetString(Me.Name, ControlWork.Name)
            End If
            EnumSubControls(ControlWork)
        Next
    End Sub

    ''' <summary>
    ''' Parallel to ComboBoxSyncThePast.Items: item i covers PeriodsDays(i) days.
    ''' </summary>
    Private PeriodsDays As Integer()

    Private Sub LoadPeriods()
        Dim PeriodsDataString As String
        Dim PeriodsDataStringArray As String()
        Dim PeriodsDaysList As ArrayList
        Dim index As Integer
        Try
            ' The "Periods" string holds label;days pairs, e.g. "1 day;1;3 days;3" gives items "1
            ' day","3 days" and PeriodsDays {1,3}.
            PeriodsDataString = GetString(Me.Name, "Periods")
            PeriodsDataStringArray = PeriodsDataString.Split(";"c)
            ComboBoxSyncThePast.Items.Clear()
            ' An empty array, never Nothing, so Array.IndexOf in PeriodIndexFromDays works even
            ' when parsing fails.
            Array.Resize(PeriodsDays, 0)
            ' With an odd field count the combo stays empty and PeriodsDays stays empty, so every
            ' later period lookup fails.
            If PeriodsDataStringArray.GetLength(0) Mod 2 = 0 Then
                PeriodsDaysList = New ArrayList
                For index = PeriodsDataStringArray.GetLowerBound(0) To PeriodsDataStringArray.GetUpperBound(0) Step 2
                    Me.ComboBoxSyncThePast.Items.Add(PeriodsDataStringArray(index))
                    ' A non-numeric days field throws here. The error is logged, and PeriodsDays
                    ' stays empty while the combo keeps the labels added so far.
                    PeriodsDaysList.Add(Integer.Parse(PeriodsDataStringArray(index + 1)))
                Next
                Me.PeriodsDays = DirectCast(PeriodsDaysList.ToArray(GetType(Integer)), Integer())
            End If
        Catch ex As System.Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

#End Region

#Region "- - - - -   S E T T I N G S   - - - - - "
    Private Function PeriodIndexFromDays(ByVal Days As Integer) As Integer
        Dim index As Integer
        ' A stored period must equal one of the parsed day counts exactly. Otherwise this throws,
        ' and LoadSettings stops before the remaining controls are filled.
        index = Array.IndexOf(PeriodsDays, Days)
        If index = -1 Then
            Throw New ArgumentException("'Days' paramater is not valid.")
        End If
        Return index
    End Function
    Private Function PeriodDaysFromIndex(ByVal Index As Integer) As Integer
        ' A SelectedIndex of -1 throws here, and SaveSettings then logs it without calling Save.
        Return PeriodsDays(Index)
    End Function

    Private Sub LoadSettings()
        Try
            LoadPeriods()
            'set enabled checkboxes according to data type
            If Me.DataType = FTSpecialFolders.MyDocuments Or Me.DataType = FTSpecialFolders.Other Then
                Me.CheckBoxSkipMediaFiles.Enabled = True
            Else
                Me.CheckBoxSkipMediaFiles.Enabled = False
                Me.CheckBoxSkipMediaFiles.Checked = False
            End If
            ' The Select below reassigns Checked from the stored values. This block fixes which
            ' boxes the user may change.
            If Me.DataType = FTSpecialFolders.Other Then
                Me.CheckBoxIgnoreSystem.Checked = SettingsFileFilters.Default.OtherIgnoreSystem
                Me.CheckBoxIgnoreSystem.Enabled = True
            Else
                Me.CheckBoxIgnoreSystem.Checked = True
                Me.CheckBoxIgnoreSystem.Enabled = False
            End If
            Dim sf = SettingsFileFilters.Default
            Select Case Me.DataType
                Case FTSpecialFolders.MyDocuments
                    Me.CheckBoxSkipMediaFiles.Checked = sf.MyDocsSkipMediaFiles
                    Me.ComboBoxSyncThePast.SelectedIndex = Me.PeriodIndexFromDays(sf.MyDocsSyncPeriod)
                    Me.CheckBoxFileSize.Checked = sf.MyDocsSkipLargeFiles
                    Me.TextBoxFileSize.Text = sf.MyDocsSkipFilesSize
                    ' Units are stored as the list index: 0 = KB, 1 = MB, 2 = GB. Reordering the
                    ' designer items changes the meaning of saved settings.
                    Me.ComboBoxFileSize.SelectedIndex = sf.MyDocsSkipFileSizeUnits
                    Me.CheckBoxIgnoreSystem.Checked = sf.MyDocsIgnoreSystem
                Case FTSpecialFolders.MyMusic
                    Me.CheckBoxSkipMediaFiles.Checked = sf.MyMusSkipMediaFiles
                    Me.ComboBoxSyncThePast.SelectedIndex = Me.PeriodIndexFromDays(sf.MyMusSyncPeriod)
                    Me.CheckBoxFileSize.Checked = sf.MyMusSkipLargeFiles
                    Me.TextBoxFileSize.Text = sf.MyMusSkipFilesSize
                    Me.ComboBoxFileSize.SelectedIndex = sf.MyMusSkipFileSizeUnits
                    Me.CheckBoxIgnoreSystem.Checked = sf.MyMusIgnoreSystem
                Case FTSpecialFolders.MyPictures
                    Me.CheckBoxSkipMediaFiles.Checked = sf.MyPicsSkipMediaFiles
                    Me.ComboBoxSyncThePast.SelectedIndex = Me.PeriodIndexFromDays(sf.MyPicsSyncPeriod)
                    Me.CheckBoxFileSize.Checked = sf.MyPicsSkipLargeFiles
                    Me.TextBoxFileSize.Text = sf.MyPicsSkipFilesSize
                    Me.ComboBoxFileSize.SelectedIndex = sf.MyPicsSkipFileSizeUnits
                    Me.CheckBoxIgnoreSystem.Checked = sf.MyPicsIgnoreSystem
                Case FTSpecialFolders.MyVideos
                    Me.CheckBoxSkipMediaFiles.Checked = sf.MyVidsSkipMediaFiles
                    Me.ComboBoxSyncThePast.SelectedIndex = Me.PeriodIndexFromDays(sf.MyVidsSyncPeriod)
                    Me.CheckBoxFileSize.Checked = sf.MyVidsSkipLargeFiles
                    Me.TextBoxFileSize.Text = sf.MyVidsSkipFilesSize
                    Me.ComboBoxFileSize.SelectedIndex = sf.MyVidsSkipFileSizeUnits
                    Me.CheckBoxIgnoreSystem.Checked = sf.MyVidsIgnoreSystem
                Case FTSpecialFolders.Other
                    Me.CheckBoxSkipMediaFiles.Checked = sf.OtherSkipMediaFiles
                    Me.ComboBoxSyncThePast.SelectedIndex = Me.PeriodIndexFromDays(sf.OtherSyncPeriod)
                    Me.CheckBoxFileSize.Checked = sf.OtherSkipLargeFiles
                    Me.TextBoxFileSize.Text = sf.OtherSkipFilesSize
                    Me.ComboBoxFileSize.SelectedIndex = sf.OtherSkipFileSizeUnits
                    Me.CheckBoxIgnoreSystem.Checked = sf.OtherIgnoreSystem
            End Select
            sf = Nothing

            ' Set directly because CheckedChanged does not fire when the loaded value equals the
            ' current one.
            Me.TextBoxFileSize.Enabled = Me.CheckBoxFileSize.Checked
            Me.ComboBoxFileSize.Enabled = Me.CheckBoxFileSize.Checked

        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in LoadSettings()")
        End Try
    End Sub

    Private Sub SaveSettings()
        Try
            ' A drive without an ID gets a new GUID before its filters are saved.
            If ActiveDrive IsNot Nothing AndAlso String.IsNullOrEmpty(ActiveDrive.DrivePlug2SyncID) Then
                ActiveDrive.DrivePlug2SyncID = Guid.NewGuid.ToString()
            End If
            Dim sf = SettingsFileFilters.Default
            Select Case Me.DataType
                Case FTSpecialFolders.MyDocuments
                    sf.MyDocsSkipMediaFiles = Me.CheckBoxSkipMediaFiles.Checked
                    sf.MyDocsSyncPeriod = Me.PeriodDaysFromIndex(Me.ComboBoxSyncThePast.SelectedIndex)
                    sf.MyDocsSkipLargeFiles = Me.CheckBoxFileSize.Checked
                    sf.MyDocsSkipFilesSize = Me.TextBoxFileSize.Text
                    sf.MyDocsSkipFileSizeUnits = Me.ComboBoxFileSize.SelectedIndex
                    sf.MyDocsIgnoreSystem = Me.CheckBoxIgnoreSystem.Checked
                Case FTSpecialFolders.MyMusic
                    sf.MyMusSkipMediaFiles = Me.CheckBoxSkipMediaFiles.Checked
                    sf.MyMusSyncPeriod = Me.PeriodDaysFromIndex(Me.ComboBoxSyncThePast.SelectedIndex)
                    sf.MyMusSkipLargeFiles = Me.CheckBoxFileSize.Checked
                    sf.MyMusSkipFilesSize = Me.TextBoxFileSize.Text
                    sf.MyMusSkipFileSizeUnits = Me.ComboBoxFileSize.SelectedIndex
                    sf.MyMusIgnoreSystem = Me.CheckBoxIgnoreSystem.Checked
                Case FTSpecialFolders.MyPictures
                    sf.MyPicsSkipMediaFiles = Me.CheckBoxSkipMediaFiles.Checked
                    sf.MyPicsSyncPeriod = Me.PeriodDaysFromIndex(Me.ComboBoxSyncThePast.SelectedIndex)
                    sf.MyPicsSkipLargeFiles = Me.CheckBoxFileSize.Checked
                    sf.MyPicsSkipFilesSize = Me.TextBoxFileSize.Text
                    sf.MyPicsSkipFileSizeUnits = Me.ComboBoxFileSize.SelectedIndex
                    sf.MyPicsIgnoreSystem = Me.CheckBoxIgnoreSystem.Checked
                Case FTSpecialFolders.MyVideos
                    sf.MyVidsSkipMediaFiles = Me.CheckBoxSkipMediaFiles.Checked
                    sf.MyVidsSyncPeriod = Me.PeriodDaysFromIndex(Me.ComboBoxSyncThePast.SelectedIndex)
                    sf.MyVidsSkipLargeFiles = Me.CheckBoxFileSize.Checked
                    sf.MyVidsSkipFilesSize = Me.TextBoxFileSize.Text
                    sf.MyVidsSkipFileSizeUnits = Me.ComboBoxFileSize.SelectedIndex
                    sf.MyVidsIgnoreSystem = Me.CheckBoxIgnoreSystem.Checked
                Case FTSpecialFolders.Other
                    sf.OtherSkipMediaFiles = Me.CheckBoxSkipMediaFiles.Checked
                    sf.OtherSyncPeriod = Me.PeriodDaysFromIndex(Me.ComboBoxSyncThePast.SelectedIndex)
                    sf.OtherSkipLargeFiles = Me.CheckBoxFileSize.Checked
                    sf.OtherSkipFilesSize = Me.TextBoxFileSize.Text
                    sf.OtherSkipFileSizeUnits = Me.ComboBoxFileSize.SelectedIndex
                    sf.OtherIgnoreSystem = Me.CheckBoxIgnoreSystem.Checked
            End Select
            sf.Save()
            sf = Nothing
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in SaveSettings()")
        End Try
    End Sub

#Region " B U T T O N S "
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            ' SaveSettings logs and rethrows its own errors, so the form stays open when saving
            ' failed.
            SaveSettings()
            Me.Close()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub FormMyDocumentsFilters_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Order matters. LoadTexts sets the generic caption that SetCaption then replaces per
            ' folder type, and it must run before LoadSettings puts text into the size box. A text
            ' that fails is only logged, so the settings still load.
            Try : LoadTexts() : Catch ex As Exception : End Try
            LoadSettings()
            SetCaption()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonSetToDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetToDefault.Click
        ' Index 0 is the first period listed in the "Periods" string.
        Me.ComboBoxSyncThePast.SelectedIndex = 0
        ' The defaults are: the first period, skip media on only for My Documents and Other, size
        ' limit off, ignore system on, limit 200 MB.
        If Me.DataType = FTSpecialFolders.MyMusic Or Me.DataType = FTSpecialFolders.MyPictures Or Me.DataType = FTSpecialFolders.MyVideos Then
            Me.CheckBoxSkipMediaFiles.Checked = False 'default
        Else
            Me.CheckBoxSkipMediaFiles.Checked = True
        End If
        Me.CheckBoxFileSize.Checked = False
        Me.CheckBoxIgnoreSystem.Checked = True
        ' Index 1 is "MB", so together with the next line the limit is 200 MB.
        Me.ComboBoxFileSize.SelectedIndex = 1
        Me.TextBoxFileSize.Text = 200
    End Sub

    Private Sub CheckBoxFileSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxFileSize.CheckedChanged
        Me.TextBoxFileSize.Enabled = Me.CheckBoxFileSize.Checked
        Me.ComboBoxFileSize.Enabled = Me.CheckBoxFileSize.Checked
    End Sub

    Private Sub ButtonClearFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClearFilters.Click
        'set enabled checkboxes according to data type
        Me.ComboBoxSyncThePast.SelectedIndex = 0
        ' Only enabled boxes are cleared, so forced values stay, e.g. ignore system stays checked
        ' for every type except Other. The size value and units are left unchanged.
        If Me.CheckBoxSkipMediaFiles.Enabled = True Then Me.CheckBoxSkipMediaFiles.Checked = False
        If Me.CheckBoxIgnoreSystem.Enabled = True Then Me.CheckBoxIgnoreSystem.Checked = False
        If Me.CheckBoxFileSize.Enabled = True Then Me.CheckBoxFileSize.Checked = False
    End Sub

    Private Sub TextBoxFileSize_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxFileSize.KeyPress
        Dim check As Boolean
        Dim backspaceDel As Boolean

        check = Char.IsDigit(e.KeyChar)
        backspaceDel = Char.IsControl(e.KeyChar)
        ' Keys other than digits and control characters such as Backspace are discarded.
        If (Not check And Not backspaceDel) Then e.Handled = True
    End Sub

    Private Sub TextBoxFileSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxFileSize.TextChanged
        ' Clearing the box yields "1", so the size is never empty. The reassignment raises
        ' TextChanged again, but the text then has length 1, so it does not loop.
        If Me.TextBoxFileSize.Text.Length = 0 Then
            Me.TextBoxFileSize.Text = "1"
        End If
    End Sub

    Private Sub ButtonHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonHelp.Click
        Try
            oLib4Team.ShowContextHelp("overview.htm")
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub
#End Region

#End Region

End Class
