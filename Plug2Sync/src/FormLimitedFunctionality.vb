''' <summary>
''' On load, replaces the caption and each non-empty control text with strings looked up under the
''' form's name, walking nested controls recursively. It then serves three buttons: context help,
''' opening the purchase page, and activation. Every handler logs exceptions rather than letting
''' them escape.
''' </summary>
Public Class FormLimitedFunctionality

    Private Sub FormLimitedFunctionality_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadTexts()
    End Sub

    Private Sub LoadTexts()
        Try
            Me.Text = GetString(Me.Name, "FormCaption")
            EnumSubControls(Me)
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub EnumSubControls(ByRef Parent As Control)
        Dim c As Control
        For Each c In Parent.Controls
            ' Controls with empty text are skipped but still recursed into, so their children are
            ' translated, each keyed by the control's own name.
            If c.Text.Length > 0 Then c.Text = GetString(Me.Name, c.Name)
            EnumSubControls(c)
        Next
    End Sub

    Private Sub ButtonHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonHelp.Click
        Try
            oLib4Team.ShowContextHelp("overview.htm")
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtonBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBuy.Click
        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/purchase_Plug2Sync.asp")
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ButtnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonActivate.Click
        Try
            oLib4Team.Activate()
            ' Reached only if Activate does not throw, so a failed activation leaves the form
            ' open.
            Me.Close()
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub
End Class
