''' <summary>
''' Shows the deletion preferences held in SettingsFormDeletionOptions.Default, fills its captions
''' with localized strings, and writes the user's choices back when OK is pressed. LoadSettings,
''' LoadTexts and SaveSettings each log a failure and rethrow a generic exception. The Load and OK
''' handlers catch that exception and log it again. The two current-computer radio buttons control
''' whether the permanent-delete checkbox can be used.
''' </summary>
Public Class FormDeletionOptions

    Private Sub FormDeletionOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Settings come first, so a failure in LoadTexts never leaves designer defaults for OK
            ' to save.
            Call LoadSettings()
            Call LoadTexts()
        Catch ex As Exception
            Call JaldaRel.Log.FTLog.Error(ex.Message)

        End Try
    End Sub

    Private Sub LoadSettings()
        Try

            With SettingsFormDeletionOptions.Default

                ' Assigning Checked raises CheckedChanged when the value changes, so the
                ' permanent-delete checkbox's Enabled state follows the loaded choice.
                Me.RadioButtonDeleteOnCurrent.Checked = .DeleteOnCurrent
                Me.RadioButtonLeaveOnCurrent.Checked = .LeaveOnCurrentComputer
                Me.CheckBoxDeleteFilesPermanently.Checked = .DeleteFilesPermanently

                Me.CheckBoxMoveItemToDeletedItems.Checked = .MoveToDeletedItems

                Me.RadioButtonDeleteOnDrive.Checked = .DeleteOnDrive
                Me.RadioButtonLeaveOnDrive.Checked = .LeaveOnDrive

            End With
        Catch ex As Exception
            Call JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormDeletionOptions_LoadSettings()")
        End Try
    End Sub
    Private Sub LoadTexts()
        Try
            Me.Text = GetString(Me.Name, "FormCaption")

            Call EnumSubControls(Me)

        Catch ex As Exception
            Call JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormDeletionOptions_FillTexts()")
        End Try
    End Sub

    Private Sub EnumSubControls(ByRef Parent As Control)
        'Fills control's Text properties with strings
        For Each oControl As Control In Parent.Controls

            ' Only controls with designer text are relabelled, so blank ones such as empty text
            ' boxes stay blank. The lookup key is the form name plus the control name.
            If oControl.Text.Length > 0 Then
                oControl.Text = GetString(Me.Name, oControl.Name)
            End If

            ' Recursion always descends, even when the parent itself was skipped, so controls
            ' inside untitled containers still get their strings.
            Call EnumSubControls(oControl)

        Next

    End Sub


    ''' <summary>
    ''' Every exception here is logged and rethrown, so ButtonOK_Click keeps the dialog open when
    ''' saving fails.
    ''' </summary>
    Private Sub SaveSettings()
        Try

            ' An ID is created only when a drive is active and has none, so an existing ID is kept
            ' across saves. With no active drive this step is skipped.
            If ActiveDrive IsNot Nothing AndAlso String.IsNullOrEmpty(ActiveDrive.DrivePlug2SyncID) Then

                ActiveDrive.DrivePlug2SyncID = Guid.NewGuid().ToString()

            End If
            With SettingsFormDeletionOptions.Default

                .DeleteOnCurrent = Me.RadioButtonDeleteOnCurrent.Checked
                .LeaveOnCurrentComputer = Me.RadioButtonLeaveOnCurrent.Checked
                .DeleteFilesPermanently = Me.CheckBoxDeleteFilesPermanently.Checked
                .MoveToDeletedItems = Me.CheckBoxMoveItemToDeletedItems.Checked
                .DeleteOnDrive = Me.RadioButtonDeleteOnDrive.Checked
                .LeaveOnDrive = Me.RadioButtonLeaveOnDrive.Checked
                .Save()

            End With
        Catch ex As Exception
            Call JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormDeletionOptions_SaveSettings()")
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            Call SaveSettings()
            ' Close runs only after SaveSettings returns normally; if it throws, the dialog stays
            ' open with the user's choices intact.
            Me.Close()
        Catch ex As Exception
            Call JaldaRel.Log.FTLog.Error(ex.Message)

        End Try
    End Sub

    Private Sub RadioButtonDeleteOnCurrent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonDeleteOnCurrent.CheckedChanged
        ' Only the radio becoming checked acts, so the paired radio's unchecking event changes
        ' nothing.
        If RadioButtonDeleteOnCurrent.Checked Then
            CheckBoxDeleteFilesPermanently.Enabled = True
        End If
    End Sub

    Private Sub RadioButtonLeaveOnCurrent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonLeaveOnCurrent.CheckedChanged
        If RadioButtonLeaveOnCurrent.Checked Then
            ' Disabling keeps the checkbox's Checked value, so SaveSettings still stores whatever
            ' it shows.
            CheckBoxDeleteFilesPermanently.Enabled = False
        End If
    End Sub

    Private Sub ButtonSetToDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetToDefault.Click
        ' Checking DeleteOnCurrent re-enables the permanent-delete checkbox through its
        ' CheckedChanged handler before that box is cleared.
        RadioButtonDeleteOnCurrent.Checked = True
        RadioButtonDeleteOnDrive.Checked = True
        CheckBoxDeleteFilesPermanently.Checked = False
        CheckBoxMoveItemToDeletedItems.Checked = True

    End Sub

    Private Sub ButtonHelp_Click(sender As System.Object, e As System.EventArgs) Handles ButtonHelp.Click
        Try

            ' A missing or failing help topic is only logged; the dialog stays usable.
            oLib4Team.ShowContextHelp("overview.htm")

        Catch ex As Exception
            Call JaldaRel.Log.FTLog.Error(ex.Message)
        End Try


    End Sub
End Class
