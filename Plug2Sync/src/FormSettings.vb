' Loads the synchronization schedule, startup and tray options into the settings dialog, and
' writes them back when Apply or OK is pressed. The load path runs FillTexts, then FillSettings,
' which reads SettingsFormSettings.Default. The save path, SaveSettings, writes to the same store,
' calls Save, and then notifies FTMainForm. Checking a schedule radio button raises a handler that
' clears its siblings, switches which controls are visible and sets NumericUpDown1.Maximum.
' FillSettings relies on those handlers running before it assigns dependent values. Nearly every
' change handler re-enables Apply, and the Shown handler disables it again once loading is
' finished. The autorun choice is kept in the current user's registry Run key rather than in the
' shared settings.
Imports JaldaRel.Log
Imports JaldaRel.FileSyncCommon

Public Class FormSettings
    ''' <summary>
    ''' Set by SaveSettings and never cleared in this class. ButtonCancel_Click reads it, so a
    ''' session in which Apply or OK ran ends with DialogResult.OK even when Cancel is pressed.
    ''' </summary>
    Private ApplyPressed As Boolean = False

    ''' <summary>
    ''' Repaints this dialog and the main form while the dialog closes. Any exception is swallowed
    ''' without logging, so a failed repaint cannot interrupt the close.
    ''' </summary>
    Private Sub FormSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Me.Refresh()
            FTMainForm.Refresh()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub FormSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' FillTexts and FillSettings log and rethrow. A failing text is only logged, so the
            ' settings still load; a failure in FillSettings stops the later steps here, but the
            ' form still opens.
            Try : FillTexts() : Catch ex As Exception : End Try
            ' Defaults the interval to 30 minutes: index 3, which SaveSettings maps to 30 * 60 =
            ' 1800 seconds. It is set before FillSettings, so it survives only when the stored
            ' mode is not hourly.
            ComboBoxTab1Every.SelectedIndex = 3
            FillSettings()
            ' Sizes Label13 from the width LabelTab3Start has after FillTexts set its text. For
            ' example, a 120-pixel label gives Label13 a width of 373 at left 135, which keeps its
            ' right edge at 508. These two lines are skipped when FillSettings throws.
            Label13.Width = 493 - LabelTab3Start.Width
            Label13.Left = LabelTab3Start.Width + 15
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Copies the stored schedule into the controls. Each radio assignment fires its CheckedChanged
    ''' handler, which hides, shows and bounds the dependent controls. That is why every branch
    ''' checks its radio button first and assigns the numeric and time values afterwards.
    ''' </summary>
    Private Sub FillSettings()

        Try

            ' This holds the shared settings that SaveSettings writes.
            With SettingsFormSettings.Default

                'in case update manually is CHECKED - all other options has to be off
                If .UpdateManually = True Then
                    RadioButtonManually.Checked = True

                    'in case INSTANTLY is checked
                ElseIf .UpdateInstantly = True Then
                    RadioButtonInstantly.Checked = True

                    'in case update automatically is TRUE
                Else
                    RadioButtonAutomatically.Checked = True

                    'depending on update time - fill controls with values
                    RadioButtonHourly.Checked = .UpdateHourly
                    RadioButtonDaily.Checked = .UpdateDaily
                    RadioButtonWeekly.Checked = .UdateWeekly
                    RadioButtonMonthly.Checked = .UpdateMonthly

                    'if hourly updating is checked
                    If RadioButtonHourly.Checked = True Then
                        ' SelectedIndex must be -1 or a valid item index, otherwise the setter
                        ' throws and the outer Catch ends FillSettings.
                        ComboBoxTab1Every.SelectedIndex = .SelectedTimeIndex


                    ElseIf RadioButtonDaily.Checked = True Then
                        ' By this point RadioButtonDaily's handler has set Maximum to 99. A stored
                        ' EveryLeft outside the control's Minimum..Maximum range makes this
                        ' assignment throw. That skips the rest of FillSettings, including the
                        ' autorun and tray icon boxes.
                        NumericUpDown1.Value = .EveryLeft
                        CheckBoxTime1.Checked = .Time1Bool
                        CheckBoxTime2.Checked = .Time2Bool
                        CheckBoxTime3.Checked = .Time3Bool

                        ' SaveSettings stores these times in UTC, so they are converted back to
                        ' local time for display. For example, 06:00 stored in UTC shows as 08:00
                        ' on a machine two hours ahead.
                        DateTimePickerTime1.Value = .Time1.ToLocalTime
                        DateTimePickerTime2.Value = .Time2.ToLocalTime
                        DateTimePickerTime3.Value = .Time3.ToLocalTime

                    ElseIf RadioButtonWeekly.Checked = True Then
                        ' Weekly reads the same interval and three time slots as daily, but
                        ' Maximum is now 9, so stored values above 9 throw here.
                        NumericUpDown1.Value = .EveryLeft
                        CheckBoxTime1.Checked = .Time1Bool
                        CheckBoxTime2.Checked = .Time2Bool
                        CheckBoxTime3.Checked = .Time3Bool

                        DateTimePickerTime1.Value = .Time1.ToLocalTime
                        DateTimePickerTime2.Value = .Time2.ToLocalTime
                        DateTimePickerTime3.Value = .Time3.ToLocalTime

                        ' Each assignment fires the matching day handler. That handler re-checks a
                        ' box being cleared whenever the other six are off at that moment, so the
                        ' boxes are applied Sunday to Saturday in this order.
                        CheckBoxSun.Checked = .Sun
                        CheckBoxMon.Checked = .Mon
                        CheckBoxTue.Checked = .Tue
                        CheckBoxWed.Checked = .Wed
                        CheckBoxThu.Checked = .Thu
                        CheckBoxFri.Checked = .Fri
                        CheckBoxSat.Checked = .Sat

                    ElseIf RadioButtonMonthly.Checked = True Then
                        ' Maximum is 31 here, set by RadioButtonMonthly's handler.
                        NumericUpDown1.Value = .EveryLeft
                        DateTimeAtTimeMonth.Value = .TimeMonth.ToLocalTime
                    End If

                End If

                'auto run
                CheckBoxStartUp.Checked = IsAutoRun()
                ' The icon flag comes from FTMainSettings, a separate store from
                ' SettingsFormSettings.
                CheckBoxIcon.Checked = FTMainSettings.Default.IconVisible


                'drives options
                Try

                    If ActiveDrive IsNot Nothing Then
                        ' Appends the active drive's volume name and selects the first entry. Any
                        ' exception from GetVolumeName or the string lookup is swallowed by the
                        ' Catch below, and the rest of FillSettings continues.
                        ComboBoxDrives.Items.Add(ActiveDrive.GetVolumeName(ModuleGetStrings.GetString("FTMainForm", "DriveExtension")))
                        ComboBoxDrives.SelectedIndex = 0
                    End If
                Catch
                    'in case that there is no active drive - we will just skip it
                End Try

                'end of the FillSettings procedure
            End With
        Catch ex As Exception
            FTLog.Error(ex.Message)
            ' The rethrown exception carries only this fixed text; the original message is already
            ' in the log.
            Throw New System.Exception("Error have been already logged in FormSettings_FillOptions()")
        End Try

    End Sub
    ''' <summary>
    ''' Runs in a fixed order: flag, autorun registry entry, shared settings, Save, then main form
    ''' updates. Only the fields of the chosen schedule kind are written, so the others keep their
    ''' earlier stored values. Errors are logged and rethrown so the calling button can tell the
    ''' save failed.
    ''' </summary>
    Private Sub SaveSettings()
        Try
            ' Set before any step that can fail, so Cancel reports OK even when a later step of
            ' this save throws.
            ApplyPressed = True
            'first we save local settings
            SetAutoRun()

            'then we save the shared settings
            With SettingsFormSettings.Default
                ' Both flags come straight from the radios. FillSettings tests UpdateManually
                ' first, so if both were ever True, manual would win on the next load.
                .UpdateManually = RadioButtonManually.Checked
                .UpdateInstantly = RadioButtonInstantly.Checked

                'in case we set auto update to true
                If RadioButtonManually.Checked = False And RadioButtonInstantly.Checked = False Then
                    .UpdateHourly = RadioButtonHourly.Checked
                    .UpdateDaily = RadioButtonDaily.Checked
                    .UdateWeekly = RadioButtonWeekly.Checked
                    .UpdateMonthly = RadioButtonMonthly.Checked

                    'in case we select HOURLY option group
                    If RadioButtonHourly.Checked = True Then
                        ' Both the index and the derived seconds are stored: FillSettings restores
                        ' the combo from SelectedTimeIndex, while EverySeconds holds the interval
                        ' itself.
                        .SelectedTimeIndex = ComboBoxTab1Every.SelectedIndex

                        ' The cases follow the same order as the items FillTexts writes. For
                        ' example, index 5 is the "2 Hours" entry and gives 2 * 60 * 60 = 7200
                        ' seconds. Index -1 or anything above 11 matches no case and leaves the
                        ' previous EverySeconds in place.
                        Select Case ComboBoxTab1Every.SelectedIndex
                            Case 0
                                .EverySeconds = 5 * 60
                            Case 1
                                .EverySeconds = 10 * 60
                            Case 2
                                .EverySeconds = 15 * 60
                            Case 3
                                .EverySeconds = 30 * 60
                            Case 4
                                .EverySeconds = 60 * 60
                            Case 5
                                .EverySeconds = 2 * 60 * 60
                            Case 6
                                .EverySeconds = 3 * 60 * 60
                            Case 7
                                .EverySeconds = 4 * 60 * 60
                            Case 8
                                .EverySeconds = 6 * 60 * 60
                            Case 9
                                .EverySeconds = 8 * 60 * 60
                            Case 10
                                .EverySeconds = 10 * 60 * 60
                            Case 11
                                .EverySeconds = 12 * 60 * 60
                        End Select


                        'in case that daily option is checked
                    ElseIf RadioButtonDaily.Checked = True Then
                        ' NumericUpDown1.Value is a Decimal; Convert.ToInt64 rounds it to a whole
                        ' number, halves to even, before storing.
                        .EveryLeft = Convert.ToInt64(NumericUpDown1.Value)
                        .Time1Bool = CheckBoxTime1.Checked
                        .Time2Bool = CheckBoxTime2.Checked
                        .Time3Bool = CheckBoxTime3.Checked

                        ' Converted to UTC here and back to local time in FillSettings, so the
                        ' stored times do not depend on the machine's time zone.
                        .Time1 = DateTimePickerTime1.Value.ToUniversalTime
                        .Time2 = DateTimePickerTime2.Value.ToUniversalTime
                        .Time3 = DateTimePickerTime3.Value.ToUniversalTime

                        'in case that weekly options is checked
                    ElseIf RadioButtonWeekly.Checked = True Then
                        ' Same fields as daily, plus the seven day flags; the value is bounded by
                        ' the weekly Maximum of 9.
                        .EveryLeft = Convert.ToInt64(NumericUpDown1.Value)
                        .Time1Bool = CheckBoxTime1.Checked
                        .Time2Bool = CheckBoxTime2.Checked
                        .Time3Bool = CheckBoxTime3.Checked

                        .Time1 = DateTimePickerTime1.Value.ToUniversalTime
                        .Time2 = DateTimePickerTime2.Value.ToUniversalTime
                        .Time3 = DateTimePickerTime3.Value.ToUniversalTime

                        .Sun = CheckBoxSun.Checked
                        .Mon = CheckBoxMon.Checked
                        .Tue = CheckBoxTue.Checked
                        .Wed = CheckBoxWed.Checked
                        .Thu = CheckBoxThu.Checked
                        .Fri = CheckBoxFri.Checked
                        .Sat = CheckBoxSat.Checked

                        'in case that monthly option is cheked
                    ElseIf RadioButtonMonthly.Checked = True Then
                        .EveryLeft = Convert.ToInt64(NumericUpDown1.Value)
                        ' Monthly stores only the interval and one time of day, also in UTC.
                        .TimeMonth = DateTimeAtTimeMonth.Value.ToUniversalTime
                    End If

                End If

                ' Persists the store; anything assigned above is kept only once this call returns.
                .Save()
            End With

            'register changes
            FTMainForm.SetTrayIconVisibility(CheckBoxIcon.Checked)
            FTMainForm.SetTimer()
            FTMainForm.CheckImmediateMode()
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New System.Exception("Error have been already logged in FormSettings_ApplyOptions()")
        End Try

    End Sub

#Region "CONTROLS PROCEDURES"
    'function that will strip the date part and the milliseconds
    Private Function UniversalTime(ByVal SetDateTime As Date) As Date
        ' For example, a value of 14:05:09.750 on any day gives 14:05:09 on TimeSerial's base
        ' date.
        UniversalTime = TimeSerial(SetDateTime.Hour, SetDateTime.Minute, SetDateTime.Second)
    End Function

    'in case that Hourly radio button is checked
    Private Sub RadioButtonHourly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonHourly.CheckedChanged
        ' CheckedChanged fires both for the button being checked and for the one being cleared.
        ' Only the checked case changes the layout, but Finally enables Apply in either case.
        ' Hourly leaves NumericUpDown1.Maximum unchanged because that control is hidden.
        Try
            If RadioButtonHourly.Checked = True Then
                RadioButtonDaily.Checked = False
                RadioButtonMonthly.Checked = False
                RadioButtonWeekly.Checked = False

                LabelTab1Every.Visible = True

                LabelDay.Visible = False
                LabelDay1.Visible = False
                LabelEvery.Visible = False
                LabelMonth.Visible = False
                LabelWeek.Visible = False

                NumericUpDown1.Visible = False
                ComboBoxTab1Every.Visible = True
                LabelAtTime.Visible = False
                DateTimeAtTimeMonth.Visible = False

                VisibleWeeks(False)
                CheckBoxTime1.Visible = False
                CheckBoxTime2.Visible = False
                CheckBoxTime3.Visible = False
                DateTimePickerTime1.Visible = False
                DateTimePickerTime2.Visible = False
                DateTimePickerTime3.Visible = False
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ButtonApply.Enabled = True
        End Try

    End Sub

    'in case that Daily radio button is checked
    Private Sub RadioButtonDaily_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonDaily.CheckedChanged
        Try
            If RadioButtonDaily.Checked = True Then
                ' If the current Value exceeds a newly lowered Maximum, NumericUpDown pulls Value
                ' down to it. For example, daily at 40 followed by weekly leaves 9, which also
                ' fires NumericUpDown1_ValueChanged.
                NumericUpDown1.Maximum = 99
                RadioButtonHourly.Checked = False
                RadioButtonMonthly.Checked = False
                RadioButtonWeekly.Checked = False

                LabelTab1Every.Visible = False

                LabelDay.Visible = True
                LabelDay1.Visible = False
                LabelEvery.Visible = True
                LabelMonth.Visible = False
                LabelWeek.Visible = False

                NumericUpDown1.Visible = True
                ComboBoxTab1Every.Visible = False
                LabelAtTime.Visible = False
                DateTimeAtTimeMonth.Visible = False

                VisibleWeeks(False)
                CheckBoxTime1.Visible = True
                CheckBoxTime2.Visible = True
                CheckBoxTime3.Visible = True
                DateTimePickerTime1.Visible = True
                DateTimePickerTime2.Visible = True
                DateTimePickerTime3.Visible = True
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ButtonApply.Enabled = True
        End Try

    End Sub

    'in case that Weekly radio button is checked
    Private Sub RadioButtonWeekly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonWeekly.CheckedChanged
        Try
            If RadioButtonWeekly.Checked = True Then
                ' Weekly intervals are limited to 0..9 by this Maximum (lower bound from the
                ' designer Minimum).
                NumericUpDown1.Maximum = 9
                RadioButtonDaily.Checked = False
                RadioButtonHourly.Checked = False
                RadioButtonMonthly.Checked = False

                LabelTab1Every.Visible = False

                LabelDay.Visible = False
                LabelDay1.Visible = False
                LabelEvery.Visible = True
                LabelMonth.Visible = False
                LabelWeek.Visible = True

                NumericUpDown1.Visible = True
                ComboBoxTab1Every.Visible = False
                LabelAtTime.Visible = False
                DateTimeAtTimeMonth.Visible = False

                VisibleWeeks(True)
                CheckBoxTime1.Visible = True
                CheckBoxTime2.Visible = True
                CheckBoxTime3.Visible = True
                DateTimePickerTime1.Visible = True
                DateTimePickerTime2.Visible = True
                DateTimePickerTime3.Visible = True
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    'in case that Monthly radio button is checked
    Private Sub RadioButtonMonthly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonMonthly.CheckedChanged
        Try
            If RadioButtonMonthly.Checked = True Then
                ' Monthly allows up to 31, and shows the single time picker instead of the three
                ' time slots.
                NumericUpDown1.Maximum = 31
                RadioButtonDaily.Checked = False
                RadioButtonHourly.Checked = False
                RadioButtonWeekly.Checked = False


                LabelTab1Every.Visible = False

                LabelDay.Visible = False
                LabelDay1.Visible = True
                LabelEvery.Visible = False
                LabelMonth.Visible = True
                LabelWeek.Visible = False

                NumericUpDown1.Visible = True
                ComboBoxTab1Every.Visible = False
                LabelAtTime.Visible = True
                DateTimeAtTimeMonth.Visible = True

                VisibleWeeks(False)
                CheckBoxTime1.Visible = False
                CheckBoxTime2.Visible = False
                CheckBoxTime3.Visible = False
                DateTimePickerTime1.Visible = False
                DateTimePickerTime2.Visible = False
                DateTimePickerTime3.Visible = False
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    'visible Weeks
    Private Sub VisibleWeeks(ByVal Value As Boolean)
        ' Shows or hides the seven day boxes together. Errors are logged and rethrown, so the
        ' calling radio handler's Catch logs them a second time.
        Try
            CheckBoxFri.Visible = Value
            CheckBoxMon.Visible = Value
            CheckBoxSat.Visible = Value
            CheckBoxSun.Visible = Value
            CheckBoxThu.Visible = Value
            CheckBoxTue.Visible = Value
            CheckBoxWed.Visible = Value
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New System.Exception("Error have been already logged in FormSettings_VisibleWeeks()")
        End Try
    End Sub

    'in case that manually radio button is selected
    Private Sub RadioButtonManually_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonManually.CheckedChanged
        ' Manually, Automatically and Instantly form an exclusive set. Each handler clears the
        ' other two, and the schedule group box is visible only in automatic mode.
        Try
            If RadioButtonManually.Checked = True Then
                RadioButtonAutomatically.Checked = False
                RadioButtonInstantly.Checked = False

                GroupBoxStartAutomatically.Visible = False
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    'in case that Automatically radio button is selected
    Private Sub RadioButtonAutomatically_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonAutomatically.CheckedChanged
        Try
            If RadioButtonAutomatically.Checked = True Then
                RadioButtonManually.Checked = False
                RadioButtonInstantly.Checked = False

                GroupBoxStartAutomatically.Visible = True
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Every caption is looked up with GetString using this form's Name and a per-control key. A
    ''' failure is logged and rethrown, and Load swallows it so the designer texts stay in place.
    ''' </summary>
    Private Sub FillTexts()
        Try

            'form
            Me.Text = GetString(Name, "FormSettings.Text")

            ButtonHelp.Text = GetString(Name, "ButtonHelp.Text")
            ButtonOK.Text = GetString(Name, "ButtonOK.Text")
            ButtonCancel.Text = GetString(Name, "ButtonCancel.Text")
            ButtonApply.Text = GetString(Name, "ButtonApply.Text")

            'tab 1
            CheckBoxTime1.Text = GetString(Name, "CheckBoxTime1.Text")
            CheckBoxTime2.Text = GetString(Name, "CheckBoxTime2.Text")
            CheckBoxTime3.Text = GetString(Name, "CheckBoxTime3.text ")

            LabelDay1.Text = GetString(Name, "LabelDay1.text")
            LabelWeek.Text = GetString(Name, "LabelWeek.text")
            LabelDay.Text = GetString(Name, "LabelDay.text")
            LabelMonth.Text = GetString(Name, "LabelMonth.text")

            CheckBoxFri.Text = GetString(Name, "CheckBoxFri.text")
            CheckBoxMon.Text = GetString(Name, "CheckBoxMon.text")
            CheckBoxSat.Text = GetString(Name, "CheckBoxSat.text")
            CheckBoxSun.Text = GetString(Name, "CheckBoxSun.text")
            CheckBoxThu.Text = GetString(Name, "CheckBoxThu.text")
            CheckBoxTue.Text = GetString(Name, "CheckBoxTue.text")
            CheckBoxWed.Text = GetString(Name, "CheckBoxWed.text")

            TabPage1.Text = GetString(Name, "TabPage1.Text")

            LabelTab1General.Text = GetString(Name, "LabelTab1General.Text")
            LabelTab1Top.Text = GetString(Name, "LabelTab1Top.Text")
            LabelTab1Every.Text = GetString(Name, "LabelTab1Every.Text")

            RadioButtonAutomatically.Text = GetString(Name, "RadioButtonAutomatically.Text")
            RadioButtonManually.Text = GetString(Name, "RadioButtonManually.Text")
            RadioButtonInstantly.Text = GetString(Name, "RadioButtonInstantly.Text")
            GroupBoxStartAutomatically.Text = GetString(Name, "GroupBoxStartAutomatically.Text")

            RadioButtonHourly.Text = GetString(Name, "RadioButtonHourly.Text")
            RadioButtonDaily.Text = GetString(Name, "RadioButtonDaily.Text")
            RadioButtonWeekly.Text = GetString(Name, "RadioButtonWeekly.Text")
            RadioButtonMonthly.Text = GetString(Name, "RadioButtonMonthly.Text")

            'time settings
            ComboBoxTab1Every.Items(0) = 5 & " " & GetString(Name, "Min")
            ComboBoxTab1Every.Items(1) = 10 & " " & GetString(Name, "Min")
            ComboBoxTab1Every.Items(2) = 15 & " " & GetString(Name, "Min")
            ComboBoxTab1Every.Items(3) = 30 & " " & GetString(Name, "Min")
            ComboBoxTab1Every.Items(4) = 1 & " " & GetString(Name, "Hour")
            ComboBoxTab1Every.Items(5) = 2 & " " & GetString(Name, "Hours")
            ComboBoxTab1Every.Items(6) = 3 & " " & GetString(Name, "Hours")
            ComboBoxTab1Every.Items(7) = 4 & " " & GetString(Name, "Hours")
            ComboBoxTab1Every.Items(8) = 6 & " " & GetString(Name, "Hours")
            ComboBoxTab1Every.Items(9) = 8 & " " & GetString(Name, "Hours")
            ComboBoxTab1Every.Items(10) = 10 & " " & GetString(Name, "Hours")
            ComboBoxTab1Every.Items(11) = 12 & " " & GetString(Name, "Hours")

            ' LabelEvery reuses the LabelTab1Every key, so both labels show the same text.
            LabelEvery.Text = GetString(Name, "LabelTab1Every.Text")
            ComboBoxTab1Every.SelectedItem = 3

            LabelAtTime.Text = GetString(Name, "LabelAtTime.Text")

            'tab 2
            TabPage2.Text = GetString(Name, "TabPage2.Text")

            LabelTab2SyncFilters.Text = GetString(Name, "LabelTab2SyncFilters.Text")

            LabelTab2Top.Text = GetString(Name, "LabelTab2Top.Text")
            LabelOutlookFilters.Text = GetString(Name, "LabelOutlookFilters.Text")

            ButtonMyVideos.Text = GetString(Name, "ButtonMyVideos.Text")
            ButtonMyMusic.Text = GetString(Name, "ButtonMyMusic.Text")
            ButtonOtherFolders.Text = GetString(Name, "ButtonOtherFolders.Text")
            ButtonMyPictures.Text = GetString(Name, "ButtonMyPictures.Text")
            ButtonMyDocuments.Text = GetString(Name, "ButtonMyDocuments.Text")
            ButtonMyFavorites.Text = GetString(Name, "ButtonMyFavorites.Text")

            LabelTab2OutlookData.Text = GetString(Name, "LabelTab2OutlookData.Text")
            ButtonReadUnread.Text = GetString(Name, "ButtonReadUnread.Text")
            ButtonOutlookDataFolders.Text = GetString(Name, "ButtonOutlookDataFolders.Text")

            Label2DeletionRules.Text = GetString(Name, "Label2DeletionRules.Text")
            LabelDeletionRulesDesc.Text = GetString(Name, "LabelDeletionRulesDesc.Text")
            CheckBoxNewSubfolder.Text = GetString(Name, "CheckBoxNewSubfolder.Text")
            ButtonDeletionOptions.Text = GetString(Name, "ButtonDeletionOptions.Text")

            'tab3
            TabPage3.Text = GetString(Name, "TabPage3.Text")

            LabelTab3Start.Text = GetString(Name, "LabelTab3Start.Text")
            LabelTab3Mapping.Text = GetString(Name, "LabelTab3Mapping.Text")

            CheckBoxStartUp.Text = GetString(Name, "CheckBoxStartUp.Text")
            CheckBoxIcon.Text = GetString(Name, "CheckBoxIcon.Text")
            LabelMappingDescr.Text = GetString(Name, "LabelMappingDescr.Text")

            RadioButtonTryKeeping.Text = GetString(Name, "RadioButtonTryKeeping.Text")
            RadioButtonKeepOriginal.Text = GetString(Name, "RadioButtonKeepOriginal.Text")
            RadioButtonDoNotTryKeeping.Text = GetString(Name, "RadioButtonDoNotTryKeeping.Text")
            ButtonExludedDrives.Text = GetString(Name, "ButtonExludedDrives.Text")
            ButtonCustomFolders.Text = GetString(Name, "ButtonCustomFolders.Text")
            ButtonSetDefaults.Text = GetString(Name, "ButtonSetDefaults.Text")

        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New System.Exception("Error have been already logged in FormSettings_FillTexts()")
        End Try
    End Sub
    ''' <summary>
    ''' Apply is disabled only after SaveSettings returns. On failure the error is logged again
    ''' here, and Apply stays enabled so the user can retry.
    ''' </summary>
    Private Sub ButtonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonApply.Click
        Try
            SaveSettings()
            ButtonApply.Enabled = False
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog closes only when the save succeeds; a failed save leaves it open with the user's
    ''' values intact.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            SaveSettings()
            Me.Close()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonEmailFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            FormEmailFilters.ShowDialog()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonCalendarFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            FormCalendarFilters.ShowDialog()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonJournalFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            FormJournalFilters.ShowDialog()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonTaskFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            FormTaskFilters.ShowDialog()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonContactFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            FormContactFilters.ShowDialog()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonSetDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetDefaults.Click
        Try
            ButtonApply.Enabled = True
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps at least one of the three time slots checked. Unchecking the last checked box sets it
    ''' back to True. That assignment raises CheckedChanged once more, finds the box already checked
    ''' and makes no further change.
    ''' </summary>
    Private Sub CheckBoxTime1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTime1.CheckedChanged
        Try
            If CheckBoxTime2.Checked = False And CheckBoxTime3.Checked = False Then
                CheckBoxTime1.Checked = True
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as CheckBoxTime1_CheckedChanged, seen from the second slot.
    ''' </summary>
    Private Sub CheckBoxTime2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTime2.CheckedChanged
        Try
            If CheckBoxTime1.Checked = False And CheckBoxTime3.Checked = False Then
                CheckBoxTime2.Checked = True
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Same rule again, seen from the third slot.
    ''' </summary>
    Private Sub CheckBoxTime3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTime3.CheckedChanged
        Try
            If CheckBoxTime1.Checked = False And CheckBoxTime2.Checked = False Then
                CheckBoxTime3.Checked = True
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Keeps at least one weekday checked in the same way as the time slots; unlike those handlers,
    ''' the day handlers have no Try block.
    ''' </summary>
    Private Sub CheckBoxSun_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSun.CheckedChanged
        If Not (CheckBoxMon.Checked Or CheckBoxTue.Checked Or CheckBoxWed.Checked Or CheckBoxThu.Checked Or CheckBoxFri.Checked Or CheckBoxSat.Checked) Then
            CheckBoxSun.Checked = True
        End If
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxMon_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMon.CheckedChanged
        If Not (CheckBoxSun.Checked Or CheckBoxTue.Checked Or CheckBoxWed.Checked Or CheckBoxThu.Checked Or CheckBoxFri.Checked Or CheckBoxSat.Checked) Then
            CheckBoxMon.Checked = True
        End If
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxTue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTue.CheckedChanged
        If Not (CheckBoxSun.Checked Or CheckBoxMon.Checked Or CheckBoxWed.Checked Or CheckBoxThu.Checked Or CheckBoxFri.Checked Or CheckBoxSat.Checked) Then
            CheckBoxTue.Checked = True
        End If
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxWed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxWed.CheckedChanged
        If Not (CheckBoxSun.Checked Or CheckBoxMon.Checked Or CheckBoxTue.Checked Or CheckBoxThu.Checked Or CheckBoxFri.Checked Or CheckBoxSat.Checked) Then
            CheckBoxWed.Checked = True
        End If
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxThu_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxThu.CheckedChanged
        If Not (CheckBoxSun.Checked Or CheckBoxMon.Checked Or CheckBoxTue.Checked Or CheckBoxWed.Checked Or CheckBoxFri.Checked Or CheckBoxSat.Checked) Then
            CheckBoxThu.Checked = True
        End If
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxFri_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxFri.CheckedChanged
        If Not (CheckBoxSun.Checked Or CheckBoxMon.Checked Or CheckBoxTue.Checked Or CheckBoxWed.Checked Or CheckBoxThu.Checked Or CheckBoxSat.Checked) Then
            CheckBoxFri.Checked = True
        End If
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxSat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSat.CheckedChanged
        If Not (CheckBoxSun.Checked Or CheckBoxMon.Checked Or CheckBoxTue.Checked Or CheckBoxWed.Checked Or CheckBoxThu.Checked Or CheckBoxFri.Checked) Then
            CheckBoxSat.Checked = True
        End If
        ButtonApply.Enabled = True
    End Sub

    ''' <summary>
    ''' The help page is chosen by the selected page's TabIndex property, not its position in
    ''' TabPages. Indexes 1 and 2 share Options.htm, and any other index gets the overview page. A
    ''' missing selected tab throws, and the Catch logs it.
    ''' </summary>
    Private Sub ButtonHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonHelp.Click
        Try

            Select Case TabControl1.SelectedTab.TabIndex
                Case 0
                    oLib4Team.ShowContextHelp("Synchronization_Schedule.htm")
                Case 1
                    oLib4Team.ShowContextHelp("Options.htm")
                Case 2
                    oLib4Team.ShowContextHelp("Options.htm")
                Case Else
                    oLib4Team.ShowContextHelp("overview.htm")
            End Select

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub CheckBoxAppEndDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Shown runs after Load, whose assignments raised change handlers that enabled Apply.
    ''' Disabling it here means Apply is enabled only by changes the user makes afterwards.
    ''' </summary>
    Private Sub FormSettings_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ButtonApply.Enabled = False
    End Sub

    Private Sub CheckBoxAppStartDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxAppSubject_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxContactsCompany_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxContactsEmail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxContactsFullName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxJournalEndDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxJournalStartDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxJournalSubject_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxJournalType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxMailSenderEmail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxMailSentDateTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxMailSubject_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxPostCreationDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxPostPoster_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    Private Sub CheckBoxPostSubject_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Like the other value-changed handlers in this form, this only enables Apply; nothing is
    ''' stored until SaveSettings runs.
    ''' </summary>
    Private Sub ComboBoxTab1Every_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxTab1Every.TextChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub ComboBoxTab2ConfictDetected_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonApply.Enabled = True
    End Sub

    Private Sub DateTimeAtTimeMonth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimeAtTimeMonth.ValueChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub DateTimePickerTime1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePickerTime1.ValueChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub DateTimePickerTime2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePickerTime2.ValueChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub DateTimePickerTime3_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePickerTime3.ValueChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        ButtonApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Third member of the manual, automatic and instant set; it hides the schedule group just as
    ''' manual mode does.
    ''' </summary>
    Private Sub RadioButtonInstantly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonInstantly.CheckedChanged
        Try
            If RadioButtonInstantly.Checked = True Then
                RadioButtonManually.Checked = False
                RadioButtonAutomatically.Checked = False

                GroupBoxStartAutomatically.Visible = False
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ButtonApply.Enabled = True
        End Try
    End Sub

    Private Sub ButtonReadUnread_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReadUnread.Click
        Try
            FormReadUnreadOptions.ShowDialog()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonOutlookDataFolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOutlookDataFolders.Click
        Try
            ' Disabled for the duration of the call so a second click cannot start it again.
            ' Finally re-enables the button even when the call throws.
            ButtonOutlookDataFolders.Enabled = False
            FTMainForm.ShowWhatISyncOutlook()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ButtonOutlookDataFolders.Enabled = True
        End Try
    End Sub



    Private Sub CheckBoxStartUp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxStartUp.CheckedChanged
        ButtonApply.Enabled = True
    End Sub
    ''' <summary>
    ''' Writes or removes the current user's Run value named after Application.ProductName.
    ''' SaveSettings calls it before the shared settings are written.
    ''' </summary>
    Private Sub SetAutoRun()

        Dim regApp As Microsoft.Win32.RegistryKey = Nothing
        Try

            Dim stAppName As String
            Dim stSysStartKey As String
            Dim stAppPathWithParams As String
            stAppName = Application.ProductName
            stSysStartKey = "Software\Microsoft\Windows\CurrentVersion\Run"

            'the /min is very important. This flag will be used in FTMain_Load procedure to determine whether the application has to startup minimized to the tray.
            stAppPathWithParams = """" & Application.ExecutablePath.ToLower & """" & " /min"
            ' The key is opened writable. If it does not exist, OpenSubKey returns Nothing and
            ' both branches skip, so nothing is written and nothing is logged.
            regApp = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(stSysStartKey, Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)

            If Me.CheckBoxStartUp.Checked = False Then
                If Not (regApp Is Nothing) Then
                    ' Passing False means a missing value is not an error, so clearing a box that
                    ' was never registered still succeeds.
                    regApp.DeleteValue(stAppName, False)
                End If
            Else
                If Not (regApp Is Nothing) Then
                    ' The data is the quoted, lowercased executable path followed by " /min".
                    ' IsAutoRun compares against exactly this string.
                    regApp.SetValue(stAppName, stAppPathWithParams)
                End If
            End If
        Catch ex As Exception
            ' Errors are logged but not rethrown, so SaveSettings continues and still saves the
            ' shared settings.
            FTLog.Error(ex.Message)
        Finally
            If Not (regApp Is Nothing) Then
                regApp.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Builds the same string SetAutoRun writes and returns True only when the stored value matches
    ''' it, ignoring case. A missing key, a missing value (read as "?"), or any exception gives
    ''' False.
    ''' </summary>
    Private Function IsAutoRun() As Boolean

        Dim regApp As Microsoft.Win32.RegistryKey = Nothing
        Try

            Dim stAppName As String
            Dim stSysStartKey As String
            Dim stAppPathWithParams As String

            stAppName = Application.ProductName
            stSysStartKey = "Software\Microsoft\Windows\CurrentVersion\Run"

            'the /min is very important. This flag will be used in FTMain_Load procedure to determine whether the application has to startup minimized to the tray.
            stAppPathWithParams = """" & Application.ExecutablePath.ToLower & """" & " /min"

            ' Opened read-only, since this only reads the value.
            regApp = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(stSysStartKey, Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree)

            Dim ExePath As String = "?"
            If Not (regApp Is Nothing) Then
                ExePath = CStr(regApp.GetValue(stAppName, "?"))
                ' If the executable has moved or the stored entry lacks " /min", the comparison
                ' fails and the box shows unchecked. Saving with the box checked then writes the
                ' current path.
                If ExePath.ToLower = stAppPathWithParams.ToLower Then
                    Return True
                End If
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            If Not (regApp Is Nothing) Then
                regApp.Close()
            End If
        End Try

        Return False
    End Function

    Private Sub CheckBoxIcon_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxIcon.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    ''' <summary>
    ''' The mapping radio buttons only mark the form as changed; no code in this class stores their
    ''' values.
    ''' </summary>
    Private Sub RadioButtonTryKeeping_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonTryKeeping.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub RadioButtonKeepOriginal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonKeepOriginal.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub RadioButtonDoNotTryKeeping_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonDoNotTryKeeping.CheckedChanged
        ButtonApply.Enabled = True
    End Sub

    Private Sub ButtonDeletionOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDeletionOptions.Click
        Try
            FormDeletionOptions.ShowDialog()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonMyDocuments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMyDocuments.Click
        Try
            ' DataType is assigned before ShowDialog. The same FormMyDocumentsFilters dialog
            ' serves all six folder buttons, which differ only in this value.
            FormMyDocumentsFilters.DataType = FTFileSyncFolders.FTSpecialFolders.MyDocuments
            FormMyDocumentsFilters.ShowDialog()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonMyVideos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMyVideos.Click
        Try
            FormMyDocumentsFilters.DataType = FTFileSyncFolders.FTSpecialFolders.MyVideos
            FormMyDocumentsFilters.ShowDialog()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonMyPictures_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMyPictures.Click
        Try
            FormMyDocumentsFilters.DataType = FTFileSyncFolders.FTSpecialFolders.MyPictures
            FormMyDocumentsFilters.ShowDialog()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonMyMusic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMyMusic.Click
        Try
            FormMyDocumentsFilters.DataType = FTFileSyncFolders.FTSpecialFolders.MyMusic
            FormMyDocumentsFilters.ShowDialog()

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonOtherFolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOtherFolders.Click
        Try
            FormMyDocumentsFilters.DataType = FTFileSyncFolders.FTSpecialFolders.Other
            FormMyDocumentsFilters.ShowDialog()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonMyFavorites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMyFavorites.Click
        Try
            FormMyDocumentsFilters.DataType = FTFileSyncFolders.FTSpecialFolders.Favorites
            FormMyDocumentsFilters.ShowDialog()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonCustomFolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCustomFolders.Click
        Try
            ' Opens the custom folders dialog modally; this handler waits until it closes.
            FormCustomFoldersSettings.ShowDialog()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        ' When Apply or OK already saved during this session, the form's DialogResult becomes OK
        ' even though the button is Cancel. For a form shown with ShowDialog, setting it also
        ' closes the form.
        If ApplyPressed Then
            Me.DialogResult = DialogResult.OK
        End If
        ' Processes pending window messages before the handler returns.
        Application.DoEvents()
    End Sub
End Class
