Imports System.Threading
Imports Redemption

''' <summary>
''' The full Outlook sync as Sync Now runs it: FTMainSync pairs the profile's stores with the drive's PSTs,
''' FTOutlookSynchronization pairs the folders and FTApplySyncChanges writes the items, all through the
''' Redemption stand-in, on a profile of the test home and a TestDrive.
''' </summary>
Public Class OutlookSyncTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own profile folder, so items from one test never appear in
    ''' another.
    ''' </summary>
    Private ReadOnly Profile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Outlook-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Drive As TestDrive
    Private ReadOnly Session As New RDOSession

    Public Sub New()
        ' Set before Logon, so the session and the sync both open this new profile.
        Environment.SetEnvironmentVariable("PLUG2SYNC_OUTLOOK_PROFILE", Profile)
        InitDB(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "braveBex", "Plug2Sync"))
        Drive = New TestDrive
        Session.Logon()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Drive.Dispose()
        ' Clears the variable so later test classes do not inherit this profile.
        Environment.SetEnvironmentVariable("PLUG2SYNC_OUTLOOK_PROFILE", Nothing)
    End Sub

    ''' <summary>Runs the sync as StartSynchronization does (Outlook row only) and waits for SyncComplete.</summary>
    Private Function RunSync(Optional ByVal trial As Boolean = False) As FTMainSync.FTSyncStatus
        ' No file folders and no custom folders; only the Outlook row runs, with the trial flag
        ' passed through.
        Return TestProgram.RunSync(Drive.Root, Drive.Drive.DrivePlug2SyncID, New JaldaRel.FileSyncCommon.FTRootFolder() {}, True, Nothing, trial)
    End Function

    Private Function DriveStore(Optional ByVal name As String = "Outlook.pst") As RDOStore
        ' The folder is created first so that LogonPstStore can create the PST there; each call
        ' opens a new session on the file.
        Directory.CreateDirectory(Path.Combine(Drive.Root, "Plug2Sync", "Outlook"))
        Return New RDOSession().LogonPstStore(Path.Combine(Drive.Root, "Plug2Sync", "Outlook", name))
    End Function

    Private Function PCFolder(ByVal folder As rdoDefaultFolders) As RDOFolder
        Return Session.GetDefaultFolder(folder)
    End Function

    Private Function DriveFolder(ByVal path As String) As RDOFolder
        Dim folder As RDOFolder = DriveStore().IPMRootFolder
        ' Walks one name per level; for example "Inbox\Plans" opens Inbox and then Plans inside
        ' it.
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
        ' Ordinal sorting lets the assertions list subjects alphabetically whatever the store
        ' order; Nothing sorts before any string, which the no-subject test relies on.
        Return folder.Items.Cast(Of RDOMail)().Select(Function(i) i.Subject).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray()
    End Function

    Private Shared Function Find(ByVal folder As RDOFolder, ByVal subject As String) As RDOMail
        ' First throws when no item has the subject, so a missing item fails the test here.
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
        ' Copying the properties makes the drive item match the PC mail, so the first sync must
        ' pair them instead of adding a second copy.
        unread.CopyTo(copy)
        copy.Save()
        Add(inbox, "IPM.Note", "Read")
        Add(PCFolder(rdoDefaultFolders.olFolderCalendar), "IPM.Appointment", "Meeting")
        Add(PCFolder(rdoDefaultFolders.olFolderContacts), "IPM.Contact", "Ann Smith")
        Add(PCFolder(rdoDefaultFolders.olFolderSentMail), "IPM.Note", "Sent")
        RunSync()
        Assert.Equal({"Read", "Unread"}, Subjects(DriveFolder("Inbox")))
        Assert.Equal({"Meeting"}, Subjects(DriveFolder("Calendar")))
        Assert.Equal({"Ann Smith"}, Subjects(DriveFolder("Contacts")))
        ' Saved so the second sync can be shown to leave the already paired mail untouched on both
        ' sides.
        Dim unreadTimes = {Find(inbox, "Unread").LastModificationTime, Find(DriveFolder("Inbox"), "Unread").LastModificationTime}

        Dim changed As RDOMail = Find(DriveFolder("Inbox"), "Read")
        changed.Subject = "Read again"
        changed.Save()
        ' A new folder made on the drive must appear under the PC Inbox after the next sync.
        Add(DriveFolder("Inbox").Folders.Add("Projects", "IPF.Note"), "IPM.Note", "Plan")
        Add(inbox, "IPM.Note", "Later")
        Find(PCFolder(rdoDefaultFolders.olFolderCalendar), "Meeting").Delete(0)
        ' Deleted on the drive: the mail goes to the PC's Deleted Items, and stays there although the meeting,
        ' deleted on both sides, comes after it and finds its pair already gone.
        Find(DriveFolder("Sent Items"), "Sent").Delete(0)
        Find(DriveFolder("Calendar"), "Meeting").Delete(0)
        RunSync()
        Assert.Equal({"Sent"}, Subjects(PCFolder(rdoDefaultFolders.olFolderDeletedItems)))
        Assert.Equal({"Later", "Read again", "Unread"}, Subjects(inbox))
        Assert.Equal({"Later", "Read again", "Unread"}, Subjects(DriveFolder("Inbox")))
        Assert.Equal({"Plan"}, Subjects(inbox.Folders("Projects")))
        Assert.Empty(Subjects(DriveFolder("Calendar")))
        ' Equal times prove the second sync rewrote neither side of the unread pair.
        Assert.Equal(unreadTimes, {Find(inbox, "Unread").LastModificationTime, Find(DriveFolder("Inbox"), "Unread").LastModificationTime})
        ' The drive database records the folder made on the PC for this store pair, so What I sync shows it synced.
        Dim partners As Boolean
        Using driveDb As New JaldaRel.DriveDatabase.FTDriveDbProvider(Drive.Root)
            ' Looks up the folder records for the default store and the drive PST by their store
            ' IDs; the entry is keyed by the EntryID of the PC's copy of Projects.
            Dim records = driveDb.GetIgnoredFolders(JaldaRel.Helpers.FTOutlookProvider.GetStoreID(Session.Stores.DefaultStore), JaldaRel.Helpers.FTOutlookProvider.GetStoreID(DriveStore()), partners)
            Assert.False(records(inbox.Folders("Projects").EntryID).IsIgnored)
        End Using
    End Sub

    <Fact>
    Public Sub AFolderRenamedAndAFolderMovedOnThePCAreRenamedAndMovedOnTheDrive()
        Dim inbox As RDOFolder = PCFolder(rdoDefaultFolders.olFolderInbox)
        Add(inbox.Folders.Add("Projects", "IPF.Note"), "IPM.Note", "Plan")
        Add(inbox.Folders.Add("Old", "IPF.Note"), "IPM.Note", "Former")
        RunSync()
        ' One folder is renamed in place and another is moved under Sent Items between the two
        ' syncs.
        inbox.Folders("Projects").Name = "Plans"
        inbox.Folders("Old").MoveTo(PCFolder(rdoDefaultFolders.olFolderSentMail))
        RunSync()
        Assert.Equal({"Plan"}, Subjects(DriveFolder("Inbox\Plans")))
        Assert.Equal({"Former"}, Subjects(DriveFolder("Sent Items\Old")))
        ' Only Plans is left under the drive's Inbox, so Old was moved rather than copied.
        Assert.Equal(1, DriveFolder("Inbox").Folders.Count)
    End Sub

    <Fact>
    Public Sub ASubfolderStillSyncsAfterAStoppedFirstSync()
        Dim inbox As RDOFolder = PCFolder(rdoDefaultFolders.olFolderInbox)
        Add(inbox.Folders.Add("Projects", "IPF.Note"), "IPM.Note", "Plan")
        RunSync()
        ' What a Stop during a first sync leaves: the drive's folder records go, the folder pairs stay.
        Using driveDb As New JaldaRel.DriveDatabase.FTDriveDbProvider(Drive.Root)
            ' Removes the folder records for this store pair by their entry IDs, while the folder
            ' pairs remain.
            driveDb.RemoveIgnoredFolders(Session.Stores.DefaultStore.EntryID, DriveStore().EntryID)
        End Using
        Add(inbox.Folders("Projects"), "IPM.Note", "Budget")
        RunSync()
        Assert.Equal({"Budget", "Plan"}, Subjects(DriveFolder("Inbox\Projects")))
    End Sub

    <Fact>
    Public Sub AnAppointmentWithoutASubjectGoesToTheDriveBesideOneWithASubject()
        Dim calendar As RDOFolder = PCFolder(rdoDefaultFolders.olFolderCalendar)
        Add(calendar, "IPM.Appointment", "Meeting")
        RunSync()
        ' Saved without setting a subject, so its subject stays Nothing.
        calendar.Items.Add("IPM.Appointment").Save()
        RunSync()
        Assert.Equal({Nothing, "Meeting"}, Subjects(DriveFolder("Calendar")))
    End Sub

    <Fact>
    Public Sub TheTrialSyncsOnlyTheDefaultFoldersOfTheDefaultStore()
        Add(PCFolder(rdoDefaultFolders.olFolderInbox), "IPM.Note", "Mine")
        Add(Session.Stores.DefaultStore.IPMRootFolder.Folders.Add("Custom", "IPF.Note"), "IPM.Note", "Extra")
        Add(Session.Stores.AddPSTStore(Path.Combine(Profile, "Archive.pst")).IPMRootFolder.Folders.Add("Old", "IPF.Note"), "IPM.Note", "Archived")
        Add(DriveStore("Archive.pst").IPMRootFolder.Folders.Add("Old", "IPF.Note"), "IPM.Note", "From drive")
        Add(DriveStore("Work.pst").IPMRootFolder.Folders.Add("Work", "IPF.Note"), "IPM.Note", "Job")
        RunSync(trial:=True)
        Assert.Equal({"Mine"}, Subjects(DriveFolder("Inbox")))
        Assert.Null(DriveStore().IPMRootFolder.Folders("Custom"))
        ' Item(2) is the Archive.pst added above, after the default store; in the trial it keeps
        ' only its own item.
        Assert.Equal({"Archived"}, Subjects(Session.Stores.Item(2).IPMRootFolder.Folders("Old")))
        Assert.Equal({"From drive"}, Subjects(DriveStore("Archive.pst").IPMRootFolder.Folders("Old")))
        ' The trial must not create a PC copy of a PST that exists only on the drive.
        Assert.False(File.Exists(Path.Combine(Profile, "Work.pst")))
    End Sub

    <Fact>
    Public Sub AFilterThatExcludesPrivateContactsKeepsThemOffTheDrive()
        Dim contacts As RDOFolder = PCFolder(rdoDefaultFolders.olFolderContacts)
        Add(contacts, "IPM.Contact", "Open")
        Dim secret As RDOMail = Add(contacts, "IPM.Contact", "Secret")
        secret.Sensitivity = 2
        secret.Save()
        ' As FormContactFilters saves it, for the active drive.
        Dim filter As SettingsContactFilter = SettingsContactFilter.Default
        filter.ExcludePrivateItems = True
        filter.Save()
        RunSync()
        Assert.Equal({"Open"}, Subjects(DriveFolder("Contacts")))
    End Sub

    <Fact>
    Public Sub ASecondRunWithNoChangeWritesNothing()
        Add(PCFolder(rdoDefaultFolders.olFolderInbox), "IPM.Note", "Hello")
        Add(PCFolder(rdoDefaultFolders.olFolderCalendar), "IPM.Appointment", "Meeting")
        RunSync()
        Dim files As String() = {Path.Combine(Profile, "Outlook.pst"), Path.Combine(Drive.Root, "Plug2Sync", "Outlook", "Outlook.pst")}
        ' Write times of both PSTs are recorded after the first sync to compare after the second.
        Dim times = files.Select(Function(f) File.GetLastWriteTimeUtc(f)).ToArray()
        RunSync()
        Assert.Equal(times, files.Select(Function(f) File.GetLastWriteTimeUtc(f)).ToArray())
        ' Every change collection left by the second run must be empty, proving no item was
        ' planned for writing.
        Assert.All({NewItemsLeftCollection, NewItemsRightCollection, ModifiedItemsLeftCollection, ModifiedItemsRightCollection, NewPairsCollection, DeletesLeftCollection, DeletesRightCollection}, Sub(c) Assert.Equal(0, c.Count))
    End Sub

End Class
