' Lets the user edit the contact filters stored in SettingsContactFilter.Default. These are two
' flags: exclude private items, and exclude contacts in the categories checked in the list. On
' load, the stored flags are copied into the checkboxes, the category list is filled, and the
' captions are set through GetString. OK writes the form back and saves before closing, while Set
' defaults clears both flags, saves, and reloads the checkboxes. The helper methods log an error
' and rethrow a generic exception, so the calling handler logs a second time and swallows it.
Imports JaldaRel.Database
Imports JaldaRel.Log
Imports JaldaRel.Utils.DriveMonitor

Public Class FormContactFilters

    ''' <summary>
    ''' All three steps share one Try, so a failure in FillSettings also leaves the categories and
    ''' captions unfilled.
    ''' </summary>
    Private Sub FormContactFilters_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
100:        FillSettings()
110:        FillCategories(ListBoxCategories, SettingsContactFilter.Default)
120:        FillTexts()

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub FillSettings()
        Try
100:        Dim s As SettingsContactFilter = SettingsContactFilter.Default
110:        CheckBoxSyncPrivate.Checked = s.ExcludePrivateItems
120:        CheckBoxWithCategories.Checked = s.ExludeCategories

            s = Nothing
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormContactFilters_FillSettings()")
        End Try
    End Sub

    Private Sub FillTexts()
        Try
            ' Each caption is looked up by the form's Name plus a key naming the control and its
            ' property.
            Me.Text = GetString(Me.Name, "Me.Text")
            LabelContactFilters.Text = GetString(Me.Name, "LabelContactFilters.Text")
            CheckBoxSyncPrivate.Text = GetString(Me.Name, "CheckBoxSyncPrivate.Text")
            CheckBoxWithCategories.Text = GetString(Me.Name, "CheckBoxWithCategories.Text")
            ButtonSetDefaults.Text = GetString(Me.Name, "ButtonSetDefaults.Text")
            ButtonOK.Text = GetString(Me.Name, "ButtonOK.Text")
            ButtonCancel.Text = GetString(Me.Name, "ButtonCancel.Text")

        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormContactFiltersFillTexts()")
        End Try
    End Sub


    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            ' If saving throws, Close is skipped, so the form stays open with the user's choices
            ' intact.
            SaveSettings()
            Me.Close()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub SaveSettings()
        ' The stored category list is cleared and refilled from the checked items only when the
        ' category checkbox is on; otherwise the previous list is saved unchanged.
        Dim category As String = ""
        ' A new GUID is assigned only when there is an active drive whose ID is null or empty, so
        ' an existing ID is never replaced.
        Try
            'Set the current DriveID if it is missing
            If ActiveDrive IsNot Nothing AndAlso String.IsNullOrEmpty(ActiveDrive.DrivePlug2SyncID) Then ActiveDrive.DrivePlug2SyncID = System.Guid.NewGuid.ToString
            'Save
100:        Dim s As SettingsContactFilter = SettingsContactFilter.Default
110:        s.ExcludePrivateItems = CheckBoxSyncPrivate.Checked
120:        s.ExludeCategories = CheckBoxWithCategories.Checked
130:        If s.ExludeCategories Then
140:            s.ExcludedCategories.Clear()
150:            For Each category In ListBoxCategories.CheckedItems
160:                s.ExcludedCategories.Add(category)
                Next
            End If
170:        s.Save()

            s = Nothing
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormContactFilters_SaveSettings()")
        End Try
    End Sub


    Private Sub CheckBoxWithCategories_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxWithCategories.CheckedChanged
        Try
            ' The category list is usable only while exclusion by category is checked.
            If CheckBoxWithCategories.Checked Then
                ListBoxCategories.Enabled = True
            Else
                ListBoxCategories.Enabled = False
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonSetDefaults_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSetDefaults.Click
        Try

            ' Only the two flags are reset and saved at once, without waiting for OK. The stored
            ' category list and the list box checks stay as they were.
            Dim s As SettingsContactFilter = SettingsContactFilter.Default
            s.ExcludePrivateItems = False
            s.ExludeCategories = False
            s.Save()
            s = Nothing
            FillSettings()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub
End Class
