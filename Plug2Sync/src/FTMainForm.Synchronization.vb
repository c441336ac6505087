' Runs full synchronizations of the active drive, manual or scheduled, and the instant
' ("immediate") mode that watches the checked folders and Outlook between full runs, and keeps the
' form's progress and status display in step with both. StartSynchronization checks preconditions,
' gives the drive an ID if it has none, builds the folder list from the checked list-view rows and
' hands everything to MainSynchronizer. MainSynchronizer reports back through ProgressChanged and
' SyncComplete. SyncComplete resets the shared run state (SyncStarted, SyncInProgres,
' PreviousPercentage), restores the device mode and may turn immediate mode back on. Immediate
' mode is switched off when a run starts, unless advanced push is enabled, and switched on only
' for a drive whose row in tblDevices has a LastSyncTime, as read by IsEstablished over the shared
' SQLite connection.
Imports JaldaRel.FileSyncCommon
Imports JaldaRel.DriveDatabase
Imports JaldaRel.Utils
Imports JaldaRel.Utils.DriveMonitor
Imports JaldaRel.Licensing.Wrapper
Imports JaldaRel.Log
Imports JaldaRel.Synchronization
Imports JaldaRel.FileSynchronization
Imports JaldaRel.ImmediateSynchronization_Files
Imports JaldaRel.Database
Imports JaldaRel.Helpers
Imports JaldaRel.OutlookFilters
Imports System.Data.SQLite
Imports System.Configuration


Partial Public Class FTMainForm
    Inherits Form

#Region "Fields"

    ' Synchronizer

#End Region

#Region "Properties"

    ' Sync progress bar

    ' Item in main window

    ' Labels

    ' Timers

#End Region

#Region "Click and changed events"

    ''' <summary>
    ''' Handles the list view's explore request for one data type: Outlook launches the Outlook
    ''' process, a standard folder type opens its sync folder, and "other" opens the first existing
    ''' custom folder recorded in the drive database; every failure is only logged.
    ''' </summary>
    Private Sub AllFolders_ExploreClicked(ByVal SyncType As FTSyncDataType) Handles AllFolders.ExploreClicked

        ' Check data in storeage
        If (SyncType = FTSyncDataType.sync_data_outlook) Then

            Try
                ' A failure to start the process is logged below and the user sees no message.
                Process.Start("OUTLOOK")
            Catch ex As Exception
                FTLog.Error(ex.Message())
            End Try

        Else
            ' Checking files and folders

            Try

                ' Stays empty in the "other" branch, so the xdg-open block at the end is skipped
                ' there; that branch opens its folder itself.
                Dim FolderPath As String = ""

                If (SyncType <> FTSyncDataType.sync_data_other) Then
                    ' Get path to sync folder
                    FolderPath = FTFileSyncFolders.GetFolderPath(SyncDataTypes(SyncType))
                Else

                    ' ...or open first file which have real path into see own files folder
                    Dim NoCustomFound As Boolean = True
                    ' The provider works on the active drive's letter, and Using disposes it even
                    ' when a path lookup inside throws.
                    Using dbProvider As New FTDriveDbProvider(ActiveDrive.DriveLetter)
                        ' Without the drive's database file there are no recorded custom folders,
                        ' so NoCustomFound stays True and the message below is shown.
                        If IO.File.Exists(dbProvider.DatabasePath) Then
                            Dim MapPaths As List(Of String) = dbProvider.GetCustomFolders(SyncFileTypes.sync_type_other)
                            If (MapPaths.Count > 0) Then
                                For Each FilePath As String In MapPaths
                                    If NoCustomFound Then
                                        ' Each stored path is translated with the drive's sync ID,
                                        ' and only a result that exists as a directory is opened;
                                        ' for example, if the first stored path has no directory
                                        ' on disk but the second has, the second is opened.
                                        Dim realCustomPath As String = FTDbProvider.GetFileFoldersRealPath(FilePath, ActiveDrive.DrivePlug2SyncID)
                                        If (IO.Directory.Exists(realCustomPath)) Then
                                            NoCustomFound = False
                                            Process.Start("xdg-open", """" & realCustomPath & """")
                                        End If
                                    Else
                                        ' Once one folder has been opened the remaining paths are
                                        ' not translated.
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End Using
                    If (NoCustomFound) Then
                        ' Shown when the database file is missing, lists no custom folders, or
                        ' none of them exists on disk.
                        MessageBox.Show(Me, GetString(Me.Name, "NoCustomFolders"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

                ' A sync folder path that is empty or does not exist as a directory is ignored
                ' without a message.
                If (Not String.IsNullOrEmpty(FolderPath)) Then
                    If IO.Directory.Exists(FolderPath) Then
                        ' If folder found open it in the desktop's file manager (xdg-open; Mono's shell
                        ' execute does not open folders)
                        Process.Start("xdg-open", """" & FolderPath & """")
                    End If
                End If

            Catch ex As Exception
                FTLog.Error(ex.Message())
            End Try ' CATCH
        End If ' IF

    End Sub

    ''' <summary>
    ''' Shows the instant-mode label only while the UpdateInstantly setting is on, reloading its
    ''' localized text each time.
    ''' </summary>
    Public Sub CheckImmediateMode()
        Try
            If SettingsFormSettings.Default.UpdateInstantly Then
                LabelInstantMode.Text = GetString(Me.Name, "LabelInstantMode.Text")
                LabelInstantMode.Show()
                LabelInstantMode.BringToFront()
            Else
                LabelInstantMode.Hide()
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Every check change stops and restarts both timers, so a burst of clicks leads to a single
    ''' mode-switch tick 5000 ms after the last click; TimerSaveSettings keeps whatever interval it
    ''' already has.
    ''' </summary>
    Private Sub AllFolders_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles AllFolders.ItemChecked
        Try
            TimerSwitchImmediateMode.Stop()

            ' set timer inretval
            TimerSwitchImmediateMode.Interval = 5000

            TimerSwitchImmediateMode.Start()
            TimerSaveSettings.Stop()
            TimerSaveSettings.Start()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

#End Region

#Region "Network shares events    "

#Region "Sync type link"

    Private Sub AllFolders_LinkClicked(ByVal SyncType As FTSyncDataType) Handles AllFolders.WhatISyncClicked
        If (SyncType = FTSyncDataType.sync_data_outlook) Then
            Me.ShowWhatISyncOutlook()
        Else
            Me.ShowWhatISyncWnd(SyncType)
        End If
    End Sub

#End Region

#End Region

#Region "Sync      "

    ''' <summary>
    ''' Works in two guarded stages: the first checks preconditions and puts the form into the
    ''' synchronizing state, clearing SyncStarted and returning on any exception; the second builds
    ''' the arguments and starts MainSynchronizer, whose SyncComplete event ends the run. Scheduled
    ''' is passed as True only by the schedule's own start, and a call without it is dropped while a
    ''' schedule is set.
    ''' </summary>
    Private Sub StartSynchronization(Optional ByVal Scheduled As Boolean = False)

        Dim SyncID As String = String.Empty

        Try
310:        If (GetActivationState() = FTActivationState.Expired) Then
320:            oLib4Team.ShowTrialOver()
                ' An expired activation leads to the trial-over notice and then ExitApplication.
                ExitApplication()
            End If

            ' No run starts while the settings form or the what-I-sync window is open, or while
            ' the form is busy; these returns leave SyncStarted and the timers untouched.
            If My.Application.OpenForms.OfType(Of FormSettings).Any() Then Exit Sub
            If WhatISyncVisible Then Exit Sub

            If Me.IsBusy Then Exit Sub

            If ActiveDrive Is Nothing Then
                Exit Sub
            End If

            ' If user start Sync, disable auto sync
            TimerSwitchImmediateMode.Stop()
            ' Stopping both timers keeps a pending mode switch or settings save from firing during
            ' the run, and SaveMainSettings then writes the current settings straight away.
            TimerSaveSettings.Stop()

            SaveMainSettings()

            ' A drive that is not ready switches the form to disconnected mode and returns before
            ' SyncStarted is set.
            If ActiveDrive.DriveStatus = FTDriveReadinessStatus.drive_isnt_ready Then
                ' Drive isn't ready
                SetDeviceMode(FTDeviceMode.device_disconnected)
                Exit Sub
            End If

            ' A schedule is set when neither instant nor manual updating is on and at least one of
            ' daily, weekly or monthly is set. In that case only the timer's own (Scheduled) start runs.
            If Not Scheduled AndAlso IsTimerSet() Then
                ' By this point the timers are already stopped and the settings saved, and they
                ' stay that way after this return.
                Exit Sub
            End If

            ' Cleared again either by the catch of this block or by m_synchronizer_SyncComplete.
            SyncStarted = True

            SyncID = ActiveDrive.DrivePlug2SyncID

            ' A drive without an ID gets a new GUID string, which is then passed to the
            ' synchronizer as the run's SyncID.
            If String.IsNullOrEmpty(SyncID) Then
                ' Generate new ID for drive and save them into database
                SyncID = Guid.NewGuid().ToString()
                ActiveDrive.DrivePlug2SyncID = SyncID
            End If

            ' Find drive path for Sync
            ActiveDrive.InitializeDrive()

            ' Disable explorer and tray 'Synchronize' links
            SetDeviceMode(FTDeviceMode.device_synchronizing)

            ' Show Progressbar
            m_synchronizer_ProgressChanged(Me, New System.ComponentModel.ProgressChangedEventArgs(0, 0))

            ' Start Synchronization

            FTOutlookProviderHelper.SyncInProgres = True

            ' With advanced push off, immediate mode is turned off for the run and
            ' m_synchronizer_SyncComplete turns it back on when asked to; with advanced push on,
            ' the immediate agents are left as they are.
            If Not FTOutlookProviderHelper.IsAdvancedPushEnabled() Then
                DisableImmediateMode()
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
            SyncStarted = False
            Exit Sub
        Finally

        End Try

        ' A failure in this second block is logged, and SyncComplete restores the sync flags,
        ' device mode and watchers.
        Try

            ' Built exactly as in EnableFilesImmediateMode, so the full run and the immediate file
            ' agent see the same custom folder settings.
            Dim CustomFoldersWithoutSpecial As FTCustomFolders
            With SettingsFormCustomFolders.Default
                CustomFoldersWithoutSpecial = New FTCustomFolders(
                                    "not_set",
                                    .MyDocsPath,
                                    .MyMusicPath,
                                    .MyPicsPath,
                                    .MyVideosPath,
                                    .MyOtherFoldersPath)
            End With

            ' Items(0) is Outlook, and Items(1) to Items(6) map in this order to documents, favorites,
            ' pictures, music, videos and other (FTSyncDataType). The list view order must match, here and in
            ' EnableFilesImmediateMode. FTRootFolder(5) gives six elements, because VB arrays use
            ' the upper bound.
            Dim SyncFolderList() As FTRootFolder = New FTRootFolder(5) {
                        New FTRootFolder(FTFileSyncFolders.FTSpecialFolders.MyDocuments, AllFolders.Items(CInt(FTSyncDataType.sync_data_docs)).Checked),
                        New FTRootFolder(FTFileSyncFolders.FTSpecialFolders.Favorites, AllFolders.Items(CInt(FTSyncDataType.sync_data_favs)).Checked),
                        New FTRootFolder(FTFileSyncFolders.FTSpecialFolders.MyPictures, AllFolders.Items(CInt(FTSyncDataType.sync_data_pics)).Checked),
                        New FTRootFolder(FTFileSyncFolders.FTSpecialFolders.MyMusic, AllFolders.Items(CInt(FTSyncDataType.sync_data_music)).Checked),
                        New FTRootFolder(FTFileSyncFolders.FTSpecialFolders.MyVideos, AllFolders.Items(CInt(FTSyncDataType.sync_data_video)).Checked),
                        New FTRootFolder(FTFileSyncFolders.FTSpecialFolders.Other, AllFolders.Items(CInt(FTSyncDataType.sync_data_other)).Checked)
                    }

            ' Outlook is synchronized only if its row is checked and IsOutlookInitialized is True;
            ' an unchecked row or uninitialized Outlook gives False.
            Dim SyncOutlook As Boolean = AllFolders.Items(CInt(FTSyncDataType.sync_data_outlook)).Checked
            If (SyncOutlook AndAlso Not IsOutlookInitialized) Then
                SyncOutlook = False
            End If

            ' The last argument is True for every activation state other than Activated.
            MainSynchronizer.Synchronize(ActiveDrive.DriveInfo.RootDirectory.FullName,
                                         SyncID,
                                         SyncFolderList,
                                         SyncOutlook,
                                         CustomFoldersWithoutSpecial,
                                         (GetActivationState() <> FTActivationState.Activated)
                                         )

        Catch ex As Exception
            FTLog.Error(ex.Message)
            ' Ends the run as a failed worker run ends it.
            m_synchronizer_SyncComplete(FTMainSync.FTSyncStatus.SyncFailed, True, False)

            Exit Sub
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Decides whether a schedule governs syncing: False when instant or manual updating is on,
    ''' False when none of daily, weekly or monthly is set, otherwise True. For example, with
    ''' UpdateInstantly and UpdateManually off and UpdateDaily on, it returns True. If reading the
    ''' settings throws, the error is logged and True is returned.
    ''' </summary>
    Private Function IsTimerSet() As Boolean
        Try
            With SettingsFormSettings.Default
                If .UpdateInstantly Or .UpdateManually Then
                    Return False
                End If
                If .UpdateDaily = False And .UpdateMonthly = False And .UdateWeekly = False Then
                    Return False
                End If
            End With
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' The button acts as a toggle. If either immediate agent is working, both are stopped;
    ''' otherwise, if the full synchronizer is busy, it is stopped; otherwise a non-scheduled run is
    ''' requested, which StartSynchronization drops while a schedule is set.
    ''' </summary>
    Private Sub btn_sync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sync.Click

        Try

            ' If Sync in progress
            If ImmediateOutlookSyncAgent.IsWorking Or ImmediateFileSyncAgent.IsWorking Then
                ' Stop sync
                ImmediateOutlookSyncAgent.StopSynchronization()
                ' Both agents get a stop request even when only one of them was working.
                ImmediateFileSyncAgent.CancelAsync()
            ElseIf MainSynchronizer.IsBusy Then
                MainSynchronizer.StopSynchronization()
            Else
                StartSynchronization()
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Marshals the call onto the UI thread, then updates the bar, status caption and window title
    ''' only when the percentage differs from the last one drawn; the two Invalidate calls run on
    ''' every call.
    ''' </summary>
    Private Sub m_synchronizer_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles MainSynchronizer.ProgressChanged
        ' Change progress bar value and caption
        Try
            If Me.InvokeRequired Then
                Dim args() As Object = {sender, e}
                ' Invoke blocks the calling thread until this method has re-run on the UI thread
                ' with the same sender and arguments.
                Me.Invoke(New System.EventHandler(AddressOf Me.m_synchronizer_ProgressChanged), args)
                Exit Sub
            End If

            If (PreviousPercentage <> e.ProgressPercentage) Then

                ' Show progress in bar
                Dim ProgressPercentage As Integer = e.ProgressPercentage

                ' The uncapped value is stored, so a second report of 100 counts as unchanged and
                ' is skipped.
                PreviousPercentage = ProgressPercentage

                ' A report of 100 is displayed as 99, and the bar is cleared to 0 by SyncComplete
                ' rather than shown full.
                If ProgressPercentage = 100 Then
                    ProgressPercentage = 99
                End If

                sync_progress.Value = ProgressPercentage
                device_status_caption.Text = GetString(Me.Name, "Synchronizing") & "... " & ProgressPercentage.ToString() & "%"

                ' The title uses the bar's value, which is the capped percentage, followed by the
                ' localized "percent done" text and the form title.
                Me.Text = sync_progress.Value.ToString() & GetString(Me.Name, "PercentDone") & " - " & GetString(Me.Name, "Me.Text")
            End If

            sync_progress.Invalidate()
            device_status_caption.Invalidate()
        Catch

        End Try
    End Sub

#Region "Immediate mode"

#Region "Main Immediate functions"

    ''' <summary>
    ''' Stops a pending mode-switch tick, then checks for an active drive, an established sync and
    ''' the UpdateInstantly setting, turning everything off if any check fails. Both agents are then
    ''' enabled with False, so they skip repeating these checks.
    ''' </summary>
    Public Sub EnableImmediateMode()
        Try

            ' Stop is wrapped on its own so a failure there cannot prevent the checks below.
            Try
                TimerSwitchImmediateMode.Stop()
            Catch

            End Try
            If (ActiveDrive Is Nothing) Then
                DisableImmediateMode()
                Exit Sub
            End If
            ' A drive whose tblDevices row has no LastSyncTime gets no immediate mode.
            If (Not IsEstablished(ActiveDrive.DrivePlug2SyncID)) Then
                DisableImmediateMode()
                Exit Sub
            End If
            If (Not SettingsFormSettings.Default.UpdateInstantly) Then
                DisableImmediateMode()
                Exit Sub
            End If
            Me.EnableOutlookImmediateMode(False)
            Me.EnableFilesImmediateMode(False)

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Passing True repeats EnableImmediateMode's checks. The method builds the same six-folder
    ''' list as StartSynchronization, plus deletion options, all file-filter settings and custom
    ''' folders, and gives them to the file agent.
    ''' </summary>
    Private Sub EnableFilesImmediateMode(AdditionalCheckings As Boolean)
        Try

            If (AdditionalCheckings) Then
                If (ActiveDrive Is Nothing) Then
                    DisableImmediateMode()
                    Exit Sub
                End If
                If (Not IsEstablished(ActiveDrive.DrivePlug2SyncID)) Then
                    DisableImmediateMode()
                    Exit Sub
                End If
                If (Not SettingsFormSettings.Default.UpdateInstantly) Then
                    DisableImmediateMode()
                    Exit Sub
                End If
            End If

            ' Create list of folders for immediate checks
            ' ImmediateFileSyncAgent MUST check this folders 
            ' If this folders contain modified, created or deleted files
            ' ImmediateFileSyncAgent MUST issue FileChanged event
            Dim ImmediateFolderList() As FTRootFolder = New FTRootFolder(5) {
                        New FTRootFolder(FTFileSyncFolders.FTSpecialFolders.MyDocuments, AllFolders.Items(CInt(FTSyncDataType.sync_data_docs)).Checked),
                        New FTRootFolder(FTFileSyncFolders.FTSpecialFolders.Favorites, AllFolders.Items(CInt(FTSyncDataType.sync_data_favs)).Checked),
                        New FTRootFolder(FTFileSyncFolders.FTSpecialFolders.MyPictures, AllFolders.Items(CInt(FTSyncDataType.sync_data_pics)).Checked),
                        New FTRootFolder(FTFileSyncFolders.FTSpecialFolders.MyMusic, AllFolders.Items(CInt(FTSyncDataType.sync_data_music)).Checked),
                        New FTRootFolder(FTFileSyncFolders.FTSpecialFolders.MyVideos, AllFolders.Items(CInt(FTSyncDataType.sync_data_video)).Checked),
                        New FTRootFolder(FTFileSyncFolders.FTSpecialFolders.Other, AllFolders.Items(CInt(FTSyncDataType.sync_data_other)).Checked)
                    }
            ' Create deletion settings
            Dim DeleteSettings As FTDeletionSettings
            With SettingsFormDeletionOptions.Default
                DeleteSettings = New FTDeletionSettings(
                            .DeleteOnCurrent,
                            .DeleteOnDrive,
                            .DeleteFilesPermanently)
            End With
            ' Create file filters settings
            Dim ImmediateFileFilters As New Dictionary(Of String, Object)
            With SettingsFileFilters.Default
                ' Every defined filter setting is copied under its own name, so a newly added
                ' filter setting reaches the agent without any change to this loop.
                For Each sp As SettingsProperty In .Properties
                    ImmediateFileFilters.Add(sp.Name, .Item(sp.Name))
                Next
            End With
            ' Create custom folders settings
            Dim CustomFoldersWithoutSpecial As FTCustomFolders
            With SettingsFormCustomFolders.Default
                CustomFoldersWithoutSpecial = New FTCustomFolders(
                            "not_set",
                            .MyDocsPath,
                            .MyMusicPath,
                            .MyPicsPath,
                            .MyVideosPath,
                            .MyOtherFoldersPath
                           )
            End With

            ' If any step above throws, the catch logs it and Enable is never called.
            Me.ImmediateFileSyncAgent.Enable(ImmediateFolderList, ActiveDrive.DrivePlug2SyncID, ActiveDrive.DriveLetter,
                                             DeleteSettings, ImmediateFileFilters, CustomFoldersWithoutSpecial)

            Try
                ' The label is not shown while a full run is in progress, even though the agent
                ' has just been enabled.
                If (SettingsFormSettings.Default.UpdateInstantly AndAlso Not MainSynchronizer.IsBusy()) Then
                    LabelInstantMode.Text = GetString(Me.Name, "LabelInstantMode.Text")
                    LabelInstantMode.Show()
                    LabelInstantMode.BringToFront()
                End If
            Catch

            End Try

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Passing True repeats the same drive, sync and setting checks. The Outlook agent gets filters
    ''' and is enabled only when the Outlook row is checked and Outlook is initialized; otherwise it
    ''' is disabled.
    ''' </summary>
    Private Sub EnableOutlookImmediateMode(AdditionalCheckings As Boolean)

        Try

            If (AdditionalCheckings) Then
                If (ActiveDrive Is Nothing) Then
                    DisableImmediateMode()
                    Exit Sub
                End If
                If (Not IsEstablished(ActiveDrive.DrivePlug2SyncID)) Then
                    DisableImmediateMode()
                    Exit Sub
                End If
                If (Not SettingsFormSettings.Default.UpdateInstantly) Then
                    DisableImmediateMode()
                    Exit Sub
                End If
            End If

            ' The relative part is written with a backslash separator and joined to the drive's
            ' root directory.
            Dim outlookSyncTargetFolder As String = IO.Path.Combine(ActiveDrive.DriveInfo.RootDirectory.FullName, "Plug2Sync\Outlook")

            Dim SyncOutlook As Boolean = AllFolders.Items(CInt(FTSyncDataType.sync_data_outlook)).Checked
            If (SyncOutlook AndAlso Not IsOutlookInitialized) Then
                SyncOutlook = False
            End If

            If SyncOutlook Then

                ' Filters are set before Enable. Each GetFilterSettings result is cast to its
                ' specific filter type, so a result of another type makes CType throw; the catch
                ' below logs it and the agent stays in its previous state.
                ImmediateOutlookSyncAgent.SetFilters(
                                         CType(GetFilterSettings(FTOutlookDataType.outlook_items_calendar),
                                         FTAppointmentsFilter),
                                         CType(GetFilterSettings(FTOutlookDataType.outlook_items_contacts),
                                         FTContactsFilter),
                                         CType(GetFilterSettings(FTOutlookDataType.outlook_items_journal),
                                         FTJournalFilter),
                                         CType(GetFilterSettings(FTOutlookDataType.outlook_items_mail),
                                         FTMailsFilter),
                                         CType(GetFilterSettings(FTOutlookDataType.outlook_items_tasks),
                                         FTTasksFilter)
                                     )


                ' The last argument is the same not-Activated flag that StartSynchronization
                ' passes to the full synchronizer.
                ImmediateOutlookSyncAgent.Enable(
                    outlookSyncTargetFolder,
                    ActiveDrive.DriveLetter,
                    ActiveDrive.DrivePlug2SyncID,
                    (GetActivationState() <> FTActivationState.Activated)
                    )

                Try
                    If (SettingsFormSettings.Default.UpdateInstantly AndAlso Not MainSynchronizer.IsBusy()) Then
                        LabelInstantMode.Text = GetString(Me.Name, "LabelInstantMode.Text")
                        LabelInstantMode.Show()
                        LabelInstantMode.BringToFront()
                    End If
                Catch

                End Try

            Else

                ' An unchecked or uninitialized Outlook row disables the agent, so unchecking the
                ' row stops Outlook watching the next time immediate mode is enabled.
                ImmediateOutlookSyncAgent.Disable()

            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each disable call logs its own failure, so a failure in the Outlook agent does not keep the
    ''' file agent from being disabled or the label from being hidden.
    ''' </summary>
    Private Sub DisableImmediateMode()
        Me.DisableOutlookImmediateMode()
        Me.DisableFilesImmediateMode()
        Me.LabelInstantMode.Visible = False
    End Sub

    Private Sub DisableOutlookImmediateMode()
        Try
            ImmediateOutlookSyncAgent.Disable()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub DisableFilesImmediateMode()
        Try
            Me.ImmediateFileSyncAgent.Disable()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

#End Region

#End Region

#End Region

#Region "Main Sync Events"

#Region "Sync Dialog events"

    ''' <summary>
    ''' Ends a full run, whether raised by MainSynchronizer or called by StartSynchronization after
    ''' a failure. It clears the shared run flags and records the status. On success it stores the
    ''' drive's info, reports deletions and resets the bar and tray icon. The Finally block then
    ''' restores the device mode, and only after that is immediate mode re-enabled when requested
    ''' and advanced push is off.
    ''' </summary>
    Private Sub m_synchronizer_SyncComplete(ByVal SyncStatus As FTMainSync.FTSyncStatus,
                                         ByVal IsEnableImmediateMode As Boolean,
                                         ByVal IsFilesWereDeleted As Boolean) Handles MainSynchronizer.SyncComplete

        Try

            FTOutlookProviderHelper.SyncInProgres = False
            SyncStarted = False
            ' -1 matches no real percentage, so the next run's first progress report, including
            ' the 0 that StartSynchronization sends, is drawn.
            PreviousPercentage = -1

            Me.SyncStatus = SyncStatus

            ' Set window title text.
            Try
                Me.Text = GetString(Me.Name, "Me.Text")
            Catch
            End Try

            ' Exit Sub still runs the Finally block below, but the immediate-mode step after it is
            ' skipped.
            If ActiveDrive Is Nothing Then
                Exit Sub
            End If

            If SyncStatus = FTMainSync.FTSyncStatus.SyncComplete Then
                ' Update connected disk label
                Dim Plug2SyncDriveName As String = ActiveDrive.DriveInfo.VolumeLabel

                ' A drive without a volume label is named from its DriveType name followed by
                ' DriveExtension, for example "Removable" plus that text.
                If (String.IsNullOrEmpty(Plug2SyncDriveName)) Then
                    Plug2SyncDriveName = String.Format("{0} {1}",
                        ActiveDrive.DriveInfo.DriveType.ToString(), DriveExtension
                                        )
                End If

                ' Only a SyncComplete status stores the drive's ID, letter and name; any other
                ' status leaves the stored record as it was.
                UpdatePSTSQLInfo(ActiveDrive.DrivePlug2SyncID, ActiveDrive.DriveLetter, Plug2SyncDriveName)
            End If

            If IsFilesWereDeleted Then
                ShowFilesWereDeletedMessage(True)
            End If

            ' Set progress baf to 0 
            sync_progress.Value = 0

            If (TrayIcon IsNot Nothing) Then
                TrayIcon.SetIcon(ClassIconTray.IconType.Default)
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            Try
                ' Collection is skipped entirely when NoGC is set.
                If Not NoGC Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try

            Try
                If Not NoGC Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try

            Try
                ' Whatever branch runs, an active drive that still exists ends connected and a
                ' missing one ends disconnected. The connected branch clears the last active drive
                ' whenever it ends disconnected, the last branch clears it only when a drive
                ' object exists but IsDriveExists is False, and the disconnected branch only
                ' re-applies disconnected.
                If Me.CurrentDeviceMode = FTDeviceMode.device_connected Then
                    If (Not ActiveDrive Is Nothing) Then
                        If IsDriveExists() Then
                            Me.SetDeviceMode(FTDeviceMode.device_connected)
                        Else
                            Me.SetDeviceMode(FTDeviceMode.device_disconnected)
                            SetLastActiveDrive("", True)
                        End If
                    Else
                        Me.SetDeviceMode(FTDeviceMode.device_disconnected)
                        SetLastActiveDrive("", True)
                    End If
                ElseIf Me.CurrentDeviceMode = FTDeviceMode.device_disconnected Then
                    Me.SetDeviceMode(FTDeviceMode.device_disconnected)
                Else
                    'This else should be never called but set disk as connected if available
                    If (Not ActiveDrive Is Nothing) Then
                        If IsDriveExists() Then
                            Me.SetDeviceMode(FTDeviceMode.device_connected)
                        Else
                            Me.SetDeviceMode(FTDeviceMode.device_disconnected)
                            SetLastActiveDrive("", True)
                        End If
                    Else
                        Me.SetDeviceMode(FTDeviceMode.device_disconnected)
                    End If
                End If

            Catch

            End Try
        End Try


        Try
            ' Runs after the Finally block, so immediate mode restarts only once the device mode
            ' is restored. It is skipped when advanced push is on, because StartSynchronization
            ' did not disable immediate mode in that case.
            If Not FTOutlookProviderHelper.IsAdvancedPushEnabled() Then
                If IsEnableImmediateMode Then
                    EnableImmediateMode()
                End If
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

#End Region

#End Region

#Region " *** Check Synchronization is Established *** "
    ''' <summary>
    ''' Reads the most recently synchronized device from tblDevices over the shared connection,
    ''' using only the first row in descending LastSyncTime order. When the table is empty or a step
    ''' throws, the ByRef arguments keep their incoming values. A NULL column makes GetString throw
    ''' after the earlier arguments have already been assigned, and the exception is only logged.
    ''' </summary>
    Public Sub GetLastSyncDriveInfo(ByRef deviceID As String, ByRef deviceLetter As String, ByRef deviceName As String)
        Dim cmdCheck As New SQLiteCommand
        Dim res As SQLiteDataReader

        Try
            ' A missing connection throws here, and the catch below only logs it.
            If (Not JaldaRel.Helpers.FTDbHelper.SQLConnection Is Nothing) Then
                If (JaldaRel.Helpers.FTDbHelper.SQLConnection.State = ConnectionState.Open) Then
                Else
                    ' The Finally block closes the connection in every case, so it ends up closed
                    ' even if it was already open before the call.
                    JaldaRel.Helpers.FTDbHelper.SQLConnection.Open()
                End If
100:            cmdCheck = JaldaRel.Helpers.FTDbHelper.SQLConnection.CreateCommand()
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If (Not cmdCheck Is Nothing) Then
                With cmdCheck
                    .CommandText = "SELECT SyncID, DeviceName, DeviceLetter FROM tblDevices" &
                    " ORDER BY LastSyncTime DESC"
120:                res = .ExecuteReader()
130:                .Dispose()
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            If Not (res Is Nothing) Then
                'Result is Exists
                If res.Read Then
                    ' Columns are read by position as SyncID, DeviceName, DeviceLetter, which is
                    ' not the order of the ByRef parameters.
                    deviceID = res.GetString(0)
                    deviceName = res.GetString(1)
                    deviceLetter = res.GetString(2)
                End If
                res.Close()
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            Try
                If FTDbHelper.SQLConnection.State = ConnectionState.Open Then
                    FTDbHelper.SQLConnection.Close()
                End If
            Catch
            End Try
            cmdCheck = Nothing
            res = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when tblDevices has a row for SyncID whose LastSyncTime is not NULL. A
    ''' null or empty SyncID returns False without touching the database, and any exception is
    ''' logged and gives False. The shared connection is closed at the end even if it was open
    ''' before the call.
    ''' </summary>
    Public Function IsEstablished(ByVal SyncID As String) As Boolean
        Dim cmdCheck As New SQLiteCommand
        Dim res As SQLiteDataReader
        Dim LastSyncTimeExist As Integer = 0

        If (String.IsNullOrEmpty(SyncID)) Then Return False

        Try
            If (Not JaldaRel.Helpers.FTDbHelper.SQLConnection Is Nothing) Then
                If (JaldaRel.Helpers.FTDbHelper.SQLConnection.State = ConnectionState.Open) Then
                Else
                    JaldaRel.Helpers.FTDbHelper.SQLConnection.Open()
                End If
100:            cmdCheck = JaldaRel.Helpers.FTDbHelper.SQLConnection.CreateCommand()
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If (Not cmdCheck Is Nothing) Then
                With cmdCheck
                    .CommandText = "SELECT LastSyncTime FROM tblDevices WHERE SyncID = @SyncID"
                    ' The ID is bound as a parameter rather than concatenated into the SQL text.
                    .Parameters.AddWithValue("@SyncID", SyncID)
120:                res = .ExecuteReader()
130:                .Dispose()
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            If Not (res Is Nothing) Then
                'Result is Exists
                If res.Read() Then
                    ' Only the first matching row is examined.
                    If Not res.IsDBNull(0) Then
                        'get it to Exists 
                        LastSyncTimeExist = 1
                    End If
                End If
                res.Close()
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message())
        Finally
            Try
                If JaldaRel.Helpers.FTDbHelper.SQLConnection.State = ConnectionState.Open Then
                    JaldaRel.Helpers.FTDbHelper.SQLConnection.Close()
                End If
            Catch
            End Try
            cmdCheck = Nothing
            res = Nothing
        End Try

        ' For example, a row whose LastSyncTime is NULL leaves the counter at 0, so the result is
        ' False.
        Return (LastSyncTimeExist > 0)
    End Function
#End Region

End Class
