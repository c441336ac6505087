' Synchronises folder trees between the PC and the drive rooted at Drive, one root folder type at
' a time. Synchronize first gathers every folder to sync into a map keyed by virtual path. It
' builds that map by walking the PC and drive trees side by side through ConstructSyncFolders,
' while AddSyncedFolder applies ignored-folder records, special-folder exclusions and the parent's
' sync state. It then resolves each folder's database record, applies deletions through
' SearchDeltedDir and hands file work to a new FTFileSynchronization per folder.
' CancellationPending is polled between steps and also trips once the drive root disappears, and
' the shared FTFileCollections lists are reset at the start of each run.
Imports JaldaRel.Log
Imports System.Data.SQLite
Imports JaldaRel.FileSyncCommon
Imports JaldaRel.Database
Imports JaldaRel.DriveDatabase

<System.Runtime.InteropServices.ComVisibleAttribute(False)> _
Public Class FTFolderSynchronization


    ''' <summary>
    ''' Sync identifier passed to each FTFileSynchronization and concatenated into the
    ''' tblFileFolders queries; no member of this class assigns it, so it stays -1.
    ''' </summary>
    Private SyncID As Long = -1
    ''' <summary>
    ''' Direction handed to every FTFileSynchronization and written as SyncType by UpdatePSTSQLInfo;
    ''' no member of this class assigns it.
    ''' </summary>
    Private SyncDirection As Integer = 0
    Private WorkingDir As String
    Private FolderPath1 As String
    Private FolderPath2 As String
    Private DirList1 As SortedDictionary(Of String, IO.DirectoryInfo)
    Private DirList2 As SortedDictionary(Of String, IO.DirectoryInfo)
    ''' <summary>
    ''' Holds the file synchronizer only while SyncFiles runs it, so the CancellationPending setter
    ''' can reach it and its ReportEvent is forwarded through Synchronizer_ReportEvent.
    ''' </summary>
    Private WithEvents Synchronizer As FTFileSynchronization

    ''' <summary>
    ''' Folders completed in the current run, capped at ItemsCount by ProgressPlus and passed to
    ''' each FTFileSynchronization; Synchronize resets it to 0.
    ''' </summary>
    Private CurrentCount As Int64 = 0
    ''' <summary>
    ''' Carries both the folder-level values from ProgressPlus, which lie between 10 and 20, and
    ''' whatever the running file synchronizer reports, unchanged.
    ''' </summary>
    Public Event ReportEvent(ByVal Value As Long)

    ''' <summary>
    ''' Custom-folder settings used for the special-folder checks on standard roots and on each
    ''' custom folder itself; subtrees below a custom folder are walked with Nothing in its place.
    ''' </summary>
    Private SettingsCustomFolders As FTCustomFolders
    ''' <summary>
    ''' When True, AddSyncedFolder adds a folder only if an ignored-folder record marks it as not
    ''' ignored, so a parent's sync state alone is not enough; the value is also passed to
    ''' GetIgnoredFileFolders.
    ''' </summary>
    Private usePartnersFoldersValue As Boolean
    Public Property UsePartnersFolder() As Boolean
        Get
            Return usePartnersFoldersValue
        End Get
        Set(ByVal value As Boolean)
            usePartnersFoldersValue = value
        End Set
    End Property

    ''' <summary>
    ''' Handed to each FTMyDocsFilter when CreateFilter first builds it; filters already cached are
    ''' not rebuilt when this property is replaced.
    ''' </summary>
    Private _FilterSettings As Dictionary(Of String, Object)
    Public Property FilterSettings() As Dictionary(Of String, Object)
        Get
            Return _FilterSettings
        End Get
        Set(ByVal Value As Dictionary(Of String, Object))
            _FilterSettings = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by SearchDeltedDir; when Nothing, a recorded folder that is missing on one side is
    ''' skipped and nothing is deleted.
    ''' </summary>
    Private _DeletionSettings As FTDeletionSettings
    Public Property DeletionSettings() As FTDeletionSettings
        Get
            Return _DeletionSettings
        End Get
        Set(ByVal Value As FTDeletionSettings)
            _DeletionSettings = Value
        End Set
    End Property

    ''' <summary>
    ''' One filter per folder type, filled lazily by CreateFilter and never cleared here, so it
    ''' persists across Synchronize calls on the same instance.
    ''' </summary>
    Private FilterByType As New SortedDictionary(Of Integer, IFTFileFilter)

    ''' <summary>
    ''' Entry of the folder map built by Synchronize, keyed there by virtual path.
    ''' </summary>
    Public Structure FTSyncFolder
        ''' <summary>
        ''' PC-side path of the folder; the drive-side path is recomputed from the map key in the
        ''' second phase of Synchronize.
        ''' </summary>
        Public FolderPath As String
        ''' <summary>
        ''' Receives RootPath only for folders found on the drive alone, so it is empty for standard
        ''' roots and for every folder that exists on the PC.
        ''' </summary>
        Public ParentPath As String
        ''' <summary>
        ''' Shared per-type filter instance from CreateFilter, not a separate filter per folder.
        ''' </summary>
        Public Filter As IFTFileFilter
        Public FolderType As FTFileSyncFolders.FTSpecialFolders
        Public Sub New(ByVal folderPath As String, ByRef fileFilter As IFTFileFilter, ByVal folderType As FTFileSyncFolders.FTSpecialFolders, ByVal parentPath As String)
            Me.FolderPath = folderPath
            Me.ParentPath = parentPath
            Me.Filter = fileFilter
            Me.FolderType = folderType
        End Sub
    End Structure

    ''' <summary>
    ''' Device identifier used as the key for every database path mapping and folder-record lookup.
    ''' </summary>
    Private _DriveID As String
    Public Property DriveID() As String
        Get
            Return _DriveID
        End Get
        Set(ByVal Value As String)
            _DriveID = Value
        End Set
    End Property

    ''' <summary>
    ''' Root path of the drive; IsDriveExists tests it, and the drive-side real and virtual paths
    ''' are derived from it.
    ''' </summary>
    Private _Drive As String
    Public Property Drive() As String
        Get
            Return _Drive
        End Get
        Set(ByVal Value As String)
            _Drive = Value
        End Set
    End Property

    ''' <summary>
    ''' Latched flag: once set, either by a caller or by the getter noticing the drive is gone, it
    ''' stays True until it is assigned False again.
    ''' </summary>
    Private _CancellationPending As Boolean
    Public Property CancellationPending() As Boolean
        Get
            ' The drive check runs only while the flag is still False, so each poll from the walk
            ' and sync loops costs one Directory.Exists call until the drive disappears.
            If Not _CancellationPending Then
                If Not IsDriveExists() Then
                    'Drive maybe disconnected
                    _CancellationPending = True
                End If
            End If
            Return _CancellationPending
        End Get
        Set(ByVal Value As Boolean)
            _CancellationPending = Value
            ' Forwarded so that cancellation also stops the file synchronizer currently running
            ' inside SyncFiles.
            If Me.Synchronizer IsNot Nothing Then Me.Synchronizer.CancellationPending = Value
        End Set
    End Property

    ''' <summary>
    ''' Proxies the shared FTSettings.SQLConnection; setting an object that is not a
    ''' SQLiteConnection makes the CType in the setter throw, while Nothing is stored as is.
    ''' </summary>
    Public Property Connection() As Object
        Get
            Return FTSettings.SQLConnection
        End Get
        Set(ByVal Value As Object)
            FTSettings.SQLConnection = CType(Value, SQLiteConnection)
        End Set
    End Property

    ''' <summary>
    ''' Returns the cached filter for a folder type, creating an FTMyDocsFilter from FilterSettings
    ''' on the first request so that every folder of that type shares one instance.
    ''' </summary>
    Private Function CreateFilter(ByVal type As Integer) As IFTFileFilter
        Dim filter As IFTFileFilter

        If FilterByType.ContainsKey(type) Then
            Return FilterByType.Item(type)
        End If

        filter = New FTMyDocsFilter(Me.FilterSettings, CType(type, FTFileSyncFolders.FTSpecialFolders))
        FilterByType.Add(type, filter)
        Return filter
    End Function

    Private PreviousProgress As Long = 0
    ''' <summary>
    ''' Counts one finished folder and raises ReportEvent with a folder-phase value from 10 to 20,
    ''' but only when that value differs from the last one reported. For example, with ItemsCount =
    ''' 8 and CurrentCount moving from 3 to 4, the ratio 4 / 8 * 10 = 5 gives 15.
    ''' </summary>
    Private Sub ProgressPlus()
        Try
            ' Capping keeps the ratio at most 1, so the value never passes 20; with ItemsCount 0
            ' nothing is counted and the division below is skipped.
            If CurrentCount < ItemsCount Then CurrentCount = CurrentCount + 1
            If ItemsCount = 0 Then Exit Sub

            ' Math.Round rounds halves to the even number: with ItemsCount 4, CurrentCount 1 gives
            ' 2.5, which rounds to 2 and reports 12, while CurrentCount 3 gives 7.5, which rounds
            ' to 8 and reports 18.
            Dim NewProgress As Long = CType(Math.Round(CType(CurrentCount, Double) / ItemsCount * 10) + 10, Long)
            If Not PreviousProgress = NewProgress Then
                PreviousProgress = NewProgress
                RaiseEvent ReportEvent(NewProgress)
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs a full pass for the given root folders. The first phase only collects folders; the
    ''' second touches the file system and the database. Cancellation returns from either phase
    ''' without further work, and an error for one root folder or one collected folder is logged
    ''' before the loop moves on.
    ''' </summary>
    Public Sub Synchronize(ByVal RootDirs() As FTRootFolder, ByVal DriveID As String, ByVal Drive As String)

        Dim SyncFoldersPC As Dictionary(Of String, FTSyncFolder)
        Dim IgnoredFolders As Dictionary(Of String, FTIgnoredFolder)
        Dim paths As Dictionary(Of String, String)
        Try
            Me.DriveID = DriveID
            Me.Drive = Drive
            ' Records the drive-side real paths already handled, so two map keys that resolve to
            ' the same drive folder are synchronised only once.
            paths = New Dictionary(Of String, String)
            ' Resets the shared per-run file lists before any file synchronizer can add to them.
            CleanCollections()
            CurrentCount = 0
            PreviousProgress = 0

            ' Reading this property also runs the drive-presence check, so a missing drive ends
            ' the run before the database provider is opened.
            If CancellationPending Then Exit Sub
            IgnoredFolders = New Dictionary(Of String, FTIgnoredFolder)
            SyncFoldersPC = New Dictionary(Of String, FTSyncFolder)
            Dim i As Long = 0

            'Get all Dirs that should be synchronized
            Using dbp As New FTDriveDbProvider(Me.Drive)
                If CancellationPending Then Exit Sub
                Dim FileSyncFolders As New FTFileSyncFolders(Me.SettingsCustomFolders)
                For Each RootDir As FTRootFolder In RootDirs
                    Try
                        If RootDir.Enabled() Then
                            ' Replaced rather than merged for each enabled root, so only that root
                            ' type's records steer AddSyncedFolder below.
                            IgnoredFolders = dbp.GetIgnoredFileFolders(FTLog.ComputerID, Me.DriveID, RootDir.Type, FileSyncFolders, Me.UsePartnersFolder)
                            Dim PCFolder As String = ""
                            ' ByRef output of AddSyncedFolder: it becomes True once the root
                            ' itself has been added, and is then used as ParentSync for the root's
                            ' subfolders.
                            Dim ParentIsSyncing As Boolean = False

                            Dim VirtualPathDrive As String

                            Dim RealPathDrive As String = ""
                            ' Passing True makes the root folder itself sync when no
                            ' ignored-folder record decides, unless UsePartnersFolder is set.
                            Dim ParentSync As Boolean = True

                            Dim filter As IFTFileFilter = CreateFilter(RootDir.Type)

                            ' Roots of type Other get no standard PC location; only their custom
                            ' folders are processed.
                            If Not RootDir.Type = FTFileSyncFolders.FTSpecialFolders.Other Then

                                PCFolder = FTFileSyncFolders.GetFolderPath(RootDir.Type)

                                ' A virtual path already stored for this device wins; otherwise
                                ' one is derived from the PC path.
                                VirtualPathDrive = FTDbProvider.GetFileFoldersVirtualPath(PCFolder, Me.DriveID)
                                If String.IsNullOrEmpty(VirtualPathDrive) Then VirtualPathDrive = FTFileSyncFolders.GetVirtualEntryPath(PCFolder)

                                RealPathDrive = FTFileSyncFolders.GetDriveRealEntryPath(VirtualPathDrive, Me.Drive, RootDir.Type)
                                Me.AddSyncedFolder(VirtualPathDrive, PCFolder, SyncFoldersPC, IgnoredFolders, ParentSync, ParentIsSyncing, filter, String.Empty, RootDir.Type, SettingsCustomFolders)

                                ' Walks the PC folder and its drive counterpart together, using
                                ' the root's sync state as the initial ParentSync and an empty
                                ' RootPath.
                                Me.ConstructSyncFolders(New IO.DirectoryInfo(PCFolder), New IO.DirectoryInfo(RealPathDrive), SyncFoldersPC, IgnoredFolders, ParentIsSyncing, filter, FileSyncFolders, RootDir.Type, "", Me.SettingsCustomFolders)
                            End If

                            If CancellationPending Then Exit Sub

                            ' Custom folders registered for this type. Each becomes its own root,
                            ' with RootPath set to its virtual name, which its drive-only
                            ' subfolders use to rebuild their PC path.
                            Dim CustomFolders As List(Of String) = dbp.GetCustomFolders(Convert.ToInt32(RootDir.Type))
                            Dim CustomFolder As String
                            For Each CustomFolder In CustomFolders
                                ' Database mapping first and computed location as the fallback,
                                ' mirroring the virtual-path lookup for the standard root.
                                PCFolder = FTDbProvider.GetFileFoldersRealPath(CustomFolder, Me.DriveID)
                                If String.IsNullOrEmpty(PCFolder) Then PCFolder = FileSyncFolders.GetRealEntryPath(CustomFolder, RootDir.Type)

                                RealPathDrive = FTFileSyncFolders.GetDriveRealEntryPath(CustomFolder, Me.Drive, RootDir.Type, CustomFolder)

                                ' Each custom folder's subfolders follow that folder's own tick
                                ParentIsSyncing = False
                                Me.AddSyncedFolder(CustomFolder, PCFolder, SyncFoldersPC, IgnoredFolders, ParentSync, ParentIsSyncing, filter, String.Empty, RootDir.Type, SettingsCustomFolders)

                                Me.ConstructSyncFolders(New IO.DirectoryInfo(PCFolder), New IO.DirectoryInfo(RealPathDrive), SyncFoldersPC, IgnoredFolders, ParentIsSyncing, filter, FileSyncFolders, RootDir.Type, CustomFolder, Nothing)
                            Next

                            If CancellationPending Then Exit Sub
                        End If
                    Catch ex As Exception
                        FTLog.Error(ex.Message)
                    End Try
                Next

            End Using

            ' Second phase: every collected folder is counted in ItemsCount, which is the
            ' denominator for ProgressPlus.
            i = 0
            Me.ItemsCount = SyncFoldersPC.Count
            Dim MapKeyPC As String
            For Each MapKeyPC In SyncFoldersPC.Keys
                Try
                    Dim SyncFolder As FTSyncFolder = SyncFoldersPC(MapKeyPC)

                    Dim VirtualPathDrive As String = MapKeyPC
                    ' The drive-side folder is recomputed from the virtual key rather than read
                    ' from the map entry.
                    Dim RealPathDrive As String = FTFileSyncFolders.GetDriveRealEntryPath(VirtualPathDrive, Me.Drive, SyncFolder.FolderType, VirtualPathDrive)
                    Dim RealPathPC As String = SyncFolder.FolderPath

                    ' Progress advances only for folders synchronised here; duplicates and folders
                    ' handled as deleted leave CurrentCount unchanged, so the reported value can
                    ' stop short of 20.
                    If Not paths.ContainsKey(RealPathDrive) Then
                        paths.Add(RealPathDrive, RealPathDrive)

                        Dim FolderID As Integer = FTDbProvider.GetFileFolderID(VirtualPathDrive, SyncFolder.FolderPath, Me.DriveID)

                        ' A folder with an existing record is checked for deletion on either side.
                        ' One with no record is fetched again with the extra True argument and
                        ' synchronised without that check, so a folder seen for the first time is
                        ' never treated as deleted.
                        If FolderID >= 0 Then
                            If SearchDeltedDir(RealPathPC, RealPathDrive, VirtualPathDrive, Me.DeletionSettings) Then Continue For
                        Else
                            FolderID = FTDbProvider.GetFileFolderID(VirtualPathDrive, SyncFolder.FolderPath, Me.DriveID, True)
                        End If

                        FTFileSyncFolders.CheckDirectory(RealPathDrive)
                        FTFileSyncFolders.CheckDirectory(RealPathPC)

                        Me.SyncFiles(RealPathPC, RealPathDrive, VirtualPathDrive, FolderID, SyncFolder.Filter)

                        Me.ProgressPlus()
                    End If
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try

                ' Checked after each folder, so cancellation takes effect between folders as well
                ' as inside the file synchronizer.
                If CancellationPending Then Exit Sub
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Merges the sorted subfolder lists of a PC folder (DirInfo1) and its drive counterpart
    ''' (DirInfo2), either of which may be Nothing, adding each subfolder through AddSyncedFolder
    ''' and recursing into it. A subfolder found only on the drive, only on the PC or on both gets a
    ''' path pair built from the side or sides that have it, and its own sync state becomes its
    ''' children's ParentSync. RootPath is non-empty only under a custom folder, where it changes
    ''' how drive-only paths map back to the PC.
    ''' </summary>
    Private Sub ConstructSyncFolders(ByVal DirInfo1 As IO.DirectoryInfo, ByVal DirInfo2 As IO.DirectoryInfo, ByRef FoldersToSync As Dictionary(Of String, FTSyncFolder), ByRef IgnoredFolders As Dictionary(Of String, FTIgnoredFolder), ByVal ParentSync As Boolean, ByRef fileFilter As IFTFileFilter, ByRef FileSyncFolders As FTFileSyncFolders, ByVal FolderType As FTFileSyncFolders.FTSpecialFolders, ByVal RootPath As String, ByRef CustomFolders As FTCustomFolders)
        Dim DirsEnum1 As SortedDictionary(Of String, IO.DirectoryInfo).Enumerator = Nothing
        Dim DirsEnum2 As SortedDictionary(Of String, IO.DirectoryInfo).Enumerator = Nothing
        Try
            If FoldersToSync Is Nothing Then FoldersToSync = New Dictionary(Of String, FTSyncFolder)
            Dim subDirs1FilterApplied As SortedDictionary(Of String, IO.DirectoryInfo) = Nothing
            Dim subDirs2FilterApplied As SortedDictionary(Of String, IO.DirectoryInfo) = Nothing

            If Not DirInfo1 Is Nothing Then
                subDirs1FilterApplied = Me.GetDirInfos(DirInfo1.FullName, CustomFolders, FolderType)
            End If
            If Not DirInfo2 Is Nothing Then
                subDirs2FilterApplied = Me.GetDirInfos(DirInfo2.FullName, CustomFolders, FolderType)
            End If

            ' From here on, DirInfo1 and DirInfo2 no longer hold the parent folders but the
            ' current child on each side, or Nothing once that side has no children left.
            If Not subDirs1FilterApplied Is Nothing Then
                If subDirs1FilterApplied.Count > 0 Then
                    DirsEnum1 = subDirs1FilterApplied.GetEnumerator
                    ' The loops rely on Current.Value being Nothing once MoveNext has passed the
                    ' last entry; that Nothing is what ends each loop.
                    DirsEnum1.MoveNext()
                    DirInfo1 = DirsEnum1.Current.Value
                Else
                    DirInfo1 = Nothing
                End If
            End If
            If CancellationPending Then Exit Sub
            If Not subDirs2FilterApplied Is Nothing Then
                If subDirs2FilterApplied.Count > 0 Then
                    DirsEnum2 = subDirs2FilterApplied.GetEnumerator
                    DirsEnum2.MoveNext()
                    DirInfo2 = DirsEnum2.Current.Value
                Else
                    DirInfo2 = Nothing
                End If
            End If
            If CancellationPending Then Exit Sub

            ' While both sides still have entries, the lowercase names are compared and the side
            ' that sorts first is advanced, or both sides on a match, as in a sorted merge.
            While Not (DirInfo1 Is Nothing Or DirInfo2 Is Nothing)
                Try
                    Dim dir1name As String = DirInfo1.Name.ToLower
                    Dim dir2name As String = DirInfo2.Name.ToLower

                    ' The PC name sorts later, so the drive's current folder has no PC twin at
                    ' this point: it is a drive-only folder.
                    If dir1name.CompareTo(dir2name) > 0 Then
                        Dim DriveVirtualPath As String = ""
                        Dim DrivePCPath As Object = ""
                        ' Under a custom folder, the drive path becomes a virtual path by swapping
                        ' the drive root for RootPath, so RootPathDrive & "\Sub" becomes RootPath
                        ' & "\Sub".
                        If Not String.IsNullOrEmpty(RootPath) Then
                            DrivePCPath = FTDbProvider.GetFileFoldersRealPath(RootPath, Me.DriveID)
                            If String.IsNullOrEmpty(DrivePCPath) Then DrivePCPath = FileSyncFolders.GetRealEntryPath(RootPath, FolderType)

                            Dim RootPathDrive As String = FTFileSyncFolders.GetDriveRealEntryPath(RootPath, Drive, FolderType)
                            DriveVirtualPath = DirInfo2.FullName.Replace(RootPathDrive, RootPath)
                        End If
                        If String.IsNullOrEmpty(DriveVirtualPath) Then DriveVirtualPath = FTFileSyncFolders.GetDriveVirtualEntryPath(DirInfo2.FullName, Drive)

                        'Synchronize superior Dir between PC and Drive
                        Dim subfoldersync As Boolean = False
                        Dim DrivePCPath2 As String = FTDbProvider.GetFileFoldersRealPath(DriveVirtualPath, Me.DriveID)
                        ' Without a stored mapping, a custom-folder subfolder's PC path is the
                        ' custom folder's PC path plus the virtual path with RootPath removed, so
                        ' RootPath & "\Sub" under PC path P yields P & "\Sub".
                        If String.IsNullOrEmpty(DrivePCPath2) Then
                            If String.IsNullOrEmpty(RootPath) Then
                                DrivePCPath2 = FileSyncFolders.GetRealEntryPath(DriveVirtualPath, FolderType, RootPath)
                            Else
                                DrivePCPath2 = DrivePCPath & DriveVirtualPath.Replace(RootPath, "")
                            End If
                        End If
                        ' The drive path is passed so that an ignored-folder record keyed by it
                        ' can decide when there is none for the PC path.
                        AddSyncedFolder(DriveVirtualPath, DrivePCPath2, FoldersToSync, IgnoredFolders, ParentSync, subfoldersync, fileFilter, DirInfo2.FullName, FolderType, CustomFolders, RootPath)

                        ' Recurses with only the drive side, since this folder has no PC listing
                        ' to merge with.
                        ConstructSyncFolders(Nothing, DirInfo2, FoldersToSync, IgnoredFolders, subfoldersync, fileFilter, FileSyncFolders, FolderType, RootPath, CustomFolders)

                        DirsEnum2.MoveNext()
                        DirInfo2 = DirsEnum2.Current.Value
                    ElseIf dir1name.CompareTo(dir2name) < 0 Then

                        Dim VirtualPath As String = FTDbProvider.GetFileFoldersVirtualPath(DirInfo1.FullName, Me.DriveID)
                        If String.IsNullOrEmpty(VirtualPath) Then VirtualPath = FTFileSyncFolders.GetVirtualEntryPath(DirInfo1.FullName)
                        Dim subfoldersync As Boolean = False
                        ' With an empty drive path, only a record keyed by the PC path, or
                        ' ParentSync, can decide; the recursion then lists the PC side only.
                        AddSyncedFolder(VirtualPath, DirInfo1.FullName, FoldersToSync, IgnoredFolders, ParentSync, subfoldersync, fileFilter, String.Empty, FolderType, CustomFolders)
                        ConstructSyncFolders(DirInfo1, Nothing, FoldersToSync, IgnoredFolders, subfoldersync, fileFilter, FileSyncFolders, FolderType, RootPath, CustomFolders)

                        DirsEnum1.MoveNext()
                        DirInfo1 = DirsEnum1.Current.Value
                    Else
                        ' Same name on both sides: the PC path supplies the virtual path, both
                        ' full paths go to AddSyncedFolder, and both subtrees are merged
                        ' recursively.
                        Dim VirtualPathDrive As String = FTDbProvider.GetFileFoldersVirtualPath(DirInfo1.FullName, Me.DriveID)
                        If String.IsNullOrEmpty(VirtualPathDrive) Then VirtualPathDrive = FileSyncFolders.GetVirtualEntryPath(DirInfo1.FullName)
                        Dim ParentIsSyncing As Boolean = False
                        AddSyncedFolder(VirtualPathDrive, DirInfo1.FullName, FoldersToSync, IgnoredFolders, ParentSync, ParentIsSyncing, fileFilter, DirInfo2.FullName, FolderType, CustomFolders)
                        ConstructSyncFolders(DirInfo1, DirInfo2, FoldersToSync, IgnoredFolders, ParentIsSyncing, fileFilter, FileSyncFolders, FolderType, RootPath, CustomFolders)

                        DirsEnum1.MoveNext()
                        DirInfo1 = DirsEnum1.Current.Value
                        DirsEnum2.MoveNext()
                        DirInfo2 = DirsEnum2.Current.Value
                    End If
                Catch ex As Exception
                    ' The recovery advances the same side or sides the failed branch would have
                    ' advanced, so a failing pair cannot stall the loop.
                    FTLog.Error(ex.Message)
                    Dim cmp As Integer = DirInfo1.Name.ToLower.CompareTo(DirInfo2.Name.ToLower)
                    If cmp <= 0 Then
                        DirsEnum1.MoveNext()
                        DirInfo1 = DirsEnum1.Current.Value
                    End If
                    If cmp >= 0 Then
                        DirsEnum2.MoveNext()
                        DirInfo2 = DirsEnum2.Current.Value
                    End If
                End Try

                If CancellationPending Then Exit Sub
            End While


            ' Once one side runs out, every remaining entry on the other side is handled like a
            ' one-sided folder in the merge above.
            If Not DirInfo1 Is Nothing And DirInfo2 Is Nothing Then
                While Not DirInfo1 Is Nothing
                    Try
                        'Sync top Dir of PC
                        Dim VirtualPath As String = FTDbProvider.GetFileFoldersVirtualPath(DirInfo1.FullName, Me.DriveID)
                        If String.IsNullOrEmpty(VirtualPath) Then VirtualPath = FTFileSyncFolders.GetVirtualEntryPath(DirInfo1.FullName)
                        Dim subfoldersync As Boolean = False
                        AddSyncedFolder(VirtualPath, DirInfo1.FullName, FoldersToSync, IgnoredFolders, ParentSync, subfoldersync, fileFilter, String.Empty, FolderType, CustomFolders)
                        ConstructSyncFolders(DirInfo1, Nothing, FoldersToSync, IgnoredFolders, subfoldersync, fileFilter, FileSyncFolders, FolderType, RootPath, CustomFolders)
                        DirsEnum1.MoveNext()
                        DirInfo1 = DirsEnum1.Current.Value
                    Catch ex As Exception
                        FTLog.Error(ex.Message)
                        ' Advancing inside the catch keeps a failing entry from being retried
                        ' forever.
                        DirsEnum1.MoveNext()
                        DirInfo1 = DirsEnum1.Current.Value
                    End Try

                    If CancellationPending Then Exit Sub
                End While
            ElseIf DirInfo1 Is Nothing And Not DirInfo2 Is Nothing Then
                ' Drains the remaining drive-only folders, using the same path derivation as the
                ' merge's drive-only branch.
                While Not DirInfo2 Is Nothing
                    Try
                        Dim DriveVirtualPath As String = ""
                        Dim DrivePCPath As Object = ""
                        If Not String.IsNullOrEmpty(RootPath) Then
                            DrivePCPath = FTDbProvider.GetFileFoldersRealPath(RootPath, Me.DriveID)
                            If String.IsNullOrEmpty(DrivePCPath) Then DrivePCPath = FileSyncFolders.GetRealEntryPath(RootPath, FolderType)

                            Dim RootPathDrive As String = FTFileSyncFolders.GetDriveRealEntryPath(RootPath, Drive, FolderType)
                            DriveVirtualPath = DirInfo2.FullName.Replace(RootPathDrive, RootPath)
                        End If
                        If String.IsNullOrEmpty(DriveVirtualPath) Then DriveVirtualPath = FTFileSyncFolders.GetDriveVirtualEntryPath(DirInfo2.FullName, Drive)

                        Dim subfoldersync As Boolean = False
                        Dim DrivePCPath2 As String = FTDbProvider.GetFileFoldersRealPath(DriveVirtualPath, Me.DriveID)
                        If String.IsNullOrEmpty(DrivePCPath2) Then
                            If String.IsNullOrEmpty(RootPath) Then
                                DrivePCPath2 = FileSyncFolders.GetRealEntryPath(DriveVirtualPath, FolderType, RootPath)
                            Else
                                DrivePCPath2 = DrivePCPath & DriveVirtualPath.Replace(RootPath, "")
                            End If
                        End If


                        AddSyncedFolder(DriveVirtualPath, DrivePCPath2, FoldersToSync, IgnoredFolders, ParentSync, subfoldersync, fileFilter, DirInfo2.FullName, FolderType, CustomFolders, RootPath)

                        ConstructSyncFolders(Nothing, DirInfo2, FoldersToSync, IgnoredFolders, subfoldersync, fileFilter, FileSyncFolders, FolderType, RootPath, CustomFolders)

                        DirsEnum2.MoveNext()
                        DirInfo2 = DirsEnum2.Current.Value
                    Catch ex As Exception
                        FTLog.Error(ex.Message)
                        DirsEnum2.MoveNext()
                        DirInfo2 = DirsEnum2.Current.Value
                    End Try

                    If CancellationPending Then Exit Sub
                End While
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a folder to FoldersToSync under its virtual path and reports through ParentIsSyncing
    ''' whether it did; the flag is only ever set True here, so callers initialise it to False.
    ''' Special folders and virtual paths already present are skipped, so the first entry for a key
    ''' wins and a duplicate's children see ParentSync False. A record for the PC path decides first
    ''' and then one for the drive path; only when neither exists does ParentSync decide, and it
    ''' never decides when UsePartnersFolder is True.
    ''' </summary>
    Private Sub AddSyncedFolder(ByVal VirtualPath As String, ByVal FullName As String, ByRef FoldersToSync As Dictionary(Of String, FTSyncFolder), ByRef IgnoredFolders As Dictionary(Of String, FTIgnoredFolder), ByVal ParentSync As Boolean, ByRef ParentIsSyncing As Boolean, ByRef fileFilter As IFTFileFilter, ByVal RealPathDrive As String, ByVal FolderType As FTFileSyncFolders.FTSpecialFolders, ByRef CustomFolders As FTCustomFolders, Optional ByVal ParentPath As String = "")
        Try
            If FTFileSyncFolders.IsSpecialFolder(FullName, CustomFolders, Drive, FolderType) Then Exit Sub

            If Not FoldersToSync.ContainsKey(VirtualPath) Then
                ' An explicit record overrides ParentSync in both directions: a not-ignored folder
                ' is added under an unsynced parent, and an ignored one is left out under a synced
                ' parent, whose children then sync only through their own records.
                If IgnoredFolders.ContainsKey(FullName) Then
                    If Not IgnoredFolders.Item(FullName).IsIgnored Then
                        FoldersToSync.Add(VirtualPath, New FTSyncFolder(FullName, fileFilter, FolderType, ParentPath))
                        ParentIsSyncing = True
                    End If
                ElseIf Not String.IsNullOrEmpty(RealPathDrive) Then
                    If IgnoredFolders.ContainsKey(RealPathDrive) Then
                        If Not IgnoredFolders.Item(RealPathDrive).IsIgnored Then
                            FoldersToSync.Add(VirtualPath, New FTSyncFolder(FullName, fileFilter, FolderType, ParentPath))
                            ParentIsSyncing = True
                        End If
                    ElseIf Not UsePartnersFolder Then
                        If ParentSync Then
                            FoldersToSync.Add(VirtualPath, New FTSyncFolder(FullName, fileFilter, FolderType, ParentPath))
                            ParentIsSyncing = True
                        End If
                    End If
                ElseIf Not UsePartnersFolder Then
                    If ParentSync Then
                        FoldersToSync.Add(VirtualPath, New FTSyncFolder(FullName, fileFilter, FolderType, ParentPath))
                        ParentIsSyncing = True
                    End If
                End If
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the folder is missing on either side, so Synchronize skips it whether or
    ''' not anything is deleted. A missing PC folder deletes the drive copy when IsDeletedOnDevice
    ''' is set, and a missing drive folder deletes the PC copy when IsDeletedOnCurrent is set; both
    ''' cases also drop the folder's metadata.
    ''' </summary>
    Private Function SearchDeltedDir(ByVal RealPathPC As String, ByVal RealPathDrive As String, ByVal VirtualPath As String, ByRef DeletionSettings As FTDeletionSettings) As Boolean
        Dim DeletedDir As Boolean = False
        Try
            If Not IO.Directory.Exists(RealPathPC) Then
                If DeletionSettings IsNot Nothing Then
                    If DeletionSettings.IsDeletedOnDevice Then
                        ' Recursive delete of the drive folder and all of its contents.
                        If IO.Directory.Exists(RealPathDrive) Then IO.Directory.Delete(RealPathDrive, True)
                        FTDbProvider.RemoveFileFolderMetadata(VirtualPath, RealPathPC, Me.DriveID)
                    End If
                End If
                DeletedDir = True
            End If

            ' Runs after the first branch, so a drive folder deleted there also lands here; the PC
            ' folder is then already absent, and only the metadata removal repeats.
            If Not IO.Directory.Exists(RealPathDrive) Then
                If DeletionSettings IsNot Nothing Then
                    If DeletionSettings.IsDeletedOnCurrent Then
                        If IO.Directory.Exists(RealPathPC) Then
                            ' Only error dialogs are shown, IsDeletedPermanently chooses between
                            ' permanent deletion and the recycle bin, and a user cancel throws,
                            ' which the catch below logs.
                            RecycleBin.FileSystem.DeleteDirectory(RealPathPC, FileIO.UIOption.OnlyErrorDialogs, IIf(DeletionSettings.IsDeletedPermanently, FileIO.RecycleOption.DeletePermanently, FileIO.RecycleOption.SendToRecycleBin), FileIO.UICancelOption.ThrowException)
                        End If
                        FTDbProvider.RemoveFileFolderMetadata(VirtualPath, RealPathPC, Me.DriveID)
                    End If
                End If

                DeletedDir = True
            End If

        Catch ex As Exception
            ' If a deletion throws, the flag keeps the value it had before that branch, so a
            ' failure in the first branch returns False and the folder goes on to be synchronised.
            FTLog.Error(ex.Message)
        End Try

        Return DeletedDir
    End Function

    ''' <summary>
    ''' Runs file-level sync for one folder pair with a fresh FTFileSynchronization, the shared
    ''' connection and the current progress counters. The synchronizer sits in the WithEvents field
    ''' only for the duration of the call; if its Synchronize throws, the field is not cleared until
    ''' the next SyncFiles replaces it.
    ''' </summary>
    Private Sub SyncFiles(ByVal Path1 As String, ByVal Path2 As String, ByVal VirtualPath As String, ByVal FolderID As Integer, ByRef FileFilter As IFTFileFilter)
        Try
            Synchronizer = New FTFileSynchronization(Path1, Path2, Me.SyncDirection, FolderID, Me.SyncID, FileFilter, Me.Drive)
            Synchronizer.Connection = FTSettings.SQLConnection
            Synchronizer.Synchronize(CurrentCount, Me.ItemsCount)
            Synchronizer = Nothing
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Number of folders collected by the first phase of Synchronize; it is the denominator of
    ''' ProgressPlus and is passed to each file synchronizer.
    ''' </summary>
    Private _ItemsCount As Int64
    Public Property ItemsCount() As Long
        Get
            Return _ItemsCount
        End Get
        Set(ByVal Value As Long)
            _ItemsCount = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the tblFileFolders ID for the path pair under the current SyncID, inserting a row
    ''' and reading last_insert_rowid() when none exists. It returns -1 when the connection, command
    ''' or reader is missing, or when an error stops it before an ID is read.
    ''' </summary>
    Private Function UpdateTblFileFolder(ByVal Path1 As String, ByVal Path2 As String) As Int64
        Dim sqlcmd As New SQLiteCommand
        Dim SyncFolderID As Object = -1
        Dim SQL_Reader As SQLiteDataReader

        Try
            If Not FTSettings.SQLConnection Is Nothing Then
                If FTSettings.SQLConnection.State <> ConnectionState.Open Then FTSettings.SQLConnection.Open()
100:            sqlcmd = FTSettings.SQLConnection.CreateCommand
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If Not sqlcmd Is Nothing Then
                With sqlcmd
220:                .CommandText = "SELECT ID FROM tblFileFolders WHERE FullPath1 = @FullPath1 AND FullPath2 = @FullPath2 AND SyncID = " + CStr(Me.SyncID)
                    ' The paths are bound as parameters, whereas SyncID is a number concatenated
                    ' into the SQL text.
                    .Parameters.AddWithValue("@FullPath1", Path1)
                    .Parameters.AddWithValue("@FullPath2", Path2)
230:                SQL_Reader = .ExecuteReader
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            If Not SQL_Reader Is Nothing Then
250:            If SQL_Reader.Read Then
260:                SyncFolderID = SQL_Reader.GetInt64(0)
270:                SQL_Reader.Close()
                Else
300:                SQL_Reader.Close()
310:                sqlcmd = FTSettings.SQLConnection.CreateCommand
320:                If Not sqlcmd Is Nothing Then
330:                    With sqlcmd
340:                        .CommandText = "INSERT INTO tblFileFolders (FullPath1, FullPath2, SyncID) VALUES(@FullPath1, @FullPath2, " + CStr(Me.SyncID) + ")"
                            .Parameters.AddWithValue("@FullPath1", Path1)
                            .Parameters.AddWithValue("@FullPath2", Path2)
350:                        .ExecuteNonQuery()
                            ' Clears the insert's parameters before the same command object is
                            ' reused for last_insert_rowid().
                            .Parameters.Clear()
360:                        .CommandText = "SELECT last_insert_rowid();"
370:                        SQL_Reader = .ExecuteReader
                            If Not SQL_Reader Is Nothing Then
387:                            If SQL_Reader.Read Then
390:                                SyncFolderID = SQL_Reader.GetInt64(0)
                                End If
400:                            SQL_Reader.Close()
                            End If
                        End With
                    End If
                End If
            Else
                Throw New Exception("SQLReader Is Nothing")
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            SQL_Reader = Nothing
            sqlcmd = Nothing
        End Try
        Return CType(SyncFolderID, Int64)
    End Function
    ''' <summary>
    ''' Gives the shared FTFileCollections lists fresh empty collections, so results from an earlier
    ''' run do not carry into this one.
    ''' </summary>
    Private Sub CleanCollections()
        FTFileCollections.NewFilesLeft = New Collection
        FTFileCollections.NewFilesRight = New Collection
        FTFileCollections.ModifiedFilesLeft = New Collection
        FTFileCollections.ModifiedFilesRight = New Collection
        FTFileCollections.NewPairs = New Collection
        FTFileCollections.DeletesFilesLeft = New Collection
        FTFileCollections.DeletesFilesRight = New Collection
    End Sub
    ''' <summary>
    ''' Lists the immediate subfolders of FolderPath in a SortedDictionary keyed by name, which is
    ''' the order ConstructSyncFolders merges on. Returns an empty list for a special folder (tested
    ''' only when CustomFolders is given), for a folder that does not exist, and for one whose
    ''' listing throws; returns a partial list if cancellation arrives midway.
    ''' </summary>
    Private Function GetDirInfos(ByVal FolderPath As String, ByRef CustomFolders As FTCustomFolders, ByVal FolderType As FTFileSyncFolders.FTSpecialFolders) As SortedDictionary(Of String, IO.DirectoryInfo)
        Dim DirList As New SortedDictionary(Of String, IO.DirectoryInfo)
        Dim filesystems() As IO.FileSystemInfo
        Dim rootInfo As New IO.DirectoryInfo(FolderPath)

        If Not CustomFolders Is Nothing Then
            If FTFileSyncFolders.IsSpecialFolder(FolderPath, CustomFolders, Drive, FolderType) Then Return DirList
        End If

        If Not rootInfo Is Nothing Then
            Try
                If rootInfo.Exists Then
                    filesystems = rootInfo.GetDirectories()
                Else
                    Return DirList
                End If
            Catch ex As Exception
                ' A listing failure such as access denied yields no subfolders instead of aborting
                ' the walk.
                Return DirList
            End Try
        Else
            Throw New Exception("Directory is null")
        End If

        Dim filesystem As IO.FileSystemInfo
        For Each filesystem In filesystems
            If TypeOf filesystem Is IO.DirectoryInfo Then
                DirList.Add(filesystem.Name, filesystem)
            End If

            If CancellationPending Then Return DirList
        Next
        Return DirList
    End Function

    ''' <summary>
    ''' Stamps the tblDevices row matched by DriveID with the current time as a Windows file time
    ''' and with the SyncDirection field as SyncType. Any error is logged and replaced by a new
    ''' generic exception, so callers see only that message.
    ''' </summary>
    Private Sub UpdatePSTSQLInfo(ByVal SyncDirection As Int16)
        Dim SQL_Command As New SQLiteCommand
        Try
            If FTSettings.SQLConnection.State <> ConnectionState.Open Then FTSettings.SQLConnection.Open()

            If Not FTSettings.SQLConnection Is Nothing Then
100:            SQL_Command = FTSettings.SQLConnection.CreateCommand
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If Not SQL_Command Is Nothing Then
                Dim CurrentTime As Date = Now
                With SQL_Command
110:                .CommandText = "UPDATE tblDevices SET LastSyncTime = " + CStr(CurrentTime.ToFileTime) + " , SyncType =  " + CStr(Me.SyncDirection) + " WHERE SyncID = @SyncID"
                    .Parameters.AddWithValue("@SyncID", Me.DriveID)
120:                .ExecuteNonQuery()
130:                .Dispose()
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

        Catch ex1 As Exception
            FTLog.Error(ex1.Message)
            Throw New Exception("Error have been already logged in FormMain_UpdatePSTSQLInfo()")
        Finally
            SQL_Command = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the running file synchronizer's progress values unchanged through this class's
    ''' ReportEvent.
    ''' </summary>
    Private Sub Synchronizer_ReportEvent(ByVal Value As Long) Handles Synchronizer.ReportEvent
        RaiseEvent ReportEvent(Value)
    End Sub

    ''' <summary>
    ''' False for an empty Drive or one that Directory.Exists does not find; after a logged
    ''' exception the function ends without a Return and so also yields False.
    ''' </summary>
    Private Function IsDriveExists() As Boolean
        Try
            If String.IsNullOrEmpty(Drive) Then Return False
            If Not System.IO.Directory.Exists(Drive) Then Return False
            Return True
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Stores the settings references as given; Drive and DriveID are supplied later by
    ''' Synchronize.
    ''' </summary>
    Public Sub New( _
             ByRef FilterSettings As Dictionary(Of String, Object), _
             ByRef DeletionOptions As FTDeletionSettings, _
             ByRef SettingsCustomFolders As FTCustomFolders)
        MyBase.New()

        Me.FilterSettings = FilterSettings
        Me.DeletionSettings = DeletionOptions
        Me.SettingsCustomFolders = SettingsCustomFolders
    End Sub
End Class
