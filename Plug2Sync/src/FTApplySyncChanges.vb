' Applies a prepared set of synchronization changes between paired Redemption message stores and
' records each item pairing in the SQLite table tblItems. Apply first counts the pending items of
' each folder pair, then runs new pairs, deletions from each side, new items and modified items in
' that order, checking CancellationPending between steps. Each Process method opens the shared
' FTDbHelper connection, does its work in one transaction that its Finally block commits, and
' closes the connection. A folder pair's ItemsCount counts down as its items are handled, and at
' zero or below FlushHashCodes stores fresh folder hashes, while ProgressPlus reports progress
' through ReportEvent.
Imports Redemption
Imports JaldaRel.Log
Imports JaldaRel.Utils
Imports JaldaRel.Database
Imports System.Data.SQLite
Imports JaldaRel.Helpers

''' <summary>
''' ComVisible(False) keeps this class out of the COM type information even when the rest of the
''' assembly is exposed to COM.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)>
Public Class FTApplySyncChanges
    ''' <summary>
    ''' Carries the progress percentage worked out by ProgressPlus, which stays between 20 and 100
    ''' while CurrentCount does not exceed MainCount. The event is raised only when that percentage
    ''' changes, so a handler sees each value once per run of equal values.
    ''' </summary>
    Public Event ReportEvent(ByVal Value As Long)

    ''' <summary>
    ''' Number of items counted so far by ProgressPlus. Apply resets it to zero, and ProgressPlus
    ''' never lets it go above MainCount.
    ''' </summary>
    Private CurrentCount As Long = 0
    ''' <summary>
    ''' Denominator for the progress percentage, taken as given from the caller of Apply and not
    ''' checked against the real number of pending items.
    ''' </summary>
    Private MainCount As Long = 0
    ''' <summary>
    ''' Number of loop passes between forced garbage collections in the item loops that use a
    ''' GCCounter.
    ''' </summary>
    Private Const GarbageInterval As Integer = 1000

    ''' <summary>
    ''' Maps an item's StoreID to the FTPlug2SyncStore that holds its left and right RDOStore. Apply
    ''' stores the caller's dictionary here, and every Process method looks stores up through it,
    ''' skipping any item whose StoreID is missing.
    ''' </summary>
    Private Plug2SyncStores As Dictionary(Of String, JaldaRel.Synchronization.FTPlug2SyncStore)

    ''' <summary>
    ''' Tells ProcessDeletes on which side an item was deleted. FromPC items are looked up by
    ''' EntryID1 and their partner is removed from the right store, while FromDevice items are
    ''' looked up by EntryID2 and their partner is removed from the left store.
    ''' </summary>
    Private Enum CollectionFromTypes As Integer
        FromPC = 1
        FromDevice = 2
    End Enum

    ''' <summary>
    ''' The step order matters: ConstructFoldersCollection must fill FolderPairs before any Process
    ''' step decrements it, and both ProcessDeletes calls must run before ProcessModifiedItems,
    ''' because they take the partners of deleted items out of the modified collections. A failure
    ''' inside one step is logged and the next step still runs; only a failure outside those inner
    ''' Try blocks is logged and then turned into a new exception for the caller.
    ''' </summary>
    Public Sub Apply(ByVal MainCount As Long, ByRef Plug2SyncStores As Dictionary(Of String, JaldaRel.Synchronization.FTPlug2SyncStore))
        Dim progressMax As Long
        Try
            ' Only the reference to the caller's dictionary is kept, so entries the caller changes
            ' later are seen by the Process methods.
            Me.Plug2SyncStores = Plug2SyncStores
            ' Restarting the counter means each Apply call reports progress from 20 again rather
            ' than continuing from the previous run.
            Me.CurrentCount = 0
            Me.MainCount = MainCount

            ' Pending work is new pairs plus the cached ItemCount. For example, 3 pairs, 2 deletes
            ' and 5 new items give 10, and only a total of zero stops the run here, before any
            ' folder or database work.
            progressMax = NewPairsCollection.Count + Me.ItemCount
            If progressMax <= 0 Then Exit Sub

            If Me.CancellationPending Then Exit Sub
            ' Must run before the Process steps, because each step decrements the counts built
            ' here to decide when a folder's hashes can be flushed.
            ConstructFoldersCollection()
            If Me.CancellationPending Then Exit Sub

            Try
                ' New pairs are recorded before any deletes or copies, so the delete and modify
                ' steps can already find those pairings in tblItems.
                ProcessNewPairs()
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try

            If Me.CancellationPending Then Exit Sub

            Try
                ' Items deleted on the left side are removed from the right store. The last
                ' argument is always False here, so those deletions never move items to a
                ' deleted-items folder.
                ProcessDeletes(DeletesLeftCollection, CollectionFromTypes.FromPC, False)
            Catch ex As Exception
            End Try


            If Me.CancellationPending Then Exit Sub
            Try
                ' Items deleted on the right side are removed from the left store. Whether they
                ' are moved to the deleted-items folder follows the user setting, but
                ' ProcessDeletes drops that choice for Exchange stores.
                ProcessDeletes(DeletesRightCollection, CollectionFromTypes.FromDevice, SettingsFormDeletionOptions.Default.MoveToDeletedItems)
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try

            If Me.CancellationPending Then Exit Sub
            Try
                ' Copies both new-item collections into the opposite store and adds a tblItems row
                ' for each copy.
                ProcessNewItems()
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try

            If Me.CancellationPending Then Exit Sub
            Try
                ' Chose 0 processes left-side modifications with the left and right stores in
                ' their normal roles.
                ProcessModifiedItems(ModifiedItemsLeftCollection, 0)
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try

            If Me.CancellationPending Then Exit Sub
            Try
                ' Chose -1 processes right-side modifications. ProcessModifiedItems swaps the two
                ' stores for this value and keeps the database columns in their usual sides.
                ProcessModifiedItems(ModifiedItemsRightCollection, -1)
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try

            If Me.CancellationPending Then Exit Sub
        Catch ex As Exception
            FTLog.Error(ex.Message)
            ' The original error is logged first, so the caller receives only a generic exception
            ' without the inner exception attached.
            Throw New Exception("Error have been already logged in ClassApplyChanges_ApplyChanges()")
        End Try
    End Sub
    ''' <summary>
    ''' Backing field for FolderPairs, keyed by folder ID. It stays Nothing until the getter first
    ''' creates it or ConstructFoldersCollection replaces it.
    ''' </summary>
    Private _FolderPairs As Dictionary(Of Integer, FTFoldersPair)
    ''' <summary>
    ''' Lazily creates an empty dictionary, so callers never get Nothing. A folder missing from it
    ''' makes the Process methods' lookups throw, and those lookups catch the error and skip the
    ''' countdown.
    ''' </summary>
    Public Property FolderPairs() As Dictionary(Of Integer, FTFoldersPair)
        Get
            If _FolderPairs Is Nothing Then
                _FolderPairs = New Dictionary(Of Integer, FTFoldersPair)
            End If

            Return _FolderPairs
        End Get
        Set(ByVal value As Dictionary(Of Integer, FTFoldersPair))
            _FolderPairs = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds FolderPairs from scratch for each Apply and counts every pending item per folder
    ''' ID, whether or not it is checked. The Process methods decrement only for the items they
    ''' actually handle, so a folder that still holds unchecked items does not reach zero and is not
    ''' flushed.
    ''' </summary>
    Private Sub ConstructFoldersCollection()
        Try
            Me.FolderPairs = New Dictionary(Of Integer, FTFoldersPair)
            ' For left-side deletes the deleted item's own folder becomes the left entry of the
            ' pair, and the value 1 on the next line reverses that for right-side deletes.
            SearchDeletedItemsCount(DeletesLeftCollection, 0)
            SearchDeletedItemsCount(DeletesRightCollection, 1)
            SearchPairItemsCount(NewPairsCollection)
            SearchItemsCount(NewItemsLeftCollection)
            SearchItemsCount(NewItemsRightCollection)
            SearchItemsCount(ModifiedItemsLeftCollection)
            SearchItemsCount(ModifiedItemsRightCollection)
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Counts ClassItem entries per folder. The first item seen for a folder ID supplies the store
    ''' and the left and right folder entry IDs of the new FTFoldersPair, and later items with the
    ''' same ID only add one to ItemsCount. A Nothing collection is treated as empty. A wrong
    ''' element type throws on the cast, and the error is logged, which ends the counting for this
    ''' collection.
    ''' </summary>
    Private Sub SearchItemsCount(ByRef ItemsCollection As Collection)
        Try
            If ItemsCollection Is Nothing Then Exit Sub
            Dim item As Object
            For Each item In ItemsCollection
                Dim tmpItem As ClassItem = DirectCast(item, ClassItem)
                With tmpItem
                    ' The folder ID is converted with CInt to build the Integer dictionary key, so
                    ' any value that CInt cannot convert throws here and is logged.
                    If Not Me.FolderPairs.ContainsKey(CInt(.FolderID)) Then
                        Me.FolderPairs.Add(CInt(.FolderID), New FTFoldersPair(.StoreID, .FolderLeftEntryID, .FolderRightEntryID, CInt(.FolderID)))
                    End If

                    Dim tmpFolderPair As FTFoldersPair = Me.FolderPairs(CInt(.FolderID))
                    tmpFolderPair.ItemsCount = tmpFolderPair.ItemsCount + 1

                End With

                ' Checking for cancellation after each item lets a lost drive stop the counting
                ' part way through. Apply then checks CancellationPending again and exits.
                If (Me.CancellationPending) Then Exit For
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same counting as SearchItemsCount, but for ClassPair entries, using the pair's FolderID
    ''' directly as the key.
    ''' </summary>
    Private Sub SearchPairItemsCount(ByRef ItemsCollection As Collection)
        Try
            If ItemsCollection Is Nothing Then Exit Sub
            Dim item As Object
            For Each item In ItemsCollection
                Dim tmpItem As ClassPair = DirectCast(item, ClassPair)
                With tmpItem
                    If Not Me.FolderPairs.ContainsKey(.FolderID) Then
                        Me.FolderPairs.Add(.FolderID, New FTFoldersPair(.StoreID, .FolderLeftEntryID, .FolderRightEntryID, .FolderID))
                    End If

                    Dim tmpFolderPair As FTFoldersPair = Me.FolderPairs(.FolderID)
                    tmpFolderPair.ItemsCount = tmpFolderPair.ItemsCount + 1

                End With

                If (Me.CancellationPending) Then Exit Sub
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Counts ClassItemDelete entries per folder. A delete item knows its own folder
    ''' (FolderEntryID) and the matching folder on the other side (PairFolderEntryID), so Chose
    ''' decides which of the two becomes the left entry of the pair.
    ''' </summary>
    Private Sub SearchDeletedItemsCount(ByRef ItemsCollection As Collection, ByVal Chose As Short)
        Try
            If ItemsCollection Is Nothing Then Exit Sub
            Dim item As Object
            For Each item In ItemsCollection
                Dim tmpItem As ClassItemDelete = DirectCast(item, ClassItemDelete)
                With tmpItem
                    If Not Me.FolderPairs.ContainsKey(CInt(.FolderID)) Then
                        ' With Chose 0 (left-side deletes), the item's own folder is on the left.
                        ' Any other value puts it on the right, so FTFoldersPair always receives
                        ' the left folder first.
                        If Chose = 0 Then
                            Me.FolderPairs.Add(CInt(.FolderID), New FTFoldersPair(.StoreID, .FolderEntryID, .PairFolderEntryID, CInt(.FolderID)))
                        Else
                            Me.FolderPairs.Add(CInt(.FolderID), New FTFoldersPair(.StoreID, .PairFolderEntryID, .FolderEntryID, CInt(.FolderID)))
                        End If
                    End If

                    Dim tmpFolderPair As FTFoldersPair = Me.FolderPairs(CInt(.FolderID))
                    tmpFolderPair.ItemsCount = tmpFolderPair.ItemsCount + 1
                End With

                If (Me.CancellationPending) Then Exit Sub
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Records new pairs without the rest of Apply. It relies on Plug2SyncStores and FolderPairs
    ''' left by an earlier Apply: if Plug2SyncStores is Nothing, the store lookup throws for every
    ''' pair, and the Catch there skips each one.
    ''' </summary>
    Public Sub ApplyNewPairsOnly()
        Try
            ProcessNewPairs()
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in ClassApplyChanges_ApplyNewPairsOnly()")
        End Try
    End Sub

    Private _CancellationPending As Boolean
    ''' <summary>
    ''' Once set to True it stays True until something assigns False, because the getter probes the
    ''' drive only while the flag is still False. Every read while the flag is False costs one
    ''' ModuleMains.IsDriveExists call, and the item loops read it several times per item.
    ''' </summary>
    Public Property CancellationPending() As Boolean
        Get
            'Проверяем наличие токена, при его отсутствии принудительно начинаем останавливать процесс синхронизации.
            If Not _CancellationPending Then
                ' When the drive is gone, reading the property is enough to trip cancellation, so
                ' all the loops that poll this property stop without any caller having to set it.
                If Not ModuleMains.IsDriveExists() Then
                    _CancellationPending = True
                End If
            End If

            Return _CancellationPending
        End Get
        Set(ByVal value As Boolean)
            _CancellationPending = value
        End Set
    End Property

    Private _ItemCount As Long = -1
    ''' <summary>
    ''' Total of the six delete, modify and new-item collections in ModuleMains, excluding new
    ''' pairs. It is cached in the field above, with -1 as the not-yet-computed marker, so it is
    ''' summed once per instance and later Apply calls on the same object reuse the first total.
    ''' </summary>
    Public ReadOnly Property ItemCount() As Long
        Get
            ' Any of the six collections being Nothing makes this line throw. In Apply that error
            ' reaches the outer Catch and aborts the run.
            If _ItemCount < 0 Then _ItemCount = ModuleMains.DeletesLeftCollection.Count + ModuleMains.DeletesRightCollection.Count + ModuleMains.ModifiedItemsLeftCollection.Count + ModuleMains.ModifiedItemsRightCollection.Count + ModuleMains.NewItemsLeftCollection.Count + ModuleMains.NewItemsRightCollection.Count
            Return _ItemCount
        End Get
    End Property

    Private PreviousProgress As Long = 0
    ''' <summary>
    ''' Advances progress by one item and maps it into the range 20 to 100, so the first 20 percent
    ''' is left to whatever work is reported before this class starts.
    ''' </summary>
    Private Sub ProgressPlus()
        Dim Value As Long
        Try
            ' The cap keeps the percentage from going above 100 when more items are processed than
            ' the MainCount the caller supplied.
            If Me.CurrentCount < Me.MainCount Then Me.CurrentCount = Me.CurrentCount + 1
            ' The / operator divides as Double, and Math.Round rounds halves to even. For example,
            ' 3 of 8 gives 0.375 * 80 = 30, and 30 + 20 = 50. With 1 of 160, 0.5 rounds to 0 and
            ' the value stays at 20.
            Value = ((Math.Round(Me.CurrentCount / Me.MainCount * 80) + 20))

            'Генерируем ивент только в том случае, если Value отличается от предыдущего
            If Me.PreviousProgress <> Value Then
                Me.PreviousProgress = Value
                RaiseEvent ReportEvent(Value)
            End If

            ' Sleep(0) gives up the rest of the current time slice, so other threads ready to run
            ' (such as one handling the progress event) can run between items.
            System.Threading.Thread.Sleep(0)

        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Forces a full collection and waits for finalizers, so the runtime wrappers of COM objects
    ''' dropped by earlier iterations are finalized during the loop instead of piling up. The global
    ''' NoGC flag turns this off.
    ''' </summary>
    Private Sub CleanMemory()
        Try
            If (NoGC = False) Then
                GC.Collect()
                GC.WaitForPendingFinalizers()
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one tblItems row for each pair in NewPairsCollection, using only data already held in
    ''' the ClassPair and never touching the messages themselves. The whole loop runs in one
    ''' transaction. A Nothing entry or a failing statement ends the loop through the outer Catch,
    ''' and the Finally still commits the rows written before it.
    ''' </summary>
    Public Sub ProcessNewPairs()
        Dim tmpFolderPair As FTFoldersPair
        Dim tmpItem As ClassPair
        Dim SQLparam1 As New SQLiteParameter
        Dim SQLparam2 As New SQLiteParameter
        Dim SQLparam3 As New SQLiteParameter
        Dim SQLparam4 As New SQLiteParameter
        Dim SQLparam5 As New SQLiteParameter
        Dim SQLparam6 As New SQLiteParameter
        Dim SQLparam7 As New SQLiteParameter
        Dim SQLparam8 As New SQLiteParameter
        Dim SQLparam9 As New SQLiteParameter
        Dim SQLparam10 As New SQLiteParameter
        Dim SQLTrans As SQLiteTransaction = Nothing
        Dim SQLcom As New SQLiteCommand
        Try
            ' The connection is shared through FTDbHelper and closed again in the Finally, so each
            ' Process method reopens it and closes it for the next.
            If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then FTDbHelper.SQLConnection.Open()

            If Not FTDbHelper.SQLConnection Is Nothing Then
                With FTDbHelper.SQLConnection
                    ' All statements of this run go into this transaction. Committing once at the
                    ' end avoids a separate disk commit for every row.
                    SQLTrans = .BeginTransaction
                    SQLcom = .CreateCommand
                End With
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If Not SQLcom Is Nothing Then
                With SQLcom
                    ' REPLACE INTO is SQLite's INSERT OR REPLACE: a row that would break a
                    ' uniqueness constraint is removed and the new one takes its place. The first
                    ' column, given as NULL, lets SQLite assign the ID. The NULLs in slots five
                    ' and ten are filled by no parameter.
                    .CommandText = "REPLACE INTO tblItems VALUES (NULL, ?, ?, ?, ?, NULL, ?, ?, ?, ?, NULL, ?, ?) "
                    ' Unnamed ? markers are bound in the order the parameters are added, not by
                    ' their variable numbers. The slots therefore get 1, 2, 8, 3 (left entry ID,
                    ' subject, company name, modified time), then 4, 5, 9, 6 (the same four for
                    ' the right side), then 7 (folder ID) and 10 (unread). ProcessNewItems must
                    ' add them in the same order.
                    .Parameters.Add(SQLparam1)
                    .Parameters.Add(SQLparam2)
                    .Parameters.Add(SQLparam8)
                    .Parameters.Add(SQLparam3)
                    .Parameters.Add(SQLparam4)
                    .Parameters.Add(SQLparam5)
                    .Parameters.Add(SQLparam9)
                    .Parameters.Add(SQLparam6)
                    .Parameters.Add(SQLparam7)
                    .Parameters.Add(SQLparam10)
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If
            Dim tmpStoreID As String = ""
            Dim tmpPlug2SyncStore As JaldaRel.Synchronization.FTPlug2SyncStore = Nothing
            ' The same command object and parameters are reused for every pair; only the parameter
            ' values change before each ExecuteNonQuery.
            For Each tmpItem In NewPairsCollection
                tmpFolderPair = Nothing
                If Not tmpItem Is Nothing Then
                    With tmpItem
                        Try ' Игнорируем эксепшон, связанный с тем, что папка может уже отсутствовать
                            ' Here the count goes down before the store check, so a pair skipped
                            ' for an unknown store still counts as handled for its folder. A
                            ' missing folder ID makes the dictionary indexer throw, which is
                            ' ignored, and the pair is then stored without any hash flush.
                            tmpFolderPair = Me.FolderPairs(.FolderID)
                            tmpFolderPair.ItemsCount -= 1

                        Catch : End Try
                        ' The store entry is looked up whenever the pair's StoreID differs from
                        ' tmpStoreID. A pair whose store is not in Plug2SyncStores gets no row and
                        ' moves to the next pair.
                        If tmpStoreID <> .StoreID Then
                            Try
                                If Me.Plug2SyncStores.ContainsKey(.StoreID) = True Then
                                    tmpPlug2SyncStore = Me.Plug2SyncStores(.StoreID)
                                Else
                                    Continue For
                                End If
                            Catch
                                Continue For
                            End Try
                        End If

                        If Not SQLparam1 Is Nothing Then
                            SQLparam1.Value = .LeftEntryID
                        Else
                            Throw New Exception("SQLParam1 Is Nothing")
                        End If

                        If Not SQLparam2 Is Nothing Then
                            SQLparam2.Value = .LeftSubject
                        Else
                            Throw New Exception("SQLParam2 Is Nothing")
                        End If

                        If Not SQLparam8 Is Nothing Then
                            SQLparam8.Value = .LeftCompanyName
                        Else
                            Throw New Exception("SQLParam8 Is Nothing")
                        End If

                        If Not SQLparam3 Is Nothing Then
                            ' Times are stored as Windows FILETIME values, the count of
                            ' 100-nanosecond intervals since 1601 UTC, which fit in an SQLite
                            ' integer column.
                            SQLparam3.Value = .LeftLastModified.ToFileTimeUtc
                        Else
                            Throw New Exception("SQLParam3 Is Nothing")
                        End If

                        If Not SQLparam4 Is Nothing Then
                            SQLparam4.Value = .RightEntryID
                        Else
                            Throw New Exception("SQLParam4 Is Nothing")
                        End If

                        If Not SQLparam5 Is Nothing Then
                            SQLparam5.Value = .RightSubject
                        Else
                            Throw New Exception("SQLParam5 Is Nothing")
                        End If

                        If Not SQLparam9 Is Nothing Then
                            SQLparam9.Value = .RightCompanyName
                        Else
                            Throw New Exception("SQLParam9 Is Nothing")
                        End If

                        If Not SQLparam6 Is Nothing Then
                            SQLparam6.Value = .RightLastModified.ToFileTimeUtc
                        Else
                            Throw New Exception("SQLParam4 Is Nothing")
                        End If

                        If Not SQLparam7 Is Nothing Then
                            SQLparam7.Value = .FolderID
                        Else
                            Throw New Exception("SQLParam7 Is Nothing")
                        End If

                        If Not SQLparam10 Is Nothing Then
                            SQLparam10.Value = .UnRead
                        Else
                            Throw New Exception("SQLParam10 Is Nothing")
                        End If

                        If Not SQLcom Is Nothing Then
                            ' One row per pair, written through the shared command inside the open
                            ' transaction.
                            SQLcom.ExecuteNonQuery()
                        Else
                            Throw New Exception("SQLCommand Is Nothing")
                        End If
                    End With
                Else
                    ' This throw is caught only by the outer Catch, so a Nothing entry stops all
                    ' remaining pairs, not just this one.
                    Throw New Exception("tmpItem Is Nothing")
                End If

                ' When this pair was the last one pending for its folder, the folder's hashes are
                ' recomputed with the FilterHash of this pair, using the stores found for the
                ' current or an earlier pair.
                If Not tmpFolderPair Is Nothing Then
                    If tmpFolderPair.ItemsCount <= 0 Then
                        If Not tmpPlug2SyncStore Is Nothing Then
                            FlushHashCodes(tmpFolderPair, tmpPlug2SyncStore.LeftStore, tmpPlug2SyncStore.RightStore, tmpItem.FilterHash)
                        End If
                    End If
                End If

                System.Threading.Thread.Sleep(0)
                tmpItem = Nothing

                ' Cancellation is checked after the row is written, so a stopped run keeps
                ' complete rows only and the Finally commits them.
                If Me.CancellationPending Then Exit For
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ' Commit runs in the Finally, so rows written before an exception or a cancellation
            ' are kept. Commit and Dispose failures are ignored.
            If Not SQLTrans Is Nothing Then
                Try
                    SQLTrans.Commit()
                    SQLTrans.Dispose()
                Catch : End Try
            End If

            Try
                ' Closing here matches the open at the start. The next Process method reopens the
                ' connection itself.
                If FTDbHelper.SQLConnection.State = ConnectionState.Open Then FTDbHelper.SQLConnection.Close()
            Catch : End Try

            tmpItem = Nothing
            SQLparam1 = Nothing
            SQLparam2 = Nothing
            SQLparam3 = Nothing
            SQLparam4 = Nothing
            SQLparam5 = Nothing
            SQLparam6 = Nothing
            SQLparam7 = Nothing
            SQLparam8 = Nothing
            SQLparam9 = Nothing
            SQLcom = Nothing
            SQLTrans = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Copies each checked new item to the opposite store and records the pairing. Items from
    ''' NewItemsLeftCollection are read from the right store and created in their left folder, and
    ''' items from NewItemsRightCollection go the other way. Each item has its own Try, so one
    ''' failure is logged and the loop goes on, while cancellation jumps past both loops to the
    ''' label before the outer Catch.
    ''' </summary>
    Private Sub ProcessNewItems()
        Dim GCCounter As Long
        Dim tmpRdoFolder As RDOFolder = Nothing
        Dim tmpRdoItemNew As Object = Nothing
        Dim tmpRdoItem As Object = Nothing
        Dim tmpItemID As String
        ' One MAPIUtils instance serves the whole method to convert local modification times to
        ' GMT. It is released in the Finally.
        Dim tmpMAPIUtils As MAPIUtils = New MAPIUtilsClass
        Dim SQLcom As New SQLiteCommand
        Dim SQLparam1 As New SQLiteParameter
        Dim SQLparam2 As New SQLiteParameter
        Dim SQLparam3 As New SQLiteParameter
        Dim SQLparam4 As New SQLiteParameter
        Dim SQLparam5 As New SQLiteParameter
        Dim SQLparam6 As New SQLiteParameter
        Dim SQLparam7 As New SQLiteParameter
        Dim SQLparam8 As New SQLiteParameter
        Dim SQLparam9 As New SQLiteParameter
        Dim SQLparam10 As New SQLiteParameter
        Dim SQLTrans As SQLiteTransaction = Nothing
        Dim tmpRDOFolderNew As RDOFolder = Nothing

        tmpItemID = ""
        tmpRDOFolderNew = Nothing
        Try
            If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then FTDbHelper.SQLConnection.Open()

            If Not FTDbHelper.SQLConnection Is Nothing Then
                With FTDbHelper.SQLConnection
                    SQLTrans = .BeginTransaction
                    SQLcom = .CreateCommand
                End With
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If Not SQLcom Is Nothing Then
                With SQLcom
                    ' Plain INSERT, unlike the REPLACE in ProcessNewPairs, so a row that breaks a
                    ' constraint is rejected. The Try around ExecuteNonQuery then ignores that
                    ' failure, after the copied message has already been saved.
                    .CommandText = "INSERT INTO tblItems VALUES (NULL, ?, ?, ?, ?, NULL, ?, ?, ?, ?, NULL, ?, ?)"
                    .Parameters.Add(SQLparam1)
                    .Parameters.Add(SQLparam2)
                    .Parameters.Add(SQLparam8)
                    .Parameters.Add(SQLparam3)
                    .Parameters.Add(SQLparam4)
                    .Parameters.Add(SQLparam5)
                    .Parameters.Add(SQLparam9)
                    .Parameters.Add(SQLparam6)
                    .Parameters.Add(SQLparam7)
                    .Parameters.Add(SQLparam10)
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            Dim tmpPlug2SyncStore As JaldaRel.Synchronization.FTPlug2SyncStore
            Dim tmpRDOStoreLeft As RDOStore = Nothing
            Dim tmpRDOStoreRight As RDOStore = Nothing
            Dim tmpFolderPair As FTFoldersPair

            GCCounter = 0
            tmpPlug2SyncStore = Nothing
            Dim tmpStoreID As String = ""
            ' Left loop: the source message lives in the right store under the item's EntryID, and
            ' the copy is created in the left folder. The new copy's entry ID therefore fills the
            ' first entry ID slot, and the source ID fills the second.
            For Each tmpItem As ClassItem In NewItemsLeftCollection
                tmpFolderPair = Nothing
                Try
                    If Not tmpItem Is Nothing Then
                        With tmpItem
                            ' The store pair is fetched again only when the StoreID changes. After
                            ' a fetch, tmpStoreID is set to the left store's EntryID, and the next
                            ' comparison is made against that value.
                            If tmpStoreID <> .StoreID Then
                                Try
                                    If Me.Plug2SyncStores.ContainsKey(.StoreID) = True Then
                                        tmpPlug2SyncStore = Me.Plug2SyncStores(.StoreID)
                                    Else
                                        Continue For
                                    End If
                                Catch
                                    Continue For
                                End Try

                                tmpRDOStoreLeft = tmpPlug2SyncStore.LeftStore
                                tmpRDOStoreRight = tmpPlug2SyncStore.RightStore
                                ' An item with an unknown StoreID is skipped before the checked
                                ' test, so it is neither copied nor counted down for its folder.
                                tmpStoreID = tmpRDOStoreLeft.EntryID
                            End If

                            ' Unchecked items are passed over without decrementing their folder
                            ' count, but they still reach ProgressPlus below.
                            If .Checked Then
                                Try
                                    ' A missing folder ID is ignored, and the item is then copied
                                    ' without any hash flush for its folder.
                                    tmpFolderPair = Me.FolderPairs(.FolderID)
                                    tmpFolderPair.ItemsCount -= 1
                                Catch : End Try

                                ' Destination folder in the left store, opened from the pair's
                                ' left folder entry ID.
                                tmpRdoFolder = tmpRDOStoreLeft.GetFolderFromID(.FolderLeftEntryID)
                                tmpItemID = tmpRdoFolder.EntryID
                                If CancellationPending Then GoTo CancellationPendingPoint

                                ' Source message in the right store, opened by the item's own
                                ' entry ID. The cancellation checks around these two calls let a
                                ' lost drive stop the run before anything is written.
                                tmpRdoItem = tmpRDOStoreRight.GetMessageFromID(.EntryID)
                                If CancellationPending Then GoTo CancellationPendingPoint

                                System.Threading.Thread.Sleep(0)

                                ' A failure to find either the folder or the source message throws
                                ' into the per-item Catch. The item is logged and skipped, and its
                                ' folder count has already been lowered.
                                If tmpRdoFolder Is Nothing Or tmpRdoItem Is Nothing Then Throw New Exception("(TmpRdoFolder Is Nothing) Or (tmpRdoItem Is Nothing) 1")

                                ' The item is created with a fixed class and then given the
                                ' source's MessageClass, so a contact or task is copied into an
                                ' item of its own kind.
                                tmpRdoItemNew = tmpRdoFolder.Items.Add("IPM.Note")

                                If Not tmpRdoItemNew Is Nothing Then
                                    tmpRdoItemNew.MessageClass = tmpRdoItem.MessageClass

                                    ' CopyTo copies the source's properties onto the new item. The
                                    ' steps after it set some properties again explicitly, and all
                                    ' of them have to happen before the save.
                                    tmpRdoItem.copyto(tmpRdoItemNew)
                                    tmpRdoItemNew.Fields(&HE1F000B) = False

                                    'Устанавливаем дату отправки если есть
                                    tmpRdoItemNew.sent = tmpRdoItem.sent
                                    If tmpRdoItem.sent = True Then tmpRdoItemNew.senton = tmpRdoItem.senton

                                    tmpRdoItemNew.unread = tmpRdoItem.unread
                                    ' Each item written into the left store is registered with
                                    ' AddLockedItem before it is saved. The right-side copy
                                    ' further down is saved without this call.
                                    FTOutlookProviderHelper.AddLockedItem(tmpRdoItemNew.EntryID)
                                    tmpRdoItemNew.save()
                                Else
                                    Throw New Exception("tmpNewRdoItem Is Nothing 1")
                                End If

                                If Not SQLparam1 Is Nothing Then
                                    ' The new item's entry ID is read after the save and goes into
                                    ' the first entry ID slot.
                                    SQLparam1.Value = tmpRdoItemNew.entryid
                                Else
                                    Throw New Exception("SQLParam1 Is Nothing")
                                End If

                                If Not SQLparam2 Is Nothing Then
                                    If Not tmpRdoItemNew Is Nothing Then
                                        If tmpRdoItemNew.subject Is Nothing Then
                                            SQLparam2.Value = ""
                                        Else
                                            SQLparam2.Value = tmpRdoItemNew.subject
                                        End If
                                    End If
                                Else
                                    Throw New Exception("SQLParam2 Is Nothing")
                                End If

                                If Not SQLparam8 Is Nothing Then
                                    If Not tmpRdoItemNew Is Nothing Then
                                        ' A company name is stored only for IPM.Contact items,
                                        ' read from the property with tag &H3A16001F. Every other
                                        ' class, and any contact without a value there, stores an
                                        ' empty string.
                                        If tmpRdoItemNew.MessageClass <> "IPM.Contact" Then
                                            SQLparam8.Value = ""
                                        ElseIf tmpRdoItemNew.Fields(CType(&H3A16001F, MAPITags)) Is Nothing Then
                                            SQLparam8.Value = ""
                                        Else
                                            SQLparam8.Value = tmpRdoItemNew.Fields(CType(&H3A16001F, MAPITags))
                                        End If
                                    End If
                                Else
                                    Throw New Exception("SQLParam8 Is Nothing")
                                End If

                                If Not SQLparam3 Is Nothing Then
                                    ' The copy's LastModificationTime is converted with
                                    ' HrLocalToGMT before it becomes a FILETIME. The source side
                                    ' on the following lines uses the time already held in
                                    ' tmpItem.
                                    SQLparam3.Value = tmpMAPIUtils.HrLocalToGMT(tmpRdoItemNew.LastModificationTime).ToFileTimeUtc
                                Else
                                    Throw New Exception("SQLParam3 Is Nothing")
                                End If

                                If Not SQLparam4 Is Nothing Then
                                    ' The source message's ID goes into the second entry ID slot,
                                    ' which pairs the right-store original with the left-store
                                    ' copy.
                                    SQLparam4.Value = tmpItem.EntryID
                                Else
                                    Throw New Exception("SQLParam4 Is Nothing")
                                End If

                                If Not SQLparam5 Is Nothing Then
                                    SQLparam5.Value = tmpItem.RightSubject
                                Else
                                    Throw New Exception("SQLParam5 Is Nothing")
                                End If

                                If Not SQLparam9 Is Nothing Then
                                    SQLparam9.Value = tmpItem.RightCompanyName
                                Else
                                    Throw New Exception("SQLParam9 Is Nothing")
                                End If

                                If Not SQLparam6 Is Nothing Then
                                    SQLparam6.Value = tmpItem.LastModified.ToFileTimeUtc
                                Else
                                    Throw New Exception("SQLParam6 Is Nothing")
                                End If

                                If Not SQLparam7 Is Nothing Then
                                    SQLparam7.Value = tmpItem.FolderID
                                Else
                                    Throw New Exception("SQLParam7 Is Nothing")
                                End If

                                If Not SQLparam10 Is Nothing Then
                                    ' The unread flag is taken from the source message, which the
                                    ' copy was just given, so both sides agree.
                                    SQLparam10.Value = tmpRdoItem.unread
                                Else
                                    Throw New Exception("SQLParam10 Is Nothing")
                                End If

                                If Not SQLcom Is Nothing Then
                                    Try
                                        SQLcom.ExecuteNonQuery()
                                    Catch
                                    End Try
                                Else
                                    Throw New Exception("SQLCommand Is Nothing")
                                End If
                            End If
                        End With
                    Else
                        Throw New Exception("tmpItem Is Nothing")
                    End If
                    tmpRDOFolderNew = Nothing
                    tmpRdoItem = Nothing
                    tmpRdoItemNew = Nothing
                    ' The jump leaves both loops for the label after the right loop. A
                    ' cancellation during the left collection therefore skips the right collection
                    ' as well, and the Finally commits what has been done.
                    If CancellationPending Then GoTo CancellationPendingPoint

                    Me.ProgressPlus()
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try

                ' Runs outside the per-item Try, so a folder whose last item failed is still
                ' flushed, as long as the count was lowered before the failure.
                If Not tmpFolderPair Is Nothing Then
                    If tmpFolderPair.ItemsCount <= 0 Then
                        If Not tmpPlug2SyncStore Is Nothing Then
                            FlushHashCodes(tmpFolderPair, tmpPlug2SyncStore.LeftStore, tmpPlug2SyncStore.RightStore, tmpItem.FilterHash)
                        End If
                    End If
                End If

                System.Threading.Thread.Sleep(0)

                ' Every GarbageInterval items (1000), a forced collection releases the COM
                ' wrappers dropped by the items handled so far.
                If GCCounter >= GarbageInterval Then
                    GCCounter = 0
                    CleanMemory()
                End If

                GCCounter = GCCounter + 1
                tmpItem = Nothing
            Next

            GCCounter = 0
            tmpPlug2SyncStore = Nothing
            tmpStoreID = ""
            ' Right loop, mirroring the left loop: the source message is in the left store and the
            ' copy is created in the right folder. The first entry ID slot takes the source ID,
            ' and the new copy's ID goes into the second.
            For Each tmpItem As ClassItem In NewItemsRightCollection
                tmpFolderPair = Nothing
                Try
                    If Not tmpItem Is Nothing Then
                        With tmpItem
                            If tmpStoreID <> .StoreID Then
                                Try
                                    If Me.Plug2SyncStores.ContainsKey(.StoreID) = True Then
                                        tmpPlug2SyncStore = Me.Plug2SyncStores(.StoreID)
                                    Else
                                        Continue For
                                    End If
                                Catch
                                    Continue For
                                End Try

                                tmpRDOStoreLeft = tmpPlug2SyncStore.LeftStore
                                tmpRDOStoreRight = tmpPlug2SyncStore.RightStore
                                tmpStoreID = tmpRDOStoreLeft.EntryID
                            End If

                            If .Checked Then
                                Try
                                    tmpFolderPair = Me.FolderPairs(.FolderID)
                                    tmpFolderPair.ItemsCount -= 1
                                Catch : End Try
                                ' Destination folder in the right store, opened from the pair's
                                ' right folder entry ID.
                                tmpRdoFolder = tmpRDOStoreRight.GetFolderFromID(.FolderRightEntryID)
                                tmpItemID = tmpRdoFolder.EntryID

                                ' Unlike the left loop, there is no cancellation check between
                                ' opening the folder and reading the message. The check at the end
                                ' of the item still applies.
                                tmpRdoItem = tmpRDOStoreLeft.GetMessageFromID(.EntryID)

                                System.Threading.Thread.Sleep(0)

                                If tmpRdoFolder Is Nothing Or tmpRdoItem Is Nothing Then Throw New Exception("(TmpRdoFolder Is Nothing) Or (tmpRdoItem Is Nothing) 2")

                                tmpRdoItemNew = tmpRdoFolder.Items.Add("IPM.Note")

                                If Not tmpRdoItemNew Is Nothing Then
                                    tmpRdoItemNew.MessageClass = tmpRdoItem.MessageClass

                                    tmpRdoItem.copyto(tmpRdoItemNew)
                                    ' The same property is set to False on every copy after
                                    ' CopyTo, just as in the left loop.
                                    tmpRdoItemNew.Fields(&HE1F000B) = False

                                    'Устанавливаем дату отправки если есть
                                    tmpRdoItemNew.sent = tmpRdoItem.sent
                                    If tmpRdoItem.sent = True Then tmpRdoItemNew.senton = tmpRdoItem.senton

                                    tmpRdoItemNew.unread = tmpRdoItem.unread
                                    ' Saved without AddLockedItem, because this copy goes into the
                                    ' right store.
                                    tmpRdoItemNew.save()
                                Else
                                    Throw New Exception("tmpNewRdoItem Is Nothing 2")
                                End If

                                If Not SQLparam1 Is Nothing Then
                                    ' The left-side values come from the tmpItem data, not from
                                    ' the message read out of the left store.
                                    SQLparam1.Value = tmpItem.EntryID
                                Else
                                    Throw New Exception("SQLParam1 Is Nothing")
                                End If

                                If Not SQLparam2 Is Nothing Then
                                    SQLparam2.Value = tmpItem.LeftSubject
                                Else
                                    Throw New Exception("SQLParam2 Is Nothing")
                                End If

                                If Not SQLparam8 Is Nothing Then
                                    SQLparam8.Value = tmpItem.LeftCompanyName
                                Else
                                    Throw New Exception("SQLParam8 Is Nothing")
                                End If

                                If Not SQLparam3 Is Nothing Then
                                    SQLparam3.Value = tmpItem.LastModified.ToFileTimeUtc
                                Else
                                    Throw New Exception("SQLParam3 Is Nothing")
                                End If

                                If Not SQLparam4 Is Nothing Then
                                    ' The new right-store copy's entry ID fills the second entry
                                    ' ID slot.
                                    SQLparam4.Value = tmpRdoItemNew.entryid
                                Else
                                    Throw New Exception("SQLParam4 Is Nothing")
                                End If

                                If Not SQLparam5 Is Nothing Then
                                    If Not tmpRdoItemNew Is Nothing Then
                                        If tmpRdoItemNew.subject Is Nothing Then
                                            SQLparam5.Value = ""
                                        Else
                                            SQLparam5.Value = tmpRdoItemNew.subject
                                        End If
                                    End If
                                Else
                                    Throw New Exception("SQLParam5 Is Nothing")
                                End If

                                If Not SQLparam9 Is Nothing Then
                                    If Not tmpRdoItemNew Is Nothing Then
                                        If tmpRdoItemNew.MessageClass <> "IPM.Contact" Then
                                            SQLparam9.Value = ""
                                        ElseIf tmpRdoItemNew.Fields(CType(&H3A16001F, MAPITags)) Is Nothing Then
                                            SQLparam9.Value = ""
                                        Else
                                            SQLparam9.Value = tmpRdoItemNew.Fields(CType(&H3A16001F, MAPITags))
                                        End If
                                    End If
                                Else
                                    Throw New Exception("SQLParam5 Is Nothing")
                                End If

                                If Not SQLparam6 Is Nothing Then
                                    If Not tmpMAPIUtils Is Nothing Then
                                        SQLparam6.Value = tmpMAPIUtils.HrLocalToGMT(tmpRdoItemNew.LastModificationTime).ToFileTimeUtc
                                    Else
                                        Throw New Exception("MAPIUtils Is Nothing")
                                    End If
                                Else
                                    Throw New Exception("SQLParam6 Is Nothing")
                                End If

                                If Not SQLparam7 Is Nothing Then
                                    SQLparam7.Value = tmpItem.FolderID
                                Else
                                    Throw New Exception("SQLParam7 Is Nothing")
                                End If

                                If Not SQLparam10 Is Nothing Then
                                    ' As in the left loop, the unread flag comes from the source
                                    ' message.
                                    SQLparam10.Value = tmpRdoItem.unread
                                Else
                                    Throw New Exception("SQLParam10 Is Nothing")
                                End If

                                If Not SQLcom Is Nothing Then
                                    Try
                                        SQLcom.ExecuteNonQuery()
                                    Catch
                                    End Try
                                Else
                                    Throw New Exception("SQLCommand Is Nothing")
                                End If
                            End If
                        End With
                    Else
                        Throw New Exception("tmpItem Is Nothing")
                    End If
                    tmpRDOFolderNew = Nothing
                    tmpRdoItem = Nothing
                    tmpRdoItemNew = Nothing
                    If CancellationPending Then GoTo CancellationPendingPoint

                    Me.ProgressPlus()
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try

                If Not tmpFolderPair Is Nothing Then
                    If tmpFolderPair.ItemsCount <= 0 Then
                        If Not tmpPlug2SyncStore Is Nothing Then
                            FlushHashCodes(tmpFolderPair, tmpPlug2SyncStore.LeftStore, tmpPlug2SyncStore.RightStore, tmpItem.FilterHash)
                        End If
                    End If
                End If

                System.Threading.Thread.Sleep(0)

                If GCCounter >= GarbageInterval Then
                    GCCounter = 0
                    CleanMemory()
                End If

                GCCounter = GCCounter + 1
                tmpItem = Nothing
            Next
' Target of every cancellation GoTo in this method. Control then falls through to the Finally,
' which commits the transaction and releases the COM objects.
CancellationPendingPoint:
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ' Commits in the Finally, so rows inserted before a cancellation or an outer exception
            ' are kept.
            If Not SQLTrans Is Nothing Then
                Try
                    SQLTrans.Commit()
                    SQLTrans.Dispose()
                Catch
                End Try
            End If

            Try
                If FTDbHelper.SQLConnection.State = ConnectionState.Open Then FTDbHelper.SQLConnection.Close()
            Catch
            End Try

            ' Only the objects still referenced at this point are released here. Objects from
            ' earlier iterations are left to the periodic and final collections.
            ReleaseComObject(tmpRdoFolder)
            ReleaseComObject(tmpRdoItem)
            ReleaseComObject(tmpRdoItemNew)
            ReleaseComObject(tmpMAPIUtils)
            ReleaseComObject(tmpRDOFolderNew)

            SQLcom = Nothing
            SQLTrans = Nothing
            SQLparam1 = Nothing
            SQLparam2 = Nothing
            SQLparam3 = Nothing
            SQLparam4 = Nothing
            SQLparam5 = Nothing
            SQLparam6 = Nothing
            SQLparam7 = Nothing
            SQLparam8 = Nothing
            SQLparam9 = Nothing
            tmpRdoFolder = Nothing
            tmpRdoItem = Nothing
            tmpRdoItemNew = Nothing
            tmpMAPIUtils = Nothing
            tmpRDOFolderNew = Nothing

            Try
                ' One last forced collection after the COM references are dropped, again skipped
                ' when NoGC is set.
                If NoGC = False Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Handles items deleted on one side by removing their partner from the other store and the
    ''' pairing row from tblItems. It also drops the partner from the opposite modified collection,
    ''' so ProcessModifiedItems does not later work on an item that has just been deleted. Each item
    ''' has its own Try, and every partner lookup uses the DeletedItemEntryID of the delete item
    ''' together with its FolderID.
    ''' </summary>
    Private Sub ProcessDeletes(ByRef DeletedItems As Collection, ByVal collectionFrom As CollectionFromTypes, ByVal moveToDeletedFolder As Boolean)
        Dim TmpItemID As String = ""
        Dim TmpRdoItemID As String = "-1"
        Dim TmpID As Long = -1
        Dim SQLcom As New SQLiteCommand
        Dim SQLparam1 As New SQLiteParameter
        Dim SQLparam2 As New SQLiteParameter
        Dim SQLreader As SQLiteDataReader
        Dim Item As Object
        Dim SQLTrans As SQLiteTransaction = Nothing
        Dim RdoFolder As RDOFolder = Nothing
        Dim rdoItem As Object = Nothing
        Try
            ' The connection is opened and a transaction is begun for all lookups and deletes of
            ' this run. Each statement here uses its own command created from the connection.
            If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then FTDbHelper.SQLConnection.Open()
            If Not FTDbHelper.SQLConnection Is Nothing Then
                SQLTrans = FTDbHelper.SQLConnection.BeginTransaction
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If
            Dim tmpRDOStore As RDOStore = Nothing
            Dim tmpStoreID As String = ""

            Dim GCCounter As Long = 0
            Dim tmpPlug2SyncStore As JaldaRel.Synchronization.FTPlug2SyncStore = Nothing
            For Each Item In DeletedItems
                Dim tmpCollectionItem As ClassItemDelete = DirectCast(Item, ClassItemDelete)
                Dim tmpFolderPair As FTFoldersPair = Nothing
                Try
                    ' The store pair is fetched only when the StoreID changes. An unknown StoreID
                    ' skips the item entirely, including its folder countdown.
                    If tmpStoreID <> tmpCollectionItem.StoreID Then
                        Try
                            If Me.Plug2SyncStores.ContainsKey(tmpCollectionItem.StoreID) = True Then
                                tmpPlug2SyncStore = Me.Plug2SyncStores(tmpCollectionItem.StoreID)
                            Else
                                Continue For
                            End If
                        Catch
                            Continue For
                        End Try

                        ' Deletions are applied to the side opposite to the one where the item was
                        ' deleted: FromDevice targets the left store and FromPC targets the right
                        ' store.
                        If collectionFrom = CollectionFromTypes.FromDevice Then
                            tmpRDOStore = tmpPlug2SyncStore.LeftStore
                        Else
                            tmpRDOStore = tmpPlug2SyncStore.RightStore
                        End If

                        ' The remembered ID is that of the left store, as returned by
                        ' FTOutlookProvider.GetStoreID, so the next item's StoreID is compared
                        ' against this value.
                        tmpStoreID = FTOutlookProvider.GetStoreID(tmpPlug2SyncStore.LeftStore)
                    End If

                    ' The Exchange check is made for every item against the current target store,
                    ' because it later decides whether the move-to-deleted-items choice is
                    ' honoured.
                    Dim IsExchange As Boolean = FTOutlookProviderHelper.GetIsExchange(tmpRDOStore)

                    With tmpCollectionItem
                        ' Unchecked delete items are left untouched, with no store change, no row
                        ' removal and no countdown, but they still reach ProgressPlus below.
                        If tmpCollectionItem.Checked = True Then
                            Try
                                tmpFolderPair = Me.FolderPairs(.FolderID)

                                tmpFolderPair.ItemsCount -= 1
                            Catch
                            End Try

                            If Not FTDbHelper.SQLConnection Is Nothing Then
                                SQLcom = FTDbHelper.SQLConnection.CreateCommand
                            Else
                                Throw New Exception("SQLConnection Is Nothing")
                            End If

                            If Not SQLcom Is Nothing Then
                                With SQLcom

                                    ' FromPC items are matched on EntryID1 and return the partner
                                    ' in EntryID2, and FromDevice items the other way round. Both
                                    ' queries are limited to the item's folder, so the same entry
                                    ' ID in another folder is not matched.
                                    If collectionFrom = CollectionFromTypes.FromPC Then
                                        .CommandText = "SELECT ID, EntryID2 FROM tblItems WHERE EntryID1 = @EntryID AND FolderID = @FolderID"
                                    Else
                                        .CommandText = "SELECT ID, EntryID1 FROM tblItems WHERE EntryID2 = @EntryID AND FolderID = @FolderID"
                                    End If
                                    .Parameters.AddWithValue("@EntryID", tmpCollectionItem.DeletedItemEntryID)
                                    .Parameters.AddWithValue("@FolderID", tmpCollectionItem.FolderID)

                                    SQLreader = .ExecuteReader

                                    .Dispose()
                                End With
                            Else
                                Throw New Exception("SQLCommand Is Nothing")
                            End If

                            ' Only the first matching row is used. With no match, TmpID stays -1
                            ' and TmpItemID stays empty, which skips the message delete below.
                            If Not SQLreader Is Nothing Then
                                With SQLreader
                                    TmpID = -1
                                    TmpItemID = ""
                                    If .Read Then
                                        TmpID = .GetInt64(0)
                                        TmpItemID = .GetString(1)
                                    End If

                                    .Close()
                                End With
                            End If

                            System.Threading.Thread.Sleep(0)

                            ' The partner's entry ID is the key of the opposite modified
                            ' collection. Removing it there, through RemoveModifiedItem, also
                            ' lowers that item's folder count, because it will never be processed
                            ' as a modification.
                            If collectionFrom = CollectionFromTypes.FromPC Then
                                If Not ModifiedItemsRightCollection Is Nothing Then
                                    Try
                                        If ModifiedItemsRightCollection.Contains(TmpItemID) Then
                                            RemoveModifiedItem(ModifiedItemsRightCollection, TmpItemID)
                                        End If
                                    Catch
                                    End Try
                                Else
                                    Throw New Exception("ModifiedItemsRightCollection Is Nothing")
                                End If
                            Else
                                If Not ModifiedItemsLeftCollection Is Nothing Then
                                    Try
                                        If ModifiedItemsLeftCollection.Contains(TmpItemID) Then
                                            RemoveModifiedItem(ModifiedItemsLeftCollection, TmpItemID)
                                        End If
                                    Catch
                                    End Try
                                Else
                                    Throw New Exception("ModifiedItemsLeftCollection Is Nothing")
                                End If
                            End If
                            If CancellationPending Then Exit For

                            ' The partner is opened from the target store, and a failure to open
                            ' it is ignored, so a partner that is already gone only has its row
                            ' removed.
                            If TmpItemID <> "" Then
                                Try
                                    rdoItem = tmpRDOStore.GetMessageFromID(TmpItemID)
                                Catch
                                End Try

                                If CancellationPending Then Exit For
                                If Not rdoItem Is Nothing Then
                                    Try
                                        Dim OnAction As Long = 0
                                        ' OnAction 1 is used only when moving to the deleted-items
                                        ' folder was asked for and the target store is not
                                        ' Exchange. Every other case passes 0 to Delete.
                                        If moveToDeletedFolder Then OnAction = 1

                                        If collectionFrom = CollectionFromTypes.FromDevice Then
                                            ' Deletions in the left store (FromDevice) register
                                            ' the item with AddLockedItem first, matching the
                                            ' writes into the left store elsewhere in this class.
                                            FTOutlookProviderHelper.AddLockedItem(rdoItem.EntryID)
                                        End If

                                        If IsExchange And OnAction = 1 Then
                                            OnAction = 0
                                        End If

                                        rdoItem.Delete(OnAction)
                                    Catch
                                    End Try
                                    rdoItem = Nothing
                                End If
                            End If

                            If Not FTDbHelper.SQLConnection Is Nothing Then
                                SQLcom = FTDbHelper.SQLConnection.CreateCommand
                            Else
                                Throw New Exception("SQLConnection Is Nothing")
                            End If

                            System.Threading.Thread.Sleep(0)

                            If Not SQLcom Is Nothing Then
                                With SQLcom
                                    Try
                                        ' Removes the pairing row by its ID. When no row was
                                        ' found, the statement uses ID -1, and any failure is
                                        ' ignored.
                                        .CommandText = "DELETE FROM tblItems WHERE ID = " & TmpID
                                        .ExecuteNonQuery()
                                        .Dispose()
                                    Catch
                                    End Try
                                End With
                            Else
                                Throw New Exception("SQLCommand Is Nothing")
                            End If
                        End If
                    End With

                    If CancellationPending Then Exit For

                    Me.ProgressPlus()
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try

                ' The folder is flushed once its pending count reaches zero, using the FilterHash
                ' of this delete item and the stores of the current pair.
                If Not tmpFolderPair Is Nothing Then
                    If tmpFolderPair.ItemsCount <= 0 Then
                        If Not tmpPlug2SyncStore Is Nothing Then
                            FlushHashCodes(tmpFolderPair, tmpPlug2SyncStore.LeftStore, tmpPlug2SyncStore.RightStore, tmpCollectionItem.FilterHash)
                        End If
                    End If
                End If

                System.Threading.Thread.Sleep(0)

                Item = Nothing

                ' CleanMemory runs here only when GCCounter has reached GarbageInterval.
                If GCCounter >= GarbageInterval Then
                    GCCounter = 0
                    CleanMemory()
                End If
            Next

CancellationPendingPoint:
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            If Not SQLTrans Is Nothing Then
                Try
                    SQLTrans.Commit()
                    SQLTrans.Dispose()
                Catch
                End Try
            End If
            Try
                If FTDbHelper.SQLConnection.State = ConnectionState.Open Then FTDbHelper.SQLConnection.Close()
            Catch
            End Try
            ReleaseComObject(RdoFolder)
            ReleaseComObject(rdoItem)

            RdoFolder = Nothing
            rdoItem = Nothing
            SQLreader = Nothing
            SQLcom = Nothing
            SQLparam1 = Nothing
            SQLparam2 = Nothing
            SQLTrans = Nothing
            Item = Nothing

            Try
                If (NoGC = False) Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Copies changed content between the two messages of an existing pairing and refreshes the
    ''' tblItems row. Chose 0 handles ModifiedItemsLeftCollection, and Chose -1 handles
    ''' ModifiedItemsRightCollection with the two stores swapped, so tmpStoreLeft always holds the
    ''' side that item.EntryID belongs to. Which message overwrites which depends on item.Tag plus
    ''' Chose.
    ''' </summary>
    Private Sub ProcessModifiedItems(ByRef ModifiedItems As Collection, ByVal Chose As Integer)
        Dim tmpRDOItem1 As Object = Nothing
        Dim tmpRDOItem2 As Object = Nothing

        Dim MAPIUtils As Redemption.MAPIUtils = New MAPIUtilsClass
        Dim ModifiedCollection As Collection
        Dim GCCounter As Long
        Dim categories As Object()
        Dim strItemID2 As String = ""
        Dim tmpFolder As String = ""
        Dim tmpFolderType As Integer = -1
        Dim tmpID As Long = -1
        Dim SQLcom As New SQLiteCommand
        Dim SQLparam1 As New SQLiteParameter
        Dim SQLparam2 As New SQLiteParameter
        Dim SQLreader As SQLiteDataReader
        Dim SQLTrans As SQLiteTransaction = Nothing
        Dim tmpLastModificationTime As Date
        Dim tmpSensitivity As Long
        Dim tmpStatus As Integer = -1
        Dim strCompanyName1 As String = ""
        Dim strCompanyName2 As String = ""
        Dim strSubject1 As String = ""
        Dim strSubject2 As String = ""
        Dim RdoFolder As RDOFolder = Nothing
        Dim item As ClassItem
        Try
            If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then FTDbHelper.SQLConnection.Open()
            If Not FTDbHelper.SQLConnection Is Nothing Then
                With FTDbHelper.SQLConnection
                    SQLTrans = .BeginTransaction
                End With
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            ' Caches opened RDOFolder objects by folder entry ID for this call, so consecutive
            ' items in one folder do not reopen it.
            ModifiedCollection = New Collection

            Dim tmpStoreLeft As RDOStore = Nothing
            Dim tmpStoreRight As RDOStore = Nothing
            Dim tmpStoreID As String = ""
            GCCounter = 0
            Dim tmpPlug2SyncStore As JaldaRel.Synchronization.FTPlug2SyncStore = Nothing
            For Each item In ModifiedItems
                Dim tmpFolderPair As FTFoldersPair = Nothing
                Try
                    '<---------------- Start folder search
                    With item
                        ' Here the checked test and the countdown come before the store lookup. A
                        ' checked item whose store is unknown is therefore still counted as
                        ' handled.
                        If .Checked = True Then
                            Try
                                tmpFolderPair = Me.FolderPairs(.FolderID)
                                tmpFolderPair.ItemsCount -= 1
                            Catch
                            End Try

                            If tmpStoreID <> .StoreID Then
                                Try
                                    If Me.Plug2SyncStores.ContainsKey(.StoreID) = True Then
                                        tmpPlug2SyncStore = Me.Plug2SyncStores(.StoreID)
                                    Else
                                        Continue For
                                    End If
                                Catch
                                    Continue For
                                End Try

                                ' For Chose -1 the roles are swapped: tmpStoreLeft becomes the
                                ' right store and tmpStoreRight the left store. Item1 is then read
                                ' from the right store and item2 from the left store.
                                If Chose = 0 Then
                                    tmpStoreRight = tmpPlug2SyncStore.RightStore
                                    tmpStoreLeft = tmpPlug2SyncStore.LeftStore
                                Else
                                    tmpStoreRight = tmpPlug2SyncStore.LeftStore
                                    tmpStoreLeft = tmpPlug2SyncStore.RightStore
                                End If

                                tmpStoreID = FTOutlookProvider.GetStoreID(tmpPlug2SyncStore.LeftStore)
                            End If

                            ' The folder is looked up in the cache by the pair's right entry ID
                            ' for Chose 0, or its left entry ID for Chose -1. Both IDs belong to
                            ' the store now held in tmpStoreRight.
                            If (ModifiedCollection.Contains(.FolderRightEntryID) And Chose = 0) Or (ModifiedCollection.Contains(.FolderLeftEntryID) And Chose = -1) Then
                                If Chose = 0 Then
                                    RdoFolder = DirectCast(ModifiedCollection(.FolderRightEntryID), RDOFolder)
                                Else
                                    RdoFolder = DirectCast(ModifiedCollection(.FolderLeftEntryID), RDOFolder)
                                End If
                            Else
                                If Chose = 0 Then
                                    ' For Chose -1, tmpStoreRight is the left store, so the left
                                    ' folder entry ID is opened from the store that owns it.
                                    RdoFolder = tmpStoreRight.GetFolderFromID(.FolderRightEntryID)
                                Else
                                    RdoFolder = tmpStoreRight.GetFolderFromID(.FolderLeftEntryID)
                                End If

                                With RdoFolder
                                    ' New folders are added to the cache under the entry ID the
                                    ' opened folder reports, and its DefaultItemType is kept in
                                    ' tmpFolderType for the task check below.
                                    ModifiedCollection.Add(RdoFolder, .EntryID)
                                    tmpFolder = .EntryID
                                    tmpFolderType = .DefaultItemType
                                End With
                            End If

                            If CancellationPending Then Exit For

                            System.Threading.Thread.Sleep(0)
                            SQLcom = FTDbHelper.SQLConnection.CreateCommand
                            If Not SQLcom Is Nothing Then
                                With SQLcom
                                    ' For Chose 0 the item's entry ID is matched on EntryID1 and
                                    ' the partner comes from EntryID2, and for Chose -1 the other
                                    ' way round. The match is limited to the item's folder.
                                    If Chose = 0 Then
                                        .CommandText = "SELECT ID, EntryID2 FROM tblItems WHERE EntryID1 = @EntryID AND FolderID = @FolderID"
                                    Else
                                        .CommandText = "SELECT ID, EntryID1 FROM tblItems WHERE EntryID2 = @EntryID AND FolderID = @FolderID"
                                    End If
                                    .Parameters.AddWithValue("@EntryID", item.EntryID)
                                    .Parameters.AddWithValue("@FolderID", item.FolderID)

                                    SQLreader = .ExecuteReader

                                    .Dispose()
                                End With
                            Else
                                Throw New Exception("SQLCommand Is Nothing")
                            End If

                            If Not SQLreader Is Nothing Then
                                With SQLreader
                                    tmpID = -1
                                    strItemID2 = ""
                                    If .Read Then
                                        tmpID = .GetInt64(0)
                                        strItemID2 = .GetString(1)
                                    End If

                                    .Close()
                                End With
                            End If

                            'Get RDO items
                            Try
                                ' Item1 is the message named in the collection, opened from
                                ' tmpStoreLeft. A failure leaves the value from the previous item
                                ' cleared to Nothing, so the item is skipped.
                                tmpRDOItem1 = tmpStoreLeft.GetMessageFromID(.EntryID)
                            Catch : End Try
                            If CancellationPending Then Exit For

                            Try
                                ' Item2 is the partner found in tblItems. An empty ID from a
                                ' failed lookup just fails to open and is ignored.
                                tmpRDOItem2 = tmpStoreRight.GetMessageFromID(strItemID2)
                            Catch : End Try

                            If CancellationPending Then Exit For
                            System.Threading.Thread.Sleep(0)
                            '<---------------- End folder search

                            If Not (tmpRDOItem1 Is Nothing Or tmpRDOItem2 Is Nothing) Then
                                'Message class compare
                                If tmpRDOItem1.MessageClass.Equals(tmpRDOItem2.messageclass) Then
                                    ' The sum decides the direction. For Chose 0 a Tag of 2 gives
                                    ' 2, so item2 (right store) is copied onto item1 (left store).
                                    ' For Chose -1 a Tag of 3 gives 2, so item2 (left store) is
                                    ' copied onto item1 (right store). Any other sum copies item1
                                    ' onto item2.
                                    If .Tag + Chose = 2 Then
                                        tmpRDOItem2.copyto(tmpRDOItem1)
                                        tmpRDOItem1.Fields(&HE1F000B) = False
                                        tmpRDOItem1.unread = tmpRDOItem2.unread

                                        ' Only writes that land in the left store call
                                        ' AddLockedItem: item1 is there when Chose is 0, and item2
                                        ' is there when Chose is -1, as on the else branch below.
                                        If Chose = 0 Then FTOutlookProviderHelper.AddLockedItem(tmpRDOItem1.EntryID)
                                        tmpRDOItem1.save()

                                        tmpSensitivity = tmpRDOItem2.Sensitivity
                                        ' Tasks are the only folder type whose Status is read.
                                        If tmpFolderType = rdoItemType.olTaskItem Then
                                            tmpStatus = tmpRDOItem2.Status
                                        End If

                                        tmpLastModificationTime = tmpRDOItem2.LastModificationTime
                                    Else
                                        tmpRDOItem1.copyto(tmpRDOItem2)
                                        tmpRDOItem2.Fields(&HE1F000B) = False
                                        tmpRDOItem2.unread = tmpRDOItem1.unread

                                        If Chose = -1 Then FTOutlookProviderHelper.AddLockedItem(tmpRDOItem2.EntryID)
                                        tmpRDOItem2.save()

                                        tmpSensitivity = tmpRDOItem1.Sensitivity
                                        If tmpFolderType = rdoItemType.olTaskItem Then
                                            tmpStatus = tmpRDOItem1.Status
                                        End If

                                        tmpLastModificationTime = tmpRDOItem1.LastModificationTime
                                    End If
                                Else
                                    ' Messages of different classes are never copied over each
                                    ' other. The throw is logged by the per-item Catch, and the
                                    ' row is not updated.
                                    Throw New Exception("(tmpRdoItemLeft Is Nothing) Or (tmpRdoItemRight Is Nothing) Is Nothing")
                                End If

                                System.Threading.Thread.Sleep(0)

                                If Not FTDbHelper.SQLConnection Is Nothing Then
                                    SQLcom = FTDbHelper.SQLConnection.CreateCommand
                                Else
                                    Throw New Exception("SQLConnection Is Nothing")
                                End If

                                categories = .Categories

                                If Not SQLcom Is Nothing Then
                                    With SQLcom
                                        strCompanyName1 = ""
                                        strCompanyName2 = ""
                                        ' Company names are taken only from IPM.Contact messages,
                                        ' from the property with tag &H3A16001F, and default to
                                        ' empty strings.
                                        If tmpRDOItem1.MessageClass = "IPM.Contact" Then
                                            If tmpRDOItem1.Fields(CType(&H3A16001F, MAPITags)) Is Nothing Then
                                                strCompanyName1 = ""
                                            Else
                                                strCompanyName1 = tmpRDOItem1.Fields(CType(&H3A16001F, MAPITags))
                                            End If
                                        End If
                                        If tmpRDOItem2.MessageClass = "IPM.Contact" Then
                                            If tmpRDOItem2.Fields(CType(&H3A16001F, MAPITags)) Is Nothing Then
                                                strCompanyName2 = ""
                                            Else
                                                strCompanyName2 = tmpRDOItem2.Fields(CType(&H3A16001F, MAPITags))
                                            End If
                                        End If

                                        If tmpRDOItem1.subject Is Nothing Then
                                            strSubject1 = ""
                                        Else
                                            strSubject1 = tmpRDOItem1.subject
                                        End If
                                        If tmpRDOItem2.subject Is Nothing Then
                                            strSubject2 = ""
                                        Else
                                            strSubject2 = tmpRDOItem2.subject
                                        End If

                                        .CommandText = "UPDATE tblItems SET LastModificationTime2 = @LastModificationTime2, LastModificationTime1 = @LastModificationTime1, Subject1 = @Subject1, Subject2 = @Subject2, CompanyName1 = @CompanyName1, CompanyName2 = @CompanyName2, UnRead = @UnRead WHERE ID = @ID"
                                        ' Column 1 always describes the left store. For Chose 0,
                                        ' item1 is the left message. For Chose -1, item1 is the
                                        ' right message, so each pair of values is swapped before
                                        ' binding.
                                        If Chose = 0 Then
                                            .Parameters.AddWithValue("@LastModificationTime2", MAPIUtils.HrLocalToGMT(tmpRDOItem2.LastModificationTime).ToFileTimeUtc)
                                            .Parameters.AddWithValue("@LastModificationTime1", MAPIUtils.HrLocalToGMT(tmpRDOItem1.LastModificationTime).ToFileTimeUtc)
                                            .Parameters.AddWithValue("@Subject1", strSubject1)
                                            .Parameters.AddWithValue("@Subject2", strSubject2)
                                            .Parameters.AddWithValue("@CompanyName1", strCompanyName1)
                                            .Parameters.AddWithValue("@CompanyName2", strCompanyName2)
                                        Else
                                            .Parameters.AddWithValue("@LastModificationTime2", MAPIUtils.HrLocalToGMT(tmpRDOItem1.LastModificationTime).ToFileTimeUtc)
                                            .Parameters.AddWithValue("@LastModificationTime1", MAPIUtils.HrLocalToGMT(tmpRDOItem2.LastModificationTime).ToFileTimeUtc)
                                            .Parameters.AddWithValue("@Subject1", strSubject2)
                                            .Parameters.AddWithValue("@Subject2", strSubject1)
                                            .Parameters.AddWithValue("@CompanyName1", strCompanyName2)
                                            .Parameters.AddWithValue("@CompanyName2", strCompanyName1)
                                        End If
                                        ' Unread is taken from item1. After the copy in either
                                        ' direction, both messages carry the same unread value.
                                        .Parameters.AddWithValue("@UnRead", IIf(tmpRDOItem1.unread, 1, 0))
                                        .Parameters.AddWithValue("@ID", tmpID)

                                        .ExecuteNonQuery()
                                    End With
                                Else
                                    Throw New Exception("SQLCommand Is Nothing")
                                End If
                            End If
                        End If
                    End With

                    ' Dropping the references each pass lets the next forced collection release
                    ' these COM objects. Cached folders stay referenced through ModifiedCollection
                    ' until the method ends.
                    RdoFolder = Nothing
                    tmpRDOItem1 = Nothing
                    tmpRDOItem2 = Nothing

                    If CancellationPending Then Exit For
                    Me.ProgressPlus()

                    If GCCounter >= GarbageInterval Then
                        GCCounter = 0
                        CleanMemory()
                    End If

                Catch ex As Exception
                    FTLog.Error(ex.Message)
                Finally
                    ' Clears the folder reference even when the item failed, so the Finally of the
                    ' method does not release a folder that is still cached.
                    RdoFolder = Nothing

                End Try

                ' As in the other loops, this is outside the per-item Try, so a failed item can
                ' still complete its folder's countdown and trigger the flush.
                If Not tmpFolderPair Is Nothing Then
                    If tmpFolderPair.ItemsCount <= 0 Then
                        If Not tmpPlug2SyncStore Is Nothing Then
                            FlushHashCodes(tmpFolderPair, tmpPlug2SyncStore.LeftStore, tmpPlug2SyncStore.RightStore, item.FilterHash)
                        End If
                    End If
                End If

                item = Nothing

                System.Threading.Thread.Sleep(0)
            Next

CancellationPendingPoint:
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ' Commits all row updates of this collection, including those made before a
            ' cancellation or an error.
            If Not SQLTrans Is Nothing Then
                Try
                    SQLTrans.Commit()
                    SQLTrans.Dispose()
                Catch
                End Try
            End If

            Try
                If FTDbHelper.SQLConnection.State = ConnectionState.Open Then FTDbHelper.SQLConnection.Close()
            Catch
            End Try

            ' Releases the last objects still referenced and the MAPIUtils helper. The cached
            ' folders are released only when their wrappers are collected.
            ReleaseComObject(RdoFolder)
            ReleaseComObject(tmpRDOItem1)
            ReleaseComObject(tmpRDOItem2)
            ReleaseComObject(MAPIUtils)
            RdoFolder = Nothing
            SQLreader = Nothing
            SQLcom = Nothing
            SQLparam1 = Nothing
            SQLparam2 = Nothing
            item = Nothing
            tmpRDOItem1 = Nothing
            tmpRDOItem2 = Nothing
            MAPIUtils = Nothing
            categories = Nothing
            Try
                If (NoGC = False) Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' The collection is a reference type, so removing by key changes the caller's collection even
    ''' though it is passed ByVal. The key must exist, because the indexer throws otherwise, which
    ''' is why callers test Contains first.
    ''' </summary>
    Private Sub RemoveModifiedItem(ByVal ItemsCollection As Collection, ByVal Key As String)
        Dim tmpItem As ClassItem = DirectCast(ItemsCollection(Key), ClassItem)
        ItemsCollection.Remove(Key)
        ' Only checked items were going to be counted down, so only they lower the folder count
        ' here. Without this, a folder losing a modified item to a delete would never reach zero.
        If tmpItem.Checked AndAlso Me.FolderPairs.ContainsKey(CInt(tmpItem.FolderID)) Then
            Me.FolderPairs(CInt(tmpItem.FolderID)).ItemsCount -= 1
        End If
    End Sub

    ''' <summary>
    ''' Reopens both folders of a pair by their stored entry IDs and saves a hash of each, computed
    ''' with the given FilterHash, against the pair's folder ID. Any failure is logged, and no hash
    ''' is written for that pair.
    ''' </summary>
    Private Sub FlushHashCodes(ByRef SyncFolderPair As FTFoldersPair, ByRef LeftStore As RDOStore, ByRef RightStore As RDOStore, ByVal FilterHash As String)
        Dim RdoFolder1 As RDOFolder = Nothing
        Dim RdoFolder2 As RDOFolder = Nothing
        Try
            With SyncFolderPair
                RdoFolder1 = LeftStore.GetFolderFromID(.EntryIDLeft)
                RdoFolder2 = RightStore.GetFolderFromID(.EntryIDRight)
                ' The left and right hashes are passed in that order. Since folders are opened
                ' fresh here, the hashes reflect the state after this run's changes to them.
                FTDbProvider.UpdateFolderHash(.FolderID, FTOutlookProviderHelper.GetFolderHash(RdoFolder1, FilterHash), FTOutlookProviderHelper.GetFolderHash(RdoFolder2, FilterHash))
            End With
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ' Both folders are released in the Finally, even when opening the second one or
            ' computing a hash failed.
            FTComObjects.ReleaseComObject(RdoFolder1)
            FTComObjects.ReleaseComObject(RdoFolder2)
            RdoFolder1 = Nothing
            RdoFolder2 = Nothing
        End Try
    End Sub
End Class
