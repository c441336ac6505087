Imports System.IO
Imports JaldaRel.Log

<System.Runtime.InteropServices.ComVisible(False)> _
Public Module FTPushFileSystem
    Dim FileWatchers As Collection

    Public Sub Enable(ByVal RootPaths() As String)
        Dim RootPath As String
        Dim objFileWatcher As FileSystemWatcher

        Try
            Disable()
            FileWatchers = New Collection
            For Each RootPath In RootPaths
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
                FileWatchers.Add(objFileWatcher, RootPath)
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Public Sub Disable()
        Dim objFileWatcher As FileSystemWatcher

        Try
            If FileWatchers Is Nothing Then Exit Sub
            If FileWatchers.Count <= 0 Then Exit Sub
            For Each objFileWatcher In FileWatchers
                objFileWatcher.Dispose()
            Next
            FileWatchers.Clear()
            FileWatchers = Nothing
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub OnFileChanged(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Try
            System.Console.WriteLine("OnFileChanged: " & e.Name)
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub OnFileCreated(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Dim fiFileInfo As System.IO.FileInfo

        Try
            fiFileInfo = New System.IO.FileInfo(e.FullPath)

            System.Console.WriteLine("OnFileCreated: " & e.Name)
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub OnFileRenamed(ByVal source As Object, ByVal e As RenamedEventArgs)
        Try
            System.Console.WriteLine("OnFileRenamed: " & e.Name)
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub OnFileDeleted(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Try
            System.Console.WriteLine("OnFileDeleted: " & e.Name)
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

End Module
