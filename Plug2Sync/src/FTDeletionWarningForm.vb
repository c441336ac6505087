' Localizes a warning dialog on load and closes it on OK. The caption and every nested control's
' non-empty text are replaced from a string table, keyed by the form's name and then the control's
' name.
Option Strict On
Imports JaldaRel.Log
Public Class FTDeletionWarningForm

    Private Sub FTDeletionWarningForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadTexts()
    End Sub

    Private Sub LoadTexts()
        Try
            Me.Text = ModuleGetStrings.GetString(Me.Name, "FormCaption")
            Me.EnumSubControls(Me)

        Catch ex As Exception
            ' A failed lookup is only logged, so the dialog still opens, and any texts not yet
            ' replaced keep their design-time values.
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub EnumSubControls(ByRef Parent As Control)
        Dim ctrl As Control
        For Each ctrl In Parent.Controls
            If ctrl.Text.Length > 0 Then
                ctrl.Text = ModuleGetStrings.GetString(Me.Name, ctrl.Name)
            End If
            EnumSubControls(ctrl)
        Next
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.Close()
    End Sub
End Class
