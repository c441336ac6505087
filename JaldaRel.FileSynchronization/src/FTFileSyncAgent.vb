Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports JaldaRel.Log
Imports JaldaRel.Database
Imports JaldaRel.Helpers
Imports JaldaRel.DriveDatabase
Imports JaldaRel.FileSyncCommon
Imports JaldaRel.FileSynchronization

Namespace Global.JaldaRel.ImmediateSynchronization_Files

    ''' <summary>
    ''' Instant file sync. While enabled it watches the enabled PC folders and their copies on the
    ''' drive (FTPushFileSystem). Once every change has been quiet for WaitForChangesSeconds and no
    ''' changed file is locked, one run syncs with the full sync's engine (FTFolderSynchronization,
    ''' then FTFilesAplying). A run reports progress with UserState True and ends with a report whose
    ''' UserState is False. CancelAsync stops the run going on; the watching goes on until Disable.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class FTFileSyncAgent
        Inherits BackgroundWorker

        Public Event ApplyComplete(ByVal isFilesWereDeleted As Boolean)
        Public Event OnLastSyncTimeUpdate(ByVal syncTime As Date)

        Private Const WaitForChangesSeconds As Integer = 3
        Private Const CheckIntervalMilliseconds As Integer = 1000

        Private RootFolders() As FTRootFolder
        Private DriveID As String
        Private Drive As String
        Private DeletionSettings As FTDeletionSettings
        Private FilterSettings As Dictionary(Of String, Object)
        Private CustomFolders As FTCustomFolders

        ' Changes not yet synced, by full path; a later change of the same path replaces the earlier
        Private ReadOnly PendingChanges As New Dictionary(Of String, FTFileSystemInfo)
        Private IsEnabled As Boolean
        Private IsRunRequested As Boolean
        Private CheckTimer As Timer
        ' The thread that enabled the agent (the form's) starts the runs, so progress reaches it in order
        Private EnablingContext As SynchronizationContext
        ' The PC database, which every run writes: where a watched folder holds it (My Documents is the
        ' home folder under Mono), its changes must not start the next run
        Private PcDatabase As String

        ''' <summary>
        ''' Held by a run of either instant agent (this one, the Outlook one, JaldaRel.Synchronization.FTSyncAgent):
        ''' both write the PC database through its one shared connection, so their runs go one at a time.
        ''' </summary>
        Public Shared ReadOnly RunLock As New SemaphoreSlim(1, 1)

        Private WithEvents FileSync As FTFolderSynchronization
        Private WithEvents FilesUpdater As FTFilesAplying

        Public Sub New()
            MyBase.New()
            WorkerReportsProgress = True
            WorkerSupportsCancellation = True
        End Sub

        ''' <summary>
        ''' True while a run goes on.
        ''' </summary>
        Public ReadOnly Property IsWorking() As Boolean
            Get
                Return Me.IsBusy
            End Get
        End Property

        ''' <summary>
        ''' Starts (or restarts, with new settings) watching the enabled root folders. The settings are
        ''' kept as given until the next Enable.
        ''' </summary>
        Public Sub Enable(ByVal rootFolders() As FTRootFolder, ByVal driveID As String, ByVal driveLetter As String,
                          ByVal deletion As FTDeletionSettings, ByVal filters As Dictionary(Of String, Object),
                          ByVal customFolders As FTCustomFolders)
            Try
                StopWatching()

                Me.RootFolders = rootFolders
                Me.DriveID = driveID
                Me.Drive = driveLetter
                Me.DeletionSettings = deletion
                Me.FilterSettings = filters
                Me.CustomFolders = customFolders
                EnablingContext = SynchronizationContext.Current
                PcDatabase = Path.GetFullPath(New System.Data.SQLite.SQLiteConnectionStringBuilder(FTDbHelper.SQLConnection.ConnectionString).DataSource.Replace("\"c, Path.DirectorySeparatorChar))

                AddHandler FTPushFileSystem.FileSystemChanged, AddressOf FileSystem_Changed
                FTPushFileSystem.Enable(GetWatchedFolders().ToArray())
                IsEnabled = True
                CheckTimer = New Timer(AddressOf CheckPendingChanges, Nothing, CheckIntervalMilliseconds, CheckIntervalMilliseconds)
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Stops watching, drops the changes not yet synced and cancels the run going on.
        ''' </summary>
        Public Sub Disable()
            Try
                StopWatching()
                If Me.IsBusy Then
                    CancelEngine()
                    Me.CancelAsync()
                End If
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try
        End Sub

        Private Sub StopWatching()
            IsEnabled = False
            If CheckTimer IsNot Nothing Then
                CheckTimer.Dispose()
                CheckTimer = Nothing
            End If
            RemoveHandler FTPushFileSystem.FileSystemChanged, AddressOf FileSystem_Changed
            FTPushFileSystem.Disable()
            SyncLock PendingChanges
                PendingChanges.Clear()
                IsRunRequested = False
            End SyncLock
        End Sub

        ''' <summary>
        ''' The PC root and the drive copy of each enabled type, and the custom folders the engine reads
        ''' for it from the drive database (both sides). Folders that are "" or do not exist are left out.
        ''' </summary>
        Private Function GetWatchedFolders() As List(Of String)
            Dim folders As New List(Of String)
            Dim fileSyncFolders As New FTFileSyncFolders(Me.CustomFolders)

            Using dbp As New FTDriveDbProvider(Me.Drive)
                For Each rootFolder As FTRootFolder In Me.RootFolders
                    Try
                        If Not rootFolder.Enabled Then Continue For
                        If rootFolder.Type <> FTFileSyncFolders.FTSpecialFolders.Other Then
                            AddWatchedFolder(folders, FTFileSyncFolders.GetFolderPath(rootFolder.Type))
                            AddWatchedFolder(folders, FTFileSyncFolders.GetDriveFolderPath(rootFolder.Type, Me.Drive))
                        End If
                        For Each customFolder As String In dbp.GetCustomFolders(Convert.ToInt32(rootFolder.Type))
                            Dim pcFolder As String = FTDbProvider.GetFileFoldersRealPath(customFolder, Me.DriveID)
                            If String.IsNullOrEmpty(pcFolder) Then pcFolder = fileSyncFolders.GetRealEntryPath(customFolder, rootFolder.Type)
                            AddWatchedFolder(folders, pcFolder)
                            AddWatchedFolder(folders, FTFileSyncFolders.GetDriveRealEntryPath(customFolder, Me.Drive, rootFolder.Type, customFolder))
                        Next
                    Catch ex As Exception
                        FTLog.Error(ex.Message)
                    End Try
                Next
            End Using
            Return folders
        End Function

        Private Sub AddWatchedFolder(ByVal folders As List(Of String), ByVal folderPath As String)
            If String.IsNullOrEmpty(folderPath) OrElse Not Directory.Exists(folderPath) Then Return
            folderPath = folderPath.Replace("\"c, Path.DirectorySeparatorChar)
            If Not folders.Contains(folderPath) Then folders.Add(folderPath)
        End Sub

        Private Sub FileSystem_Changed(ByVal change As FTFileSystemInfo)
            Try
                If Not IsEnabled OrElse change.FullPath.StartsWith(PcDatabase) Then Return
                If FTFileSyncFiles.IsExcludedExtension(New FileInfo(change.FullPath)) Then Return
                SyncLock PendingChanges
                    PendingChanges(change.FullPath) = change
                End SyncLock
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Timer tick: passes a cancellation on to the engine, or starts a run once every pending change
        ''' has settled.
        ''' </summary>
        Private Sub CheckPendingChanges(ByVal state As Object)
            Try
                If Me.IsBusy Then
                    If Me.CancellationPending Then CancelEngine()
                    Return
                End If
                SyncLock PendingChanges
                    If Not IsEnabled OrElse IsRunRequested OrElse PendingChanges.Count = 0 Then Return
                    For Each change As FTFileSystemInfo In PendingChanges.Values
                        If Not FTFileSyncFiles.IsWaitTimeForChangesExpired(change, WaitForChangesSeconds) Then Return
                        If FTFileSyncFiles.IsFileLocked(change.FullPath) Then Return
                    Next
                    IsRunRequested = True
                End SyncLock
                If EnablingContext Is Nothing Then
                    StartRun(Nothing)
                Else
                    EnablingContext.Post(AddressOf StartRun, Nothing)
                End If
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try
        End Sub

        Private Sub StartRun(ByVal state As Object)
            Try
                ' While the Outlook agent runs the changes wait for a later tick
                If IsEnabled AndAlso Not Me.IsBusy AndAlso RunLock.Wait(0) Then Me.RunWorkerAsync()
            Catch ex As Exception
                FTLog.Error(ex.Message)
            Finally
                SyncLock PendingChanges
                    IsRunRequested = False
                End SyncLock
            End Try
        End Sub

        ''' <summary>
        ''' One run, the same steps as the full sync's file part (FTMainSync): compare, count, apply.
        ''' The changes seen so far are covered by it; those seen while it goes on wait for the next.
        ''' </summary>
        Protected Overrides Sub OnDoWork(ByVal e As DoWorkEventArgs)
            Dim isApplied As Boolean = False
            Dim isFilesWereDeleted As Boolean = False
            Try
                SyncLock PendingChanges
                    PendingChanges.Clear()
                End SyncLock
                Me.ReportProgress(0, True)

                FileSync = New FTFolderSynchronization(Me.FilterSettings, Me.DeletionSettings, Me.CustomFolders)
                FileSync.Connection = FTDbHelper.SQLConnection
                If Me.CancellationPending Then Exit Try
                FileSync.Synchronize(Me.RootFolders, Me.DriveID, Me.Drive)
                If Me.CancellationPending Then Exit Try
                FileSync = Nothing

                FilesUpdater = New FTFilesAplying(Me.DeletionSettings, Me.Drive)
                isFilesWereDeleted = FilesUpdater.IsFilesWereDeletedOnCurrentComputer
                If Me.CancellationPending Then Exit Try
                FilesUpdater.Apply(FilesUpdater.ItemCount, 0)
                isApplied = Not (Me.CancellationPending OrElse FilesUpdater.CancellationPending)
            Catch ex As Exception
                FTLog.Error(ex.Message)
            Finally
                FileSync = Nothing
                FilesUpdater = Nothing
            End Try

            Try
                If isApplied Then
                    RaiseEvent OnLastSyncTimeUpdate(Now)
                    RaiseEvent ApplyComplete(isFilesWereDeleted)
                End If
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try
            Me.ReportProgress(100, False)
            RunLock.Release()
        End Sub

        Private Sub CancelEngine()
            Dim folderSync As FTFolderSynchronization = FileSync
            Dim filesApplying As FTFilesAplying = FilesUpdater
            If folderSync IsNot Nothing Then folderSync.CancellationPending = True
            If filesApplying IsNot Nothing Then filesApplying.CancellationPending = True
        End Sub

        Private Sub FileSync_ReportEvent(ByVal Value As Long) Handles FileSync.ReportEvent
            ReportEngineProgress(Value)
        End Sub

        Private Sub FilesUpdater_ReportEvent(ByVal Value As Long) Handles FilesUpdater.ReportEvent
            ReportEngineProgress(Value)
        End Sub

        Private Sub ReportEngineProgress(ByVal value As Long)
            Try
                If Me.CancellationPending Then CancelEngine()
                Me.ReportProgress(CInt(value), True)
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try
        End Sub

    End Class

End Namespace
