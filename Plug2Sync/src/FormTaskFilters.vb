' Edits the task filter options held in SettingsTaskFilter.Default. Loading copies the three
' exclusion flags into check boxes, fills the category list through ModuleCategories and localizes
' captions through ModuleGetStrings. OK writes everything back into that same settings object and
' saves it before closing. Helper methods log and then rethrow a generic exception, which the
' event handlers catch and log again.
Imports JaldaRel.Log.FTLog

Public Class FormTaskFilters
#Region "Form Main Functions"
    Private Sub FormTaskFilters_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
100:        FillSettings()
110:        ModuleCategories.FillCategories(ListBoxCategories, SettingsTaskFilter.Default)
120:        FillTexts()
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub
#End Region

#Region "Form Auxiliary Functions"
    ''' <summary>
    ''' Setting CheckBoxWithCategories.Checked raises CheckedChanged only when the value actually
    ''' changes, and that handler keeps ListBoxCategories enabled in step; the category ticks are
    ''' not touched here.
    ''' </summary>
    Private Sub FillSettings()
        Try
100:        With SettingsTaskFilter.Default
110:            CheckBoxSyncPrivate.Checked = .ExcludePrivateItems
120:            CheckBoxDoNotSyncCompleted.Checked = .ExcludeCompleted
130:            CheckBoxWithCategories.Checked = .ExludeCategories
            End With
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormTaskFilters_FillSettings()")
        End Try
    End Sub
    Private Sub FillTexts()
        Try
            Me.Text = ModuleGetStrings.GetString(Me.Name, "Me.Text")
            Me.LabelTaskFilters.Text = ModuleGetStrings.GetString(Me.Name, "LabelTaskFilters.Text")
            Me.CheckBoxSyncPrivate.Text = ModuleGetStrings.GetString(Me.Name, "CheckBoxSyncPrivate.Text")
            Me.CheckBoxDoNotSyncCompleted.Text = ModuleGetStrings.GetString(Me.Name, "CheckBoxDoNotSyncCompleted.Text")
            Me.CheckBoxWithCategories.Text = ModuleGetStrings.GetString(Me.Name, "CheckBoxWithCategories.Text")
            Me.ButtonSetDefaults.Text = ModuleGetStrings.GetString(Me.Name, "ButtonSetDefaults.Text")
            Me.ButtonOK.Text = ModuleGetStrings.GetString(Me.Name, "ButtonOK.Text")
            Me.ButtonCancel.Text = ModuleGetStrings.GetString(Me.Name, "ButtonCancel.Text")
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormTaskFilters_FillTexts()")
        End Try
    End Sub
    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            ' If SaveSettings throws, Close is skipped and the form stays open with the failure
            ' logged.
            SaveSettings()
            Me.Close()
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub
    Private Sub SaveSettings()
        ' Receives each checked list item in turn; ExcludedCategories is cleared and rebuilt only
        ' while category exclusion is on, so switching it off keeps the previously stored list.
        Dim CurrentCategory As String = ""
        Try
            ' A drive that exists but has no ID yet gets a fresh GUID string; a missing
            ' ActiveDrive or an existing ID is left alone.
            If Not ActiveDrive Is Nothing AndAlso String.IsNullOrEmpty(ActiveDrive.DrivePlug2SyncID) Then
                ActiveDrive.DrivePlug2SyncID = System.Guid.NewGuid.ToString
            End If

100:        Dim Settings As SettingsTaskFilter = SettingsTaskFilter.Default
110:        Settings.ExcludePrivateItems = CheckBoxSyncPrivate.Checked
120:        Settings.ExcludeCompleted = CheckBoxDoNotSyncCompleted.Checked
130:        Settings.ExludeCategories = CheckBoxWithCategories.Checked
140:        If Settings.ExludeCategories Then
150:            Settings.ExcludedCategories.Clear()
160:            For Each CurrentCategory In ListBoxCategories.CheckedItems
170:                Settings.ExcludedCategories.Add(CurrentCategory)
                Next
            End If
180:        Settings.Save()
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormTaskFilters_SaveSettings()")
        End Try
    End Sub
#End Region

    Private Sub CheckBoxWithCategories_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxWithCategories.CheckedChanged
        Try
            If (Me.CheckBoxWithCategories.Checked) Then
                ListBoxCategories.Enabled = True
            Else
                ListBoxCategories.Enabled = False
            End If
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the three flags and saves at once, without waiting for OK; ExcludedCategories stays
    ''' as stored, and FillSettings then refreshes the check boxes.
    ''' </summary>
    Private Sub ButtonSetDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetDefaults.Click
        Try
            With SettingsTaskFilter.Default
                .ExcludeCompleted = False
                .ExludeCategories = False
                .ExcludePrivateItems = False
                .Save()
            End With
            FillSettings()
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub
End Class
