' Applies a planned two-way sync of files between the computer and a drive folder, copying and
' deleting files and keeping the SQLite table tblFiles in step. Apply runs the steps in a fixed
' order: new pairs, left deletes, right deletes, new left files, new right files, left
' modifications, then right modifications. Every step reads its work from the shared
' FTFileCollections lists and uses the shared SQLConnection. Each step opens that connection, does
' its writes in one transaction, commits in a Finally block and closes the connection again.
' CancellationPending is checked between and inside the steps, and progress goes out through
' ReportEvent.
Imports System.IO
Imports JaldaRel.FileSyncCommon
Imports JaldaRel.Drive.Database
Imports JaldaRel.Database
Imports System.Data.SQLite
Imports JaldaRel.Log


<System.Runtime.InteropServices.ComVisible(False)> _
Public Class FTFilesAplying

#Region "Interface"

    ''' <summary>
    ''' Raised with a progress value from 20 to 100, and only when that value differs from the last
    ''' one sent.
    ''' </summary>
    Public Event ReportEvent(ByVal Value As Long)

    ''' <summary>
    ''' Once set, the flag stays True until the setter clears it. Reading it also sets the flag when
    ''' the Drive folder is empty or missing, so a drive that is unplugged mid-sync stops the
    ''' remaining work at the next check.
    ''' </summary>
    Public Property CancellationPending() As Boolean
        Get
            If Not _CancellationPending _
            AndAlso Not IsDriveExists() Then
                _CancellationPending = True
            End If
            Return _CancellationPending
        End Get
        Set(ByVal value As Boolean)
            _CancellationPending = value
        End Set
    End Property

    ''' <summary>
    ''' A missing path and an empty path both give False. Any exception is logged, and the function
    ''' then ends without a Return, so it gives the Boolean default False and cancellation follows.
    ''' </summary>
    Private Function IsDriveExists() As Boolean
        Try
            If String.IsNullOrEmpty(Drive) Then
                Return False
            End If

            If Not Directory.Exists(Drive) Then
                Return False
            End If

            Return True
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Function

    Public Property DeletionSettings() As FTDeletionSettings
        Get
            Return _Settings
        End Get
        Set(ByVal value As FTDeletionSettings)
            _Settings = value
        End Set
    End Property

    Public Property Drive() As String
        Get
            Return driveValue
        End Get
        Set(ByVal value As String)
            driveValue = value
        End Set
    End Property

    ''' <summary>
    ''' No work happens here. Apply or ApplyNewPairsOnly starts the sync, and both read
    ''' FTFileCollections as it stands at that call.
    ''' </summary>
    Public Sub New(ByVal settings As FTDeletionSettings, ByVal Drive As String)
        Me.Drive = Drive
        DeletionSettings = settings
    End Sub

    ''' <summary>
    ''' The CurrentCount argument is only read; progress advances on the field copy, so the caller's
    ''' variable does not change. Each step is wrapped so that its failure is logged and the next
    ''' step still runs. OutOfDiskSpaceException is the one exception passed on to the caller, and
    ''' only from the new-file steps.
    ''' </summary>
    Public Sub Apply(ByVal MainCount As Long, ByRef CurrentCount As Long)
        Me.CurrentCount = CurrentCount
        Me.MainCount = MainCount

        ' ItemCount leaves out NewPairs, so it is added here; a run with only pairs to record
        ' still proceeds.
        If ItemCount + FTFileCollections.NewPairs.Count = 0 Then
            Exit Sub
        End If

        If CancellationPending Then
            Exit Sub
        End If

        'Usual work
        Try
            ' Pairs go first and advance no progress. ProcessNewPairs has no cancellation check of
            ' its own, so the check after it is the first chance to stop.
            ProcessNewPairs()
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try

        If CancellationPending Then
            Exit Sub
        End If
        Try
            ' Deletes run before the modified steps because each deleted path is removed from the
            ' other side's modified list. If they ran later, a file deleted on one side could be
            ' copied back from the other. Left deletes are always permanent when carried out.
            ProcessDeletes(FTFileCollections.DeletesFilesLeft, CollectionFromTypes.FromPC, DeletionSettings.IsDeletedOnDevice, True)
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
        If CancellationPending Then
            Exit Sub
        End If

            Try
                ' Right-side deletes only remove files when IsDeletedOnCurrent is set, and the
                ' IsDeletedPermanently setting chooses whether the removal is permanent.
                ProcessDeletes(FTFileCollections.DeletesFilesRight, CollectionFromTypes.FromDevice, DeletionSettings.IsDeletedOnCurrent, DeletionSettings.IsDeletedPermanently)
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try
        If CancellationPending Then
            Exit Sub
        End If
            Try
                ' Running out of disk space ends the whole Apply, because the rethrow skips all
                ' later steps. Other errors are logged and the sync goes on.
                ProcessNewItems(FTFileCollections.NewFilesLeft)
            Catch ex As OutOfDiskSpaceException
                Throw ex
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try


        If CancellationPending Then
            Exit Sub
        End If
            Try
                ProcessNewItems(FTFileCollections.NewFilesRight)
            Catch ex As OutOfDiskSpaceException
                Throw ex
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try
        If CancellationPending Then
            Exit Sub
        End If
        Try
            ' The 0 and 1 pick which column of tblFiles gets the copy's write time and which gets
            ' the source's time (see ProcessModifiedItems).
            ProcessModifiedItems(FTFileCollections.ModifiedFilesLeft, 0)
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try

        If CancellationPending Then
            Exit Sub
        End If
        Try
            ProcessModifiedItems(FTFileCollections.ModifiedFilesRight, 1)
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Records the pairs only: no counters are set and CancellationPending is not checked.
    ''' </summary>
    Public Sub ApplyNewPairsOnly()
        ProcessNewPairs()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Set by Apply and used only by ProgressPlus, so calling ProgressPlus before Apply divides by
    ''' a zero MainCount.
    ''' </summary>
    Private CurrentCount As Long = 0
    Private MainCount As Long = 0

    Private _CancellationPending As Boolean
    Private _Settings As FTDeletionSettings
    Private driveValue As String
    Private _ItemCount As Long = -1
    ''' <summary>
    ''' Counts the six lists that advance progress; NewPairs is not among them.
    ''' </summary>
    Public ReadOnly Property ItemCount() As Long
        Get
            Return FTFileCollections.DeletesFilesLeft.Count + _
                FTFileCollections.DeletesFilesRight.Count + _
                FTFileCollections.NewFilesLeft.Count + _
                FTFileCollections.NewFilesRight.Count + _
                FTFileCollections.ModifiedFilesLeft.Count + _
                FTFileCollections.ModifiedFilesRight.Count
        End Get
    End Property

    ''' <summary>
    ''' True when any left-side deletes are queued; Apply handles that same list as the FromPC
    ''' deletes.
    ''' </summary>
    Public ReadOnly Property IsFilesWereDeletedOnCurrentComputer() As Boolean
        Get
            Return FTFileCollections.DeletesFilesLeft.Count > 0
        End Get
    End Property

#End Region

#Region "Privates"

    Private PreviousProgress As Long = 0
    ''' <summary>
    ''' Called once per handled item, whether the item succeeded or failed. CurrentCount stops at
    ''' MainCount, so the value never passes 100.
    ''' </summary>
    Private Sub ProgressPlus()
        Try
            If CurrentCount < MainCount Then
                CurrentCount += 1
            End If
            ' Maps progress onto the range 20 to 100. For example, with MainCount 200 and
            ' CurrentCount 50: 50 / 200 * 80 = 20, plus 20 gives 40. An error here, such as a zero
            ' MainCount, is logged and no event is raised.
            Dim ProgressValue As Long = Math.Round(CurrentCount / MainCount * 80) + 20

            ' When many items round to the same value, this check avoids raising the event again
            ' with an unchanged number.
            If PreviousProgress <> ProgressValue Then
                PreviousProgress = ProgressValue
                RaiseEvent ReportEvent(ProgressValue)
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Tells ProcessDeletes which side the deletes came from, and so which side's modified list to
    ''' prune.
    ''' </summary>
    Private Enum CollectionFromTypes
        FromPC = 1
        FromDevice = 2
    End Enum

    ''' <summary>
    ''' Records every new pair without reporting progress, after the newer file of the pair has
    ''' replaced the older one. Both stored times come from FileInfo1's write time.
    ''' </summary>
    Private Sub ProcessNewPairs()
        Dim SQLCommand As New SQLiteCommand()
        Dim SQLTransaction As SQLiteTransaction = Nothing
        Dim SQLParam1 As New SQLiteParameter()
        Dim SQLParam3 As New SQLiteParameter()
        Dim SQLParam4 As New SQLiteParameter()
        Dim SQLParam5 As New SQLiteParameter()

        Try
100:        If SQLConnection IsNot Nothing Then
110:            With SQLConnection
                    If SQLConnection.State <> ConnectionState.Open Then
                        SQLConnection.Open()
                    End If
120:                SQLTransaction = .BeginTransaction()

130:                SQLCommand = .CreateCommand()
                End With
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

140:        If SQLCommand IsNot Nothing Then
150:            With SQLCommand
160:                .CommandText = "REPLACE INTO tblFiles VALUES (NULL, ?, ?, ?, ?)"
170:                .Parameters.Add(SQLParam1)
190:                .Parameters.Add(SQLParam3)
200:                .Parameters.Add(SQLParam4)
                    ' The four positional parameters are added once, in this order, and bound to
                    ' the four columns after the NULL ID. Only their values change for each pair.
                    .Parameters.Add(SQLParam5)
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            For Each ModifiedItem As FTFilePair In FTFileCollections.NewPairs
                Try
230:                If ModifiedItem IsNot Nothing Then
240:                    With ModifiedItem
                            ' Same-name files written at other times: the newer one replaces the
                            ' other, so both sides hold it before the pair is recorded.
                            If .FileInfo1.LastWriteTime > .FileInfo2.LastWriteTime Then
                                ' When the write times are equal, no copy is made and the pair is
                                ' only recorded.
                                FTFileSyncFiles.CopyFile(.FileInfo1, .FileInfo2.DirectoryName)
                            ElseIf .FileInfo1.LastWriteTime < .FileInfo2.LastWriteTime Then
                                FTFileSyncFiles.CopyFile(.FileInfo2, .FileInfo1.DirectoryName)
                                ' FileInfo caches its data, so without this refresh the row would
                                ' store FileInfo1's old time instead of the time of the file just
                                ' copied over it.
                                .FileInfo1.Refresh()
                            End If
250:                        If SQLParam1 IsNot Nothing Then
260:                            SQLParam1.Value = ModifiedItem.FileInfo1.Name
                            Else
                                Throw New Exception("SQLParam1 Is Nothing")
                            End If
272:                        If SQLParam3 IsNot Nothing Then
274:                            SQLParam3.Value = ModifiedItem.FileInfo1.LastWriteTime.ToFileTimeUtc
                            Else
                                Throw New Exception("SQLParam3 Is Nothing")
                            End If
290:                        If SQLParam4 IsNot Nothing Then
300:                            SQLParam4.Value = ModifiedItem.FileInfo1.LastWriteTime.ToFileTimeUtc
                            Else
                                Throw New Exception("SQLParam4 Is Nothing")
                            End If
                            If SQLParam5 IsNot Nothing Then
                                SQLParam5.Value = ModifiedItem.FolderID
                            Else
                                Throw New Exception("SQLParam4 Is Nothing")
                            End If

350:                        If SQLCommand IsNot Nothing Then
360:                            SQLCommand.ExecuteNonQuery()
                            Else
                                Throw New Exception("SQLCommand Is Nothing")
                            End If
                        End With
                    End If
                Catch ex As Exception
                    ' A failed pair is logged and skipped, and the loop moves on to the next pair.
                    FTLog.Error(ex.Message)
                End Try
                ' Sleep(0) gives up the rest of the time slice so that other waiting threads can
                ' run during long loops.
                Threading.Thread.Sleep(0)
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally

            ' Finally also runs after an error, so every pair written before that error is
            ' committed. A failure to commit or close is swallowed.
            If SQLTransaction IsNot Nothing Then
                Try
                    SQLTransaction.Commit()
                    SQLTransaction.Dispose()
                Catch
                End Try
            End If
            Try
                If SQLConnection.State = ConnectionState.Open Then
                    SQLConnection.Close()
                End If
            Catch
            End Try


            SQLParam1 = Nothing
            SQLParam3 = Nothing
            SQLParam4 = Nothing


            SQLCommand = Nothing
            SQLTransaction = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Each FTDeletedFile first drops the matching entry from the other side's modified list. Only
    ''' when deleteFiles is True is the file removed and its tblFiles row deleted. With deleteFiles
    ''' False, both the file and its row stay.
    ''' </summary>
    Private Sub ProcessDeletes(ByRef FilesCollection As Collection, _
                               ByVal collectionFrom As CollectionFromTypes, _
                               ByVal deleteFiles As Boolean, _
                               ByVal deletePermanently As Boolean)
        Dim SQLCommand As New SQLiteCommand()
        Dim SQLTransaction As SQLiteTransaction = Nothing
        Try
100:        If SQLConnection IsNot Nothing Then
                If SQLConnection.State <> ConnectionState.Open Then
                    SQLConnection.Open()
                End If
110:            SQLTransaction = SQLConnection.BeginTransaction()
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If


            For Each item As FTDeletedFile In FilesCollection
                Try
280:                If collectionFrom = CollectionFromTypes.FromPC Then
290:                    If FTFileCollections.ModifiedFilesRight IsNot Nothing Then
                            Try

                                ' The modified lists are keyed by the full path, so folder plus
                                ' file name has to be built to find the entry. Errors in this
                                ' lookup are silently ignored.
                                Dim path As String = IO.Path.Combine(item.FolderPath, item.FileName)


300:                            If FTFileCollections.ModifiedFilesRight.Contains(path) Then
                                    FTFileCollections.ModifiedFilesRight.Remove(path)
                                End If
                            Catch ex As Exception
                            End Try
                        Else
                            Throw New Exception("ModifiedItemsRightCollection Is Nothing")
                        End If
                    Else
310:                    If FTFileCollections.ModifiedFilesLeft IsNot Nothing Then
320:                        Try

                                Dim path As String = IO.Path.Combine(item.FolderPath, item.FileName)


330:                            If FTFileCollections.ModifiedFilesLeft.Contains(path) Then
                                    FTFileCollections.ModifiedFilesLeft.Remove(path)
                                End If
                            Catch ex As Exception
                            End Try
                        Else
                            Throw New Exception("ModifiedItemsLeftCollection Is Nothing")
                        End If
                    End If

                    With item
                        ' The cancellation check sits before the file deletion. That way a file is
                        ' never deleted without its row being deleted in the same pass.
                        If deleteFiles Then
                            If CancellationPending Then
                                Exit Sub
                            End If
                            FTFileSyncFiles.DeleteFile(.FileName, .FolderPath, deletePermanently)
380:                        If SQLConnection IsNot Nothing Then
390:                            SQLCommand = SQLConnection.CreateCommand()
                            Else
                                Throw New Exception("SQLConnection Is Nothing")
                            End If
400:                        If SQLCommand IsNot Nothing Then
410:                            With SQLCommand
                                    Try
420:                                    .CommandText = "DELETE FROM tblFiles WHERE " & _
                                                       "FileName = @FileName AND FolderID = @FolderID"
                                        ' The row is matched by file name within the folder ID,
                                        ' the same key that ProcessModifiedItems uses to find it.
                                        .Parameters.AddWithValue("@FileName", item.FileName.ToString)
                                        .Parameters.AddWithValue("@FolderID", item.FolderID)
430:                                    SQLCommand.ExecuteNonQuery()
440:                                    SQLCommand.Dispose()
                                    Catch ex As Exception
                                        ' A failed row delete is only logged, so the file may
                                        ' already be gone while its row remains.
                                        FTLog.Error(ex.Message)
                                    End Try
                                End With
                            Else
                                Throw New Exception("SQLCommand Is Nothing")
                            End If
                        End If
                    End With
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try
                ' An Exit Sub here still runs the Finally block, so the deletes done so far are
                ' committed before the step stops.
                If CancellationPending Then
                    Exit Sub
                End If
                ProgressPlus()
                Threading.Thread.Sleep(0)
            Next

        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            If SQLTransaction IsNot Nothing Then
                Try
                    SQLTransaction.Commit()
                    SQLTransaction.Dispose()
                Catch
                End Try
            End If


            Try

                If SQLConnection.State = ConnectionState.Open Then
                    SQLConnection.Close()
                End If
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Copies each FTFile's source file into its FolderPath and inserts a row holding the name, the
    ''' source's write time, the copy's write time and the folder ID, in the same column order that
    ''' ProcessNewPairs uses.
    ''' </summary>
    Private Sub ProcessNewItems(ByRef FilesCollection As Collection)
        Dim SQLCommand As New SQLiteCommand()
        Dim SQLParam1 As New SQLiteParameter()
        Dim SQLParam3 As New SQLiteParameter()
        Dim SQLParam4 As New SQLiteParameter()
        Dim SQLParam5 As New SQLiteParameter()
        Dim SQLTransaction As SQLiteTransaction = Nothing

        Try
100:        If SQLConnection IsNot Nothing Then
                If SQLConnection.State <> ConnectionState.Open Then
                    SQLConnection.Open()
                End If
120:            With SQLConnection
130:                SQLTransaction = .BeginTransaction()

140:                SQLCommand = .CreateCommand()
                End With
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

150:        If SQLCommand IsNot Nothing Then
160:            With SQLCommand
170:                .CommandText = "INSERT INTO tblFiles VALUES (NULL, ?, ?, ?, ?)"
180:                .Parameters.Add(SQLParam1)

200:                .Parameters.Add(SQLParam3)
210:                .Parameters.Add(SQLParam4)
                    .Parameters.Add(SQLParam5)
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            For Each item As FTFile In FilesCollection
                Try
240:                If item IsNot Nothing Then
250:                    With item
                            If CancellationPending Then
                                Exit Sub
                            End If
                            Dim newFile As FileInfo = FTFileSyncFiles.CopyFile(.FileInfo, .FolderPath)
                            ' When no copy was made, Continue For skips both the row and
                            ' ProgressPlus, so skipped files do not advance progress.
                            If newFile Is Nothing Then
                                Continue For
                            End If

350:                        If SQLParam1 IsNot Nothing Then
360:                            SQLParam1.Value = .FileInfo.Name
                            Else
                                Throw New Exception("SQLParam1 Is Nothing")
                            End If

                            If SQLParam3 IsNot Nothing Then
                                ' The two times come from different files: the source here and the
                                ' new copy on the next parameter. A later sync can then compare
                                ' each side with its own recorded time.
                                SQLParam3.Value = .FileInfo.LastWriteTime.ToFileTimeUtc
                            Else
                                Throw New Exception("SQLParam3 Is Nothing")
                            End If

                            If SQLParam4 IsNot Nothing Then
                                SQLParam4.Value = newFile.LastWriteTime.ToFileTimeUtc
                            Else
                                Throw New Exception("SQLParam4 Is Nothing")
                            End If

                            If SQLParam5 IsNot Nothing Then
                                SQLParam5.Value = item.FolderID
                            Else
                                Throw New Exception("SQLParam4 Is Nothing")
                            End If

450:                        If SQLCommand IsNot Nothing Then
                                ' A failed insert is only logged, and the copied file stays on
                                ' disk without a row.
                                Try
460:                                SQLCommand.ExecuteNonQuery()
                                Catch ex As Exception
                                    FTLog.Error(ex.Message)
                                End Try
                            Else
                                Throw New Exception("SQLCommand Is Nothing")
                            End If
                        End With
                    End If

                    If CancellationPending Then
                        Exit Sub
                    End If
                Catch ex As OutOfDiskSpaceException
                    ' Passed up unchanged, so the outer handler and then Apply can rethrow it
                    ' after the Finally block commits the rows written so far.
                    Throw ex
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try
                ProgressPlus()
                Threading.Thread.Sleep(0)
            Next
        Catch ex As OutOfDiskSpaceException
            Throw ex
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ' The commit also runs when a cancellation or an out-of-disk-space error ends the loop
            ' early.
            If SQLTransaction IsNot Nothing Then
                Try
                    SQLTransaction.Commit()
                    SQLTransaction.Dispose()
                Catch
                End Try
            End If


            Try

                If SQLConnection.State = ConnectionState.Open Then
                    SQLConnection.Close()
                End If
            Catch
            End Try


        End Try
    End Sub

    ''' <summary>
    ''' For each changed file, finds its tblFiles row, copies the file to its FolderPath and updates
    ''' both stored times and the name. Chose 0 means a left-side file changed and 1 means a
    ''' right-side file changed.
    ''' </summary>
    Private Sub ProcessModifiedItems(ByRef FilesCollection As Collection, ByVal Chose As Integer)
        Dim SQLCommand As New SQLiteCommand()
        Dim SQLParam1 As New SQLiteParameter()
        Dim SQLParam2 As New SQLiteParameter()
        Dim SQLDataReader As SQLiteDataReader
        Dim SQLTransaction As SQLiteTransaction = Nothing

        Try
100:        If SQLConnection IsNot Nothing Then
                If SQLConnection.State <> ConnectionState.Open Then
                    SQLConnection.Open()
                End If
110:            With SQLConnection
130:                SQLTransaction = .BeginTransaction()
                End With
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If


140:        For Each item As FTFile In FilesCollection
                Try

                    ' The row is found by file name and folder ID. A new command is made for each
                    ' query, because the update below uses another command.
                    SQLCommand = SQLConnection.CreateCommand()

150:                If SQLCommand IsNot Nothing Then
160:                    With SQLCommand
180:                        .CommandText = "SELECT ID FROM tblFiles WHERE FileName = @FileName AND " & _
                                "FolderID = @FolderID"
                            .Parameters.AddWithValue("@FileName", item.FileInfo.Name)
                            .Parameters.AddWithValue("@FolderID", item.FolderID)
200:                        SQLDataReader = .ExecuteReader
210:                        SQLCommand.Dispose()
                        End With
                    Else
                        Throw New Exception("SQLCommand Is Nothing")
                    End If

                    ' Stays -1 when the query returns no row.
                    Dim ItemID As Integer = -1
220:                If SQLDataReader IsNot Nothing Then
230:                    With SQLDataReader
240:                        If SQLDataReader.Read Then
250:                            ItemID = .GetInt64(0)
                            End If
270:                        .Close()
                        End With
                    End If
                    If CancellationPending Then
                        Exit Sub
                    End If

                    Dim newFile As FileInfo = Nothing
                    With item


                        newFile = FTFileSyncFiles.CopyFile(.FileInfo, .FolderPath)

                        ' A failed copy throws here, so the row is not updated. The catch logs the
                        ' error, and progress still advances.
                        If newFile Is Nothing Then
                            Throw New Exception("FileInfo Is Nothing")
                        End If
                    End With


                    SQLCommand = SQLConnection.CreateCommand()

370:                If SQLCommand IsNot Nothing Then
380:                    With SQLCommand
                            ' With Chose 0, LastModificationTime1 takes the source's time and
                            ' LastModificationTime2 takes the copy's time; Chose 1 swaps them.
                            ' Either way, column 1 holds the left side's time and column 2 the
                            ' right side's time.
                            If Chose = 0 Then

                                ' Left = 0 > Copy changes to Right
402:                            .CommandText = "UPDATE tblFiles SET " & _
                                               "LastModificationTime2 = " & _
                                                newFile.LastWriteTime.ToFileTimeUtc & ", " & _
                                                "LastModificationTime1 = " & _
                                                item.FileInfo.LastWriteTime.ToFileTimeUtc & ", FileName = @FileName" & _
                                                " WHERE ID = " & ItemID
                                .Parameters.AddWithValue("@FileName", item.FileInfo.Name)

                            Else

                                ' Left = 1 > Copy changes to Left


404:                            .CommandText = "UPDATE tblFiles SET " & _
                                               "LastModificationTime2 = " & _
                                                item.FileInfo.LastWriteTime.ToFileTimeUtc & ", " & _
                                                "LastModificationTime1 = " & _
                                                newFile.LastWriteTime.ToFileTimeUtc & ", FileName = @FileName" & _
                                                " WHERE ID = " & ItemID
                                ' On the right-to-left path the stored name comes from the new
                                ' copy; on the left-to-right path it comes from the source.
                                .Parameters.AddWithValue("@FileName", newFile.Name)
                            End If

                            Try
420:                            .ExecuteNonQuery()
                            Finally
                                .Dispose()
                            End Try
                        End With
                    Else
                        Throw New Exception("SQLCommand Is Nothing")
                    End If


                    If CancellationPending Then
                        Exit Sub
                    End If

                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try
                ' Runs for every item, even after an error, so the count advances through failed
                ' files as well.
                ProgressPlus()
                Threading.Thread.Sleep(0)
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ' As in the other steps, the updates made so far are committed even after an error or
            ' a cancellation, and the connection is closed afterwards.
            If SQLTransaction IsNot Nothing Then
                Try
                    SQLTransaction.Commit()
                    SQLTransaction.Dispose()
                Catch
                End Try
            End If


            Try

                If SQLConnection.State = ConnectionState.Open Then
                    SQLConnection.Close()
                End If
            Catch
            End Try


        End Try
    End Sub

#End Region

End Class
