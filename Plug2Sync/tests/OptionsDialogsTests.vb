Imports System.Threading
Imports Redemption
Imports JaldaRel.FileSyncCommon

''' <summary>
''' Tools › Options and the filter, deletion and custom-folder dialogs: OK writes the drive's settings
''' file and a new dialog reads the values back; the filters set there change what a sync copies.
''' </summary>
Public Class OptionsDialogsTests

    ''' <summary>The log and the PC database, as the main form's start makes them.</summary>
    Public Sub New()
        ' Points the log and the database at the per-user folder under application data that the
        ' program's start uses, so the settings and records written here are the ones the dialogs
        ' and the sync read.
        Dim data As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "braveBex", "Plug2Sync")
        JaldaRel.Log.FTLog.Configure(data, False)
        ' InitDB runs only while no shared connection exists, so a later instance of this class
        ' reuses the one already open.
        If JaldaRel.Helpers.FTDbHelper.SQLConnection Is Nothing Then InitDB(data)
    End Sub

    ''' <summary>Shows the dialog (its Load reads the settings), lets the test change it, presses OK.</summary>
    Private Shared Sub PressOK(ByVal f As Form, ByVal change As Action)
        f.Show()
        ' The change runs after Show because Load fills the controls from the settings file;
        ' values set before Show would be overwritten by Load.
        change()
        ' Find searches nested containers too, so the OK button is found even inside a panel;
        ' indexing with (0) throws if no control has that name.
        CType(f.Controls.Find("ButtonOK", True)(0), Button).PerformClick()
        ' Lets the messages raised by the click be handled before the form is disposed.
        Application.DoEvents()
        f.Dispose()
    End Sub

    Private Shared Function Box(ByVal f As Form, ByVal name As String) As CheckBox
        Return CType(f.Controls.Find(name, True)(0), CheckBox)
    End Function

    Private Shared Function SettingsFile(ByVal name As String) As String
        ' Looks in the folder FTSettingsProvider reports, which is where the dialogs save their
        ' config files.
        Return Path.Combine(New FTSettingsProvider().GetAppSettingsPath(), name)
    End Function

    ''' <summary>Runs the program's full sync of the given root folders on the active drive and waits for it.</summary>
    Private Shared Sub Sync(ByVal folders() As FTRootFolder, ByVal outlook As Boolean)
        ' Uses the active drive's letter and ID, so the settings the dialogs saved for that drive
        ' are the ones the sync applies; every custom folder is an empty string.
        RunSync(ActiveDrive.DriveLetter, ActiveDrive.DrivePlug2SyncID, folders, outlook, New FTCustomFolders("", "", "", "", "", ""), False)
    End Sub

    <Fact>
    Public Sub OptionsSavesTheScheduleStartWithWindowsAndTrayIconAndTheMainWindowRereadsTheSchedule()
        Using drive As New TestDrive
            ' Makes sure the per-user Run key exists before OK writes the start-with-Windows
            ' setting.
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run").Close()
            ' Reading the default instance creates the main form, whose auto-sync timer the OK
            ' handler is expected to switch on.
            Dim main As FTMainForm = Plug2Sync.My.MyProject.Forms.FTMainForm
            Dim f As New FormSettings
            PressOK(f, Sub()
                           f.RadioButtonAutomatically.Checked = True
                           f.RadioButtonWeekly.Checked = True
                           f.NumericUpDown1.Value = 2
                           f.CheckBoxTue.Checked = False
                           f.CheckBoxTime2.Checked = False
                           ' Only the time of day is read back later (07:15), so the date that
                           ' Today supplies does not matter.
                           f.DateTimePickerTime1.Value = Today.AddHours(7).AddMinutes(15)
                           f.CheckBoxStartUp.Checked = True
                           f.CheckBoxIcon.Checked = False
                       End Sub)
            Assert.True(File.Exists(SettingsFile("Settings.config")))
            Assert.True(main.TimerAutoSync.Enabled)
            Using again As New FormSettings
                again.Show()
                Assert.True(again.RadioButtonWeekly.Checked)
                Assert.Equal(2D, again.NumericUpDown1.Value)
                ' One OrElse chain, so it passes only when all three boxes read back unchecked.
                Assert.False(again.CheckBoxTue.Checked OrElse again.CheckBoxTime2.Checked OrElse again.CheckBoxIcon.Checked)
                Assert.Equal(New TimeSpan(7, 15, 0), again.DateTimePickerTime1.Value.TimeOfDay)
                Assert.True(again.CheckBoxStartUp.Checked)
            End Using
            ' Clears the default instance, so a later test gets a new main form rather than this
            ' one with its timer running.
            Plug2Sync.My.MyProject.Forms.FTMainForm = Nothing
        End Using
    End Sub

    <Fact>
    Public Sub FileFilterDeletionAndCustomFolderDialogsSaveOnOKAndANewDialogReadsTheValuesBack()
        Using drive As New TestDrive
            Dim pictures As New FormMyDocumentsFilters With {.DataType = FTFileSyncFolders.FTSpecialFolders.MyPictures}
            ' Only the index is compared on read-back, so what entry 3 stands for does not matter.
            PressOK(pictures, Sub() pictures.ComboBoxSyncThePast.SelectedIndex = 3)
            Dim deletion As New FormDeletionOptions
            PressOK(deletion, Sub()
                                  deletion.CheckBoxDeleteFilesPermanently.Checked = True
                                  deletion.CheckBoxMoveItemToDeletedItems.Checked = False
                              End Sub)
            ' The folder sits beside the drive root, not inside it; FullName resolves the ".." so
            ' the path read back compares equal.
            Dim music As String = Directory.CreateDirectory(Path.Combine(drive.Root, "..", "music")).FullName
            Dim folders As New FormCustomFoldersSettings
            PressOK(folders, Sub() folders.TextBoxMyMusic.Text = music)
            Assert.True(File.Exists(SettingsFile("FileFilters.config")) AndAlso File.Exists(SettingsFile("FormDeletionOptions.config")))

            Using again As New FormMyDocumentsFilters With {.DataType = FTFileSyncFolders.FTSpecialFolders.MyPictures}
                again.Show()
                Assert.Equal(3, again.ComboBoxSyncThePast.SelectedIndex)
            End Using
            Using again As New FormDeletionOptions
                again.Show()
                Assert.True(again.CheckBoxDeleteFilesPermanently.Checked And Not again.CheckBoxMoveItemToDeletedItems.Checked)
            End Using
            Using again As New FormCustomFoldersSettings
                again.Show()
                Assert.Equal(music, again.TextBoxMyMusic.Path)
                ' The default music folder is removed first, so the check below holds only if Set
                ' to default leaves a path to an existing folder in the box.
                Directory.Delete(FTCustomFolders.DefaultMyMusic)
                again.ButtonSetToDefault.PerformClick()
                Assert.True(Directory.Exists(again.TextBoxMyMusic.Path))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TheOutlookFilterDialogsSaveOnOKAndANewDialogReadsTheValuesBack()
        Using drive As New TestDrive
            ' Each config file name maps to a factory, so the loop makes one dialog to save and a
            ' fresh one to read back.
            Dim dialogs As New Dictionary(Of String, Func(Of Form)) From {
                {"Calendars.config", Function() New FormCalendarFilters}, {"Emails.config", Function() New FormEmailFilters},
                {"Tasks.config", Function() New FormTaskFilters}, {"Contacts.config", Function() New FormContactFilters},
                {"Journals.config", Function() New FormJournalFilters}}
            For Each d In dialogs
                Dim f As Form = d.Value.Invoke()
                PressOK(f, Sub()
                               ' Box finds the check boxes by name, so all five dialogs must have
                               ' controls with exactly these names.
                               Box(f, "CheckBoxSyncPrivate").Checked = True
                               Box(f, "CheckBoxWithCategories").Checked = True
                           End Sub)
                Assert.True(File.Exists(SettingsFile(d.Key)), d.Key)
                Using again As Form = d.Value.Invoke()
                    again.Show()
                    ' And evaluates both sides; the key is passed as the message to show which
                    ' dialog failed.
                    Assert.True(Box(again, "CheckBoxSyncPrivate").Checked And Box(again, "CheckBoxWithCategories").Checked, d.Key)
                End Using
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TheMusicFilterSetInItsDialogKeepsLargeFilesOffTheDrive()
        Using drive As New TestDrive
            Dim music As String = FTFileSyncFolders.GetFolderPath(FTFileSyncFolders.FTSpecialFolders.MyMusic)
            Directory.CreateDirectory(music)
            ' Byte(99) holds 100 bytes and Byte(4999) 5000; the size limit of "2" in the first
            ' unit of the combo box must fall between them for only small.txt to be copied.
            File.WriteAllBytes(Path.Combine(music, "small.txt"), New Byte(99) {})
            File.WriteAllBytes(Path.Combine(music, "large.txt"), New Byte(4999) {})
            Dim f As New FormMyDocumentsFilters With {.DataType = FTFileSyncFolders.FTSpecialFolders.MyMusic}
            PressOK(f, Sub()
                           f.CheckBoxFileSize.Checked = True
                           f.TextBoxFileSize.Text = "2"
                           f.ComboBoxFileSize.SelectedIndex = 0
                       End Sub)
            Sync({New FTRootFolder(FTFileSyncFolders.FTSpecialFolders.MyMusic, True)}, False)
            ' Collects file names from anywhere under the drive root, so the check does not depend
            ' on where on the drive the sync puts them.
            Dim copied = Directory.GetFiles(drive.Root, "*.txt", SearchOption.AllDirectories).Select(Function(p) Path.GetFileName(p)).ToArray()
            ' The sources are deleted before the assertion, so they are removed even when it
            ' fails.
            File.Delete(Path.Combine(music, "small.txt")) : File.Delete(Path.Combine(music, "large.txt"))
            ' A one-element array: small.txt must be copied exactly once and large.txt not at all.
            Assert.Equal({"small.txt"}, copied)
        End Using
    End Sub

    Private Shared Sub AddAppointment(ByVal calendar As RDOFolder, ByVal subject As String, ByVal sensitivity As Integer, ByVal category As String)
        Dim item As RDOMail = calendar.Items.Add("IPM.Appointment")
        item.Subject = subject
        item.Sensitivity = sensitivity
        ' The keyword field is written as a one-element array; with Nothing the appointment gets
        ' no category.
        If category IsNot Nothing Then item.Fields(calendar.GetIDsFromNames("{00020329-0000-0000-C000-000000000046}", "Keywords") Or &H101E) = {category}
        item.Save()
    End Sub

    <Fact>
    Public Sub TheCalendarFilterListsTheProfileCategoriesAndKeepsPrivateAndExcludedItemsOffTheDrive()
        ' A new profile folder per run, handed over through the environment variable, keeps these
        ' appointments and categories apart from every other test's profile.
        Dim profile As String = Path.Combine(Path.GetTempPath(), "plug2sync-profile-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("PLUG2SYNC_OUTLOOK_PROFILE", profile)
        Try
            Using drive As New TestDrive
                Dim session As New RDOSession
                session.Logon()
                Dim calendar As RDOFolder = session.GetDefaultFolder(rdoDefaultFolders.olFolderCalendar)
                ' The category list is stored as a hidden item of the calendar; the dialog is
                ' expected to list its two names in the order given.
                Dim list As RDOMail = calendar.HiddenItems.Add("IPM.Configuration.CategoryList")
                list.Fields(&H7C080102) = Text.Encoding.UTF8.GetBytes("<categories><category name=""Geschäft""/><category name=""Travel""/></categories>")
                list.Save()
                AddAppointment(calendar, "plain", 0, "Travel")
                ' Sensitivity 2 is Outlook's private level, the same value the contact filter test
                ' uses.
                AddAppointment(calendar, "private", 2, Nothing)
                AddAppointment(calendar, "holiday", 0, "Geschäft")
                ' The session is closed before the dialog and the sync open the profile
                ' themselves.
                session.Logoff()

                Dim f As New FormCalendarFilters
                PressOK(f, Sub()
                               ' Runs inside the change callback, after Load, so it checks what
                               ' Load put into the list.
                               Assert.Equal({"Geschäft", "Travel"}, f.ListBoxCategories.Items.Cast(Of String)())
                               f.CheckBoxSyncPrivate.Checked = True
                               f.CheckBoxWithCategories.Checked = True
                               ' Index 0 is "Geschäft"; with these settings the sync is expected
                               ' to leave "private" and "holiday" behind and copy only "plain".
                               f.ListBoxCategories.SetItemChecked(0, True)
                           End Sub)
                ' No file folders, Outlook only.
                Sync({}, True)

                ' Single throws unless the drive holds exactly one PST.
                Dim pst As String = Directory.GetFiles(Path.Combine(drive.Root, "Plug2Sync", "Outlook"), "*.pst").Single()
                Dim copy As New RDOSession
                Dim store = copy.LogonPstStore(pst)
                Dim subjects = store.IPMRootFolder.Folders("Calendar").Items.Cast(Of RDOMail)().Select(Function(i) i.Subject)
                Assert.Equal({"plain"}, subjects)
                copy.Logoff()
            End Using
        Finally
            ' Finally clears the variable and deletes the temporary profile even when an assertion
            ' fails.
            Environment.SetEnvironmentVariable("PLUG2SYNC_OUTLOOK_PROFILE", Nothing)
            Directory.Delete(profile, True)
        End Try
    End Sub

End Class
