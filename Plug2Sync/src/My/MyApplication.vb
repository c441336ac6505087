' Routes a second launch of the application to the already running main form and shows its window.
Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            ' A running TimerDelayedLoad means the delayed load has not fired yet, so it is
            ' stopped and DoLoad runs now, before the window is shown.
            If My.Forms.FTMainForm.TimerDelayedLoad.Enabled Then
                My.Forms.FTMainForm.TimerDelayedLoad.Stop()
                My.Forms.FTMainForm.DoLoad()
                My.Forms.FTMainForm.ShowMainWindow()
            Else
                My.Forms.FTMainForm.ShowMainWindow()
            End If
        End Sub

        Private Function IsDriveInitialized() As Boolean
            Return False
        End Function

    End Class

End Namespace
