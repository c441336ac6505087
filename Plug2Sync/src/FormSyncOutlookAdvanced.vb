' A settings dialog that gives access to the calendar, email, task, contact and journal filter
' dialogs, each opened modally from its own button. On load every caption is looked up through
' GetString, keyed by this form's name and the control's path. The help button opens a context
' help page. Errors in either step are written to FTLog.
Imports JaldaRel.Log

Public Class FormSyncOutlookAdvanced

    ''' <summary>
    ''' Each filter button shows its dialog through the Visual Basic default form instance with this
    ''' form as owner, so this form waits until that dialog closes; nothing is read back afterwards.
    ''' </summary>
    Private Sub ButtonCalendarFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCalendarFilters.Click
        FormCalendarFilters.ShowDialog(Me) 'don't search class here, otherwise will need to check if filters have been changed
    End Sub

    Private Sub ButtonEmailFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEmailFilters.Click
        FormEmailFilters.ShowDialog(Me)
    End Sub

    Private Sub ButtonTaskFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTaskFilters.Click
        FormTaskFilters.ShowDialog(Me)
    End Sub

    Private Sub ButtonContactFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonContactFilters.Click
        FormContactFilters.ShowDialog(Me)
    End Sub

    Private Sub ButtonJournalFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonJournalFilters.Click
        FormJournalFilters.ShowDialog(Me)
    End Sub

    Private Sub FormSyncOutlookAdvanced_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillTexts()
    End Sub

    ''' <summary>
    ''' The lookup key is this form's Name plus a literal control path, so renaming the form or a
    ''' control changes which string is found. A failing lookup skips the remaining captions.
    ''' </summary>
    Private Sub FillTexts()
        Try
            Me.Text = GetString(Me.Name, "Me.Text")
            GroupBox2.Text = GetString(Me.Name, "GroupBox2.Text")
            CheckBox1.Text = GetString(Me.Name, "CheckBox1.Text")
            CheckBox2.Text = GetString(Me.Name, "CheckBox2.Text")
            Me.GroupBox1.Text = GetString(Me.Name, "GroupBox1.Text")
            Me.ButtonCalendarFilters.Text = GetString(Me.Name, "ButtonCalendarFilters.Text")
            Me.ButtonContactFilters.Text = GetString(Me.Name, "ButtonContactFilters.Text")
            Me.ButtonJournalFilters.Text = GetString(Me.Name, "ButtonJournalFilters.Text")
            Me.ButtonTaskFilters.Text = GetString(Me.Name, "ButtonTaskFilters.Text")
            Me.ButtonEmailFilters.Text = GetString(Me.Name, "ButtonEmailFilters.Text")
            Me.ButtonHelp.Text = GetString(Me.Name, "ButtonHelp.Text")
            Me.ButtonOK.Text = GetString(Me.Name, "ButtonOK.Text")
            Me.ButtonCancel.Text = GetString(Me.Name, "ButtonCancel.Text")
        Catch ex As Exception
            FTLog.Error(ex.Message)
            ' The message is logged once, then a new exception is thrown, so the original
            ' exception type and stack trace do not reach the Load caller.
            Throw New Exception("Error have been already logged in FormSyncOutlookAdvanced_FillTexts()")
        End Try
    End Sub

    Private Sub ButtonHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonHelp.Click
        Try
            oLib4Team.ShowContextHelp("overview.htm")
        Catch ex As Exception
            ' Help errors are only logged and not rethrown, so the dialog stays usable.
            FTLog.Error(ex.Message)
        End Try
    End Sub
End Class
