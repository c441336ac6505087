Imports System.ComponentModel
Imports System.Threading
Imports JaldaRel.FileSyncCommon
Imports JaldaRel.Helpers
Imports JaldaRel.Log
Imports JaldaRel.OutlookFilters
Imports Redemption

Namespace Global.JaldaRel.Synchronization

    ''' <summary>
    ''' Instant Outlook sync. While enabled it listens to the notifications of the profile's stores
    ''' and of the PSTs in the drive's Outlook folder, keeps each change as an FTOutlookItem, and
    ''' once the changes have settled runs the full sync's Outlook part (FTMainSync), which carries
    ''' them to the partner stores under the same pairs, filters and deletion rules.
    ''' ProgressChanged reports UserState True while a run goes on and False when it ends.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class FTSyncAgent

        ' A change is carried over once no other change came for this long
        Private Const SettleTime As Integer = 2000

        Public Event OnLastSyncTimeUpdate(ByVal lastSyncTime As Date)
        Public Event ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)

        Private WithEvents Synchronizer As Plug2Sync.FTMainSync
        Private SettleTimer As Timer
        Private Session As RDOSession
        Private ReadOnly DriveSessions As New List(Of RDOSession)
        Private ReadOnly Stores As New List(Of FTPlug2SyncStore)
        Private ReadOnly Changes As New List(Of FTOutlookItem)

        Private WorkingPath As String
        Private DriveID As String
        Private IsTrial As Boolean
        ' The thread that enabled the agent (the form's) starts the runs
        Private EnablingContext As SynchronizationContext

        Private _Enabled As Boolean
        Public ReadOnly Property Enabled() As Boolean
            Get
                Return _Enabled
            End Get
        End Property

        Public ReadOnly Property IsWorking() As Boolean
            Get
                Return Synchronizer IsNot Nothing AndAlso Synchronizer.IsBusy
            End Get
        End Property

        ''' <summary>
        ''' The form hands the filters over; nothing is kept, since each run reads the same filter settings
        ''' itself (FTOutlookFoldersSync, through GetFilterSettings).
        ''' </summary>
        Public Sub SetFilters(ByVal appointments As FTAppointmentsFilter, ByVal contacts As FTContactsFilter, ByVal journal As FTJournalFilter, ByVal mails As FTMailsFilter, ByVal tasks As FTTasksFilter)
        End Sub

        ''' <summary>
        ''' Starts listening to the profile's stores (the default store only in the trial) and to
        ''' the PST files in targetFolder, the drive's Plug2Sync\Outlook folder.
        ''' </summary>
        Public Sub Enable(ByVal targetFolder As String, ByVal driveLetter As String, ByVal driveID As String, ByVal isTrial As Boolean)
            ' A call with the same drive ID and trial flag while enabled returns at once, so
            ' targetFolder and driveLetter are not read again in that case.
            If _Enabled AndAlso Me.DriveID = driveID AndAlso Me.IsTrial = isTrial Then Exit Sub
            ' Disable runs first so that the stores, sessions and timer of an earlier Enable are
            ' released and no store is watched twice.
            Disable()
            Me.WorkingPath = driveLetter & "\"
            Me.DriveID = driveID
            Me.IsTrial = isTrial
            ' This may be Nothing on a thread without a context, and SettleTimer_Tick then starts
            ' runs on the timer's thread-pool thread.
            EnablingContext = SynchronizationContext.Current
            Try
                Session = New RDOSession
                Session.Logon()
                ' RDO collections are 1-based, so the items go from 1 to Count.
                For i As Integer = 1 To Session.Stores.Count
                    Dim store As RDOStore = Session.Stores.Item(i)
                    If isTrial AndAlso Not store.Default Then Continue For
                    ' Profile stores get a Nothing path, and PST stores get their file path.
                    Watch(New FTPlug2SyncStore(store, CType(Nothing, String)))
                Next
                ' If the folder is missing, only the profile's stores are watched.
                If IO.Directory.Exists(targetFolder) Then
                    For Each pstFile As String In IO.Directory.GetFiles(targetFolder, "*.pst")
                        Dim driveSession As New RDOSession
                        ' The session is listed before LogonPSTStore runs, so Disable logs it off
                        ' even when the logon or Watch throws.
                        DriveSessions.Add(driveSession)
                        Watch(New FTPlug2SyncStore(Plug2Sync.FTOutlookSession.LogonPSTStore(driveSession, pstFile, Nothing, "", False), pstFile))
                    Next
                End If
                ' The timer is created disarmed and after every store is watched. Changes that
                ' come in before this are kept, but they only arm the timer once a later change
                ' arrives.
                SettleTimer = New Timer(AddressOf SettleTimer_Tick, Nothing, Timeout.Infinite, Timeout.Infinite)
                _Enabled = True
            Catch ex As Exception
                FTLog.Error(ex.Message)
                Disable()
            End Try
        End Sub

        Public Sub Disable()
            ' This is cleared first so that a timer tick or a posted StartRun arriving during
            ' teardown exits at its own _Enabled check.
            _Enabled = False
            ' Dispose stops future ticks, but a callback that is already running can still finish,
            ' which the _Enabled checks cover.
            If SettleTimer IsNot Nothing Then SettleTimer.Dispose()
            SettleTimer = Nothing
            ' Only handlers that Watch attached are removed, one for each store listed in Stores.
            For Each store As FTPlug2SyncStore In Stores
                RemoveHandler store.OnMessageCreated, AddressOf Store_OnMessageCreated
                RemoveHandler store.OnMessageModified, AddressOf Store_OnMessageModified
                RemoveHandler store.OnMessageCopied, AddressOf Store_OnMessageCopied
                RemoveHandler store.OnMessageDeletedEx, AddressOf Store_OnMessageDeletedEx
                RemoveHandler store.OnMessageMovedEx, AddressOf Store_OnMessageMovedEx
                RemoveHandler store.OnFolderCreated, AddressOf Store_OnFolderCreated
                RemoveHandler store.OnFolderModified, AddressOf Store_OnFolderModified
                RemoveHandler store.OnFolderCopied, AddressOf Store_OnFolderCopied
                RemoveHandler store.OnFolderDeleted, AddressOf Store_OnFolderDeleted
                RemoveHandler store.OnFolderMovedEx, AddressOf Store_OnFolderMovedEx
            Next
            Stores.Clear()
            ' The list is cleared under its lock because the timer callback reads it on another
            ' thread.
            SyncLock Changes
                Changes.Clear()
            End SyncLock
            ' Logoff errors are logged and not thrown, so the lists are still cleared and Session
            ' reset.
            Try
                For Each driveSession As RDOSession In DriveSessions
                    If driveSession.LoggedOn Then driveSession.Logoff()
                Next
                If Session IsNot Nothing AndAlso Session.LoggedOn Then Session.Logoff()
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try
            DriveSessions.Clear()
            Session = Nothing
        End Sub

        ''' <summary>
        ''' This has no effect before the first run. The agent stays enabled and keeps collecting
        ''' changes.
        ''' </summary>
        Public Sub StopSynchronization()
            If Synchronizer IsNot Nothing Then Synchronizer.StopSynchronization()
        End Sub

        ''' <summary>
        ''' The store is added to Stores before the handlers are attached, so Disable can find every
        ''' store that has handlers.
        ''' </summary>
        Private Sub Watch(ByVal store As FTPlug2SyncStore)
            Stores.Add(store)
            AddHandler store.OnMessageCreated, AddressOf Store_OnMessageCreated
            AddHandler store.OnMessageModified, AddressOf Store_OnMessageModified
            AddHandler store.OnMessageCopied, AddressOf Store_OnMessageCopied
            AddHandler store.OnMessageDeletedEx, AddressOf Store_OnMessageDeletedEx
            AddHandler store.OnMessageMovedEx, AddressOf Store_OnMessageMovedEx
            AddHandler store.OnFolderCreated, AddressOf Store_OnFolderCreated
            AddHandler store.OnFolderModified, AddressOf Store_OnFolderModified
            AddHandler store.OnFolderCopied, AddressOf Store_OnFolderCopied
            AddHandler store.OnFolderDeleted, AddressOf Store_OnFolderDeleted
            AddHandler store.OnFolderMovedEx, AddressOf Store_OnFolderMovedEx
        End Sub

#Region "Store notifications"
        ''' <summary>
        ''' Each notification becomes an FTOutlookItem tagged with its change type. Deletions and
        ''' moves also carry their parent folder IDs.
        ''' </summary>
        Private Sub Store_OnMessageCreated(ByVal entryID As String, ByVal storeID As String)
            AddChange(New FTOutlookItem(entryID, storeID, FTOutlookItemChangeType.ItemCreated))
        End Sub

        Private Sub Store_OnMessageModified(ByVal entryID As String, ByVal storeID As String)
            AddChange(New FTOutlookItem(entryID, storeID, FTOutlookItemChangeType.ItemModified))
        End Sub

        Private Sub Store_OnMessageCopied(ByVal entryID As String, ByVal storeID As String)
            AddChange(New FTOutlookItem(entryID, storeID, FTOutlookItemChangeType.ItemCopied))
        End Sub

        Private Sub Store_OnMessageDeletedEx(ByVal entryID As String, ByVal parentEntryID As String, ByVal storeID As String)
            AddChange(New FTOutlookItem(entryID, parentEntryID, storeID, FTOutlookItemChangeType.ItemDeleted))
        End Sub

        Private Sub Store_OnMessageMovedEx(ByVal entryID As String, ByVal oldParentEntryID As String, ByVal newParentEntryID As String, ByVal storeID As String)
            AddChange(New FTOutlookItem(entryID, oldParentEntryID, newParentEntryID, storeID, FTOutlookItemChangeType.ItemMoved))
        End Sub

        Private Sub Store_OnFolderCreated(ByVal entryID As String, ByVal storeID As String)
            AddChange(New FTOutlookItem(entryID, storeID, FTOutlookItemChangeType.FolderCreated))
        End Sub

        Private Sub Store_OnFolderModified(ByVal entryID As String, ByVal storeID As String)
            AddChange(New FTOutlookItem(entryID, storeID, FTOutlookItemChangeType.FolderModified))
        End Sub

        Private Sub Store_OnFolderCopied(ByVal entryID As String, ByVal storeID As String)
            AddChange(New FTOutlookItem(entryID, storeID, FTOutlookItemChangeType.FolderCopied))
        End Sub

        Private Sub Store_OnFolderDeleted(ByVal entryID As String, ByVal storeID As String)
            AddChange(New FTOutlookItem(entryID, storeID, FTOutlookItemChangeType.FolderDeleted))
        End Sub

        Private Sub Store_OnFolderMovedEx(ByVal entryID As String, ByVal oldParentEntryID As String, ByVal newParentEntryID As String, ByVal storeID As String)
            AddChange(New FTOutlookItem(entryID, oldParentEntryID, newParentEntryID, storeID, FTOutlookItemChangeType.FolderMoved))
        End Sub
#End Region

        ''' <summary>
        ''' Keeps the change, unless the sync itself wrote the item, and waits for the changes to settle.
        ''' </summary>
        Private Sub AddChange(ByVal change As FTOutlookItem)
            ' A True result ends the call before the change is stored or the timer is rearmed, so
            ' that notification never starts a run.
            If FTOutlookProviderHelper.RemoveLockedItem(change.EntryID) Then Exit Sub
            SyncLock Changes
                Changes.Add(change)
                ' Each change rearms a one-shot delay. Changes at 0, 1500 and 3000 ms give a
                ' single tick at 5000 ms.
                If SettleTimer IsNot Nothing Then SettleTimer.Change(SettleTime, Timeout.Infinite)
            End SyncLock
        End Sub

        ''' <summary>
        ''' This callback runs on a thread-pool thread, not on the enabling thread.
        ''' </summary>
        Private Sub SettleTimer_Tick(ByVal state As Object)
            Try
                SyncLock Changes
                    ' An empty list means every change since the last run was dropped or already
                    ' handled.
                    If Not _Enabled OrElse Changes.Count = 0 Then Exit Sub
                    ' A run in progress picks the changes up when it ends.
                    If IsWorking Then Exit Sub
                End SyncLock
                ' Post is asynchronous, so StartRun checks the state again when it finally runs.
                If EnablingContext Is Nothing Then
                    StartRun(Nothing)
                Else
                    EnablingContext.Post(AddressOf StartRun, Nothing)
                End If
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Runs on the thread that enabled the agent (the form's), so that the run's reports reach it in order.
        ''' </summary>
        Private Sub StartRun(ByVal state As Object)
            Try
                ' The state may have changed between the Post and this call, so it is checked
                ' again here.
                If Not _Enabled OrElse IsWorking Then Exit Sub
                ' While the file agent runs the changes wait until they settle anew
                If Not JaldaRel.ImmediateSynchronization_Files.FTFileSyncAgent.RunLock.Wait(0) Then
                    SettleTimer.Change(SettleTime, Timeout.Infinite)
                    Exit Sub
                End If
                SyncLock Changes
                    ' Only the count is logged. The list is cleared because the run goes over the
                    ' Outlook part as a whole instead of replaying these entries.
                    FTLog.Information(String.Format("Instant Outlook sync of {0} change(s).", Changes.Count))
                    Changes.Clear()
                End SyncLock
                RaiseEvent ProgressChanged(Me, New ProgressChangedEventArgs(0, True))
                ' A new FTMainSync is made for each run. WithEvents rebinds the Handles methods
                ' below to it, and IsWorking reads its IsBusy.
                Synchronizer = New Plug2Sync.FTMainSync
                ' The empty FTRootFolder array selects no file rows; the path, drive ID and trial
                ' flag come from Enable.
                Synchronizer.Synchronize(WorkingPath, DriveID, New FTRootFolder() {}, True, Nothing, IsTrial)
            Catch ex As Exception
                FTLog.Error(ex.Message)
            End Try
        End Sub

        Private Sub Synchronizer_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles Synchronizer.ProgressChanged
            ' UserState stays True for every report that is forwarded while the run is going on.
            RaiseEvent ProgressChanged(Me, New ProgressChangedEventArgs(e.ProgressPercentage, True))
        End Sub

        Private Sub Synchronizer_SyncComplete(ByVal syncStatus As Plug2Sync.FTMainSync.FTSyncStatus, ByVal enableImmediateMode As Boolean, ByVal isFilesWereDeleted As Boolean) Handles Synchronizer.SyncComplete
            ' This frees the lock that StartRun took, so the file agent can run again.
            JaldaRel.ImmediateSynchronization_Files.FTFileSyncAgent.RunLock.Release()
            RaiseEvent ProgressChanged(Me, New ProgressChangedEventArgs(100, False))
            ' Only a run that ends with SyncComplete updates the last sync time; a stopped or
            ' failed run does not.
            If syncStatus = Plug2Sync.FTMainSync.FTSyncStatus.SyncComplete Then RaiseEvent OnLastSyncTimeUpdate(Date.Now)
            ' Changes that came during the run
            SyncLock Changes
                ' Ticks skipped the changes that came in while IsWorking was True. Rearming here
                ' gets them run 2000 ms from now instead of waiting for another notification.
                If _Enabled AndAlso Changes.Count > 0 AndAlso SettleTimer IsNot Nothing Then SettleTimer.Change(SettleTime, Timeout.Infinite)
            End SyncLock
        End Sub

    End Class

End Namespace
