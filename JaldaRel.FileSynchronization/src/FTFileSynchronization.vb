Imports System.Data.SQLite
Imports System.IO
Imports JaldaRel.Log
Imports JaldaRel.FileSyncCommon

''' <summary>
''' Compares the files directly inside two folders with the tblFiles records for one FolderID. It
''' sorts the differences into FTFileCollections as new, modified and deleted files per side, plus
''' new pairs, and it stops when the watched drive disappears.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
 Public Class FTFileSynchronization

    ''' <summary>
    ''' Values 1 and 2 each leave out one side in EqualsFiles, and 0 checks both.
    ''' </summary>
    Private SyncDirection As Int32 = 0
    Private SyncID As Int32
    Private FolderPath1, FolderPath2 As String
    Private FolderID As Int64
    Private CurrentCount As Int64 = 0
    Private ItemsCount As Int64 = 0
    Event ReportEvent(ByVal Value As Int64)
    Private _CancellationPending As Boolean
    Private _FileFilter As IFTFileFilter
    Public Property CancellationPending() As Boolean
        Get
            If Not _CancellationPending Then
                ' Every read of CancellationPending probes the drive with Directory.Exists. Once
                ' the drive is missing, the flag stays True until the setter clears it, so a drive
                ' that comes back does not resume the run.
                If Not IsDriveExists() Then
                    _CancellationPending = True
                End If
            End If
            Return _CancellationPending
        End Get
        Set(ByVal Value As Boolean)
            _CancellationPending = Value
        End Set
    End Property

    Private Function IsDriveExists() As Boolean
        Try
            ' A Nothing or empty Drive counts as missing, so Drive must be set before Synchronize
            ' or the run stops at the first cancellation check. An exception is logged and the
            ' function falls through to its default False, which also cancels.
            If String.IsNullOrEmpty(Drive) Then Return False
            If Not Directory.Exists(Drive) Then Return False
            Return True
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Function

    Public Property Connection() As Object
        Get
            ' The connection is held in FTSettings, so setting it here changes it for every reader
            ' of FTSettings.SQLConnection.
            Return FTSettings.SQLConnection
        End Get
        Set(ByVal Value As Object)
            FTSettings.SQLConnection = Value
        End Set
    End Property

    Public Property FileFilter() As IFTFileFilter
        Get
            Return _FileFilter
        End Get
        Set(ByVal Value As IFTFileFilter)
            _FileFilter = Value
        End Set
    End Property

    Dim driveValue As String
    Public Property Drive() As String
        Get
            Return driveValue
        End Get
        Set(ByVal value As String)
            driveValue = value
        End Set
    End Property

    Public Sub New(ByVal FolderPath1 As String, ByVal FolderPath2 As String, _
                   ByVal SyncDirection As Int32, ByVal FolderID As Int64, _
                   ByVal SyncID As Int32, _
                   ByRef FileFilter As IFTFileFilter, ByVal Drive As String)
        ' Kept as the system spells them (MONO_IOMAP turns \ into /), so that keys made with
        ' Path.Combine(FolderPathX, name) match the FileInfo.FullName keys of the lists.
        Me.FolderPath1 = New DirectoryInfo(FolderPath1).FullName
        Me.FolderPath2 = New DirectoryInfo(FolderPath2).FullName
        Me.SyncDirection = SyncDirection
        Me.SyncID = SyncID
        Me.FolderID = FolderID
        Me.FileFilter = FileFilter
        Me.Drive = Drive
    End Sub

    'function for synchronize two folders
    Public Sub Synchronize(ByRef CurrentCount As Int64, ByRef ItemsCount As Int64)
        Dim FileInformations1Enumerator As SortedDictionary(Of String, FileInfo).Enumerator
        Dim FileInformations2Enumerator As SortedDictionary(Of String, FileInfo).Enumerator
        Dim FileInformations1 As SortedDictionary(Of String, FileInfo)
        Dim FileInformations2 As SortedDictionary(Of String, FileInfo)

        'gets list of all files from two folders 
        Try

            ' The counters are copied in so that progress continues from the caller's values.
            Me.ItemsCount = ItemsCount
            Me.CurrentCount = CurrentCount

            'gets file list from folder for the first folder
            FileInformations1 = GetFileInfos(FolderPath1)
            ' Each stage checks cancellation, which also probes the drive, so a removed drive
            ' stops the run between stages.
            If CancellationPending Then Exit Sub
            'gets file list from folder for the second folder
            FileInformations2 = GetFileInfos(FolderPath2)
            If CancellationPending Then Exit Sub

            'searches deleted files 
            SearchDeletedFiles(FileInformations1, 0, FTFileCollections.DeletesFilesLeft)
            If CancellationPending Then Exit Sub
            SearchDeletedFiles(FileInformations2, 1, FTFileCollections.DeletesFilesRight)
            If CancellationPending Then Exit Sub

            'if directories are not empty, goes throught all files for comparing 
            Dim FileInformation1 As FileInfo = Nothing
            Dim FileInformation2 As FileInfo = Nothing
            If FileInformations1.Count > 0 Then
                FileInformations1Enumerator = FileInformations1.GetEnumerator
                FileInformations1Enumerator.MoveNext()
                FileInformation1 = FileInformations1Enumerator.Current.Value
            End If

            If CancellationPending Then Exit Sub

            If FileInformations2.Count > 0 Then
                FileInformations2Enumerator = FileInformations2.GetEnumerator
                FileInformations2Enumerator.MoveNext()
                FileInformation2 = FileInformations2Enumerator.Current.Value
            End If
            If CancellationPending Then Exit Sub

            'compares files
            Do While ((FileInformation1 IsNot Nothing) And _
                (FileInformation2 IsNot Nothing))


                ' Both listings are sorted by the same string comparison, so this is a merge walk:
                ' a name that sorts lower on one side has no counterpart on the other. When the
                ' first name is greater, FileInformation2 exists only in folder 2 and only that
                ' listing advances.
                If FileInformation1.Name.CompareTo(FileInformation2.Name) > 0 Then
                    LeftFileBigger(FileInformation2)
                    FileInformations2Enumerator.MoveNext()
                    ' These loops rely on Current.Value being Nothing once MoveNext has passed the
                    ' last entry, which is what ends the main loop and the tail loops.
                    FileInformation2 = FileInformations2Enumerator.Current.Value
                ElseIf FileInformation1.Name.CompareTo(FileInformation2.Name) < 0 Then
                    ' Here FileInformation1 exists only in folder 1, so only the first listing
                    ' advances.
                    RightFileBigger(FileInformation1)
                    FileInformations1Enumerator.MoveNext()
                    FileInformation1 = FileInformations1Enumerator.Current.Value
                Else
                    ' Same name on both sides. Return code 1 advances only the first listing, 2
                    ' only the second, and 0 or 3 advance both. A file left in place is then
                    ' compared with the next, higher name of the other listing.
                    Select Case EqualsFiles(FileInformation1, FileInformation2)
                        Case 1
                            FileInformations1Enumerator.MoveNext()

                            FileInformation1 = FileInformations1Enumerator.Current.Value

                        Case 2

                            FileInformations2Enumerator.MoveNext()
                            FileInformation2 = FileInformations2Enumerator.Current.Value

                        Case Else

                            FileInformations1Enumerator.MoveNext()
                            FileInformation1 = FileInformations1Enumerator.Current.Value
                            FileInformations2Enumerator.MoveNext()
                            FileInformation2 = FileInformations2Enumerator.Current.Value

                    End Select
                End If

                If CancellationPending Then Exit Sub
            Loop

            If CancellationPending Then Exit Sub

            ' Not binds only to the first test. This runs when folder 1 still has files and folder
            ' 2 is used up. Those files exist only in folder 1.
            If Not (FileInformation1 Is Nothing) And (FileInformation2 Is Nothing) Then
                Do While FileInformation1 IsNot Nothing
                    RightFileBigger(FileInformation1)

                    FileInformations1Enumerator.MoveNext()
                    FileInformation1 = FileInformations1Enumerator.Current.Value

                    If CancellationPending Then
                        Exit Sub
                    End If
                Loop
                ' The two tail cases exclude each other, so leaving here skips the second check.
                Exit Sub
            End If

            ' Folder 1 is used up, and the rest of folder 2 has no counterpart.
            If FileInformation1 Is Nothing And Not (FileInformation2 Is Nothing) Then
                Do While FileInformation2 IsNot Nothing
                    LeftFileBigger(FileInformation2)
                    FileInformations2Enumerator.MoveNext()
                    FileInformation2 = FileInformations2Enumerator.Current.Value
                    If CancellationPending Then Exit Sub
                Loop
            End If
            Exit Sub

        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ' The Finally block also runs on every Exit Sub, so the ByRef CurrentCount receives
            ' the counter even after cancellation or an error. ItemsCount is only read and never
            ' written back.
            CurrentCount = Me.CurrentCount
            FileInformations1 = Nothing
            FileInformations2 = Nothing
        End Try
    End Sub

    Private PreviousProgress As Int64 = 0

    Private Sub ProgressPlus()
        Try
            If CurrentCount < ItemsCount Then
                CurrentCount = CurrentCount + 1
            End If
            ' With zero items nothing is reported, and the division below never runs with a zero
            ' divisor.
            If ItemsCount = 0 Then Exit Sub
            ' While CurrentCount stays within ItemsCount, progress runs from 10 to 20. For
            ' example, 37 of 100 items gives Round(3.7) + 10 = 14. Math.Round rounds halves to
            ' even, so 25 of 100 gives 12, not 13.
            Dim progress As Int64 = (Math.Round(CurrentCount / ItemsCount * 10.0) + 10.0)
            ' ReportEvent is raised only when the rounded value changes, so listeners are not
            ' called for every item.
            If Not (PreviousProgress = progress) Then
                PreviousProgress = progress
                RaiseEvent ReportEvent(progress)
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    'end synchronize files in the case if first file is nebbier than the second one
    Private Sub LeftFileBigger(ByRef FileInformation As FileInfo)
        'if file has match get information about second file in path and compare modify time with last recorded file modify times 
        Dim HasPair As Boolean = False
        Dim FilePath1 As String = ""
        Dim LastModificationTime1 As DateTime 
        GetRightFileDBInfo(FileInformation.Name, FilePath1, LastModificationTime1, HasPair)
        ' Only a write newer than the recorded time counts as a change. An equal or older time is
        ' ignored.
        If HasPair Then
            'pair was found, it means that some file was modified and it needs to be updated
            If FileInformation.LastWriteTime.ToUniversalTime > LastModificationTime1 Then
                'the right file is modified
                AddModifiedRightItem(FileInformation, FilePath1, LastModificationTime1)
            End If
        Else
            'add file to new files list 
            AddNewItemLeft(FileInformation)
        End If
    End Sub

    'end synchronize files in the case if second file is newer than the first one
    Private Sub RightFileBigger(ByRef FileInformation As FileInfo)
        'if file has match, gets information about second file in path and compare modify time with last recorded file modify times 
        Dim HasPair As Boolean = False
        Dim FilePath1 As String = ""
        Dim LastModificationTime1 As DateTime
        GetLeftFileDBInfo(FileInformation.Name, LastModificationTime1, HasPair)
        If HasPair Then
            'pair was found, it means that some file was modified and it needs to be updated
            If FileInformation.LastWriteTime.ToUniversalTime > LastModificationTime1 Then
                'the left file is modified
                AddModifiedLeftItem(FileInformation, FilePath1, LastModificationTime1)
            End If
        Else
            'add file to new files list
            AddNewItemRight(FileInformation)
        End If
    End Sub

    'end synchronize files in the case if files are equals
    Private Function EqualsFiles(ByRef FileInformation1 As FileInfo, ByRef FileInformation2 As FileInfo) As Int32
        'gets information from database's table tblFiles about files and compares file modify time with information from table
        Dim FilePath2 As String = ""
        Dim HasPair2 As Boolean = False
        Dim HasPair1 As Boolean = False
        Dim LastModificationTime1, LastModificationTime2 As DateTime

        GetLeftFileDBInfo(FileInformation1.Name, LastModificationTime1, HasPair1)
        GetRightFileDBInfo(FileInformation2.Name, FilePath2, LastModificationTime2, HasPair2)

        ' SyncDirection 1 skips the folder-2 check and 2 skips the folder-1 check. Any other value
        ' checks both.
        If HasPair2 And HasPair1 Then
            'pair for file already exists 
            'compare modification time with recorded one

            'compare files modification time with stored, if it is not equals new modified file is added to list
            If (Me.SyncDirection <> 1) Then
                If FileInformation2.LastWriteTime.ToUniversalTime > LastModificationTime2 Then
                    'the right file is modified
                    AddModifiedRightItem(FileInformation2, FilePath2, LastModificationTime2)
                End If
            End If
            If (Me.SyncDirection <> 2) Then
                If FileInformation1.LastWriteTime.ToUniversalTime > LastModificationTime1 Then
                    'the left file is modified
                    AddModifiedLeftItem(FileInformation1, FilePath2, LastModificationTime2)
                End If
            End If
            Return 0
        ElseIf HasPair1 And (Not HasPair2) Then

            'pair for file doesn't exist and need to be add to newly added items  
            If (Me.SyncDirection <> 2) Then
                AddNewItemRight(FileInformation1)
            End If
            Return 1
        ElseIf HasPair2 And (Not HasPair1) Then

            'pair for file doesn't exist and need to be add to newly added items  
            If (Me.SyncDirection <> 1) Then
                AddNewItemLeft(FileInformation2)
            End If
            Return 2
        ElseIf (Not HasPair2) And (Not HasPair1) Then
            ' Neither side has a record, so both files are registered together as one new pair
            ' rather than as two separate new files.
            AddNewPair(FileInformation1, FileInformation2)
            Return 3
        End If
    End Function

    Private Sub AddModifiedLeftItem(ByRef FileInformation As FileInfo, ByVal FileName2 As String, ByVal LastModificationTime2 As DateTime)
        Try
            'create new file item and check has it pair
            If FTFileCollections.ModifiedFilesLeft Is Nothing Then Throw New Exception("ModifiedItemsLeftCollection Is Nothing")

            ' The counterpart is already listed as modified on the right. The newer write wins:
            ' the right entry is removed and the left one is added. If the left file is not newer,
            ' nothing is added here and the right entry stays.
            If FTFileCollections.ModifiedFilesRight.Contains(Path.Combine(FolderPath2, FileName2)) Then

                'there is a conflict and user should decide what to do
                'force solution is to take modified file
                If FileInformation.LastWriteTime.ToUniversalTime > FTFileCollections.ModifiedFilesRight.Item(Path.Combine(FolderPath2, FileName2)).FileInfo.LastWriteTime.ToUniversalTime Then
                    Try
                        FTFileCollections.ModifiedFilesRight.Remove(Path.Combine(FolderPath2, FileName2))
                    Catch ex As Exception
                        FTLog.Error(ex.Message)
                    End Try
                    Try
                        ' Entries are keyed by FullName. Checking first avoids the
                        ' ArgumentException that Collection.Add throws for a key already present.
                        If Not (FTFileCollections.ModifiedFilesLeft.Contains(FileInformation.FullName)) Then
                            ' The file comes from folder 1 and is recorded with the opposite
                            ' folder, FolderPath2.
                            Dim FileItem As New FTFile(FileInformation, FolderPath2, FolderID)
                            'add information about modified file to collection 
                            FTFileCollections.ModifiedFilesLeft.Add(FileItem, FileInformation.FullName)
                            FileItem = Nothing
                        End If
                    Catch ex As Exception
                        FTLog.Error(ex.Message)
                    End Try
                End If
            Else
                Try

                    'item doesn't have pair file. item is reporting to user and synchronization could be run automatically
                    If Not (FTFileCollections.ModifiedFilesLeft.Contains(FileInformation.FullName)) Then
                        Dim FileItem As New FTFile(FileInformation, FolderPath2, FolderID)
                        'add information about modified file to collection 
                        FTFileCollections.ModifiedFilesLeft.Add(FileItem, FileInformation.FullName)
                        FileItem = Nothing
                    End If
                Catch
                End Try
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub AddModifiedRightItem(ByRef FileInformation As FileInfo, ByVal FileName1 As String, ByVal LastModificationTime1 As DateTime)
        Try
            'create new file item and check that the file has a pair
            If (FTFileCollections.ModifiedFilesRight Is Nothing) Then _
                Throw New Exception("ModifiedItemsRightCollection Is Nothing")

            ' This mirrors the left-side conflict rule. The right file replaces the listed left
            ' entry only when its write is newer.
            If FTFileCollections.ModifiedFilesLeft.Contains(Path.Combine(FolderPath1, FileName1)) Then
                'both files ware modified. there is a conflict and user should decide what to do
                'force solution is to take modified file
                If FileInformation.LastWriteTime.ToUniversalTime > FTFileCollections.ModifiedFilesLeft.Item(Path.Combine(FolderPath1, FileName1)).FileInfo.LastWriteTime.ToUniversalTime Then
                    Try
                        FTFileCollections.ModifiedFilesLeft.Remove(Path.Combine(FolderPath1, FileName1))
                    Catch ex As Exception
                        FTLog.Error(ex.Message)
                    End Try

                    Try
                        If Not FTFileCollections.ModifiedFilesRight.Contains(FileInformation.FullName) Then
                            Dim FileItem As New FTFile(FileInformation, FolderPath1, FolderID)
                            'add information about modifided file to collection of changes
                            FTFileCollections.ModifiedFilesRight.Add(FileItem, FileInformation.FullName)
                            FileItem = Nothing
                        End If
                    Catch ex As Exception
                        FTLog.Error(ex.Message)
                    End Try
                End If
            Else
                Try
                    If Not (FTFileCollections.ModifiedFilesRight.Contains(FileInformation.FullName)) Then
                        Dim FileItem As New FTFile(FileInformation, FolderPath1, FolderID)
                        'file doesn't have pair. add modified file to collection of changes
                        FTFileCollections.ModifiedFilesRight.Add(FileItem, FileInformation.FullName)
                        FileItem = Nothing
                    End If
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try

    End Sub

    Private Sub AddNewItemLeft(ByRef FileInformation2 As FileInfo)
        Try
            'create new file item and add it to list of new items 
            If FTFileCollections.NewFilesLeft Is Nothing Then Exit Sub
            Try
                ' The file comes from folder 2 and is recorded against FolderPath1. The FullName
                ' key check keeps duplicates out.
                If Not (FTFileCollections.NewFilesLeft.Contains(FileInformation2.FullName)) Then
                    'if file was not added to any collection
                    Dim FileItem As New FTFile(FileInformation2, FolderPath1, FolderID)
                    'add information about new file if collection
                    FTFileCollections.NewFilesLeft.Add(FileItem, FileInformation2.FullName)
                    FileItem = Nothing
                End If
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub AddNewItemRight(ByRef FileInformation1 As FileInfo)
        'create new file item and add it to list of new items 
        Try
            ' A missing collection is skipped silently here and in AddNewItemLeft, whereas the
            ' modified-file and pair methods throw and log.
            If FTFileCollections.NewFilesRight Is Nothing Then Exit Sub
            Try
                If Not (FTFileCollections.NewFilesRight.Contains(FileInformation1.FullName)) Then
                    'if file was not added to any collection
                    Dim FileItem As New FTFile(FileInformation1, FolderPath2, FolderID)
                    'add information about new file in collection 
                    FTFileCollections.NewFilesRight.Add(FileItem, FileInformation1.FullName)
                    FileItem = Nothing
                End If
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    Private Sub AddNewPair(ByRef FileInformation1 As FileInfo, ByRef FileInformation2 As FileInfo)
        Try
            'create new file item, that was not found in list of stored items, and add it to list of new items
            If FTFileCollections.NewPairs Is Nothing Then _
                Throw New Exception("NewPairsCollection Is Nothing")

            Try
                ' A pair is added only if neither full path is already a key. It is stored under
                ' the folder-1 path.
                If (Not FTFileCollections.NewPairs.Contains(FileInformation1.FullName)) And _
                    (Not FTFileCollections.NewPairs.Contains(FileInformation2.FullName)) Then
                    'if file was not added to any collection
                    Dim FileItem As New FTFilePair(FileInformation1, FileInformation2, FolderID)
                    'add information about the file in collection 
                    If Not FileItem Is Nothing Then
                        FTFileCollections.NewPairs.Add(FileItem, FileInformation1.FullName)
                    End If
                    FileItem = Nothing
                End If
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try

    End Sub

    'gets stored last modify time for the file from the database's table tblFiles
    Private Sub GetLeftFileDBInfo(ByVal FileName As String, _
                                      ByRef LastModificationTime2 As DateTime, _
                                      ByRef HasPair2 As Boolean)

        Dim SQLCom As SQLiteCommand
        Dim SQLDataReader As SQLiteDataReader
        Try

            If FTSettings.SQLConnection Is Nothing Then Throw New Exception("SQLConnection Is Nothing")
            If FTSettings.SQLConnection.State <> ConnectionState.Open Then FTSettings.SQLConnection.Open()
            SQLCom = FTSettings.SQLConnection.CreateCommand
            If SQLCom Is Nothing Then Throw New Exception("SQLCommand Is Nothing")
            'retrieves last modification time for the file from database's table tblFiles
            SQLCom.CommandText = "SELECT LastModificationTime1 " & _
                                 "FROM tblFiles " & _
                                 "WHERE (FileName = @FileName) AND FolderID = @FolderID"
            SQLCom.Parameters.AddWithValue("@FileName", FileName)
            SQLCom.Parameters.AddWithValue("@FolderID", Me.FolderID)
            SQLDataReader = SQLCom.ExecuteReader
            SQLCom.Dispose()
            If SQLDataReader Is Nothing Then Throw New Exception("SQLReader Is Nothing")

            With SQLDataReader
                If .Read Then
                    LastModificationTime2 = _
                        DateTime.FromFileTimeUtc(.GetInt64(0))
                    HasPair2 = True
                End If
            End With
            SQLDataReader.Close()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            SQLDataReader = Nothing
            SQLCom = Nothing
        End Try
    End Sub

    'gets stored last modify time for the file from the database's table tblFiles
    Private Sub GetRightFileDBInfo(ByVal FileName As String, _
                                      ByRef FilePath1 As String, _
                                      ByRef LastModificationTime1 As DateTime, _
                                      ByRef HasPair1 As Boolean)

        Dim SQLCom As New SQLiteCommand
        Dim SQLDataReader As SQLiteDataReader
        Try

            If FTSettings.SQLConnection Is Nothing Then Throw New Exception("SQLConnection Is Nothing")
            If FTSettings.SQLConnection.State <> ConnectionState.Open Then FTSettings.SQLConnection.Open()
            SQLCom = FTSettings.SQLConnection.CreateCommand
            If SQLCom Is Nothing Then Throw New Exception("SQLCommand Is Nothing")
            'retrieves last modification time for the file from database's table tblFiles
            SQLCom.CommandText = "SELECT LastModificationTime2 " & _
                                 "FROM tblFiles " & _
                                 "WHERE (FileName = @FileName) AND FolderID = @FolderID"
            ' Reads the LastModificationTime2 column of the row for this name and FolderID.
            ' GetLeftFileDBInfo reads LastModificationTime1 with the same filter.
            SQLCom.Parameters.AddWithValue("@FileName", FileName)
            SQLCom.Parameters.AddWithValue("@FolderID", Me.FolderID)
            SQLDataReader = SQLCom.ExecuteReader
            SQLCom.Dispose()
            If SQLDataReader Is Nothing Then Throw New Exception("SQLReader Is Nothing")

            With SQLDataReader
                If .Read Then
                    ' The column holds a file time (100-nanosecond intervals since 1601 UTC), so
                    ' callers compare it with LastWriteTime converted to UTC.
                    LastModificationTime1 = _
                        DateTime.FromFileTimeUtc(.GetInt64(0))
                    ' HasPair1 and LastModificationTime1 are only written when a row is found and
                    ' never reset, so callers must pass False. With no row, or after a logged
                    ' error, the file counts as unrecorded.
                    HasPair1 = True
                    FilePath1 = FileName
                End If
            End With
            SQLDataReader.Close()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            SQLDataReader = Nothing
            SQLCom = Nothing
        End Try

    End Sub

    'searches delted files
    Private Sub SearchDeletedFiles(ByRef fileList As SortedDictionary(Of String, FileInfo), _
                                   ByVal Chose As Int32, ByRef DeletedFiles As Collection)

        'gets files' names from database table tblFiles for selected Folder sorting them 
        'by upper-case name
        Dim FileInformationsEnumerator As SortedDictionary(Of String, FileInfo).Enumerator
        Dim SQLCom As New SQLiteCommand
        Dim SQLDataReader As SQLiteDataReader
        Dim FileInformation As FileInfo
        Dim FileSyncFilter As IFTFileFilter

        Try
            If FTSettings.SQLConnection Is Nothing Then Throw New Exception("SQLConnection Is Nothing")
            If FTSettings.SQLConnection.State <> ConnectionState.Open Then FTSettings.SQLConnection.Open()
            SQLCom = FTSettings.SQLConnection.CreateCommand

            With SQLCom
                ' Names are ordered by their upper-case form for the walk below.
                .CommandText = "SELECT FileName FROM tblFiles WHERE FolderID = @FolderID ORDER BY UPPER(FileName) ASC"
                .Parameters.AddWithValue("@FolderID", Me.FolderID)
                SQLDataReader = .ExecuteReader
                .Dispose()
            End With

            ' Positions the reader on the first row before the walk.
            If SQLDataReader IsNot Nothing Then SQLDataReader.Read()
            FileInformation = Nothing
            If fileList.Count > 0 Then
                FileInformationsEnumerator = fileList.GetEnumerator
                FileInformationsEnumerator.MoveNext()

                FileInformation = FileInformationsEnumerator.Current.Value
            End If
            FileSyncFilter = FileFilter
            If SQLDataReader IsNot Nothing Then
                With SQLDataReader
                    ' Merge walk of the sorted folder listing against the recorded names for this
                    ' FolderID. A recorded name that sorts before the current file has no file in
                    ' the listing and becomes a deletion candidate. A file that sorts first has no
                    ' record and is only skipped.
                    Do While ((FileInformation IsNot Nothing) And .HasRows)


                        Dim DBFileName As String = .GetString(0)
                        ' Equal names mean the file is still present, so both the reader and the
                        ' listing advance.
                        If FileInformation.Name = DBFileName Then
                            .Read()
                            FileInformationsEnumerator.MoveNext()

                            FileInformation = FileInformationsEnumerator.Current.Value
                        ElseIf FileInformation.Name.CompareTo(DBFileName) > 0 Then
                            'checking deleted files
                            If Not (DeletedFiles Is Nothing) Then
                                Dim FullPath As String
                                Dim FileItem As FTDeletedFile
                                Dim FileChangedInfo As System.IO.FileInfo

                                ' Chose 0 looks for the file in folder 1 and records the entry
                                ' against FolderPath2. Any other value looks in folder 2 and
                                ' records it against FolderPath1.
                                If (Chose = 0) Then
                                    FullPath = Path.Combine(FolderPath2, DBFileName)
                                    FileItem = New FTDeletedFile(DBFileName, FolderPath2, FolderID)
                                    FileChangedInfo = New IO.FileInfo(Path.Combine(FolderPath1, DBFileName))
                                Else
                                    FullPath = Path.Combine(FolderPath2, DBFileName)
                                    FileItem = New FTDeletedFile(DBFileName, FolderPath1, FolderID)
                                    FileChangedInfo = New IO.FileInfo(Path.Combine(FolderPath2, DBFileName))
                                End If
                                ' The listing leaves out filtered files, so a name missing from it
                                ' is checked against the disk. Only a file that does not exist and
                                ' is not filtered is reported.
                                If Not (FileChangedInfo.Exists) Then
                                    If Not FileSyncFilter.IsFiltered(FileChangedInfo) Then
                                        Try
                                            ' The entry is keyed by FullPath. The Contains check
                                            ' keeps a repeated name from reaching Collection.Add.
                                            If Not (DeletedFiles.Contains(FullPath)) Then
                                                DeletedFiles.Add(FileItem, FullPath)
                                            End If
                                        Catch ex As Exception
                                            FTLog.Error(ex.Message)
                                        End Try
                                    End If
                                End If
                                FileItem = Nothing

                            Else
                                ' This throw is caught by the outer handler, so the whole scan
                                ' ends after logging.
                                Throw New Exception("delCollection Is Nothing")
                            End If

                            .Read()
                        Else
                            FileInformationsEnumerator.MoveNext()

                            FileInformation = FileInformationsEnumerator.Current.Value
                        End If

                        If CancellationPending Then Exit Sub
                    Loop

                    ' The listing is used up, so every remaining recorded name is a deletion
                    ' candidate and goes through the same checks.
                    If ((FileInformation Is Nothing) And .HasRows) Then
                        'there are no more files and deleted files can be added

                        Do While .HasRows
                            If Not (DeletedFiles Is Nothing) Then
                                Dim DBFileName As String = .GetString(0)
                                Dim FullPath As String
                                Dim FileItem As FTDeletedFile
                                Dim FileChangedInfo As FileInfo

                                If (Chose = 0) Then
                                    FullPath = Path.Combine(FolderPath2, DBFileName)
                                    FileItem = New FTDeletedFile(DBFileName, FolderPath2, FolderID)
                                    FileChangedInfo = New IO.FileInfo(Path.Combine(FolderPath1, DBFileName))
                                Else
                                    FullPath = Path.Combine(FolderPath2, DBFileName)
                                    FileItem = New FTDeletedFile(DBFileName, FolderPath1, FolderID)
                                    FileChangedInfo = New IO.FileInfo(Path.Combine(FolderPath2, DBFileName))
                                End If
                                If Not (FileChangedInfo.Exists) Then
                                    If Not FileSyncFilter.IsFiltered(FileChangedInfo) Then
                                        Try
                                            If Not (DeletedFiles.Contains(FullPath)) Then
                                                DeletedFiles.Add(FileItem, FullPath)
                                            End If
                                        Catch ex As Exception
                                            FTLog.Error(ex.Message)
                                        End Try
                                    End If
                                End If
                                FileItem = Nothing
                            Else
                                Throw New Exception("delCollection Is Nothing")
                            End If
                            .Read()
                            If CancellationPending Then Exit Sub
                        Loop

                    End If
                End With
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            If SQLDataReader IsNot Nothing Then SQLDataReader.Close()
        End Try
    End Sub

    'gest information about files in list
    Private Function GetFileInfos(ByVal FolderPath As String) As SortedDictionary(Of String, FileInfo)

        Dim DirectoryInformation As DirectoryInfo
        Dim FileSystemInformations() As FileSystemInfo = Nothing
        Dim FileSyncFilter As IFTFileFilter

        Dim fileList As New SortedDictionary(Of String, FileInfo)

        DirectoryInformation = New System.IO.DirectoryInfo(FolderPath)
        If Not (DirectoryInformation Is Nothing) Then
            Try
                FileSystemInformations = DirectoryInformation.GetFileSystemInfos
            Catch ex As Exception
                Throw
            End Try
        Else
            Throw New Exception("Directory is null")
        End If

        ' If the folder cannot be read, the error goes to the caller, which logs it and leaves the
        ' folder out of this run rather than take it for empty.
        If FileSystemInformations Is Nothing Then Return fileList

        FileSyncFilter = FileFilter
        For Each fiSInfo As FileSystemInfo In FileSystemInformations
            ' Only files directly in the folder are listed. Subfolders are neither listed nor
            ' descended into.
            If (TypeOf (fiSInfo) Is FileInfo) Then
                ' FileFilter must be set. A Nothing filter throws here and the error reaches the
                ' handler in Synchronize.
                If Not (FileSyncFilter.IsFiltered(CType(fiSInfo, FileInfo))) Then
                    ' The key is the bare name, which is what both merge walks compare.
                    fileList.Add(fiSInfo.Name, CType(fiSInfo, FileInfo))
                End If
            End If
            ' Cancellation returns a partial list. Synchronize checks CancellationPending right
            ' after and exits, so a partial list is never compared.
            If CancellationPending Then Exit For
        Next
        Return fileList
    End Function
End Class
