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
        form.Dispose()
    End Sub

    ''' <summary>Starts a sync as the main window does; its end is reported on a pool thread, whatever window the thread had.</summary>
    Public Sub StartSync(ByVal sync As FTMainSync, ByVal drive As String, ByVal driveID As String, ByVal folders() As JaldaRel.FileSyncCommon.FTRootFolder, ByVal outlook As Boolean, ByVal custom As JaldaRel.FileSyncCommon.FTCustomFolders, ByVal trial As Boolean)
        SynchronizationContext.SetSynchronizationContext(Nothing)
        sync.Synchronize(drive, driveID, folders, outlook, custom, trial)
    End Sub

End Module
