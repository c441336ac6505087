' Runs the main form's tray icon, window menus and sync-button visuals, and records when each
' device last synchronized in the SQLite table tblDevices. The database helpers share the form's
' SQLConnection: each opens it if needed and closes it again in its Finally block, so callers
' should not expect it to stay open. Device and sync times are stored as Windows FILETIME integers
' and turned back into DateTime values for display. Menu items and button images are enabled or
' swapped from CurrentDeviceMode each time they open or the mouse moves over them. Handlers that
' can fire on other threads re-invoke themselves on the UI thread before touching any controls.
#Region " Imports "

Imports System.Data.SQLite
Imports Microsoft.Win32
Imports System.Text
Imports System.Globalization
Imports System.Threading
Imports JaldaRel.Utils.DriveMonitor
Imports Plug2Sync.FTMainSync.FTSyncStatus
Imports JaldaRel.Synchronization
Imports JaldaRel.Utils
Imports JaldaRel.Helpers
Imports JaldaRel.Log
Imports JaldaRel.FileSynchronization

#End Region

Partial Public Class FTMainForm
    Inherits System.Windows.Forms.Form

#Region " Declarations "

    '   Module level declarations
    '   are handled by MainForm

#End Region

    ''' <summary>
    ''' Looks up the last sync time for a device. SyncDevice and SyncTime are ByRef outputs, and the
    ''' form's LastSyncTime field is updated as well. Errors are logged, not rethrown, so after a
    ''' failure the outputs keep whatever had already been assigned.
    ''' </summary>
    Public Function GetLastSyncStatus(ByRef SyncDevice As String, ByRef SyncTime As Long) As Integer
        Dim ReadCmd As New SQLiteCommand
        Dim reader As SQLiteDataReader
        Dim SyncID As String
        Try
            If SQLConnection IsNot Nothing Then
                ' The connection is shared with the other helpers and is closed in Finally, so it
                ' is reopened here on every call.
                If SQLConnection.State <> ConnectionState.Open Then
                    SQLConnection.Open()
                End If
100:            ReadCmd = SQLConnection.CreateCommand()
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            ' An empty or Nothing device name means "the currently active drive", identified by
            ' its Plug2Sync sync ID.
            If String.IsNullOrEmpty(SyncDevice) Then
                SyncID = ActiveDrive.DrivePlug2SyncID
            Else
                SyncID = SyncDevice
            End If

            If ReadCmd IsNot Nothing Then
                With ReadCmd
                    .CommandText = "SELECT LastSyncTime FROM tblDevices WHERE SyncID = @SyncID"
                    .Parameters.AddWithValue("@SyncID", SyncID)
120:                reader = .ExecuteReader()
130:                .Dispose()
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            If reader IsNot Nothing Then
                If reader.Read() Then
                    ' LastSyncTime is stored as a FILETIME Int64, so FromFileTime converts it to
                    ' local time.
                    SyncTime = reader.GetInt64(0)
                    LastSyncTime = DateTime.FromFileTime(SyncTime)
                    reader.Close()
                Else
                    ' No row matched. The code queries the same SyncID again for DeviceName and
                    ' LastSyncTime, newest first, and clears SyncDevice if that also returns
                    ' nothing.
                    reader.Close()
                    ReadCmd = SQLConnection.CreateCommand()
                    ReadCmd.CommandText = "SELECT DeviceName, LastSyncTime FROM tblDevices WHERE SyncID = @SyncID ORDER BY LastSyncTime DESC"
                    ReadCmd.Parameters.AddWithValue("@SyncID", SyncID)
                    reader = ReadCmd.ExecuteReader()
                    With reader
                        If .Read() Then
                            SyncDevice = .GetString(0)
                            SyncTime = .GetInt64(1)
                            LastSyncTime = DateTime.FromFileTime(SyncTime)
                        Else
                            SyncDevice = String.Empty
                        End If
                        .Close()
                    End With
                End If
            End If
        Catch ex As Exception
            ' Only the message is logged. The caller gets no exception and should check whether
            ' SyncTime was set.
            FTLog.Error(ex.Message)
        Finally
            ' The nested Try absorbs failures while closing, including a Nothing connection, so
            ' cleanup never raises from Finally.
            Try
                If SQLConnection.State = ConnectionState.Open Then
                    SQLConnection.Close()
                End If
            Catch
            End Try
            ReadCmd = Nothing
            reader = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Shows "last sync" plus a compact date and short time in device_last_sync_caption. FileTime
    ''' must be a FILETIME value such as one produced by DateTime.ToFileTime.
    ''' </summary>
    Private Sub SetSyncTime(ByVal FileTime As Long)
        Try
            Dim DTF As DateTimeFormatInfo
            Dim TS As TimeSpan
            Dim msg As String
            Dim SyncTime As DateTime
            Try
                With device_last_sync_caption
                    .SuspendLayout()
                    SyncTime = DateTime.FromFileTime(FileTime)
                    TS = Now.Subtract(SyncTime)
                    msg = GetString(Me.Name, "LastSync")

                    DTF = New DateTimeFormatInfo
                    With device_last_sync_caption
                        ' New DateTimeFormatInfo is the invariant format, whose long date pattern
                        ' is "dddd, dd MMMM yyyy". The first Replace turns it into "dd, d MMMM
                        ' yyyy", the second into "ddd, d MMMM yyyy", and MMMM→MMM gives "ddd, d
                        ' MMM yyyy": abbreviated weekday, unpadded day, abbreviated month.
                        .Text = msg + Environment.NewLine + Strings.Format(SyncTime, DTF.LongDatePattern.Replace("dd", "d").Replace("dd", "ddd").Replace("MMMM", "MMM")) + _
                      ", " + SyncTime.ToString("t", CultureInfo.CurrentCulture)
                        .Visible = True
                    End With
                End With
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try
        Finally
            ' This runs in the outer Finally so the label's layout is resumed even when formatting
            ' fails after SuspendLayout.
            device_last_sync_caption.ResumeLayout()
            device_last_sync_caption.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Inserts or updates the tblDevices row for deviceID, recording the name, drive letter and the
    ''' current time as its last sync. Failures are logged and then rethrown as a generic exception,
    ''' so callers must handle it. The ByRef parameters are only read.
    ''' </summary>
    Private Sub UpdatePSTSQLInfo(ByRef deviceID As String, ByRef deviceLetter As String, ByRef deviceName As String)
        Dim QCmd As New SQLiteCommand
        Dim SyncTime As Date
        Dim reader As SQLiteDataReader
        Dim DeviceNameParam As SQLiteParameter
        Dim ID As Integer

        Try
            'Test the connection
            If SQLConnection IsNot Nothing Then
                If SQLConnection.State <> ConnectionState.Open Then
                    SQLConnection.Open()
                End If
100:            QCmd = SQLConnection.CreateCommand()
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If QCmd IsNot Nothing Then
                ' One timestamp is captured up front and used for whichever of the insert or
                ' update runs.
                SyncTime = Now
                With QCmd
                    .CommandText = "SELECT ID FROM tblDevices WHERE SyncID = @SyncID"
                    .Parameters.AddWithValue("@SyncID", deviceID)
120:                reader = .ExecuteReader
130:                .Dispose()
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            If reader IsNot Nothing Then
                With reader
                    ' No existing row for this SyncID, so a new one is inserted. ID is passed as
                    ' NULL and not chosen here.
                    If Not .Read Then
                        QCmd = SQLConnection.CreateCommand
                        ' The FILETIME value is a Long built by the code, so it is formatted
                        ' straight into the SQL. The user-supplied text values go in as
                        ' parameters.
                        QCmd.CommandText = String.Format("INSERT INTO tblDevices(ID, DeviceName, DeviceLetter, SyncID, LastSyncTime) VALUES(NULL, @DeviceName, @DeviceLetter, @SyncID, {0})", _
                                                         SyncTime.ToFileTime)
                        DeviceNameParam = New SQLiteParameter("@DeviceName", deviceName)
                        QCmd.Parameters.Add(DeviceNameParam)
                        QCmd.Parameters.AddWithValue("@DeviceLetter", deviceLetter)
                        QCmd.Parameters.AddWithValue("@SyncID", deviceID)
                        QCmd.ExecuteNonQuery()
                    Else
                        'Modify current sync_id data
                        ID = .GetInt32(0)
                        ' The row is updated by its numeric ID found above, not by SyncID, and the
                        ' name and letter are overwritten with the current values.
                        QCmd = SQLConnection.CreateCommand
                        QCmd.CommandText = String.Format("UPDATE tblDevices SET LastSyncTime = {0}, DeviceName = @DeviceName, DeviceLetter = @DeviceLetter WHERE ID = {1}", _
                                                         SyncTime.ToFileTime, ID)
                        DeviceNameParam = New SQLiteParameter("@DeviceName", deviceName)
                        QCmd.Parameters.Add(DeviceNameParam)
                        QCmd.Parameters.AddWithValue("@DeviceLetter", deviceLetter)
                        QCmd.ExecuteNonQuery()
                    End If
                    .Close()
                End With
                reader = Nothing
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
            ' The message says the error is already logged, so outer handlers can avoid logging it
            ' twice.
            Throw New Exception("Error have been already logged in FormMain_UpdatePSTSQLInfo()")
        Finally
            Try
                If SQLConnection.State = ConnectionState.Open Then
                    SQLConnection.Close()
                End If
            Catch
            End Try
            QCmd = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Restores the normal (non-hover) image. Which one depends on whether a sync is running, so
    ''' the button shows "stop" during a sync and "sync now" otherwise.
    ''' </summary>
    Private Sub btn_sync_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_sync.MouseLeave
        Try
            If CurrentDeviceMode = FTDeviceMode.device_synchronizing Then
                btn_sync.Image = My.Resources.stopsync_48x48
            Else
                btn_sync.Image = My.Resources.syncnow_48x48
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hover counterpart of MouseLeave. Both handlers must pick images from the same mode test or
    ''' the button will flip between states.
    ''' </summary>
    Private Sub btn_sync_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_sync.MouseEnter
        If CurrentDeviceMode = FTDeviceMode.device_synchronizing Then
            btn_sync.Image = My.Resources.stopsync_over_48x48
        Else
            btn_sync.Image = My.Resources.syncnow_over_48x48
        End If
    End Sub

#Region " Tray Icon Methods Added "

    ''' <summary>
    ''' Maps an icon index to a tray icon resource. Out-of-range values and any exception give
    ''' Nothing.
    ''' </summary>
    Private Function GetSyncIcon(ByVal Direction As Int16) As Icon
        Try
            ' When called off the UI thread, the call is marshalled but its result is discarded
            ' and Nothing is returned. Callers get a usable icon only when calling on the UI
            ' thread.
            If InvokeRequired Then
                Dim params As Object() = {Direction}
                Invoke(New ClassIconTray.ChangeIconEventHandler1(AddressOf GetSyncIcon), params)
                Return Nothing
            End If

            ' 0, 2 and 3 share tray_01, 1 is the not-connected icon, and 4 through 14 step through
            ' tray_02 to tray_12.
            Select Case Direction
                Case 0
                    Return My.Resources.TrayIcons.tray_01
                Case 1
                    Return My.Resources.TrayIcons.tray_notconnected
                Case 2
                    Return My.Resources.TrayIcons.tray_01
                Case 3
                    Return My.Resources.TrayIcons.tray_01
                Case 4
                    Return My.Resources.TrayIcons.tray_02
                Case 5
                    Return My.Resources.TrayIcons.tray_03
                Case 6
                    Return My.Resources.TrayIcons.tray_04
                Case 7
                    Return My.Resources.TrayIcons.tray_05
                Case 8
                    Return My.Resources.TrayIcons.tray_06
                Case 9
                    Return My.Resources.TrayIcons.tray_07
                Case 10
                    Return My.Resources.TrayIcons.tray_08
                Case 11
                    Return My.Resources.TrayIcons.tray_09
                Case 12
                    Return My.Resources.TrayIcons.tray_10
                Case 13
                    Return My.Resources.TrayIcons.tray_11
                Case 14
                    Return My.Resources.TrayIcons.tray_12
            End Select
            Return Nothing
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Handles the tray component's ChangeIcon event by swapping the notify-area icon for the frame
    ''' whose number it raised.
    ''' </summary>
    Private Sub TrayIcon_ChangeIcon(ByVal icon As Integer) Handles TrayIcon.ChangeIcon
        Dim ico As Icon
        Try
            If InvokeRequired Then
                Dim params As Object() = {icon}
                Invoke(New ClassIconTray.ChangeIconEventHandler1(AddressOf TrayIcon_ChangeIcon), params)
                Exit Sub
            End If
            Threading.Thread.Sleep(5)
            ' The event value is shifted by 3 into GetSyncIcon's range. For example, 0 gives 3
            ' (tray_01), 1 gives 4 (tray_02) and 11 gives 14 (tray_12). A value whose shifted
            ' index has no case leaves the current icon as it is.
            ico = GetSyncIcon(CShort(icon + 3))
            If ico IsNot Nothing Then
                ' The previous icon is disposed before being replaced so each frame change does
                ' not keep an extra icon handle alive.
                If NotifyIcon1.Icon IsNot Nothing Then
                    NotifyIcon1.Icon.Dispose()
                End If

                NotifyIcon1.Icon = ico
            End If
            ' The tray keeps the icon it was given, so only the local reference is dropped here.
            ico = Nothing
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking a balloon tip opens the window and acts as if the drive menu item tied to the
    ''' balloon had been chosen. Exceptions here are silently ignored.
    ''' </summary>
    Private Sub NotifyIcon1_BalloonTipClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.BalloonTipClicked
        ' This menu item is never shown. It only carries NotifyIcon1.Tag as its Tag, which is what
        ' OnDriveSelected is given for a drive.
        Dim fakedMenuItem As New ToolStripMenuItem
        Try
            ShowMainWindow()
            fakedMenuItem.Tag = NotifyIcon1.Tag
            OnDriveSelected(fakedMenuItem, New EventArgs)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stopping PopupMenuTimer cancels the action queued by the first click of the double click, so
    ''' only the window opens.
    ''' </summary>
    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        Try
            PopupMenuTimer.Stop()
            ShowMainWindow()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub HideMainWindow()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Brings the form to the front and restores it if minimized. It does nothing until IsLoaded is
    ''' set.
    ''' </summary>
    Public Sub ShowMainWindow()
        Try
            If IsLoaded Then
                ' Setting TopMost on and then off raises the window above others without leaving
                ' it permanently topmost.
                Me.TopMost = True
                Me.TopMost = False

                Me.Show()
                If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
                Me.ShowInTaskbar = True
                Me.Activate()
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Every click first cancels a pending timer. Only a left click restarts it, so a right click
    ''' never queues the delayed action.
    ''' </summary>
    Private Sub NotifyIcon1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseClick
        Try
            PopupMenuTimer.Stop()
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Twice the system double-click time gives a second click time to arrive. For a
                ' 500 ms setting the timer waits 1000 ms, and NotifyIcon1_DoubleClick stops it if
                ' that happens.
                PopupMenuTimer.Interval = SystemInformation.DoubleClickTime * 2
                PopupMenuTimer.Start()
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables tray menu entries by device mode. Item 4 is enabled only while synchronizing and
    ''' item 5 only when connected, and any other mode leaves both unchanged.
    ''' </summary>
    Private Sub TrayMenuStrip_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TrayMenuStrip.Opening
        Try
            If CurrentDeviceMode = FTDeviceMode.device_connected Then
                ' Items are addressed by position, so reordering or inserting entries in
                ' TrayMenuStrip changes which items these lines toggle.
                TrayMenuStrip.Items(4).Enabled = False
                TrayMenuStrip.Items(5).Enabled = True
            ElseIf CurrentDeviceMode = FTDeviceMode.device_synchronizing Then
                TrayMenuStrip.Items(4).Enabled = True
                TrayMenuStrip.Items(5).Enabled = False
            ElseIf CurrentDeviceMode = FTDeviceMode.device_disconnected Then
                TrayMenuStrip.Items(4).Enabled = False
                TrayMenuStrip.Items(5).Enabled = False
            ElseIf CurrentDeviceMode = FTDeviceMode.device_connected_not_ready Then
                TrayMenuStrip.Items(4).Enabled = False
                TrayMenuStrip.Items(5).Enabled = False
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub OpenPlug2SyncToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenPlug2SyncToolStripMenuItem.Click
        ShowMainWindow()
    End Sub

    ''' <summary>
    ''' Hides the tray icon, saves IconVisible = False so it stays hidden on the next start, and
    ''' then tells the user how to get it back.
    ''' </summary>
    Private Sub RemovePlug2SyncIconToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemovePlug2SyncIconToolStripMenuItem.Click
        Try
            NotifyIcon1.Visible = False
            With FTMainSettings.Default
                .IconVisible = False
                .Save()
            End With
            MsgBox(GetString(Me.Name, "MsgBoxHideTray"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Plug2Sync - Information")
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The check mark is flipped by hand and then applied, so the menu state and the saved setting
    ''' move together.
    ''' </summary>
    Private Sub ShowIconInTrayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowIconInTrayToolStripMenuItem.Click
        Try
            ShowIconInTrayToolStripMenuItem.Checked = Not ShowIconInTrayToolStripMenuItem.Checked

            SetTrayIconVisibility(ShowIconInTrayToolStripMenuItem.Checked)
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the tray icon and saves the choice to settings at once.
    ''' </summary>
    Public Sub SetTrayIconVisibility(ByVal Value As Boolean)
        Try
            Me.NotifyIcon1.Visible = Value
            With FTMainSettings.Default
                .IconVisible = Value
                .Save()
            End With
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stops any running sync first, then calls the form's closing handler directly with
    ''' ApplicationExitCall as the reason, and exits the application when CancelClose is False.
    ''' </summary>
    Private Sub ExitApplication()
        Dim CancelClose As Boolean
        Try
            MainSynchronizer.StopSynchronization()
            Me.CMainForm_FormClosing(Me, _
                                     New FormClosingEventArgs(CloseReason.ApplicationExitCall, CancelClose))
            If Not CancelClose Then
                Application.Exit()
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem1.Click
        ExitApplication()
    End Sub

    Private Sub CloseminimizeToTrayToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseminimizeToTrayToolStripMenuItem.Click
        Me.Hide()
    End Sub

    Private Sub SyncNowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SyncNowToolStripMenuItem.Click
        StartSynchronization()
    End Sub

    Private Sub StopSyncToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StopSyncToolStripMenuItem.Click
        Try
            MainSynchronizer.StopSynchronization()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub SyncToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SyncToolStripMenuItem.Click
        Try
            StartSynchronization()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub StopSyncToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StopSyncToolStripMenuItem1.Click
        Try
            MainSynchronizer.StopSynchronization()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the settings dialog modally and applies its effects afterwards.
    ''' </summary>
    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        Try
            Dim FormResult As DialogResult
            Dim Settings As New FormSettings
            FormResult = Settings.ShowDialog
            Settings.Dispose()
            ' Tray visibility is reread whatever the dialog result, because the settings form
            ' works on the same saved IconVisible value.
            NotifyIcon1.Visible = FTMainSettings.Default.IconVisible

            If FormResult = Windows.Forms.DialogResult.OK Then
                ' Immediate mode follows the UpdateInstantly setting. It is enabled only if the
                ' agent is not already running, so pressing OK twice does not start it twice.
                If Not SettingsFormSettings.Default.UpdateInstantly Then
                    DisableImmediateMode()
                Else
                    If Not ImmediateOutlookSyncAgent.Enabled Then
                        EnableImmediateMode()
                    End If
                End If
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Brings the tray icon and the menu check mark in line with the saved setting each time the
    ''' Tools menu opens.
    ''' </summary>
    Private Sub ToolsToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles ToolsToolStripMenuItem.DropDownOpening
        Try
            'Checks if the Show Icon In Tray menu item is checked or not
            NotifyIcon1.Visible = FTMainSettings.Default.IconVisible
            ShowIconInTrayToolStripMenuItem.Checked = NotifyIcon1.Visible
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same mode-based enabling as the tray menu. Sync and both direction commands are available
    ''' only when connected, and stop only while synchronizing.
    ''' </summary>
    Private Sub ActionsToolStripMenuItem_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActionsToolStripMenuItem.DropDownOpening
        If CurrentDeviceMode = FTDeviceMode.device_connected Then
            SyncToolStripMenuItem.Enabled = True
            RightSyncNowToolStripMenuItem.Enabled = True
            LeftSyncNowToolStripMenuItem.Enabled = True
            StopSyncToolStripMenuItem1.Enabled = False
        ElseIf CurrentDeviceMode = FTDeviceMode.device_synchronizing Then
            SyncToolStripMenuItem.Enabled = False
            RightSyncNowToolStripMenuItem.Enabled = False
            LeftSyncNowToolStripMenuItem.Enabled = False
            StopSyncToolStripMenuItem1.Enabled = True
        ElseIf CurrentDeviceMode = FTDeviceMode.device_disconnected Then
            SyncToolStripMenuItem.Enabled = False
            RightSyncNowToolStripMenuItem.Enabled = False
            LeftSyncNowToolStripMenuItem.Enabled = False
            StopSyncToolStripMenuItem1.Enabled = False
        ElseIf CurrentDeviceMode = FTDeviceMode.device_connected_not_ready Then
            SyncToolStripMenuItem.Enabled = False
            RightSyncNowToolStripMenuItem.Enabled = False
            LeftSyncNowToolStripMenuItem.Enabled = False
            StopSyncToolStripMenuItem1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Polls whether the active drive's path still exists and, once it is gone, moves to
    ''' disconnected and turns itself off. While the path exists the timer keeps running.
    ''' </summary>
    Private Sub TimerPathChecker_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerPathChecker.Tick
        Dim params As Object()
        Try
            If InvokeRequired Then
                params = New Object() {sender, e}
                Invoke(New EventHandler(AddressOf TimerPathChecker_Tick), params)
                Exit Sub
            End If

            ' No drive letter means no active device, so the mode is set to disconnected once and
            ' polling stops.
            If String.IsNullOrEmpty(ActiveDrive.DriveLetter) Then
                If CurrentDeviceMode <> FTDeviceMode.device_disconnected Then
                    SetDeviceMode(FTDeviceMode.device_disconnected)
                End If
                TimerPathChecker.Enabled = False
            Else
                ' The root directory vanishing means the drive was removed. Any sync is stopped
                ' before the mode changes so nothing keeps writing to a missing path.
                If Not IO.Directory.Exists(ActiveDrive.DriveLetter) Then
                    If CurrentDeviceMode <> FTDeviceMode.device_disconnected Then
                        If MainSynchronizer IsNot Nothing Then
                            MainSynchronizer.StopSynchronization()
                        End If
                        SetDeviceMode(FTDeviceMode.device_disconnected)
                    End If
                    TimerPathChecker.Enabled = False
                End If
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the time reported by the immediate sync agent, moved onto the UI thread first.
    ''' </summary>
    Private Sub _ImmediateOutlookSyncAgent_OnLastSyncTimeUpdate(lastSyncTime As Date) Handles _ImmediateOutlookSyncAgent.OnLastSyncTimeUpdate
        Try
            If InvokeRequired Then
                Dim params As Object() = New Object() {lastSyncTime}
                Invoke(New FTSyncAgent.OnLastSyncTimeUpdateEventHandler(AddressOf _ImmediateOutlookSyncAgent_OnLastSyncTimeUpdate), params)
                Exit Sub
            End If
            ' The Date is turned into FILETIME only because SetSyncTime takes that format and
            ' converts it back.
            SetSyncTime(lastSyncTime.ToFileTime)

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Progress from the immediate sync agent drives the UI. UserState True means a sync is running
    ''' at ProgressPercentage, and False ends it.
    ''' </summary>
    Private Sub _ImmediateSyncAgent_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _ImmediateOutlookSyncAgent.ProgressChanged
        Dim params As Object()
        Try
            If InvokeRequired Then
                params = New Object() {sender, e}
                Invoke(New EventHandler(AddressOf _ImmediateSyncAgent_ProgressChanged), params)
                Exit Sub
            End If

            ' Convert.ToBoolean returns False for Nothing, so a missing UserState is also treated
            ' as completion. After completion the mode is connected if the drive is still present;
            ' otherwise the mode is disconnected and the last active drive is cleared.
            If System.Convert.ToBoolean(e.UserState) = False Then
                m_synchronizer_SyncComplete(FTMainSync.FTSyncStatus.SyncComplete, False, False)
                If ActiveDrive IsNot Nothing Then
                    If IsDriveExists() Then
                        SetDeviceMode(FTDeviceMode.device_connected)
                    Else
                        SetDeviceMode(FTDeviceMode.device_disconnected)
                        SetLastActiveDrive(String.Empty, True)
                    End If
                Else
                    SetDeviceMode(FTDeviceMode.device_disconnected)
                    SetLastActiveDrive(String.Empty, True)
                End If
            Else
                SetDeviceMode(FTDeviceMode.device_synchronizing)
                ' UI text is rewritten only when the percentage changes. With PreviousPercentage
                ' at 40, another 40 skips the update and 41 rewrites the bar, status and title.
                If Not PreviousPercentage = e.ProgressPercentage Then
                    PreviousPercentage = e.ProgressPercentage
                    If CurrentDeviceMode <> FTDeviceMode.device_synchronizing Then
                        SetDeviceMode(FTDeviceMode.device_synchronizing)
                    End If

                    ' A percentage outside the progress bar's Minimum–Maximum range throws here,
                    ' and the exception is caught and logged below.
                    sync_progress.Value = e.ProgressPercentage
                    device_status_caption.Text = GetString(Me.Name, "Synchronizing") + "..."
                    Me.Text = sync_progress.Value.ToString + GetString(Me.Name, "PercentDone") + " - " + GetString(Me.Name, "Me.Text")
                End If
                Me.Invalidate()
                ' DoEvents processes pending messages so the repaint and any clicks, such as stop,
                ' are handled during frequent progress events.
                Application.DoEvents()
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Safe removal is offered only for USB drives. Settings are saved first because the drive may
    ''' no longer be reachable afterwards.
    ''' </summary>
    Private Sub MenuSafeRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSafeRemove.Click
        Try
            If ActiveDrive IsNot Nothing AndAlso ActiveDrive.IsUsb Then
                SaveMainSettings()

                DriveWatcher.SafeRemoveDrive(ActiveDrive)
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies MenuSafeRemove's enabled state to the first item of btn_netbook's context menu, if it
    ''' has one, so both menus agree.
    ''' </summary>
    Private Sub MenuSafeRemoveEnabledChanged()
        Try
            If btn_netbook.ContextMenuStrip IsNot Nothing Then
                btn_netbook.ContextMenuStrip.Items(0).Enabled = Me.MenuSafeRemove.Enabled
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the first item of btn_netbook's context menu showing the same text as MenuSafeRemove.
    ''' Errors are ignored.
    ''' </summary>
    Private Sub MenuSafeRemove_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSafeRemove.TextChanged
        Try
            If btn_netbook.ContextMenuStrip IsNot Nothing Then
                btn_netbook.ContextMenuStrip.Items(0).Text = Me.MenuSafeRemove.Text
            End If
        Catch ex As Exception
        End Try
    End Sub


End Class
