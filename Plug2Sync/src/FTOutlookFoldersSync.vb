#Region "Import directives"
Imports System.Data.SQLite
Imports JaldaRel.Log
Imports JaldaRel.Database
Imports JaldaRel.OutlookFilters
Imports JaldaRel.Helpers

#End Region

''' <summary>
''' Synchronizes the items of a left and a right Outlook folder by walking both folders' MAPI tables
''' in one shared sort order. Each item is sorted into the new, modified and deleted collections and
''' the new-pair collection, which are held outside this module and keep growing across calls.
''' SyncOutlookFolders drives the pass: it copies form descriptions and registers the folder pair in
''' SQLite, skips the folder when both stored hashes still match, searches deletes, builds the
''' column layout with DefineFolderType, then merges the two tables row by row. EqualsItems,
''' LeftBigger and RightBigger decide each row from the tblItems lookups in GetTempDataLeft and
''' GetTempDataRight, and AddModifiedLeftItem and AddModifiedRightItem settle conflicts. FilterHash
''' is set for each folder before any item object is built, and the steps poll
''' OutFolderCancellationPending so the pass can stop early.
''' </summary>
<System.Runtime.InteropServices.ComVisibleAttribute(False)> _
Module FTOutlookFoldersSync

#Region "Declarations"
    ''' <summary>
    ''' Latched cancellation flag. Once set by the getter or by a caller, it stays True until a
    ''' caller assigns False.
    ''' </summary>
    Private _CancellationPending As Boolean
    ''' <summary>
    ''' Hash of the left folder's filter for the folder currently being synced. SyncOutlookFolders
    ''' assigns it before SearchDeletes, and every ClassItem, ClassPair and ClassItemDelete built
    ''' here is constructed with it, so it must be set before those steps run.
    ''' </summary>
    Private FilterHash As String = ""

    ''' <summary>
    ''' Reading the property also runs IsDriveExists while no cancellation is pending. A False
    ''' result latches the flag, so every poll in this module stops the sync once that check fails,
    ''' even if no caller asked for cancellation.
    ''' </summary>
    Public Property OutFolderCancellationPending As Boolean
        Get
            ' AndAlso skips the drive check once the flag is already set, so later polls after a
            ' cancellation only read the field.
            If Not _CancellationPending AndAlso Not IsDriveExists() Then _CancellationPending = True
            Return _CancellationPending
        End Get
        Set(ByVal value As Boolean)
            ' Assigning False clears a latched cancellation, and the next read repeats the drive
            ' check.
            _CancellationPending = value
        End Set
    End Property
#End Region

#Region "Sync Outlook Folders"
    ''' <summary>
    ''' SyncDirection 1 records only left-side changes (left deletes, new and modified left items),
    ''' 2 records only right-side changes, and any other value records both, as the direction tests
    ''' below show. Results are added to the shared collections rather than returned, and failures
    ''' inside the Try are logged instead of thrown.
    ''' </summary>
    Public Sub SyncOutlookFolders(ByVal SyncDirection As Int16, ByRef RdoFolderLeft As Redemption.RDOFolder, _
                                  ByRef RdoFolderRight As Redemption.RDOFolder, ByVal SyncID As Long, ByVal StoreID As String)
        ' Both tables are replaced by the folders' Items.MAPITable once the delete searches are
        ' done, and they are released in Finally.
        Dim tempTableLeft As New Redemption.MAPITable
        Dim tempTableRight As New Redemption.MAPITable
        ' Current row of each table. Nothing means that table has no rows left, which ends the
        ' merge loop and selects the drain loop that follows.
        Dim tempRowLeft As System.Array = Nothing
        Dim tempRowRight As System.Array = Nothing
        ' These placeholders hold only the entry-ID tag. DefineFolderType replaces all three
        ' arrays through ByRef with the real layout for the folder's item type.
        Dim SortDirections() As Boolean = {False}
        Dim SortCriterias() As Integer = {&HFFF0102}
        Dim Columns() As Integer = {&HFFF0102}
        ' Sensitivity of the current left and right rows. NormalizeValues refreshes it before each
        ' call that reads it, and a missing property becomes 0.
        Dim Sensitivity1 As Long
        Dim Sensitivity2 As Long
        ' A single MAPIUtils instance turns binary entry IDs into strings and local times into GMT
        ' for the whole pass. It is released in Finally.
        Dim MAPIUtils As Redemption.MAPIUtils = New Redemption.MAPIUtilsClass
        Dim CategoriesLeft() As Object = Nothing
        Dim CategoriesRight() As Object = Nothing
        Dim IfConflict As Long
        ' Company names for the current rows. SetCompanyName writes them only for item types 2 and
        ' 7, so for other folder types they stay empty for the whole pass.
        Dim tmpCompanyNameLeft As String = ""
        Dim tmpCompanyNameRight As String = ""
        ' Left folder's DefaultItemType, read once both tables are set up. It stays -1 until then.
        Dim DefinedFolderType As Long = -1
        ' Counts rows handled in the merge and the two drain loops, for the velocity figure
        ' printed at the end.
        Dim CompareCounter As Integer
        Dim CompareSpeed As Double
        ' Start of the whole call, so the final elapsed time covers form sync, hash checks and
        ' delete searches as well as the merge.
        Dim StartTickCount As Integer = Environment.TickCount
        ' Per-stage milliseconds, each summed from TickCount differences around its own calls and
        ' printed after the merge loop.
        Dim EqualItemsCounter As Integer = 0
        Dim GetRowCounterLeft As Integer = 0
        Dim GetRowCounterRight As Integer = 0
        Dim RightBiggerCounter As Integer = 0
        Dim LeftBiggerCounter As Integer = 0
        CompareCounter = 0
        ' Key of the tblFolders row for this folder pair. Every tblItems query in this module is
        ' scoped by it.
        Dim FolderID As Long
        Dim IfIsExchnageLeft As Boolean
        Dim IfIsExchnageRight As Boolean
        ' EqualsItems result for the current pair of rows; it decides which cursor moves.
        Dim RecordID As Integer
        ' Maps column names to positions in a row array. It is filled by DefineFolderType and used
        ' to index both left and right rows.
        Dim NormalizedColumnIndexes As Dictionary(Of String, Integer)

        ' Stops before any logging when a cancellation is already pending or the drive check
        ' fails.
        If OutFolderCancellationPending Then Exit Sub
        Dim RDOFolder As Redemption.RDOFolder2
        ' The left folder is viewed as RDOFolder2 for the FolderPath used in the log line.
        RDOFolder = RdoFolderLeft

        FTLog.Information("-----------------------------------------------------------------")
        FTLog.Information(String.Format("Synchronization of ""{0}"".", RDOFolder.FolderPath))

        ' Collection sizes before this folder is processed. The closing log lines subtract them,
        ' so the counts they report belong to this folder alone even though the collections
        ' accumulate across folders.
        Dim modifiedLefCol As Integer = ModifiedItemsLeftCollection.Count
        Dim modifiedRighCol As Integer = ModifiedItemsRightCollection.Count
        Dim newLefCol As Integer = NewItemsLeftCollection.Count
        Dim newRighCol As Integer = NewItemsRightCollection.Count
        Dim deletesLeftCol As Integer = DeletesLeftCollection.Count
        Dim deletesRightCol As Integer = DeletesRightCollection.Count

        PerformanceOutput("-----------------------------------------------------------------")
        PerformanceOutput("Processing Folder " & RdoFolderLeft.Name)

        Dim CompareElapsedTime As Integer
        Try
            ' Form descriptions are copied in the direction of the sync: 2 copies right to left, 1
            ' copies left to right, and any other value copies both ways, left to right first.
            Select Case SyncDirection
                Case 2
70:                 SyncCustomForms(RdoFolderRight, RdoFolderLeft)
                Case 1
80:                 SyncCustomForms(RdoFolderLeft, RdoFolderRight)
                Case Else
90:                 SyncCustomForms(RdoFolderLeft, RdoFolderRight)
                    If OutFolderCancellationPending Then Exit Sub
95:                 SyncCustomForms(RdoFolderRight, RdoFolderLeft)
            End Select
            ' An Exit Sub inside the Try still runs Finally, which releases the COM objects. It
            ' skips the performance summary after End Try.
            If OutFolderCancellationPending Then Exit Sub

            ' FolderID and FolderEntryIDs
            If Not RdoFolderLeft Is Nothing And Not RdoFolderRight Is Nothing Then
100:            FolderID = UpdateTblFolder(RdoFolderLeft.EntryID, RdoFolderRight.EntryID, SyncID)
            Else
                ' Reached when either folder is Nothing. The Catch below logs the message and the
                ' folder is not synced.
                Throw New Exception("RdoFolderLeft Is Nothing or RdoFolderRight Is Nothing")
            End If
            If OutFolderCancellationPending Then Exit Sub
            ' ##########################################################################################################
            ' new filter
            Dim LeftFilter As FTFilter = GetFilterSettings(RdoFolderLeft.DefaultItemType)
            ' Each folder gets the filter for its own item type. Only the left filter's hash goes
            ' into FilterHash, and both folder hashes below are computed with that same value.
            Dim RightFilter As FTFilter = GetFilterSettings(RdoFolderRight.DefaultItemType)

            If Not LeftFilter Is Nothing Then
                FilterHash = LeftFilter.GetFilterHash()
            Else
                FilterHash = ""
            End If
            Dim FolderHashLeft As String = FTOutlookProviderHelper.GetFolderHash(RdoFolderLeft, FilterHash)
            If OutFolderCancellationPending Then Exit Sub
            Dim FolderHashRight As String = FTOutlookProviderHelper.GetFolderHash(RdoFolderRight, FilterHash)
            If OutFolderCancellationPending Then Exit Sub
            Dim hashLeft As String = ""
            Dim hashRight As String = ""
            ' Reads the hashes stored for this FolderID into hashLeft and hashRight by reference.
            FTDbProvider.GetFoldersHash(FolderID, hashLeft, hashRight)
            ' The early exit needs both stored hashes to be present and both current hashes to
            ' equal them. If either side differs or has no stored hash, the full compare runs.
            ' This exit also skips the delete search, so deletions are found only on passes where
            ' a hash changed.
            If Not String.IsNullOrEmpty(hashLeft) And Not String.IsNullOrEmpty(hashRight) Then
                If FolderHashLeft = hashLeft And FolderHashRight = hashRight Then
                    ' no work needed
                    Exit Sub
                End If
            End If

            ' Exchange detection decides which entry-ID property tag SearchDeletes and
            ' DefineFolderType put in column 0 for each side.
            IfIsExchnageLeft = FTOutlookProviderHelper.GetIsExchange(RdoFolderLeft)
            IfIsExchnageRight = FTOutlookProviderHelper.GetIsExchange(RdoFolderRight)
            If OutFolderCancellationPending Then Exit Sub
            ' ##########################################################################################################
            ' Finding Deletes
            If Not RdoFolderLeft Is Nothing Then
                ' Left-side deletes are searched unless only right-side changes are wanted
                ' (direction 2). Nmb 1 makes SearchDeletes read the EntryID1 column and pair it
                ' with EntryID2.
                If Not SyncDirection = 2 Then
120:                SearchDeletes(RdoFolderLeft, DeletesLeftCollection, 1, FolderID, StoreID, RdoFolderRight.EntryID, IfIsExchnageLeft)
                End If

                ' Defining The Folder Type
140:            NormalizedColumnIndexes = DefineFolderType(RdoFolderLeft, Columns, SortCriterias, SortDirections, IfIsExchnageLeft)
            Else
                Throw New Exception("RdoFolderLeft is Nothing")
            End If

            If OutFolderCancellationPending Then Exit Sub
143:        tempTableLeft = RdoFolderLeft.Items.MAPITable

            If Not tempTableLeft Is Nothing Then
145:            With tempTableLeft
                    ' ApplyFilter gets the table's Filter object and the folder's filter settings.
                    ' The filter is applied before the columns and sort are set and before the
                    ' cursor moves to the first row.
                    FTOutlookProvider.ApplyFilter(.Filter, RdoFolderLeft, LeftFilter)
170:                .Columns = Columns
180:                .Sort(SortCriterias, SortDirections)
190:                .GoToFirst()
                End With
            Else
                Throw New Exception("tempTableLeft is Nothing")
            End If
            If OutFolderCancellationPending Then Exit Sub
192:        If Not RdoFolderRight Is Nothing Then
                ' Right-side deletes are skipped for direction 1. Nmb 2 makes SearchDeletes read
                ' EntryID2 and pair it with EntryID1.
                If Not SyncDirection = 1 Then
194:                SearchDeletes(RdoFolderRight, DeletesRightCollection, 2, FolderID, StoreID, RdoFolderLeft.EntryID, IfIsExchnageRight)
                End If

198:            NormalizedColumnIndexes = DefineFolderType(RdoFolderRight, Columns, SortCriterias, SortDirections, IfIsExchnageRight)
            Else
                Throw New Exception("RdoFolderRight is Nothing")
            End If
            ' DefineFolderType has now run twice, for the left folder and then the right. The
            ' right call's arrays are the ones set on the right table, and its dictionary indexes
            ' rows from both sides, so both folders have to yield the same column positions. That
            ' holds when they share a default item type.
            If OutFolderCancellationPending Then Exit Sub

195:        tempTableRight = RdoFolderRight.Items.MAPITable

            If Not tempTableRight Is Nothing Then
197:            With tempTableRight
                    ' Same setup as the left table, using the right folder's filter and the arrays
                    ' just rebuilt for the right folder.
                    FTOutlookProvider.ApplyFilter(.Filter, RdoFolderRight, RightFilter)
200:                .Columns = Columns
210:                .Sort(SortCriterias, SortDirections)
220:                .GoToFirst()
                End With
            Else
                Throw New Exception("tempTableRight is Nothing")
            End If
            If OutFolderCancellationPending Then Exit Sub
            ' The left folder's type chooses the trailing-column adjustment below and whether
            ' SetCompanyName fills the company names.
            DefinedFolderType = RdoFolderLeft.DefaultItemType
            If OutFolderCancellationPending Then Exit Sub
            ' ##########################################################################################################
            ' All left rows
            If Not tempTableLeft Is Nothing Then
230:            tempRowLeft = tempTableLeft.GetRow
            Else
                Throw New Exception("tempTableLeft is Nothing")
            End If
            ' ##########################################################################################################
            ' All right rows
            If Not tempTableRight Is Nothing Then
240:            tempRowRight = tempTableRight.GetRow
            Else
                Throw New Exception("tempTableRight is Nothing")
            End If

            If OutFolderCancellationPending Then Exit Sub

            ' NumPropsColumns is the last column index compared when matching rows. Columns 0 and
            ' 1 (entry ID and modification time) and the trailing bookkeeping columns take no part
            ' in matching.
            Dim NumPropsColumns As Integer
            ' For calendar, tasks, journal, mail and posts there are 11 columns, so 11 - 7 = 4 and
            ' indexes 2 to 4 are compared. Notes have 9 columns, giving 2, so only the subject is
            ' compared. Contacts have 16 columns, giving 9 minus 1 = 8, so indexes 2 to 8 are
            ' compared and the mobile-phone column at 9 is not.
            If Not Columns Is Nothing Then
302:            NumPropsColumns = Columns.Length - 7

                ' Contacts and distribution lists
305:            If DefinedFolderType = 2 Or DefinedFolderType = 7 Then
                    NumPropsColumns = NumPropsColumns - 1
                End If
            Else
                Throw New Exception("Columns is Nothing")
            End If
            If OutFolderCancellationPending Then Exit Sub

            ' Find all the items in the left and right folder
            ' Search if there are pairs, modified, new and deleted items
            Dim BigwhileStartCount As Integer

            ' Left and right entry IDs and times for the current rows, filled just before
            ' EqualsItems.
            Dim tmpEntryIDLeft As String
            Dim tmpEntryIDRight As String

            Dim tmpLastModificationTimeLeft As System.DateTime
            Dim tmpLastModificationTimeRight As System.DateTime

            ' Starts the timer for the merge loop alone.
            BigwhileStartCount = Environment.TickCount

307:        While Not tempRowLeft Is Nothing And Not tempRowRight Is Nothing
                ' Merge walk: both tables are sorted by the same keys, so at each step the row
                ' that sorts lower has no counterpart at the other cursor. Columns 2 to
                ' NumPropsColumns are compared in order. The first column that differs decides
                ' which side advances, and a full match hands both rows to EqualsItems. The walk
                ' depends on the table sort and the comparisons below ordering values the same
                ' way. Each pass counts once, including a pass that only replaces a value and
                ' compares the same rows again.
                CompareCounter = CompareCounter + 1
309:            For J As Integer = 2 To NumPropsColumns
                    ' IfContinue marks this column as equal, either by value or because one side
                    ' lacks the property and the other holds that type's empty value.
                    Dim IfContinue As Boolean = False
250:                If tempRowLeft(J).Equals(tempRowRight(J)) Then
                        IfContinue = True
                    Else
260:                    If TypeName(tempRowLeft(J)).ToLower = "integer" Then
270:                        If tempRowLeft(J) = MAPI_E_NOT_FOUND Then
280:                            Select Case TypeName(tempRowRight(J)).ToLower
                                    ' A missing left property (the MAPI_E_NOT_FOUND integer)
                                    ' matches an empty string, the date 4501-01-01 or zero on the
                                    ' right. For example, a left subject that is not found and a
                                    ' right subject of "" count as equal.
                                    Case "string"
290:                                    If tempRowRight(J) = String.Empty Then
                                            IfContinue = True
                                        End If
                                    ' This is the same date NormalizeDate returns for a non-date
                                    ' value, so here it stands for no date.
                                    Case "datetime"
300:                                    If tempRowRight(J) = New DateTime(4501, 1, 1) Then
                                            IfContinue = True
                                        End If
                                    Case "integer"
310:                                    If tempRowRight(J) = 0 Then
                                            IfContinue = True
                                        End If
                                End Select
                            End If
                        End If
320:                    If TypeName(tempRowRight(J)).ToLower = "integer" Then
322:                        If tempRowRight(J) = MAPI_E_NOT_FOUND Then
325:                            Select Case TypeName(tempRowLeft(J)).ToLower
                                    ' Mirror of the check above, with the missing property on the
                                    ' right side.
                                    Case "string"
327:                                    If tempRowLeft(J) = String.Empty Then
                                            IfContinue = True
                                        End If
                                    Case "datetime"
333:                                    If tempRowLeft(J) = New DateTime(4501, 1, 1) Then
                                            IfContinue = True
                                        End If
                                    Case "integer"
335:                                    If tempRowLeft(J) = 0 Then
                                            IfContinue = True
                                        End If
                                End Select
                            End If
                        End If

                    End If
330:                If IfContinue Then
340:                    If J = NumPropsColumns Then
350:
352:                        Call SetCompanyName(DefinedFolderType, tempRowLeft(NormalizedColumnIndexes("CompanyName")), tempRowRight(NormalizedColumnIndexes("CompanyName")), tmpCompanyNameLeft, tmpCompanyNameRight)
                            ' sensitivity
355:                        Call NormalizeValues(Sensitivity1, tempRowLeft(NormalizedColumnIndexes("Sensitivity")), tempRowLeft(NormalizedColumnIndexes("Subject")))
357:                        Call NormalizeValues(Sensitivity2, tempRowRight(NormalizedColumnIndexes("Sensitivity")), tempRowRight(NormalizedColumnIndexes("Subject")))

                            ' Times EqualsItems alone, leaving out the row fetch that follows.
                            Dim CompareTimeStartCount As Integer
                            If Not MAPIUtils Is Nothing Then
                                CompareTimeStartCount = Environment.TickCount
360:                            tmpEntryIDLeft = MAPIUtils.HrArrayToString(tempRowLeft(NormalizedColumnIndexes("EntryID")))
                                ' Missing or non-date modification times become the 4501
                                ' placeholder date through NormalizeDate.
                                tmpLastModificationTimeLeft = NormalizeDate(tempRowLeft(NormalizedColumnIndexes("LastModificationTime")))

                                tmpEntryIDRight = MAPIUtils.HrArrayToString(tempRowRight(NormalizedColumnIndexes("EntryID")))
                                tmpLastModificationTimeRight = NormalizeDate(tempRowRight(NormalizedColumnIndexes("LastModificationTime")))

                                ' EqualsItems is reached only after every compared column matched.
                                ' Each UnRead argument is 0 when bit 0 of that row's column is set
                                ' and 1 when it is clear, and the FilterDate values are converted
                                ' from local time to GMT first. The result picks which cursor
                                ' moves: 1 advances only the left, 2 only the right, and any other
                                ' value both.
                                RecordID = EqualsItems(StoreID, SyncDirection, tmpEntryIDLeft, tmpLastModificationTimeLeft, tmpEntryIDRight, tmpLastModificationTimeRight, _
                                  tempRowLeft(NormalizedColumnIndexes("Subject")), tempRowRight(NormalizedColumnIndexes("Subject")), FolderID, RdoFolderLeft.EntryID, RdoFolderRight.EntryID, _
                                  Sensitivity1, Sensitivity2, CategoriesLeft, CategoriesRight, _
                                  MAPIUtils.HrLocalToGMT(NormalizeDate(tempRowLeft(NormalizedColumnIndexes("FilterDate")))), _
                                  MAPIUtils.HrLocalToGMT(NormalizeDate(tempRowRight(NormalizedColumnIndexes("FilterDate")))), _
                                  CBool(IfConflict), tempRowLeft(NormalizedColumnIndexes("Status")), tmpCompanyNameLeft, tmpCompanyNameRight, _
                                  NormalizeMessageClass(tempRowLeft(NormalizedColumnIndexes("MessageClass"))), NormalizeMessageClass(tempRowRight(NormalizedColumnIndexes("MessageClass"))), _
                                  IIf((tempRowLeft(NormalizedColumnIndexes("UnRead")) And 1) = 1, 0, 1), IIf((tempRowRight(NormalizedColumnIndexes("UnRead")) And 1) = 1, 0, 1))

                                EqualItemsCounter = EqualItemsCounter + (Environment.TickCount - CompareTimeStartCount)
                            Else
                                Throw New Exception("MAPIUtils Is Nothing")
                            End If
370:                        If RecordID = 1 Then ' Get row from left until equal subject
                                ' The left row is done; the right row stays current so it can be
                                ' compared with the next left row.
                                Dim GetRowLeftCounter As Integer
                                GetRowLeftCounter = Environment.TickCount
380:                            Call GetRowLeft(tempTableLeft, tempRowLeft)
                                GetRowCounterLeft = GetRowCounterLeft + (Environment.TickCount - GetRowLeftCounter)
390:
                            ElseIf RecordID = 2 Then ' Get row from right until equal subject
                                ' The right row is done; the left row stays for the next
                                ' comparison.
                                Dim GetRowRightCounter As Integer
                                GetRowRightCounter = Environment.TickCount
400:                            Call GetRowRight(tempTableRight, tempRowRight)
                                GetRowCounterRight = GetRowCounterRight + (Environment.TickCount - GetRowRightCounter)
                            Else  ' Record ID is 0
                                ' A paired or new-pair result (0 or 3) consumes both rows. So does
                                ' the 0 that EqualsItems returns after logging a failure.
                                Dim GetRowLeftCounter As Integer
                                GetRowLeftCounter = Environment.TickCount
410:                            Call GetRowLeft(tempTableLeft, tempRowLeft)
                                GetRowCounterLeft = GetRowCounterLeft + (Environment.TickCount - GetRowLeftCounter)

                                Dim GetRowRightCounter As Integer
                                GetRowRightCounter = Environment.TickCount
420:                            Call GetRowRight(tempTableRight, tempRowRight)
                                GetRowCounterRight = GetRowCounterRight + (Environment.TickCount - GetRowRightCounter)
425:
427:
                            End If
                        End If
                    Else
30:                     If TypeName(tempRowLeft(J)) = TypeName(tempRowRight(J)) Then
435:                        If TypeName(tempRowLeft(J)) = "String" Then
440:                            If tempRowLeft(J).ToString.CompareTo(tempRowRight(J).ToString) > 0 Then
                                    'Left Record Bigger
                                    Dim GetRowRightCounter As Integer
                                    ' The left value sorts higher, so the right row has no match
                                    ' at this position. Unless the direction is 1, LeftBigger
                                    ' records it as a right-side modification or as a new item,
                                    ' and the right cursor advances either way.
                                    If SyncDirection <> 1 Then
                                        If Not MAPIUtils Is Nothing Then
444:                                        Call SetCompanyName(DefinedFolderType, "", tempRowRight(NormalizedColumnIndexes("CompanyName")), tmpCompanyNameLeft, tmpCompanyNameRight)
445:                                        Call NormalizeValues(Sensitivity2, tempRowRight(NormalizedColumnIndexes("Sensitivity")), tempRowRight(NormalizedColumnIndexes("Subject")))
                                            GetRowRightCounter = Environment.TickCount
450:                                        Call LeftBigger(StoreID, MAPIUtils.HrArrayToString(tempRowRight(NormalizedColumnIndexes("EntryID"))), NormalizeDate(tempRowRight(NormalizedColumnIndexes("LastModificationTime"))), _
                                              tempRowRight(NormalizedColumnIndexes("Subject")), FolderID, RdoFolderLeft.EntryID, RdoFolderRight.EntryID, Sensitivity2, CategoriesRight, _
                                              NormalizeDate(tempRowRight(NormalizedColumnIndexes("FilterDate"))), CBool(IfConflict), tempRowRight(NormalizedColumnIndexes("Status")), tmpCompanyNameRight, _
                                              NormalizeMessageClass(tempRowRight(NormalizedColumnIndexes("MessageClass"))), IIf((tempRowRight(NormalizedColumnIndexes("UnRead")) And 1) = 1, 0, 1))
                                            LeftBiggerCounter = LeftBiggerCounter + (Environment.TickCount - GetRowRightCounter)
                                        Else ' MAPIUtils Is Nothing
                                            Throw New Exception("MAPIUtils Is Nothing")
                                        End If
                                    End If ' SyncDirection<>1
                                    ' The right cursor advances even when the direction skips
                                    ' LeftBigger, so the walk always moves forward.
                                    Dim GetRowRightCounter2 As Integer
                                    GetRowRightCounter2 = Environment.TickCount
460:                                Call GetRowRight(tempTableRight, tempRowRight)
                                    GetRowCounterRight = GetRowCounterRight + (Environment.TickCount - GetRowRightCounter2)
                                Else ' Right Record Bigger
                                    ' The right value sorts higher, or CompareTo rates the strings
                                    ' equal although Equals did not. Either way the left row is
                                    ' unmatched and goes to RightBigger unless the direction is 2.
                                    Dim GetRowLeftCounter As Integer
                                    If SyncDirection <> 2 Then
                                        If Not MAPIUtils Is Nothing Then
464:                                        Call SetCompanyName(DefinedFolderType, tempRowLeft(NormalizedColumnIndexes("CompanyName")), "", tmpCompanyNameLeft, tmpCompanyNameRight)
465:                                        Call NormalizeValues(Sensitivity1, tempRowLeft(NormalizedColumnIndexes("Sensitivity")), tempRowLeft(NormalizedColumnIndexes("Subject")))
                                            GetRowLeftCounter = Environment.TickCount
470:                                        Call RightBigger(StoreID, MAPIUtils.HrArrayToString(tempRowLeft(NormalizedColumnIndexes("EntryID"))), NormalizeDate(tempRowLeft(NormalizedColumnIndexes("LastModificationTime"))), _
                                              tempRowLeft(NormalizedColumnIndexes("Subject")), FolderID, RdoFolderLeft.EntryID, RdoFolderRight.EntryID, Sensitivity1, CategoriesLeft, _
                                              NormalizeDate(tempRowLeft(NormalizedColumnIndexes("FilterDate"))), CBool(IfConflict), tempRowLeft(NormalizedColumnIndexes("Status")), tmpCompanyNameLeft, _
                                              NormalizeMessageClass(tempRowLeft(NormalizedColumnIndexes("MessageClass"))), IIf((tempRowLeft(NormalizedColumnIndexes("UnRead")) And 1) = 1, 0, 1))
                                            RightBiggerCounter = RightBiggerCounter + (Environment.TickCount - GetRowLeftCounter)
                                        Else ' MAPIUtils Is Nothing
                                            Throw New Exception("MAPIUtils Is Nothing")
                                        End If
                                    End If ' SyncDirection<>2
                                    ' The left cursor advances whatever the direction.
                                    Dim GetRowLeftCounter2 As Integer
                                    GetRowLeftCounter2 = Environment.TickCount
480:                                Call GetRowLeft(tempTableLeft, tempRowLeft)
                                    GetRowCounterLeft = GetRowCounterLeft + (Environment.TickCount - GetRowLeftCounter2)
                                End If 'End if for defining which recordset is bigger (string)
                            Else
490:                            If tempRowLeft(J) > tempRowRight(J) Then
                                    ' Left Record Bigger
                                    If Not SyncDirection = 1 Then
                                        ' Same-typed non-string values such as dates or integers
                                        ' are ordered with the > operator. A larger left value
                                        ' again means the right row is unmatched.
                                        If Not MAPIUtils Is Nothing Then
494:                                        Call SetCompanyName(DefinedFolderType, "", tempRowRight(NormalizedColumnIndexes("CompanyName")), tmpCompanyNameLeft, tmpCompanyNameRight)
495:                                        Call NormalizeValues(Sensitivity2, tempRowRight(NormalizedColumnIndexes("Sensitivity")), tempRowRight(NormalizedColumnIndexes("Subject")))
                                            Dim GetRowRightCounter As Integer
                                            GetRowRightCounter = Environment.TickCount
500:                                        Call LeftBigger(StoreID, MAPIUtils.HrArrayToString(tempRowRight(NormalizedColumnIndexes("EntryID"))), NormalizeDate(tempRowRight(NormalizedColumnIndexes("LastModificationTime"))), _
                                              tempRowRight(NormalizedColumnIndexes("Subject")), FolderID, RdoFolderLeft.EntryID, RdoFolderRight.EntryID, Sensitivity2, CategoriesRight, _
                                              NormalizeDate(tempRowRight(NormalizedColumnIndexes("FilterDate"))), CBool(IfConflict), tempRowRight(NormalizedColumnIndexes("Status")), tmpCompanyNameRight, _
                                              NormalizeMessageClass(tempRowRight(NormalizedColumnIndexes("MessageClass"))), IIf((tempRowRight(NormalizedColumnIndexes("UnRead")) And 1) = 1, 0, 1))
                                            LeftBiggerCounter = LeftBiggerCounter + (Environment.TickCount - GetRowRightCounter)
                                        Else ' MAPIUtils Is Nothing
                                            Throw New Exception("MAPIUtils Is Nothing")
                                        End If
                                    End If 'SyncDirection<>1
                                    Dim GetRowRightCounter2 As Integer
                                    GetRowRightCounter2 = Environment.TickCount
510:                                Call GetRowRight(tempTableRight, tempRowRight)
                                    GetRowCounterRight = GetRowCounterRight + (Environment.TickCount - GetRowRightCounter2)
                                Else ' Right Record Bigger
                                    ' The right value is larger or equal under >, so the left row
                                    ' is unmatched.
                                    If Not SyncDirection = 2 Then
                                        If Not MAPIUtils Is Nothing Then
514:                                        Call SetCompanyName(DefinedFolderType, tempRowLeft(NormalizedColumnIndexes("CompanyName")), "", tmpCompanyNameLeft, tmpCompanyNameRight)
515:                                        Call NormalizeValues(Sensitivity1, tempRowLeft(NormalizedColumnIndexes("Sensitivity")), tempRowLeft(NormalizedColumnIndexes("Subject")))
                                            Dim GetRowLeftCounter As Integer
                                            GetRowLeftCounter = Environment.TickCount
520:                                        Call RightBigger(StoreID, MAPIUtils.HrArrayToString(tempRowLeft(NormalizedColumnIndexes("EntryID"))), NormalizeDate(tempRowLeft(NormalizedColumnIndexes("LastModificationTime"))), _
                                              tempRowLeft(NormalizedColumnIndexes("Subject")), FolderID, RdoFolderLeft.EntryID, RdoFolderRight.EntryID, Sensitivity1, CategoriesLeft, _
                                              NormalizeDate(tempRowLeft(NormalizedColumnIndexes("FilterDate"))), CBool(IfConflict), tempRowLeft(NormalizedColumnIndexes("Status")), tmpCompanyNameLeft, _
                                              NormalizeMessageClass(tempRowLeft(NormalizedColumnIndexes("MessageClass"))), IIf((tempRowLeft(NormalizedColumnIndexes("UnRead")) And 1) = 1, 0, 1))
                                            RightBiggerCounter = RightBiggerCounter + (Environment.TickCount - GetRowLeftCounter)
                                        Else
                                            Throw New Exception("MAPIUtils Is Nothing")
                                        End If
                                    End If ' SyncDirection<>2
                                    Dim GetRowLeftCounter2 As Integer
                                    GetRowLeftCounter2 = Environment.TickCount
530:                                Call GetRowLeft(tempTableLeft, tempRowLeft)
                                    GetRowCounterLeft = GetRowCounterLeft + (Environment.TickCount - GetRowLeftCounter2)
                                End If 'End if for defining which recordset is bigger (integer)
                            End If 'End if for string and integers

                        Else 'recordsets are different types
                            ' An error value (Integer) sorts first: it becomes the least value of the
                            ' other side's type, and the same rows are compared again.
920:                        If TypeName(tempRowLeft(J)) = "Integer" Then
                                ' Worked case: the left holds the not-found integer and the right
                                ' holds "Smith". The left becomes String.Empty and Exit For
                                ' restarts the column loop on the same rows. Then "" sorts before
                                ' "Smith", so the left row goes to RightBigger. Only the in-memory
                                ' row changes, not the table.
                                tempRowLeft(J) = IIf(TypeName(tempRowRight(J)) = "String", String.Empty, Date.MinValue)
930:                        Else
                                ' When the left value is not an Integer, the right one is replaced
                                ' instead: with String.Empty if the left is a string, otherwise
                                ' with Date.MinValue.
                                tempRowRight(J) = IIf(TypeName(tempRowLeft(J)) = "String", String.Empty, Date.MinValue)
                            End If
                        End If 'are of the same type
                        ' The column loop ends after any mismatch, because a cursor moved or a
                        ' value was replaced, and the next pass must start again from column 2.
                        Exit For
                    End If

                    If OutFolderCancellationPending Then Exit Sub
                Next J
                If OutFolderCancellationPending Then Exit Sub
            End While
            ' Stage timings. They are printed only when the merge loop ends without a
            ' cancellation.
            PerformanceOutput("Big while took " & (Environment.TickCount - BigwhileStartCount).ToString & " ms to complete.")
            PerformanceOutput("GetRowLeft took " & GetRowCounterLeft.ToString & " ms to complete")
            PerformanceOutput("GetRowRight took " & GetRowCounterRight.ToString & " ms to complete")
            PerformanceOutput("EqualItems took " & EqualItemsCounter.ToString & " ms to complete.")
            PerformanceOutput("LeftBigger took " & LeftBiggerCounter.ToString & " ms to complete.")
            PerformanceOutput("RightBigger took " & RightBiggerCounter.ToString & " ms to complete.")
            If OutFolderCancellationPending Then Exit Sub

960:        If tempRowRight Is Nothing And Not tempRowLeft Is Nothing Then
                ' Only Left Rows Left, we should add them to NewItemsRightCollection
970:            While Not tempRowLeft Is Nothing
                    ' Drain loop: once the right table is exhausted, every remaining left row is
                    ' unmatched. Each goes through RightBigger, which records it as modified if
                    ' tblItems knows its ID and as new otherwise. For direction 2 nothing is
                    ' recorded, but the rows are still read to the end.
                    CompareCounter = CompareCounter + 1

                    If SyncDirection <> 2 Then
                        If Not MAPIUtils Is Nothing Then
980:                        Call SetCompanyName(DefinedFolderType, tempRowLeft(NormalizedColumnIndexes("CompanyName")), "", tmpCompanyNameLeft, tmpCompanyNameRight)
990:                        Call NormalizeValues(Sensitivity1, tempRowLeft(NormalizedColumnIndexes("Sensitivity")), tempRowLeft(NormalizedColumnIndexes("Subject")))
1000:                       Call RightBigger(StoreID, MAPIUtils.HrArrayToString(tempRowLeft(NormalizedColumnIndexes("EntryID"))), NormalizeDate(tempRowLeft(NormalizedColumnIndexes("LastModificationTime"))), _
                              tempRowLeft(NormalizedColumnIndexes("Subject")), FolderID, RdoFolderLeft.EntryID, RdoFolderRight.EntryID, Sensitivity1, CategoriesLeft, _
                              NormalizeDate(tempRowLeft(NormalizedColumnIndexes("FilterDate"))), CBool(IfConflict), tempRowLeft(NormalizedColumnIndexes("Status")), tmpCompanyNameLeft, _
                              NormalizeMessageClass(tempRowLeft(NormalizedColumnIndexes("MessageClass"))), IIf((tempRowLeft(NormalizedColumnIndexes("UnRead")) And 1) = 1, 0, 1))
                        Else
                            Throw New Exception("MAPIUtils Is Nothing")
                        End If
                    End If ' SyncDirection<>2
1100:               Call GetRowLeft(tempTableLeft, tempRowLeft)
                    If OutFolderCancellationPending Then Exit Sub
                End While

1130:
            ElseIf tempRowLeft Is Nothing And Not tempRowRight Is Nothing Then
                ' Only Right Rows Left, we should add them to NewItemsLeftCollection
1140:           While Not tempRowRight Is Nothing
                    ' Mirror drain for the remaining right rows through LeftBigger, skipped for
                    ' direction 1.
                    CompareCounter = CompareCounter + 1

                    If SyncDirection <> 1 Then
                        If Not MAPIUtils Is Nothing Then
1150:                       Call SetCompanyName(DefinedFolderType, "", tempRowRight(NormalizedColumnIndexes("CompanyName")), tmpCompanyNameLeft, tmpCompanyNameRight)
1160:                       Call NormalizeValues(Sensitivity2, tempRowRight(NormalizedColumnIndexes("Sensitivity")), tempRowRight(NormalizedColumnIndexes("Subject")))
1170:                       Call LeftBigger(StoreID, MAPIUtils.HrArrayToString(tempRowRight(NormalizedColumnIndexes("EntryID"))), NormalizeDate(tempRowRight(NormalizedColumnIndexes("LastModificationTime"))), _
                              tempRowRight(NormalizedColumnIndexes("Subject")), FolderID, RdoFolderLeft.EntryID, RdoFolderRight.EntryID, Sensitivity2, CategoriesRight, _
                              NormalizeDate(tempRowRight(NormalizedColumnIndexes("FilterDate"))), CBool(IfConflict), tempRowRight(NormalizedColumnIndexes("Status")), tmpCompanyNameRight, _
                              NormalizeMessageClass(tempRowRight(NormalizedColumnIndexes("MessageClass"))), IIf((tempRowRight(NormalizedColumnIndexes("UnRead")) And 1) = 1, 0, 1))
                        Else
                            Throw New Exception("MAPIUtils Is Nothing")
                        End If
                    End If ' SyncDirection<>1
1180:               Call GetRowRight(tempTableRight, tempRowRight)
                    If OutFolderCancellationPending Then Exit Sub
                End While
            End If
            ' Each count is how much a shared collection grew during this call. For example, 12
            ' entries before and 15 after logs 3.
            FTLog.Information(String.Format("Found new items. PC: {0}. Device: {1}", (ModuleMains.NewItemsRightCollection.Count - newRighCol).ToString(), (ModuleMains.NewItemsLeftCollection.Count - newLefCol).ToString()))
            FTLog.Information(String.Format("Found modified items. PC: {0}. Device:{1}", (ModuleMains.ModifiedItemsLeftCollection.Count() - modifiedLefCol).ToString(), (ModuleMains.ModifiedItemsRightCollection.Count() - modifiedRighCol).ToString()))
            FTLog.Information(String.Format("Found deleted items. PC: {0}. Device: {1}", (ModuleMains.DeletesRightCollection.Count - deletesRightCol).ToString(), (ModuleMains.DeletesLeftCollection.Count() - deletesLeftCol).ToString()))

        Catch ex As Exception
            ' The folder name is read inside its own Try, so a failure while reading it cannot
            ' escape the handler.
            Dim Error_str As String
            Error_str = ""
            Try
                Error_str = RdoFolderLeft.Name
            Catch
            End Try

            If String.IsNullOrEmpty(Error_str) Then
                FTLog.Error(ex.Message)
            Else
                FTLog.Error(ex.Message & String.Format(" (Folder: {0}).", Error_str))
            End If
        Finally
            Dim freeEntryColumns As Integer = Environment.TickCount

            ' COM rows, tables and MAPIUtils are released explicitly on every path. The forced
            ' collection afterwards is skipped when NoGC is set, and any error from it is ignored.
            ReleaseComObject(tempRowLeft)
            ReleaseComObject(tempRowRight)
            ReleaseComObject(tempTableLeft)
            ReleaseComObject(tempTableRight)
            ReleaseComObject(MAPIUtils)

            tempRowLeft = Nothing
            tempRowRight = Nothing
            SortDirections = Nothing
            SortCriterias = Nothing
            Columns = Nothing
            tempTableLeft = Nothing
            tempTableRight = Nothing
            MAPIUtils = Nothing
            CategoriesLeft = Nothing
            CategoriesRight = Nothing

            Try
                If Not NoGC Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try
        End Try

        Try
            ' Reached only when the Try ends without an Exit Sub, including after a logged
            ' exception. A zero elapsed time gives an infinite or NaN speed rather than an error,
            ' and any failure while reporting is ignored.
            CompareElapsedTime = (Environment.TickCount - StartTickCount)
            CompareSpeed = 1000 * CompareCounter / CompareElapsedTime
            PerformanceOutput(CompareCounter.ToString() + " items processed in " + CompareElapsedTime.ToString() + " ms.")
            PerformanceOutput("Velocity: " + CompareSpeed.ToString())
            PerformanceOutput("-----------------------------------------------------------------")
        Catch
        End Try
    End Sub
#End Region

#Region "Sync Custom Forms"
    ''' <summary>
    ''' Copies form-description hidden items from RdoFolder1 into Rdofolder2 when Rdofolder2 has no
    ''' form description with the same value in property &amp;H3001001E. The first loop only
    ''' collects candidates, comparing each source item against every target item; the second loop
    ''' creates the copies. Errors are logged, not thrown.
    ''' </summary>
    Private Sub SyncCustomForms(ByRef RdoFolder1 As Redemption.RDOFolder, ByRef Rdofolder2 As Redemption.RDOFolder)
        Dim hid1, hid2 As Object
        hid1 = Nothing
        hid2 = Nothing
        ' Candidates to copy, keyed by EntryID. The Contains check stops a duplicate key from
        ' throwing, so each source item is copied at most once.
        Dim FromHiddenItemsLeftNotEqual As New Microsoft.VisualBasic.Collection
        ' Reset for each source form description and set to True once a target with the same
        ' property value is found.
        Dim Equal As Boolean
        Try
100:        For Each hid1 In RdoFolder1.HiddenItems
110:            If hid1.MessageClass.Equals("IPM.Microsoft.FolderDesign.FormsDescription") Then
120:                Equal = False
130:                For Each hid2 In Rdofolder2.HiddenItems
140:                    If hid2.MessageClass.Equals("IPM.Microsoft.FolderDesign.FormsDescription") Then
150:                        If hid1.Fields(&H3001001E).Equals(hid2.Fields(&H3001001E)) Then
                                Equal = True
                                Exit For
                            End If
                        End If
                    Next
160:                If Not Equal Then
                        If Not FromHiddenItemsLeftNotEqual.Contains(hid1.EntryID) Then
                            FromHiddenItemsLeftNotEqual.Add(hid1, hid1.EntryID)
                        End If
                    End If
                    hid1 = Nothing
                End If

                If OutFolderCancellationPending Then Exit Sub
            Next

            If OutFolderCancellationPending Then Exit Sub

170:        For Each hid1 In FromHiddenItemsLeftNotEqual
                ' Each copy has its own Try, so one failing form does not stop the others. The new
                ' item is released in Finally whether or not Save succeeded.
                Dim tmpMailItem As Redemption.RDOMail = Nothing
                Try
                    ' The new hidden item is created as IPM.Note, given the form-description
                    ' class, then filled from the source by CopyTo before Save.
                    tmpMailItem = Rdofolder2.HiddenItems.Add("IPM.Note")
                    tmpMailItem.MessageClass = "IPM.Microsoft.FolderDesign.FormsDescription"
                    hid1.CopyTo(tmpMailItem)
                    tmpMailItem.Save()
                    ' An Exit Sub here still runs both Finally blocks.
                    If OutFolderCancellationPending Then Exit Sub

                Catch ex As Exception
                    FTLog.Error(ex.Message)
                Finally
                    ReleaseComObject(tmpMailItem)
                    tmpMailItem = Nothing
                End Try
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ' The loop variables can still hold COM items when a loop ends early, so they are
            ' released here.
            ReleaseComObject(hid1)
            ReleaseComObject(hid2)
            hid1 = Nothing
            hid2 = Nothing
            FromHiddenItemsLeftNotEqual = Nothing
            Try
                If Not NoGC Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try

        End Try

    End Sub
#End Region

#Region "Class Sync Compare"
    ''' <summary>
    ''' Stores the company names for the current rows, but only for item types 2 and 7; for other
    ''' types both ByRef strings keep the values from the previous call. Assigning the Object to a
    ''' String turns an integer error into its decimal text, which is why the not-found code is
    ''' compared as a string.
    ''' </summary>
    Private Sub SetCompanyName(ByVal DefaultItemType As Long, ByVal RowLeft As Object, ByVal RowRight As Object, ByRef tmpCompanyNameLeft As String, ByRef tmpCompanyNameRight As String)
        Try
            If DefaultItemType = 2 Or DefaultItemType = 7 Then
428:            tmpCompanyNameLeft = RowLeft
                If tmpCompanyNameLeft = MAPI_E_NOT_FOUND.ToString Then
                    tmpCompanyNameLeft = ""
                End If

429:            tmpCompanyNameRight = RowRight
                If tmpCompanyNameRight = MAPI_E_NOT_FOUND.ToString Then
                    tmpCompanyNameRight = ""
                End If
            End If
        Catch ex As Exception
            ' The error is logged here and rethrown as a generic exception. The caller's handler
            ' then logs only that generic message, so the detail is in this first entry.
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in ClassSync_SetCompanyName()")

        End Try
    End Sub

    ''' <summary>
    ''' Copies the row's sensitivity into Sensitivity, mapping the not-found code to 0, and replaces
    ''' an Integer Subject, which is an error value in the row, with an empty string.
    ''' </summary>
    Private Sub NormalizeValues(ByRef Sensitivity As Long, ByRef tempRowSensitivity As Long, ByRef Subject As Object)
        Dim tmpEntryIDLeft As Long = -1

        Try
            Sensitivity = tempRowSensitivity
            If Sensitivity = MAPI_E_NOT_FOUND Then
                Sensitivity = 0
            End If
            If TypeName(Subject) = "Integer" Then
                Subject = New String("")
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in ClassSync_NormalizeValues()")
        End Try
    End Sub

    ' ##########################################################################################################
    ' ##########################################################################################################
    Private Function NormalizeDate(ByRef myDate As Object) As System.DateTime

        ' Returns the value unchanged when TypeName reports a Date and otherwise the 4501-01-01
        ' placeholder, which the merge loop treats as an empty date. The argument itself is not
        ' modified, despite ByRef.
        Try
            If TypeName(myDate) = "Date" Then
                Return CDate(myDate)
            Else
                Dim emptyDate As System.DateTime = New System.DateTime(4501, 1, 1)
                Return emptyDate
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in ClassSync_NormalizeDate()")
        End Try
    End Function

    ''' <summary>
    ''' A non-string message class, such as a not-found integer, becomes "", so the item builders
    ''' always receive a String.
    ''' </summary>
    Private Function NormalizeMessageClass(ByVal MessageClass As Object) As String
        Try
            If TypeName(MessageClass) = "String" Then
                Return MessageClass
            Else
                Return ""
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Return ""
        End Try
    End Function

    ' ##########################################################################################################
    Private Function UpdateTblFolder(ByVal EntryIDLeft As String, ByVal EntryIDRight As String, ByVal SyncID As Long) As Long
        ' Finds or creates the tblFolders row for this pair of folder entry IDs under SyncID and
        ' returns its ID, marking an existing row Active. Entry IDs are bound as parameters, while
        ' SyncID and the folder ID are concatenated into the SQL text. On any failure the error is
        ' logged and 0 is returned, because FolderID is then never assigned.
        Dim SQLCommand As New SQLiteCommand()
        Dim SQLReader As SQLiteDataReader
        Dim FolderID As Long
        Try
            ' The shared connection is opened on demand here. Finally closes it whenever it is
            ' open at exit, even if it was already open on entry; the other database helpers here
            ' reopen it by checking State.
            If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then
                FTDbHelper.SQLConnection.Open()
            End If

            If Not FTDbHelper.SQLConnection Is Nothing Then
100:            SQLCommand = FTDbHelper.SQLConnection.CreateCommand()
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If Not SQLCommand Is Nothing Then
                With SQLCommand
220:                .CommandText = "SELECT ID FROM tblFolders WHERE EntryID1 = @EntryID1 AND EntryID2 = @EntryID2 AND SyncID = " & SyncID
                    .Parameters.AddWithValue("@EntryID1", EntryIDLeft)
                    .Parameters.AddWithValue("@EntryID2", EntryIDRight)
230:                SQLReader = .ExecuteReader
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            If Not SQLReader Is Nothing Then
250:            If SQLReader.Read Then
260:                FolderID = SQLReader.GetInt64(0)

270:                SQLReader.Close()
                    ' For an existing row, the reader is closed before the same command is reused
                    ' for the UPDATE. Parameters is cleared because the UPDATE text has none.
                    If Not SQLCommand Is Nothing Then
                        With SQLCommand
280:                        .CommandText = "UPDATE tblFolders SET Active = " & 1 & " WHERE ID = " & FolderID
                            .Parameters.Clear()
290:                        SQLReader = .ExecuteReader
                        End With
                    Else
                        Throw New Exception("SQLCommand Is Nothing")
                    End If

                Else
300:                SQLReader.Close()

310:                SQLCommand = FTDbHelper.SQLConnection.CreateCommand()

320:                If Not SQLCommand Is Nothing Then
330:                    With SQLCommand
340:                        .CommandText = "INSERT INTO tblFolders (EntryID1, EntryID2, SyncID, Active) VALUES(@EntryID1, @EntryID2, '" & _
                             SyncID & "', '" & 1 & "')"
                            ' For a new row, Active is written as 1 and SyncID as a quoted
                            ' literal. last_insert_rowid on the same connection then yields the
                            ' new row's ID.
                            .Parameters.AddWithValue("@EntryID1", EntryIDLeft)
                            .Parameters.AddWithValue("@EntryID2", EntryIDRight)
350:                        .ExecuteNonQuery()
                            .Parameters.Clear()

                            'Get inserted folder id
360:                        .CommandText = "SELECT last_insert_rowid();"
370:                        SQLReader = .ExecuteReader()
                            If Not SQLReader Is Nothing Then
387:                            If SQLReader.Read Then
390:                                FolderID = SQLReader.GetInt64(0)
                                End If
400:                            SQLReader.Close()
                            End If

                        End With
                    End If
                End If
            Else
                Throw New Exception("SQLReader Is Nothing")
            End If

        Catch ex As Exception
            ' FolderID stays 0 on failure, and SyncOutlookFolders continues with that value.
            FTLog.Error(ex.Message)

        Finally
            Try
                If FTDbHelper.SQLConnection.State = ConnectionState.Open Then
                    FTDbHelper.SQLConnection.Close()
                End If
            Catch
            End Try

            SQLReader = Nothing
            SQLCommand = Nothing

        End Try
        Return FolderID

    End Function
#End Region

#Region "Search Deletes"
    ''' <summary>
    ''' Finds items that tblItems records for this FolderID but that no longer exist in Folder, and
    ''' adds a ClassItemDelete for each to delCollection, keyed by the paired item's entry ID. It
    ''' walks the folder's entry IDs and the stored IDs as two ascending lists: equal IDs advance
    ''' both, a larger folder ID means the stored ID is gone, and a smaller one means the folder
    ''' item is not stored yet. Errors are logged, not thrown.
    ''' </summary>
    Private Sub SearchDeletes(ByRef Folder As Redemption.RDOFolder, ByRef delCollection As Microsoft.VisualBasic.Collection, ByVal Nmb As Integer, ByVal FolderID As Long, ByVal StoreID As String, ByVal PairFolderEntryID As String, ByVal IsExchangeFolder As Boolean)
        Dim tempTable As New Redemption.MAPITable
        ' A single-column table: only entry IDs are read from the folder.
        Dim Columns(0) As Integer
        Dim ResetItemID As String
        Dim i, j As Integer
        Dim Count As Long
        Dim SQLReader As SQLiteDataReader
        Dim selectDeletedItem As ClassItemDelete = Nothing
        Dim tempRow As System.Array = Nothing
        Dim MAPIUtils As Redemption.MAPIUtils = New Redemption.MAPIUtilsClass()
        Dim SQLCommand As New SQLiteCommand
        Dim sql As String
        Dim ProgressShare As Double
        Dim ItemsCount As Long
        selectDeletedItem = Nothing
        i = Environment.TickCount
        Dim EntryIDTag As Integer = &HFFF0102

        Try
            ' Same tag choice as DefineFolderType, so the IDs compared here are built the same way
            ' as in the main merge.
            If IsExchangeFolder Then
                EntryIDTag = &H66700102
            End If

110:        If Not tempTable Is Nothing Then
120:            If Not Folder Is Nothing Then
130:                tempTable = Folder.Items.MAPITable
                Else
140:                Throw New Exception("Folder is Nothing")
                End If
162:            Columns(0) = EntryIDTag
                ' An ascending sort on the entry-ID column alone, to line up with ORDER BY 1 ASC
                ' on the stored IDs. The walk relies on both orders agreeing with the > comparison
                ' of the ID strings.
                With tempTable
164:                .Columns = Columns
166:                .Sort(EntryIDTag, False)
170:                .GoToFirst()
                End With
            Else
180:            Throw New Exception("tempTable is Nothing")
            End If

190:        If Not tempTable Is Nothing Then
200:            tempRow = tempTable.GetRow()
            Else
210:            Throw New Exception("tempTable is Nothing")
            End If

            ' The connection is opened on demand and left open; UpdateTblFolder closes it at its
            ' own end.
            If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then
                FTDbHelper.SQLConnection.Open()
            End If

220:        If Not FTDbHelper.SQLConnection Is Nothing Then
230:            SQLCommand = FTDbHelper.SQLConnection.CreateCommand()
            Else
240:            Throw New Exception("SQLConnection Is Nothing")
            End If

241:        sql = " FROM tblItems WHERE FolderID = " & FolderID & " ORDER BY 1 ASC"
242:        If Not SQLCommand Is Nothing Then
243:            With SQLCommand
244:                .CommandText = "SELECT Count(EntryID1)" & sql
245:                SQLReader = .ExecuteReader
                End With

246:            If Not SQLReader Is Nothing Then
247:                With SQLReader
248:                    .Read()
249:                    If .HasRows Then
250:                        Count = .GetInt32(0)
                        End If
251:                    .Close()
                    End With
                End If

                ' With Nmb 1 the query reads EntryID1, Subject2 and EntryID2; with Nmb 2 it reads
                ' EntryID2, Subject1 and EntryID1. Field 0 is therefore this folder's ID, and
                ' fields 1 and 2 are the other side's subject and ID. ORDER BY 1 sorts on field 0.
                If OutFolderCancellationPending Then Exit Sub
260:            With SQLCommand
270:                If Nmb = 1 Then
280:                    .CommandText = "SELECT EntryID1, Subject2, EntryID2 " & sql
                    Else
290:                    .CommandText = "SELECT EntryID2, Subject1, EntryID1 " & sql
                    End If
300:                SQLReader = .ExecuteReader
310:                .Dispose()
                End With
320:            If Not SQLReader Is Nothing Then
330:                SQLReader.Read()
                End If
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

362:        ItemsCount = Count
361:        If ItemsCount > 0 Then
365:            ProgressShare = 10 / ItemsCount
            End If

350:        If Not SQLReader Is Nothing Then
360:            With SQLReader
370:                While Not tempRow Is Nothing And .HasRows
375:                    ResetItemID = .GetString(0)
380:                    If MAPIUtils.HrArrayToString(tempRow(0)) = ResetItemID Then
390:                        If Not tempTable Is Nothing Then
400:                            tempRow = tempTable.GetRow()
                            End If
410:                        .Read()
415:
417:
                        Else
420:                        If MAPIUtils.HrArrayToString(tempRow(0)) > ResetItemID Then
430:                            If Not delCollection Is Nothing Then
431:                                selectDeletedItem = New ClassItemDelete(FilterHash)
432:                                selectDeletedItem.DeletedItemEntryID = ResetItemID
435:                                selectDeletedItem.PairItemEntryID = .GetString(2)
433:                                selectDeletedItem.Subject = FTDbProvider.GetString(.GetValue(1))
434:                                selectDeletedItem.FolderID = FolderID
437:                                selectDeletedItem.FolderEntryID = Folder.EntryID
                                    ' Worked case: folder IDs A and C, stored IDs A, B and C. A
                                    ' matches and both advance. C > B, so B is recorded as deleted
                                    ' and only the reader moves. Then C matches. With folder IDs A
                                    ' and B against stored B, A < B advances only the table.
                                    selectDeletedItem.PairFolderEntryID = PairFolderEntryID
                                    selectDeletedItem.StoreID = StoreID
                                    Try
                                        ' The key is the partner's entry ID, so one delete is
                                        ' queued per partner item, and a second one with the same
                                        ' key is skipped.
                                        If Not delCollection.Contains(.GetString(2)) Then
446:                                        delCollection.Add(selectDeletedItem, .GetString(2))
                                        End If
                                    Catch
                                    End Try
                                    selectDeletedItem = Nothing
                                Else
450:                                Throw New Exception("delCollection Is Nothing")
                                End If
460:                            .Read()
490:
500:
                            Else
470:                            If Not tempTable Is Nothing Then
480:                                tempRow = tempTable.GetRow()
                                End If
                            End If
                        End If
                        ' On cancellation the loop exits and the Sub returns. Finally still closes
                        ' the reader and releases the table.
                        If OutFolderCancellationPending Then Exit While

                    End While
                    If OutFolderCancellationPending Then Exit Sub
505:                If tempRow Is Nothing And .HasRows Then
                        ' no table rows left, but the recordset has data, which means that these items are DELETED items
507:                    While .HasRows
510:                        If Not delCollection Is Nothing Then
509:                            ResetItemID = .GetString(0)
511:                            selectDeletedItem = New ClassItemDelete(FilterHash)
512:                            selectDeletedItem.DeletedItemEntryID = ResetItemID
513:                            selectDeletedItem.Subject = FTDbProvider.GetString(.GetValue(1))
514:                            selectDeletedItem.PairItemEntryID = .GetString(2)
515:                            selectDeletedItem.FolderID = FolderID
517:                            selectDeletedItem.FolderEntryID = Folder.EntryID
                                ' Once the folder's rows run out, every remaining stored row is a
                                ' delete and is recorded the same way, keyed by its partner ID.
                                selectDeletedItem.PairFolderEntryID = PairFolderEntryID
                                selectDeletedItem.StoreID = StoreID
                                If Not delCollection.Contains(.GetString(2)) Then
520:                                delCollection.Add(selectDeletedItem, .GetString(2))
                                End If
                                selectDeletedItem = Nothing
                            Else
530:                            Throw New Exception("delCollection Is Nothing")
                            End If

540:                        .Read()
                            If OutFolderCancellationPending Then Exit While
550:
560:
                        End While
                    End If
                End With
            End If

        Catch ex As Exception
            ' Erl passes the most recent numeric label reached in this method, so the labels on
            ' the statements locate the failure in the log. Renumbering them changes what is
            ' logged.
            FTLog.Error(ex.Message, Erl)

        Finally
            ' Cleanup runs on every path: COM objects are released, the reader is closed if still
            ' open, and a forced collection runs unless NoGC is set.
            ReleaseComObject(selectDeletedItem)
            ReleaseComObject(tempTable)
            ReleaseComObject(tempRow)
            ReleaseComObject(MAPIUtils)

            selectDeletedItem = Nothing
            tempTable = Nothing
            Columns = Nothing
            Try
                If Not SQLReader Is Nothing AndAlso Not SQLReader.IsClosed Then
                    SQLReader.Close()
                End If
            Catch
            End Try
            SQLReader = Nothing
            SQLCommand = Nothing
            tempRow = Nothing
            MAPIUtils = Nothing
            Try
                If Not NoGC Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch
            End Try
        End Try
        ' The reported duration includes the cleanup and the forced collection.
        j = Environment.TickCount - i
        PerformanceOutput("SearchDeletes completed in " + j.ToString() + " ms.")

    End Sub

    '#######################################################
    Private Sub GetRowLeft(ByRef tempTableLeft As Redemption.MAPITable, ByRef tempRowLeft As System.Array)
        ' Fetches the next left row into tempRowLeft; the merge and drain loops treat Nothing as
        ' the end of the table. A failure is logged and rethrown as a generic exception, which
        ' ends SyncOutlookFolders through its Catch.
        Try
            If Not tempTableLeft Is Nothing Then
                tempRowLeft = tempTableLeft.GetRow
            Else
                Throw New Exception("tempTableLeft Is Nothing")
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in ClassSync_GetRowLeft()")
        End Try
    End Sub

    ''' <summary>
    ''' Right-side twin of GetRowLeft, with the same end-of-table and error behavior.
    ''' </summary>
    Private Sub GetRowRight(ByRef tempTableRight As Redemption.MAPITable, ByRef tempRowRight As System.Array)
        Try
            If Not tempTableRight Is Nothing Then
                tempRowRight = tempTableRight.GetRow
            Else
                Throw New Exception("tempTableRight Is Nothing")
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in ClassSync_GetRowRight()")
        End Try
    End Sub

#End Region

#Region "Define Folder Type"

    ''' <summary>
    ''' Builds the column and sort layout for the folder's DefaultItemType and returns the position
    ''' of each named column. Columns 0 to 2 are always the entry ID, modification time and subject.
    ''' From 3 on come the match keys, then named columns such as Sensitivity, Status, FilterDate,
    ''' MessageClass and UnRead, whose positions go into the dictionary. Columns, SortCriterias and
    ''' SortOrders are replaced through ByRef. A type with no Case leaves the arrays as passed and
    ''' returns only the three fixed keys.
    ''' </summary>
    Private Function DefineFolderType(ByRef Folder As Redemption.RDOFolder, ByRef Columns() As Integer, ByRef SortCriterias() As Integer, ByRef SortOrders() As Boolean, ByVal IsExchangeFolder As Boolean) As Dictionary(Of String, Integer)
        ' Next column index to fill. Each Case starts it at 3, after the three fixed columns.
        Dim tmpFilterName As Int16 = -1
        Dim NormalizedColumnIndexes As New Dictionary(Of String, Int32)
        NormalizedColumnIndexes.Add("EntryID", 0)
        NormalizedColumnIndexes.Add("LastModificationTime", 1)
        NormalizedColumnIndexes.Add("Subject", 2)

        ' Column 0's tag. Exchange folders use a different entry-ID property, and SearchDeletes
        ' makes the same choice.
        Dim EntryIDTag As Integer = &HFFF0102
        Try
            If IsExchangeFolder Then
                EntryIDTag = &H66700102
            End If

            ' In most Cases, sort slot k takes column k + 2, because columns 0 and 1 are not sort
            ' keys and slot 0 holds the subject. For the calendar, columns 3, 4, 5 and 6 map to
            ' slots 1 to 4, which fills SortCriterias(4) exactly.
            Select Case Folder.DefaultItemType
                Case 1
                    '#######################################################
                    '   Calendar
                    With SettingsFormSettings.Default
140:                    ReDim Columns(10)
150:                    ReDim SortCriterias(4)
160:                    Columns(NormalizedColumnIndexes("EntryID")) = EntryIDTag
170:                    Columns(NormalizedColumnIndexes("LastModificationTime")) = &H30080040
180:                    Columns(NormalizedColumnIndexes("Subject")) = &HE1D001F
190:                    SortCriterias(0) = &HE1D001F

200:                    If Not Folder Is Nothing Then
                            ' Named properties are resolved per folder with GetIDsFromNames and
                            ' Or-ed with a MAPI type code in the low word: &H40 for a time value,
                            ' &H1E for a string and 3 for a 32-bit integer.
                            tmpFilterName = 3
210:                        Columns(tmpFilterName) = Folder.GetIDsFromNames("{00062002-0000-0000-C000-000000000046}", 33293) Or &H40
220:                        SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)

                            tmpFilterName = tmpFilterName + 1
230:                        Columns(tmpFilterName) = Folder.GetIDsFromNames("{00062002-0000-0000-C000-000000000046}", 33294) Or &H40
240:                        SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)

                            'CompanyName
                            tmpFilterName = tmpFilterName + 1
                            ' For the calendar, CompanyName is column 5, Sensitivity 6, Status 7,
                            ' FilterDate 8, MessageClass 9 and UnRead 10, which fills Columns(10).
                            ' Only columns 2 to 4 take part in matching.
                            NormalizedColumnIndexes.Add("CompanyName", tmpFilterName)
250:                        Columns(tmpFilterName) = Folder.GetIDsFromNames("{00062002-0000-0000-C000-000000000046}", 33303) Or 3
260:                        SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)

                            ' Sensitivity
                            tmpFilterName = tmpFilterName + 1
                            NormalizedColumnIndexes.Add("Sensitivity", tmpFilterName)
255:                        Columns(tmpFilterName) = &H360003
256:                        SortCriterias(tmpFilterName - 2) = &H360003

                            ' Status
                            tmpFilterName = tmpFilterName + 1
                            ' Status and the columns after it get no sort slot.
                            NormalizedColumnIndexes.Add("Status", tmpFilterName)
258:                        Columns(tmpFilterName) = &HFFE0003

                            tmpFilterName = tmpFilterName + 1
                            NormalizedColumnIndexes.Add("FilterDate", tmpFilterName)
259:                        Columns(tmpFilterName) = Folder.GetIDsFromNames("{00062002-0000-0000-C000-000000000046}", 33334) Or &H40

                            tmpFilterName = tmpFilterName + 1
                            NormalizedColumnIndexes.Add("MessageClass", tmpFilterName)
261:                        Columns(tmpFilterName) = &H1A001E

                            tmpFilterName = tmpFilterName + 1
                            NormalizedColumnIndexes.Add("UnRead", tmpFilterName)
195:                        Columns(tmpFilterName) = &HE070003
                        Else
                            Throw New Exception("oTempItem Is Nothing")
                        End If
270:                    ReDim SortOrders(4)
                    End With
300:

                Case 2
                    '#######################################################
                    '   Contacts
                    With SettingsFormSettings.Default
                        ' Contacts use 16 columns, 0 to 15. Exchange folders sort on 6 keys and
                        ' other folders on 9, because some email and phone columns join the sort
                        ' only for non-Exchange folders.
                        ReDim Columns(15)
                        If IsExchangeFolder Then
342:                        ReDim SortCriterias(5)
                        Else
340:                        ReDim SortCriterias(8)
                        End If

350:                    Columns(NormalizedColumnIndexes("EntryID")) = EntryIDTag
360:                    Columns(NormalizedColumnIndexes("LastModificationTime")) = &H30080040
370:                    Columns(NormalizedColumnIndexes("Subject")) = &H3001001E
380:                    SortCriterias(0) = &HE1D001F

                        tmpFilterName = 3
390:                    Columns(tmpFilterName) = &H3A16001E
400:                    SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)
                        tmpFilterName = tmpFilterName + 1
                        'Email1Address
                        If Not Folder Is Nothing Then
                            NormalizedColumnIndexes.Add("Email1Address", tmpFilterName)
410:                        Columns(tmpFilterName) = Folder.GetIDsFromNames("{00062004-0000-0000-C000-000000000046}", 32899) Or &H1E
420:                        SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)
                            tmpFilterName = tmpFilterName + 1
                        Else
                            Throw New Exception("oTempItem Is Nothing")
                        End If
                        'Email2Address
                        NormalizedColumnIndexes.Add("Email2Address", tmpFilterName)
                        Columns(tmpFilterName) = Folder.GetIDsFromNames("{00062004-0000-0000-C000-000000000046}", 32915) Or &H1E
                        ' Exchange folders skip this sort slot, which is why the later Exchange
                        ' slots use larger offsets.
                        If Not IsExchangeFolder Then SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)
                        tmpFilterName = tmpFilterName + 1
                        'Email3Address
                        NormalizedColumnIndexes.Add("Email3Address", tmpFilterName)
                        Columns(tmpFilterName) = Folder.GetIDsFromNames("{00062004-0000-0000-C000-000000000046}", 32931) Or &H1E
                        If Not IsExchangeFolder Then SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)
                        tmpFilterName = tmpFilterName + 1
                        'BusinessTelephoneNumber
                        NormalizedColumnIndexes.Add("BusinessTelephoneNumber", tmpFilterName)
                        Columns(tmpFilterName) = &H3A08001E
                        If Not IsExchangeFolder Then
                            SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)
                        Else
                            ' For Exchange, column 7 goes to slot 3, right after the first email
                            ' column in slot 2; otherwise it goes to slot 5.
                            SortCriterias(tmpFilterName - 4) = Columns(tmpFilterName)
                        End If
                        tmpFilterName = tmpFilterName + 1
                        'Home2TelephoneNumber
                        NormalizedColumnIndexes.Add("Home2TelephoneNumber", tmpFilterName)
                        Columns(tmpFilterName) = &H3A09001E
                        If Not IsExchangeFolder Then SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)
                        tmpFilterName = tmpFilterName + 1
                        'MobileTelephoneNumber
                        NormalizedColumnIndexes.Add("MobileTelephoneNumber", tmpFilterName)
                        Columns(tmpFilterName) = &H3A1C001E
                        If Not IsExchangeFolder Then
                            SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)
                        Else
                            ' For Exchange, column 9 goes to slot 4; otherwise it goes to slot 7.
                            SortCriterias(tmpFilterName - 5) = Columns(tmpFilterName)
                        End If
                        tmpFilterName = tmpFilterName + 1
                        'CompanyName
                        NormalizedColumnIndexes.Add("CompanyName", tmpFilterName)
                        ' CompanyName at column 10 uses the same tag as column 3 but gets no sort
                        ' slot of its own.
                        Columns(tmpFilterName) = &H3A16001E
                        tmpFilterName = tmpFilterName + 1
                        NormalizedColumnIndexes.Add("Sensitivity", tmpFilterName)
425:                    Columns(tmpFilterName) = &H360003
                        ' Sensitivity at column 11 takes the last slot either way: 11 - 3 = 8 of 9
                        ' slots, or 11 - 6 = 5 of 6 slots for Exchange.
                        If Not IsExchangeFolder Then
426:                        SortCriterias(tmpFilterName - 3) = &H360003
                        Else
                            SortCriterias(tmpFilterName - 6) = Columns(tmpFilterName)
                        End If
                        tmpFilterName = tmpFilterName + 1

                        NormalizedColumnIndexes.Add("Status", tmpFilterName)
432:                    Columns(tmpFilterName) = &HFFE0003
                        tmpFilterName = tmpFilterName + 1

                        NormalizedColumnIndexes.Add("FilterDate", tmpFilterName)
433:                    Columns(tmpFilterName) = &H30080040
                        tmpFilterName = tmpFilterName + 1

                        NormalizedColumnIndexes.Add("MessageClass", tmpFilterName)
434:                    Columns(tmpFilterName) = &H1A001E
                        tmpFilterName = tmpFilterName + 1

                        NormalizedColumnIndexes.Add("UnRead", tmpFilterName)
436:                    Columns(tmpFilterName) = &HE070003
430:                    ReDim SortOrders(3)
                    End With
440:

                Case 3
                    '#######################################################
                    '   Tasks
                    With SettingsFormSettings.Default
                        ' For tasks, three named properties fill columns 3 to 5. Column 5 doubles
                        ' as CompanyName, and Status at column 7 reads the same named property
                        ' again.
                        ReDim Columns(10)
480:                    ReDim SortCriterias(4)
490:                    Columns(NormalizedColumnIndexes("EntryID")) = EntryIDTag
500:                    Columns(NormalizedColumnIndexes("LastModificationTime")) = &H30080040
510:                    Columns(NormalizedColumnIndexes("Subject")) = &HE1D001F
520:                    SortCriterias(0) = &HE1D001F

530:                    If Not Folder Is Nothing Then
                            tmpFilterName = 3
                            'StartDate
540:                        Columns(tmpFilterName) = Folder.GetIDsFromNames("{00062003-0000-0000-C000-000000000046}", 33029) Or &H40
550:                        SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)
                            tmpFilterName = tmpFilterName + 1

                            'EndDate
560:                        Columns(tmpFilterName) = Folder.GetIDsFromNames("{00062003-0000-0000-C000-000000000046}", 33028) Or &H40
570:                        SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)
                            tmpFilterName = tmpFilterName + 1

580:                        Columns(tmpFilterName) = Folder.GetIDsFromNames("{00062003-0000-0000-C000-000000000046}", 33025) Or 3
590:                        SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)
                            tmpFilterName = tmpFilterName + 1
                            ' CompanyName is recorded as the previous index, so for tasks it is
                            ' column 5 rather than a column of its own.
                            NormalizedColumnIndexes.Add("CompanyName", tmpFilterName - 1)
                            NormalizedColumnIndexes.Add("Sensitivity", tmpFilterName)
595:                        Columns(tmpFilterName) = &H360003
596:                        SortCriterias(tmpFilterName - 2) = &H360003
                            tmpFilterName = tmpFilterName + 1

                            NormalizedColumnIndexes.Add("Status", tmpFilterName)
598:                        Columns(tmpFilterName) = Folder.GetIDsFromNames("{00062003-0000-0000-C000-000000000046}", 33025) Or 3
                            tmpFilterName = tmpFilterName + 1

                            NormalizedColumnIndexes.Add("FilterDate", tmpFilterName)
599:                        Columns(tmpFilterName) = &H30080040
                            tmpFilterName = tmpFilterName + 1

                            NormalizedColumnIndexes.Add("MessageClass", tmpFilterName)
601:                        Columns(tmpFilterName) = &H1A001E
                            tmpFilterName = tmpFilterName + 1

                            NormalizedColumnIndexes.Add("UnRead", tmpFilterName)
603:                        Columns(tmpFilterName) = &HE070003
                        Else
                            Throw New Exception("oTempItem Is Nothing")
                        End If

600:                    ReDim SortOrders(4)
                    End With
610:

                Case 4
                    '#######################################################
                    '   Journal
635:                With SettingsFormSettings.Default
640:                    ReDim Columns(10)
650:                    ReDim SortCriterias(4)
660:                    Columns(NormalizedColumnIndexes("EntryID")) = EntryIDTag
670:                    Columns(NormalizedColumnIndexes("LastModificationTime")) = &H30080040
680:                    Columns(NormalizedColumnIndexes("Subject")) = &HE1D001F
690:                    SortCriterias(0) = &HE1D001F

                        ' Journal follows the tasks layout. Column 5 is a string named property
                        ' that doubles as CompanyName, and FilterDate at column 8 reuses the named
                        ' property of column 3.
                        If Not Folder Is Nothing Then
                            tmpFilterName = 3
                            'StartDate
700:                        Columns(tmpFilterName) = Folder.GetIDsFromNames("{0006200A-0000-0000-C000-000000000046}", 34566) Or &H40
710:                        SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)
                            tmpFilterName = tmpFilterName + 1
                            'DueDate
720:                        Columns(tmpFilterName) = Folder.GetIDsFromNames("{0006200A-0000-0000-C000-000000000046}", 34568) Or &H40
730:                        SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)
                            tmpFilterName = tmpFilterName + 1
740:                        Columns(tmpFilterName) = Folder.GetIDsFromNames("{0006200A-0000-0000-C000-000000000046}", 34560) Or &H1E
750:                        SortCriterias(tmpFilterName - 2) = Columns(tmpFilterName)
                            tmpFilterName = tmpFilterName + 1
                            NormalizedColumnIndexes.Add("CompanyName", tmpFilterName - 1)
                            NormalizedColumnIndexes.Add("Sensitivity", tmpFilterName)
755:                        Columns(tmpFilterName) = &H360003
757:                        SortCriterias(tmpFilterName - 2) = &H360003
                            tmpFilterName = tmpFilterName + 1

                            NormalizedColumnIndexes.Add("Status", tmpFilterName)
762:                        Columns(tmpFilterName) = &HFFE0003
                            tmpFilterName = tmpFilterName + 1

                            NormalizedColumnIndexes.Add("FilterDate", tmpFilterName)
763:                        Columns(tmpFilterName) = Folder.GetIDsFromNames("{0006200A-0000-0000-C000-000000000046}", 34566) Or &H40
                            tmpFilterName = tmpFilterName + 1

                            NormalizedColumnIndexes.Add("MessageClass", tmpFilterName)
764:                        Columns(tmpFilterName) = &H1A001E
                            tmpFilterName = tmpFilterName + 1

                            NormalizedColumnIndexes.Add("UnRead", tmpFilterName)
765:                        Columns(tmpFilterName) = &HE070003
                        Else
                            Throw New Exception("oTempItem Is Nothing")
                        End If
760:                    ReDim SortOrders(4)
                    End With
770:

                ' Notes have nine columns and no match key beyond the subject. CompanyName at 3
                ' holds the same tag as the subject column, and sorting uses two criteria with two
                ' explicit orders.
                Case 5
                    '#######################################################
                    '   Notes
780:                ReDim Columns(8)
790:                ReDim SortCriterias(1)
800:                Columns(NormalizedColumnIndexes("EntryID")) = EntryIDTag
810:                Columns(NormalizedColumnIndexes("LastModificationTime")) = &H30080040
820:                Columns(NormalizedColumnIndexes("Subject")) = &HE1D001F

                    NormalizedColumnIndexes.Add("CompanyName", 3)
824:                Columns(3) = &HE1D001F

                    NormalizedColumnIndexes.Add("Sensitivity", 4)
825:                Columns(4) = &H360003

                    NormalizedColumnIndexes.Add("Status", 5)
828:                Columns(5) = &HFFE0003

                    NormalizedColumnIndexes.Add("FilterDate", 6)
829:                Columns(6) = &H30080040

                    NormalizedColumnIndexes.Add("MessageClass", 7)
831:                Columns(7) = &H1A001E

                    NormalizedColumnIndexes.Add("UnRead", 8)
822:                Columns(8) = &HE070003

830:                SortCriterias(0) = &H1000001E
                    SortCriterias(1) = &H360003

840:                SortOrders = New Boolean() {False, False}
850:

                Case 0
                    '#######################################################
                    '   Mail
                    With SettingsFormSettings.Default
880:                    ReDim Columns(10)
890:                    ReDim SortCriterias(4)
900:                    Columns(NormalizedColumnIndexes("EntryID")) = EntryIDTag
910:                    Columns(NormalizedColumnIndexes("LastModificationTime")) = &H30080040
920:                    Columns(NormalizedColumnIndexes("Subject")) = &HE1D001F
930:                    SortCriterias(0) = &HE1D001F

                        ' Mail uses only fixed tags, no named properties. CompanyName points at
                        ' column 4, which is also a match column, and To sits at column 5.
                        tmpFilterName = 3
940:                    Columns(tmpFilterName) = &HC1F001E
950:                    SortCriterias(tmpFilterName - 2) = &HC1F001E
                        tmpFilterName = tmpFilterName + 1

960:                    Columns(tmpFilterName) = &H390040
970:                    SortCriterias(tmpFilterName - 2) = &H390040
                        tmpFilterName = tmpFilterName + 1

                        NormalizedColumnIndexes.Add("CompanyName", tmpFilterName - 1)
                        NormalizedColumnIndexes.Add("To", tmpFilterName)
                        Columns(tmpFilterName) = &HE04001E
                        SortCriterias(tmpFilterName - 2) = &HE04001E
                        tmpFilterName = tmpFilterName + 1

                        NormalizedColumnIndexes.Add("Sensitivity", tmpFilterName)
975:                    Columns(tmpFilterName) = &H360003
977:                    SortCriterias(tmpFilterName - 2) = &H360003
                        tmpFilterName = tmpFilterName + 1

                        NormalizedColumnIndexes.Add("Status", tmpFilterName)
981:                    Columns(tmpFilterName) = &HFFE0003
                        tmpFilterName = tmpFilterName + 1

                        NormalizedColumnIndexes.Add("FilterDate", tmpFilterName)
982:                    Columns(tmpFilterName) = &HE060040
                        tmpFilterName = tmpFilterName + 1

                        NormalizedColumnIndexes.Add("MessageClass", tmpFilterName)
983:                    Columns(tmpFilterName) = &H1A001E
                        tmpFilterName = tmpFilterName + 1

                        NormalizedColumnIndexes.Add("UnRead", tmpFilterName)
985:                    Columns(tmpFilterName) = &HE070003
980:                    ReDim SortOrders(3)
                    End With
990:

                ' Posts follow the mail layout except for the tag in column 4.
                Case 6
                    '#######################################################
                    '   Posts
                    With SettingsFormSettings.Default
1110:                   ReDim Columns(10)
1120:                   ReDim SortCriterias(4)
1130:                   Columns(NormalizedColumnIndexes("EntryID")) = EntryIDTag
1140:                   Columns(NormalizedColumnIndexes("LastModificationTime")) = &H30080040
1150:                   Columns(NormalizedColumnIndexes("Subject")) = &HE1D001F
1160:                   SortCriterias(0) = &HE1D001F

1170:                   tmpFilterName = 3
1190:                   Columns(tmpFilterName) = &HC1F001E
1200:                   SortCriterias(tmpFilterName - 2) = &HC1F001E
1210:                   tmpFilterName = tmpFilterName + 1
1230:                   Columns(tmpFilterName) = &H30070040
1240:                   SortCriterias(tmpFilterName - 2) = &H30070040
1250:                   tmpFilterName = tmpFilterName + 1
                        NormalizedColumnIndexes.Add("CompanyName", tmpFilterName - 1)
                        NormalizedColumnIndexes.Add("To", tmpFilterName)
                        Columns(tmpFilterName) = &HE04001E
                        SortCriterias(tmpFilterName - 2) = &HE04001E
                        tmpFilterName = tmpFilterName + 1

                        NormalizedColumnIndexes.Add("Sensitivity", tmpFilterName)
1255:                   Columns(tmpFilterName) = &H360003
1257:                   SortCriterias(tmpFilterName - 2) = &H360003
                        tmpFilterName = tmpFilterName + 1

                        NormalizedColumnIndexes.Add("Status", tmpFilterName)
1262:                   Columns(tmpFilterName) = &HFFE0003
                        tmpFilterName = tmpFilterName + 1

                        NormalizedColumnIndexes.Add("FilterDate", tmpFilterName)
1264:                   Columns(tmpFilterName) = &H30080040
                        tmpFilterName = tmpFilterName + 1

                        NormalizedColumnIndexes.Add("MessageClass", tmpFilterName)
1265:                   Columns(tmpFilterName) = &H1A001E
                        tmpFilterName = tmpFilterName + 1

                        NormalizedColumnIndexes.Add("UnRead", tmpFilterName)
1267:                   Columns(tmpFilterName) = &HE070003
1260:                   ReDim SortOrders(3)
                    End With
            End Select

        Catch ex As Exception
            ' Errors are logged and rethrown as a generic exception. SyncOutlookFolders then logs
            ' that message and gives up on the folder.
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in ClassSync_DefineFolderType()")

        Finally
        End Try
        Return NormalizedColumnIndexes
    End Function

#End Region

#Region "Equal Items"

    ''' <summary>
    ''' Classifies a pair of rows whose compared columns all matched, using tblItems lookups by the
    ''' left ID and by the right ID. If both are found, each side's item is queued as modified when
    ''' its time is later than its stored time or its unread state differs. If only one is found,
    ''' the other side's item is queued as new. If neither is found, a new ClassPair is queued.
    ''' Direction 1 skips right-side queuing and 2 skips left-side queuing, but the return value
    ''' does not change.
    ''' </summary>
    Private Function EqualsItems(ByVal StoreID As String, ByVal SyncDirection As Int16, ByRef LeftEntryID As String, ByRef LeftLastModTime As System.DateTime, _
                                 ByRef RightEntryID As String, ByRef RightLastModTime As System.DateTime, ByVal LeftSubject As String, ByVal RightSubject As String, _
                                 ByVal FolderID As Long, ByVal FolderLeftEntryID As String, ByVal FolderRightEntryID As String, _
                                 ByVal SensitivityLeft As Long, ByVal SensitivityRight As Long, _
                                 ByRef CategoriesLeft() As Object, ByRef CategoriesRight() As Object, _
                                 ByVal FilterDateLeft As System.DateTime, ByVal FilterDateRight As System.DateTime, ByVal IfConflict As Boolean, Optional ByVal Status As Long = -1, Optional ByVal LeftCompanyName As String = "", Optional ByVal RightCompanyName As String = "", Optional ByVal MessageClassLeft As String = "", Optional ByVal MessageClassRight As String = "", Optional ByVal UnReadLeft As Int16 = Nothing, Optional ByVal UnReadRight As Int16 = Nothing) As Integer

        '0 - equal
        '1 - new in right collection
        '2 - new in left collection
        '3 - the same items do not exist

        Dim hasPairLeft As Boolean = False
        ' The RealValue variables hold what tblItems stores for the partner. The left-ID lookup
        ' fills the Right* ones and the right-ID lookup fills the Left* ones.
        Dim LeftEntryIDRealValue As String = ""
        Dim hasPairRight As Boolean
        Dim LeftSubjectRealValue As String = ""
        Dim RightCompanyNameRealValue As String = ""
        hasPairRight = False
        Dim RightEntryIDRealValue As String = ""
        Dim RightSubjectRealValue As String = ""
        Dim LeftCompanyNameRealValue As String = ""
        ' RightLastModTimeRealValue ends up with the stored LastModificationTime1 from the left-ID
        ' lookup, and LeftLastModTimeRealValue with the stored LastModificationTime2 from the
        ' right-ID lookup. Each side's current time is therefore compared with its own stored
        ' time.
        Dim RightLastModTimeRealValue As System.DateTime
        Dim LeftLastModTimeRealValue As System.DateTime

        Dim UnReadLeftRealValue As Int16
        Dim UnReadRightRealValue As Int16

        Dim tmpItem As ClassItem

        ' Both lookups rethrow after logging. The Catch below then lets the function end with its
        ' default return of 0.
        Try
            ' Is there pair for tmpRowLeft
100:        GetTempDataLeft(LeftEntryID, hasPairLeft, RightEntryIDRealValue, RightSubjectRealValue, RightLastModTimeRealValue, FolderID, RightCompanyNameRealValue, UnReadRightRealValue, UnReadRight)

            ' Is there pair for tempRowRight
120:        GetTempDataRight(RightEntryID, hasPairRight, LeftEntryIDRealValue, LeftSubjectRealValue, LeftLastModTimeRealValue, FolderID, LeftCompanyNameRealValue, UnReadLeftRealValue, UnReadLeft)

            '##########################################################################################################
130:        If hasPairLeft And hasPairRight Then 'has pair
                ' Comparing the modifications
                If Not SyncDirection = 1 Then

140:                If RightLastModTime > LeftLastModTimeRealValue Or Not UnReadRight = UnReadRightRealValue Then
150:                    tmpItem = New ClassItem(FilterHash)

160:                    If Not tmpItem Is Nothing Then
170:                        With tmpItem
180:                            .EntryID = RightEntryID
185:                            .PairEntryID = LeftEntryID
190:                            .RightSubject = RightSubject
192:                            .RightCompanyName = RightCompanyName
195:                            .LeftSubject = LeftSubjectRealValue
197:                            .LeftCompanyName = LeftCompanyNameRealValue
200:                            .LastModified = RightLastModTime
210:                            .FolderID = FolderID
220:                            .FolderLeftEntryID = FolderLeftEntryID
230:                            .FolderRightEntryID = FolderRightEntryID
235:                            .Sensitivity = SensitivityRight
240:                            .Categories = CategoriesRight
245:                            .UnRead = UnReadRight
250:                            .MessageClass = MessageClassRight
                                .StoreID = StoreID
                            End With
                        Else
                            Throw New Exception("tmpItem Is Nothing")
                        End If

                        ' Add New Item to the ModifiedItemsRightCollection
365:                    AddModifiedRightItem(LeftEntryID, RightEntryID, RightLastModTime, tmpItem, SettingsFormSettings.Default.IfConflict)
                        tmpItem = Nothing
                    End If
                End If

                ' The right side was checked first. Example: right changed at 11:00 and left at
                ' 12:00, both later than stored. The right item is queued first;
                ' AddModifiedLeftItem then finds it, and with the conflict flag 0 the later left
                ' change replaces it. A left time of 10:00 would leave the right entry in place.
                If Not SyncDirection = 2 Then
260:                If LeftLastModTime > RightLastModTimeRealValue Or Not UnReadLeft = UnReadLeftRealValue Then
270:                    tmpItem = New ClassItem(FilterHash)
280:                    If Not tmpItem Is Nothing Then
290:                        With tmpItem
300:                            .EntryID = LeftEntryID
305:                            .PairEntryID = RightEntryID
310:                            .LeftSubject = LeftSubject
312:                            .LeftCompanyName = LeftCompanyName
315:                            .RightSubject = RightSubjectRealValue
317:                            .RightCompanyName = RightCompanyNameRealValue
320:                            .LastModified = LeftLastModTime
330:                            .FolderID = FolderID
340:                            .FolderLeftEntryID = FolderLeftEntryID
350:                            .FolderRightEntryID = FolderRightEntryID
355:                            .Sensitivity = SensitivityLeft
360:                            .Categories = CategoriesLeft
361:                            .UnRead = UnReadLeft
363:                            .MessageClass = MessageClassLeft
                                .StoreID = StoreID
                            End With
                        Else
                            Throw New Exception("tmpItem Is Nothing")
                        End If
                        ' Add New Item to the ModifiedItemsLeftCollection
362:                    AddModifiedLeftItem(LeftEntryID, RightEntryID, LeftLastModTime, tmpItem, CLng(IfConflict))
380:                    tmpItem = Nothing
                    End If
                End If ' Not SyncDirection = 2
                ' Returned whether or not anything was queued, so the caller advances both rows.
                Return 0 ' Items equal
            ElseIf hasPairRight And Not hasPairLeft Then
                ' New item in the new items collection
                If Not SyncDirection = 2 Then
400:                tmpItem = New ClassItem(FilterHash)
410:                If Not tmpItem Is Nothing Then
420:                    With tmpItem
430:                        .EntryID = LeftEntryID
440:                        .LeftSubject = LeftSubject
442:                        .LeftCompanyName = LeftCompanyName
450:                        .LastModified = LeftLastModTime
460:                        .FolderID = FolderID
470:                        .FolderLeftEntryID = FolderLeftEntryID
480:                        .FolderRightEntryID = FolderRightEntryID
485:                        .MessageClass = MessageClassLeft
                            ' The left item is queued as new for the right side under its own
                            ' entry ID. Returning 1 keeps the right row current for the next left
                            ' row.
                            .StoreID = StoreID
                        End With
                    Else
                        Throw New Exception("tmpItem Is Nothing")
                    End If
490:                AddNewItem(tmpItem, NewItemsRightCollection, LeftEntryID)
                    tmpItem = Nothing
                End If
510:            Return 1 ' New Left Record added to the right collection
            ElseIf hasPairLeft And Not hasPairRight Then
                ' The left ID is stored but the right one is not, so the right item is new and is
                ' queued for the left side unless the direction is 1. Returning 2 advances only
                ' the right cursor.
                If Not SyncDirection = 1 Then
530:                tmpItem = New ClassItem(FilterHash)
540:                If Not tmpItem Is Nothing Then
550:                    With tmpItem
560:                        .EntryID = RightEntryID
570:                        .RightSubject = RightSubject
572:                        .RightCompanyName = RightCompanyName
580:                        .LastModified = RightLastModTime
590:                        .FolderID = FolderID
600:                        .FolderLeftEntryID = FolderLeftEntryID
610:                        .FolderRightEntryID = FolderRightEntryID
615:                        .MessageClass = MessageClassRight
                            .StoreID = StoreID
                        End With
                    Else
                        Throw New Exception("tmpItem Is Nothing")
                    End If

620:                AddNewItem(tmpItem, NewItemsLeftCollection, RightEntryID)
                    tmpItem = Nothing
                End If
650:            Return 2
            ElseIf Not hasPairLeft And Not hasPairRight Then
                ' Neither ID is stored. Rows that match on every compared column become a new pair
                ' regardless of direction, with UnRead chosen by SetUnRead.
                Dim tempPair As ClassPair
670:            tempPair = New ClassPair(FilterHash)
680:            If Not tempPair Is Nothing Then
690:                With tempPair
710:                    .LeftEntryID = LeftEntryID
720:                    .RightEntryID = RightEntryID
730:                    .LeftLastModified = LeftLastModTime
740:                    .RightLastModified = RightLastModTime
750:                    .LeftSubject = LeftSubject
752:                    .LeftCompanyName = LeftCompanyName
760:                    .RightSubject = RightSubject
762:                    .RightCompanyName = RightCompanyName
770:                    .FolderID = FolderID
775:                    .PrivateLeft = SensitivityLeft
777:                    .PrivateRight = SensitivityRight
779:                    .UnRead = If(SetUnRead(SyncDirection, UnReadLeft, UnReadRight), 1, 0)
782:                    .MessageClass = MessageClassLeft
                        .FolderLeftEntryID = FolderLeftEntryID
                        .FolderRightEntryID = FolderRightEntryID
                        .StoreID = StoreID
                    End With
                Else
                    Throw New Exception("tempPair Is Nothing")
                End If

780:            AddNewPair(tempPair)
                tempPair = Nothing
800:            Return 3 ' New Pair has been added to the Pair Lists
            End If

        Catch ex As Exception
            ' After logging, the function returns 0, which the caller treats as a finished pair
            ' and advances both rows.
            FTLog.Error(ex.Message)
        Finally
            tmpItem = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Chooses which side's unread value a new pair keeps: directions 0 and 2 use the left value
    ''' and 1 the right, with any non-zero value meaning True. Any other direction falls through and
    ''' returns False. Example: direction 1 with left 1 and right 0 gives False, which is stored as
    ''' 0.
    ''' </summary>
    Private Function SetUnRead(ByVal SyncDirection As Int16, ByVal UnReadLeft As Int16, ByVal UnReadRight As Int16) As Boolean
        Try
            Select Case SyncDirection
                Case 0 : Return UnReadLeft <> 0
                Case 1 : Return UnReadRight <> 0
                Case 2 : Return UnReadLeft <> 0
            End Select
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds the pair under its left entry ID unless either entry ID is already a key, so a pair
    ''' that overlaps an existing one on either side is dropped. Add failures are swallowed.
    ''' </summary>
    Private Sub AddNewPair(ByRef tempPair As ClassPair)
        Try
800:        If Not NewPairsCollection Is Nothing Then
                Try
                    If Not NewPairsCollection.Contains(tempPair.LeftEntryID) And Not NewPairsCollection.Contains(tempPair.RightEntryID) Then
810:                    NewPairsCollection.Add(tempPair, tempPair.LeftEntryID)
                    End If
                Catch
                End Try
            Else
                Throw New Exception("NewPairsCollection Is Nothing")
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the item under EntryID unless that key already exists, so the first item queued for an
    ''' ID wins. Add failures are swallowed.
    ''' </summary>
    Private Sub AddNewItem(ByRef tmpItem As ClassItem, ByRef Collection As Microsoft.VisualBasic.Collection, ByVal EntryID As String)
        Try
510:        If Not Collection Is Nothing Then
                Try
                    If Not Collection.Contains(EntryID) Then
520:                    Collection.Add(tmpItem, EntryID)
                    End If
                Catch
                End Try
            Else
                Throw New Exception("Collection Is Nothing")
            End If
            ' Sleep(0) gives up the rest of the time slice to other ready threads after each add.
            System.Threading.Thread.Sleep(0)
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Queues a right-side modification keyed by RightEntryID. If the left partner is already
    ''' queued as modified, the right item replaces it only when its time is later and IfConflict is
    ''' 0; otherwise the left entry stays and the right item is dropped. Example: left queued at
    ''' 10:00 and right modified at 11:00 with IfConflict 0, so the left entry is removed and the
    ''' right one added.
    ''' </summary>
    Private Sub AddModifiedRightItem(ByVal LeftEntryID As String, ByVal RightEntryID As String, ByVal RightLastModTime As System.DateTime, ByRef tmpItem As ClassItem, ByVal IfConflict As Long)
        Dim tmpExternItem As ClassItem = Nothing
        Try
240:        If Not ModifiedItemsRightCollection Is Nothing Then

                ' ModifiedItemsLeftCollection is keyed by left entry IDs, so this finds a pending
                ' change to the partner.
                If ModifiedItemsLeftCollection.Contains(LeftEntryID) Then
245:                If RightLastModTime > ModifiedItemsLeftCollection(LeftEntryID).LastModified Then
247:                    If IfConflict = 0 Then
                            Try
375:                            ModifiedItemsLeftCollection.Remove(LeftEntryID)
                            Catch
                            End Try
                            Try
360:                            If Not ModifiedItemsRightCollection.Contains(RightEntryID) Then
370:                                ModifiedItemsRightCollection.Add(tmpItem, RightEntryID)
                                End If
                            Catch
                            End Try
                        End If
                    End If
                Else
                    ' With no pending left change, the right item is added unless one is already
                    ' queued under this ID.
                    Try
                        If Not ModifiedItemsRightCollection.Contains(RightEntryID) Then
250:                        ModifiedItemsRightCollection.Add(tmpItem, RightEntryID)
                        End If
                    Catch
                    End Try
                End If
            Else
                Throw New Exception("ModifiedItemsRightCollection Is Nothing")
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            tmpExternItem = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of AddModifiedRightItem. A pending right change is replaced only by a later left time
    ''' when IfConflict is 0; without one, the left item is simply added.
    ''' </summary>
    Private Sub AddModifiedLeftItem(ByVal LeftEntryID As String, ByVal RightEntryID As String, ByVal LeftLastModTime As System.DateTime, ByRef tmpItem As ClassItem, ByVal IfConflict As Long)
        Dim tmpExternItem As ClassItem = Nothing
        Try
360:        If Not ModifiedItemsLeftCollection Is Nothing Then

                If ModifiedItemsRightCollection.Contains(RightEntryID) Then
                    If LeftLastModTime > ModifiedItemsRightCollection(RightEntryID).LastModified Then
                        If IfConflict = 0 Then
                            Try
367:                            ModifiedItemsRightCollection.Remove(RightEntryID)
                            Catch
                            End Try
                            Try
364:                            If Not ModifiedItemsLeftCollection.Contains(LeftEntryID) Then
365:                                ModifiedItemsLeftCollection.Add(tmpItem, LeftEntryID)
                                End If
                            Catch
                            End Try
                        End If
                    End If
                Else
                    Try
                        If Not ModifiedItemsLeftCollection.Contains(LeftEntryID) Then
377:                        ModifiedItemsLeftCollection.Add(tmpItem, LeftEntryID)
                        End If
                    Catch
                    End Try
                End If
            Else
                Throw New Exception("ModifiedItemsLeftCollection Is Nothing")
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            tmpExternItem = Nothing
        End Try

    End Sub

#End Region

#Region "Left and Right Bigger"

    ''' <summary>
    ''' Handles a right row that has no counterpart at the left cursor. If tblItems stores the right
    ''' ID, the item is queued as modified when its time is later than the stored
    ''' LastModificationTime2 or its unread state differs from the stored one, with the stored left
    ''' ID used for conflict checks. Otherwise it is queued as a new item for the left side. Errors
    ''' are logged, not thrown.
    ''' </summary>
    Private Sub LeftBigger(ByVal StoreID As String, _
                           ByRef RightEntryID As String, ByRef RightLastModTime As System.DateTime, _
                           ByRef RightSubject As String, ByVal FolderID As Long, ByVal FolderLeftEntryID As String, ByVal FolderRightEntryID As String, ByVal Sensitivity As Long, ByRef Categories() As Object, _
                           ByVal FilterDate As System.DateTime, ByVal IfConflict As Boolean, Optional ByVal Status As Long = -1, Optional ByVal RightCompanyName As String = "", Optional ByVal MessageClass As String = "", _
                           Optional ByVal UnReadRight As Int16 = Nothing)

        Dim hasPairRight As Boolean = False
        Dim LeftEntryIDRealValue As String = ""
        Dim LeftLastModTimeRealValue As System.DateTime
        Dim LeftSubjectRealValue As String = ""
        Dim LeftCompanyNameRealValue As String = ""
        Dim tmpItem As ClassItem
        Dim tmpExternItem As ClassItem = Nothing
        Dim UnReadLeftRealValue As Int16
        Try
            ' Is there pair for tempRowRight
100:        GetTempDataRight(RightEntryID, hasPairRight, LeftEntryIDRealValue, LeftSubjectRealValue, LeftLastModTimeRealValue, FolderID, LeftCompanyNameRealValue, UnReadLeftRealValue, UnReadRight)
110:        If hasPairRight Then
120:            If RightLastModTime > LeftLastModTimeRealValue Or Not UnReadRight = UnReadLeftRealValue Then
130:                tmpItem = New ClassItem(FilterHash)
140:                If Not tmpItem Is Nothing Then
150:                    With tmpItem
160:                        .EntryID = RightEntryID
165:                        .PairEntryID = LeftEntryIDRealValue
170:                        .RightSubject = RightSubject
172:                        .RightCompanyName = RightCompanyName
175:                        .LeftSubject = LeftSubjectRealValue
177:                        .LeftCompanyName = LeftCompanyNameRealValue
180:                        .LastModified = RightLastModTime
190:                        .FolderID = FolderID
200:                        .FolderLeftEntryID = FolderLeftEntryID
210:                        .FolderRightEntryID = FolderRightEntryID
215:                        .Sensitivity = Sensitivity
220:                        .Categories = Categories
230:                        .MessageClass = MessageClass
                            .StoreID = StoreID
                        End With
                    Else
                        Throw New Exception("tmpItem Is Nothing")
                    End If

                    ' Add New Item to the ModifiedItemsRightCollection
365:                AddModifiedRightItem(LeftEntryIDRealValue, RightEntryID, RightLastModTime, tmpItem, CLng(IfConflict))
245:                tmpItem = Nothing
                End If
            Else
250:            tmpItem = New ClassItem(FilterHash)
260:            If Not tmpItem Is Nothing Then
270:                With tmpItem
280:                    .EntryID = RightEntryID
290:                    .RightSubject = RightSubject
292:                    .RightCompanyName = RightCompanyName
300:                    .LastModified = RightLastModTime
310:                    .FolderID = FolderID
320:                    .FolderLeftEntryID = FolderLeftEntryID
330:                    .FolderRightEntryID = FolderRightEntryID
340:                    .MessageClass = MessageClass
                        .StoreID = StoreID
                    End With
                Else
                    Throw New Exception("tmpItem Is Nothing")
                End If

350:            AddNewItem(tmpItem, NewItemsLeftCollection, RightEntryID)
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            tmpItem = Nothing
            tmpExternItem = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the tblItems row whose EntryID2 is RightEntryID within this FolderID. When found,
    ''' it returns EntryID1, LastModificationTime2, Subject1, CompanyName1 and UnRead through ByRef
    ''' and sets HasPair1. Only the first matching row is read; without a match the outputs keep the
    ''' caller's values. Stored times are FILETIME integers converted with FromFileTimeUtc. Errors
    ''' are logged and rethrown.
    ''' </summary>
    Private Sub GetTempDataRight(ByVal RightEntryID As String, ByRef HasPair1 As Boolean, ByRef EntryID1 As String, ByRef Subject1 As String, ByRef LastModificationTime1 As System.DateTime, ByVal FolderID As Long, ByRef CompanyName1 As String, ByRef UnRead As Int16, ByVal UnReadReal As Int16)
        Dim SQLCommand As New SQLiteCommand
        Dim SQLReader As SQLiteDataReader
        Try
            ' The connection is opened on demand and left open for the next lookup.
            If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then
                FTDbHelper.SQLConnection.Open()
            End If

            If Not FTDbHelper.SQLConnection Is Nothing Then
100:            SQLCommand = FTDbHelper.SQLConnection.CreateCommand()
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If Not SQLCommand Is Nothing Then
110:            SQLCommand.CommandText = "SELECT EntryID1, LastModificationTime2, Subject1, CompanyName1, UnRead, ID FROM tblItems WHERE (EntryID2 = @EntryID2) AND FolderID = " & FolderID
                ' The entry ID is bound as a parameter, while FolderID is concatenated into the
                ' text.
                SQLCommand.Parameters.AddWithValue("@EntryID2", RightEntryID)
120:            SQLReader = SQLCommand.ExecuteReader
125:            SQLCommand.Dispose()
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            If Not SQLReader Is Nothing Then
130:            With SQLReader
140:                If .Read Then
150:                    EntryID1 = .GetString(0)
160:                    LastModificationTime1 = DateTime.FromFileTimeUtc(.GetInt64(1))
165:                    Subject1 = FTDbProvider.GetString(.GetValue(2))
167:                    CompanyName1 = FTDbProvider.GetString(.GetValue(3))
168:                    UnRead = .GetInt16(4)
170:                    HasPair1 = True
                    End If
                End With
180:            SQLReader.Close()
            Else
                Throw New Exception("SQLReader Is Nothing")
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in ClassSync_GetTempDataLeft()")
        Finally
            SQLReader = Nothing
            SQLCommand = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of LeftBigger for a left row with no counterpart at the right cursor. A stored left
    ''' ID makes it a modification candidate, checked against the stored LastModificationTime1 and
    ''' UnRead; otherwise it is queued as new for the right side.
    ''' </summary>
    Private Sub RightBigger(ByVal StoreID As String, ByRef LeftEntryID As String, ByRef LeftLastModTime As System.DateTime, ByRef LeftSubject As String, ByVal FolderID As Long, ByVal FolderLeftEntryID As String, ByVal FolderRightEntryID As String, ByVal Sensitivity As Long, ByRef Categories() As Object, _
                            ByVal FilterDate As System.DateTime, ByVal IfConflict As Boolean, Optional ByVal Status As Long = -1, Optional ByVal LeftCompanyName As String = "", Optional ByVal MessageClass As String = "", Optional ByVal UnReadLeft As Int16 = Nothing)

        Dim hasPairLeft As Boolean = False
        Dim RightEntryIDRealValue As String = ""
        Dim RightLastModTimeRealValue As System.DateTime
        Dim RightSubjectRealValue As String = ""
        Dim RightCompanyNameRealValue As String = ""
        Dim tmpItem As ClassItem
        Dim tmpExternItem As ClassItem = Nothing
        Dim UnReadRightRealValue As Int16
        Try
            ' Is there pair for tempRowLeft
100:        GetTempDataLeft(LeftEntryID, hasPairLeft, RightEntryIDRealValue, RightSubjectRealValue, RightLastModTimeRealValue, FolderID, RightCompanyNameRealValue, UnReadRightRealValue, UnReadLeft)
110:        If hasPairLeft Then
120:            If LeftLastModTime > RightLastModTimeRealValue Or Not UnReadRightRealValue = UnReadLeft Then
130:                tmpItem = New ClassItem(FilterHash)
140:                If Not tmpItem Is Nothing Then
150:                    With tmpItem
160:                        .EntryID = LeftEntryID
165:                        .PairEntryID = RightEntryIDRealValue
170:                        .LeftSubject = LeftSubject
172:                        .LeftCompanyName = LeftCompanyName
175:                        .RightSubject = RightSubjectRealValue
177:                        .RightCompanyName = RightCompanyNameRealValue
180:                        .LastModified = LeftLastModTime
190:                        .FolderID = FolderID
200:                        .FolderLeftEntryID = FolderLeftEntryID
210:                        .FolderRightEntryID = FolderRightEntryID
215:                        .Sensitivity = Sensitivity
220:                        .Categories = Categories
230:                        .MessageClass = MessageClass
                            .StoreID = StoreID
                        End With
                    Else
                        Throw New Exception("tmpItem Is Nothing")
                    End If

                    ' Add New Item to the ModifiedItemsLeftCollection
360:                AddModifiedLeftItem(LeftEntryID, RightEntryIDRealValue, LeftLastModTime, tmpItem, CLng(IfConflict))
240:                tmpItem = Nothing
                End If
            Else
250:            tmpItem = New ClassItem(FilterHash)
260:            If Not tmpItem Is Nothing Then
270:                With tmpItem
280:                    .EntryID = LeftEntryID
290:                    .LeftSubject = LeftSubject
292:                    .LeftCompanyName = LeftCompanyName
300:                    .LastModified = LeftLastModTime
310:                    .FolderID = FolderID
320:                    .FolderLeftEntryID = FolderLeftEntryID
330:                    .FolderRightEntryID = FolderRightEntryID
340:                    .MessageClass = MessageClass
                        .StoreID = StoreID
                    End With
                Else
                    Throw New Exception("tmpItem Is Nothing")
                End If
350:            AddNewItem(tmpItem, NewItemsRightCollection, LeftEntryID)
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            tmpExternItem = Nothing
            tmpItem = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of GetTempDataRight keyed on EntryID1, returning EntryID2, LastModificationTime1,
    ''' Subject2, CompanyName2 and UnRead. The time parameter is named for side 2 but receives the
    ''' side-1 column.
    ''' </summary>
    Private Sub GetTempDataLeft(ByVal LeftEntryID As String, ByRef HasPair2 As Boolean, ByRef EntryID2 As String, ByRef Subject2 As String, ByRef LastModificationTime2 As System.DateTime, ByVal FolderID As Long, ByRef CompanyName2 As String, ByRef UnRead As Int16, ByVal UnReadReal As Int16)
        Dim SQLCommand As New SQLiteCommand
        Dim SQLReader As SQLiteDataReader
        Try
            If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then
                FTDbHelper.SQLConnection.Open()
            End If

            If Not FTDbHelper.SQLConnection Is Nothing Then
100:            SQLCommand = FTDbHelper.SQLConnection.CreateCommand()
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If Not SQLCommand Is Nothing Then
220:            SQLCommand.CommandText = "SELECT EntryID2, LastModificationTime1, Subject2, CompanyName2, UnRead, ID FROM tblItems WHERE (EntryID1 = @EntryID1) AND FolderID = " & FolderID
                SQLCommand.Parameters.AddWithValue("@EntryID1", LeftEntryID)
230:            SQLReader = SQLCommand.ExecuteReader
235:            SQLCommand.Dispose()
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            If Not SQLReader Is Nothing Then
240:            With SQLReader
250:                If .Read Then
260:                    EntryID2 = .GetString(0)
270:                    LastModificationTime2 = DateTime.FromFileTimeUtc(.GetInt64(1))
275:                    Subject2 = FTDbProvider.GetString(.GetValue(2))
277:                    CompanyName2 = FTDbProvider.GetString(.GetValue(3))
278:                    UnRead = .GetInt16(4)
280:                    HasPair2 = True
                    End If
                End With
290:            SQLReader.Close()
            Else
                Throw New Exception("SQLReader Is Nothing")
            End If

        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in ClassSync_GetTempDataRight()")
        Finally
            SQLReader = Nothing
            SQLCommand = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills in a stored UnRead of -1: the row with this ID is updated to UnReadReal and that value
    ''' is returned, while any other stored value is returned unchanged. Example: UnRead -1 and
    ''' UnReadReal 1 writes 1 and returns 1; UnRead 0 returns 0. On failure the error is logged and
    ''' UnReadReal is returned.
    ''' </summary>
    Private Function UpdateUnRead(ByVal UnRead As Int16, ByVal UnReadReal As Int16, ByVal ID As Long) As Int16
        Dim SQLCommand As New SQLiteCommand()

        Try
            If UnRead = -1 Then
                If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then
                    FTDbHelper.SQLConnection.Open()
                End If

                If Not FTDbHelper.SQLConnection Is Nothing Then
100:                SQLCommand = FTDbHelper.SQLConnection.CreateCommand()
                Else
                    Throw New Exception("SQLConnection Is Nothing")
                End If

                If Not SQLCommand Is Nothing Then
                    With SQLCommand
220:                    .CommandText = "UPDATE tblItems SET UnRead = " & UnReadReal & " WHERE ID = " & ID
230:                    .ExecuteNonQuery()
235:                    .Dispose()
                    End With
                Else
                    Throw New Exception("SQLCommand Is Nothing")
                End If
                Return UnReadReal
            Else
                Return UnRead
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Return UnReadReal
        Finally
            SQLCommand = Nothing
        End Try

    End Function

#End Region

End Module
