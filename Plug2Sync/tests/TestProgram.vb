Imports System.Reflection
Imports System.Threading

''' <summary>
''' The program's start and end as the tests run them, several times in one process.
''' </summary>
Public Module TestProgram

    ''' <summary>Starts the main window as My.Application does; its Load opens the PC database anew.</summary>
    Public Function StartProgram() As FTMainForm
        ' The window's events and its workers' ends come to this thread, where the test pumps them.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        CloseDB()
        Dim form As New FTMainForm
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Ends it as File › Exit does: closing stops the agents and the drive monitor's events, saves and closes the database.</summary>
    Public Sub ShutDown(ByVal form As FTMainForm)
        GetType(Form).GetMethod("OnFormClosing", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, New Object() {New FormClosingEventArgs(CloseReason.ApplicationExitCall, False)})
        ' A run that was going on ends before the next test starts the program again; the process ends the drive monitor at exit.
        PumpUntil(Function() Not (form.IsBusy OrElse form.ImmediateFileSyncAgent.IsWorking), 30000)
        CType(GetType(FTMainForm).GetProperty("DriveWatcher", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), IDisposable)?.Dispose()
        form.Dispose()
    End Sub

    ''' <summary>Pumps the windows' messages until the condition holds or the time is up; returns the condition.</summary>
    Public Function PumpUntil(ByVal condition As Func(Of Boolean), ByVal milliseconds As Integer) As Boolean
        Dim clock As Stopwatch = Stopwatch.StartNew()
        While clock.ElapsedMilliseconds < milliseconds
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(20)
        End While
        Return condition()
    End Function

    ''' <summary>Waits until the main window has taken in a drive that was just mounted (it is in the drive menu).</summary>
    Public Sub WaitForDrive(ByVal form As FTMainForm, ByVal drive As TestDrive)
        PumpUntil(Function() DriveMenuItem(form, drive.Root) IsNot Nothing, 10000)
        Application.DoEvents()
    End Sub

    ''' <summary>The drive menu's item of the drive at root, or Nothing.</summary>
    Public Function DriveMenuItem(ByVal form As FTMainForm, ByVal root As String) As ToolStripItem
        Return form.btn_netbook.ContextMenuStrip.Items.Cast(Of ToolStripItem)().FirstOrDefault(Function(i) TypeOf i.Tag Is JaldaRel.Utils.DriveMonitor.FTDrive AndAlso CType(i.Tag, JaldaRel.Utils.DriveMonitor.FTDrive).DriveLetter = root)
    End Function

    ''' <summary>
    ''' Runs a full sync as the main window starts it and waits for its end, pumping the windows' messages
    ''' meanwhile; its end is reported on a pool thread, whatever window the thread had. Returns its status.
    ''' </summary>
    Public Function RunSync(ByVal drive As String, ByVal driveID As String, ByVal folders() As JaldaRel.FileSyncCommon.FTRootFolder, ByVal outlook As Boolean, ByVal custom As JaldaRel.FileSyncCommon.FTCustomFolders, ByVal trial As Boolean, Optional ByRef filesDeleted As Boolean = False) As FTMainSync.FTSyncStatus
        Dim sync As New FTMainSync, status As FTMainSync.FTSyncStatus = FTMainSync.FTSyncStatus.SyncFailed, deleted As Boolean
        Using done As New ManualResetEvent(False)
            AddHandler sync.SyncComplete, Sub(syncStatus, immediate, filesWereDeleted)
                                              status = syncStatus
                                              deleted = filesWereDeleted
                                              done.Set()
                                          End Sub
            SynchronizationContext.SetSynchronizationContext(Nothing)
            sync.Synchronize(drive, driveID, folders, outlook, custom, trial)
            Dim clock As Stopwatch = Stopwatch.StartNew()
            While Not done.WaitOne(20) AndAlso clock.ElapsedMilliseconds < 60000
                Application.DoEvents()
            End While
            Assert.True(done.WaitOne(0), "The sync did not end.")
        End Using
        filesDeleted = deleted
        Return status
    End Function

End Module
