' Keeps the main form's drive selector, status panel and menus in step with the drives attached to
' the machine and with the stored partnership state. Drive-watcher notifications arrive on another
' thread and are marshalled onto the UI thread. They rebuild the drive drop-down menu and then
' pick an active drive through SetLastActiveDrive, which hands the chosen drive to OnDriveSelected
' or falls back to a disconnected or not-initialized state. SetDeviceMode turns a device mode into
' captions, icons and enabled flags, and records that mode in CurrentDeviceMode for the other
' handlers to test. Menu items carry their FTDrive in Tag, and every drive lookup here works by
' reading those tags.
#Region " Imports "

Imports System
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.IO.Compression

Imports Plug2Sync.ModuleMains
Imports Plug2Sync.ModuleGetStrings
Imports JaldaRel.CustomUI
Imports JaldaRel.Log
Imports JaldaRel.Utils
Imports JaldaRel.Utils.DriveMonitor
Imports JaldaRel.FileSynchronization



#End Region

Partial Public Class FTMainForm
    Inherits System.Windows.Forms.Form


#Region " Private Procedures"

    ''' <summary>
    ''' Chooses the drive letter to activate: an explicit newDrive wins, otherwise the letter stored
    ''' for the last synchronized drive, otherwise the first USB drive in the menu. For example,
    ''' with no argument and no stored letter, menu drives C: (fixed) and F: (USB) give F:. The
    ''' letter is then matched against the menu's FTDrive tags. A hit is activated; a miss leaves
    ''' ActiveDrive cleared and the mode set from the partnership state. The menu is read as it
    ''' stands, so ListDrives should run first for it to reflect current drives.
    ''' </summary>
    Private Sub SetLastActiveDrive(Optional ByRef newDrive As String = "", Optional ByRef autoSync As Boolean = True)
        Dim DriveModel = String.Empty
        Dim DriveLetter = String.Empty
        Dim foundDrive As FTDrive = Nothing

        '
        ' Get information for the active drive
        '
        GetLastSyncDriveInfo(LastDriveID, DriveLetter, DriveModel)

        '
        ' If we have a new drive to set then use it
        '
        If Not String.IsNullOrEmpty(newDrive) Then
            DriveLetter = newDrive

        ElseIf (String.IsNullOrEmpty(DriveLetter)) Then
            '
            ' If the drive letter is not present then search a flash drive.
            '
            For Each menuItem As ToolStripItem In Me.btn_netbook.ContextMenuStrip.Items
                Dim drive As FTDrive = TryCast(menuItem.Tag, FTDrive)

                '
                ' Take the letter of the first flash drive
                '
                If ((drive IsNot Nothing) AndAlso drive.IsUsb) Then
                    DriveLetter = drive.DriveLetter
                    Exit For
                End If
            Next
        End If

        ' Exact string comparison: the stored or supplied letter must be in the same form as
        ' FTDrive.DriveLetter, or no item matches and the drive is treated as absent.
        For Each menuItem As ToolStripItem In Me.btn_netbook.ContextMenuStrip.Items
            Dim drive As FTDrive = TryCast(menuItem.Tag, FTDrive)

            '
            ' Set this drive as current
            '
            If ((drive IsNot Nothing) AndAlso ((drive.DriveLetter) = DriveLetter)) Then
                foundDrive = drive
                Exit For
            End If
        Next

        '
        ' If we have no matching drive then reset the dialog state
        ' into device_disconnected or device_not_initialized mode.
        '
        If foundDrive IsNot Nothing Then
            ' OnDriveSelected takes a clicked menu item whose Tag holds the drive, so a throwaway
            ' item is built to reuse the same selection path as a user click; it is disposed once
            ' the handler returns.
            Dim menuItem As New System.Windows.Forms.ToolStripMenuItem
            menuItem.Tag = foundDrive
            OnDriveSelected(menuItem, New System.EventArgs)
            menuItem.Dispose()
        Else
            ActiveDrive = Nothing

            ' Not initialized when there is no letter to show or the last drive ID has no
            ' established partnership. Otherwise the partnered drive is simply absent, so its ID
            ' is kept in DisconnectedDriveID and LoadMainSettings runs after the mode switch.
            If String.IsNullOrEmpty(DriveLetter) Or (Not IsEstablished(LastDriveID)) Then
                SetDeviceMode(FTDeviceMode.device_not_initialized)
            Else
                SetDeviceMode(FTDeviceMode.device_disconnected)
                DisconnectedDriveID = LastDriveID
                LoadMainSettings()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Function removes all disconected drives from drive list and add new connected drives. 
    ''' </summary>
    Private Sub ListDrives()
        Dim drives() As FTDrive
        Dim drive As FTDrive

        With Me.btn_netbook.ContextMenuStrip
            .Items.Clear()

            ' Menu layout is fixed: the safe-remove item (enabled as Actions > Safely Remove) comes
            ' first, then a separator, then one item per drive with its FTDrive in Tag.
            With .Items.Add(MenuSafeRemove.Text)
                ' Enabled is copied from MenuSafeRemove at build time; this drop-down entry is a
                ' separate item, not MenuSafeRemove itself.
                .Enabled = MenuSafeRemove.Enabled
                AddHandler .Click, AddressOf MenuSafeRemove_Click
            End With

            ' WinForms turns an added item with the text "-" into a separator.
            .Items.Add("-")

            drives = DriveWatcher.GetDriveList()

            For Each drive In drives
                ' Each drive item is labelled by GetVolumeName with DriveExtension and tagged with
                ' its FTDrive. SetLastActiveDrive, the drive-state handler and
                ' RemoveDriveFromDriveList read that tag, and OnDriveSelected receives the item as
                ' sender.
                With .Items.Add(drive.GetVolumeName(DriveExtension))
                    .Image = drive.DriveSmallIcon.ToBitmap()
                    .Tag = drive
                    AddHandler .Click, AddressOf OnDriveSelected
                End With
            Next
        End With
    End Sub


    ''' <summary>
    ''' Returns True only when the registry value is read successfully and equals 1. A missing
    ''' value, any other number, or an exception (which is logged) gives False.
    ''' </summary>
    Private Function SkipOutlookChecking() As Boolean
        SkipOutlookChecking = False
        Try
            Dim Value As Integer = 0
            If ModuleMains.ReadRegistryValue(1, "Software\braveBex\Plug2Sync", "SkipOutlookChecking", Value) Then
                If Value = 1 Then
                    Return True
                End If
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reports whether a messaging session can log on, by creating a Redemption RDOSession and
    ''' calling Logon. It returns True when the registry skip flag is set, or when the session
    ''' starts logged off and Logon leaves it logged on. A session already logged on, or any
    ''' exception, leaves the result False. The Finally block logs off any logged-on session and
    ''' releases the COM object after the attempt.
    ''' </summary>
    Private Function GetIsOutlookInitialized() As Boolean

        Dim RDOSession As Redemption.RDOSession = Nothing
        GetIsOutlookInitialized = False
        Try
            If SkipOutlookChecking() Then
                Return True
            End If
            RDOSession = New Redemption.RDOSession
            If RDOSession IsNot Nothing Then
                If RDOSession.LoggedOn = False Then
                    RDOSession.Logon()
                    If RDOSession.LoggedOn = True Then
                        GetIsOutlookInitialized = True
                    End If
                End If
            End If
        Catch ex As Exception
        Finally
            Try
                If RDOSession IsNot Nothing Then
                    If RDOSession.LoggedOn = True Then
                        RDOSession.Logoff()
                    End If
                End If
            Catch ex As Exception
            End Try
            ReleaseComObject(RDOSession)
            RDOSession = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Maps a sync data type to its flag in FTMainSettings.Default; a type without a case returns
    ''' False. The result is typed Object, so callers get the setting value boxed.
    ''' </summary>
    Private Function GetCheckBoxStatus(ByVal Index As FTSyncDataType) As Object
        Dim Settings As FTMainSettings
        Settings = FTMainSettings.Default
        Select Case Index
            Case FTSyncDataType.sync_data_outlook
                Return Settings.Outlook

            Case FTSyncDataType.sync_data_docs
                Return Settings.MyDocuments

            Case FTSyncDataType.sync_data_favs
                Return Settings.MyFavorites

            Case FTSyncDataType.sync_data_music
                Return Settings.MyMusic

            Case FTSyncDataType.sync_data_other
                Return Settings.OtherFolders

            Case FTSyncDataType.sync_data_pics
                Return Settings.MyPictures

            Case FTSyncDataType.sync_data_video
                Return Settings.MyVideos

            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Applies a device mode to the form: tray icon, captions, hint, sync button, menu items and
    ''' drive button. CurrentDeviceMode is stored before any control is touched, so it holds the new
    ''' mode even when an update throws and the Catch only logs. The connected, not-ready and
    ''' synchronizing cases read ActiveDrive, so it must be set before those modes are requested.
    ''' </summary>
    Public Sub SetDeviceMode(ByVal deviceMode As FTDeviceMode)
        CurrentDeviceMode = deviceMode
        Try
            Select Case deviceMode
                Case FTDeviceMode.device_connected
                    If TrayIcon IsNot Nothing Then
                        TrayIcon.SetIcon(IconIndex.Disconnected)
                    End If

                    Dim intLastSynchronized As Long = 0

                    sync_progress.Visible = False
                    device_last_sync_caption.Visible = False
                    AllFolders.Enabled = True
                    OptionsToolStripMenuItem.Enabled = True
                    device_name_caption.Text = ActiveDrive.GetVolumeName(DriveExtension)

                    hint.StopBlinking()

                    Dim Plug2SyncId As String

                    Plug2SyncId = ActiveDrive.DrivePlug2SyncID

                    ' Shows Connected only when the drive is ready and its ID has an established
                    ' partnership. A ready but unpartnered drive, or one that is not ready, gets
                    ' the establish-partnership caption and the click-sync hint instead.
                    If ActiveDrive.DriveStatus = FTDriveReadinessStatus.drive_ready And IsEstablished(Plug2SyncId) Then
                        device_status_caption.Text = GetString(Me.Name, "Connected")
                        hint.Text = ""
                    Else
                        device_status_caption.Text = GetString(Me.Name, "ReadyToEstablishPartnership")
                        hint.Text = GetString(Me.Name, "ClickSyncNow")
                    End If

                    '------------------------------------------------------------

                    btn_sync.Image = My.Resources.syncnow_48x48
                    btn_sync.Text = GetString(Me.Name, "SyncNow")

                    hint.ForeColor = Color.Black
                    hint.Bold = False

                    pic_wait.Visible = False
                    btn_sync.Enabled = True

                    SyncToolStripMenuItem.Enabled = True
                    StopSyncToolStripMenuItem1.Enabled = False
                    LeftSyncNowToolStripMenuItem.Enabled = True
                    RightSyncNowToolStripMenuItem.Enabled = True

                    btn_netbook.Enabled = True
                    If ActiveDrive.IsUsb Then
                        MenuSafeRemove.Enabled = True
                        MenuSafeRemoveEnabledChanged()
                    Else
                        MenuSafeRemove.Enabled = False
                        MenuSafeRemoveEnabledChanged()
                    End If

                    If IsEstablished(Plug2SyncId) = True Then

                        device_last_sync_caption.Visible = True

                        GetLastSyncStatus(Plug2SyncId, intLastSynchronized)

                        ' A stopped or failed SyncStatus overrides the timestamp. Otherwise a
                        ' positive last-sync value is formatted by SetSyncTime, and zero or less
                        ' shows the never-synced text.
                        If SyncStatus = FTMainSync.FTSyncStatus.SyncStopped Then
                            device_last_sync_caption.Text = GetString(Me.Name, "SynchronizationStopped")
                        ElseIf SyncStatus = FTMainSync.FTSyncStatus.SyncFailed Then
                            device_last_sync_caption.Text = GetString(Me.Name, "SynchronizationFailed")
                        Else

                            If intLastSynchronized > 0 Then
                                SetSyncTime(intLastSynchronized)
                            Else
                                device_last_sync_caption.Text = GetString(Me.Name, "LastSync") + Environment.NewLine + GetString(Me.Name, "LastSyncNever")
                            End If

                        End If

                    End If

                    ' When GetSyncIcon returns Nothing, the current NotifyIcon1 icon is left as it
                    ' is.
                    Dim syncIcon As Icon = GetSyncIcon(IconIndex.Disconnected)

                    If syncIcon IsNot Nothing Then
                        Me.NotifyIcon1.Icon = syncIcon
                    End If
                ' The drive is present but unusable: everything that would start a sync or open
                ' options is disabled, while the drive button stays enabled so another drive can
                ' be chosen.
                Case FTDeviceMode.device_connected_not_ready
                    If TrayIcon IsNot Nothing Then
                        TrayIcon.SetIcon(IconIndex.Disconnected)
                    End If

                    sync_progress.Visible = False
                    device_last_sync_caption.Visible = True
                    AllFolders.Enabled = False
                    OptionsToolStripMenuItem.Enabled = False
                    device_name_caption.Text = ActiveDrive.GetVolumeName(DriveExtension)
                    device_status_caption.Text = GetString(Me.Name, "DriveNotReady")
                    device_last_sync_caption.Visible = False

                    MenuSafeRemove.Enabled = False
                    MenuSafeRemoveEnabledChanged()

                    btn_sync.Image = My.Resources.syncnow_48x48
                    btn_sync.Text = GetString(Me.Name, "SyncNowEx")
                    hint.ForeColor = Color.Black
                    hint.Bold = False
                    pic_wait.Visible = False
                    btn_sync.Enabled = False
                    SyncToolStripMenuItem.Enabled = False
                    StopSyncToolStripMenuItem1.Enabled = False
                    LeftSyncNowToolStripMenuItem.Enabled = False
                    RightSyncNowToolStripMenuItem.Enabled = False

                    btn_netbook.Enabled = True

                    hint.StopBlinking()
                    hint.Text = GetString(Me.Name, "DriveCantBeUsed")

                    Dim syncIcon As Icon = GetSyncIcon(IconIndex.Disconnected)

                    If syncIcon IsNot Nothing Then
                        Me.NotifyIcon1.Icon = syncIcon
                    End If

                ' During a sync the drive button is disabled so the active drive cannot be
                ' switched, and the sync button becomes a stop button. The hint names the drive in
                ' red bold text, warning not to unplug it.
                Case FTDeviceMode.device_synchronizing
                    If TrayIcon IsNot Nothing Then
                        TrayIcon.SetIcon(IconIndex.Syncing)
                    End If
                    device_status_caption.Text = GetString(Me.Name, "Synchronizing") + "..."
                    device_last_sync_caption.Visible = False
                    sync_progress.Visible = True
                    sync_progress.BringToFront()
                    MenuSafeRemove.Enabled = False
                    MenuSafeRemoveEnabledChanged()
                    pic_wait.Visible = True
                    AllFolders.Enabled = False
                    OptionsToolStripMenuItem.Enabled = False
                    device_name_caption.Text = ActiveDrive.GetVolumeName(DriveExtension)
                    hint.Text = GetString(Me.Name, "DoNotUnplugThe") + " " + Me.device_name_caption.Text

                    hint.ForeColor = Color.Red
                    hint.Bold = True

                    btn_netbook.Image = ActiveDrive.DriveLargeIcon.ToBitmap()
                    btn_netbook.Enabled = False

                    btn_sync.Image = My.Resources.stopsync_48x48
                    btn_sync.Text = GetString(Me.Name, "StopSyncEx")
                    btn_sync.Enabled = True

                    SyncToolStripMenuItem.Enabled = False
                    StopSyncToolStripMenuItem1.Enabled = True
                    LeftSyncNowToolStripMenuItem.Enabled = False
                    RightSyncNowToolStripMenuItem.Enabled = False

                ' The remembered drive is absent. The caption is rebuilt from the stored last-sync
                ' info, so model "Stick" and letter "F:" give "Stick (F:)", and the last-sync time
                ' is shown only when it is non-zero.
                Case FTDeviceMode.device_disconnected
                    If TrayIcon IsNot Nothing Then
                        TrayIcon.SetIcon(IconIndex.Disconnected)
                    End If

                    Dim intLastSynchronized As Long = 0

                    sync_progress.Visible = False
                    device_last_sync_caption.Visible = True
                    AllFolders.Enabled = False
                    OptionsToolStripMenuItem.Enabled = False

                    hint.ForeColor = Color.Black
                    hint.Bold = False

                    hint.StopBlinking()

                    MenuSafeRemove.Enabled = False
                    MenuSafeRemoveEnabledChanged()

                    pic_wait.Visible = False
                    btn_sync.Image = My.Resources.syncnow_48x48
                    btn_sync.Text = GetString(Me.Name, "SyncNowEx")
                    btn_sync.Enabled = False

                    SyncToolStripMenuItem.Enabled = False
                    StopSyncToolStripMenuItem1.Enabled = False
                    LeftSyncNowToolStripMenuItem.Enabled = False
                    RightSyncNowToolStripMenuItem.Enabled = False

                    btn_netbook.Enabled = True
                    btn_netbook.Image = My.Resources.nodrive

                    Dim Plug2SyncId As String
                    Dim DriveLetter As String
                    Dim DriveModel As String

                    Plug2SyncId = String.Empty
                    DriveModel = String.Empty
                    DriveLetter = String.Empty

                    ' The info comes from the stored last-sync record rather than ActiveDrive,
                    ' which SetLastActiveDrive has set to Nothing before entering this mode.
                    GetLastSyncDriveInfo(Plug2SyncId, DriveLetter, DriveModel)
                    GetLastSyncStatus(Plug2SyncId, intLastSynchronized)

                    btn_netbook.Text = DriveLetter

                    Dim syncIcon As Icon = GetSyncIcon(IconIndex.NoDrive)

                    If syncIcon IsNot Nothing Then
                        Me.NotifyIcon1.Icon = syncIcon
                    End If

                    device_name_caption.Text = String.Format("{0} ({1})", DriveModel, DriveLetter)

                    If intLastSynchronized <> 0 Then
                        SetSyncTime(intLastSynchronized)
                    End If

                    hint.Text = GetString(Me.Name, "PleasePlugIn")
                    device_status_caption.Text = GetString(Me.Name, "NotConnected")

                ' No partnered drive is known. Besides disabling sync, the safe-remove text is
                ' reset and the captions show the no-partnership and please-plug-in messages.
                Case FTDeviceMode.device_not_initialized
                    If TrayIcon IsNot Nothing Then
                        TrayIcon.SetIcon(IconIndex.Disconnected)
                    End If

                    sync_progress.Visible = False
                    device_last_sync_caption.Visible = True
                    AllFolders.Enabled = False
                    OptionsToolStripMenuItem.Enabled = False

                    hint.ForeColor = Color.Black
                    hint.Bold = False

                    hint.StopBlinking()

                    pic_wait.Visible = False
                    btn_sync.Image = My.Resources.syncnow_48x48
                    btn_sync.Text = GetString(Me.Name, "SyncNowEx")
                    btn_sync.Enabled = False

                    SyncToolStripMenuItem.Enabled = False
                    StopSyncToolStripMenuItem1.Enabled = False
                    LeftSyncNowToolStripMenuItem.Enabled = False
                    RightSyncNowToolStripMenuItem.Enabled = False

                    btn_netbook.Enabled = True
                    btn_netbook.Image = My.Resources.nodrive
                    btn_netbook.Text = GetString(Me.Name, "NoDrive")

                    Dim syncIcon As Icon = GetSyncIcon(IconIndex.NoDrive)

                    If syncIcon IsNot Nothing Then
                        Me.NotifyIcon1.Icon = syncIcon
                    End If

                    With MenuSafeRemove
                        .Text = GetString(Me.Name, "SafelyRemoveDrive")
                        .Enabled = False
                    End With


                    device_name_caption.Text = GetString(Me.Name, "NoPartnership")

                    device_last_sync_caption.Visible = False
                    hint.Text = GetString(Me.Name, "PleasePlugIn")
                    device_status_caption.Text = GetString(Me.Name, "NotConnected")

            End Select
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles visibility: the right side is a comparison, so Visible becomes True when it was
    ''' False and False when it was True.
    ''' </summary>
    Private Sub BlinkHint()
        hint.Visible = hint.Visible = False
    End Sub

    ''' <summary>
    ''' Loads every localized caption through GetString, keyed by this form's Name and the control
    ''' name. Location_Descriptions must already have at least seven slots, filled at indices 0 to
    ''' 6. A failure is logged and replaced by a generic exception whose message says it is already
    ''' logged, so callers need not log it again.
    ''' </summary>
    Private Sub FillTexts()
        Try

            Me.Text = GetString(Me.Name, "Me.Text")

            MenuSafeRemove.Text = GetString(Me.Name, "SafelyRemoveDrive")
            CloseminimizeToTrayToolStripMenuItem.Text = GetString(Me.Name, "CloseminimizeToTrayToolStripMenuItem.Text")
            ExitToolStripMenuItem1.Text = GetString(Me.Name, "ExitToolStripMenuItem1.Text")
            ToolsToolStripMenuItem.Text = GetString(Me.Name, "ToolsToolStripMenuItem.Text")
            ShowIconInTrayToolStripMenuItem.Text = GetString(Me.Name, "ShowIconInTrayToolStripMenuItem.Text")
            OptionsToolStripMenuItem.Text = GetString(Me.Name, "OptionsToolStripMenuItem.Text")
            ActionsToolStripMenuItem.Text = GetString(Me.Name, "ActionsToolStripMenuItem.Text")
            SyncToolStripMenuItem.Text = GetString(Me.Name, "SyncToolStripMenuItem.Text")
            StopSyncToolStripMenuItem1.Text = GetString(Me.Name, "StopSyncToolStripMenuItem1.Text")
            RightSyncNowToolStripMenuItem.Text = GetString(Me.Name, "RightSyncNowToolStripMenuItem.Text")
            LeftSyncNowToolStripMenuItem.Text = GetString(Me.Name, "LeftSyncNowToolStripMenuItem.Text")
            mnu_help.Text = GetString(Me.Name, "mnu_help.Text")
            ReportAProblemToolStripMenuItem.Text = GetString(Me.Name, "ReportAProblemToolStripMenuItem.Text")
            Plug2SynchelpToolStripMenuItem.Text = GetString(Me.Name, "Plug2SynchelpToolStripMenuItem.Text")
            ActivateToolStripMenuItem.Text = GetString(Me.Name, "ActivateToolStripMenuItem.Text")
            AboutToolStripMenuItem.Text = GetString(Me.Name, "AboutToolStripMenuItem.Text")
            device_name_caption.Text = GetString(Me.Name, "device_name_caption.Text")
            device_status_caption.Text = GetString(Me.Name, "device_status_caption.Text")
            device_last_sync_caption.Text = GetString(Me.Name, "device_last_sync_caption.Text")
            btn_sync.Text = GetString(Me.Name, "btn_sync.Text")
            OpenPlug2SyncToolStripMenuItem.Text = GetString(Me.Name, "OpenPlug2SyncToolStripMenuItem.Text")
            RemovePlug2SyncIconToolStripMenuItem.Text = GetString(Me.Name, "RemovePlug2SyncIconToolStripMenuItem.Text")
            StopSyncToolStripMenuItem.Text = GetString(Me.Name, "StopSyncToolStripMenuItem.Text")
            SyncNowToolStripMenuItem.Text = GetString(Me.Name, "SyncNowToolStripMenuItem.Text")
            ExitToolStripMenuItem.Text = GetString(Me.Name, "ExitToolStripMenuItem.Text")
            NotifyIcon1.Text = GetString(Me.Name, "NotifyIcon1.Text")

            Location_Descriptions(0) = GetString(Me.Name, "Location_Descriptions0")
            Location_Descriptions(1) = GetString(Me.Name, "Location_Descriptions1")
            Location_Descriptions(2) = GetString(Me.Name, "Location_Descriptions2")
            Location_Descriptions(3) = GetString(Me.Name, "Location_Descriptions3")
            Location_Descriptions(4) = GetString(Me.Name, "Location_Descriptions4")
            Location_Descriptions(5) = GetString(Me.Name, "Location_Descriptions5")
            Location_Descriptions(6) = GetString(Me.Name, "Location_Descriptions6")



        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in CMainForm_FillTexts()")
        End Try
    End Sub

#End Region

#Region " Protected WndProc"

    ''' <summary>
    ''' Hides the window instead of minimizing it when the system minimize command arrives. Exits
    ''' the application when an end-session message carries ENDSESSION_CLOSEAPP in lParam. Other
    ''' messages go to DriveWatcher.WndProc and then the base handler. DebuggerStepThrough makes the
    ''' debugger step over this method, which runs for every window message. The untyped Catch keeps
    ''' any exception from leaving the window procedure.
    ''' </summary>
    <DebuggerStepThrough()>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Try
            If m.Msg = WM_SYSCOMMAND Then
                ' Intercept System Command
                If m.WParam.ToInt32().CompareTo(SC_MINIMIZE) = 0 Then
                    ' Intercept Minimize
                    m.Result = IntPtr.Zero
                    HideMainWindow()
                    ' Setting Result and returning before MyBase.WndProc keeps the default
                    ' minimize from running; this message also never reaches DriveWatcher.
                    Exit Sub
                End If
            End If
            If m.Msg = WM_QUERYENDSESSION Or m.Msg = WM_ENDSESSION Then
                ' lParam is converted to a string and then to a Double for the comparison. If
                ' ExitApplication returns, the message still falls through to the watcher and the
                ' base handler.
                If CDbl(m.LParam.ToString) = ENDSESSION_CLOSEAPP Then
                    ExitApplication()
                End If
            End If


            If DriveWatcher IsNot Nothing Then
                DriveWatcher.WndProc(m)
            End If

            MyBase.WndProc(m)
        Catch
        End Try
    End Sub

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Reacts to drive-watcher notifications on the UI thread. A ready drive rebuilds the menu, may
    ''' raise a balloon offering partnership for an unpartnered non-CD drive, and may become the
    ''' active drive. An updating drive stops immediate mode. A removed drive rebuilds the menu and,
    ''' if it was the active one, clears it and lets SetLastActiveDrive choose again. Errors,
    ''' including those from Invoke, are logged and not rethrown.
    ''' </summary>
    Private Sub DriveWatcher_DriveStateChanged(ByVal sender As Object, ByVal e As FTDriveWatcherEventArgs) Handles DriveWatcher.DriveStateChanged
        ' Upper bound 1 gives two slots, for sender and e, matching the handler signature that
        ' Invoke calls back with.
        Dim args(1) As Object
        Dim selecteditem As System.Windows.Forms.ToolStripItem
        Dim drive As FTDrive
        Dim drive2 As FTDrive = Nothing
        Try
            If Me.InvokeRequired = True Then

                args(0) = sender
                args(1) = e

                ' This hops to the UI thread. Invoke blocks the watcher thread until this handler
                ' has run there with the same sender and e.
                Me.Invoke(New System.EventHandler(AddressOf DriveWatcher_DriveStateChanged), args)

            Else
                'This is fully plugged in drive
                If e.DriveState = FTDriveState.drive_ready Then
                    'We have fully plugged in drive
                    drive2 = Nothing
                    'Load new drive into DriveList
                    ListDrives()

                    ' No partnership balloon is raised while a sync is running.
                    If CurrentDeviceMode <> FTDeviceMode.device_synchronizing Then

                        For Each selecteditem In btn_netbook.ContextMenuStrip.Items

                            drive = TryCast(selecteditem.Tag, FTDrive)

                            ' Matching is by full root path, so a menu item and the event refer to
                            ' the same drive only when their root strings are identical.
                            If drive IsNot Nothing AndAlso drive.DriveInfo.RootDirectory.FullName = e.DriveInfo.RootDirectory.FullName Then
                                Dim lastsyncID As String
                                Dim strBody As String

                                lastsyncID = drive.DrivePlug2SyncID
                                drive2 = drive

                                'We have found our synchronizedDevice
                                If IsEstablished(lastsyncID) = False And drive.DriveInfo.DriveType <> IO.DriveType.CDRom Then
                                    ' Requests a 30000 ms balloon and keeps the drive in the tray
                                    ' icon's Tag. Only the first matching unpartnered drive is
                                    ' announced.
                                    With Me.NotifyIcon1
                                        ' Select a Drive
                                        strBody = "The drive " + selecteditem.Text + " has been detected. Click here if you want to establish synchronization with it."
                                        .ShowBalloonTip(30000, "Plug2Sync", strBody, ToolTipIcon.Info)
                                        .Tag = drive
                                    End With
                                    Exit For
                                End If
                            End If

                        Next

                    End If

                    ' There are three outcomes. With no active drive in disconnected mode, the new
                    ' drive is activated only if it is partnered. With no active drive in any
                    ' other mode, the new drive is handed to SetLastActiveDrive. With an active
                    ' drive, the new one takes over only if the new one is partnered and the
                    ' current one is not.
                    If ActiveDrive Is Nothing Then
                        'We haven't synchronized or synchronize any device
                        If CurrentDeviceMode = FTDeviceMode.device_disconnected Then
                            'We have synchronized device that is disconnected right now - start synchronization again
                            If IsEstablished(drive2.DrivePlug2SyncID) = True Then
                                ' GetDriveLetter gives the whole root ("E:" or a mount point), the
                                ' form compared with FTDrive.DriveLetter in SetLastActiveDrive.
                                SetLastActiveDrive(FTDrive.GetDriveLetter(e.DriveInfo))
                            End If
                        Else
                            SetLastActiveDrive(FTDrive.GetDriveLetter(e.DriveInfo))
                        End If
                    Else
                        ' For example, an active unpartnered E: and a newly plugged partnered F:
                        ' switch to F:. If E: is partnered, F: does not take over here.
                        If IsEstablished(drive2.DrivePlug2SyncID) = True And IsEstablished(ActiveDrive.DrivePlug2SyncID) = False Then
                            SetLastActiveDrive(FTDrive.GetDriveLetter(e.DriveInfo))
                        End If
                    End If


                ElseIf e.DriveState = FTDriveState.drive_ready_waiting Then
                    'Do something when we have plugged in the drive, but it is not ready to use yet (Usb)
                ElseIf e.DriveState = FTDriveState.drive_read_only Then
                    'This is for CD-ROMS

                ElseIf e.DriveState = FTDriveState.drive_updating Then
                    If Not ActiveDrive Is Nothing Then

                        'We stop synchronization timer and immediate synchronizer will be handled by waiting_for_user_action event
                        'This will be run only if immediate synchronization was running
                        DisableImmediateMode()

                    End If

                ElseIf e.DriveState = FTDriveState.drive_removed Then
                    'We unplugged some device. If it is the device that is currently connected disable synchronization
                    ListDrives()
                    ' The active drive is dropped when its root matches the removed one, or when
                    ' its own DriveInfo now reports NoRootDirectory, whichever drive the event
                    ' names.
                    If Not ActiveDrive Is Nothing Then

                        If e.DriveInfo.RootDirectory.FullName = ActiveDrive.DriveInfo.RootDirectory.FullName Or ActiveDrive.DriveInfo.DriveType = IO.DriveType.NoRootDirectory Then
                            'We unplugged synchronized device. 
                            'We stop synchronization timer and immediate synchronizer will be handled by waiting_for_user_action event
                            'This will be run only if immediate synchronization was running
                            DisableImmediateMode()
                            ' ActiveDrive is cleared before SetLastActiveDrive so that, with no
                            ' argument, it falls back to the stored letter or the first USB drive
                            ' in the freshly rebuilt menu. If neither is present, it ends in
                            ' disconnected or not-initialized mode.
                            ActiveDrive = Nothing
                            SetLastActiveDrive()
                        End If
                    End If
                End If


            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Removes the first drive item whose FTDrive root path equals rootDirName exactly; nothing
    ''' happens when none matches. Leaving the loop right after Remove avoids advancing an
    ''' enumeration over a collection that has just changed. The per-item Catch skips an item whose
    ''' drive information cannot be read and moves on to the next one.
    ''' </summary>
    Private Sub RemoveDriveFromDriveList(ByRef rootDirName As String)
        Dim menuItem As Windows.Forms.ToolStripItem
        For Each menuItem In Me.btn_netbook.ContextMenuStrip.Items
            Try
                Dim drive As FTDrive = TryCast(menuItem.Tag, FTDrive)

                If drive IsNot Nothing Then

                    If drive.DriveInfo.RootDirectory.FullName = rootDirName Then
                        btn_netbook.ContextMenuStrip.Items.Remove(menuItem)
                        Exit For
                    End If
                End If
            Catch
                'Item is not of type SFTDrive class
            End Try
        Next
    End Sub

End Class
