' Lets the user choose which Outlook folders sync with the PST copies kept under Plug2Sync\Outlook
' on a drive, showing PC stores and drive PSTs merged into one checkable tree. Initialize must run
' after construction: it loads the localized texts, logs on to the MAPI profile through
' Redemption, and pairs each profile store with the drive PST of the same file name. It then
' builds each store's subtree by merging the PC and drive folder hierarchies by name. Check states
' come from the drive database's ignored-folder list or, on a rebuild, from the tree's own states,
' and AfterCheck passes a change down to descendants. OK writes every node's state into the drive
' database in one transaction, while OK and Cancel delete drive PSTs that were created for this
' dialog and are not kept; in trial mode every node outside the default store's root and standard
' folders is grayed and locked.
Imports JaldaRel.CustomUI
Imports JaldaRel.Log
Imports JaldaRel.DriveDatabase
Imports JaldaRel.Helpers
Imports JaldaRel.Database
Imports Microsoft.VisualBasic

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class FormSyncOutlookList

    ''' <summary>
    ''' Keys are the entry IDs of the profile's standard calendar, contacts, inbox, journal, notes,
    ''' sent items and tasks folders, refilled on every tree fill; only key lookups through Contains
    ''' are made, in trial mode, to decide which PC folders stay selectable.
    ''' </summary>
    Private DefaultFolderCollection As Collection
    ''' <summary>
    ''' Size of the ignored-folder list loaded for the store being filled, taken before
    ''' ListStoreFolders adds its own root entries. Zero means nothing was saved for that store yet,
    ''' which GetFoldersEx and IsIgnoredFolder treat as a first run.
    ''' </summary>
    Private IgnoredFolderCount As Integer

    Private isTrialValue As Boolean
    Private isEnabledValue As Boolean
    Private usePartnersFoldersValue As Boolean

    ''' <summary>
    ''' Set by the constructor. When True, nodes outside the default store's standard folders are
    ''' grayed and start unchecked, and BeforeCheck refuses any check change on a gray node.
    ''' </summary>
    Public Property IsTrial() As Boolean
        Get
            Return Me.isTrialValue
        End Get
        Set(ByVal Value As Boolean)
            Me.isTrialValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Reset to False by Initialize and set to True while saving as soon as a checked root or
    ''' folder is met, so after OK it tells whether anything at all was selected for sync.
    ''' </summary>
    Public Property IsEnabled() As Boolean
        Get
            Return Me.isEnabledValue
        End Get
        Set(ByVal Value As Boolean)
            Me.isEnabledValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to the drive database when the ignored-folder list is loaded; in IsIgnoredFolder it
    ''' makes folders missing from an already saved list start as ignored instead of following their
    ''' parent.
    ''' </summary>
    Public Property UsePartnersFolders() As Boolean
        Get
            Return Me.usePartnersFoldersValue
        End Get
        Set(ByVal Value As Boolean)
            Me.usePartnersFoldersValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the calendar, contact, task, journal and mail filter settings in that order. A
    ''' private, old-item or completed-item exclusion returns True at once; a section whose category
    ''' exclusion is on returns right there, True only when its category list exists and has
    ''' entries.
    ''' </summary>
    Public ReadOnly Property IsFilterOn() As Boolean
        Get
            Dim ret As Boolean = False
            'calendar
            With SettingsCalendarFilter.Default
                If .ExcludePrivateItems Then Return True
                If .ExcludeOldItems Then Return True
                If .ExludeCategories Then
                    If Not .ExcludedCategories Is Nothing Then
                        If .ExcludedCategories.Count > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                End If
            End With
            'contact
            With SettingsContactFilter.Default
                If .ExcludePrivateItems Then Return True
                If .ExludeCategories Then
                    If Not .ExcludedCategories Is Nothing Then
                        If .ExcludedCategories.Count > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                End If
            End With
            'tasks
            With SettingsTaskFilter.Default
                If .ExcludePrivateItems Then Return True
                If .ExcludeCompleted Then Return True
                If .ExludeCategories Then
                    If Not .ExcludedCategories Is Nothing Then
                        If .ExcludedCategories.Count > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                End If
            End With
            'journal
            With SettingsJournalFilter.Default
                If .ExcludePrivateItems Then Return True
                If .ExcludeOldItems Then Return True
                If .ExludeCategories Then
                    If Not .ExcludedCategories Is Nothing Then
                        If .ExcludedCategories.Count > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                End If
            End With
            'mail
            With SettingsEmailFilter.Default
                If .ExcludePrivateItems Then Return True
                If .ExcludeOldItems Then Return True
                If .ExludeCategories Then
                    If Not .ExcludedCategories Is Nothing Then
                        If .ExcludedCategories.Count > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                End If
            End With
            ' Reached only when no section had category exclusion on and no other exclusion was
            ' set.
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Root of the drive being set up, also used to open the drive database; the PST folder is
    ''' built as Drive &amp; "\Plug2Sync" combined with "Outlook", so "E:" gives
    ''' E:\Plug2Sync\Outlook.
    ''' </summary>
    Private _Drive As String
    Public Property Drive() As String
        Get
            Return Me._Drive
        End Get
        Set(ByVal value As String)
            Me._Drive = value
        End Set
    End Property

    ''' <summary>
    ''' One-shot flag read by AfterCheck: if it is still set there, it is cleared and the change is
    ''' not passed to child nodes. Code sets it right before assigning Checked, and BeforeCheck
    ''' clears it on every check change.
    ''' </summary>
    Private IgnoreCheckEvent As Boolean = False

    ''' <summary>
    ''' Only stores the drive and trial flag; the tree stays empty until Initialize is called,
    ''' because the Load handler does nothing.
    ''' </summary>
    Public Sub New(ByVal Drive As String, ByVal IsTrial As Boolean)
        InitializeComponent()
        Me.IsTrial = IsTrial
        Me.Drive = Drive
    End Sub

    ''' <summary>
    ''' Shows the advanced filter dialog modally over this form, then refreshes the label because
    ''' that dialog may have changed the filter settings IsFilterOn reads.
    ''' </summary>
    Private Sub LinkLabelAdvanced_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LinkLabelAdvanced.MouseClick
        FormSyncOutlookAdvanced.ShowDialog(Me)
        SetFilterLabel()
    End Sub

    Private Sub FormSyncOutlookList_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Call once after construction and before showing the form. Checking CheckBoxShowMarked last
    ''' raises its CheckedChanged handler, which prunes the freshly built tree down to the selected
    ''' folders.
    ''' </summary>
    Public Sub Initialize()
        Me.IsEnabled = False
        Me.FillTexts()
        ' TreeNode.FullPath joins node texts with this control character instead of the default
        ' backslash.
        Me.TreeViewOutlookFolders.PathSeparator = ChrW(2)
        Me.FillFolderListEx(True)
        Me.SetFilterLabel()
        If ShowMarkedForSync Then
            Me.CheckBoxShowMarked.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the localized on or off text matching the current IsFilterOn result.
    ''' </summary>
    Private Sub SetFilterLabel()
        If Me.IsFilterOn Then
            Me.LabelFilter.Text = GetString(Me.Name, "LabelFilter_On")
        Else
            Me.LabelFilter.Text = GetString(Me.Name, "LabelFilter_Off")
        End If
    End Sub

    ''' <summary>
    ''' Each caption comes from the localized string table under this form's Name; any failure is
    ''' logged and replaced by a generic exception, so Initialize stops before the tree is built.
    ''' </summary>
    Private Sub FillTexts()
        Try
            Me.Text = GetString(Me.Name, "Me.Text")
            Me.Label1.Text = GetString(Me.Name, "Label1.Text")
            Me.Label2.Text = GetString(Me.Name, "Label2.Text")
            Me.CheckBoxShowMarked.Text = GetString(Me.Name, "CheckBoxShowMarked.Text")
            Me.Label3.Text = GetString(Me.Name, "Label3.Text")
            Me.LabelFilter.Text = GetString(Me.Name, "LabelFilter.Text")
            Me.LinkLabelAdvanced.Text = GetString(Me.Name, "LinkLabelAdvanced.Text")
            Me.ButtonHelp.Text = GetString(Me.Name, "ButtonHelp.Text")
            Me.ButtonOK.Text = GetString(Me.Name, "ButtonOK.Text")
            Me.ButtonCancel.Text = GetString(Me.Name, "ButtonCancel.Text")
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormSyncOutlookList_FillTexts()")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree: pairs profile stores with drive PSTs by file name, adds drive PSTs
    ''' with no profile store, then for each pair opens the drive PST in its own Redemption session,
    ''' adds a root keyed by the file name and fills it through ListStoreFolders. CheckedFolders,
    ''' when given, supplies check states instead of the drive database, which is how the
    ''' show-marked toggle restores the tree. Errors in one store are logged and that store is left
    ''' out; other errors are logged, not raised.
    ''' </summary>
    Private Sub FillFolderListEx(ByVal Value As Boolean, Optional ByRef CheckedFolders As Dictionary(Of String, FTIgnoredFolder) = Nothing)
        Try
            Me.TreeViewOutlookFolders.Nodes.Clear()
            ' Logon with no arguments uses the current MAPI profile; if it does not log on, the
            ' exception below abandons the fill and is only logged.
            Dim rdoSession As New Redemption.RDOSession
            rdoSession.Logon()
            If Not rdoSession.LoggedOn Then Throw New Exception("Unable to login.")

            Me.TreeViewOutlookFolders.Nodes.Clear()
            Me.TreeViewOutlookFolders.CheckBoxes = True

            ' Built from this logged-on session so trial checks further down can recognise the
            ' standard folders by entry ID.
            CreateDefaultFolderCollection(rdoSession)

            Dim tmpDir As System.IO.DirectoryInfo = Nothing
            Try
                ' Creates <Drive>\Plug2Sync\Outlook when missing; failures are ignored. tmpDir
                ' stays Nothing only if the path itself is rejected, and then no profile store is
                ' added below.
                tmpDir = New System.IO.DirectoryInfo(System.IO.Path.Combine(Me.Drive & "\Plug2Sync", "Outlook"))
                If Not tmpDir.Exists Then
                    tmpDir.Create()
                End If
            Catch ex As Exception
            End Try

            ' Keyed by the PST file name both sides share, such as "Archive.pst"; the first store
            ' to claim a name keeps it.
            Dim Stores As New Dictionary(Of String, FTStorePair)
            ' Redemption's Stores collection is indexed from 1.
            For cS As Integer = 1 To rdoSession.Stores.Count
                Try
                    Dim PCStore As Redemption.RDOStore = rdoSession.Stores.Item(cS)
                    Dim pcPSTStore As Redemption.RDOPstStore = Nothing
                    Dim StoreName As String = ""

                    ' The default store's file name comes from FTGlobals.GetDefaultPstName with
                    ' the drive folder; PST stores use the file name of their PST path, so
                    ' C:\Data\Archive.pst gives Archive.pst; Exchange primary, delegate and public
                    ' folder stores use their display name plus ".pst". Any other store kind
                    ' throws, is logged below and gets no node.
                    If PCStore.Default Then
                        StoreName = FTGlobals.GetDefaultPstName(rdoSession, tmpDir.FullName)
                    Else
                        If PCStore.StoreKind = Redemption.TxStoreKind.skPstAnsi Or PCStore.StoreKind = Redemption.TxStoreKind.skPstUnicode Then
                            pcPSTStore = PCStore
                            StoreName = System.IO.Path.GetFileName(pcPSTStore.PstPath)
                        ElseIf PCStore.StoreKind = Redemption.TxStoreKind.skPrimaryExchangeMailbox Or _
                            PCStore.StoreKind = Redemption.TxStoreKind.skDelegateExchangeMailbox Or _
                            PCStore.StoreKind = Redemption.TxStoreKind.skPublicFolders Then

                            StoreName = PCStore.Name & ".pst"
                        Else
                            Throw New Exception("Uknown type of store.")
                        End If
                    End If

                    Dim pstInfo As System.IO.FileInfo = Nothing
                    If Not tmpDir Is Nothing Then
                        ' GetFiles uses StoreName as its search pattern. A match pairs the store
                        ' with that drive PST's full path; no match pairs it with an empty path,
                        ' which the next loop turns into a target path inside the drive folder.
                        Dim filesET As System.IO.FileInfo() = tmpDir.GetFiles(StoreName)
                        If filesET.Length > 0 Then
                            Dim filePstInfo As System.IO.FileInfo = filesET.GetValue(filesET.GetLowerBound(0))
                            If Not Stores.ContainsKey(StoreName) Then
                                Stores.Add(StoreName, New FTStorePair(PCStore, filePstInfo.FullName))
                            End If
                        Else
                            If Not Stores.ContainsKey(StoreName) Then
                                Stores.Add(StoreName, New FTStorePair(PCStore, ""))
                            End If
                        End If
                    End If
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try
            Next

            If Not tmpDir Is Nothing Then
                ' Drive PSTs whose names matched no profile store are added with no PC side, so
                ' they still show as roots of their own.
                Dim pstUnknownItems As System.IO.FileInfo() = tmpDir.GetFiles("*.pst")
                For Each ET As System.IO.FileInfo In pstUnknownItems
                    Dim tmpPSTStoreName As String = System.IO.Path.GetFileName(ET.FullName)
                    If Not Stores.ContainsKey(tmpPSTStoreName) Then
                        Stores.Add(tmpPSTStoreName, New FTStorePair(Nothing, ET.FullName))
                    End If
                Next
            End If

            For Each Store As KeyValuePair(Of String, FTStorePair) In Stores
                Try
                    Dim CurrentDeviceStore As Redemption.RDOStore = Nothing
                    Dim CurrentPCStore As Redemption.RDOStore = Nothing
                    Dim tmpRDOSession As Redemption.RDOSession = Nothing

                    Try
                        ' A separate session per store, used only to open the drive PST through
                        ' FTOutlookSession.LogonPSTStore, and logged off and released at the end
                        ' of each pass.
                        tmpRDOSession = New Redemption.RDOSession
                    Catch ex As Exception
                    End Try

                    Dim storeName As String = Nothing
                    If Not Store.Value.StoreOnPC Is Nothing Then
                        CurrentPCStore = Store.Value.StoreOnPC
                        storeName = CurrentPCStore.Name
                    End If

                    ' TargetNotFound records that the drive PST file did not exist just before
                    ' LogonPSTStore was called on its path, whether that path came from the
                    ' pairing or was built as drive folder plus store key. Open failures are
                    ' swallowed and leave CurrentDeviceStore Nothing.
                    Dim TargetNotFound As Boolean = False
                    Dim targetPath As String = String.Empty
                    If Not tmpRDOSession Is Nothing Then
                        Try
                            If Not String.IsNullOrEmpty(Store.Value.StoreOnDevice) Then
                                If Not IO.File.Exists(Store.Value.StoreOnDevice) Then
                                    TargetNotFound = True
                                End If
                                targetPath = Store.Value.StoreOnDevice
                                CurrentDeviceStore = FTOutlookSession.LogonPSTStore(tmpRDOSession, Store.Value.StoreOnDevice, storeName, "", False)
                            Else
                                targetPath = System.IO.Path.Combine(tmpDir.FullName, Store.Key)
                                If Not IO.File.Exists(targetPath) Then
                                    TargetNotFound = True
                                End If
                                CurrentDeviceStore = FTOutlookSession.LogonPSTStore(tmpRDOSession, targetPath, storeName, "", False)
                            End If
                        Catch ex As Exception
                        End Try
                    End If

                    Try
                        Dim storeNode As TreeNode = Nothing
                        If Not CurrentPCStore Is Nothing Then
                            ' The default store's root is inserted at index 0 so it stays first;
                            ' other roots are appended as the loop reaches them, and in trial mode
                            ' they are grayed, which BeforeCheck then locks.
                            If CurrentPCStore.Default Then
                                storeNode = New TreeNode(CurrentPCStore.Name)
                                storeNode = Me.TreeViewOutlookFolders.Nodes.Insert(0, Store.Key, CurrentPCStore.Name)
                            Else
                                storeNode = Me.TreeViewOutlookFolders.Nodes.Add(Store.Key, CurrentPCStore.Name)
                                If Me.IsTrial Then
                                    storeNode.ToolTipText = GetString(Me.Name, "FolderTrial")
                                    storeNode.ForeColor = Color.Gray
                                End If
                            End If
                        Else
                            ' A drive-only root is labelled with the opened PST's name; if that
                            ' PST could not be opened, reading Name throws into the silent Catch
                            ' below and the store gets no node.
                            storeNode = Me.TreeViewOutlookFolders.Nodes.Add(Store.Key, CurrentDeviceStore.Name)
                            If Me.IsTrial Then
                                storeNode.ToolTipText = GetString(Me.Name, "FolderTrial")
                                storeNode.ForeColor = Color.Gray
                            End If
                        End If

                        ' The tag holds both store IDs, the missing-before flag and the drive PST
                        ' path, while the node key stays the store file name, which
                        ' CheckBoxMarked4SyncCheckedChanged matches across rebuilds and the save
                        ' and cancel handlers read through the tag.
                        storeNode.Tag = New FTNodeTag(FTOutlookProvider.GetStoreID(CurrentPCStore), FTOutlookProvider.GetStoreID(CurrentDeviceStore), "", TargetNotFound, targetPath)
                        ListStoreFolders(storeNode, CurrentPCStore, CurrentDeviceStore, CheckedFolders)
                    Catch ex As Exception
                    End Try

                    'logoff, release com objects...
                    If Not CurrentDeviceStore Is Nothing Then ReleaseComObject(CurrentDeviceStore)
                    If Not CurrentPCStore Is Nothing Then ReleaseComObject(CurrentPCStore)
                    Try
                        If Not tmpRDOSession Is Nothing Then
                            If tmpRDOSession.LoggedOn Then
                                tmpRDOSession.Logoff()
                            End If
                        End If
                    Catch ex As Exception
                    Finally
                        ReleaseComObject(tmpRDOSession)
                    End Try
                Catch ex As Exception
                    FTLog.Error(ex.Message)
                End Try
            Next
            Stores.Clear()

            'expand first root node
            Try
                ' Scrolls so the first root, the default store when it is present, is in view.
                If Me.TreeViewOutlookFolders.Nodes.Count > 0 Then
                    Me.TreeViewOutlookFolders.Nodes(0).EnsureVisible()
                End If
            Catch ex As Exception
            End Try

            Try
                ' The main session is logged off only after every store pass, since each PC store
                ' object came from it.
                If Not rdoSession Is Nothing Then
                    If rdoSession.LoggedOn Then rdoSession.Logoff()
                End If
            Catch ex As Exception
            Finally
                ReleaseComObject(rdoSession)
            End Try
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            Try
                ' Unless NoGC is set, a full collection and a wait for finalizers run after the
                ' fill, so released Redemption wrappers are collected before control returns.
                If Not NoGC Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Sets the root's check state and fills its subtree; pcStore and devStore may each be Nothing,
    ''' and their IPM root folders feed GetFoldersEx. The ignored list comes from CheckedFolders
    ''' when it has entries, otherwise from the drive database for this store pair. Passing
    ''' CheckedFolders at all, even empty, makes this a refill, which changes how unknown folders
    ''' are treated in IsIgnoredFolder.
    ''' </summary>
    Private Sub ListStoreFolders(ByRef rootNode As TreeNode, ByRef pcStore As Redemption.RDOStore, ByRef devStore As Redemption.RDOStore, Optional ByRef CheckedFolders As Dictionary(Of String, FTIgnoredFolder) = Nothing)
        Dim PCRDOFolders As Redemption.RDOFolder = Nothing
        Dim DEVRDOFolders As Redemption.RDOFolder = Nothing

        If Not pcStore Is Nothing Then PCRDOFolders = pcStore.IPMRootFolder
        If Not devStore Is Nothing Then DEVRDOFolders = devStore.IPMRootFolder

        Dim RefillTree As Boolean = Not (CheckedFolders Is Nothing)
        Dim IgnoredFolders As Dictionary(Of String, FTIgnoredFolder)
        If Not CheckedFolders Is Nothing Then
            If CheckedFolders.Count <= 0 Then
                Using FTD As New FTDriveDbProvider(Me.Drive)
                    IgnoredFolders = FTD.GetIgnoredFolders(FTOutlookProvider.GetStoreID(pcStore), FTOutlookProvider.GetStoreID(devStore), UsePartnersFolders)
                End Using
            Else
                IgnoredFolders = CheckedFolders
            End If
        Else
            Dim FTD As New FTDriveDbProvider(Me.Drive)
            Using FTD
                IgnoredFolders = FTD.GetIgnoredFolders(FTOutlookProvider.GetStoreID(pcStore), FTOutlookProvider.GetStoreID(devStore), UsePartnersFolders)
            End Using
        End If

        ' Taken before the root entries below may be added, so a store with nothing saved still
        ' counts as a first run for its folders.
        IgnoredFolderCount = IgnoredFolders.Count

        'set checked state if empty
        If Not pcStore Is Nothing Then
            ' First-run example for the default store outside trial mode: the list is empty, so
            ' the root is checked and its PC entry ID is added as not ignored; the count is then
            ' 1, so the drive-side branch adds nothing. On later runs a saved drive-side entry
            ' overrides the PC-side state, and trial mode forces the root unchecked only in that
            ' drive-side branch.
            If pcStore.Default Then
                If Not IgnoredFolders.ContainsKey(pcStore.EntryID) Then
                    If IgnoredFolders.Count <= 0 Then
                        If Not Me.IsTrial Then
                            If RefillTree Then Me.IgnoreCheckEvent = True
                            rootNode.Checked = True
                        End If
                        ' The entry is recorded only when the root already has a tag, as
                        ' FillFolderListEx gives it; with CheckedFolders supplied the addition
                        ' lands in the caller's dictionary.
                        If Not rootNode.Tag Is Nothing Then
                            IgnoredFolders.Add(pcStore.EntryID, New FTIgnoredFolder(pcStore.EntryID, Not rootNode.Checked))
                        End If
                    End If
                Else
                    If RefillTree Then Me.IgnoreCheckEvent = True
                    rootNode.Checked = Not IgnoredFolders.Item(pcStore.EntryID).IsIgnored
                End If
                ' Without a drive store (its PST could not be opened) only the PC side decides.
                If devStore Is Nothing Then
                ElseIf Not IgnoredFolders.ContainsKey(devStore.EntryID) Then
                    If IgnoredFolders.Count <= 0 Then
                        If Not Me.IsTrial Then
                            If RefillTree Then Me.IgnoreCheckEvent = True
                            rootNode.Checked = True
                        End If
                        If Not rootNode.Tag Is Nothing Then
                            IgnoredFolders.Add(devStore.EntryID, New FTIgnoredFolder(devStore.EntryID, Not rootNode.Checked))
                        End If
                    End If
                Else
                    If Me.IsTrial Then
                        If RefillTree Then Me.IgnoreCheckEvent = True
                        rootNode.Checked = False
                    Else
                        If RefillTree Then Me.IgnoreCheckEvent = True
                        rootNode.Checked = Not IgnoredFolders.Item(devStore.EntryID).IsIgnored
                    End If
                End If
            Else
                ' Other PC stores and drive-only stores take the state saved under the root tag's
                ' left ID, else its right ID, and stay unchecked when neither is saved or in trial
                ' mode.
                Dim tmpTag As FTNodeTag = rootNode.Tag
                If Not tmpTag Is Nothing Then
                    If RefillTree Then Me.IgnoreCheckEvent = True
                    If Me.IsTrial Then
                        rootNode.Checked = False
                    Else
                        rootNode.Checked = Me.IsRootNodeChecked(rootNode.Tag, IgnoredFolders)
                    End If
                End If
            End If
        Else
            If RefillTree Then Me.IgnoreCheckEvent = True
            If Me.IsTrial Then
                rootNode.Checked = False
            Else
                rootNode.Checked = Me.IsRootNodeChecked(rootNode.Tag, IgnoredFolders)
            End If
        End If

        ' Level starts at 0 and GetFoldersEx raises it on entry, so the store's top folders are
        ' handled at level 1, where the public-folder rule applies.
        Dim Level As Integer = 0
        Me.GetFoldersEx(PCRDOFolders, DEVRDOFolders, rootNode, IgnoredFolders, FTOutlookProvider.GetStoreID(pcStore), FTOutlookProvider.GetStoreID(devStore), True, RefillTree, Me.GetIsPublicFolders(pcStore), Level)
        rootNode.Expand()
    End Sub

    ''' <summary>
    ''' True only for an Exchange public-folder store; Nothing or any COM error gives False.
    ''' </summary>
    Private Function GetIsPublicFolders(ByRef Store As Redemption.RDOStore) As Boolean
        Dim Retval As Boolean = False
        Try
            If Store Is Nothing Then Return False
            With Store
                Select Case .StoreKind
                    Case Redemption.TxStoreKind.skPublicFolders
                        Retval = True
                End Select
            End With
        Catch ex As Exception
        End Try

        Return Retval
    End Function

    ''' <summary>
    ''' Reads a root's saved state, trying the tag's left ID before its right ID; no tag, no saved
    ''' entry or a lookup error means unchecked. Example: left ID saved as ignored and right ID
    ''' saved as not ignored gives False, because the left entry is found first.
    ''' </summary>
    Private Function IsRootNodeChecked(ByRef Tag As FTNodeTag, ByRef IgnoredFolders As Dictionary(Of String, FTIgnoredFolder))
        Try
            If Tag Is Nothing Then Return False
            If Not String.IsNullOrEmpty(Tag.LeftEntryID) Then
                If IgnoredFolders.ContainsKey(Tag.LeftEntryID) Then Return Not IgnoredFolders.Item(Tag.LeftEntryID).IsIgnored
            End If
            If Not String.IsNullOrEmpty(Tag.RightEntryID) Then
                If IgnoredFolders.ContainsKey(Tag.RightEntryID) Then Return Not IgnoredFolders.Item(Tag.RightEntryID).IsIgnored
            End If

            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Recursively adds RootFolder's subfolders, sorted by display name, beneath the child of
    ''' NewNode whose key is RootFolder's entry ID, so NewNode must be that folder's parent node.
    ''' With Value True a new node is checked and revealed unless its entry ID is in IgnoredFolders;
    ''' with False every new node is unchecked. A failing subfolder is logged and skipped, and
    ''' RootFolder and its Folders collection are released at the end.
    ''' </summary>
    Private Sub GetFolders(ByRef RootFolder As Redemption.RDOFolder, ByRef NewNode As TreeNode, ByRef IgnoredFolders As Dictionary(Of String, FTIgnoredFolder), ByVal Value As Boolean)
        Dim i As Integer
        Dim oNode As TreeNode
        Dim tmpRDOFolders As Redemption.RDOFolders = Nothing
        Dim tmpNode As TreeNode

        Dim StepCode As Integer

        Try
            StepCode = 100
            If Not RootFolder Is Nothing Then
                StepCode = 110
                tmpRDOFolders = RootFolder.Folders
            Else
                StepCode = 120
                Throw New Exception("RootFolder Is Nothing")
            End If

            ' DoEvents between the COM calls lets the window keep processing messages during long
            ' folder walks.
            Application.DoEvents()

            StepCode = 130
            If Not tmpRDOFolders Is Nothing Then
                If tmpRDOFolders.Count > 0 Then
                    Application.DoEvents()

                    StepCode = 140 'speed up
                    tmpRDOFolders.MAPITable.Sort(&H3001001E, False) '&H3001001E = PR_DISPLAY_NAME

                    Application.DoEvents()

                    StepCode = 150
                    For i = 1 To tmpRDOFolders.Count
                        Try
                            StepCode = 160
                            If Not NewNode Is Nothing Then
                                StepCode = 170
                                tmpNode = NewNode.Nodes.Item(RootFolder.EntryID)
                            Else
                                StepCode = 180
                                Throw New Exception("NewNode Is Nothing")
                            End If

                            StepCode = 190
                            If Not tmpNode Is Nothing Then
                                StepCode = 200
                                With tmpRDOFolders.Item(i)
                                    StepCode = 210
                                    ' The key is the folder's entry ID, which the ignored list and
                                    ' later lookups use; the image index follows the folder's
                                    ' default item type and is reused as the selected image, so
                                    ' selection does not change the icon.
                                    oNode = tmpNode.Nodes.Add(.EntryID, .Name, .DefaultItemType + 9)
                                    oNode.SelectedImageIndex = .DefaultItemType + 9
                                    If Value Then
                                        If Not IgnoredFolders.ContainsKey(oNode.Name) Then
                                            oNode.Checked = True
                                            oNode.EnsureVisible()
                                        End If
                                    Else
                                        oNode.Checked = False
                                    End If
                                End With
                            Else
                                StepCode = 220
                                Throw New Exception("oNode Is Nothing")
                            End If

                            Application.DoEvents()

                            StepCode = 230
                            ' tmpNode, the current folder's node, becomes the parent for the next
                            ' level, where the subfolder's node is found again by its entry ID.
                            GetFolders(tmpRDOFolders.Item(i), tmpNode, IgnoredFolders, Value)

                            Application.DoEvents()
                        Catch ex As Exception
                            FTLog.Error(ex.Message)
                        End Try
                    Next
                End If
            Else
                StepCode = 240
                Throw New Exception("tmpRDOFolders Is Nothing")
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            tmpNode = Nothing
            ReleaseComObject(tmpRDOFolders)
            ReleaseComObject(RootFolder)
            RootFolder = Nothing
            tmpRDOFolders = Nothing
            Try
                If Not NoGC Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch ex As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Builds one tree level from a PC folder (left) and a drive folder (right), either possibly
    ''' Nothing, then recurses into each child. Both child lists are sorted by display name and
    ''' walked like a merge: names equal ignoring case give one shared node, the smaller name gives
    ''' a one-sided node, and what is left of the longer list is added by the two loops after the
    ''' main one. Each node's key is a folder's own entry ID, and its tag pairs it with the partner
    ''' ID looked up through FTDbProvider.
    ''' </summary>
    Private Sub GetFoldersEx(ByRef leftRootFolder As Redemption.RDOFolder, ByRef rightRootFolder As Redemption.RDOFolder, ByRef rootNode As TreeNode, ByRef ignoredFolders As Dictionary(Of String, FTIgnoredFolder), ByVal LeftStoreID As String, ByVal RightStoreID As String, ByVal value As Boolean, ByVal RefillTree As Boolean, ByVal IsPublicFolders As Boolean, ByVal Level As Integer)
        Dim tNode As TreeNode
        Dim tmpLeftRDOFolders As Redemption.RDOFolders = Nothing
        Dim tmpRightRDOFolders As Redemption.RDOFolders = Nothing
        Dim PublicFolder As TreeNode = Nothing
        Try
            ' Level is passed by value, so each recursion sees its parent's level plus one; 1
            ' means the store's top folders.
            Level += 1
            If Not leftRootFolder Is Nothing Then tmpLeftRDOFolders = leftRootFolder.Folders
            If Not rightRootFolder Is Nothing Then tmpRightRDOFolders = rightRootFolder.Folders

            Application.DoEvents()

            If Not tmpLeftRDOFolders Is Nothing Then
                ' GoToFirst rewinds the table after sorting; the merge below depends on Item(i)
                ' following this name order on both sides.
                tmpLeftRDOFolders.MAPITable.Sort(&H3001001E, False)
                tmpLeftRDOFolders.MAPITable.GoToFirst()
            End If

            If Not tmpRightRDOFolders Is Nothing Then
                tmpRightRDOFolders.MAPITable.Sort(&H3001001E, False)
                tmpRightRDOFolders.MAPITable.GoToFirst()
            End If

            Dim iLeft As Integer = 1
            Dim iRight As Integer = 1
            Dim LeftCount As Integer = 0
            If Not tmpLeftRDOFolders Is Nothing Then LeftCount = tmpLeftRDOFolders.Count
            Dim RightCount As Integer = 0
            If Not tmpRightRDOFolders Is Nothing Then RightCount = tmpRightRDOFolders.Count

            ' Example: left children Calendar, Inbox and right children Inbox, Notes. "calendar"
            ' sorts before "inbox", so Calendar becomes a PC-only node and iLeft moves on; then
            ' both names are "inbox", so one node is made and both indexes advance; the left list
            ' is done, so Notes is added by the drive-only loop below.
            While (iLeft <= LeftCount) And (iRight <= RightCount)
                Dim LeftFolder As Redemption.RDOFolder = tmpLeftRDOFolders.Item(iLeft)
                Dim RightFolder As Redemption.RDOFolder = tmpRightRDOFolders.Item(iRight)

                Dim LeftEntryID As String = String.Empty
                Dim RightEntryID As String = String.Empty

                ' The partner entry ID paired with each folder for these two stores on this drive,
                ' looked up with the last argument choosing the side; an empty result means none
                ' was found, which the branches below test.
                LeftEntryID = FTDbProvider.GetPairFolderEntryID(LeftFolder.EntryID, LeftStoreID, RightStoreID, ActiveDrive.DrivePlug2SyncID, False)
                RightEntryID = FTDbProvider.GetPairFolderEntryID(RightFolder.EntryID, LeftStoreID, RightStoreID, ActiveDrive.DrivePlug2SyncID, True)

                ' In an Exchange public-folder store the first top-level PC folder is placed as a
                ' PC-only node without comparing names and kept in PublicFolder, so a drive folder
                ' of the same name at this level is merged into that node further down instead of
                ' getting its own.
                If IsPublicFolders And Level = 1 And iLeft = 1 Then
                    Dim tmpFolder As Redemption.RDOFolder = LeftFolder
                    With tmpFolder
                        tNode = rootNode.Nodes.Add(.EntryID, .Name, .DefaultItemType + 9)
                        tNode.SelectedImageIndex = .DefaultItemType + 9

                        ' The node is added before this call because the fallback reads
                        ' tNode.Parent.Checked. In trial mode only standard folders stay
                        ' checkable, and they start checked when the store has no saved list.
                        Dim Checked As Boolean = Not Me.IsIgnoredFolder(.EntryID, tNode.Parent.Checked, ignoredFolders, RefillTree)
                        If Me.IsTrial Then
                            If Not Me.DefaultFolderCollection.Contains(.EntryID) Then
                                Checked = False
                                tNode.ToolTipText = GetString(Me.Name, "FolderTrial")
                                tNode.ForeColor = Color.Gray
                            Else
                                If Me.IgnoredFolderCount <= 0 Then Checked = True
                            End If
                        End If
                        If RefillTree Then Me.IgnoreCheckEvent = True
                        tNode.Checked = Checked
                        tNode.Tag = New FTNodeTag(.EntryID, LeftEntryID, .FolderPath, False, "")
                    End With

                    GetFoldersEx(LeftFolder, Nothing, tNode, ignoredFolders, LeftStoreID, RightStoreID, value, RefillTree, IsPublicFolders, Level)

                    PublicFolder = tNode
                    iLeft += 1
                Else
                    ' Names are compared lowercased, so "Inbox" and "INBOX" share one node; the
                    ' ordering tests use VB string comparison on the lowercased names, which has
                    ' to agree with the MAPI sort for every pair of equal names to meet.
                    If LeftFolder.Name.ToLower = RightFolder.Name.ToLower Then
                        iLeft += 1
                        iRight += 1
                        With LeftFolder
                            tNode = rootNode.Nodes.Add(.EntryID, .Name, .DefaultItemType + 9)
                            tNode.SelectedImageIndex = .DefaultItemType + 9

                            Dim Checked As Boolean = Not Me.IsIgnoredFolder(.EntryID, tNode.Parent.Checked, ignoredFolders, RefillTree)
                            If Me.IsTrial Then
                                If Not Me.DefaultFolderCollection.Contains(.EntryID) Then
                                    Checked = False
                                    tNode.ToolTipText = GetString(Me.Name, "FolderTrial")
                                    tNode.ForeColor = Color.Gray
                                Else
                                    If Me.IgnoredFolderCount <= 0 Then Checked = True
                                End If
                            End If
                            ' A folder left unchecked by its PC entry gets its state from the
                            ' drive folder's entry when the PC entry is not in the list; trial
                            ' mode still keeps non-standard folders gray and unchecked.
                            If Not Checked Then
                                If Not ignoredFolders.ContainsKey(.EntryID) Then
                                    Checked = Not Me.IsIgnoredFolder(RightFolder.EntryID, tNode.Parent.Checked, ignoredFolders, RefillTree)
                                End If
                                If Me.IsTrial Then
                                    If Me.DefaultFolderCollection.Contains(.EntryID) Then
                                        'don't change the state
                                    Else
                                        Checked = False
                                        tNode.ToolTipText = GetString(Me.Name, "FolderTrial")
                                        tNode.ForeColor = Color.Gray
                                    End If
                                End If
                            End If
                            If RefillTree Then Me.IgnoreCheckEvent = True
                            tNode.Checked = Checked
                            ' With no partner known on either side the two folders' own IDs are
                            ' paired; with a PC-side partner the PC ID is paired with it; with
                            ' only a drive-side partner, that partner becomes the left ID and the
                            ' right ID stays empty.
                            If String.IsNullOrEmpty(LeftEntryID) And String.IsNullOrEmpty(RightEntryID) Then
                                tNode.Tag = New FTNodeTag(.EntryID, RightFolder.EntryID, .FolderPath, False, "")
                            Else
                                If Not String.IsNullOrEmpty(LeftEntryID) Then
                                    tNode.Tag = New FTNodeTag(.EntryID, LeftEntryID, .FolderPath, False, "")
                                Else
                                    tNode.Tag = New FTNodeTag(RightEntryID, LeftEntryID, .FolderPath, False, "")
                                End If
                            End If
                        End With

                        GetFoldersEx(LeftFolder, RightFolder, tNode, ignoredFolders, LeftStoreID, RightStoreID, value, RefillTree, IsPublicFolders, Level)

                        ' A node whose only known pairing came from the drive side is removed
                        ' again when it ended up with no children.
                        If Not String.IsNullOrEmpty(RightEntryID) And String.IsNullOrEmpty(LeftEntryID) Then
                            If tNode.Nodes.Count <= 0 Then
                                tNode.Remove()
                            End If
                        End If
                    ElseIf LeftFolder.Name.ToLower > RightFolder.Name.ToLower Then
                        ' The drive folder's name sorts first, so it has no PC counterpart here
                        ' and gets a drive-only node.
                        Dim tmpRightTreeNode As TreeNode = Nothing
                        With RightFolder
                            'compare public folder to first node
                            If IsPublicFolders And Level = 1 Then
                                If .Name = PublicFolder.Text Then
                                    tmpRightTreeNode = PublicFolder
                                    RightEntryID = tmpRightTreeNode.Name
                                Else
                                    tmpRightTreeNode = rootNode.Nodes.Add(.EntryID, .Name, .DefaultItemType + 9)
                                    tmpRightTreeNode.SelectedImageIndex = .DefaultItemType + 9
                                End If
                            Else
                                tmpRightTreeNode = rootNode.Nodes.Add(.EntryID, .Name, .DefaultItemType + 9)
                                tmpRightTreeNode.SelectedImageIndex = .DefaultItemType + 9
                            End If


                            ' In trial mode drive-only folders are always unchecked and gray,
                            ' standard or not.
                            Dim Checked As Boolean = Not Me.IsIgnoredFolder(.EntryID, tmpRightTreeNode.Parent.Checked, ignoredFolders, RefillTree)
                            If Me.IsTrial Then
                                Checked = False
                                tmpRightTreeNode.ToolTipText = GetString(Me.Name, "FolderTrial")
                                tmpRightTreeNode.ForeColor = Color.Gray
                            End If
                            If RefillTree Then Me.IgnoreCheckEvent = True
                            tmpRightTreeNode.Checked = Checked
                            tmpRightTreeNode.Tag = New FTNodeTag(RightEntryID, .EntryID, .FolderPath, False, "")
                        End With

                        GetFoldersEx(Nothing, RightFolder, tmpRightTreeNode, ignoredFolders, LeftStoreID, RightStoreID, value, RefillTree, IsPublicFolders, Level)

                        ' A drive-only node whose folder already has a recorded partner is removed
                        ' when it ended with no children, so such a folder shows only while nodes
                        ' remain below it.
                        If Not String.IsNullOrEmpty(RightEntryID) Then
                            If tmpRightTreeNode.Nodes.Count <= 0 Then
                                tmpRightTreeNode.Remove()
                            End If
                        End If

                        iRight += 1
                    Else
                        ' The PC folder's name sorts first, so it gets a PC-only node whose tag
                        ' pairs its entry ID with any partner found.
                        With LeftFolder
                            tNode = rootNode.Nodes.Add(.EntryID, .Name, .DefaultItemType + 9)
                            tNode.SelectedImageIndex = .DefaultItemType + 9
                            Dim Checked As Boolean = Not Me.IsIgnoredFolder(.EntryID, tNode.Parent.Checked, ignoredFolders, RefillTree)
                            If Me.IsTrial Then
                                If Not Me.DefaultFolderCollection.Contains(.EntryID) Then
                                    Checked = False
                                    tNode.ToolTipText = GetString(Me.Name, "FolderTrial")
                                    tNode.ForeColor = Color.Gray
                                Else
                                    If Me.IgnoredFolderCount <= 0 Then Checked = True
                                End If
                            End If
                            If RefillTree Then Me.IgnoreCheckEvent = True
                            tNode.Checked = Checked
                            tNode.Tag = New FTNodeTag(.EntryID, LeftEntryID, .FolderPath, False, "")
                        End With

                        GetFoldersEx(LeftFolder, Nothing, tNode, ignoredFolders, LeftStoreID, RightStoreID, value, RefillTree, IsPublicFolders, Level)

                        iLeft += 1
                    End If
                End If
            End While

            ' PC folders left after the drive list ran out, or all of them when there is no drive
            ' folder, are added as PC-only nodes the same way.
            While iLeft <= LeftCount
                Dim LeftFolder As Redemption.RDOFolder = tmpLeftRDOFolders.Item(iLeft)
                Dim LeftEntryID As String = FTDbProvider.GetPairFolderEntryID(LeftFolder.EntryID, LeftStoreID, RightStoreID, ActiveDrive.DrivePlug2SyncID, False)
                Dim leftNode As TreeNode
                With LeftFolder
                    leftNode = rootNode.Nodes.Add(.EntryID, .Name, .DefaultItemType + 9)
                    leftNode.SelectedImageIndex = .DefaultItemType + 9
                    Dim Checked As Boolean = Not Me.IsIgnoredFolder(.EntryID, leftNode.Parent.Checked, ignoredFolders, RefillTree)
                    If Me.IsTrial Then
                        If Not Me.DefaultFolderCollection.Contains(.EntryID) Then
                            Checked = False
                            leftNode.ToolTipText = GetString(Me.Name, "FolderTrial")
                            leftNode.ForeColor = Color.Gray
                        Else
                            If Me.IgnoredFolderCount <= 0 Then Checked = True
                        End If
                    End If
                    If RefillTree Then Me.IgnoreCheckEvent = True
                    leftNode.Checked = Checked
                    leftNode.Tag = New FTNodeTag(.EntryID, LeftEntryID, .FolderPath, False, "")
                End With

                GetFoldersEx(LeftFolder, Nothing, leftNode, ignoredFolders, LeftStoreID, RightStoreID, value, RefillTree, IsPublicFolders, Level)
                iLeft += 1
            End While

            ' Remaining drive folders are added as drive-only nodes, with the same public-folder
            ' reuse and the same removal of childless nodes that have a recorded partner.
            While iRight <= RightCount
                Dim RightFolder As Redemption.RDOFolder = tmpRightRDOFolders.Item(iRight)
                Dim RightEntryID As String = FTDbProvider.GetPairFolderEntryID(RightFolder.EntryID, LeftStoreID, RightStoreID, ActiveDrive.DrivePlug2SyncID, True)
                Dim rightNode As TreeNode = Nothing
                With RightFolder
                    'compare public folder to first node
                    If IsPublicFolders And Level = 1 Then
                        If .Name = PublicFolder.Text Then
                            rightNode = PublicFolder
                            RightEntryID = rightNode.Name
                        Else
                            rightNode = rootNode.Nodes.Add(.EntryID, .Name, .DefaultItemType + 9)
                            rightNode.SelectedImageIndex = .DefaultItemType + 9
                        End If
                    Else
                        rightNode = rootNode.Nodes.Add(.EntryID, .Name, .DefaultItemType + 9)
                        rightNode.SelectedImageIndex = .DefaultItemType + 9
                    End If

                    Dim Checked As Boolean = Not Me.IsIgnoredFolder(.EntryID, rightNode.Parent.Checked, ignoredFolders, RefillTree)
                    If Me.IsTrial Then
                        Checked = False
                        rightNode.ToolTipText = GetString(Me.Name, "FolderTrial")
                        rightNode.ForeColor = Color.Gray
                    End If
                    If RefillTree Then Me.IgnoreCheckEvent = True
                    rightNode.Checked = Checked
                    rightNode.Tag = New FTNodeTag(RightEntryID, .EntryID, .FolderPath, False, "")
                End With

                GetFoldersEx(Nothing, RightFolder, rightNode, ignoredFolders, LeftStoreID, RightStoreID, value, RefillTree, IsPublicFolders, Level)

                If Not String.IsNullOrEmpty(RightEntryID) Then
                    If rightNode.Nodes.Count <= 0 Then
                        rightNode.Remove()
                    End If
                End If

                iRight += 1
            End While

        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ' Releases the two child collections of this level and, unless NoGC is set, forces a
            ' collection after every level.
            tNode = Nothing
            ReleaseComObject(tmpLeftRDOFolders)
            ReleaseComObject(tmpRightRDOFolders)
            tmpRightRDOFolders = Nothing
            tmpLeftRDOFolders = Nothing
            Try
                If Not NoGC Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether a folder starts unchecked. A saved entry wins. Otherwise a refill means
    ''' ignored, since its list was built from every node still in the tree and a missing folder had
    ''' been pruned as unselected; with UsePartnersFolders and a non-empty saved list it is ignored;
    ''' else it follows the parent. Example: first run, parent root checked, folder unknown gives
    ''' False, so the node is checked. Errors are logged and give True.
    ''' </summary>
    Private Function IsIgnoredFolder(ByVal EntryID As String, ByVal ParentChecked As Boolean, ByRef IgnoredFolders As Dictionary(Of String, FTIgnoredFolder), ByVal RefillTree As Boolean)
        Try
            If Not IgnoredFolders.ContainsKey(EntryID) Then
                If RefillTree Then Return True
                If UsePartnersFolders Then
                    If IgnoredFolderCount <= 0 Then
                        Return (Not ParentChecked)
                    Else
                        Return True
                    End If
                Else
                    Return (Not ParentChecked)
                End If
            Else
                Return IgnoredFolders.Item(EntryID).IsIgnored
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Refills DefaultFolderCollection with the entry IDs of the session's standard folders as
    ''' keys. Each lookup has its own Try, so a folder the profile lacks, or an ID already added, is
    ''' simply left out; the stored items are small integers that nothing here reads.
    ''' </summary>
    Private Sub CreateDefaultFolderCollection(ByRef Session As Redemption.RDOSession)
        Dim Folder As Redemption.RDOFolder = Nothing
        Try
            DefaultFolderCollection = New Collection

            'calendar
            Try
                Folder = Session.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderCalendar)
                DefaultFolderCollection.Add(9, Folder.EntryID)
                Folder = Nothing
            Catch ex As Exception
            End Try

            'contacts
            Try
                Folder = Session.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderContacts)
                DefaultFolderCollection.Add(10, Folder.EntryID)
                Folder = Nothing
            Catch ex As Exception
            End Try

            'inbox
            Try
                Folder = Session.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderInbox)
                DefaultFolderCollection.Add(5, Folder.EntryID)
                Folder = Nothing
            Catch ex As Exception
            End Try

            'journal
            Try
                Folder = Session.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderJournal)
                DefaultFolderCollection.Add(11, Folder.EntryID)
                Folder = Nothing
            Catch ex As Exception
            End Try

            'notes
            Try
                Folder = Session.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderNotes)
                DefaultFolderCollection.Add(12, Folder.EntryID)
                Folder = Nothing
            Catch ex As Exception
            End Try

            'sent items
            Try
                Folder = Session.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderSentMail)
                DefaultFolderCollection.Add(8, Folder.EntryID)
                Folder = Nothing
            Catch ex As Exception
            End Try

            'tasks
            Try
                Folder = Session.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderTasks)
                DefaultFolderCollection.Add(13, Folder.EntryID)
                Folder = Nothing
            Catch ex As Exception
            End Try

        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ReleaseComObject(Folder)
            Folder = Nothing
            Try
                If Not NoGC Then
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Shows a wait screen while the tree is pruned or rebuilt, then stores the box's state in
    ''' ShowMarkedForSync, which Initialize reads to open the next dialog the same way; on an
    ''' exception the error is logged and the state is not stored.
    ''' </summary>
    Private Sub CheckBoxShowMarked_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxShowMarked.CheckedChanged
        Try
            Dim FTWS As New FTWaitScreen
            FTWS.Show(Me)
            Me.CheckBoxMarked4SyncCheckedChanged()
            FTWS.ForceClose = True
            ShowMarkedForSync = Me.CheckBoxShowMarked.Checked
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checked: removes every folder that is neither selected nor above a selected folder.
    ''' Unchecked: snapshots every node's state into a dictionary keyed by entry ID and rebuilds the
    ''' whole tree from it, so pruned folders return unchecked and the rest keep their marks.
    ''' Example: Inbox checked and Notes pruned; Inbox is stored as not ignored and Notes is absent,
    ''' so after the rebuild Inbox is checked and Notes is not. The tree and box are disabled
    ''' meanwhile and re-enabled in Finally.
    ''' </summary>
    Private Sub CheckBoxMarked4SyncCheckedChanged()
        Dim Collection As New Dictionary(Of String, FTIgnoredFolder)

        Dim StepCode As Integer
        Try
            Me.TreeViewOutlookFolders.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Me.SuspendLayout()

            StepCode = 50
            ' With an empty tree there is nothing to show or restore, so the box is reset; if it
            ' was checked, that raises CheckedChanged once more, which ends here again, and
            ' Finally re-enables the controls.
            If Me.TreeViewOutlookFolders.Nodes.Count <= 0 Then
                StepCode = 60
                Me.CheckBoxShowMarked.CheckState = CheckState.Unchecked
                Exit Sub
            End If

            StepCode = 70
            Me.CheckBoxShowMarked.Enabled = False

            StepCode = 100
            If Me.CheckBoxShowMarked.CheckState = CheckState.Checked Then
                StepCode = 110

                'code for checked checkbox
                Me.HideUncheckedFolders()
            Else
                ' Roots are snapshotted here under their key and their tag's PC and drive store
                ' IDs, their descendants by BuildCheckedFolderCollection; the first entry for a
                ' key wins.
                For Each myTreeNode As TreeNode In Me.TreeViewOutlookFolders.Nodes
                    Dim tmpTag As FTNodeTag = CType(myTreeNode.Tag, FTNodeTag)

                    Dim FolderToIgnore As FTIgnoredFolder
                    FolderToIgnore = New FTIgnoredFolder(myTreeNode.Name, Not myTreeNode.Checked)
                    If Not Collection.ContainsKey(myTreeNode.Name) Then
                        Collection.Add(FolderToIgnore.EntryID, FolderToIgnore)
                    End If
                    If Not tmpTag Is Nothing Then
                        If Not String.IsNullOrEmpty(tmpTag.LeftEntryID) Then
                            FolderToIgnore = New FTIgnoredFolder(tmpTag.LeftEntryID, Not myTreeNode.Checked)
                            If Not Collection.ContainsKey(tmpTag.LeftEntryID) Then
                                Collection.Add(tmpTag.LeftEntryID, FolderToIgnore)
                            End If
                        End If
                        If Not String.IsNullOrEmpty(tmpTag.RightEntryID) Then
                            FolderToIgnore = New FTIgnoredFolder(tmpTag.RightEntryID, Not myTreeNode.Checked)
                            If Not Collection.ContainsKey(tmpTag.RightEntryID) Then
                                Collection.Add(tmpTag.RightEntryID, FolderToIgnore)
                            End If
                        End If
                    End If
                    StepCode = 125

                    BuildCheckedFolderCollection(myTreeNode, Collection)
                Next
                StepCode = 190
                ' The rebuild finds the drive PSTs made for this dialog already there, so their
                ' roots keep the mark that lets OK and Cancel remove them again.
                Dim createdStores As New List(Of String)
                For Each myTreeNode As TreeNode In Me.TreeViewOutlookFolders.Nodes
                    If myTreeNode.Tag IsNot Nothing AndAlso CType(myTreeNode.Tag, FTNodeTag).StoreCreated Then createdStores.Add(myTreeNode.Name)
                Next
                ' The snapshot is passed as CheckedFolders, so states come from it instead of the
                ' drive database.
                Me.FillFolderListEx(True, Collection)
                For Each myTreeNode As TreeNode In Me.TreeViewOutlookFolders.Nodes
                    If createdStores.Contains(myTreeNode.Name) Then CType(myTreeNode.Tag, FTNodeTag).StoreCreated = True
                Next
                StepCode = 215
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            Me.TreeViewOutlookFolders.Enabled = True
            Me.ResumeLayout()
            Me.Cursor = Cursors.Default
            Me.CheckBoxShowMarked.Enabled = True
            Collection = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Adds every descendant of myTreeNode, depth first, with IsIgnored set to the opposite of its
    ''' check state; a key already present keeps its first value.
    ''' </summary>
    Private Function BuildCheckedFolderCollection(ByRef myTreeNode As TreeNode, ByRef CheckedCollection As Dictionary(Of String, FTIgnoredFolder)) As Boolean
        Dim ChildTreeNode As TreeNode
        Dim StepCode As Integer
        Try
            StepCode = 100
            For Each ChildTreeNode In myTreeNode.Nodes
                Dim FolderToIgnore As FTIgnoredFolder
                FolderToIgnore = New FTIgnoredFolder(ChildTreeNode.Name, Not ChildTreeNode.Checked)
                If Not CheckedCollection.ContainsKey(ChildTreeNode.Name) Then
                    CheckedCollection.Add(FolderToIgnore.EntryID, FolderToIgnore)
                End If
                StepCode = 120
                BuildCheckedFolderCollection(ChildTreeNode, CheckedCollection)
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            ChildTreeNode = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Iterates the collection's items, not its keys, as node keys; for each it finds the first
    ''' node with that key anywhere in the tree, checks it and scrolls it into view, and passes over
    ''' items with no node.
    ''' </summary>
    Private Sub CheckCheckedFolders(ByRef myCollection As Collection)
        Dim Foldername As String = ""
        Dim tmpNode() As TreeNode
        Dim StepCode As Integer
        Try
            StepCode = 100
            For Each Foldername In myCollection
                StepCode = 120
                tmpNode = Me.TreeViewOutlookFolders.Nodes.Find(Foldername, True)
                If Not tmpNode Is Nothing Then
                    StepCode = 130
                    If tmpNode.Length > 0 Then
                        StepCode = 140
                        tmpNode(0).Checked = True
                        StepCode = 150
                        tmpNode(0).EnsureVisible()
                    End If
                End If
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
        Finally
            tmpNode = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The tree is hidden while nodes are removed and shown again in Finally; roots are never
    ''' removed, only their descendants through CheckChilds. Errors are logged and rethrown, and the
    ''' caller logs them again.
    ''' </summary>
    Private Sub HideUncheckedFolders()
        Dim ThisTreeNode As TreeNode

        Dim StepCode As Integer
        Try
            Me.TreeViewOutlookFolders.Visible = False

            StepCode = 110
            For Each ThisTreeNode In Me.TreeViewOutlookFolders.Nodes

                StepCode = 120
                If Not ThisTreeNode Is Nothing Then
                    StepCode = 130
                    Me.CheckChilds(ThisTreeNode)
                Else
                    Throw New Exception("Node Is Nothing")
                End If
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormSyncOutlookList_HideUncheckedFolders()")
        Finally
            Me.TreeViewOutlookFolders.Visible = True
            ThisTreeNode = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when any descendant of ThisTreeNode is checked, and removes every child that is
    ''' unchecked and has no checked descendant after pruning that child's own subtree. Removal
    ''' shifts later children down, so Count and i both drop and the same index is read again.
    ''' Example: children A (unchecked, nothing checked below) and B (checked): A is removed, Count
    ''' becomes 1, B is read at index 0 and sets True, and at i = 1 the loop exits.
    ''' </summary>
    Private Function CheckChilds(ByRef ThisTreeNode As TreeNode) As Boolean
        Dim Count As Integer
        Dim i As Integer
        Dim tmpNode As TreeNode
        Dim StepCode As Integer
        Try
            StepCode = 100
            If Not ThisTreeNode Is Nothing Then
                StepCode = 110
                Count = ThisTreeNode.Nodes.Count
            Else
                Throw New Exception("ThisTreeNode Is Nothing")
            End If

            i = 0
            StepCode = 120
            ' The For bound is fixed at the starting Count, so the test of i against the shrinking
            ' Count is what ends the loop after removals.
            For i = 0 To Count
                StepCode = 130
                If i < Count Then
                    StepCode = 140
                    tmpNode = ThisTreeNode.Nodes.Item(i)
                    StepCode = 150
                    If Not tmpNode Is Nothing Then
                        StepCode = 160
                        If tmpNode.Checked Then
                            StepCode = 170
                            CheckChilds = True
                        End If

                        ' The store's top folders are scrolled into view so the pruned tree opens
                        ' down to them.
                        If tmpNode.Level = 1 Then
                            tmpNode.EnsureVisible()
                        End If

                        StepCode = 180
                        If Not CheckChilds(tmpNode) Then
                            StepCode = 190
                            With tmpNode 'ensurevisible when it is "level one" node
                                StepCode = 200
                                If Not .Checked Then
                                    StepCode = 210
                                    .Remove()
                                    StepCode = 220
                                    Count -= 1
                                    StepCode = 230
                                    If i >= 0 Then i -= 1
                                Else
                                    StepCode = 240
                                    CheckChilds = True
                                    .EnsureVisible()
                                End If

                                If .Level = 1 Then
                                    .EnsureVisible()
                                End If
                            End With
                        Else
                            StepCode = 250
                            CheckChilds = True
                        End If
                    Else
                        Throw New Exception("tmpNode Is Nothing")
                    End If
                Else
                    Exit For
                End If
            Next
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormMain_CheckChilds()")
        Finally
            tmpNode = Nothing
        End Try
    End Function

#Region "BuildIgnoredFolderlist"

    ''' <summary>
    ''' Result of GetSubNodesSelection: none, some or all of a node's direct children checked.
    ''' </summary>
    Private Enum FTSubNodesSelection
        None
        Some
        All
    End Enum

    ''' <summary>
    ''' One store known to the dialog: the profile store object, Nothing for a drive PST with no
    ''' matching profile store, and the full path of the matching drive PST, empty when none was
    ''' found.
    ''' </summary>
    Private Class FTStorePair
        Public StoreOnPC As Redemption.RDOStore
        Public StoreOnDevice As String

        Public Sub New(Optional ByRef storePC As Redemption.RDOStore = Nothing, Optional ByRef storeDevice As String = "")
            Me.StoreOnPC = storePC
            Me.StoreOnDevice = storeDevice
        End Sub
    End Class

    ''' <summary>
    ''' Counts checked direct children only. A node without children gives All, because zero checked
    ''' equals zero children before the None test; 2 of 3 checked gives Some.
    ''' </summary>
    Private Function GetSubNodesSelection(ByVal treeNode As TreeNode) As FTSubNodesSelection
        Try
            Dim coll As TreeNodeCollection = treeNode.Nodes
            Dim checkedCount As Integer = 0
            For Each item As TreeNode In coll
                If item.Checked Then checkedCount += 1
            Next
            If checkedCount = coll.Count Then
                Return FTSubNodesSelection.All
            ElseIf checkedCount = 0 Then
                Return FTSubNodesSelection.None
            Else
                Return FTSubNodesSelection.Some
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Passes a check change down the node's whole subtree through SetCheckBoxes unless
    ''' IgnoreCheckEvent is still set, in which case the flag is only cleared; nothing happens while
    ''' the tree has no roots.
    ''' </summary>
    Private Sub TreeViewOutlookFolders_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewOutlookFolders.AfterCheck
        Dim StepCode As Integer
        Try
            StepCode = 110
            If Me.TreeViewOutlookFolders.Nodes.Count > 0 Then
                If Me.IgnoreCheckEvent Then
                    Me.IgnoreCheckEvent = False
                    Exit Sub
                End If
                With e
                    SetCheckBoxes(.Node, .Node.Checked)
                End With
            End If
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every descendant to Value, depth first, setting the flag before each assignment. Gray
    ''' nodes keep their state because BeforeCheck cancels the change, but their children are still
    ''' visited; errors per child are ignored, and DoEvents after each child keeps the window
    ''' responsive on large trees.
    ''' </summary>
    Private Sub SetCheckBoxes(ByRef Node As TreeNode, ByVal Value As Boolean)
        Dim tNode As TreeNode
        For Each tNode In Node.Nodes
            Try
                Me.IgnoreCheckEvent = True
                tNode.Checked = Value
                SetCheckBoxes(tNode, Value)
            Catch ex As Exception
            End Try
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Gives the drive a new GUID as its Plug2Sync ID when it has none and registers it through
    ''' FTDbProvider.AddDeviceInfo with its volume label and letter before saving, so the folder
    ''' metadata written during the save carries that ID.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            If String.IsNullOrEmpty(ActiveDrive.DrivePlug2SyncID) Then ActiveDrive.DrivePlug2SyncID = System.Guid.NewGuid.ToString
            FTDbProvider.AddDeviceInfo(ActiveDrive.DriveInfo.VolumeLabel, ActiveDrive.DriveLetter, ActiveDrive.DrivePlug2SyncID)
            FillIngoredFolders()
        Catch ex As Exception
            FTLog.Error(ex.Message)
            ' Nothing was saved, so the dialog must not answer OK.
            Me.DialogResult = Windows.Forms.DialogResult.None
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the tblDevices row whose SyncID equals deviceID; with none it inserts name, letter,
    ''' ID and the current time, otherwise it updates only LastSyncTime. Times are stored as Windows
    ''' file times from DateTime.ToFileTime, and the shared connection is opened if needed and
    ''' closed in Finally. Failures are logged and rethrown as a generic exception.
    ''' </summary>
    Private Sub UpdatePSTSQLInfo(ByRef deviceID As String, ByRef deviceLetter As String, ByRef deviceName As String)

        Dim dbcomm As New SQLite.SQLiteCommand
        Dim dbReader As SQLite.SQLiteDataReader
        Dim dbID As Integer

        Dim updateTime As DateTime
        Dim StepCode As Integer
        Try

            If Not FTDbHelper.SQLConnection Is Nothing Then
                If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then
                    FTDbHelper.SQLConnection.Open()
                End If
                StepCode = 100
                dbcomm = FTDbHelper.SQLConnection.CreateCommand
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If Not dbcomm Is Nothing Then
                updateTime = Now
                With dbcomm
                    .CommandText = "SELECT ID FROM tblDevices WHERE SyncID = @SyncID"
                    .Parameters.AddWithValue("@SyncID", deviceID)
                    StepCode = 120
                    dbReader = .ExecuteReader()
                    StepCode = 130
                    .Dispose()
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            If Not dbReader Is Nothing Then
                With dbReader
                    If Not .Read Then
                        dbcomm = FTDbHelper.SQLConnection.CreateCommand
                        dbcomm.CommandText = "INSERT INTO tblDevices(ID, DeviceName, DeviceLetter, SyncID, LastSyncTime) VALUES(NULL, @DeviceName , @DeviceLetter, @SyncID, @LastSyncTime)"
                        dbcomm.Parameters.AddWithValue("@DeviceName", deviceName)
                        dbcomm.Parameters.AddWithValue("@DeviceLetter", deviceLetter)
                        dbcomm.Parameters.AddWithValue("@SyncID", deviceID)
                        dbcomm.Parameters.AddWithValue("@LastSyncTime", updateTime.ToFileTime)
                        dbcomm.ExecuteNonQuery()
                    Else
                        dbID = dbReader.GetInt32(0)
                        dbcomm = FTDbHelper.SQLConnection.CreateCommand
                        ' Only integers go into this statement: the file time and the row ID just
                        ' read.
                        dbcomm.CommandText = String.Format("UPDATE tblDevices SET LastSyncTime = {0} WHERE ID = {1}", updateTime.ToFileTime, dbID)
                        dbcomm.ExecuteNonQuery()
                    End If
                    .Close()
                End With
                dbReader = Nothing
            End If

            Application.DoEvents()
        Catch ex As Exception
            FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormMain_UpdatePSTSQLInfo()")
        Finally
            Try
                If FTDbHelper.SQLConnection.State = ConnectionState.Open Then
                    FTDbHelper.SQLConnection.Close()
                End If
            Catch ex As Exception
            End Try
            dbcomm = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Saves all choices in one drive-database transaction. If anything in the loop throws,
    ''' CommitTransaction is skipped, the transaction is rolled back and the error goes to the caller.
    ''' </summary>
    Private Sub FillIngoredFolders()
        ' A root with no checked descendant whose drive PST was created for this dialog has that
        ' file deleted and nothing written. Every other root gets a store pair from AddStorePair,
        ' whose ID links the ignored entries of the root's tag IDs and of all its folders.
        ' Example: root unchecked but Inbox checked keeps the PST, and GetFolders sets IsEnabled
        ' while writing the folders.
        If Me.TreeViewOutlookFolders.Nodes.Count <= 0 Then Exit Sub
        Me.ButtonOK.Enabled = False
        Using FTD As New FTDriveDbProvider(Me.Drive)
            Try
                FTD.Transaction = FTD.BeginTransaction
                Try
                    Me.TreeViewOutlookFolders.Enabled = False
                    Me.Cursor = Cursors.WaitCursor
                    Me.SuspendLayout()

                    Dim myTreeNode As TreeNode
                    Dim tmpTag As FTNodeTag

                    Dim SyncID As Integer

                    For Each myTreeNode In Me.TreeViewOutlookFolders.Nodes
                        tmpTag = myTreeNode.Tag

                        ' Only descendants are checked here, not the root itself, so a created PST
                        ' with only its root checked is still deleted; a failed delete is ignored.
                        If Not Me.IsTreeMarkedForSync(myTreeNode) AndAlso tmpTag.StoreCreated Then
                            Try
                                System.IO.File.Delete(tmpTag.StorePath)
                            Catch ex As Exception
                            End Try
                        Else
                            ' The root counts for IsEnabled only when it is itself checked;
                            ' checked folders are counted inside GetFolders.
                            If Not Me.IsEnabled AndAlso myTreeNode.Checked Then Me.IsEnabled = True
                            SyncID = FTD.AddStorePair(tmpTag.LeftEntryID, tmpTag.RightEntryID, "")
                            Try
                                With tmpTag
                                    ' An error writing the root's entries is logged and the
                                    ' folders below are still written.
                                    If Not String.IsNullOrEmpty(.LeftEntryID) Then FTD.AddIgnoredFolder(.LeftEntryID, .FolderPath, Not myTreeNode.Checked, SyncID)
                                    If Not String.IsNullOrEmpty(.RightEntryID) Then FTD.AddIgnoredFolder(.RightEntryID, .FolderPath, Not myTreeNode.Checked, SyncID)
                                End With
                            Catch ex As Exception
                                FTLog.Error(ex.Message)
                            End Try
                            ' GetFolders swallows errors per node, so a failing folder does not
                            ' keep the transaction from being committed.
                            Me.GetFolders(myTreeNode, FTD, SyncID, tmpTag.LeftEntryID, tmpTag.RightEntryID)
                        End If
                    Next
                    FTD.CommitTransaction()
                Catch ex As Exception
                    Throw
                Finally
                    Me.TreeViewOutlookFolders.Enabled = True
                    Me.ResumeLayout()
                    Me.Cursor = Cursors.Default
                End Try
            Catch ex As Exception
                FTD.RollbackTransaction()
                Throw
            Finally
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Writes each descendant's ignored state for both tag IDs under SyncID, depth first, and sets
    ''' IsEnabled at the first checked node. When Node, the parent, is checked and the child has
    ''' both IDs, the pairing goes to FTDbProvider.AddFoldersMetadata with the root tag's IDs as
    ''' store IDs and the drive's Plug2Sync ID. An error on a node is swallowed and skips that
    ''' node's subtree.
    ''' </summary>
    Private Sub GetFolders(ByVal Node As TreeNode, ByRef DeviceDbProvider As FTDriveDbProvider, ByVal SyncID As Integer, ByVal LeftStoreID As String, ByVal RightStoreID As String)
        Dim tNode As TreeNode
        For Each tNode In Node.Nodes
            Try
                Dim tmpTag As FTNodeTag = tNode.Tag
                If Not Me.IsEnabled AndAlso tNode.Checked Then Me.IsEnabled = True
                If Not tmpTag Is Nothing Then
                    With tmpTag
                        If Not String.IsNullOrEmpty(.LeftEntryID) Then
                            DeviceDbProvider.AddIgnoredFolder(.LeftEntryID, .FolderPath, Not tNode.Checked, SyncID)
                        End If
                        If Not String.IsNullOrEmpty(.RightEntryID) Then
                            DeviceDbProvider.AddIgnoredFolder(.RightEntryID, .FolderPath, Not tNode.Checked, SyncID)
                        End If
                        If Node.Checked Then
                            If Not String.IsNullOrEmpty(.LeftEntryID) And Not String.IsNullOrEmpty(.RightEntryID) Then
                                FTDbProvider.AddFoldersMetadata(.LeftEntryID, .RightEntryID, LeftStoreID, RightStoreID, ActiveDrive.DrivePlug2SyncID, False)
                            End If
                        End If
                    End With
                End If
                Me.GetFolders(tNode, DeviceDbProvider, SyncID, LeftStoreID, RightStoreID)
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' True as soon as any descendant at any depth is checked; the node's own state is ignored, so
    ''' a root without children gives False.
    ''' </summary>
    Private Function IsTreeMarkedForSync(ByRef Node As TreeNode)
        Dim tmpNode As TreeNode
        For Each tmpNode In Node.Nodes
            If tmpNode.Checked Then Return True
            If IsTreeMarkedForSync(tmpNode) Then Return True
        Next
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Saves nothing and only deletes the drive PSTs whose root tag marks them as created for this
    ''' dialog, ignoring delete errors, so cancelling leaves no PST made by this dialog on the
    ''' drive.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Dim tmpNode As TreeNode
        Dim tmpTag As FTNodeTag

        For Each tmpNode In Me.TreeViewOutlookFolders.Nodes
            Try
                tmpTag = tmpNode.Tag
                If Not tmpTag Is Nothing Then
                    If tmpTag.StoreCreated Then
                        Try
                            System.IO.File.Delete(tmpTag.StorePath)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Clears IgnoreCheckEvent on every check change and cancels any change to a gray node, from a
    ''' click or from code, which keeps trial-locked folders fixed.
    ''' </summary>
    Private Sub TreeViewOutlookFolders_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeViewOutlookFolders.BeforeCheck
        Try
            If Me.IgnoreCheckEvent Then Me.IgnoreCheckEvent = False
            If e.Node.ForeColor = Color.Gray Then e.Cancel = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the overview page of the help; failures are only logged.
    ''' </summary>
    Private Sub ButtonHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonHelp.Click
        Try
            oLib4Team.ShowContextHelp("overview.htm")
        Catch ex As Exception
            FTLog.Error(ex.Message)
        End Try
    End Sub

End Class
