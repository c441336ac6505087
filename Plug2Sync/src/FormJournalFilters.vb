' Windows Forms dialog that edits the journal filter options held in
' SettingsJournalFilter.Default. On load it copies the stored values into the check boxes and text
' box, fills the category list through FillCategories and sets captions through GetString keyed by
' the form name and control. OK writes the controls back into the same settings object and saves
' it, and the defaults button resets and saves four values before reloading the controls. Helpers
' log and rethrow a generic exception, which each event handler catches and logs again.
Imports JaldaRel.Log

Public Class FormJournalFilters

    Private Sub FormJournalFilters_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim pos As Integer = 100
            ' The steps run in order, so if FillSettings throws, categories and texts are not
            ' filled.
            FillSettings()

            pos = 110
            FillCategories(ListBoxCategories, SettingsJournalFilter.Default)

            pos = 120
            FillTexts()

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub FillSettings()
        Dim pos As Integer = 100
        Try
            Dim s As SettingsJournalFilter = SettingsJournalFilter.Default
            pos = 110
            ' Setting Checked raises the CheckedChanged handlers below only when the value
            ' actually changes. A stored value equal to the designer's initial state leaves the
            ' dependent controls as they were designed.
            CheckBoxSyncPrivate.Checked = s.ExcludePrivateItems
            pos = 120
            CheckBoxSyncOnlyWeeks.Checked = s.ExcludeOldItems
            pos = 130
            TextBoxLastWeeks.Text = s.ExludedItemsMonthCount.ToString
            pos = 140
            CheckBoxWithCategories.Checked = s.ExludeCategories
            s = Nothing
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormJournalFilters_FillSettings()")
        End Try
    End Sub

    Private Sub FillTexts()
        Try
            ' Each caption is looked up by the form name plus a "Control.Property" key, so
            ' renaming a control means renaming its key too.
            Me.Text = GetString(Me.Name, "Me.Text")

            LabelJournalFilters.Text = GetString(Me.Name, "LabelJournalFilters.Text")
            CheckBoxSyncPrivate.Text = GetString(Me.Name, "CheckBoxSyncPrivate.Text")
            CheckBoxSyncOnlyWeeks.Text = GetString(Me.Name, "CheckBoxSyncOnlyWeeks.Text")
            LabelWeeks.Text = GetString(Me.Name, "LabelWeeks.Text")
            CheckBoxWithCategories.Text = GetString(Me.Name, "CheckBoxWithCategories.Text")
            ButtonSetDefaults.Text = GetString(Me.Name, "ButtonSetDefaults.Text")
            ButtonOK.Text = GetString(Me.Name, "ButtonOK.Text")
            ButtonCancel.Text = GetString(Me.Name, "ButtonCancel.Text")

        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormJournalFilters_FillTexts()")
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try

            SaveSettings()

            ' Close is only reached when SaveSettings returns, so a failed save leaves the dialog
            ' open.
            Me.Close()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub SaveSettings()
        Dim category As String = ""
        Dim pos As Integer
        Try
            ' An empty DrivePlug2SyncID on the active drive gets a fresh GUID string before the
            ' filter is saved. An existing ID is kept.
            If ActiveDrive IsNot Nothing AndAlso String.IsNullOrEmpty(ActiveDrive.DrivePlug2SyncID) Then
                ActiveDrive.DrivePlug2SyncID = Guid.NewGuid.ToString
            End If

            pos = 100
            Dim s As SettingsJournalFilter = SettingsJournalFilter.Default
            pos = 110
            s.ExcludePrivateItems = CheckBoxSyncPrivate.Checked
            pos = 120
            s.ExcludeOldItems = CheckBoxSyncOnlyWeeks.Checked
            Try
                ' Any text that CLng or CInt cannot convert falls back to 2, for example "abc" or
                ' an empty box. "5" is stored as 5.
                s.ExludedItemsMonthCount = CInt(CLng(TextBoxLastWeeks.Text))
            Catch
                s.ExludedItemsMonthCount = 2
            End Try
            pos = 130
            s.ExludeCategories = CheckBoxWithCategories.Checked
            pos = 140
            ' The stored category list is replaced only while the category option is on. Turning
            ' it off keeps the previous list in the settings.
            If s.ExludeCategories Then
                pos = 150
                s.ExcludedCategories.Clear()
                pos = 160
                ' Each checked item is converted to String through the category variable before it
                ' is added.
                For Each category In ListBoxCategories.CheckedItems
                    pos = 170
                    s.ExcludedCategories.Add(category)
                Next
            End If
            s.Save()

            s = Nothing

        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormJournalFilters_SaveSettings()")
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
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub CheckBoxWithCategories_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxWithCategories.CheckedChanged
        Try
            If CheckBoxWithCategories.Checked Then
                ListBoxCategories.Enabled = True
            Else
                ListBoxCategories.Enabled = False
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonSetDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetDefaults.Click
        Try
            Dim s As SettingsJournalFilter = SettingsJournalFilter.Default
            s.ExcludePrivateItems = False
            s.ExludeCategories = False
            s.ExcludeOldItems = False
            ' ExcludedCategories is left untouched here, and the category list box is not
            ' refilled.
            s.ExludedItemsMonthCount = 2
            s.Save()
            s = Nothing
            ' FillSettings reloads the controls from the reset values, which also updates the
            ' Enabled state through the CheckedChanged handlers.
            FillSettings()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub TextBoxLastWeeks_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxLastWeeks.TextChanged
        Try
            ' Trimming Text raises TextChanged again, so invalid input is cut one character at a
            ' time. For example, "12a" becomes "12". When "a" is cut to an empty string, IsNumeric
            ' fails again and Substring with length -1 throws, which the empty Catch swallows.
            If Not IsNumeric(TextBoxLastWeeks.Text) Then
                TextBoxLastWeeks.Text = TextBoxLastWeeks.Text.Substring(0, TextBoxLastWeeks.Text.Length - 1)
            End If
        Catch
        End Try
    End Sub
End Class
