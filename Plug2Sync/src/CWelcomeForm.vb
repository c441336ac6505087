''' <summary>
''' Welcome form with two choices: remind-later only hides it, so it can be shown again; create-sync
''' hides it, waits on the modal FTMainForm, then closes it.
''' </summary>
Public Class CWelcomeForm

    Private Sub btn_remind_later_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_remind_later.Click
        Me.Hide()
    End Sub

    Private Sub btn_create_sync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_create_sync.Click
        Visible = False
        My.Forms.FTMainForm.ShowDialog()
        Close()
    End Sub
End Class
