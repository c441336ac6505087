' Synchronizes the folder trees of paired Outlook stores through Redemption RDO objects. For each
' store pair it walks the left store's top-level folders and their descendants, then the right
' store's, finding or creating a partner folder in the other store and passing each pair to
' FTOutlookFoldersSync.SyncOutlookFolders for item sync. A per-pair dictionary of ignored and
' synchronized entry IDs is shared by every SyncFolder call, so a pair handled in the left pass is
' skipped in the right pass. Progress comes from a total counted before any sync, and cancellation
' is checked between folders at every level.
Imports JaldaRel.FileSynchronization
Imports JaldaRel.Helpers
Imports JaldaRel.DriveDatabase
Imports Redemption
Imports System.Data.SQLite
Imports System.Runtime.InteropServices

Imports JaldaRel.Database
Imports JaldaRel.Database.FTDbProvider
Imports JaldaRel.Helpers.FTOutlookProvider
Imports JaldaRel.Helpers.FTOutlookProviderHelper
Imports JaldaRel.Log
Imports JaldaRel.Utils
Imports JaldaRel.OutlookFilters

<ComVisible(False)> Public Class FTOutlookSynchronization

    ''' <summary>
    ''' tblSync row ID, written by DefinePSTSQL. Sync declares a local SyncID inside its Using
    ''' block, and that local hides this field there.
    ''' </summary>
    Private SyncID As Long = -1
    ''' <summary>
    ''' Running item total for progress. Sync sets it to zero, and ProgressPlus only adds to it
    ''' while the sum stays within ItemsCount.
    ''' </summary>
    Private CurrentCount As Long = 0
    Private SynchronizedFolders As Collection

    ''' <summary>
    ''' Keyed by the entry IDs of the session's default folders and rebuilt for each store pair.
    ''' Only the keys are read, through Contains in the trial branch of Sync.
    ''' </summary>
    Private DefaulFolderCollection As New Collection
    ''' <summary>
    ''' Store ID of the current pair's left store. It is set at the start of each pair and passed to
    ''' every pair-metadata call and Deleted Items lookup for that pair.
    ''' </summary>
    Private tmpRdoStoreID1 As String
    ''' <summary>
    ''' Store ID of the current pair's right store, kept alongside tmpRdoStoreID1 for the same pair.
    ''' </summary>
    Private tmpRdoStoreID2 As String

    ''' <summary>
    ''' Raised by ProgressPlus with progress in tenths, from 0 to 10, and only when the value
    ''' changes.
    ''' </summary>
    Public Event ReportEvent(ByVal Value As Long)

    ''' <summary>
    ''' When False, SyncFolder also skips a folder whose parent is recorded as ignored. The value is
    ''' passed on to GetIgnoredFolders as well.
    ''' </summary>
    Private usePartnersFoldersValue As Boolean
    Public Property UsePartnersFolders As Boolean
        Get
            Return usePartnersFoldersValue
        End Get
        Set(ByVal value As Boolean)
            usePartnersFoldersValue = value
        End Set
    End Property

    ''' <summary>
    ''' Set by Sync and passed to the pair-metadata lookups and updates in SyncFolder.
    ''' </summary>
    Public Property DriveID As String

    Private isTrialValue As Boolean
    ''' <summary>
    ''' In trial mode only the first store pair's top-level default folders on the left side are
    ''' synced. Other folders, including all subfolders and the whole right side, are only recorded
    ''' in the drive database.
    ''' </summary>
    Public Property IsTrial As Boolean
        Get
            Return isTrialValue
        End Get
        Set(ByVal value As Boolean)
            isTrialValue = value
        End Set
    End Property

    Private _CancellationPending As Boolean = False
    ''' <summary>
    ''' The getter latches True once IsDriveExists reports the drive gone, so removing the drive
    ''' cancels the run. The setter also pushes the value into FTOutlookFoldersSync so item-level
    ''' sync sees it.
    ''' </summary>
    Public Property CancellationPending As Boolean
        Get
            If (Not _CancellationPending) Then
                ' Each read while not cancelled probes the drive, so every cancellation check in
                ' the loops is also a drive-presence check.
                If (Not IsDriveExists()) Then
                    _CancellationPending = True
                End If
            End If
            Return _CancellationPending
        End Get
        Set(ByVal value As Boolean)
            _CancellationPending = value
            FTOutlookFoldersSync.OutFolderCancellationPending = value
        End Set
    End Property

    ''' <summary>
    ''' Cached entry ID of Deleted Items for the store matching tmpRdoStoreID1. An empty value means
    ''' not yet looked up.
    ''' </summary>
    Private _DeletedFolderEntryID1 As String = String.Empty
    ''' <summary>
    ''' Cached entry ID of Deleted Items for the store matching tmpRdoStoreID2.
    ''' </summary>
    Private _DeletedFolderEntryID2 As String = String.Empty

    ''' <summary>
    ''' Returns the Deleted Items entry ID for one of the current pair's stores and fills the
    ''' matching cache on first use. A store whose ID is not tmpRdoStoreID1 gets the second cache's
    ''' value.
    ''' </summary>
    Private Function GetDeletedFolderEntryID(ByRef Store As RDOStore) As String
        Dim entryId As String = String.Empty
        If GetStoreID(Store) = tmpRdoStoreID1 Then
            entryId = _DeletedFolderEntryID1
        ElseIf GetStoreID(Store) = tmpRdoStoreID2 Then
            entryId = _DeletedFolderEntryID2
        End If

        ' A failed lookup leaves the cache empty, so the next call tries again instead of keeping
        ' a bad value.
        If String.IsNullOrEmpty(entryId) Then
            Dim Folder As RDOFolder = Nothing
            Try
                Folder = Store.GetDefaultFolder(rdoDefaultFolders.olFolderDeletedItems)
                If GetStoreID(Store) = tmpRdoStoreID1 Then
                    _DeletedFolderEntryID1 = Folder.EntryID
                ElseIf GetStoreID(Store) = tmpRdoStoreID2 Then
                    _DeletedFolderEntryID2 = Folder.EntryID
                End If
            Catch
            End Try
            ' The entry ID string is already copied into the cache, so the COM folder can be
            ' released here.
            Try
                FTComObjects.ReleaseComObject(Folder)
            Catch
            Finally
                Folder = Nothing
            End Try
        End If
        If GetStoreID(Store) = tmpRdoStoreID1 Then
            Return _DeletedFolderEntryID1
        Else
            Return _DeletedFolderEntryID2
        End If
    End Function

    ''' <summary>
    ''' Runs one full synchronization over every store pair: it counts items for progress, then for
    ''' each pair runs a left pass and a right pass over the top-level folders. SyncDirection is
    ''' only stored in tblSync through UpdatePSTSQLInfo. Errors are logged, not rethrown, and the
    ''' SQL connection is closed on exit.
    ''' </summary>
    Public Sub Sync(ByVal SyncDirection As Integer, ByRef Plug2SyncStores As Dictionary(Of String, JaldaRel.Synchronization.FTPlug2SyncStore), ByVal DrivePath As String, ByVal DriveID As String)

        Dim CurrentFolder As RDOFolder = Nothing
        Dim TmpFolder As RDOFolder = Nothing

        Try
            _DrivePath = DrivePath
            Me.DriveID = DriveID
            ' Copies the current cancel state, including a drive-loss latch, into item-level sync
            ' before any folder work.
            FTOutlookFoldersSync.OutFolderCancellationPending = CancellationPending
            ' ItemsCount is only added to below and is never cleared in this method.
            CurrentCount = 0

170:        If Not SQLConnection Is Nothing Then
                ' DefinePSTSQL and UpdatePSTSQLInfo both reopen the connection when it is closed,
                ' so this open only covers work done before them.
                With SQLConnection
                    If .State <> ConnectionState.Open Then .Open()
                End With
            Else
240:            Throw New Exception("SQLConnection is Nothing")
            End If

            ' Clears the shared item collections so nothing from an earlier run carries over.
            ResetCollections()
            Dim ignoredFolders As New Dictionary(Of String, FTIgnoredFolder)

            ' The counting pass runs over every pair before any sync, so the progress total covers
            ' the whole run. A store that fails to enumerate adds only what was counted before the
            ' failure.
            For Each Store As JaldaRel.Synchronization.FTPlug2SyncStore In Plug2SyncStores.Values
                Try
                    ' GetFoldersCount adds folder counts as well as item counts, but ProgressPlus
                    ' adds only item counts. For one store with 2 folders of 10 items each,
                    ' ItemsCount is 22 and CurrentCount ends at 20, so the last report is
                    ' Math.Round(20/22*10) = 9.
                    GetFoldersCount(Store.LeftStore.IPMRootFolder.Folders, ItemsCount)
                    GetFoldersCount(Store.RightStore.IPMRootFolder.Folders, ItemsCount)
                Catch
                End Try
                If CancellationPending Then
                    Exit Sub
                End If
            Next
            If CancellationPending Then
                Exit Sub
            End If

            Dim FoldersCount As Long = 0

            ' True only while the first pair is processed, because it is cleared at the end of
            ' each pair. Trial mode syncs folders only on that pair.
            Dim isOutlookSynchro As Boolean = True

            For Each Store As JaldaRel.Synchronization.FTPlug2SyncStore In Plug2SyncStores.Values

                tmpRdoStoreID1 = GetStoreID(Store.LeftStore)
                tmpRdoStoreID2 = GetStoreID(Store.RightStore)
                ' Ensures a tblSync row exists for this pair and drive before any folder work, and
                ' UpdatePSTSQLInfo updates that row afterwards.
                DefinePSTSQL(tmpRdoStoreID1, tmpRdoStoreID2)

                ' One drive database provider per pair. Using disposes it on every exit, including
                ' the Exit Sub paths.
                Using DriveDbProvider As New FTDriveDbProvider(DrivePath)
                    ' Maps entry ID to ignored and synchronized state for this pair. SyncFolder
                    ' adds to and updates it during both passes.
                    ignoredFolders = (DriveDbProvider.GetIgnoredFolders(tmpRdoStoreID1, tmpRdoStoreID2, UsePartnersFolders))            '.. portable databases and UsePartnersFolders = false if move to partner
                    ' Drive-database sync ID passed as DriveSyncID to every AddIgnoredFolder call
                    ' for this pair.
                    Dim SyncID As Integer = DriveDbProvider.GetSyncID(tmpRdoStoreID1, tmpRdoStoreID2)
                    CreateDefaulFolderCollection(Store.LeftStore.Session)

                    ' True when the drive database has no entries for this pair, which is treated
                    ' as a first run. It is passed as SyncAllFolders and also decides whether a
                    ' cancelled run removes the entries written so far.
                    Dim isIgnoredFolders As Boolean = (ignoredFolders.Count <= 0)

                    'Sync all folders
                    Dim LeftRootFolder As RDOFolder = Store.LeftStore.IPMRootFolder
                    ' The count is read once, so folders added during the pass, such as partners
                    ' created in the same store, are not visited by this loop.
                    FoldersCount = LeftRootFolder.Folders.Count
                    For I As Integer = 1 To FoldersCount

                        Try
                            CurrentFolder = LeftRootFolder.Folders(I)

                            Dim filteredCount = 0
                            Try
                                ' A folder whose items cannot be counted adds 0 to progress.
                                filteredCount = CurrentFolder.Items.Count
                            Catch
                            End Try

5:                          ProgressPlus(filteredCount)

                            If IsTrial Then
                                If (isOutlookSynchro) Then
                                    ' A trial folder is synced only when its entry ID is a key of
                                    ' DefaulFolderCollection. Its result then decides whether it
                                    ' is recorded as ignored.
                                    If (DefaulFolderCollection.Contains(CurrentFolder.EntryID)) Then
                                        If (SyncFolder(CurrentFolder, Store.LeftStore, Store.RightStore, ignoredFolders, False, isIgnoredFolders, DriveDbProvider, SyncID)) Then
                                            '.. folder is synchronized
                                            Call DriveDbProvider.AddIgnoredFolder(CurrentFolder.EntryID, CurrentFolder.FolderPath, False, SyncID)
                                        Else
                                            Call DriveDbProvider.AddIgnoredFolder(CurrentFolder.EntryID, CurrentFolder.FolderPath, True, SyncID)
                                        End If
                                    Else
                                        ' A non-default top-level folder in trial mode is recorded
                                        ' as ignored without being synced.
                                        Call DriveDbProvider.AddIgnoredFolder(CurrentFolder.EntryID, CurrentFolder.FolderPath, True, SyncID)
                                    End If
                                Else
                                    ' On pairs after the first, every trial folder is recorded as
                                    ' ignored.
                                    Call DriveDbProvider.AddIgnoredFolder(CurrentFolder.EntryID, CurrentFolder.FolderPath, True, SyncID)
                                End If
                            Else
                                ' SyncFolder returns True when the pair is synchronized now or
                                ' already was in this run. Any other outcome is recorded as
                                ' ignored.
                                If SyncFolder(CurrentFolder, Store.LeftStore, Store.RightStore, ignoredFolders, False, isIgnoredFolders, DriveDbProvider, SyncID) Then
                                    '.. folder is synchronized
                                    Call DriveDbProvider.AddIgnoredFolder(CurrentFolder.EntryID, CurrentFolder.FolderPath, False, SyncID)
                                Else
                                    Call DriveDbProvider.AddIgnoredFolder(CurrentFolder.EntryID, CurrentFolder.FolderPath, True, SyncID)
                                End If
                            End If

                            ' Children are walked whatever the parent's result, because SyncFolder
                            ' checks the parent's ignored state itself when deciding each child.
                            SyncChildren(CurrentFolder, Store.LeftStore, Store.RightStore, ignoredFolders, False, isIgnoredFolders, DriveDbProvider, SyncID)

                            If CancellationPending Then
                                ' On a first run, a cancel removes the entries written so far, so
                                ' the next run is again treated as a first run.
                                If (isIgnoredFolders) Then
                                    Call DriveDbProvider.RemoveIgnoredFolders(tmpRdoStoreID1, tmpRdoStoreID2)
                                End If
                                Exit Sub
                            End If
                            ' Sleep(0) gives up the rest of the time slice so other threads can
                            ' run between folders.
                            Threading.Thread.Sleep(0)
                        Catch ex As Exception
                            ' A failing folder is logged and the loop moves on to the next index.
                            FTLog.Error(ex.Message)
                            Continue For
                        End Try
                    Next

                    LeftRootFolder = Nothing

                    '.. cancel sync
                    If CancellationPending Then
                        If (isIgnoredFolders) Then
                            Call DriveDbProvider.RemoveIgnoredFolders(tmpRdoStoreID1, tmpRdoStoreID2)
                        End If
                        Exit Sub
                    End If


                    '.. sync right store
                    Dim RightRootFolder As RDOFolder = Store.RightStore.IPMRootFolder
                    ' The right pass calls SyncFolder with the stores reversed and Swap set to
                    ' True. Pairs already synchronized in the left pass stop at the dictionary
                    ' checks and return True without a second item sync.
                    FoldersCount = RightRootFolder.Folders.Count

                    For I As Integer = 1 To FoldersCount
                        Try
                            CurrentFolder = RightRootFolder.Folders(I)

                            Dim filteredCount = 0
                            Try
                                filteredCount = CurrentFolder.Items.Count
                            Catch
                            End Try

                            ProgressPlus(filteredCount)

                            If Not IsTrial Then
                                If SyncFolder(CurrentFolder, Store.RightStore, Store.LeftStore, ignoredFolders, True, isIgnoredFolders, DriveDbProvider, SyncID) Then
                                    '.. folder is synchronized
                                    Call DriveDbProvider.AddIgnoredFolder(CurrentFolder.EntryID, CurrentFolder.FolderPath, False, SyncID)
                                Else
                                    Call DriveDbProvider.AddIgnoredFolder(CurrentFolder.EntryID, CurrentFolder.FolderPath, True, SyncID)
                                End If
                            Else

                                ' Trial mode never syncs right-side folders. It keeps any recorded
                                ' state and records unknown folders as ignored.
                                Dim isIgnored As Boolean = True
                                If Not ignoredFolders.ContainsKey(CurrentFolder.EntryID) Then
                                    Call DriveDbProvider.AddIgnoredFolder(CurrentFolder.EntryID, CurrentFolder.FolderPath, isIgnored, SyncID)
                                Else
                                    isIgnored = ignoredFolders(CurrentFolder.EntryID).IsIgnored
                                    Call DriveDbProvider.AddIgnoredFolder(CurrentFolder.EntryID, CurrentFolder.FolderPath, isIgnored, SyncID)
                                End If

                            End If

                            ' Swap stays True down the whole right-side tree, so SyncFolder keeps
                            ' the (left, right) argument order for item sync.
                            SyncChildren(CurrentFolder, Store.RightStore, Store.LeftStore, ignoredFolders, True, isIgnoredFolders, DriveDbProvider, SyncID)

                            If CancellationPending Then
                                If (isIgnoredFolders) Then
                                    Call DriveDbProvider.RemoveIgnoredFolders(tmpRdoStoreID1, tmpRdoStoreID2)
                                End If
                                Exit Sub
                            End If
                            Threading.Thread.Sleep(0)
                        Catch ex As Exception
                            FTLog.Error(ex.Message)
                            Continue For
                        End Try
                    Next

                    RightRootFolder = Nothing

                    ' Writes the last sync time and direction for the pair. It throws on failure,
                    ' which ends Sync through the outer Catch and skips any remaining pairs.
                    Call UpdatePSTSQLInfo(SyncDirection, tmpRdoStoreID1, tmpRdoStoreID2)

                    '.. cancel sync
                    If CancellationPending Then
                        If (isIgnoredFolders) Then
                            Call DriveDbProvider.RemoveIgnoredFolders(tmpRdoStoreID1, tmpRdoStoreID2)
                        End If
                        Exit Sub
                    End If

                    If CancellationPending Then Exit Sub
                End Using

                ' Later pairs are not the first pair, which matters only in trial mode.
                isOutlookSynchro = False
            Next

        Catch ex As Exception
            ' Errors from any pair end the whole run here and are only logged.
            FTLog.Error(ex.Message)
        Finally
            Try
                ' Wrapped in Try because SQLConnection may be Nothing when the method fails early.
                If (SQLConnection.State = ConnectionState.Open) Then SQLConnection.Close()
            Catch

            End Try

            ReleaseComObject(CurrentFolder)
            ReleaseComObject(TmpFolder)

            CurrentFolder = Nothing
            TmpFolder = Nothing
            Try
                ' NoGC is read from outside this class. The forced collection and finalizer wait
                ' free runtime-callable wrappers for the COM objects dropped above.
                If Not NoGC Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try
        End Try

    End Sub

    Dim _DrivePath As String
    ''' <summary>
    ''' Depth-first walk of the descendants of Folder: each subfolder is handled (synced, or in
    ''' trial mode only recorded), then its own children are walked. Store order, Swap and
    ''' SyncAllFolders are passed down unchanged.
    ''' </summary>
    Private Sub SyncChildren(ByRef Folder As RDOFolder, ByRef Store1 As RDOStore, ByRef Store2 As RDOStore, ByRef IgnoredFolders As Dictionary(Of String, FTIgnoredFolder), ByVal Swap As Boolean, ByVal SyncAllFolders As Boolean, ByRef DriveDbProvider As FTDriveDbProvider, ByVal DriveSyncID As Integer)
        Dim Subfolder As RDOFolder = Nothing
        Try
            If CancellationPending Then Exit Sub
            ' The count is read once at entry, so subfolders created during the walk are not
            ' visited at this level.
            Dim FoldersCount As Integer = Folder.Folders.Count
            For I As Integer = 1 To FoldersCount
                Try
                    Subfolder = Folder.Folders(I)
                    If Not Subfolder Is Nothing Then

                        Dim filteredCount = 0
                        Try
                            filteredCount = Subfolder.Items.Count
                        Catch
                        End Try

                        ProgressPlus(filteredCount)


                        ' Trial subfolders are never synced. They default to ignored unless the
                        ' dictionary already holds a state for them.
                        If IsTrial Then

                            Dim isIgnored As Boolean = True

                            If (IgnoredFolders.ContainsKey(Subfolder.EntryID)) Then
                                isIgnored = IgnoredFolders(Subfolder.EntryID).IsIgnored
                            End If

                            Call DriveDbProvider.AddIgnoredFolder(Subfolder.EntryID, Subfolder.FolderPath, isIgnored, DriveSyncID)
                        Else
                            ' Captured before SyncFolder because SyncFolder may delete or move
                            ' this folder when its partner is gone, after which reading its
                            ' properties could fail.
                            Dim subEntryID As String = Subfolder.EntryID, subFolderPath As String = Subfolder.FolderPath
                            If SyncFolder(Subfolder, Store1, Store2, IgnoredFolders, Swap, SyncAllFolders, DriveDbProvider, DriveSyncID) Then
                                '.. folder is synchronized
                                Call DriveDbProvider.AddIgnoredFolder(Subfolder.EntryID, Subfolder.FolderPath, False, DriveSyncID)
                            Else
                                Call DriveDbProvider.AddIgnoredFolder(subEntryID, subFolderPath, True, DriveSyncID)
                            End If
                        End If


                        If CancellationPending Then Exit Sub
                        Try
                            ' Recursion happens only when child folders exist, and an error in a
                            ' child tree is swallowed so siblings still run.
                            If Subfolder.Folders.Count > 0 Then SyncChildren(Subfolder, Store1, Store2, IgnoredFolders, Swap, SyncAllFolders, DriveDbProvider, DriveSyncID)
                        Catch
                        End Try
                    End If
                Catch ex As Exception
                    ' A failing subfolder is logged and the loop continues with the next index.
                    FTLog.Error(ex.Message)
                End Try
                Subfolder = Nothing
                If CancellationPending Then Exit Sub
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ' Only the last fetched subfolder is still referenced here, so it is the one released.
            ReleaseComObject(Subfolder)

            Subfolder = Nothing

            Try
                If Not NoGC Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Pairs SourceFolder in Store1 with a partner in Store2 and syncs their items. It returns True
    ''' when the pair is synchronized now or already was, and False when the folder is skipped,
    ''' ignored, of another type, deleted, or fails. The partner comes from the stored pair record,
    ''' then from the same path, otherwise it is created. A recorded partner that is gone makes the
    ''' source folder be deleted.
    ''' </summary>
    Private Function SyncFolder(ByRef SourceFolder As RDOFolder, ByRef Store1 As RDOStore, ByVal Store2 As RDOStore, ByRef IgnoredFolders As Dictionary(Of String, FTIgnoredFolder), ByVal Swap As Boolean, ByVal SyncAllFolders As Boolean, ByRef DriveDbProvider As FTDriveDbProvider, ByVal DriveSyncID As Integer) As Boolean

        Dim DestinationFolder As RDOFolder = Nothing
        Dim FolderPath As String
        Dim DestinationFolderEntryID As String = String.Empty
        Dim Result As Boolean = False

        Dim StoreParentDestinationFolder As RDOFolder = Nothing

        Try
            ' On later runs the dictionary decides. An ignored folder returns False, and a folder
            ' already synchronized in this run returns True without a second item sync.
            If (Not SyncAllFolders) Then
                If (IgnoredFolders.ContainsKey(SourceFolder.EntryID)) Then
                    Dim ifld As FTIgnoredFolder = IgnoredFolders(SourceFolder.EntryID)
                    If (ifld.IsIgnored) Then
                        Exit Function
                    ElseIf (ifld.IsSynchronized) Then
                        Return True
                    End If

                ElseIf ((Not UsePartnersFolders) AndAlso (IgnoredFolders.ContainsKey(SourceFolder.Parent.EntryID)) AndAlso IgnoredFolders(SourceFolder.Parent.EntryID).IsIgnored) Then
                    ' An unrecorded folder is skipped when UsePartnersFolders is off and its
                    ' parent is recorded as ignored, so it inherits the parent's ignore.
                    Exit Function
                End If

                Try
                    ' A folder whose parent is the store's root folder is skipped, and so is any
                    ' folder whose parent cannot be read.
                    If (SourceFolder.Parent.EntryID = Store1.RootFolder.EntryID) Then
                        Exit Function
                    End If
                Catch
                    Exit Function
                End Try

            End If

            FolderPath = SourceFolder.FolderPath

            Try
                ' An empty result means no pair is recorded for this folder. Swap tells the lookup
                ' which store of the pair the source is in.
                DestinationFolderEntryID = GetPairFolderEntryID(SourceFolder.EntryID, tmpRdoStoreID1, tmpRdoStoreID2, Me.DriveID, Swap)

                '.. check by folder path for old databases or move to partner

                If (String.IsNullOrEmpty(DestinationFolderEntryID)) Then
                    Try
                        ' A path lookup that throws leaves DestinationFolder as Nothing, the same
                        ' as finding nothing.
                        DestinationFolder = GetFolderFromPath(Store2, FolderPath)
                    Catch

                    End Try
                    '
                    '.. try to get a folder from path has been successfully done
                    If (Not DestinationFolder Is Nothing) Then
                        ' A same-path match is checked against the dictionary like the source was,
                        ' so an ignored partner stops the pairing.
                        If (IgnoredFolders.ContainsKey(DestinationFolder.EntryID)) Then
                            Dim ifld As FTIgnoredFolder = IgnoredFolders(DestinationFolder.EntryID)
                            If (ifld.IsIgnored) Then
                                Exit Function
                            ElseIf (ifld.IsSynchronized) Then
                                Return True
                            End If
                        ElseIf (Not UsePartnersFolders) AndAlso (IgnoredFolders.ContainsKey(DestinationFolder.Parent.EntryID)) Then
                            ' When UsePartnersFolders is off, an ignored parent of the path match
                            ' blocks pairing.
                            If IgnoredFolders(DestinationFolder.Parent.EntryID).IsIgnored Then
                                Exit Function
                            End If
                        ElseIf Not SyncAllFolders Then
                            ' On a later run, a path match that has no recorded state and no
                            ' recorded parent is left unpaired.
                            Exit Function
                        End If

                        ' The folders are paired only when both map to the same folder type. The
                        ' pair is then recorded and the partner is marked as not ignored.
                        If (GetRdoFolderTypeFromItemType(DestinationFolder.DefaultMessageClass) = GetRdoFolderTypeFromItemType(SourceFolder.DefaultMessageClass)) Then
                            Call AddFoldersMetadata(SourceFolder.EntryID, DestinationFolder.EntryID, tmpRdoStoreID1, tmpRdoStoreID2, Me.DriveID, Swap)
                            Call DriveDbProvider.AddIgnoredFolder(DestinationFolder.EntryID, DestinationFolder.FolderPath, False, DriveSyncID)
                        Else
                            '.. types of folders do not equal
                            Exit Function
                        End If

                        ' Leaves the lookup block with DestinationFolder set, so the creation and
                        ' deletion branch below is skipped and the items are synced.
                        Exit Try
                        '.. try to get a folder from path hasn't been successfully done
                    ElseIf Not SyncAllFolders AndAlso Not IgnoredFolders.ContainsKey(SourceFolder.EntryID) Then
                        ' This falls through only when UsePartnersFolders is off and the parent is
                        ' recorded. DestinationFolderEntryID is still empty then, so a new partner
                        ' is created below.
                        If (UsePartnersFolders OrElse Not IgnoredFolders.ContainsKey(SourceFolder.Parent.EntryID)) Then Exit Function
                    Else

                    End If

                Else
                    '.. destination is not String.Empty - it is not first start since sync

                    '.. try to get a folder from database
                    If (IgnoredFolders.ContainsKey(DestinationFolderEntryID)) Then
                        ' The recorded partner's own state is checked before it is opened.
                        Dim ifld As FTIgnoredFolder = IgnoredFolders(DestinationFolderEntryID)
                        If (ifld.IsIgnored) Then
                            Exit Function
                        ElseIf (ifld.IsSynchronized) Then
                            Return True
                        End If

                    End If

                    Try
                        '.. get a folder from database

                        DestinationFolder = Store2.GetFolderFromID(DestinationFolderEntryID)

                        ' A partner found in Store2's Deleted Items while the source is not in
                        ' Store1's Deleted Items counts as gone. The source is then deleted below.
                        If (DestinationFolder.Parent.EntryID = GetDeletedFolderEntryID(Store2) AndAlso SourceFolder.Parent.EntryID <> GetDeletedFolderEntryID(Store1)) Then
                            DestinationFolder = Nothing
                        End If
                    Catch
                        '.. destination folder has already been removed
                    End Try

                    If (Not DestinationFolder Is Nothing) Then
                        ' Same ignored and synchronized checks as for the source, now for the
                        ' opened partner.
                        If (IgnoredFolders.ContainsKey(DestinationFolder.EntryID)) Then
                            Dim ifld As FTIgnoredFolder = IgnoredFolders(DestinationFolder.EntryID)
                            If (ifld.IsIgnored) Then
                                Exit Function
                            ElseIf (ifld.IsSynchronized) Then
                                Return True
                            End If
                        ElseIf ((IgnoredFolders.ContainsKey(DestinationFolder.Parent.EntryID)) AndAlso IgnoredFolders(DestinationFolder.Parent.EntryID).IsIgnored) Then
                            ' Here the parent check applies even when UsePartnersFolders is on.
                            Exit Function
                        End If

                        ' A type mismatch between the recorded folders returns False without
                        ' changing either folder.
                        If (GetRdoFolderTypeFromItemType(DestinationFolder.DefaultMessageClass) <> GetRdoFolderTypeFromItemType(SourceFolder.DefaultMessageClass)) Then
                            '.. types of folders do not equal
                            Exit Function
                        Else

                            ' The parents are read as RDOFolder2 so their paths can be compared. A
                            ' difference means one side was moved, and the partner is moved to
                            ' match the source.
                            Dim dstRdoFolder1 As RDOFolder2
                            Dim dstRdoFolder2 As RDOFolder2

                            dstRdoFolder1 = SourceFolder.Parent
                            dstRdoFolder2 = DestinationFolder.Parent
                            ' Both parent paths are first passed through PathWithoutTopName, so
                            ' the stores' differing top-level names do not count as a move.
                            If (PathWithoutTopName(dstRdoFolder1.FolderPath) <> PathWithoutTopName(dstRdoFolder2.FolderPath)) Then

                                Dim tmpFolder As RDOFolder = Nothing
                                Dim tmpFolderID As String = String.Empty

                                Try
                                    Try
                                        ' Looks in Store2 for the source parent's full path. A
                                        ' lookup that throws counts as not found.
                                        tmpFolder = GetFolderFromPath(Store2, dstRdoFolder1.FolderPath)
                                    Catch
                                    End Try

                                    If (tmpFolder Is Nothing) Then
                                        ' A missing target parent is created in Store2 with the
                                        ' source parent's folder type.
                                        tmpFolder = CreateFolder(Store2, Store1, dstRdoFolder1.FolderPath, GetRdoFolderTypeFromItemType(dstRdoFolder1.DefaultMessageClass))
                                    End If

                                    ' The ID is kept so the Deleted Items check below still works
                                    ' after the folder is released.
                                    tmpFolderID = tmpFolder.EntryID

                                    'try 20 times to move folder if exists a folder with same name
                                    Dim moveIndex As Integer = 1
                                    Dim moveFolderName As String = String.Empty

                                    moveFolderName = DestinationFolder.Name

                                    ' At most 19 MoveTo attempts. After each failure the partner is
                                    ' renamed from its original name plus a counter, e.g.
                                    ' "Projects" becomes "Projects1", then "Projects2", up to
                                    ' "Projects19".
                                    Do Until moveIndex = 20
                                        Try
                                            ' A successful move ends the loop. A failed move
                                            ' renames the partner and tries again.
                                            DestinationFolder.MoveTo(tmpFolder)
                                            Exit Do
                                        Catch
                                        End Try
                                        DestinationFolder.Name = (moveFolderName & moveIndex.ToString())
                                        moveIndex += 1
                                    Loop
                                Catch
                                    '.. try 20 times is over
                                Finally
                                    FTComObjects.ReleaseComObject(tmpFolder)
                                    tmpFolder = Nothing
                                End Try

                                ' A partner moved into Deleted Items loses its pair record,
                                ' so later runs no longer find its partner by ID.
                                If (tmpFolderID = GetDeletedFolderEntryID(Store2)) Then
                                    RemoveFolderMetadata(SourceFolder.EntryID, tmpRdoStoreID1, tmpRdoStoreID2, Me.DriveID, Swap)
                                End If
                            End If

                            'try 20 times to rename folder in Outlook and FTDB
                            Dim index As Integer = 0
                            Dim srcFolderName As String = String.Empty
                            Dim srcFolderName2 As String = String.Empty
                            srcFolderName = SourceFolder.Name
                            srcFolderName2 = srcFolderName
                            ' Runs only when the names differ. The first try uses the source name
                            ' as is, and each later try adds the counter, e.g. "Projects" then
                            ' "Projects1" up to "Projects19".
                            If (DestinationFolder.Name <> SourceFolder.Name) Then
                                Do Until index = 20

                                    Try
                                        If (index = 0) Then
                                            DestinationFolder.Name = srcFolderName
                                        Else
                                            DestinationFolder.Name = srcFolderName & index.ToString()
                                        End If

                                        ' srcFolderName2 holds the source's name, so the loop ends
                                        ' after the first assignment that does not throw. An
                                        ' assignment that throws moves on to the next suffix.
                                        If (srcFolderName2 = SourceFolder.Name) Then Exit Do
                                    Catch
                                    End Try

                                    index += 1
                                Loop
                            End If

                        End If

                    End If

                    '.. if (DestinationFolder is Nothing) Then code above need to be entered
                End If
            Catch
            End Try

            'END =========================================================

            If (DestinationFolder Is Nothing) Then

                ' A pair record whose partner is gone means the folder was removed on the other
                ' side, so the removal is mirrored on this side. The pair record is then dropped
                ' and False is returned.
                If (Not String.IsNullOrEmpty(DestinationFolderEntryID)) Then
                    Dim tmpFolder As RDOFolder = Nothing
                    Try
                        'group can delete current folder in other profile/store
                        If (Not Swap) Then
                            ' Only the left pass honours the MoveToDeletedItems setting. The right
                            ' pass always deletes the folder.
                            If (SettingsFormDeletionOptions.Default.MoveToDeletedItems) Then
                                tmpFolder = Store1.GetDefaultFolder(rdoDefaultFolders.olFolderDeletedItems)
                                SourceFolder.MoveTo(tmpFolder)
                            Else
                                SourceFolder.Delete()
                            End If
                        Else
                            SourceFolder.Delete()
                        End If
                    Catch aggEx As Exception
                        FTLog.Error(aggEx.Message)
                    Finally
                        FTComObjects.ReleaseComObject(tmpFolder)
                        tmpFolder = Nothing
                    End Try
                    ' Removes the pair by the vanished partner's ID, so the next run no longer
                    ' looks for it.
                    RemoveFolderMetadata(DestinationFolderEntryID, tmpRdoStoreID1, tmpRdoStoreID2, Me.DriveID, Swap)
                    Exit Function
                Else
                    ' With no pair record and no usable path match, a partner is created at the
                    ' same path in Store2 with the source's folder type.
                    DestinationFolder = CreateFolder(Store2, Store1, SourceFolder.FolderPath, GetRdoFolderTypeFromItemType(SourceFolder.DefaultMessageClass))

                    ' If the created partner ends up with another type, nothing is recorded and
                    ' False is returned.
                    If (GetRdoFolderTypeFromItemType(DestinationFolder.DefaultMessageClass) <> GetRdoFolderTypeFromItemType(SourceFolder.DefaultMessageClass)) Then
                        '.. types of folders do not equal
                        Exit Function
                    Else
                        Call AddFoldersMetadata(SourceFolder.EntryID, DestinationFolder.EntryID, tmpRdoStoreID1, tmpRdoStoreID2, Me.DriveID, Swap)
                        Call DriveDbProvider.AddIgnoredFolder(DestinationFolder.EntryID, DestinationFolder.FolderPath, False, DriveSyncID)
                    End If
                End If
            End If

            If Not DestinationFolder Is Nothing Then
                If GetRdoFolderTypeFromItemType(SourceFolder.DefaultMessageClass) = GetRdoFolderTypeFromItemType(DestinationFolder.DefaultMessageClass) Then

                    ' Pair sync ID from the metadata store. It is not the same value as the drive
                    ' database's DriveSyncID.
                    Dim SyncID As Integer = GetSyncID(tmpRdoStoreID1, tmpRdoStoreID2, Me.DriveID)
                    If Not IgnoredFolders.ContainsKey(SourceFolder.EntryID) Then

                        ' An unrecorded source is synced when its parent is unrecorded, or
                        ' recorded and not ignored. A recorded ignored parent leaves Result False.
                        If (IgnoredFolders.ContainsKey(SourceFolder.Parent.EntryID)) Then
                            If Not IgnoredFolders(SourceFolder.Parent.EntryID).IsIgnored Then
                                If Not Swap Then
                                    ' SyncOutlookFolders always takes the left-store folder first.
                                    ' When Swap is set the source is the right-store folder, so
                                    ' the arguments are reversed.
                                    FTOutlookFoldersSync.SyncOutlookFolders(0, SourceFolder, DestinationFolder, SyncID, tmpRdoStoreID1)
                                    Result = True
                                Else
                                    FTOutlookFoldersSync.SyncOutlookFolders(0, DestinationFolder, SourceFolder, SyncID, tmpRdoStoreID1)
                                    Result = True
                                End If
                                If Not IgnoredFolders.ContainsKey(SourceFolder.EntryID) Then
                                    ' Both entry IDs are recorded or marked synchronized, so later
                                    ' encounters in this run, such as this partner in the right
                                    ' pass, return at the dictionary checks.
                                    IgnoredFolders.Add(SourceFolder.EntryID, New FTIgnoredFolder(SourceFolder.EntryID, False, True))
                                Else
                                    IgnoredFolders(SourceFolder.EntryID).IsSynchronized = True
                                End If
                                If Not IgnoredFolders.ContainsKey(DestinationFolder.EntryID) Then
                                    IgnoredFolders.Add(DestinationFolder.EntryID, New FTIgnoredFolder(DestinationFolder.EntryID, False, True))
                                Else
                                    IgnoredFolders(DestinationFolder.EntryID).IsSynchronized = True
                                End If
                            End If
                        Else
                            If Not Swap Then
                                FTOutlookFoldersSync.SyncOutlookFolders(0, SourceFolder, DestinationFolder, SyncID, tmpRdoStoreID1)
                                Result = True
                            Else
                                FTOutlookFoldersSync.SyncOutlookFolders(0, DestinationFolder, SourceFolder, SyncID, tmpRdoStoreID1)
                                Result = True
                            End If
                            If Not IgnoredFolders.ContainsKey(SourceFolder.EntryID) Then
                                IgnoredFolders.Add(SourceFolder.EntryID, New FTIgnoredFolder(SourceFolder.EntryID, False, True))
                            Else
                                IgnoredFolders(SourceFolder.EntryID).IsSynchronized = True
                            End If
                            If Not IgnoredFolders.ContainsKey(DestinationFolder.EntryID) Then
                                IgnoredFolders.Add(DestinationFolder.EntryID, New FTIgnoredFolder(DestinationFolder.EntryID, False, True))
                            Else
                                IgnoredFolders(DestinationFolder.EntryID).IsSynchronized = True
                            End If
                        End If
                    Else
                        ' A recorded source follows its state: ignored returns False, synchronized
                        ' returns True, and otherwise its items are synced now.
                        Dim ifld As FTIgnoredFolder = IgnoredFolders(SourceFolder.EntryID)
                        If (ifld.IsIgnored) Then
                            Exit Function
                        ElseIf (ifld.IsSynchronized) Then
                            Return True
                        Else
                            If Not Swap Then
                                FTOutlookFoldersSync.SyncOutlookFolders(0, SourceFolder, DestinationFolder, SyncID, tmpRdoStoreID1)
                                Result = True
                            Else
                                FTOutlookFoldersSync.SyncOutlookFolders(0, DestinationFolder, SourceFolder, SyncID, tmpRdoStoreID1)
                                Result = True
                            End If

                            ' On cancellation it returns right after the item sync, leaving both
                            ' entries unmarked.
                            If CancellationPending Then Return Result

                            ifld.IsSynchronized = True

                            If (Not IgnoredFolders.ContainsKey(DestinationFolder.EntryID)) Then
                                IgnoredFolders.Add(DestinationFolder.EntryID, New FTIgnoredFolder(DestinationFolder.EntryID, False, True))
                            Else
                                IgnoredFolders(DestinationFolder.EntryID).IsSynchronized = True
                            End If
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ' Partner references are released on every path, including the early Exit Function and
            ' Return paths.
            ReleaseComObject(DestinationFolder)
            ReleaseComObject(StoreParentDestinationFolder)

            DestinationFolder = Nothing
            StoreParentDestinationFolder = Nothing
            Try
                If Not NoGC Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try
        End Try

        ' False unless one of the item-sync branches ran. The early Return True paths never reach
        ' this line.
        Return Result
    End Function

    ''' <summary>
    ''' Recreates in Store the folder chain of RdoFolder's path, creating each missing level with
    ''' the name and item type of the matching folder in RdoFolder's own store. For
    ''' "\\Store\Inbox\Work" the chain is {"Store","Inbox","Work"}, the first lookup is
    ''' "\\Store\Inbox", FoldersCount is 2, and one loop step appends "\Work".
    ''' </summary>
    Private Sub AddFolder(ByRef RdoFolder As RDOFolder, ByRef Store As RDOStore)
        Dim tmpFolderPath As String
        Dim FolderChain() As String
        Dim FoldersCount As Integer

        Dim tmpFolder As RDOFolder = Nothing
        Dim newFolder As RDOFolder = Nothing
        Dim parentFolder As RDOFolder

        Dim newFolderPath As String

        Try
            tmpFolderPath = RdoFolder.FolderPath
100:        tmpFolderPath = tmpFolderPath.Remove(0, 2)
110:        FolderChain = tmpFolderPath.Split("\")

            ' A one-element chain is the store itself, so there is nothing to create.
            If (FolderChain.Length <= 1) Then Exit Sub ' folder is root

            newFolderPath = "\\" & FolderChain(0) & "\" & FolderChain(1)

            newFolder = GetFolderFromPath(Store, newFolderPath)


            If (newFolder Is Nothing) Then
                tmpFolder = GetFolderFromPath(RdoFolder.Store, newFolderPath)
                ' A missing first level is added under the target store's IPM root, copying the
                ' name and type of the source-side folder at that path.
                newFolder = Store.IPMRootFolder.Folders.Add(tmpFolder.Name, ItemTypeToFolderType(tmpFolder.DefaultItemType))
            End If

            parentFolder = newFolder

            FoldersCount = FolderChain.Length - 1

            ' Fewer than 2 means the folder is top-level, and the first step already covered it.
            If (FoldersCount < 2) Then Exit Sub

            For I As Integer = 2 To FoldersCount
                newFolderPath &= "\" & FolderChain(I)

                newFolder = GetFolderFromPath(Store, newFolderPath)

                If (newFolder Is Nothing) Then
                    tmpFolder = GetFolderFromPath(RdoFolder.Store, newFolderPath)
                    ' Each deeper level is created under the folder found or created one step
                    ' above, so parents always exist before their children.
                    newFolder = parentFolder.Folders.Add(tmpFolder.Name, ItemTypeToFolderType(tmpFolder.DefaultItemType))
                End If
                parentFolder = newFolder
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ReleaseComObject(tmpFolder)
            ReleaseComObject(newFolder)

            tmpFolder = Nothing
            newFolder = Nothing

            Try
                If Not NoGC Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Adds a folder's item count to CurrentCount and raises ReportEvent with progress in tenths
    ''' when that value changes. For ItemsCount 200 and CurrentCount 130, Math.Round(6.5) rounds to
    ''' even and gives 6.
    ''' </summary>
    Private Sub ProgressPlus(ByVal FolderItemsCount As Long)
        Try

            ' An addition that would pass ItemsCount is dropped, for example when items were added
            ' after counting, so CurrentCount never exceeds the total.
            If CurrentCount + FolderItemsCount <= ItemsCount Then
                CurrentCount = CurrentCount + FolderItemsCount
            End If

            ' A zero total, such as an empty run, reports nothing and avoids dividing by zero.
            If ItemsCount = 0 Then Exit Sub
            Dim Progress As Long = Math.Round((CurrentCount / ItemsCount) * 10)
            If PreviousProgress <> Progress Then
                PreviousProgress = Progress
                RaiseEvent ReportEvent(Progress)
            End If
            Threading.Thread.Sleep(0)
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recursively adds to Count the number of folders at each level plus the items in each folder.
    ''' The total is read from Count, and the function's own return value is not set.
    ''' </summary>
    Private Function GetFoldersCount(ByRef Folders As RDOFolders, ByRef Count As Long) As Long
        Try
            If Folders Is Nothing Then Return 0
            Count += Folders.Count
            For I As Integer = 1 To Folders.Count
                Try
                    Dim FolderItemsCount As Integer = 0
                    Try
                        FolderItemsCount = Folders(I).Items.Count
                    Catch

                    End Try
                    Count += FolderItemsCount
                    ' Recurses into each subfolder's children, so every level of the tree is
                    ' counted.
                    GetFoldersCount(Folders(I).Folders, Count)
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try
                ' A cancel stops this level's loop, and each enclosing level checks again after
                ' its recursive call returns.
                If CancellationPending Then Exit Function
                Threading.Thread.Sleep(0)
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Function

    Private _ItemsCount As Long
    ''' <summary>
    ''' Total used as the progress denominator. GetFoldersCount adds to it through this property.
    ''' </summary>
    Public Property ItemsCount As Long
        Get
            Return _ItemsCount
        End Get
        Set(ByVal value As Long)
            _ItemsCount = value
        End Set
    End Property


    ''' <summary>
    ''' Last value raised through ReportEvent. An unchanged value is not raised again.
    ''' </summary>
    Private PreviousProgress As Long = 0

    ''' <summary>
    ''' Updates the current pair's tblSync row with the sync time and direction. A failure is logged
    ''' and rethrown as a general exception, and the shared connection is closed on exit.
    ''' </summary>
    Private Sub UpdatePSTSQLInfo(ByVal SyncDirection As Short, ByVal StoreID1 As String, ByVal StoreID2 As String)

        Dim dbCommand As New SQLiteCommand

        Try

            If SQLConnection.State <> ConnectionState.Open Then SQLConnection.Open()
            If (Not SQLConnection Is Nothing) Then

                'get command if string success created
100:            dbCommand = SQLConnection.CreateCommand

            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If Not dbCommand Is Nothing Then

                'get current Datetime
                Dim dtSyncDate = Now()

                With dbCommand
110:                .CommandText = "UPDATE tblSync SET LastSyncTime = @LastSyncTime , SyncType = @SyncType WHERE PstID1 = @PstID1 AND PstID2 = @PstID2 AND DriveID = @DriveID"
                    ' ToFileTime stores the local time converted to a UTC file time, a count of
                    ' 100-nanosecond intervals.
                    .Parameters.AddWithValue("@LastSyncTime", dtSyncDate.ToFileTime())
                    .Parameters.AddWithValue("@SyncType", CInt(SyncDirection))
                    .Parameters.AddWithValue("@PstID1", StoreID1)
                    .Parameters.AddWithValue("@PstID2", StoreID2)
                    ' DriveID is taken from ActiveDrive, the same source DefinePSTSQL uses, so
                    ' both methods address the same row.
                    .Parameters.AddWithValue("@DriveID", ActiveDrive.DrivePlug2SyncID)
120:                .ExecuteNonQuery()
130:                .Dispose()
                End With

            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
            ' Rethrows after logging, so Sync stops at this pair.
            Throw New Exception("Error have been already logged in FormMain_UpdatePSTSQLInfo()")
        Finally
            Try
                ' The shared connection is closed here. The next user must reopen it, as
                ' DefinePSTSQL and UpdatePSTSQLInfo both do.
                If (SQLConnection.State = ConnectionState.Open) Then SQLConnection.Close()
            Catch
            End Try
            dbCommand = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Finds the tblSync row for this pair and the active drive, or inserts one, and stores its ID
    ''' in the SyncID field. A found row with ID 0 leaves SyncID unchanged. Failures are logged and
    ''' rethrown.
    ''' </summary>
    Private Sub DefinePSTSQL(ByVal StoreID1 As String, ByVal StoreID2 As String)

        Dim dbCommand As New SQLiteCommand

        Dim TextMain As String = ""
        Dim TextDate As String = ""
        Dim dbReader As SQLiteDataReader = Nothing

        Dim DeletedSyncID As Long = -1

        Dim sqlStoreID1 As String = ""
        Dim sqlStoreID2 As String = ""

        Try

            If SQLConnection.State <> ConnectionState.Open Then SQLConnection.Open()

            If (Not SQLConnection Is Nothing) Then
                'get command if string success created
100:            dbCommand = SQLConnection.CreateCommand
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If Not dbCommand Is Nothing Then

                With dbCommand
110:                .CommandText = "SELECT ID, SyncType, LastSyncTime FROM tblSync WHERE PstID1 = @PstID1 AND PstID2 = @PstID2 AND DriveID = @DriveID"
                    ' Parameters are bound by name, so store IDs reach SQLite as values and are
                    ' not spliced into the SQL text.
                    .Parameters.AddWithValue("@PstID1", StoreID1)
                    .Parameters.AddWithValue("@PstID2", StoreID2)
                    .Parameters.AddWithValue("@DriveID", ActiveDrive.DrivePlug2SyncID)
120:                dbReader = .ExecuteReader
                    .Dispose()
                End With

            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            If Not dbReader Is Nothing Then

130:            With dbReader

140:                If .Read Then

200:                    If Not IsDBNull(.GetValue(0)) Then

210:                        If .GetValue(0) <> 0 Then

220:                            SyncID = .GetInt64(0) 'read ID
                                DeletedSyncID = SyncID

                            End If
                        End If

                    Else

                        If Not .Read Then

                            'get command if string success created
230:                        If (Not SQLConnection Is Nothing) Then
240:                            dbCommand = SQLConnection.CreateCommand
                            Else
                                Throw New Exception("SQLConnection Is Nothing")
                            End If

250:                        If Not dbCommand Is Nothing Then

260:                            With dbCommand
270:                                .CommandText = "INSERT INTO tblSync (PstID1, PstID2, DriveID) VALUES (@PstID1, @PstID2, @DriveID)"
                                    .Parameters.AddWithValue("@PstID1", StoreID1)
                                    .Parameters.AddWithValue("@PstID2", StoreID2)
                                    .Parameters.AddWithValue("@DriveID", ActiveDrive.DrivePlug2SyncID)
280:                                .ExecuteNonQuery()
                                    ' Parameters are cleared before the same command is reused for
                                    ' the rowid query, which takes none.
                                    .Parameters.Clear()
290:                                .CommandText = "SELECT last_insert_rowid();"
300:                                dbReader = .ExecuteReader

310:                                If Not dbReader Is Nothing Then

320:                                    If dbReader.Read() Then
330:                                        SyncID = dbReader.GetInt64(0)
335:                                        DeletedSyncID = SyncID
                                        End If

340:                                    dbReader.Close() 'close reader
                                    End If

350:                                .Dispose()
                                End With
                            Else
                                Throw New Exception("SQLCommand Is Nothing")
                            End If
                        End If
                    End If

                End With

            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
            ' Rethrows after logging, so Sync stops before any folder work for this pair.
            Throw New Exception("Error have been already logged in FormMain_DefinePSTSQL()")
        Finally
            Try
                ' The reader is closed before the connection it reads from.
                If dbReader IsNot Nothing Then dbReader.Close()
                If (SQLConnection.State = ConnectionState.Open) Then SQLConnection.Close()
            Catch

            End Try
            dbReader = Nothing
            dbCommand = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds DefaulFolderCollection from the session's default Calendar, Contacts, Inbox,
    ''' Journal, Notes, Sent Items and Tasks folders, keyed by entry ID. Each lookup is guarded on
    ''' its own, so a missing folder or a duplicate key skips only that entry.
    ''' </summary>
    Private Sub CreateDefaulFolderCollection(ByRef Session As RDOSession)

        Dim FolderTmp As RDOFolder = Nothing

        Try
            DefaulFolderCollection = New Collection

            Try
                FolderTmp = Session.GetDefaultFolder(rdoDefaultFolders.olFolderCalendar)

                ' Collection.Add takes the item first and the key second. Only the EntryID key is
                ' used later, through Contains.
                DefaulFolderCollection.Add(9, FolderTmp.EntryID)

                FolderTmp = Nothing

            Catch
            End Try

            Try
                FolderTmp = Session.GetDefaultFolder(rdoDefaultFolders.olFolderContacts)

                DefaulFolderCollection.Add(10, FolderTmp.EntryID)

                FolderTmp = Nothing

            Catch
            End Try

            Try
                FolderTmp = Session.GetDefaultFolder(rdoDefaultFolders.olFolderInbox)

                DefaulFolderCollection.Add(5, FolderTmp.EntryID)

                FolderTmp = Nothing


            Catch
            End Try

            Try
                FolderTmp = Session.GetDefaultFolder(rdoDefaultFolders.olFolderJournal)

                DefaulFolderCollection.Add(11, FolderTmp.EntryID)

                FolderTmp = Nothing


            Catch
            End Try


            Try

                FolderTmp = Session.GetDefaultFolder(rdoDefaultFolders.olFolderNotes)

                DefaulFolderCollection.Add(12, FolderTmp.EntryID)

                FolderTmp = Nothing


            Catch
            End Try

            Try

                FolderTmp = Session.GetDefaultFolder(rdoDefaultFolders.olFolderSentMail)

                DefaulFolderCollection.Add(8, FolderTmp.EntryID)

                FolderTmp = Nothing


            Catch
            End Try

            Try

                FolderTmp = Session.GetDefaultFolder(rdoDefaultFolders.olFolderTasks)

                DefaulFolderCollection.Add(13, FolderTmp.EntryID)

                FolderTmp = Nothing


            Catch
            End Try

        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ' Only the reference still held at exit is released here.
            ReleaseComObject(FolderTmp)
            FolderTmp = Nothing
            Try
                If Not NoGC Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Replaces each shared item collection with a new empty one, so Sync starts without entries
    ''' from an earlier run.
    ''' </summary>
    Private Sub ResetCollections()
        NewItemsLeftCollection = New Collection
        NewItemsRightCollection = New Collection
        ModifiedItemsLeftCollection = New Collection
        ModifiedItemsRightCollection = New Collection
        NewPairsCollection = New Collection
        DeletesLeftCollection = New Collection
        DeletesRightCollection = New Collection
    End Sub

    ''' <summary>
    ''' Fixes trial mode at construction. The IsTrial property can still change it before Sync runs.
    ''' </summary>
    Sub New(ByVal IsTrial As Boolean)
        Me.IsTrial = IsTrial

    End Sub
End Class
