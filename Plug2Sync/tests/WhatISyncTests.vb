Imports System.Drawing
Imports System.Reflection
Imports JaldaRel.FileSyncCommon
Imports Redemption

''' <summary>
''' The "What I sync" dialogs as the main window opens them from a row's link: the dialog is driven by a
''' timer while it is shown, a folder is unticked and OK pressed; then the drive database and the next sync
''' are checked.
''' </summary>
Public Class WhatISyncTests
    Implements IDisposable

    ''' <summary>
    ''' A new folder name for each test instance; the constructor hands it to the program through
    ''' the environment, and Dispose removes it if it was created.
    ''' </summary>
    Private ReadOnly Profile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Outlook-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Both stay Nothing until Main is first read, so a test that never touches Main starts no
    ''' program and mounts no drive.
    ''' </summary>
    Private MainForm As FTMainForm
    Private TestDriveValue As TestDrive

    ''' <summary>The main window, started on the test's own thread (a window belongs to the thread that made it), then the drive.</summary>
    Private ReadOnly Property Main As FTMainForm
        Get
            If MainForm Is Nothing Then
                ' The program starts before the drive is mounted, so the form sees the drive
                ' arrive and adds it to its drive menu.
                MainForm = StartProgram()
                TestDriveValue = New TestDrive
                WaitForDrive(MainForm, TestDriveValue)
                ' Set again after the wait, so the test drive is the active drive when Main
                ' returns.
                ActiveDrive = TestDriveValue.Drive
            End If
            Return MainForm
        End Get
    End Property

    Private ReadOnly Property Drive As TestDrive
        Get
            ' Reading Main first creates the drive when needed, so TestDriveValue is set whenever
            ' Main returned a form.
            Return If(Main IsNot Nothing, TestDriveValue, Nothing)
        End Get
    End Property

    Public Sub New()
        ' Set in the constructor, before Main can start the program.
        Environment.SetEnvironmentVariable("PLUG2SYNC_OUTLOOK_PROFILE", Profile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If MainForm IsNot Nothing Then
            ' The form is shut down before the drive is unmounted, so its stores and watcher close
            ' first.
            ShutDown(MainForm)
            TestDriveValue.Dispose()
        End If
        Environment.SetEnvironmentVariable("PLUG2SYNC_OUTLOOK_PROFILE", Nothing)
        If Directory.Exists(Profile) Then Directory.Delete(Profile, True)
    End Sub

    ''' <summary>Clicks the row's "What I Sync" link; while the dialog is shown, Act runs on it.</summary>
    Private Sub ClickWhatISync(Of T As Form)(ByVal row As FTSyncDataType, ByVal act As Action(Of T))
        ' A Windows Forms timer ticks on this thread, so its Tick reaches the dialog while the
        ' link handler is still showing it.
        Dim timer As New Timer With {.Interval = 50}, shown As Boolean, failure As Exception = Nothing
        AddHandler timer.Tick, Sub()
                                   ' The first visible open form of type T; until one appears the
                                   ' tick returns and the next tick looks again.
                                   Dim dialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                   If dialog Is Nothing Then Return
                                   ' Stopped before act runs, so a later tick during act cannot
                                   ' act on the dialog a second time.
                                   timer.Stop()
                                   shown = True
                                   Try
                                       act(dialog)
                                   Catch ex As Exception
                                       ' Kept rather than thrown inside the tick, so it is raised
                                       ' on the test's own path once the handler returns.
                                       failure = ex
                                   Finally
                                       ' Closes the dialog when act did not, for example after a
                                       ' failed assertion, so the link handler can return.
                                       If dialog.Visible Then dialog.Close()
                                   End Try
                               End Sub
        timer.Start()
        ' What the row's link raises (FTListView.WhatISyncClicked); the link itself exists only once the list is painted
        GetType(FTMainForm).GetMethod("AllFolders_LinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main, {row})
        timer.Dispose()
        ' If no tick ever found the dialog, shown stays False and the test fails here.
        Assert.True(shown, "The dialog was not shown.")
        If failure IsNot Nothing Then Throw New Exception("In the dialog: " & failure.Message, failure)
    End Sub

    Private Shared Function Tree(ByVal dialog As Form) As TreeView
        ' The folder dialog and the Outlook dialog name their trees differently; Single throws
        ' unless exactly one such TreeView is found.
        Return dialog.Controls.Find(If(TypeOf dialog Is FormSyncFolderList, "TreeViewFolders", "TreeViewOutlookFolders"), True).OfType(Of TreeView)().Single()
    End Function

    Private Shared Function Node(ByVal dialog As Form, ByVal text As String) As TreeNode
        ' Searches the whole tree, not only its top level; Single throws when no node or more than
        ' one node has that text.
        Return Flatten(Tree(dialog).Nodes).Single(Function(n) n.Text = text)
    End Function

    Private Shared Function Flatten(ByVal nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        ' Yields each node before its children, depth first, so every level of the tree is
        ' searched.
        Return nodes.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(Flatten(n.Nodes)))
    End Function

    Private Shared Sub PressOK(ByVal dialog As Form)
        ' PerformClick raises the OK button's Click as a user's click would.
        CType(dialog.Controls.Find("ButtonOK", True)(0), Button).PerformClick()
    End Sub

    ''' <summary>Rows of a drive-database table, each as "column|column|...".</summary>
    Private Function DriveRows(ByVal sql As String) As List(Of String)
        Dim rows As New List(Of String), db As String = Path.Combine(Drive.Root, "Plug2Sync", "Data", "Plug2Sync.db")
        ' With no drive database yet the result is empty, so the tests that expect no rows also
        ' pass when the dialog never created it.
        If Not File.Exists(db) Then Return rows
        Using c As New System.Data.SQLite.SQLiteConnection("Data Source=" & db)
            c.Open()
            Using cmd = c.CreateCommand()
                cmd.CommandText = sql
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        ' Columns joined with "|", so a path with IsIgnored 1 reads "…/Private|1";
                        ' Convert.ToString turns a DBNull column into an empty string.
                        rows.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) Convert.ToString(r(i)))))
                    End While
                End Using
            End Using
        End Using
        Return rows
    End Function

    ''' <summary>The next full sync as StartSynchronization starts it, with the rows' ticks; waits for its end.</summary>
    Private Sub RunFullSync()
        Dim rows As FTSyncDataType() = {FTSyncDataType.sync_data_docs, FTSyncDataType.sync_data_favs, FTSyncDataType.sync_data_pics, FTSyncDataType.sync_data_music, FTSyncDataType.sync_data_video, FTSyncDataType.sync_data_other}
        Dim types As FTFileSyncFolders.FTSpecialFolders() = {FTFileSyncFolders.FTSpecialFolders.MyDocuments, FTFileSyncFolders.FTSpecialFolders.Favorites, FTFileSyncFolders.FTSpecialFolders.MyPictures, FTFileSyncFolders.FTSpecialFolders.MyMusic, FTFileSyncFolders.FTSpecialFolders.MyVideos, FTFileSyncFolders.FTSpecialFolders.Other}
        ' Rows and types pair by position; the row's enum value is its index in AllFolders, so the
        ' third pair gives MyPictures with the pictures row's tick.
        Dim folders As FTRootFolder() = rows.Select(Function(r, i) New FTRootFolder(types(i), Main.AllFolders.Items(CInt(r)).Checked)).ToArray()
        Dim custom As New FTCustomFolders("not_set", SettingsFormCustomFolders.Default.MyDocsPath, SettingsFormCustomFolders.Default.MyMusicPath, SettingsFormCustomFolders.Default.MyPicsPath, SettingsFormCustomFolders.Default.MyVideosPath, SettingsFormCustomFolders.Default.MyOtherFoldersPath)
        ' The Outlook row's tick goes as its own argument, and True is passed for the trial
        ' parameter.
        RunSync(Drive.Root, Drive.Drive.DrivePlug2SyncID, folders, Main.AllFolders.Items(CInt(FTSyncDataType.sync_data_outlook)).Checked, custom, True)
    End Sub

    <Fact>
    Public Sub AFolderUntickedInTheFolderDialogIsIgnoredOnTheDriveAndLeftOutOfTheNextSync()
        Dim pictures As String = FTFileSyncFolders.GetFolderPath(FTFileSyncFolders.FTSpecialFolders.MyPictures)
        ' Two subfolders, each with one file, so one can be unticked while the other stays.
        Directory.CreateDirectory(Path.Combine(pictures, "Trip"))
        Directory.CreateDirectory(Path.Combine(pictures, "Private"))
        File.WriteAllText(Path.Combine(pictures, "Trip", "beach.jpg"), "sea")
        File.WriteAllText(Path.Combine(pictures, "Private", "me.jpg"), "me")
        ' Unticking Outlook and Documents keeps those rows out of the full sync below.
        Main.AllFolders.Items(CInt(FTSyncDataType.sync_data_outlook)).Checked = False
        Main.AllFolders.Items(CInt(FTSyncDataType.sync_data_docs)).Checked = False
        Dim filters As SettingsFileFilters = SettingsFileFilters.Default
        ' Skip-large-files on for pictures is what makes the dialog's filter label read "On".
        filters.MyPicsSkipLargeFiles = True
        filters.Save()
        Try
            ClickWhatISync(Of FormSyncFolderList)(FTSyncDataType.sync_data_pics,
                Sub(dialog)
                    Assert.Equal(pictures, Tree(dialog).Nodes(0).ToolTipText)
                    Assert.Equal("On", dialog.Controls.Find("LabelFilter", True)(0).Text)
                    ' Ticking the root also ticks its subfolders, which the next assert checks on
                    ' Private.
                    Tree(dialog).Nodes(0).Checked = True
                    Assert.True(Node(dialog, "Private").Checked)
                    Node(dialog, "Private").Checked = False
                    PressOK(dialog)
                End Sub)

            Assert.True(Main.AllFolders.Items(CInt(FTSyncDataType.sync_data_pics)).Checked)
            ' Ordered by path, Private comes before Trip: Private recorded as ignored (1), Trip
            ' kept (0); the LIKE patterns match '/'-separated paths.
            Assert.Equal({Path.Combine(pictures, "Private") & "|1", Path.Combine(pictures, "Trip") & "|0"},
                         DriveRows("SELECT FolderPath, IsIgnored FROM tblIgnoredFileFolders WHERE FolderPath LIKE '%/Trip' OR FolderPath LIKE '%/Private' ORDER BY FolderPath"))
            RunFullSync()
            Dim copy As String = FTFileSyncFolders.GetDriveFolderPath(FTFileSyncFolders.FTSpecialFolders.MyPictures, Drive.Root)
            Assert.True(File.Exists(Path.Combine(copy, "Trip", "beach.jpg")))
            ' The ignored subfolder must not reach the drive, while the kept one's file does.
            Assert.False(Directory.Exists(Path.Combine(copy, "Private")))
        Finally
            ' Both subfolders are deleted even when an assert failed, so later tests see the
            ' pictures folder without them.
            Directory.Delete(Path.Combine(pictures, "Trip"), True)
            Directory.Delete(Path.Combine(pictures, "Private"), True)
        End Try
    End Sub

    <Fact>
    Public Sub OKOnOtherFoldersWithNoFolderAddedRegistersNoCustomFolder()
        ' PressOK is the whole action; with no custom folder added, no row may reach
        ' tblCustomFolders.
        ClickWhatISync(Of FormSyncFolderList)(FTSyncDataType.sync_data_other, AddressOf PressOK)
        Assert.Empty(DriveRows("SELECT FolderPath FROM tblCustomFolders"))
    End Sub

    <Fact>
    Public Sub TheFolderDialogDoesNotAnswerOKWhenThePCDatabaseCannotTakeTheDrive()
        Dim pictures As String = FTFileSyncFolders.GetFolderPath(FTFileSyncFolders.FTSpecialFolders.MyPictures)
        Directory.CreateDirectory(pictures)
        Main.AllFolders.Items(CInt(FTSyncDataType.sync_data_pics)).Checked = True
        ' An empty database stands for a PC database that cannot take the drive (no tblDevices)
        Dim pcDatabase As System.Data.SQLite.SQLiteConnection = JaldaRel.Helpers.FTDbHelper.SQLConnection
        ' An empty in-memory database replaces the PC connection while the dialog saves.
        JaldaRel.Helpers.FTDbHelper.SQLConnection = New System.Data.SQLite.SQLiteConnection("Data Source=:memory:")
        Try
            ClickWhatISync(Of FormSyncFolderList)(FTSyncDataType.sync_data_pics, AddressOf PressOK)
            ' The pictures row keeps its tick, and no ignore rows reach the drive database.
            Assert.True(Main.AllFolders.Items(CInt(FTSyncDataType.sync_data_pics)).Checked)
            Assert.Empty(DriveRows("SELECT FolderPath FROM tblIgnoredFileFolders"))
        Finally
            ' The in-memory connection is disposed and the real one put back, so the rest of the
            ' test and ShutDown use the PC database again.
            JaldaRel.Helpers.FTDbHelper.SQLConnection.Dispose()
            JaldaRel.Helpers.FTDbHelper.SQLConnection = pcDatabase
        End Try
    End Sub

    <Fact>
    Public Sub TheWhatISyncDialogsDoNotAnswerOKWhileTheDriveDatabaseIsBusy()
        Directory.CreateDirectory(FTFileSyncFolders.GetFolderPath(FTFileSyncFolders.FTSpecialFolders.MyPictures))
        Main.AllFolders.Items(CInt(FTSyncDataType.sync_data_pics)).Checked = True
        Main.AllFolders.Items(CInt(FTSyncDataType.sync_data_outlook)).Checked = True
        ' Another program writing to the drive's database: the dialogs' saves wait for it and give up
        Using holder As New JaldaRel.DriveDatabase.FTDriveDbProvider(Drive.Root)
            ' The open transaction holds the drive database for both dialogs; the provider is
            ' disposed only after both have pressed OK.
            holder.Transaction = holder.BeginTransaction()
            ClickWhatISync(Of FormSyncFolderList)(FTSyncDataType.sync_data_pics, AddressOf PressOK)
            ClickWhatISync(Of FormSyncOutlookList)(FTSyncDataType.sync_data_outlook, AddressOf PressOK)
        End Using
        ' Neither row loses its tick when the saves could not get through.
        Assert.True(Main.AllFolders.Items(CInt(FTSyncDataType.sync_data_pics)).Checked)
        Assert.True(Main.AllFolders.Items(CInt(FTSyncDataType.sync_data_outlook)).Checked)
    End Sub

    Private Function DriveStore() As RDOStore
        ' A new Redemption session opens the PST that the sync writes under the drive's Outlook
        ' folder.
        Return New RDOSession().LogonPstStore(Path.Combine(Drive.Root, "Plug2Sync", "Outlook", "Outlook.pst"))
    End Function

    <Fact>
    Public Sub AnOutlookFolderUntickedInTheOutlookDialogIsIgnoredOnTheDriveAndLeftOutOfTheNextSync()
        Dim session As New RDOSession
        session.Logon()
        Dim notes As RDOFolder = session.GetDefaultFolder(rdoDefaultFolders.olFolderNotes)
        Dim calendar As RDOFolder = session.GetDefaultFolder(rdoDefaultFolders.olFolderCalendar)
        ' One item each in Notes and Calendar of the default store, so the drive copy can show
        ' which folder was synced.
        For Each f In {notes, calendar}
            Dim item As RDOMail = f.Items.Add("IPM.Note")
            item.Subject = f.Name & " item"
            item.Save()
        Next
        ' Relies on the enum order from docs to other, so every file row is unticked and only
        ' Outlook takes part in the sync.
        For row As Integer = FTSyncDataType.sync_data_docs To FTSyncDataType.sync_data_other
            Main.AllFolders.Items(row).Checked = False
        Next
        ClickWhatISync(Of FormSyncOutlookList)(FTSyncDataType.sync_data_outlook,
            Sub(dialog)
                Assert.Equal("Outlook", Tree(dialog).Nodes(0).Text)
                ' Deleted Items is shown in gray in the Outlook tree.
                Assert.Equal(Color.Gray, Node(dialog, "Deleted Items").ForeColor)
                Node(dialog, "Notes").Checked = False
                PressOK(dialog)
            End Sub)

        Assert.True(Main.AllFolders.Items(CInt(FTSyncDataType.sync_data_outlook)).Checked)
        Dim records As List(Of String) = DriveRows("SELECT EntryID, IsIgnored FROM tblIgnoredOutlookFolders")
        ' Notes is recorded as ignored and Calendar as kept, keyed by each folder's EntryID.
        Assert.Contains(notes.EntryID & "|1", records)
        Assert.Contains(calendar.EntryID & "|0", records)
        RunFullSync()
        Dim driveRoot As RDOFolder = DriveStore().IPMRootFolder
        Assert.Equal(1, driveRoot.Folders("Calendar").Items.Count)
        ' Notes is either missing from the drive store or empty.
        Assert.True(driveRoot.Folders("Notes") Is Nothing OrElse driveRoot.Folders("Notes").Items.Count = 0)

        ' Unticking every folder takes the Outlook row out of the sync.
        ClickWhatISync(Of FormSyncOutlookList)(FTSyncDataType.sync_data_outlook,
            Sub(dialog)
                ' Unticks every folder under the store's root node.
                For Each n As TreeNode In Tree(dialog).Nodes(0).Nodes
                    n.Checked = False
                Next
                PressOK(dialog)
            End Sub)
        Assert.False(Main.AllFolders.Items(CInt(FTSyncDataType.sync_data_outlook)).Checked)
    End Sub

    <Fact>
    Public Sub ADrivePSTMadeForTheDialogGoesAgainWhenNothingUnderItIsTickedAfterShowOnlyMarked()
        Dim session As New RDOSession
        session.Logon()
        ' A second store, kept in the test's profile folder, for which the dialog makes a PST on
        ' the drive.
        session.Stores.AddPSTStore(Path.Combine(Profile, "Archive.pst"), 1, "Archive")
        Dim drivePst As String = Path.Combine(Drive.Root, "Plug2Sync", "Outlook", "Archive.pst")
        ClickWhatISync(Of FormSyncOutlookList)(FTSyncDataType.sync_data_outlook,
            Sub(dialog)
                ' The drive PST already exists by the time the dialog is visible.
                Assert.True(File.Exists(drivePst))
                Dim showMarked = CType(dialog.Controls.Find("CheckBoxShowMarked", True)(0), CheckBox)
                ' Show-marked is ticked and unticked again before OK, with nothing under the
                ' archive ticked.
                showMarked.Checked = True
                showMarked.Checked = False
                PressOK(dialog)
            End Sub)
        ' After OK the drive PST made for the dialog has been removed.
        Assert.False(File.Exists(drivePst))
    End Sub

    <Fact>
    Public Sub TheOutlookDialogListsTheDefaultStoreWhenTheDrivePSTCannotBeOpened()
        Directory.CreateDirectory(Path.Combine(Drive.Root, "Plug2Sync", "Outlook"))
        ' A file with text instead of PST content stands in the drive PST's place.
        File.WriteAllText(Path.Combine(Drive.Root, "Plug2Sync", "Outlook", "Outlook.pst"), "damaged")
        ' The dialog still opens, listing the default store, whose Calendar is ticked.
        ClickWhatISync(Of FormSyncOutlookList)(FTSyncDataType.sync_data_outlook,
            Sub(dialog) Assert.True(Node(dialog, "Calendar").Checked))
    End Sub

End Class
