''' <summary>
''' Edits the e-mail filter settings (SettingsEmailFilter). Only OK or Set to Default write them;
''' Cancel is the form's CancelButton and closes without saving.
''' </summary>
Public Class FormEmailFilters
    Private Sub FormEmailFilters_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Settings and categories are read before the texts, so a text that fails to load
            ' leaves a designer caption but never a designer value for OK to save.
100:        FillSettings()
110:        ModuleCategories.FillCategories(ListBoxCategories, SettingsEmailFilter.Default)
120:        FillTexts()
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub FillSettings()
        Try
100:        Dim EmailSettings As SettingsEmailFilter = SettingsEmailFilter.Default
110:        CheckBoxSyncPrivate.Checked = EmailSettings.ExcludePrivateItems
120:        CheckBoxSyncOnlyMonths.Checked = EmailSettings.ExcludeOldItems
130:        TextBoxLastMonths.Text = EmailSettings.ExludedItemsMonthCount.ToString
140:        CheckBoxWithCategories.Checked = EmailSettings.ExludeCategories
            EmailSettings = Nothing
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormEmailFilters_FillSettings()")
        End Try
    End Sub

    Private Sub FillTexts()
        Try
            ' Name is the lookup section, so renaming the form changes every text key.
            Text = ModuleGetStrings.GetString(Name, "Me.Text")

            LabelEmailFilters.Text = ModuleGetStrings.GetString(Name, "LabelEmailFilters.Text")
            CheckBoxSyncPrivate.Text = ModuleGetStrings.GetString(Name, "CheckBoxSyncPrivate.Text")
            CheckBoxSyncOnlyMonths.Text = ModuleGetStrings.GetString(Name, "CheckBoxSyncOnlyMonths.Text")
            LabelMonths.Text = ModuleGetStrings.GetString(Name, "LabelMonths.Text")
            CheckBoxWithCategories.Text = ModuleGetStrings.GetString(Name, "CheckBoxWithCategories.Text")

            ButtonSetDefaults.Text = ModuleGetStrings.GetString(Name, "ButtonSetDefaults.Text")
            ButtonOK.Text = ModuleGetStrings.GetString(Name, "ButtonOK.Text")
            ButtonCancel.Text = ModuleGetStrings.GetString(Name, "ButtonCancel.Text")

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormEmailFilters_FillTexts()")
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            SaveSettings()
            ' Reached only when SaveSettings did not throw, so a failed save keeps the dialog open.
            Me.Close()
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub SaveSettings()
        Dim CurrentCategory As String = ""
        Try
            ' A drive with no ID is given one, so the settings go to that drive's folder.
            If ActiveDrive IsNot Nothing AndAlso String.IsNullOrEmpty(ActiveDrive.DrivePlug2SyncID) Then
                ActiveDrive.DrivePlug2SyncID = Guid.NewGuid.ToString
            End If

100:        Dim EmailFilterSettings As SettingsEmailFilter = SettingsEmailFilter.Default
110:        EmailFilterSettings.ExcludePrivateItems = CheckBoxSyncPrivate.Checked
120:        EmailFilterSettings.ExcludeOldItems = CheckBoxSyncOnlyMonths.Checked

            Try
                ' The count is in months (the mail filter takes DateTime.Now.AddMonths(-count)).
                ' Empty or non-numeric text falls back to 2, the setting's default.
                EmailFilterSettings.ExludedItemsMonthCount = CInt(TextBoxLastMonths.Text)
            Catch
                EmailFilterSettings.ExludedItemsMonthCount = 2
            End Try

130:        EmailFilterSettings.ExludeCategories = CheckBoxWithCategories.Checked
            ' The stored list is replaced only while the category filter is on.
140:        If EmailFilterSettings.ExludeCategories Then
150:            EmailFilterSettings.ExcludedCategories.Clear()
160:            For Each CurrentCategory In ListBoxCategories.CheckedItems
170:                EmailFilterSettings.ExcludedCategories.Add(CurrentCategory)
                Next
            End If
180:        EmailFilterSettings.Save()
            EmailFilterSettings = Nothing
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormEmailFilters_SaveSettings()")
        End Try
    End Sub

    Private Sub CheckBoxSyncOnlyMonths_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSyncOnlyMonths.CheckedChanged
        Try
            TextBoxLastMonths.Enabled = CheckBoxSyncOnlyMonths.Checked
            LabelMonths.Enabled = CheckBoxSyncOnlyMonths.Checked
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub CheckBoxWithCategories_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxWithCategories.CheckedChanged
        Try
            ListBoxCategories.Enabled = CheckBoxWithCategories.Checked
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonSetDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetDefaults.Click
        Try
            Dim EmailSettings As SettingsEmailFilter = SettingsEmailFilter.Default
            EmailSettings.ExcludePrivateItems = False
            ' Only the flag is reset here. ExcludedCategories keeps its entries.
            EmailSettings.ExludeCategories = False
            EmailSettings.ExcludeOldItems = False
            EmailSettings.ExludedItemsMonthCount = 2
            EmailSettings.Save()
            EmailSettings = Nothing
            FillSettings()
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub TextBoxLastMonths_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxLastMonths.TextChanged
        Try
            If Not IsNumeric(TextBoxLastMonths.Text) Then
                ' Setting Text raises this event again, so trailing characters are dropped until
                ' the text is numeric; on empty text Substring throws and the box stays empty.
                TextBoxLastMonths.Text = TextBoxLastMonths.Text.Substring(0, TextBoxLastMonths.Text.Length - 1)
            End If
        Catch
        End Try
    End Sub
End Class
