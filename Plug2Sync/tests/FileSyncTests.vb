Imports JaldaRel.FileSyncCommon
Imports JaldaRel.FileSynchronization
Imports FT = JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders

''' <summary>
''' The file sync job as the main window starts it: FTMainSync (and Sync Now) on a folder of the
''' test home's Pictures, Music and Videos and a TestDrive, with the PC database from InitDB.
''' </summary>
Public Class FileSyncTests
    Implements IDisposable

    ''' <summary>
    ''' The test drive, whose Root is its path; Dispose removes it after each test.
    ''' </summary>
    Private ReadOnly Drive As TestDrive
    ''' <summary>
    ''' This is a GUID in the "N" format (32 hex digits, no dashes). It names the per-test
    ''' subfolders in Pictures, Music, Videos and on the drive, so Dispose deletes only this test's
    ''' folders.
    ''' </summary>
    Private ReadOnly Name As String = Guid.NewGuid().ToString("N")
    ''' <summary>
    ''' This is the test's own folder under the PC's Pictures folder. The constructor creates it,
    ''' and DrivePics is its copy on the drive.
    ''' </summary>
    Private ReadOnly Pics As String = Path.Combine(FTFileSyncFolders.GetFolderPath(FT.MyPictures), Name)
    Private ReadOnly DrivePics As String

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own Name, drive and
    ''' folders. InitDB runs first, before anything reads the PC database.
    ''' </summary>
    Public Sub New()
        InitDB(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "braveBex", "Plug2Sync"))
        Drive = New TestDrive
        DrivePics = PathOnDrive("[MyPictures]")
        Directory.CreateDirectory(Pics)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Drive.Dispose()
        ' Only the three library folders are removed here. Tests that use custom or Other folders
        ' delete those themselves.
        For Each folder As FT In {FT.MyPictures, FT.MyMusic, FT.MyVideos}
            If Directory.Exists(Path.Combine(FTFileSyncFolders.GetFolderPath(folder), Name)) Then Directory.Delete(Path.Combine(FTFileSyncFolders.GetFolderPath(folder), Name), True)
        Next
    End Sub

    ''' <summary>
    ''' For example, "[MyMusic]" gives Drive.Root/Plug2Sync/Files/[MyMusic]/Name.
    ''' </summary>
    Private Function PathOnDrive(ByVal root As String) As String
        Return Path.Combine(Drive.Root, "Plug2Sync", "Files", root, Name)
    End Function

    ''' <summary>Runs FTMainSync as StartSynchronization does, with the given rows ticked; returns the deleted-files flag.</summary>
    Private Function Sync(ByVal ParamArray ticked() As FT) As Boolean
        ' These are the six rows in the main window's order. Each becomes an FTRootFolder that is
        ' ticked only if it is listed in ticked, so Sync() with no arguments passes all six
        ' unticked.
        Dim rows() As FT = {FT.MyDocuments, FT.Favorites, FT.MyPictures, FT.MyMusic, FT.MyVideos, FT.Other}
        Dim folders As FTCustomFolders
        With SettingsFormCustomFolders.Default
            ' The custom folder paths come from the saved settings; "not_set" is passed as it
            ' stands.
            folders = New FTCustomFolders("not_set", .MyDocsPath, .MyMusicPath, .MyPicsPath, .MyVideosPath, .MyOtherFoldersPath)
        End With
        Dim deleted As Boolean
        ' Asserting SyncComplete makes any test fail on a stopped or failed run. The deleted flag
        ' comes back through the ByRef argument.
        Assert.Equal(FTMainSync.FTSyncStatus.SyncComplete, RunSync(Drive.Root, Drive.Drive.DrivePlug2SyncID, rows.Select(Function(t) New FTRootFolder(t, ticked.Contains(t))).ToArray(), False, folders, True, deleted))
        Return deleted
    End Function

    ''' <summary>
    ''' The write time is set relative to now, so tests can order the two sides' versions. For
    ''' example, -5 means five minutes old.
    ''' </summary>
    Private Shared Sub Write(ByVal file As String, ByVal text As String, ByVal minutes As Integer)
        IO.File.WriteAllText(file, text)
        IO.File.SetLastWriteTime(file, Date.Now.AddMinutes(minutes))
    End Sub

    <Fact>
    Public Sub FilesGoToTheDriveAndBackAndANoChangeRunCopiesNothing()
        Write(Path.Combine(Pics, "a.txt"), "from pc", -5)
        Sync(FT.MyDocuments, FT.MyPictures, FT.Favorites)
        Assert.Equal("from pc", File.ReadAllText(Path.Combine(DrivePics, "a.txt")))

        ' The drive-only b.txt must come to the PC. The PC's a.txt, now stamped at the current
        ' time against its earlier synced copy, must replace the drive's copy.
        Write(Path.Combine(DrivePics, "b.txt"), "from drive", -5)
        Write(Path.Combine(Pics, "a.txt"), "changed on pc", 0)
        Sync(FT.MyDocuments, FT.MyPictures, FT.Favorites)
        Assert.Equal("from drive", File.ReadAllText(Path.Combine(Pics, "b.txt")))
        Assert.Equal("changed on pc", File.ReadAllText(Path.Combine(DrivePics, "a.txt")))

        ' This third run has no changes on either side.
        Sync(FT.MyDocuments, FT.MyPictures, FT.Favorites)
        ' The home folder is My Documents under Mono: the program's own data and the Pictures row's folder stay out of it
        Assert.Empty(Directory.GetDirectories(Path.Combine(Drive.Root, "Plug2Sync", "Files", "[MyDocuments]")).Select(Function(d) Path.GetFileName(d)).Intersect({".config", "Pictures"}))
        ' These are the lists of the last run; a total of 0 means it copied, paired and deleted
        ' nothing.
        Assert.Equal(0, NewFilesLeft.Count + NewFilesRight.Count + ModifiedFilesLeft.Count + ModifiedFilesRight.Count + NewPairs.Count + DeletesFilesLeft.Count + DeletesFilesRight.Count)
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub AFileDeletedOnOneSideIsDeletedOnTheOther(ByVal permanently As Boolean)
        ' DeleteOnEachSide also deletes the drive's copy of "sub", so the folder's removal must
        ' reach the PC.
        Directory.CreateDirectory(Path.Combine(Pics, "sub"))
        Write(Path.Combine(Pics, "sub", "s.txt"), "3", -5)
        DeleteOnEachSide(permanently, Sub() Directory.Delete(Path.Combine(DrivePics, "sub"), True))
        Assert.False(Directory.Exists(Path.Combine(Pics, "sub")))
        ' Not permanently, the PC's copies go to the desktop's trash, each with its .trashinfo
        Dim file As String = InTrash(Path.Combine(Pics, "drive.txt")), folder As String = InTrash(Path.Combine(Pics, "sub"))
        ' When deleting permanently, neither item may appear in the trash. Otherwise the trashed
        ' copies must still hold "2" (drive.txt) and "3" (sub/s.txt).
        If permanently Then
            Assert.Equal({Nothing, Nothing}, {file, folder})
        Else
            Assert.Equal("2", IO.File.ReadAllText(file))
            Assert.Equal("3", IO.File.ReadAllText(Path.Combine(folder, "s.txt")))
        End If
    End Sub

    ''' <summary>What the test home's trash holds of the original path, as its .trashinfo says (Path, DeletionDate), or Nothing.</summary>
    Private Shared Function InTrash(ByVal original As String) As String
        ' The trash is looked up under XDG_DATA_HOME, and a missing info folder means nothing was
        ' trashed.
        Dim trash As String = Path.Combine(Environment.GetEnvironmentVariable("XDG_DATA_HOME"), "Trash")
        If Not Directory.Exists(Path.Combine(trash, "info")) Then Return Nothing
        For Each info As String In Directory.GetFiles(Path.Combine(trash, "info"), "*.trashinfo")
            Dim lines() As String = IO.File.ReadAllLines(info)
            ' The Path= value is percent-encoded, so it is unescaped before being compared with
            ' the original path; Substring(5) skips "Path=".
            If lines(0) = "[Trash Info]" AndAlso lines.Any(Function(l) l.StartsWith("Path=") AndAlso Uri.UnescapeDataString(l.Substring(5)) = original) Then
                ' Substring(13) skips "DeletionDate=". The date must be within five minutes of
                ' now, which ties the entry to this test's run.
                Assert.True(Date.Now - Date.ParseExact(lines.Single(Function(l) l.StartsWith("DeletionDate=")).Substring(13), "yyyy-MM-ddTHH:mm:ss", Nothing) < TimeSpan.FromMinutes(5))
                ' A trashed item has the same name as its .trashinfo file without the extension.
                Return Path.Combine(trash, "files", Path.GetFileNameWithoutExtension(info))
            End If
        Next
        Return Nothing
    End Function

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub WithASizeOrDateFilterOnDeletionsStillReachTheOtherSide(ByVal bySize As Boolean)
        ' These are the shared, saved Pictures filters: either the size filter is on with "1" and
        ' units 1, or a sync period of 7 is set. Finally restores both flags so later tests are
        ' not filtered.
        Dim filters = SettingsFileFilters.Default
        filters.MyPicsSkipLargeFiles = bySize
        filters.MyPicsSkipFilesSize = "1"
        filters.MyPicsSkipFileSizeUnits = 1
        filters.MyPicsSyncPeriod = If(bySize, 0, 7)
        filters.Save()
        Try
            DeleteOnEachSide(False)
        Finally
            filters.MyPicsSkipLargeFiles = False
            filters.MyPicsSyncPeriod = 0
            filters.Save()
        End Try
    End Sub

    ''' <summary>Syncs two files of Pictures, deletes one on the PC and the other on the drive, and syncs again: both are gone from both sides.</summary>
    Private Sub DeleteOnEachSide(ByVal permanently As Boolean, Optional ByVal alsoOnTheDrive As Action = Nothing)
        ' Deletions are turned on for both sides and saved, since the run reads them from the
        ' saved settings.
        Dim options = SettingsFormDeletionOptions.Default
        options.DeleteOnCurrent = True
        options.DeleteOnDrive = True
        options.DeleteFilesPermanently = permanently
        options.Save()
        Write(Path.Combine(Pics, "pc.txt"), "1", -5)
        Write(Path.Combine(Pics, "drive.txt"), "2", -5)
        ' The first run copies both files and deletes nothing, so the flag is False.
        Assert.False(Sync(FT.MyPictures))

        File.Delete(Path.Combine(Pics, "pc.txt"))
        File.Delete(Path.Combine(DrivePics, "drive.txt"))
        ' This optional action deletes more on the drive before the second run.
        alsoOnTheDrive?.Invoke()
        ' The second run must report deletions, since each file now exists on one side only.
        Assert.True(Sync(FT.MyPictures))
        Assert.False(File.Exists(Path.Combine(DrivePics, "pc.txt")))
        Assert.False(File.Exists(Path.Combine(Pics, "drive.txt")))
    End Sub

    <Theory>
    <InlineData(10, 20, "drive")>
    <InlineData(20, 10, "pc")>
    Public Sub WhenBothSidesChangedTheNewerCopyWins(ByVal pcMinutes As Integer, ByVal driveMinutes As Integer, ByVal winner As String)
        ' With (10, 20), pair.txt is at -50 minutes on the PC and -40 minutes on the drive. Both
        ' sides hold it before any sync, so the first run must keep the newer drive copy.
        Write(Path.Combine(Pics, "c.txt"), "old", -60)
        Write(Path.Combine(Pics, "pair.txt"), "pc", pcMinutes - 60)
        Directory.CreateDirectory(DrivePics)
        Write(Path.Combine(DrivePics, "pair.txt"), "drive", driveMinutes - 60)
        Sync(FT.MyPictures)
        Assert.Equal(winner, File.ReadAllText(Path.Combine(Pics, "pair.txt")))
        Assert.Equal(winner, File.ReadAllText(Path.Combine(DrivePics, "pair.txt")))

        ' c.txt was synced by the first run and is now changed on both sides with future times, so
        ' the later of pcMinutes and driveMinutes must win.
        Write(Path.Combine(Pics, "c.txt"), "pc", pcMinutes)
        Write(Path.Combine(DrivePics, "c.txt"), "drive", driveMinutes)
        Sync(FT.MyPictures)
        Assert.Equal(winner, File.ReadAllText(Path.Combine(Pics, "c.txt")))
        Assert.Equal(winner, File.ReadAllText(Path.Combine(DrivePics, "c.txt")))
    End Sub

    <Fact>
    Public Sub CustomFoldersFollowTheirOwnTickAndComeBackWhole()
        Dim custom As String = Path.Combine(Path.GetTempPath(), "plug2sync-custom-" & Name)
        ' This is where the folder that only the drive has is expected to come back, under
        ' FTCustomFolders.DefaultOther.
        Dim back As String = Path.Combine(FTCustomFolders.DefaultOther, Name)
        Directory.CreateDirectory(Path.Combine(custom, "One"))
        Directory.CreateDirectory(Path.Combine(custom, "Two", "Sub"))
        Write(Path.Combine(custom, "One", "x.txt"), "x", -5)
        Write(Path.Combine(custom, "Two", "Sub", "y.txt"), "y", -5)
        ' This run has every row unticked and happens before the database rows below are added.
        Sync()
        ' As the "What I sync" dialog saves them: two custom folders of Other Folders, the second
        ' unticked, and one that only the drive has, made on another PC
        Using db As New JaldaRel.DriveDatabase.FTDriveDbProvider(Drive.Root)
            ' This sync ID for this PC and drive is what the ignored-folder rows are filed under.
            Dim syncID As Integer = db.AddSyncID(JaldaRel.Log.FTLog.ComputerID, Drive.Drive.DrivePlug2SyncID)
            For Each folder As String In {"One", "Two"}
                db.AddCustomFolder("{6}\" & folder, FT.Other)
                JaldaRel.Database.FTDbProvider.AddFileFoldersMetadata("{6}\" & folder, Path.Combine(custom, folder), Drive.Drive.DrivePlug2SyncID)
                ' The ignored flag is True only for "Two", so its y.txt must not be copied.
                db.AddIgnoredFolderFiles(Path.Combine(custom, folder), folder = "Two", syncID, FT.Other, "{6}\" & folder)
            Next
            ' This folder is recorded in the drive database only, with no PC path.
            db.AddCustomFolder("{6}\" & Name & "\B", FT.Other)
        End Using
        FTFileSyncFolders.CheckDirectory(FTFileSyncFolders.GetDriveRealEntryPath("{6}\One", Drive.Root, FT.Other))
        FTFileSyncFolders.CheckDirectory(FTFileSyncFolders.GetDriveRealEntryPath("{6}\" & Name & "\B", Drive.Root, FT.Other))
        ' z.txt exists only in the drive's copy of that folder.
        Write(Path.Combine(FTFileSyncFolders.GetDriveRealEntryPath("{6}\" & Name & "\B", Drive.Root, FT.Other), "z.txt"), "z", -5)
        Sync(FT.Other)
        ' The PC's copies are deleted so the assertions see only what the run itself produced.
        Directory.Delete(custom, True)
        ' These are all file names under the drive's Files folder. Only x.txt of the ticked One
        ' and the drive-only z.txt are expected.
        Dim onDrive() As String = Directory.GetFiles(Path.Combine(Drive.Root, "Plug2Sync", "Files"), "*", SearchOption.AllDirectories).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
        Assert.Equal({"x.txt", "z.txt"}, onDrive)
        Assert.True(File.Exists(Path.Combine(back, "B", "z.txt")))
        ' Dispose does not cover DefaultOther, so the returned folder is removed here.
        Directory.Delete(back, True)
    End Sub

    <Fact>
    Public Sub AFullDriveStopsTheCopiesAndTheNextRunAfterFreeingSpaceCompletesThem()
        ' Upper bound 3000000 gives 3,000,001 bytes, filled from seed 7 so the content is the same
        ' on each run.
        Dim big(3000000) As Byte
        Call New Random(7).NextBytes(big)
        File.WriteAllBytes(Path.Combine(Pics, "a.bin"), big)
        Write(Path.Combine(Pics, "b.txt"), "b", 0)
        Dim filler As String = Path.Combine(Drive.Root, "filler")
        Using stream As New FileStream(filler, FileMode.Create)
            Dim block(1048575) As Byte
            ' The drive is filled in 1,048,576-byte blocks until its free space is at most
            ' 2,000,000 bytes, less than a.bin's size. Flush(True) writes each block to disk so
            ' the free-space reading follows.
            Do While New DriveInfo(Drive.Root).AvailableFreeSpace > 2000000
                stream.Write(block, 0, block.Length)
                stream.Flush(True)
            Loop
        End Using
        Sync(FT.MyPictures)
        ' With the drive full, the copies stop, so even the small b.txt is not on the drive.
        Assert.False(File.Exists(Path.Combine(DrivePics, "b.txt")))

        ' Once the filler is deleted, the next run must complete both copies, and the PC's a.bin
        ' must stay unchanged.
        File.Delete(filler)
        Sync(FT.MyPictures)
        Assert.Equal(big, File.ReadAllBytes(Path.Combine(Pics, "a.bin")))
        Assert.Equal(big, File.ReadAllBytes(Path.Combine(DrivePics, "a.bin")))
        Assert.True(File.Exists(Path.Combine(DrivePics, "b.txt")))
    End Sub

    <Fact>
    Public Sub SyncNowSyncsTheTickedRowsShowsTheTimeAndWarnsOfDeletionsOnce()
        Dim music As String = Path.Combine(FTFileSyncFolders.GetFolderPath(FT.MyMusic), Name)
        Dim videos As String = Path.Combine(FTFileSyncFolders.GetFolderPath(FT.MyVideos), Name)
        Directory.CreateDirectory(music)
        Directory.CreateDirectory(videos)
        Write(Path.Combine(Pics, "p.txt"), "p", -5)
        Write(Path.Combine(music, "m.txt"), "m", -5)
        Write(Path.Combine(videos, "v.txt"), "v", -5)
        ' ShutDown runs in Finally, so the window is closed even when an assertion fails.
        Dim form As FTMainForm = StartProgram()
        Try
            ' The drive is chosen from the drive menu, as the user does
            DriveMenuItem(form, Drive.Root).PerformClick()
            For i As Integer = 0 To FTSyncDataType.sync_data_other
                ' Only the Pictures and Music rows are ticked, out of rows 0 through
                ' sync_data_other.
                form.AllFolders.Items(i).Checked = (i = FTSyncDataType.sync_data_pics OrElse i = FTSyncDataType.sync_data_music)
            Next
            SyncNow(form)
            Assert.True(File.Exists(Path.Combine(DrivePics, "p.txt")))
            Assert.True(File.Exists(Path.Combine(PathOnDrive("[MyMusic]"), "m.txt")))
            ' Videos is unticked, so its folder must not even be created on the drive.
            Assert.False(Directory.Exists(PathOnDrive("[MyVideos]")))
            Assert.StartsWith(GetString("FTMainForm", "LastSync"), form.device_last_sync_caption.Text)
            ' No owned form means no deletion warning was shown for a run without deletions.
            Assert.Empty(form.OwnedForms)

            File.Delete(Path.Combine(Pics, "p.txt"))
            SyncNow(form)
            ' The first run with a deletion shows exactly one FTDeletionWarningForm. It is closed
            ' so the next check starts from no owned forms.
            Assert.IsType(Of FTDeletionWarningForm)(form.OwnedForms.Single())
            form.OwnedForms.Single().Close()
            File.Delete(Path.Combine(music, "m.txt"))
            ' A second deletion must not show the warning again, but must still be carried to the
            ' drive.
            SyncNow(form)
            Assert.Empty(form.OwnedForms)
            Assert.False(File.Exists(Path.Combine(PathOnDrive("[MyMusic]"), "m.txt")))
        Finally
            ShutDown(form)
        End Try
    End Sub

    ''' <summary>
    ''' Clicks Sync Now and pumps messages until the form is no longer busy, for up to 60000 ms.
    ''' DoEvents then processes what the end of the run posted, such as the warning form.
    ''' </summary>
    Private Shared Sub SyncNow(ByVal form As FTMainForm)
        form.btn_sync.PerformClick()
        PumpUntil(Function() Not form.IsBusy, 60000)
        Application.DoEvents()
    End Sub

End Class
