Imports System.Threading
Imports Redemption

''' <summary>
''' The full Outlook sync as Sync Now runs it: FTMainSync pairs the profile's stores with the drive's PSTs,
''' FTOutlookSynchronization pairs the folders and FTApplySyncChanges writes the items, all through the
''' Redemption stand-in, on a profile of the test home and a TestDrive.
''' </summary>
Public Class OutlookSyncTests
    Implements IDisposable

    Private ReadOnly Profile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Outlook-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Drive As TestDrive
    Private ReadOnly Session As New RDOSession

    Public Sub New()
        Environment.SetEnvironmentVariable("PLUG2SYNC_OUTLOOK_PROFILE", Profile)
        InitDB(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "braveBex", "Plug2Sync"))
        Drive = New TestDrive
        Session.Logon()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Drive.Dispose()
        Environment.SetEnvironmentVariable("PLUG2SYNC_OUTLOOK_PROFILE", Nothing)
    End Sub

    ''' <summary>Runs the sync as StartSynchronization does (Outlook row only) and waits for SyncComplete.</summary>
    Private Function RunSync(Optional ByVal trial As Boolean = False) As FTMainSync.FTSyncStatus
        Dim sync As New FTMainSync, done As New ManualResetEvent(False), status As FTMainSync.FTSyncStatus
        AddHandler sync.SyncComplete, Sub(s, i, d)
                                          status = s
                                          done.Set()
                                      End Sub
        sync.Synchronize(Drive.Root, Drive.Drive.DrivePlug2SyncID, New JaldaRel.FileSyncCommon.FTRootFolder() {}, True, Nothing, trial)
        Assert.True(done.WaitOne(60000), "The sync did not end.")
        Return status
    End Function

    Private Function DriveStore(Optional ByVal name As String = "Outlook.pst") As RDOStore
        Directory.CreateDirectory(Path.Combine(Drive.Root, "Plug2Sync", "Outlook"))
        Return New RDOSession().LogonPstStore(Path.Combine(Drive.Root, "Plug2Sync", "Outlook", name))
    End Function

    Private Function PCFolder(ByVal folder As rdoDefaultFolders) As RDOFolder
        Return Session.GetDefaultFolder(folder)
    End Function

    Private Function DriveFolder(ByVal path As String) As RDOFolder
        Dim folder As RDOFolder = DriveStore().IPMRootFolder
        For Each name As String In path.Split("\"c)
            folder = folder.Folders(name)
        Next
        Return folder
    End Function

    Private Shared Function Add(ByVal folder As RDOFolder, ByVal messageClass As String, ByVal subject As String) As RDOMail
        Dim item As RDOMail = folder.Items.Add(messageClass)
        item.Subject = subject
        item.Save()
        Return item
    End Function

    Private Shared Function Subjects(ByVal folder As RDOFolder) As String()
        Return folder.Items.Cast(Of RDOMail)().Select(Function(i) i.Subject).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray()
    End Function

    Private Shared Function Find(ByVal folder As RDOFolder, ByVal subject As String) As RDOMail
        Return folder.Items.Cast(Of RDOMail)().First(Function(i) i.Subject = subject)
    End Function

    <Fact>
    Public Sub NewChangedAndDeletedItemsAndANewFolderGoBothWays()
        Dim inbox As RDOFolder = PCFolder(rdoDefaultFolders.olFolderInbox)
        Dim unread As RDOMail = Add(inbox, "IPM.Note", "Unread")
        unread.UnRead = True
        unread.Save()
        ' The drive already holds a copy of the unread mail: the two become a pair without a copy.
        Dim copy As RDOMail = DriveStore().IPMRootFolder.Folders.Add("Inbox", "IPF.Note").Items.Add("IPM.Note")
        unread.CopyTo(copy)
        copy.Save()
        Add(inbox, "IPM.Note", "Read")
        Add(PCFolder(rdoDefaultFolders.olFolderCalendar), "IPM.Appointment", "Meeting")
        Add(PCFolder(rdoDefaultFolders.olFolderContacts), "IPM.Contact", "Ann Smith")
        RunSync()
        Assert.Equal({"Read", "Unread"}, Subjects(DriveFolder("Inbox")))
        Assert.Equal({"Meeting"}, Subjects(DriveFolder("Calendar")))
        Assert.Equal({"Ann Smith"}, Subjects(DriveFolder("Contacts")))
        Dim unreadTimes = {Find(inbox, "Unread").LastModificationTime, Find(DriveFolder("Inbox"), "Unread").LastModificationTime}

        Dim changed As RDOMail = Find(DriveFolder("Inbox"), "Read")
        changed.Subject = "Read again"
        changed.Save()
        Add(DriveFolder("Inbox").Folders.Add("Projects", "IPF.Note"), "IPM.Note", "Plan")
        Add(inbox, "IPM.Note", "Later")
        Find(PCFolder(rdoDefaultFolders.olFolderCalendar), "Meeting").Delete(0)
        RunSync()
        Assert.Equal({"Later", "Read again", "Unread"}, Subjects(inbox))
        Assert.Equal({"Later", "Read again", "Unread"}, Subjects(DriveFolder("Inbox")))
        Assert.Equal({"Plan"}, Subjects(inbox.Folders("Projects")))
        Assert.Empty(Subjects(DriveFolder("Calendar")))
        Assert.Equal(unreadTimes, {Find(inbox, "Unread").LastModificationTime, Find(DriveFolder("Inbox"), "Unread").LastModificationTime})
    End Sub

End Class
