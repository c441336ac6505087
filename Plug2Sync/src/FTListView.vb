' List view that owner-draws each row with a checkbox and a 32-pixel icon in column 0, and a large
' title with two hover links ("What I Sync", "Explore") in the other columns. The checkbox and
' links are real child controls, created on the first paint of a row and found again by names
' built from the row index. Mouse movement over the list, and over those children forwarded
' through TransparentMouseMove, updates m_last_hover_item. The paint code shows the links only for
' that row. Link clicks raise events carrying the row index cast to FTSyncDataType, so row order
' must match that enum.
Imports JaldaRel.FileSyncCommon
Public Class FTListView
    Inherits ListView

    ''' <summary>
    ''' Indexed by row position in OnDrawSubItem, so entry n is the icon of row n. The enabled and
    ''' disabled arrays must stay the same length and order, and the list cannot show more rows than
    ''' they hold.
    ''' </summary>
    Private MainWindowImagesEnabled As Image() = _
    {My.Resources.outlookdata_32x32, _
    My.Resources.mydocuments_32x32, _
    My.Resources.myfavorites_32x32, _
    My.Resources.mypictures_32x32, _
    My.Resources.mymusic_32x32, _
    My.Resources.myvideo_32x32, _
    My.Resources.otherfolders_32x32}

    Private MainWindowImagesDisabled As Image() = _
    {My.Resources.outlookdata_disabled_32x32, _
    My.Resources.mydocuments_disabled_32x32, _
    My.Resources.myfavorites_disabled_32x32, _
    My.Resources.mypictures_disabled_32x32, _
    My.Resources.mymusic_disabled_32x32, _
    My.Resources.myvideo_disabled_32x32, _
    My.Resources.otherfolders_disabled_32x32}

    Private disabledIndexesValue As List(Of Integer)
    ''' <summary>
    ''' Rows listed here are drawn greyed out and forced unchecked. The getter creates an empty list
    ''' on demand, so setting Nothing just yields a new empty list on the next read.
    ''' </summary>
    Public Property DisabledIndexes() As List(Of Integer)
        Get
            If disabledIndexesValue Is Nothing Then
                disabledIndexesValue = New List(Of Integer)()
            End If
            Return disabledIndexesValue
        End Get
        Set(ByVal value As List(Of Integer))
            disabledIndexesValue = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        Me.DoubleBuffered = True
        Me.BackColor = Color.White
    End Sub

    Public Event WhatISyncClicked(ByVal SyncType As FTSyncDataType)
    Public Event ExploreClicked(ByVal SyncType As FTSyncDataType)

    ''' <summary>
    ''' The index of the row under the mouse, or -1 when the mouse is over no row. OnDrawSubItem
    ''' reads it to decide which row's links to show.
    ''' </summary>
    Private m_last_hover_item As Integer = -1

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        ' Leaving the list for one of its own checkbox or link children also fires MouseLeave. The
        ' pointer is therefore checked again, and hover state is kept when it still lies over a
        ' row.
        Dim mpos As Point = PointToClient(MousePosition)
        Dim item As ListViewItem = Nothing

        ' Any point within the leftmost 10 pixels counts as off the rows. For example, leaving at
        ' (5, 40) hides every link even if a row spans that height.
        If mpos.X > 10 Then
            item = Me.GetItemAt(mpos.X, mpos.Y)
        End If

        If item Is Nothing Then
            m_last_hover_item = -1
            HideAllLinks()
        End If

        MyBase.OnMouseLeave(e)
    End Sub

    ''' <summary>
    ''' Hides the "What I Sync" and "Explore" links of every row except the given index. The default
    ''' -1 hides all of them.
    ''' </summary>
    Private Sub HideAllLinks(Optional ByVal exception As Integer = -1)
        ' Controls are looked up by the same "link1_n" and "link2_n" names that OnDrawSubItem
        ' gives them. Rows not yet painted have no links and are skipped.
        For i As Integer = 0 To Items.Count - 1 Step 1
            Dim lname As String = "link1_" & i.ToString
            If Me.Controls.Item(lname) IsNot Nothing And i <> exception Then
                Dim llink1 As LinkLabel = CType(Me.Controls.Item(lname), LinkLabel)
                llink1.Visible = False
            End If
            Dim lname2 As String = "link2_" & i.ToString
            If Me.Controls.Item(lname2) IsNot Nothing And i <> exception Then
                Me.Controls.Item(lname2).Visible = False
            End If
        Next
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        Dim item As ListViewItem = Me.GetItemAt(e.X, e.Y)
        If item IsNot Nothing Then
            ' The other rows' links are hidden only when the hover moves to a new row. The hovered
            ' row's own links become visible when OnDrawSubItem next paints it.
            If m_last_hover_item <> item.Index Then
                HideAllLinks(item.Index)
            End If
            m_last_hover_item = item.Index
        Else
            m_last_hover_item = -1
        End If
        MyBase.OnMouseMove(e)
    End Sub

    Private Sub OnCheckBoxMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnItemLinkClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The late-bound Tag is the ListViewItem that owns the link, so its Index becomes the sync
        ' type passed to listeners.
        RaiseEvent WhatISyncClicked(CType(sender.Tag.Index, FTSyncDataType))
    End Sub

    Private Sub OnItemLinkClick2(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent ExploreClicked(CType(sender.Tag.Index, FTSyncDataType))
    End Sub

    Private Sub OnCheckBoxStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The checkbox's Tag is its row item, so this copies a user toggle back into the item.
        ' OnDrawSubItem later copies the item's state back into the checkbox.
        sender.Tag.Checked = sender.Checked
    End Sub

    Private Sub OnCheckBoxClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Children swallow mouse moves, so this handler converts the child's coordinates to list
    ''' coordinates and feeds them to OnMouseMove. For example, a checkbox placed at (8, 56) with
    ''' the pointer at (3, 4) inside it gives list point (11, 60).
    ''' </summary>
    Private Sub TransparentMouseMove(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim me_args As MouseEventArgs = CType(e, MouseEventArgs)
        Dim loc_mouse_pos As Point = Me.PointToClient(sender.PointToScreen(New Point(me_args.X, me_args.Y)))
        Dim new_args As New MouseEventArgs(me_args.Button, me_args.Clicks, loc_mouse_pos.X, loc_mouse_pos.Y, me_args.Delta)
        OnMouseMove(new_args)
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
    End Sub

    Protected Overrides Sub OnDrawSubItem(ByVal e As DrawListViewSubItemEventArgs)
        ' True when the row is listed in DisabledIndexes. Such a row gets its checkbox and links
        ' disabled and is unchecked.
        Dim disabled As Boolean = DisabledIndexes.Contains(e.Item.Index)
        If e.ColumnIndex = 0 Then
            e.DrawBackground()
            Dim cb As CheckBox = Nothing
            ' The name is derived from the row index, so the first paint of a row creates the
            ' checkbox and later paints only move it and update its state.
            Dim cb_name As String = "cb_" & e.ItemIndex
            If Me.Controls.Item(cb_name) IsNot Nothing Then
                cb = CType(Me.Controls.Item(cb_name), CheckBox)
                ' The checkbox sits 8 pixels in and is centered vertically. With bounds Y=40 and
                ' Height=48 and a 16-pixel box: 40 + 24 - 8 = 56.
                cb.Location = New Point(e.SubItem.Bounds.X + 8, CInt(e.SubItem.Bounds.Y + e.SubItem.Bounds.Height / 2 - cb.Height / 2))
                If disabled Then
                    If cb.Enabled Then
                        cb.Enabled = False
                    End If

                    If cb.Checked Then
                        cb.Checked = False
                    End If

                    If e.Item.Checked Then
                        e.Item.Checked = False
                    End If
                Else
                    If Not cb.Enabled Then
                        cb.Enabled = True
                    End If

                    ' The checkbox is written only when it differs from the item. This keeps
                    ' paints from setting Checked again and firing OnCheckBoxStateChanged, which
                    ' would copy the value back into the item.
                    If cb.Checked <> e.Item.Checked Then
                        cb.Checked = e.Item.Checked
                    End If

                End If

            Else
                cb = New CheckBox()
                With cb
                    .Name = cb_name
                    .Tag = e.Item
                    .Text = "test"
                    .Size = New Size(16, 16)
                    ' The item's Tag must convert to Boolean, since it marks whether the row is
                    ' available. For rows not in DisabledIndexes, the branch below sets the final
                    ' enabled state.
                    .Enabled = CBool(e.Item.Tag)

                    If disabled Then
                        If .Checked Then
                            .Checked = False
                        End If

                        If .Enabled Then
                            .Enabled = False
                        End If

                        If e.Item.Checked Then
                            e.Item.Checked = False
                        End If
                    Else
                        If Not .Enabled Then
                            .Enabled = True
                        End If

                        If .Checked <> e.Item.Checked Then
                            .Checked = e.Item.Checked
                        End If
                    End If

                    AddHandler .Click, AddressOf OnCheckBoxClicked
                    AddHandler .CheckStateChanged, AddressOf OnCheckBoxStateChanged

                    ' Need this for hover highlight work normal
                    AddHandler .MouseMove, AddressOf TransparentMouseMove

                    Dim iy As Integer = CInt(e.SubItem.Bounds.Y + e.SubItem.Bounds.Height / 2 - .Height / 2)
                    .Location = New Point(e.SubItem.Bounds.X + 8, iy)
                End With
                Me.Controls.Add(cb)
            End If

            ' Icons
            Dim ImageTopPos As Integer

            ' Subtracting 16 centers the 32-pixel icon: with Y=40 and Height=48, the top is 40 +
            ' 24 - 16 = 48. It is drawn 28 pixels in, to the right of the checkbox.
            ImageTopPos = CInt(e.SubItem.Bounds.Y + e.SubItem.Bounds.Height / 2 - 16)

            ' A row takes the disabled icon when the whole list is disabled, its Tag is False, or
            ' it is listed in DisabledIndexes.
            If Not Me.Enabled Or Not CBool(e.Item.Tag) Then
                e.Graphics.DrawImageUnscaled(MainWindowImagesDisabled(e.ItemIndex), New Point(e.SubItem.Bounds.X + 28, ImageTopPos))
            ElseIf disabled Then
                e.Graphics.DrawImageUnscaled(MainWindowImagesDisabled(e.ItemIndex), New Point(e.SubItem.Bounds.X + 28, ImageTopPos))
            Else
                e.Graphics.DrawImageUnscaled(MainWindowImagesEnabled(e.ItemIndex), New Point(e.SubItem.Bounds.X + 28, ImageTopPos))
            End If
        Else

            e.DrawBackground()
            Dim link1 As LinkLabel = Nothing
            Dim link1_name As String = "link1_" & e.ItemIndex.ToString
            If Me.Controls.Item(link1_name) IsNot Nothing Then
                link1 = CType(Me.Controls.Item(link1_name), LinkLabel)
                With link1
                    If disabled Then
                        If .Enabled Then
                            .Enabled = False
                        End If
                    Else
                        If Not .Enabled Then
                            .Enabled = True
                        End If
                    End If
                End With
            Else
                link1 = New LinkLabel()
                With link1
                    .Name = link1_name
                    .Tag = e.Item
                    .Font = New Font("Tahoma", 8.0!)
                    .Text = "What I Sync"
                    .Size = New Size(0, 10)
                    .AutoSize = True
                    ' New links start hidden and appear only through the hover check at the end of
                    ' this method.
                    .Visible = False
                    .BackColor = Color.Transparent
                    If disabled Then
                        If .Enabled Then
                            .Enabled = False
                        End If
                    Else
                        If Not .Enabled Then
                            .Enabled = True
                        End If
                    End If
                    AddHandler .Click, AddressOf OnItemLinkClick
                    ' Need this for hover highlight work normal
                    AddHandler .MouseMove, AddressOf TransparentMouseMove
                End With
                Me.Controls.Add(link1)
            End If

            ' Link2
            Dim link2 As LinkLabel = Nothing
            Dim link2_name As String = "link2_" & e.ItemIndex.ToString
            If Me.Controls.Item(link2_name) IsNot Nothing Then
                link2 = CType(Me.Controls.Item(link2_name), LinkLabel)
                With link2
                    If disabled Then
                        If .Enabled Then
                            .Enabled = False
                        End If
                    Else
                        If Not .Enabled Then
                            .Enabled = True
                        End If
                    End If
                End With
            Else
                link2 = New LinkLabel()
                With link2
                    .Name = link2_name
                    .Tag = e.Item
                    .Font = New Font("Tahoma", 8.0!)
                    .Text = "Explore"
                    .Size = New Size(0, 10)
                    .AutoSize = True
                    .Visible = False
                    .BackColor = Color.Transparent
                    If disabled Then
                        If .Enabled Then
                            .Enabled = False
                        End If
                    Else
                        If Not .Enabled Then
                            .Enabled = True
                        End If
                    End If
                    AddHandler .Click, AddressOf OnItemLinkClick2
                    ' Need this for hover highlight work normal
                    AddHandler .MouseMove, AddressOf TransparentMouseMove
                End With
                Me.Controls.Add(link2)
            End If
            ' Text Color
            Dim TxtBrush As Brush
            ' The title turns gray on the same conditions as the icon, except DisabledIndexes,
            ' which does not affect the text color.
            If Me.Enabled And CBool(e.Item.Tag) Then
                TxtBrush = Brushes.Black
            Else
                TxtBrush = Brushes.Gray
            End If

            ' Both links sit 20 pixels below the title line, which is drawn at Y+2, and "Explore"
            ' follows 16 pixels after the auto-sized "What I Sync".
            link1.Location = New Point(e.SubItem.Bounds.X + 2, e.SubItem.Bounds.Y + 20)
            link2.Location = New Point(link1.Bounds.Right + 16, e.SubItem.Bounds.Y + 20)

            Using TitleFont As New Font("Tahoma", 12)
                e.Graphics.DrawString(e.SubItem.Text, TitleFont, TxtBrush, e.SubItem.Bounds.X + 2, e.SubItem.Bounds.Y + 2)
            End Using

            ' Links show only on the hovered row, and only if its Tag is True. Every other row's
            ' links are hidden on each of its paints.
            If e.ItemIndex = m_last_hover_item And CBool(e.Item.Tag) Then
                link1.Visible = True
                link2.Visible = True
            Else
                link1.Visible = False
                link2.Visible = False
            End If
        End If

        MyBase.OnDrawSubItem(e)
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As DrawListViewItemEventArgs)
        MyBase.OnDrawItem(e)
    End Sub

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.ResumeLayout(False)
    End Sub

End Class
