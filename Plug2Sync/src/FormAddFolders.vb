' Collects the Tag text of every checked node below the tree's first root into a shared, lazily
' created collection that stays readable after the form closes. Errors are logged, not rethrown.
Imports JaldaRel.Log

Public Class FormAddFolders


#Region "Properties"

    Public Shared Property CheckedFolders() As Collection

        Get
            ' If the setter stores Nothing, the next read creates a fresh empty collection, so
            ' callers never receive Nothing.
            If _CheckedFolders Is Nothing Then
                _CheckedFolders = New Microsoft.VisualBasic.Collection
            End If
            Return _CheckedFolders

        End Get

        Set(ByVal Value As Collection)
            _CheckedFolders = Value
        End Set

    End Property
    Private Shared _CheckedFolders As Collection

#End Region


    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

        Try
            Me.SuspendLayout()
            Me.Cursor = Cursors.WaitCursor

            ' Clearing first means a folder unchecked since an earlier OK click does not linger.
            CheckedFolders.Clear()

            ' The first root itself is never added.
            ConstructCheckedFolders(TreeViewFolders.Nodes.Item(0))

        Catch ex As Exception
            FTLog.Error(ex.Message)

        Finally
            Me.ResumeLayout()
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    Private Sub ConstructCheckedFolders(ByRef Node As TreeNode)

        Try
            Dim CurrentNode As TreeNode
            For Each CurrentNode In Node.Nodes
                With CurrentNode
                    ' The tag string is also the key, and Add throws on a duplicate key, so
                    ' Contains screens repeats.
                    If .Checked AndAlso Not CheckedFolders.Contains(.Tag.ToString()) Then
                        CheckedFolders.Add(.Tag.ToString, .Tag.ToString, Nothing, Nothing)
                    End If
                End With
                'Check recursively
                Call ConstructCheckedFolders(CurrentNode)
            Next

        Catch ex As Exception
            FTLog.Error(ex.Message)

        End Try

    End Sub

End Class
