' Runs one background synchronization pass that pairs Outlook stores with PST files in a folder
' under the working path and syncs chosen folders, then applies the collected changes. Synchronize
' stores its arguments, creates the folders and a fresh BackgroundWorker, and starts DoWork.
' DoWork runs fixed phases in order: Outlook sync, folder sync, counting pending Outlook and file
' changes, then applying them. The phase objects live in WithEvents fields, so their ReportEvent
' calls become worker progress and StopSynchronization can flag whichever phase is running.
' CloseOutlook always runs at the end to release every COM session and store, and
' RunWorkerCompleted then raises SyncComplete with the final status.
Imports System.ComponentModel
Imports JaldaRel.FileSynchronization
Imports System.Collections.Generic
Imports JaldaRel
Imports JaldaRel.Utils
Imports JaldaRel.Log
Imports JaldaRel.Helpers
Imports JaldaRel.FileSyncCommon
Imports JaldaRel.OutlookFilters
Imports JaldaRel.Database
Imports JaldaRel.Synchronization
Imports JaldaRel.Synchronization.ClassesSynchronization
Imports Plug2Sync.ModuleMains
Imports JaldaRel.Synchronization.Preview
Imports Redemption

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class FTMainSync
#Region "Class constructor"
    ''' <summary>
    ''' Relative to WorkingPath; CreateDirs combines it with WorkingPath to build the folder tree.
    ''' </summary>
    Private Const DriveRootDir As String = "Plug2Sync"

    Private DriveFoldersDir As String = IO.Path.Combine(DriveRootDir, "Folders")
    Private DriveOutlookDir As String = IO.Path.Combine(DriveRootDir, "Outlook")
    ''' <summary>
    ''' Filled by CreateDirs with the full Outlook folder path; InitOutlook looks there for the PST
    ''' files that pair with profile stores.
    ''' </summary>
    Private DriveOutlookPath As String = String.Empty
#End Region

#Region "Class members"
    Public Enum FTSyncStatus
        SyncComplete
        SyncStopped
        SyncFailed
    End Enum
    ''' <summary>
    ''' Reset to SyncComplete at the start of DoWork and set to SyncFailed only when an exception
    ''' reaches DoWork's outer handler. Errors caught inside a phase are logged but leave the status
    ''' unchanged.
    ''' </summary>
    Private SyncStatus As FTSyncStatus = FTSyncStatus.SyncComplete

    Private WithEvents SyncBackgroundWorker As BackgroundWorker

    Private WorkingPath As String

    Private SyncGUID As String
    Private FoldersToSync() As FTRootFolder
    Private SyncOutlook As Boolean
    ''' <summary>
    ''' Taken from FilesUpdater during the file phase and passed out through SyncComplete.
    ''' </summary>
    Private IsFilesWereDeleted As Boolean = False

    Public Event SyncComplete(ByVal SyncStatus As FTSyncStatus, ByVal EnableImmediateMode As Boolean, ByVal IsFilesWereDeleted As Boolean)
    Public Event ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)

    Private WithEvents AppChange As FTApplySyncChanges = Nothing

    Private WithEvents FilesUpdater As FTFilesAplying = Nothing
    Private SettingsCustomFolders As FTCustomFolders

    Private WithEvents OutlookSync As FTOutlookSynchronization = Nothing
    Private WithEvents FileSync As FTFolderSynchronization = Nothing

    ''' <summary>
    ''' Pairs for the current pass, keyed by a store ID. InitOutlook replaces it, CloseOutlook
    ''' clears it and sets it to Nothing, so it is only usable between those two calls.
    ''' </summary>
    Private Plug2SyncRdoStores As Dictionary(Of String, JaldaRel.Synchronization.FTPlug2SyncStore) = New Dictionary(Of String, JaldaRel.Synchronization.FTPlug2SyncStore)

    Private isTrialValue As Boolean
    Public Property IsTrial() As Boolean
        Get
            Return isTrialValue
        End Get
        Set(ByVal value As Boolean)
            isTrialValue = value
        End Set
    End Property

    Private _IsBusy As Boolean
    Public ReadOnly Property IsBusy() As Boolean
        Get
            Return _IsBusy
        End Get
    End Property
#End Region

#Region "Class methods"
    ''' <summary>
    ''' Runs on every Synchronize call, so each pass gets its own BackgroundWorker, and the
    ''' WithEvents field moves the DoWork, ProgressChanged and RunWorkerCompleted handlers to it. A
    ''' directory error is only logged, which leaves DriveOutlookPath at its previous value.
    ''' </summary>
    Private Sub Initialize()
        Try
            SyncBackgroundWorker = New BackgroundWorker
            CreateDirs()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the root and Outlook folders under WorkingPath when they are missing. For example, a
    ''' working path of "E:\" gives "E:\Plug2Sync\Outlook" as DriveOutlookPath.
    ''' </summary>
    Private Sub CreateDirs()
        Dim tmpDir As String
        tmpDir = IO.Path.Combine(WorkingPath, DriveRootDir)
        If Not IO.Directory.Exists(tmpDir) Then
            IO.Directory.CreateDirectory(tmpDir)
        End If
        tmpDir = ""
        tmpDir = IO.Path.Combine(WorkingPath, DriveOutlookDir)
        If Not IO.Directory.Exists(tmpDir) Then
            IO.Directory.CreateDirectory(tmpDir)
        End If
        DriveOutlookPath = tmpDir
    End Sub

    ''' <summary>
    ''' Returns without doing anything when workingPath is null or empty. Otherwise it copies the
    ''' arguments into fields read later on the worker thread; SettingsCustomFolders is passed
    ''' ByRef, but only its reference is stored.
    ''' </summary>
    Public Sub Synchronize(ByVal workingPath As String, _
                            ByVal syncGUID As String, _
                            ByVal FoldersToSync() As FTRootFolder, _
                            ByVal SyncOutlook As Boolean, ByRef SettingsCustomFolders As FTCustomFolders, _
                            ByVal IsTrial As Boolean)

        If String.IsNullOrEmpty(workingPath) Then Return
        Me.IsTrial = IsTrial

        Me.WorkingPath = workingPath
        Me.FoldersToSync = FoldersToSync
        Me.SyncOutlook = SyncOutlook
        Me.SyncGUID = syncGUID

        Me.SettingsCustomFolders = SettingsCustomFolders

        Initialize()

        ' Both flags must be set before RunWorkerAsync. ReportProgress throws without progress
        ' support, and CancelAsync throws without cancellation support.
        SyncBackgroundWorker.WorkerReportsProgress = True
        SyncBackgroundWorker.WorkerSupportsCancellation = True
        Try
            SyncBackgroundWorker.RunWorkerAsync()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    <MTAThread()> _
    Private Sub SyncBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles SyncBackgroundWorker.DoWork
        Dim SyncStartTime As DateTime
        Dim tmpRdoSession As RDOSession = Nothing ' RDO session for outlook synchronization
        Dim tmpRdoSession2 As RDOSession = Nothing ' RDO session for outler from clound to drive synchronization
        SyncStartTime = Date.Now
        Try
            FTLog.Information("-----------------------------------------------------------------")
            FTLog.Information(String.Format("Synchronization started: {0}. ", SyncStartTime))

            _IsBusy = True
            IsFilesWereDeleted = False
            Dim startDate As DateTime = Now
            '=============================================================================================
            'Set default sync stage
            SyncStatus = FTSyncStatus.SyncComplete
            ' A Nothing array throws here, reaches the outer handler, and the pass ends with
            ' SyncFailed.
            Dim SyncFolders As Boolean = (FoldersToSync.Length > 0)
            '=============================================================================================
            'Check if thread has cancellation request
            If SyncBackgroundWorker.CancellationPending Then Exit Try

            FTDbProvider.AddDeviceInfo(ActiveDrive.DriveInfo.VolumeLabel, ActiveDrive.DriveLetter, ActiveDrive.DrivePlug2SyncID)
            If SyncOutlook Then
                Try
                    InitOutlook(DriveOutlookPath, tmpRdoSession, tmpRdoSession2)
                    ' The Outlook sync runs only when InitOutlook produced at least one store pair
                    ' and the profile session is logged on.
                    If tmpRdoSession IsNot Nothing And Plug2SyncRdoStores.Count > 0 AndAlso tmpRdoSession.LoggedOn Then
                        OutlookSync = New FTOutlookSynchronization(IsTrial)
                        OutlookSync.Sync(CDOOutlookSync.StorePosition.Right, Plug2SyncRdoStores, WorkingPath, ActiveDrive.DrivePlug2SyncID)
                        OutlookSync = Nothing
                        ' Exit Sub inside this Try still runs the outer Finally, so CloseOutlook
                        ' and the timing log happen on every cancelled exit.
                        If SyncBackgroundWorker.CancellationPending Then Exit Sub
                    End If
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try
            End If

            ' One deletion-settings object is shared by the folder sync phase and the
            ' file-applying phase.
            Dim deletionSettings As FTDeletionSettings
            With SettingsFormDeletionOptions.Default
                deletionSettings = New FTDeletionSettings(.DeleteOnCurrent, .DeleteOnDrive, .DeleteFilesPermanently)
            End With
            If SyncFolders Then
                Try
                    ' Copies every property of the file-filter settings into a name-to-value
                    ' dictionary for FTFolderSynchronization.
                    Dim userFilters As New Dictionary(Of String, Object)
                    With SettingsFileFilters.Default
                        For Each sp As System.Configuration.SettingsProperty In .Properties
                            userFilters.Add(sp.Name, .Item(sp.Name))
                        Next
                    End With
                    FileSync = New FTFolderSynchronization(userFilters, deletionSettings, SettingsCustomFolders)
                    ' The connection must be assigned before Synchronize is called on the folder
                    ' sync object.
                    FileSync.Connection = FTDbHelper.SQLConnection
                    '=============================================================================================
                    'Check if thread has cancellation request
                    If SyncBackgroundWorker.CancellationPending Then Exit Sub
                    FileSync.Synchronize(FoldersToSync, ActiveDrive.DrivePlug2SyncID, ActiveDrive.DriveLetter)
                    'Check if thread has cancellation request
                    If SyncBackgroundWorker.CancellationPending Then Exit Sub
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try
                ' Cleared so that StopSynchronization no longer flags a finished phase.
                FileSync = Nothing
            End If

            ' Both counts are gathered before any Apply call. For example, 40 Outlook items and 60
            ' file items give addedItemsCount 100 and updatedItemsCount 40. AppChange.Apply then
            ' gets 100, and FilesUpdater.Apply gets 100 and 40.
            Dim addedItemsCount As Long = 0
            Dim updatedItemsCount As Long = 0

            If SyncOutlook Then
                Try
                    If tmpRdoSession IsNot Nothing AndAlso tmpRdoSession.LoggedOn Then
                        ' The constructor only supplies the count here; its Apply call waits until
                        ' the file phase has added its own count.
                        AppChange = New FTApplySyncChanges
                        addedItemsCount = AppChange.ItemCount
                        updatedItemsCount = addedItemsCount
                    End If
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try
            End If

            If SyncFolders Then
                Try
                    ' The file phase adds its count to the Outlook count and records whether files
                    ' were deleted on this computer.
                    FilesUpdater = New FTFilesAplying(deletionSettings, ActiveDrive.DriveLetter)
                    addedItemsCount += FilesUpdater.ItemCount
                    IsFilesWereDeleted = FilesUpdater.IsFilesWereDeletedOnCurrentComputer
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try
            End If

            If SyncOutlook Then
                Try
                    If tmpRdoSession IsNot Nothing AndAlso tmpRdoSession.LoggedOn Then
                        ' Each Apply is wrapped in its own Try, so a failure in the Outlook apply
                        ' still lets the file apply run.
                        If AppChange IsNot Nothing Then AppChange.Apply(addedItemsCount, Plug2SyncRdoStores)
                    End If
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try
            End If
            If SyncBackgroundWorker.CancellationPending Then Exit Try

            If SyncFolders Then
                Try
                    If FilesUpdater IsNot Nothing Then FilesUpdater.Apply(addedItemsCount, updatedItemsCount)
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try
                FilesUpdater = Nothing
            End If
            AppChange = Nothing
            ' Writes the elapsed time of the phases to the console, separate from the log entries
            ' in Finally.
            Console.WriteLine(Now - startDate)
            If SyncBackgroundWorker.CancellationPending Then Exit Try
            ' Reported only when the pass was not cancelled, just before RunWorkerCompleted fires.
            SyncBackgroundWorker.ReportProgress(99)
        Catch ex As Exception
            FTLog.Error(ex.Message)
            ' Only exceptions that escape the per-phase handlers reach here, for example a Nothing
            ' FoldersToSync or a failing AddDeviceInfo.
            SyncStatus = FTSyncStatus.SyncFailed
        Finally
            ' Runs on success, failure and every Exit Try or Exit Sub, so COM objects are released
            ' once per pass.
            CloseOutlook(tmpRdoSession, tmpRdoSession2)
            Dim SyncEndTime As DateTime = DateTime.Now
            FTLog.Information("-----------------------------------------------------------------")
            FTLog.Information(String.Format("Synchronization ended: {0}. ", DateTime.Now))
            Dim spanTime As System.TimeSpan = SyncEndTime - SyncStartTime
            FTLog.Information(String.Format("Synchronization completed in: {0}. ", spanTime.ToString()))
            FTLog.Information("-----------------------------------------------------------------")
            ' Clearing the phase fields keeps a later StopSynchronization from flagging objects
            ' from a finished pass.
            OutlookSync = Nothing
            FileSync = Nothing
            FilesUpdater = Nothing
            AppChange = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Each release step is wrapped in its own Try, so one failing logoff or release does not stop
    ''' the others. Nothing propagates to DoWork's Finally.
    ''' </summary>
    Private Sub CloseOutlook(ByRef tmpRdoSession1 As Redemption.RDOSession, ByRef tmpRdoSession2 As Redemption.RDOSession)
        Try
            If tmpRdoSession1 IsNot Nothing AndAlso tmpRdoSession1.LoggedOn Then
                tmpRdoSession1.Logoff()
            End If
        Catch
        End Try
        Try
            If Plug2SyncRdoStores Is Nothing = False Then
                For Each rStores As JaldaRel.Synchronization.FTPlug2SyncStore In Plug2SyncRdoStores.Values
                    Try
                        Try
                            ' Each pair's session is logged off before its two stores and the
                            ' session are released and their references set to Nothing.
                            If rStores.RightSession.LoggedOn Then
                                rStores.RightSession.Logoff()
                            End If
                        Catch
                        Finally
                            FTComObjects.ReleaseComObject(rStores.LeftStore)
                            FTComObjects.ReleaseComObject(rStores.RightStore)
                            FTComObjects.ReleaseComObject(rStores.RightSession)
                            rStores.LeftStore = Nothing
                            rStores.RightStore = Nothing
                            rStores.RightSession = Nothing
                        End Try
                    Catch
                    End Try
                Next
                Plug2SyncRdoStores.Clear()
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ' Set to Nothing even after Clear, so the next pass depends on InitOutlook creating a
            ' new dictionary.
            Plug2SyncRdoStores = Nothing
            ReleaseComObject(tmpRdoSession1)
            tmpRdoSession1 = Nothing
            Try
                ' The collect-and-wait pair runs twice, so objects freed by finalizers in the
                ' first round are also collected in the second.
                If NoGC = False Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try
            Try
                If NoGC = False Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Logs the profile session on and builds Plug2SyncRdoStores in two passes. The first pass
    ''' pairs profile stores with PST files in PstPath; the second, skipped in trial mode, adds
    ''' drive PST files that have no pair yet as new profile stores. The session is returned ByRef,
    ''' so DoWork can test and close it even if this method throws.
    ''' </summary>
    Private Sub InitOutlook(ByVal PstPath As String, ByRef tmpRdoSession1 As Redemption.RDOSession, ByRef tmpRdoSession2 As Redemption.RDOSession)
        tmpRdoSession1 = New Redemption.RDOSession
        If tmpRdoSession1 IsNot Nothing AndAlso tmpRdoSession1.LoggedOn = False Then
            tmpRdoSession1.Logon()
        End If
        Dim syncPstFolder As String = PstPath
        Dim pstFiles As String() ' List of pst files on drive
        'Get number of stores. Initialize iteration from 1.
        Plug2SyncRdoStores = New Dictionary(Of String, JaldaRel.Synchronization.FTPlug2SyncStore)()
        Dim storesCount As Integer = tmpRdoSession1.Stores.Count
        ' RDO store collections are 1-based, so the loop runs from 1 to Count inclusive.
        For i As Integer = 1 To storesCount
            Dim defaultStore As Boolean = False
            Try
                Dim ID As String = tmpRdoSession1.Stores.Item(i).EntryID
                Dim fullPath As String = String.Empty

                ' In trial mode only the default store is considered.
                If IsTrial AndAlso Not tmpRdoSession1.Stores.Item(i).Default Then Continue For
                If tmpRdoSession1.Stores.Item(i).Default Then
                    defaultStore = True
                    fullPath = FTGlobals.GetDefaultPstName(tmpRdoSession1, PstPath)
                Else
                    'Skip current store if its Plug2Sync store
                    Dim storeFilePath As String = ""
                    ' PST stores use their real file path. Exchange mailboxes and public folders
                    ' get a file name made from the store name plus ".pst". Any other kind throws,
                    ' and the catch below skips that store.
                    If tmpRdoSession1.Stores.Item(i).StoreKind = Redemption.TxStoreKind.skPstAnsi Or _
                    tmpRdoSession1.Stores.Item(i).StoreKind = Redemption.TxStoreKind.skPstUnicode Then
                        storeFilePath = CType(tmpRdoSession1.Stores.Item(i), Redemption.RDOPstStore).PstPath
                    ElseIf tmpRdoSession1.Stores.Item(i).StoreKind = Redemption.TxStoreKind.skPrimaryExchangeMailbox Or _
                        tmpRdoSession1.Stores.Item(i).StoreKind = Redemption.TxStoreKind.skDelegateExchangeMailbox Or _
                        tmpRdoSession1.Stores.Item(i).StoreKind = Redemption.TxStoreKind.skPublicFolders Then
                        storeFilePath = tmpRdoSession1.Stores.Item(i).Name & ".pst"
                    Else
                        Throw New Exception("Uknown type of store.")
                    End If

                    ' Skips stores whose file is already on the active drive, comparing with
                    ' backslashes on both sides. For example, if DriveLetter is "E:", a store at
                    ' "E:/x/a.pst" becomes "E:\x\a.pst" and is skipped.
                    If storeFilePath.Replace("/", "\").StartsWith(ActiveDrive.DriveLetter.Replace("/", "\") & "\") Then Continue For
                    fullPath = System.IO.Path.GetFileName(storeFilePath)
                End If
                ' Only the file name is kept, so the paired file is looked up in the drive's
                ' Outlook folder, not the store's original folder.
                fullPath = System.IO.Path.Combine(syncPstFolder, fullPath)
                ' Non-default stores are paired only when a matching file already exists in
                ' PstPath. The default store is paired even without one.
                If Not System.IO.File.Exists(fullPath) AndAlso Not tmpRdoSession1.Stores.Item(i).Default Then Continue For
                Dim storeSession As New RDOSession()
                Dim leftStore As RDOStore = FTOutlookSession.LogonPSTStore(storeSession, fullPath, tmpRdoSession1.Stores.Item(i).Name, "", False)
                Dim syncStore As New JaldaRel.Synchronization.FTPlug2SyncStore(tmpRdoSession1.Stores.Item(i), leftStore, storeSession)
                ' The pair is keyed by the profile store's EntryID.
                Plug2SyncRdoStores.Add(ID, syncStore)
            Catch ex As Exception
                ' A failure on the default store is rethrown to DoWork's Outlook handler, which
                ' logs it and skips OutlookSync.Sync. Failures on other stores only drop that
                ' store.
                If defaultStore Then Throw ex
            End Try
            ' Cancellation returns early with whatever pairs are built so far, and DoWork still
            ' sees them.
            If SyncBackgroundWorker.CancellationPending Then Exit Sub
        Next
        'if option for drive to cloud than add new pst file in Plug2SyncRdoStores
        pstFiles = System.IO.Directory.GetFiles(syncPstFolder, "*.pst")
        If Not IsTrial Then
            For Each pstFile As String In pstFiles
                Try
                    ' The default store's file on the drive was already handled in the first loop.
                    If System.IO.Path.GetFileName(pstFile) = FTGlobals.GetDefaultPstName(tmpRdoSession1, syncPstFolder) Then Continue For
                    Dim isAlreadyPaired As Boolean = False
                    For Each syncStore As JaldaRel.Synchronization.FTPlug2SyncStore In Plug2SyncRdoStores.Values
                        ' Compares each pair's RightStore path with the drive file; a non-PST
                        ' RightStore throws here, and the empty catch skips this file.
                        If DirectCast(syncStore.RightStore, Redemption.RDOPstStore).PstPath = pstFile Then
                            isAlreadyPaired = True
                            Exit For
                        End If
                    Next
                    If isAlreadyPaired = False Then
                        ' The new profile store is created in the default store's folder under the
                        ' drive file's name. A non-PST default store makes this cast fail, which
                        ' silently skips the file.
                        Dim pstParentFolder As String = System.IO.Path.GetDirectoryName(CType(tmpRdoSession1.Stores.DefaultStore, Redemption.RDOPstStore).PstPath)
                        pstParentFolder = System.IO.Path.Combine(pstParentFolder, System.IO.Path.GetFileName(pstFile))
                        Dim rdoNewSession As New RDOSession()
                        Dim newRightStore As RDOStore = FTOutlookSession.LogonPSTStore(rdoNewSession, pstFile, Nothing, "", False)
                        Dim newLeftPSTStore As RDOStore = tmpRdoSession1.Stores.AddPSTStore(pstParentFolder, Reflection.Missing.Value, newRightStore.Name)
                        Dim syncStore As New JaldaRel.Synchronization.FTPlug2SyncStore(newLeftPSTStore, newRightStore, rdoNewSession)
                        ' Unlike the first loop, the key is derived from the newly added profile
                        ' store with FTOutlookProvider.GetStoreID.
                        Dim ID As String = FTOutlookProvider.GetStoreID(newLeftPSTStore)
                        Plug2SyncRdoStores.Add(ID, syncStore)
                    End If
                Catch
                End Try
                If SyncBackgroundWorker.CancellationPending Then Exit Sub
            Next
        End If
    End Sub

    <DebuggerStepThrough()> _
    Private Sub SyncBackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles SyncBackgroundWorker.ProgressChanged
        ' BackgroundWorker raises ProgressChanged on the thread that started it when that thread
        ' has a synchronization context, so listeners of this event run there.
        RaiseEvent ProgressChanged(sender, e)
    End Sub

    <DebuggerStepThrough()> _
    Private Sub SyncBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles SyncBackgroundWorker.RunWorkerCompleted
        ' Cleared here rather than at the end of DoWork, so IsBusy stays True until completion is
        ' delivered. The immediate-mode argument of SyncComplete is always True.
        _IsBusy = False
        RaiseEvent SyncComplete(SyncStatus, True, IsFilesWereDeleted)
    End Sub

    ''' <summary>
    ''' DoWork checks CancellationPending only between phases, so the running phase object is
    ''' flagged too. Setting SyncStatus has no lasting effect if DoWork has not yet reached its
    ''' reset to SyncComplete.
    ''' </summary>
    Public Sub StopSynchronization()
        Try
            If SyncBackgroundWorker IsNot Nothing Then
                SyncStatus = FTSyncStatus.SyncStopped
                If SyncBackgroundWorker.IsBusy Then
                    If AppChange IsNot Nothing Then AppChange.CancellationPending = True
                    If FilesUpdater IsNot Nothing Then FilesUpdater.CancellationPending = True
                    If OutlookSync IsNot Nothing Then OutlookSync.CancellationPending = True
                    If FileSync IsNot Nothing Then FileSync.CancellationPending = True
                    SyncBackgroundWorker.CancelAsync()
                End If
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

#Region "Synchronization events"
    ''' <summary>
    ''' All four ReportEvent handlers forward a Long value through CInt. A value outside the Integer
    ''' range or outside 0 to 100 makes CInt or ReportProgress throw, and that exception is only
    ''' logged.
    ''' </summary>
    Private Sub AppChange_ReportEvent(ByVal Value As Long) Handles AppChange.ReportEvent
        Try
            SyncBackgroundWorker.ReportProgress(CInt(Value))
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub
    Private Sub FilesUpdater_ReportEvent(ByVal Value As Long) Handles FilesUpdater.ReportEvent
        Try
            SyncBackgroundWorker.ReportProgress(CInt(Value))
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub
    Private Sub FileSync_ReportEvent(ByVal Value As Long) Handles FileSync.ReportEvent
        Try
            SyncBackgroundWorker.ReportProgress(CInt(Value))
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub
    Private Sub OutlookSync_ReportEvent(ByVal Value As Long) Handles OutlookSync.ReportEvent
        Try
            SyncBackgroundWorker.ReportProgress(CInt(Value))
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub
#End Region

#End Region

End Class
