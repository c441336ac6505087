Imports JaldaRel.FileSyncCommon
Imports Redemption

''' <summary>
''' Instant sync: after the first full sync (Sync Now) the main window switches instant mode on by itself,
''' and its two agents carry each later change across without Sync being pressed.
''' </summary>
Public Class InstantSyncTests

    Private LastSyncTimes As New List(Of Date)

    ''' <summary>
    ''' The main window on the test drive with only the given rows ticked and instant mode on in the
    ''' options, after the Sync Now that makes the partnership.
    ''' </summary>
    Private Function StartInstant(ByVal drive As TestDrive, ByVal row As FTSyncDataType) As FTMainForm
        SettingsFormSettings.Default.UpdateInstantly = True
        Dim form As FTMainForm = StartProgram()
        WaitForDrive(form, drive)
        ' The drive is chosen from the drive menu, as the user does
        DriveMenuItem(form, drive.Root).PerformClick()
        For i As Integer = 0 To form.AllFolders.Items.Count - 1
            form.AllFolders.Items(i).Checked = (i = row)
        Next
        form.btn_sync.PerformClick()
        ' IsEstablished closes the shared connection, so it is asked only once the sync has ended
        Assert.True(PumpUntil(Function() Not form.IsBusy, 60000) AndAlso form.IsEstablished(drive.Drive.DrivePlug2SyncID), "The first full sync did not end.")
        AddHandler form.ImmediateFileSyncAgent.OnLastSyncTimeUpdate, Sub(t As Date) LastSyncTimes.Add(t)
        AddHandler form.ImmediateOutlookSyncAgent.OnLastSyncTimeUpdate, Sub(t As Date) LastSyncTimes.Add(t)
        Return form
    End Function

    Private Function LastSyncRaisedSince(ByVal time As Date) As Boolean
        Return LastSyncTimes.Exists(Function(t) t >= time)
    End Function

    Private Shared Function FindItem(ByVal folder As RDOFolder, ByVal subject As String) As RDOMail
        For Each item As RDOMail In folder.Items
            If item.Subject = subject Then Return item
        Next
        For i As Integer = 1 To folder.Folders.Count
            Dim found As RDOMail = FindItem(folder.Folders(i), subject)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ' Pictures, not My Documents: under Mono My Documents is the home folder, which holds the program's own files.
    <Fact>
    Public Sub AFileSavedInPicturesReachesTheDriveAndAChangeOnTheDriveComesBack()
        Dim pictures As String = FTFileSyncFolders.GetFolderPath(FTFileSyncFolders.FTSpecialFolders.MyPictures)
        Directory.CreateDirectory(pictures)
        Using drive As New TestDrive()
            Dim form As FTMainForm = StartInstant(drive, FTSyncDataType.sync_data_pics)
            Try
                Dim name As String = "instant-" & Guid.NewGuid().ToString("N") & ".txt"
                Dim onPc As String = Path.Combine(pictures, name)
                Dim onDrive As String = Path.Combine(FTFileSyncFolders.GetDriveFolderPath(FTFileSyncFolders.FTSpecialFolders.MyPictures, drive.Drive.DriveLetter), name)

                Dim saved As Date = Now
                File.WriteAllText(onPc, "saved on the PC")
                Assert.True(PumpUntil(Function() File.Exists(onDrive) AndAlso LastSyncRaisedSince(saved), 60000), "The file did not reach the drive.")
                Assert.Equal("saved on the PC", File.ReadAllText(onDrive))

                Dim changed As Date = Now
                File.WriteAllText(onDrive, "changed on the drive")
                Assert.True(PumpUntil(Function() File.ReadAllText(onPc) = "changed on the drive" AndAlso LastSyncRaisedSince(changed), 60000), "The change did not come back.")
            Finally
                ShutDown(form)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AnItemAddedToTheProfileReachesTheDrivePstAndOneDeletedThereGoesFromIt()
        Using drive As New TestDrive()
            Dim form As FTMainForm = StartInstant(drive, FTSyncDataType.sync_data_outlook)
            Dim profile As New RDOSession
            Dim drivePst As New RDOSession
            Try
                profile.Logon()
                Dim driveStore As RDOStore = drivePst.LogonPstStore(Path.Combine(drive.Root, "Plug2Sync", "Outlook", FTGlobals.GetDefaultPstName(profile, "")))
                Dim subject As String = "Instant " & Guid.NewGuid().ToString("N")

                Dim added As Date = Now
                Dim item As RDOMail = profile.GetDefaultFolder(rdoDefaultFolders.olFolderInbox).Items.Add("IPM.Note")
                item.Subject = subject
                item.Save()
                Assert.True(PumpUntil(Function() FindItem(driveStore.IPMRootFolder, subject) IsNot Nothing AndAlso LastSyncRaisedSince(added), 60000), "The item did not reach the drive PST.")

                Dim deleted As Date = Now
                FindItem(driveStore.IPMRootFolder, subject).Delete()
                Assert.True(PumpUntil(Function() FindItem(profile.GetDefaultFolder(rdoDefaultFolders.olFolderInbox), subject) Is Nothing AndAlso LastSyncRaisedSince(deleted), 60000), "The item deleted on the drive stayed in the profile.")
            Finally
                drivePst.Logoff()
                profile.Logoff()
                ShutDown(form)
            End Try
        End Using
    End Sub

End Class
