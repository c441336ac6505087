' Sets up the main form at startup and keeps its sync-type checkboxes in step with saved settings
' and the active drive's database. The Load handler either defers or calls DoLoad. DoLoad
' configures logging, initializes the licensing object through InitLib4Team, opens the local
' database, builds one list row per data type and starts drive watching. Choosing a drive in
' OnDriveSelected switches ActiveDrive, reloads the checkbox states through LoadMainSettings and
' restarts immediate mode, while the What-I-Sync dialogs write changes back through
' SaveMainSettings. FormClosing either hides the window or, for other close reasons, stops
' monitoring and syncing, saves and closes the database.
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.IO
Imports Microsoft.Win32
Imports System.Reflection
Imports JaldaRel.Helpers
Imports JaldaRel.Utils.DriveMonitor
Imports JaldaRel.CustomUI
Imports JaldaRel.Utils
Imports JaldaRel.FileSyncCommon
Imports JaldaRel.Database
Imports JaldaRel.DriveDatabase
Imports JaldaRel.ImmediateSynchronization_Files
Imports JaldaRel.Synchronization
Imports JaldaRel.Log
Imports JaldaRel.FileSynchronization
Imports JaldaRel.Licensing.Wrapper
Imports System.Data.SQLite


Partial Public Class FTMainForm
    Inherits System.Windows.Forms.Form


#Region "Immediate Mode"

    ''' <summary>
    ''' Created lazily on first read, so a read never returns Nothing; assigning Nothing only
    ''' discards the current agent, and the next read builds a fresh one.
    ''' </summary>
    Public Property ImmediateOutlookSyncAgent() As FTSyncAgent
        Get
            If _ImmediateOutlookSyncAgent Is Nothing Then
                _ImmediateOutlookSyncAgent = New FTSyncAgent
            End If
            Return _ImmediateOutlookSyncAgent
        End Get
        Set(ByVal value As FTSyncAgent)
            _ImmediateOutlookSyncAgent = value
        End Set
    End Property

    ''' <summary>
    ''' Follows the same lazy pattern as the mail agent: the getter creates an FTFileSyncAgent
    ''' whenever the backing field is Nothing.
    ''' </summary>
    Public Property ImmediateFileSyncAgent() As FTFileSyncAgent
        Get
            If _ImmediateFileSyncAgent Is Nothing Then
                _ImmediateFileSyncAgent = New FTFileSyncAgent
            End If
            Return _ImmediateFileSyncAgent
        End Get
        Set(ByVal value As FTFileSyncAgent)
            _ImmediateFileSyncAgent = value
        End Set
    End Property
#End Region

    Public ReadOnly Property IsBusy() As Boolean
        Get
            ' Or does not short-circuit, so reading IsBusy evaluates all three terms, creates the
            ' immediate mail agent if none exists yet, and needs MainSynchronizer to be set.
            Return (ImmediateOutlookSyncAgent.IsWorking Or
                    MainSynchronizer.IsBusy Or SyncStarted)
        End Get
    End Property

    ''' <summary>
    ''' Return current active drive letter
    ''' </summary>
    Public ReadOnly Property DeviceName() As String
        Get
            ' Unlike DeviceID, this reads ActiveDrive without a Nothing check, so it should be
            ' used only while a drive is active.
            Return ActiveDrive.DriveLetter
        End Get
    End Property

    ''' <summary>
    ''' Return current active Drive ID 
    ''' </summary>
    Public ReadOnly Property DeviceID() As String
        Get
            ' With no active drive the DisconnectedDriveID value is returned instead of throwing.
            If ActiveDrive Is Nothing Then
                Return DisconnectedDriveID
            Else
                Return ActiveDrive.DrivePlug2SyncID
            End If
        End Get
    End Property

#Region "Show What IsSync"
    ''' <summary>
    ''' Shows the mail sync dialog modally behind a wait screen. On OK it reinitializes the drive,
    ''' persists the checkbox states, copies the dialog's enabled flag into the mail row and
    ''' restarts immediate mode. When the drive's ID is established and UpdateManually is off, it
    ''' also starts a sync. Exceptions are swallowed, and the Finally block restores the layout, the
    ''' cursor and the flags.
    ''' </summary>
    Public Sub ShowWhatISyncOutlook()
        Dim mFTWaitScreen As FTWaitScreen = Nothing
        Try
            ' Set for as long as the dialog is up; it is cleared both after ShowDialog returns and
            ' in Finally, so an exception cannot leave it set.
            WhatISyncVisible = True

            mFTWaitScreen = New FTWaitScreen
            mFTWaitScreen.Show(Me)
            Cursor = Cursors.WaitCursor
            SuspendLayout()

            Dim mDevicePath As String
            mDevicePath = String.Empty
            If ActiveDrive IsNot Nothing Then
                mDevicePath = ActiveDrive.DriveInfo.RootDirectory.FullName
                mDevicePath = Path.Combine(mDevicePath, "Plug2Sync")
            End If
            ' The second argument is True for any activation state other than Activated, that is,
            ' for trial or expired copies.
            Dim mWhatISync As New FormSyncOutlookList(ActiveDrive.DriveLetter, GetActivationState <>
                                                 FTActivationState.Activated)

            mWhatISync.Initialize()
            ' Marks the wait screen as closable just before the modal dialog opens; the screen
            ' itself is hidden and disposed in Finally.
            mFTWaitScreen.ForceClose = True
            Dim mResult As DialogResult = mWhatISync.ShowDialog(Me)
            WhatISyncVisible = False

            If mResult = Windows.Forms.DialogResult.OK Then
                ActiveDrive.InitializeDrive()
                SaveMainSettings()
                ' ListLoading is raised around the programmatic Checked assignment and is lowered
                ' again in Finally in case the assignment throws.
                ListLoading = True

                AllFolders.Items(CInt(FTSyncDataType.sync_data_outlook)).Checked = mWhatISync.IsEnabled
                ListLoading = False
                ' Turns immediate mode off and back on so that it starts over after the selection
                ' change.
                DisableImmediateMode()
                EnableImmediateMode()
                ' A sync starts only for an active drive with a non-empty ID that IsEstablished
                ' accepts, and only when the user has not chosen manual updates.
                If ActiveDrive IsNot Nothing AndAlso
              Not String.IsNullOrEmpty(ActiveDrive.DrivePlug2SyncID) AndAlso
            (IsEstablished(ActiveDrive.DrivePlug2SyncID) And
            Not SettingsFormSettings.Default.UpdateManually) Then

                    StartSynchronization()
                End If
            End If
            mWhatISync.Dispose()

        Catch ex As Exception
        Finally
            ListLoading = False
            ResumeLayout()
            Cursor = Cursors.Default
            Refresh()
            ' The wait screen is hidden and disposed only if it is still visible at this point.
            If mFTWaitScreen IsNot Nothing Then
                If mFTWaitScreen.Visible Then
                    mFTWaitScreen.Hide()
                    mFTWaitScreen.Dispose()
                End If
            End If
            WhatISyncVisible = False

        End Try
    End Sub

    ''' <summary>
    ''' This subroutine shows a window which allow you to choose, what kind directories you want to sync.
    ''' </summary>
    ''' <param name="SyncType">Main CD type what has to sync.</param>
    Private Sub ShowWhatISyncWnd(ByVal SyncType As FTSyncDataType)
        ' Receives the system folder path for the chosen type; it becomes the dialog's RootPath.
        Dim HeaderLine As String = String.Empty
        Dim mFTWaitScreen As FTWaitScreen = Nothing

        Try
            WhatISyncVisible = True

            mFTWaitScreen = New FTWaitScreen
            mFTWaitScreen.Show(Me)
            Cursor = Cursors.WaitCursor
            SuspendLayout()

            '-- Get the default path
            HeaderLine = FTFileSyncFolders.GetFolderPath(CType(SyncDataTypes(CInt(SyncType)), FTFileSyncFolders.FTSpecialFolders))

            Dim mDevicePath As String

            mDevicePath = String.Empty
            ' Path.Combine joins the drive root and the fixed folder name, so a root of E:\ gives
            ' that name directly under E:\ with no doubled separator; with no drive the path stays
            ' empty.
            If ActiveDrive IsNot Nothing Then
                mDevicePath = ActiveDrive.DriveInfo.RootDirectory.FullName
                mDevicePath = Path.Combine(mDevicePath, "Plug2Sync")
            End If

            Dim mCustomFolders As FTCustomFolders
            ' Builds the custom-folder set from the user's saved paths for documents, music,
            ' pictures, videos and other folders.
            With SettingsFormCustomFolders.Default
                mCustomFolders = New FTCustomFolders("not_set", .MyDocsPath, .MyMusicPath, .MyPicsPath, .MyVideosPath, .MyOtherFoldersPath)

            End With

            Dim mWhatISync As FormSyncFolderList
            ' Stays False without an active drive; otherwise it holds IsEstablished for the
            ' drive's ID.
            Dim mConnected As Boolean = False
            If ActiveDrive IsNot Nothing Then
                mConnected = IsEstablished(ActiveDrive.DrivePlug2SyncID)
            End If


            ' SyncType indexes three parallel tables: Location_Descriptions for the caption,
            ' SyncDataTypes for the special folder, and AllFolders.Items for the check state. The
            ' enum values must therefore match the list positions built in DoLoad.
            mWhatISync = New FormSyncFolderList(Location_Descriptions(CInt(SyncType)),
                                             CType(SyncDataTypes(CInt(SyncType)), FTFileSyncFolders.FTSpecialFolders), ActiveDrive.DriveLetter,
                                             mDevicePath, mCustomFolders, GetActivationState <>
                                             FTActivationState.Activated, mConnected)

            mWhatISync.RootPath = HeaderLine

            ' The dialog starts from the row's current check state, so it opens showing whether
            ' this type is already enabled.
            mWhatISync.Initialize(AllFolders.Items(CInt(SyncType)).Checked)
            mFTWaitScreen.ForceClose = True

            Dim mResult As DialogResult = mWhatISync.ShowDialog(Me)
            WhatISyncVisible = False

            ' On OK the same sequence as in the mail dialog runs, but the dialog's result is
            ' written to the row for SyncType.
            If mResult = Windows.Forms.DialogResult.OK Then
                ActiveDrive.InitializeDrive()
                SaveMainSettings()
                ListLoading = True

                AllFolders.Items(CInt(SyncType)).Checked = mWhatISync.IsEnabled
                ListLoading = False
                DisableImmediateMode()
                EnableImmediateMode()
                If ActiveDrive IsNot Nothing AndAlso
                  Not String.IsNullOrEmpty(ActiveDrive.DrivePlug2SyncID) AndAlso
                (IsEstablished(ActiveDrive.DrivePlug2SyncID) And
                Not SettingsFormSettings.Default.UpdateManually) Then

                    StartSynchronization()
                End If
            End If
            mWhatISync.Dispose()

        Catch ex As Exception
        Finally

            ListLoading = False
            ResumeLayout()
            Cursor = Cursors.Default
            Refresh()
            If mFTWaitScreen IsNot Nothing Then
                If mFTWaitScreen.Visible Then
                    mFTWaitScreen.Hide()
                    mFTWaitScreen.Dispose()
                End If
            End If
            WhatISyncVisible = False
        End Try
    End Sub

#End Region

#Region "Load & Save settings"
    ''' <summary>
    ''' Persists the checkbox states twice. They go to FTMainSettings as named booleans, and to the
    ''' drive database as one ignore flag per data type, keyed by this computer's sync ID. Nothing
    ''' is saved when there is no active drive, when the drive has no ID, or when its ID is not
    ''' established.
    ''' </summary>
    Private Sub SaveMainSettings()
        Try
            ' Any pending timed save is cancelled because the current state is being written now.
            If TimerSaveSettings.Enabled Then
                TimerSaveSettings.Stop()
            End If

            If ActiveDrive Is Nothing Then Exit Sub
            If String.IsNullOrEmpty(ActiveDrive.DrivePlug2SyncID) Then Exit Sub
            If Not IsEstablished(ActiveDrive.DrivePlug2SyncID) Then Exit Sub

            With FTMainSettings.Default
                .Outlook = AllFolders.Items(CInt(FTSyncDataType.sync_data_outlook)).Checked
                .MyDocuments = AllFolders.Items(CInt(FTSyncDataType.sync_data_docs)).Checked
                .MyFavorites = AllFolders.Items(CInt(FTSyncDataType.sync_data_favs)).Checked
                .MyMusic = AllFolders.Items(CInt(FTSyncDataType.sync_data_music)).Checked
                .OtherFolders = AllFolders.Items(CInt(FTSyncDataType.sync_data_other)).Checked
                .MyPictures = AllFolders.Items(CInt(FTSyncDataType.sync_data_pics)).Checked
                .MyVideos = AllFolders.Items(CInt(FTSyncDataType.sync_data_video)).Checked

                .Save()
            End With

            Using mFTDriveDbProvider As New FTDriveDbProvider(ActiveDrive.DriveLetter)

                If IsEstablished(ActiveDrive.DrivePlug2SyncID) Or
                    File.Exists(mFTDriveDbProvider.DatabasePath) Then
                    ' AddSyncID returns the integer ID for this computer and drive pair; the
                    ' ignore flags below are stored under it.
                    Dim CurrentSyncID As Integer = mFTDriveDbProvider.AddSyncID(FTLog.ComputerID, ActiveDrive.DrivePlug2SyncID)

                    ' The loop variable is the enum itself, and each type's value doubles as its
                    ' row index. An unchecked row is stored as ignored, so an unchecked music row
                    ' writes True.
                    For i As FTSyncDataType = FTSyncDataType.sync_data_outlook To FTSyncDataType.sync_data_other
                        Dim mChecked As Boolean = AllFolders.Items(CInt(i)).Checked
                        mFTDriveDbProvider.SetIgnoredDataType(CType(i, Integer), Not mChecked, CurrentSyncID)
                    Next

                End If

            End Using

        Catch ex As Exception
            ' Errors are logged and not rethrown, so callers carry on even if nothing was saved.
            FTLog.Error(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Load settings from Drive database to main window.
    ''' </summary>
    Private Sub LoadMainSettings()
        ' Checkbox states come from one of three sources. The drive database's ignore flags are
        ' used first. If a single lookup throws, that row's GetCheckBoxStatus default is used.
        ' When there is no drive, or neither an established ID nor a database file, the defaults
        ' are used for every row.
        Try
            If ActiveDrive IsNot Nothing Then
                Using mFTDriveDbProvider As New FTDriveDbProvider(ActiveDrive.DriveLetter)

                    ' Or evaluates both sides; either an established ID or an existing database
                    ' file is enough to read from the database.
                    If IsEstablished(ActiveDrive.DrivePlug2SyncID) Or File.Exists(mFTDriveDbProvider.DatabasePath) Then
                        ' Uses the same key that SaveMainSettings writes under, so the flags read
                        ' here are the ones stored for this computer and drive.
                        Dim mCurrentDriveID As Integer = mFTDriveDbProvider.AddSyncID(FTLog.ComputerID, ActiveDrive.DrivePlug2SyncID)

                        ListLoading = True
                        For Each mItem As ListViewItem In AllFolders.Items
                            Try
                                ' The row's Index serves as the data-type number, matching the one
                                ' flag per enum value that SaveMainSettings writes; a stored True
                                ' unchecks the row.
                                mItem.Checked = (Not mFTDriveDbProvider.GetIgnoredDataType(mItem.Index, mCurrentDriveID, True))
                            Catch
                                ' A failing lookup for one row falls back to that row's default
                                ' without affecting the other rows.
                                mItem.Checked = (CBool(GetCheckBoxStatus(CType(mItem.Index, FTSyncDataType))))
                            End Try
                        Next
                    Else
                        For Each mItem As ListViewItem In AllFolders.Items
                            mItem.Checked = (CBool(GetCheckBoxStatus(CType(mItem.Index, FTSyncDataType))))
                        Next
                    End If
                End Using

            Else
                For Each mItem As ListViewItem In AllFolders.Items
                    mItem.Checked = (CBool(GetCheckBoxStatus(CType(mItem.Index, FTSyncDataType))))
                Next
            End If
            ListLoading = False
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ListLoading = False

        End Try
    End Sub

#End Region

#Region "User Interface Handlers"

    ''' <summary>
    ''' A close started by the user only hides the window. Any other close reason, such as a system
    ''' shutdown or Application.Exit, runs the full teardown below.
    ''' </summary>
    Private Sub CMainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                HideMainWindow()
                Exit Sub
            End If

            ' The teardown runs in order: warning form, media monitoring, immediate mode and main
            ' synchronizer, then a settings save while the SQL connection still exists, and only
            ' then CloseDB.
            If DeletionWarningForm IsNot Nothing Then
                DeletionWarningForm.Close()
            End If
            If MediaEvent IsNot Nothing Then
                MediaEvent.StopMonitoring()
                MediaEvent = Nothing
            End If
            DisableImmediateMode()
            If MainSynchronizer IsNot Nothing Then
                MainSynchronizer.StopSynchronization()
            End If
            If FTDbHelper.SQLConnection IsNot Nothing Then
                SaveMainSettings()
            End If
            Try
                ' Disposing the tray icon is wrapped separately, so a failure here does not skip
                ' closing the database.
                If NotifyIcon1 IsNot Nothing Then
                    NotifyIcon1.Dispose()
                End If

                NotifyIcon1 = Nothing
            Catch

            End Try
            Try
                If FTDbHelper.SQLConnection IsNot Nothing Then
                    CloseDB()
                End If

            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try
            ''---- Needs to initialize everything again.
            oLib4Team = Nothing
            ' TrayIcon is cleared together with the licensing object; DoLoad creates a new
            ' ClassIconTray.
            TrayIcon = Nothing
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' On drive selected
    ''' </summary>
    Private Sub OnDriveSelected(ByVal sender As Object, ByVal e As EventArgs)

        ' The drive comes from the sender's Tag. A sender without an FTDrive Tag leaves ZeDrive as
        ' Nothing, and then only the current drive's settings are saved.
        Dim ZeDrive As JaldaRel.Utils.DriveMonitor.FTDrive = Nothing

        ZeDrive = TryCast(sender.Tag, JaldaRel.Utils.DriveMonitor.FTDrive)

        If ZeDrive IsNot Nothing Then
            ' A writable drive without an ID gets a new GUID string, which is the value later
            ' passed to IsEstablished and AddSyncID.
            If String.IsNullOrEmpty(ZeDrive.DrivePlug2SyncID) AndAlso
           ZeDrive.DriveStatus = FTDriveReadinessStatus.ReadyWritable Then
                ZeDrive.DrivePlug2SyncID = Guid.NewGuid().ToString
            End If
        End If

        ' Saves the previously active drive's checkbox states before ActiveDrive is switched, so
        ' the old drive keeps its own selection.
        If ActiveDrive IsNot Nothing Then SaveMainSettings()

        If ZeDrive IsNot Nothing Then

            Try
                ' A drive whose root directory no longer exists makes the drive list rebuild
                ' instead of being selected.
                If ZeDrive.DriveInfo.DriveType = DriveType.NoRootDirectory Then
                    ListDrives()  ''-- > Drives don't work.
                    Exit Sub
                End If

                btn_netbook.Text = ZeDrive.DriveLetter
                btn_netbook.Image = ZeDrive.DriveLargeIcon.ToBitmap

                '-- Update the menu.
                MenuSafeRemove.Text = GetString(Me.Name, "SafelyRemove") &
                           " " &
                           ZeDrive.GetVolumeName(DriveExtension)

                ' Safe removal is offered only for USB drives; MenuSafeRemoveEnabledChanged is
                ' called in both branches after Enabled changes.
                If ZeDrive.IsUsb Then
                    MenuSafeRemove.Enabled = (True)
                    MenuSafeRemoveEnabledChanged()
                Else
                    MenuSafeRemove.Enabled = (False)
                    MenuSafeRemoveEnabledChanged()
                End If

                ActiveDrive = Nothing
                ActiveDrive = ZeDrive

                ' Must run after ActiveDrive is set, because it reads the newly selected drive's
                ' database.
                LoadMainSettings()

                ' Immediate mode is always stopped first and restarted only for a ready, writable
                ' drive. A drive that is present but not writable shows as connected without
                ' immediate mode, and a missing one shows as connected-not-ready.
                DisableImmediateMode()
                If ZeDrive.DriveStatus <> FTDriveReadinessStatus.NotPresent Then
                    SetDeviceMode(FTDeviceMode.device_connected)
                    If ZeDrive.DriveStatus = FTDriveReadinessStatus.ReadyWritable Then
                        EnableImmediateMode()

                        If IsEstablished(ZeDrive.DrivePlug2SyncID) And
                            Not SettingsFormSettings.Default.UpdateManually Then
                            StartSynchronization()
                        End If
                    End If
                Else
                    SetDeviceMode(FTDeviceMode.device_connected_not_ready)

                End If
            Catch ex As Exception
            End Try
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Runs in two guarded stages. The first configures logging, licensing and the database and
    ''' builds the list rows; any exception there requests an application exit. The second creates
    ''' the drive watcher, tray icon and drive list, and it marks the form loaded even if it throws.
    ''' SetTimer runs last.
    ''' </summary>
    Public Sub DoLoad()
        Try
            FillTexts()
            DriveExtension = GetString(Me.Name, "DriveExtension")

            Dim LogPath As String

            ' In portable mode logs go beside the executable; otherwise they go to a fixed
            ' two-level subfolder of the roaming application data folder.
            If My.Settings.IsPortable Then
                LogPath = Path.GetDirectoryName(Application.ExecutablePath)
            Else
                LogPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                LogPath = Path.Combine(LogPath, "braveBex")
                LogPath = Path.Combine(LogPath, "Plug2Sync")
            End If

            FTLog.Configure(LogPath, My.Settings.IsPortable)
            ' When licensing setup fails, DoLoad returns at once and skips the database, drive
            ' watching and SetTimer.
            If Not InitLib4Team() Then
                Exit Sub
            End If


            ' In portable mode the database lives in a Data folder beside the executable, and once
            ' it is initialized the computer ID is looked up by computer name.
            If My.Settings.IsPortable Then
                InitDB(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Data"))
                FTLog.ComputerID = FTDbProvider.GetComputerID(FTLog.ComputerName)
            Else
                InitDB(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\braveBex\Plug2Sync\")
            End If

            ' Detect Outlook
            IsOutlookInitialized = GetIsOutlookInitialized()
            ' Without mail support, the mail row's index is added to DisabledIndexes; the Contains
            ' check keeps it from being added twice.
            If Not IsOutlookInitialized Then
                If Not AllFolders.DisabledIndexes.Contains(CInt(FTSyncDataType.sync_data_outlook)) Then AllFolders.DisabledIndexes.Add(CInt(FTSyncDataType.sync_data_outlook))
            End If

            ListLoading = True

            ' Rows are added in enum order, so each row's Index equals its FTSyncDataType value,
            ' which every CInt(type) lookup into AllFolders.Items depends on. Each row starts
            ' unchecked, with Tag set to True.
            For i As FTSyncDataType = FTSyncDataType.sync_data_outlook To FTSyncDataType.sync_data_other
                Dim mItem As New ListViewItem
                mItem.Checked = False
                mItem.ImageIndex = CInt(i)
                mItem.Tag = True
                Dim mSubitem As ListViewItem.ListViewSubItem
                mSubitem = mItem.SubItems.Add(Location_Descriptions.GetValue(CInt(i)))
                mSubitem.Font = New System.Drawing.Font("Tahoma", 12.0!,
                                                        FontStyle.Regular, GraphicsUnit.Point, CType(204, Byte))
                AllFolders.Items.Add(mItem)
            Next
            ListLoading = False
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Application.Exit()
        Finally
            ListLoading = False
        End Try

        Try

            ' Passing Me.Handle gives the watcher the form's window handle and creates that handle
            ' if it does not exist yet.
            DriveWatcher = New FTDriveWatcher(Me.Handle)

            Me.btn_netbook.ContextMenuStrip = New ContextMenuStrip

            TrayIcon = New ClassIconTray
            If TrayIcon IsNot Nothing Then
                TrayIcon.Init()
            End If
            ListDrives()
            ' Set before restoring the last drive and again in Finally, so the Load handler's
            ' re-entry guard holds even if a step here throws.
            IsLoaded = True

            SetLastActiveDrive("", True)

            NotifyIcon1.Visible = FTMainSettings.Default.IconVisible

            MediaEvent.Monitor()
        Catch
        Finally
            IsLoaded = True
        End Try
        SetTimer()
    End Sub

    Private Sub CMainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Mono raises Load again when ShowInTaskbar re-creates the window.
            If IsLoaded OrElse TimerDelayedLoad.Enabled Then Exit Sub
            Dim HideMe As Boolean = False

            '-- Register for Vista/7 Application Restart Manager
            If IsVistaOrLater Then
                ' Registers /restart as the restart command line, which the argument loop below
                ' handles; a nonzero result is only logged.
                If RegisterApplicationRestart("/restart", 10) <> 0 Then
                    FTLog.Error("Unable to register for restart.")
                End If
            End If

            '-- Check Application settings 
            For Each Parameter As String In My.Application.CommandLineArgs
                ' /min hides the form and the tray icon and arms TimerDelayedLoad for 3 * 60 *
                ' 1000 = 180000 ms, so DoLoad is not called here.
                If Parameter.ToLower = "/min" Then
                    Me.Visible = False
                    Me.ShowInTaskbar = False
                    NotifyIcon1.Visible = False
                    HideMe = True
                    TimerDelayedLoad.Interval = 3 * 60 * 1000 '---- 3 minutes
                    TimerDelayedLoad.Start()
                End If

                ' /restart hides the form but keeps the tray icon visible, and unlike /min it
                ' loads immediately; both switches are compared case-insensitively through
                ' ToLower.
                If Parameter.ToLower = "/restart" Then
                    Me.Visible = False
                    Me.ShowInTaskbar = False
                    NotifyIcon1.Visible = True
                End If
            Next
            If HideMe Then
                Exit Sub
            End If


            DoLoad()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Creates the licensing object and shares it with FTLog. It fills the init parameters with
    ''' logos, icon, About texts, registry key licensing, a 14-day trial and a UI language, then
    ''' initializes the object and checks activation. Returns False and requests exit when the state
    ''' is Expired or when any step throws.
    ''' </summary>
    Private Function InitLib4Team() As Boolean
        Dim _result As Long = -100
        Try
            Dim oInitParams As New CLib4TeamInitParams
            oLib4Team = New CLib4Team
            FTLog.OLib4Team = oLib4Team

110:        If oLib4Team Is Nothing Then
                Throw New Exception("Lib4Team is not defined.")
            End If

            ' InitParams is called with the executing assembly's path before the fields below are
            ' filled; those fields are then passed to InitNET.
            oLib4Team.InitParams(oInitParams, System.Reflection.Assembly.GetExecutingAssembly.Location.ToString)

            '-- Look And Feel

            Dim _HANDLE As System.IntPtr
            ' GetHbitmap creates GDI bitmaps from the resources, and their handles are stored as
            ' Int32 values in the init parameters.
            _HANDLE = My.Resources.plug2sync_about.GetHbitmap
            oInitParams.hLogoAbout = _HANDLE.ToInt32
            _HANDLE = My.Resources.plug2sync_logo_150x125.GetHbitmap
            oInitParams.hLogo = _HANDLE.ToInt32

            _HANDLE = My.Resources.Plug2Sync.Handle
            oInitParams.hMainIcon = _HANDLE.ToInt32

            oInitParams.strLegalCopyright = (GetString("About", "LegalCopyright"))
            oInitParams.strFileDescription = ("   ")
            oInitParams.strComments = (GetString("About", "FileDescription"))
            oInitParams.strProductURL = (GetString("About", "ProductWebsite"))

            oInitParams.eLicMode = eLicMode.lmKeyRegistry

            oInitParams.nTrialPeriod = 14

            oInitParams.bCheckDomain = False
            oInitParams.bQuet = True

            Dim mLanguage As String = String.Empty
            ' The language is read from registry source 0 first, then from source 1, and falls
            ' back to EN if neither read succeeds.
            If Not ReadRegistryValue(0, "Software\braveBex\Plug2Sync", "Lang", mLanguage) Then
20:             If Not ReadRegistryValue(1, "Software\braveBex\Plug2Sync", "Lang", mLanguage) Then
                    mLanguage = "EN"
                End If
            End If

            ' A read that succeeds but yields an empty value also falls back to EN.
            If String.IsNullOrEmpty(mLanguage) Then
                mLanguage = "EN"
            End If

            oInitParams.strLanguage = mLanguage

            ' Initialize Lib4Team
            _result = oLib4Team.InitNET(oInitParams)

310:        If GetActivationState() = FTActivationState.Expired Then
320:            oLib4Team.ShowTrialOver()
                ' After the trial-over screen, an expired copy requests exit and returns False, so
                ' DoLoad stops.
                Application.Exit()
                Return False
            ElseIf GetActivationState() = FTActivationState.Activated Then
                ' Activated copies disable the activate menu item; trial copies keep it enabled.
                ActivateToolStripMenuItem.Enabled = False
            Else
                ActivateToolStripMenuItem.Enabled = True
            End If
            FTLog.Information(String.Format("Application started: {0}. ", Date.Now))

        Catch ex As Exception
            FTLog.Error(ex.Message)
            Application.Exit()
            Return False
        End Try

        Return True


    End Function

    ''' <summary>
    ''' Maps the count from oLib4Team.GetRest: 0 means Activated, a positive count means Trial and a
    ''' negative one means Expired, so 5 gives Trial and -1 gives Expired.
    ''' </summary>
    Public Function GetActivationState() As FTActivationState
        Dim result As FTActivationState
        Try
            Dim _Lic_Days As Integer
10:         _Lic_Days = CInt(oLib4Team.GetRest)

20:         If _Lic_Days = 0 Then

30:             result = FTActivationState.Activated

            ElseIf _Lic_Days > 0 Then

50:             result = FTActivationState.Trial
            Else

60:             result = FTActivationState.Expired

            End If

        Catch ex As Exception

            ' On error the method logs and requests application exit, yet it still returns
            ' whatever result holds.
            FTLog.Error(ex.Message)
            Application.Exit()
        End Try
        Return result

    End Function

    ''' <summary>
    ''' Only the first command-line argument is examined, and the comparison is case-sensitive,
    ''' unlike the loop in the Load handler.
    ''' </summary>
    Private Sub CheckParametres()
        Try
            If My.Application.CommandLineArgs.Count > 0 Then
                If My.Application.CommandLineArgs(0).Equals("/min") Then
                    Me.Visible = False
                    Me.ShowInTaskbar = False
                    NotifyIcon1.Visible = False
                ElseIf My.Application.CommandLineArgs(0).Equals("/restart") Then
                    Me.Visible = False
                    Me.ShowInTaskbar = False
                    NotifyIcon1.Visible = False
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ' The Finally block makes the tray icon visible again on every exit, including after
            ' the branches above that hid it.
            NotifyIcon1.Visible = True
        End Try
    End Sub
End Class
