' Timer ticks and component events on the main form drive scheduled synchronization, progress and
' device-status display, and one-shot UI tasks. SetTimer arms TimerAutoSync, and each tick of that
' timer compares the current time with the schedule in SettingsFormSettings. When the schedule is
' due, the tick starts a sync if the drive connection is established and otherwise calls
' DisableImmediateMode. Handlers raised by the file sync agent, the media watcher and the timers
' first re-invoke themselves on the UI thread through Invoke, then update captions, the progress
' bar, the device mode or saved settings. The delayed-load, popup-menu and immediate-mode timers
' stop themselves before working, so each runs once per Start.
Imports System.Runtime.InteropServices
Imports JaldaRel.ImmediateSynchronization_Files
Imports JaldaRel.OutlookFilters
Imports JaldaRel.Log
Imports JaldaRel.Utils.DriveMonitor
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports JaldaRel.CustomUI
Imports System.Threading

Partial Public Class FTMainForm
    Inherits System.Windows.Forms.Form

    Private Location_Descriptions() As String = {"My Outlook Data", "My Documents", "My Favorites", "My Pictures", "My Music", "My Videos", "Other Folders"}
    ''' <summary>
    ''' Starts at -1 so that no real list index matches it before one is stored.
    ''' </summary>
    Private PreviousItem As Integer = -1
    Private DisconnectedDriveID As String = String.Empty
    Private WithEvents MediaEvent As New MediaEvent

    Private ListLoading As Boolean = False

    Private WithEvents MainSynchronizer As New FTMainSync
    Private SyncDataTypes() As Integer = New Integer() {0, 2, 1, 4, 3, 5, 7}

    Private IsOutlookInitialized As Boolean = False
    ''' <summary>
    ''' These values match the Win32 codes of the same names, for comparison against incoming window
    ''' messages and their flags.
    ''' </summary>
    Private WM_QUERYENDSESSION As Integer = &H11
    Private ENDSESSION_CLOSEAPP As Integer = &H1
    Private WM_ENDSESSION As Integer = &H16
    Private WhatISyncVisible As Boolean = False
    Private IsLoaded As Boolean = False
    ''' <summary>
    ''' The -1 sentinel lies outside the 0 to 100 progress range, so the first progress report
    ''' always differs from it and refreshes the bar and title.
    ''' </summary>
    Private PreviousPercentage As Integer = -1

    Public Enum FTActivationState As Integer
        Activated = 0
        Trial = 1
        Expired = 2
    End Enum

#Region "Timer rutine"
    ''' <summary>
    ''' Runs the schedule check on each tick: hourly mode syncs on every tick, daily and weekly
    ''' modes sync when one of three enabled time slots is due, and monthly mode syncs on a set day
    ''' and minute.
    ''' </summary>
    Private Sub TimerAutoSync_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerAutoSync.Tick
        ' Captures the time once, so every slot check in this tick compares against the same
        ' instant.
        Dim _myTime As DateTime = Now
        Try
            ' Ticks raised off the UI thread are re-posted to it with the same arguments, and this
            ' call then returns so the body runs only once.
            If Me.InvokeRequired Then
                Me.Invoke(New EventHandler(AddressOf TimerAutoSync_Tick), New Object() {sender, e})
                Return
            End If
100:        Dim tmp = SettingsFormSettings.Default
110:        If tmp.UpdateHourly = True Then
120:            TimerAutoSync.Interval = 1000 * tmp.EverySeconds
                ' In hourly mode the interval has just been set to EverySeconds, so a sync is
                ' tried on every tick; for example, an EverySeconds of 3600 gives one attempt per
                ' hour.
                If IsEstablished(ActiveDrive.DrivePlug2SyncID) = False Then
                    DisableImmediateMode()
                Else
                    ' The hourly path calls StartSynchronization without an argument, while the
                    ' scheduled paths below pass True.
                    StartSynchronization()
                End If
            ElseIf tmp.UpdateDaily Or tmp.UdateWeekly = True Then
160:            If ReadyRunSync(tmp.Time1Bool, _myTime, tmp.Time1) = True Then
170:                If IsEstablished(ActiveDrive.DrivePlug2SyncID) = False Then
                        DisableImmediateMode()
                    Else
                        StartSynchronization(True)
                    End If
                    ' The first due slot ends the tick, so at most one synchronization starts per
                    ' tick even when two slots share the same minute.
                    Return
                End If

190:            If ReadyRunSync(tmp.Time2Bool, _myTime, tmp.Time2) = True Then
200:                If IsEstablished(ActiveDrive.DrivePlug2SyncID) = False Then
                        DisableImmediateMode()
                    Else
                        StartSynchronization(True)
                    End If
                    Return
                End If

220:            If ReadyRunSync(tmp.Time3Bool, _myTime, tmp.Time3) = True Then
230:                If IsEstablished(ActiveDrive.DrivePlug2SyncID) = False Then
                        DisableImmediateMode()
                    Else
                        StartSynchronization(True)
                    End If
                    Return
                End If
250:
            ElseIf tmp.UpdateMonthly Then
260:            If _myTime.Day = SettingsFormSettings.Default.EveryLeft Then
270:                Dim myTmpTime As DateTime = TimeSerial(_myTime.Hour, _myTime.Minute, 0)
                    ' Only hour and minute are compared, because both sides go through TimeSerial
                    ' with seconds set to 0. For example, with EveryLeft 15 and TimeMonth 08:30,
                    ' only a tick during 08:30 on the 15th matches. An EveryLeft of 31 matches
                    ' only in months that have 31 days.
                    If myTmpTime.Equals(TimeSerial(tmp.TimeMonth.Hour, tmp.TimeMonth.Minute, 0)) Then
                        If IsEstablished(ActiveDrive.DrivePlug2SyncID) = False Then
                            DisableImmediateMode()
                        Else
                            StartSynchronization(True)
                        End If
                    End If
                End If
            End If
            tmp = Nothing

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Returns True only when the slot is enabled, enough days have passed since LastSyncTime, and
    ''' the hour and minute of tmpDate equal those of Time. Weekly mode also needs today's weekday
    ''' to be selected. If no branch returns, the function ends with the Boolean default, False.
    ''' </summary>
    Private Function ReadyRunSync(ByVal CheckBox As Boolean, ByVal tmpDate As System.DateTime, ByVal Time As DateTime) As Boolean

        Dim tmp = SettingsFormSettings.Default
        If CheckBox = True Then

            If tmp.UpdateDaily = True Then
                ' In daily mode EveryLeft is the day interval. For example, EveryLeft 2 gives a
                ' threshold of 1, so a last sync at 09:00 on the 10th allows a sync at 09:00 on
                ' the 11th.
                If DateDiff(DateInterval.Day, LastSyncTime, tmpDate) >= SettingsFormSettings.Default.EveryLeft - 1 Then

                    Dim myTmpTime As DateTime = TimeSerial(tmpDate.Hour, tmpDate.Minute, 0)
                    If myTmpTime.Equals(TimeSerial(Time.Hour, Time.Minute, 0)) Then
                        Return True
                    End If
                End If
            Else
                ' Any mode other than daily is treated as weekly here, with EveryLeft counted in
                ' weeks. For example, EveryLeft 1 needs 6 days and EveryLeft 2 needs 13 days since
                ' the last sync.
                If DateDiff(DateInterval.Day, LastSyncTime, tmpDate) >= SettingsFormSettings.Default.EveryLeft * 7 - 1 Then
                    Dim myTmpTime As DateTime = TimeSerial(tmpDate.Hour, tmpDate.Minute, 0)
                    If myTmpTime.Equals(TimeSerial(Time.Hour, Time.Minute, 0)) Then
                        ' Each weekday has its own setting flag, and the slot fires only if the
                        ' flag for the current weekday is set.
                        If tmp.Fri = True AndAlso tmpDate.DayOfWeek = DayOfWeek.Friday Then Return True
                        If tmp.Mon = True AndAlso tmpDate.DayOfWeek = DayOfWeek.Monday Then Return True
                        If tmp.Sat = True AndAlso tmpDate.DayOfWeek = DayOfWeek.Saturday Then Return True
                        If tmp.Sun = True AndAlso tmpDate.DayOfWeek = DayOfWeek.Sunday Then Return True
                        If tmp.Thu = True AndAlso tmpDate.DayOfWeek = DayOfWeek.Thursday Then Return True
                        If tmp.Tue = True AndAlso tmpDate.DayOfWeek = DayOfWeek.Tuesday Then Return True
                        If tmp.Wed = True AndAlso tmpDate.DayOfWeek = DayOfWeek.Wednesday Then Return True
                    End If
                End If
            End If
        End If
        tmp = Nothing
    End Function

    ''' <summary>
    ''' Arms the auto-sync timer unless the settings choose manual or instant updating. The
    ''' 50-second interval is under one minute, so every clock minute gets at least one tick for the
    ''' minute-precision checks in ReadyRunSync and the monthly branch.
    ''' </summary>
    Public Sub SetTimer()
        Dim HaveUSB As Boolean = False
        Try
100:        Dim tmp = SettingsFormSettings.Default
130:        TimerAutoSync.Interval = 50000
140:        If tmp.UpdateManually = False And tmp.UpdateInstantly = False Then
150:            TimerAutoSync.Start()
            Else
160:            TimerAutoSync.Enabled = False
            End If
            tmp = Nothing

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub


    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ExitApplication()
    End Sub

    Private Sub FTMainForm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Where the window manager minimises without an SC_MINIMIZE to WndProc (Mono on X11), the
        ' window is hidden to the tray here; ShowMainWindow restores it.
        If Me.WindowState = FormWindowState.Minimized Then HideMainWindow()
    End Sub

    ''' <summary>
    ''' This handler and the three menu handlers below pass the request to oLib4Team, and if that
    ''' call throws they log the message and end the application.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Try
            oLib4Team.ShowAbout()
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Application.Exit()
        End Try
    End Sub

    Private Sub Plug2SynchelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Plug2SynchelpToolStripMenuItem.Click
        Try
            oLib4Team.ShowContextHelp("overview.htm")
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Application.Exit()
        End Try
    End Sub

    Private Sub ActivateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActivateToolStripMenuItem.Click
        Try
            oLib4Team.Activate()
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Application.Exit()
        End Try
    End Sub

    Private Sub ReportAProblemToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportAProblemToolStripMenuItem.Click
        Try
            oLib4Team.ReportProblem()
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Application.Exit()
        End Try
    End Sub

    Private Sub FTMainForm_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        RunFromCommandLine()
    End Sub
    ''' <summary>
    ''' If the first argument is exactly "/min" (a case-sensitive comparison), InitComplete is
    ''' skipped. Any other first argument, or none, calls it. Only the no-argument call exits the
    ''' application on failure, while a failure on the argument path is only logged by the outer
    ''' Catch.
    ''' </summary>
    Private Sub RunFromCommandLine()

        Try
            If My.Application.CommandLineArgs.Count >= 1 Then
                If My.Application.CommandLineArgs.Item(0).Equals("/min") = False Then
310:                oLib4Team.InitComplete()
                End If
            Else
                Try
320:                oLib4Team.InitComplete()
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                    Application.Exit()
                End Try

            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

#Region "device status caption"
    ''' <summary>
    ''' Repositions the last-sync caption, the hint and the instant-mode label so they sit below the
    ''' status caption, leaving more room when the status text is likely to wrap.
    ''' </summary>
    Private Sub device_status_caption_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles device_status_caption.TextChanged

        Try
            If Me.InvokeRequired Then
                Me.Invoke(New EventHandler(AddressOf device_status_caption_TextChanged), New Object() {sender, e})
                Return
            End If

            device_last_sync_caption.SuspendLayout()
            LabelInstantMode.SuspendLayout()
            Dim WH As New SizeF()
            ' A 1x1 bitmap supplies a Graphics object for measuring the text at the caption's
            ' font, without drawing on the form.
            Using MeasureBitmap As New Bitmap(1, 1), MeasureGraphics As Graphics = Graphics.FromImage(MeasureBitmap)
                WH = MeasureGraphics.MeasureString(device_status_caption.Text, device_status_caption.Font)
            End Using

            ' For example, with the status caption at Top 40, text wider than 200 pixels moves the
            ' last-sync caption to 67 and, if it is visible, the hint and label to 93. Narrower
            ' text puts the last-sync caption at 56 and the hint and label at the fixed 87.
            If WH.Width > 200 Then
                device_last_sync_caption.Top = (device_status_caption.Top + 16) + 11
                If device_last_sync_caption.Visible = True Then
                    hint.Top = device_last_sync_caption.Top + 26
                    LabelInstantMode.Top = device_last_sync_caption.Top + 26
                End If
            Else
                device_last_sync_caption.Top = device_status_caption.Top + 16
                hint.Top = 87
                LabelInstantMode.Top = 87
            End If

        Catch
        Finally
            ' Runs on every exit from the Try, including the empty Catch, so layout is always
            ' resumed and both labels are repainted.
            device_last_sync_caption.ResumeLayout()
            LabelInstantMode.ResumeLayout()
            device_last_sync_caption.Refresh()
            LabelInstantMode.Refresh()
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Shows the deletion warning only when the agent reports that files were deleted.
    ''' </summary>
    Private Sub _ImmediateFileSyncAgent_ApplyComplete(ByVal isFilesWereDeleted As Boolean) Handles _ImmediateFileSyncAgent.ApplyComplete
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New FTFileSyncAgent.ApplyCompleteEventHandler(AddressOf _ImmediateFileSyncAgent_ApplyComplete), _
                          New Object() {isFilesWereDeleted})
                Return
            End If
            If isFilesWereDeleted = True Then
                ShowFilesWereDeletedMessage(True)
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub _ImmediateFileSyncAgent_OnLastSyncTimeUpdate(ByVal syncTime As Date) Handles _ImmediateFileSyncAgent.OnLastSyncTimeUpdate
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New FTFileSyncAgent.OnLastSyncTimeUpdateEventHandler(AddressOf _ImmediateFileSyncAgent_OnLastSyncTimeUpdate), _
                          New Object() {syncTime})
                Return
            End If
            ' The date is passed on as a Windows file time, which is a 64-bit count of
            ' 100-nanosecond intervals since 1601 in UTC, converted from local time.
            SetSyncTime(syncTime.ToFileTime)
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub _ImmediateFileSyncAgent_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _ImmediateFileSyncAgent.ProgressChanged
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New EventHandler(AddressOf _ImmediateFileSyncAgent_ProgressChanged), New Object() {sender, e})
                Return
            End If

            ' UserState carries a flag: False means the run has finished, and True means it is
            ' still in progress. A null UserState converts to False, so it is treated as finished.
            If Not Convert.ToBoolean(e.UserState) Then
                ' After reporting completion, the device mode is set to connected only if an
                ' active drive exists and IsDriveExists confirms it. Otherwise the mode becomes
                ' disconnected and the last active drive is cleared.
                m_synchronizer_SyncComplete(FTMainSync.FTSyncStatus.SyncComplete, False, False)
                If ActiveDrive IsNot Nothing Then
                    If IsDriveExists() Then
                        SetDeviceMode(FTDeviceMode.device_connected)
                    Else
                        SetDeviceMode(FTDeviceMode.device_disconnected)
                        SetLastActiveDrive("", True)
                    End If
                Else
                    SetDeviceMode(FTDeviceMode.device_disconnected)
                    SetLastActiveDrive("", True)
                End If
            Else
                SetDeviceMode(FTDeviceMode.device_synchronizing)
                ' The bar and title are rewritten only when the percentage changes. For example,
                ' at 42 the title becomes "42" followed by the PercentDone string, " - " and the
                ' title string.
                If PreviousPercentage <> e.ProgressPercentage Then
                    PreviousPercentage = e.ProgressPercentage
                    If CurrentDeviceMode <> FTDeviceMode.device_synchronizing Then
                        SetDeviceMode(FTDeviceMode.device_synchronizing)
                    End If
                    sync_progress.Value = e.ProgressPercentage
                    device_status_caption.Text = ModuleGetStrings.GetString(Me.Name, "Synchronizing") & "..."
                    Me.Text = sync_progress.Value.ToString() & ModuleGetStrings.GetString(Me.Name, "PercentDone") & " - " & ModuleGetStrings.GetString(Me.Name, "Me.Text")
                End If
                Me.Invalidate()
                ' Pumps pending window messages so the invalidated form repaints while the sync is
                ' still running.
                Application.DoEvents()
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

#Region "Popup show icon"
    Private Sub PopupMenuTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuTimer.Tick
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New EventHandler(AddressOf PopupMenuTimer_Tick), New Object() {sender, e})
                Return
            End If

            ' Stopping the timer first makes each Start open the menu once.
            PopupMenuTimer.Stop()
            ' Calls NotifyIcon's non-public ShowContextMenu to open the tray menu as a right-click
            ' would. Where the member is absent (Mono), the menu opens at the pointer instead.
            Dim MethodToReflect As System.Reflection.MethodInfo = GetType(System.Windows.Forms.NotifyIcon).GetMethod("ShowContextMenu", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
            If MethodToReflect Is Nothing Then
                TrayMenuStrip.Show(Cursor.Position, ToolStripDropDownDirection.AboveLeft)
            Else
                MethodToReflect.Invoke(NotifyIcon1, Nothing)
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub
#End Region

#Region "Button shortcuts"


    Private Sub btn_netbook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_netbook.Click
        Try
            Dim dirinf = My.Computer.FileSystem.Drives.Count
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Reacts to a media change by finding the context-menu item whose FTDrive has the same drive
    ''' letter. It then raises DriveWatcher_DriveStateChanged only when the drive's connected or
    ''' absent state differs from the cached one.
    ''' </summary>
    Private Sub MediaEvent_MediaChanged(ByVal sender As Object, ByVal driveInfo As System.IO.DriveInfo) Handles MediaEvent.MediaChanged
        Try

            If Me.InvokeRequired Then
                Me.Invoke(New MediaWatcherEventHandler(AddressOf MediaEvent_MediaChanged), New Object() {sender, driveInfo})
                Return
            End If

            Dim DriveID = FTDrive.GetDriveLetter(driveInfo)
            For Each item As ToolStripItem In btn_netbook.ContextMenuStrip.Items
                Try
                    Dim DriveInContext = TryCast(item.Tag, FTDrive)
                    If DriveInContext IsNot Nothing AndAlso DriveInContext.DriveLetter = DriveID Then
                        Dim DriveState, LastEventDriveState As FTDriveReadinessStatus
                        ' LastEventDriveState comes from the live DriveStatus and DriveState from
                        ' DriveCachedStatus. Each is reduced to two groups: readonly and writable
                        ' count as present, while connected and disconnected count as absent.
                        Select Case DriveInContext.DriveStatus
                            Case FTDriveReadinessStatus.device_drive_readonly,
                                 FTDriveReadinessStatus.device_drive_writable
                                LastEventDriveState = FTDriveReadinessStatus.device_drive_readonly
                            Case FTDriveReadinessStatus.device_drive_connected,
                                 FTDriveReadinessStatus.device_drive_disconnected
                                LastEventDriveState = FTDriveReadinessStatus.device_drive_disconnected
                        End Select
                        Select Case DriveInContext.DriveCachedStatus
                            Case FTDriveReadinessStatus.device_drive_readonly,
                                 FTDriveReadinessStatus.device_drive_writable
                                DriveState = FTDriveReadinessStatus.device_drive_readonly
                            Case FTDriveReadinessStatus.device_drive_connected,
                                 FTDriveReadinessStatus.device_drive_disconnected
                                DriveState = FTDriveReadinessStatus.device_drive_disconnected
                        End Select
                        ' For example, a cached status of writable with a live status of
                        ' disconnected gives different groups. The cache is then updated and a
                        ' Disconnected event is raised. A cached connected with a live readonly
                        ' raises Connected.
                        If DriveState <> LastEventDriveState Then
                            DriveInContext.DriveCachedStatus = DriveInContext.DriveStatus

                            DriveWatcher_DriveStateChanged(sender, New FTDriveWatcherEventArgs(CType(IIf(LastEventDriveState = FTDriveReadinessStatus.device_drive_disconnected, _
                                                                  FTDriveState.Disconnected, FTDriveState.Connected), FTDriveState), driveInfo))
                        End If
                    End If
                Catch
                End Try
            Next

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Saves the main settings on each tick, on the UI thread.
    ''' </summary>
    Private Sub TimerSaveSettings_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerSaveSettings.Tick
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New EventHandler(AddressOf TimerSaveSettings_Tick), New Object() {sender, e})
                Return
            End If


            SaveMainSettings()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "Delayed load"
    Private Sub TimerDelayedLoad_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerDelayedLoad.Tick
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New EventHandler(AddressOf TimerDelayedLoad_Tick), New Object() {sender, e})
                Return
            End If
            ' Stopping the timer before DoLoad makes the delayed load run once, even if DoLoad
            ' takes longer than the interval.
            TimerDelayedLoad.Stop()
            DoLoad()

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The ShowDeletionWarning flag is cleared and saved before the form opens, so the warning
    ''' appears once until that setting is set again. A new form is created only when none is open,
    ''' and it opens non-modally with this form as its owner.
    ''' </summary>
    Private Sub ShowFilesWereDeletedMessage(Optional ByVal DisableFutureWarnings As Object = True)
        Try
            Dim Settings As FTMainSettings = FTMainSettings.Default
            If Settings.ShowDeletionWarning Then
                Settings.ShowDeletionWarning = False
                Settings.Save()
                If DeletionWarningForm Is Nothing Then
                    DeletionWarningForm = New FTDeletionWarningForm
                    DeletionWarningForm.Show(Me)
                End If
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub DeletionWarningForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles DeletionWarningForm.FormClosing

        Try
            If Me.InvokeRequired Then
                Me.Invoke(New EventHandler(AddressOf DeletionWarningForm_FormClosing), New Object() {sender, e})
                Return
            End If
            ' Clearing the reference lets the next deletion notice create a fresh warning form.
            DeletionWarningForm.Dispose()
            DeletionWarningForm = Nothing

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the checked state of the folder list to both immediate modes, once per Start of the
    ''' timer.
    ''' </summary>
    Private Sub TimerSwitchImmediateMode_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerSwitchImmediateMode.Tick
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New EventHandler(AddressOf TimerSwitchImmediateMode_Tick), New Object() {sender, e})
                Return
            End If

            TimerSwitchImmediateMode.Stop()
            ' The item at the Outlook data type's index alone decides whether Outlook immediate
            ' mode is enabled or disabled.
            If AllFolders.Items.Item(CInt(FTSyncDataType.sync_data_outlook)).Checked Then
                EnableOutlookImmediateMode(True)
            Else
                DisableOutlookImmediateMode()
            End If
            Dim isHaveActiveItems As Boolean = False
            ' The loop starts at index 1, so the first list item is left out of the files check.
            ' The first checked item enables files immediate mode once and ends the loop. For
            ' example, with 7 items and only index 3 checked, one enable call is made. If no item
            ' from index 1 up is checked, files immediate mode is disabled.
            For N As Integer = 1 To AllFolders.Items.Count - 1
                If AllFolders.Items.Item(N).Checked Then
                    isHaveActiveItems = True
                    EnableFilesImmediateMode(True)
                    Exit For
                End If
            Next
            If isHaveActiveItems = False Then
                DisableFilesImmediateMode()
            End If


        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

End Class
