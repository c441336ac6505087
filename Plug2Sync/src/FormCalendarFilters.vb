''' <summary>
''' Edits the calendar sync filters kept in SettingsCalendarFilter.Default. On load, the stored
''' values are copied into the controls, the category list is filled and the captions are looked up.
''' OK writes the controls back and saves before closing. Set defaults saves fixed values at once
''' and reloads the controls. The change handlers keep dependent inputs enabled only while their box
''' is ticked, and trim the weeks box to numeric text.
''' </summary>
Public Class FormCalendarFilters
    Private Sub FormCalendarFilters_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
100:        FillSettings()
110:        ModuleCategories.FillCategories(ListBoxCategories, SettingsCalendarFilter.Default)
120:        FillTexts()
        Catch ex As Exception
            ' FillSettings and FillTexts log before rethrowing, so one failure logs two lines and
            ' the form still opens; settings come first, so a failing text never leaves a
            ' designer value for OK to save.
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub FillSettings()
        Try
100:        Dim CalendarSettings As SettingsCalendarFilter = SettingsCalendarFilter.Default
110:        CheckBoxSyncPrivate.Checked = CalendarSettings.ExcludePrivateItems
120:        CheckBoxSyncOnlyWeeks.Checked = CalendarSettings.ExcludeOldItems
130:        TextBoxLastWeeks.Text = CalendarSettings.ExludedItemsMonthCount.ToString
140:        CheckBoxWithCategories.Checked = CalendarSettings.ExludeCategories
            CalendarSettings = Nothing
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            ' The new exception carries only this marker text, so the caller's log line holds the
            ' marker instead of repeating the original message.
            Throw New Exception("Error have been already logged in FormCalendarFilters_FillSettings()")
        End Try
    End Sub

    Private Sub FillTexts()
        Try
            ' The captions are read in order; the first lookup that throws skips the rest, so
            ' later captions keep their designer text.
            Text = ModuleGetStrings.GetString(Name, "Me.Text")

            LabelCalendarFilters.Text = ModuleGetStrings.GetString(Name, "LabelCalendarFilters.Text")
            CheckBoxSyncPrivate.Text = ModuleGetStrings.GetString(Name, "CheckBoxSyncPrivate.Text")
            CheckBoxSyncOnlyWeeks.Text = ModuleGetStrings.GetString(Name, "CheckBoxSyncOnlyWeeks.Text")
            LabelWeeks.Text = ModuleGetStrings.GetString(Name, "LabelWeeks.Text")
            CheckBoxWithCategories.Text = ModuleGetStrings.GetString(Name, "CheckBoxWithCategories.Text")

            ButtonSetDefaults.Text = ModuleGetStrings.GetString(Name, "ButtonSetDefaults.Text")
            ButtonOK.Text = ModuleGetStrings.GetString(Name, "ButtonOK.Text")
            ButtonCancel.Text = ModuleGetStrings.GetString(Name, "ButtonCancel.Text")

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormCalendarFilters_FillTexts()")
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            ' If SaveSettings throws, Close is skipped and the form stays open with the user's
            ' input.
            SaveSettings()
            Me.Close()
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub SaveSettings()
        Dim CurrentCategory As String = ""
        ' The drive ID is set outside the Try and before any filter is saved, so it is kept even
        ' if saving the filters then fails.
        If ActiveDrive IsNot Nothing Then
            If String.IsNullOrEmpty(ActiveDrive.DrivePlug2SyncID) Then
                ActiveDrive.DrivePlug2SyncID = Guid.NewGuid.ToString
            End If
        End If
        Try
100:        Dim CalendarFilterSettings As SettingsCalendarFilter = SettingsCalendarFilter.Default
110:        CalendarFilterSettings.ExcludePrivateItems = CheckBoxSyncPrivate.Checked
120:        CalendarFilterSettings.ExcludeOldItems = CheckBoxSyncOnlyWeeks.Checked

            Try
                ' CLng accepts any numeric text and rounds fractions, so "3.6" becomes 4; empty or
                ' non-numeric text throws and falls back to 2.
                CalendarFilterSettings.ExludedItemsMonthCount = CLng(TextBoxLastWeeks.Text)
            Catch
                CalendarFilterSettings.ExludedItemsMonthCount = 2
            End Try

130:        CalendarFilterSettings.ExludeCategories = CheckBoxWithCategories.Checked
140:        If CalendarFilterSettings.ExludeCategories Then
150:            CalendarFilterSettings.ExcludedCategories.Clear()
160:            For Each CurrentCategory In ListBoxCategories.CheckedItems
170:                CalendarFilterSettings.ExcludedCategories.Add(CurrentCategory)
                Next
            End If
180:        CalendarFilterSettings.Save()
            CalendarFilterSettings = Nothing
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormCalendarFilters_SaveSettings()")
        End Try
    End Sub

    Private Sub CheckBoxSyncOnlyWeeks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSyncOnlyWeeks.CheckedChanged
        Try
            If CheckBoxSyncOnlyWeeks.Checked Then
                TextBoxLastWeeks.Enabled = True
                LabelWeeks.Enabled = True
            Else
                TextBoxLastWeeks.Enabled = False
                LabelWeeks.Enabled = False
            End If
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub CheckBoxWithCategories_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxWithCategories.CheckedChanged
        Try
            ' While this box is unticked, SaveSettings leaves the stored excluded categories as
            ' they were.
            If CheckBoxWithCategories.Checked Then
                ListBoxCategories.Enabled = True
            Else
                ListBoxCategories.Enabled = False
            End If
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves at once without waiting for OK, so Cancel does not undo it; the excluded category list
    ''' and the checked items are not touched.
    ''' </summary>
    Private Sub ButtonSetDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetDefaults.Click
        Try
            Dim CalendarSettings As SettingsCalendarFilter = SettingsCalendarFilter.Default
            CalendarSettings.ExcludePrivateItems = False
            CalendarSettings.ExludeCategories = False
            CalendarSettings.ExcludeOldItems = False
            CalendarSettings.ExludedItemsMonthCount = 2
            CalendarSettings.Save()
            CalendarSettings = Nothing
            ' Reloading unticks the boxes, which raises their CheckedChanged handlers and disables
            ' the weeks box and the category list.
            FillSettings()
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub
    Private Sub TextBoxLastWeeks_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxLastWeeks.TextChanged
        Try
            ' Each cut sets Text again and raises this handler once more, until the text is
            ' numeric; "1a2" becomes "1a" and then "1", because the last character is dropped, not
            ' the bad one.
            If Not IsNumeric(TextBoxLastWeeks.Text) Then
                ' On empty text, IsNumeric is False and Substring gets a length of -1 and throws;
                ' the empty Catch swallows this, so the box stays empty until OK saves 2.
                TextBoxLastWeeks.Text = TextBoxLastWeeks.Text.Substring(0, TextBoxLastWeeks.Text.Length - 1)
            End If
        Catch
        End Try
    End Sub
End Class
