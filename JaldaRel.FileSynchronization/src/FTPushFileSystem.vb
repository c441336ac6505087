Imports System.IO
Imports JaldaRel.Log
Imports JaldaRel.FileSyncCommon

<System.Runtime.InteropServices.ComVisible(False)> _
Public Module FTPushFileSystem
    ''' <summary>
    ''' One FileSystemWatcher per root, keyed by the root path after separator normalization;
    ''' Nothing whenever watching is disabled.
    ''' </summary>
    Dim FileWatchers As Collection

    ''' <summary>
    ''' Raised on a watcher thread for each change under an enabled root (FTFileSyncAgent listens).
    ''' </summary>
    Public Event FileSystemChanged(ByVal change As FTFileSystemInfo)

    ''' <summary>
    ''' Replaces any earlier set of watchers with one recursive watcher per root, whose four
    ''' handlers all funnel into the single FileSystemChanged event.
    ''' </summary>
    Public Sub Enable(ByVal RootPaths() As String)
        Dim RootPath As String
        Dim objFileWatcher As FileSystemWatcher

        Try
            ' Tearing down first means calling Enable again never leaves old watchers running
            ' alongside new ones, which would raise each change twice.
            Disable()
            FileWatchers = New Collection
            For Each RootPath In RootPaths
                ' Under Mono a watcher on a backslash path stays silent, so it gets the system's separator
                RootPath = RootPath.Replace("\"c, Path.DirectorySeparatorChar)
                objFileWatcher = New FileSystemWatcher(RootPath)
                With objFileWatcher
                    .EnableRaisingEvents = True ' Questo abilita le notifiche
                    .IncludeSubdirectories = True ' Questo le attiva su tutti i sottodirettori
                    .Path = RootPath
                    ' Add event handlers.
                    AddHandler .Changed, AddressOf OnFileChanged
                    AddHandler .Created, AddressOf OnFileCreated
                    AddHandler .Deleted, AddressOf OnFileDeleted
                    AddHandler .Renamed, AddressOf OnFileRenamed
                End With
                ' Collection.Add throws on a key already present, so a root listed twice ends the
                ' loop here; the Catch logs it and the remaining roots are not watched.
                FileWatchers.Add(objFileWatcher, RootPath)
            Next
        Catch ex As Exception
            ' Watchers created before the failure stay enabled and keep raising events.
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Can be called before any Enable or twice in a row; the Nothing and Count checks make those
    ''' calls return without doing anything.
    ''' </summary>
    Public Sub Disable()
        Dim objFileWatcher As FileSystemWatcher

        Try
            If FileWatchers Is Nothing Then Exit Sub
            If FileWatchers.Count <= 0 Then Exit Sub
            For Each objFileWatcher In FileWatchers
                ' Disposing a watcher stops its notifications, so no handler runs for this root
                ' afterwards.
                objFileWatcher.Dispose()
            Next
            FileWatchers.Clear()
            ' Setting the field to Nothing makes later Disable calls exit at the first check.
            FileWatchers = Nothing
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub OnFileChanged(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Try
            ' The length is read when the event arrives, not when the change happened, so it
            ' reflects the file as it is now.
            RaiseEvent FileSystemChanged(New FTFileSystemInfo(e.Name, e.FullPath, FTFileSystemInfo.FTAction.Change, FileLength(e.FullPath)))
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub OnFileCreated(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Try
            RaiseEvent FileSystemChanged(New FTFileSystemInfo(e.Name, e.FullPath, FTFileSystemInfo.FTAction.Create, FileLength(e.FullPath)))
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub OnFileRenamed(ByVal source As Object, ByVal e As RenamedEventArgs)
        Try
            ' A rename carries both the old and new names and paths; the length is taken from the
            ' new path.
            RaiseEvent FileSystemChanged(New FTFileSystemInfo(e.Name, e.OldName, e.FullPath, e.OldFullPath, FTFileSystemInfo.FTAction.Rename, FileLength(e.FullPath)))
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub OnFileDeleted(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Try
            ' The path no longer exists, so 0 is passed directly instead of asking FileLength.
            RaiseEvent FileSystemChanged(New FTFileSystemInfo(e.Name, e.FullPath, FTFileSystemInfo.FTAction.Delete, 0))
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ' A folder or a file already gone has no length
    Private Function FileLength(ByVal path As String) As Long
        Dim fiFileInfo As New System.IO.FileInfo(path)
        ' Reading Length can still throw if the file disappears after the Exists check; the
        ' calling handler logs that and the event is not raised.
        If fiFileInfo.Exists Then Return fiFileInfo.Length
        Return 0
    End Function

End Module
