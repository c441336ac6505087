''' <summary>
''' Read/unread options dialog opened from FormSettings (its button is disabled there). It holds
''' no options yet; OK closes it.
''' </summary>
Public Class FormReadUnreadOptions
    Private Sub FormReadUnreadOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Name is the lookup section, so renaming the form changes every text key.
            Text = ModuleGetStrings.GetString(Name, "Me.Text")
            ButtonOK.Text = ModuleGetStrings.GetString(Name, "ButtonOK.Text")
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub
End Class
