' Shows one sync category as a checkable folder tree and saves, in the drive database, which
' folders are synced or ignored. The category is either a known folder such as documents or music,
' or the free-form Other category. The caller constructs the form, sets RootPath and then calls
' Initialize. Initialize merges the PC folder with its mirror on the drive, restores check states
' from stored ignored-folder records and appends custom folders as further top-level nodes.
' Checking a node passes its state to all descendants, and gray nodes (special folders) can be
' neither checked nor saved. While "show only marked" is on, FullTree keeps a full copy of the
' pruned visible tree, and OK writes every node's flag in one transaction.
Imports System.IO
Imports JaldaRel.Helpers

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class FormSyncFolderList
    ''' <summary>
    ''' Keys are the PC paths and drive-side paths of the special folders, each stored with an empty
    ''' string as its item; CreateSpecialFoldersCollection rebuilds it from scratch each time.
    ''' </summary>
    Private SpecialFoldersCollection As Collection
    ''' <summary>
    ''' Inserted into the window caption and the top label by Initialize.
    ''' </summary>
    Private LocDescr As String
    ''' <summary>
    ''' Held from the constructor and handed to FTFileSyncFolders and IsSpecialFolder, which decide
    ''' which paths count as special and are therefore shown gray.
    ''' </summary>
    Private SettingCustomFolders As JaldaRel.FileSyncCommon.FTCustomFolders

#Region "Properties"
    ''' <summary>
    ''' Read only by Initialize: for any category except Other, an empty or missing RootPath ends
    ''' initialization before the tree is filled.
    ''' </summary>
    Private _RootPath As String
    ''' <summary>
    ''' Off-screen copy of the complete tree. It is filled when "show only marked" is switched on
    ''' and copied back before saving or when the box is cleared, because pruning removes nodes from
    ''' TreeViewFolders itself.
    ''' </summary>
    Private FullTree As New TreeView
    Private _Drive As String
    ''' <summary>
    ''' When true, the drive database is read even if its file does not exist yet; when false, it is
    ''' read only if the file is already there.
    ''' </summary>
    Private isEstablishedValue As Boolean
    Private _DevicePath As String
    Private _DataType As JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders
    ''' <summary>
    ''' When true, folders with no stored record start unchecked instead of copying their parent's
    ''' check state (see AddNode).
    ''' </summary>
    Private useParntersFoldersValue As Boolean
    ''' <summary>
    ''' Default check state for custom folders with no stored record, and the trigger for checking
    ''' the root on a first visit when no ignored-folder records exist.
    ''' </summary>
    Private isParentCheckedValue As Boolean
    ''' <summary>
    ''' When true, ButtonAddFolders_Click only shows the limited-functionality dialog and adds
    ''' nothing.
    ''' </summary>
    Private isTrialValue As Boolean
    ''' <summary>
    ''' Reset to False by Initialize and set to True by the save methods once any saved, non-gray
    ''' folder is checked; read it after OK to learn whether anything will sync.
    ''' </summary>
    Private isEnabledValue As Boolean
    Private LayoutSuspended As Boolean = False

    ''' <summary>
    ''' Compared with the root of a chosen folder after its trailing backslash is dropped, so it is
    ''' expected in the form "E:"; it also locates the drive database and the drive-side mirror
    ''' paths.
    ''' </summary>
    Public Property Drive() As String
        Get
            Return _Drive
        End Get
        Set(ByVal Value As String)
            _Drive = Value
        End Set
    End Property

    Public Property IsEstablished() As Boolean
        Get
            Return Me.isEstablishedValue
        End Get
        Set(ByVal Value As Boolean)
            Me.isEstablishedValue = Value
        End Set
    End Property

    Public Property DevicePath() As String
        Get
            Return _DevicePath
        End Get
        Set(ByVal Value As String)
            _DevicePath = Value
        End Set
    End Property

    Public Property DataType() As JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders
        Get
            Return _DataType
        End Get
        Set(ByVal Value As JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders)
            _DataType = Value
        End Set
    End Property

    Public Property UseParntersFolders() As Boolean
        Get
            Return Me.useParntersFoldersValue
        End Get
        Set(ByVal Value As Boolean)
            Me.useParntersFoldersValue = Value
        End Set
    End Property

    Public Property IsParentChecked() As Boolean
        Get
            Return Me.isParentCheckedValue
        End Get
        Set(ByVal Value As Boolean)
            Me.isParentCheckedValue = Value
        End Set
    End Property

    Public Property IsTrial() As Boolean
        Get
            Return Me.isTrialValue
        End Get
        Set(ByVal Value As Boolean)
            Me.isTrialValue = Value
        End Set
    End Property

    Public Property IsEnabled() As Boolean
        Get
            Return Me.isEnabledValue
        End Get
        Set(ByVal Value As Boolean)
            Me.isEnabledValue = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Only stores the settings; no tree is built until RootPath is set and Initialize is called.
    ''' DataType is assigned again after InitializeComponent, with the same value.
    ''' </summary>
    Public Sub New(ByVal Location_Descriptions As String, ByVal DataType As JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders, ByVal Drive As String, ByVal DevicePath As String, ByRef SettingCustomFolders As JaldaRel.FileSyncCommon.FTCustomFolders, ByVal IsTrial As Boolean, ByVal IsEstablished As Boolean)
        Me.IsTrial = IsTrial
        Me.IsEstablished = IsEstablished
        Me.DevicePath = DevicePath
        Me.DataType = DataType
        Me.Drive = Drive
        Me.SettingCustomFolders = SettingCustomFolders
        Me.LocDescr = Location_Descriptions

        Me.InitializeComponent()

        Me.DataType = DataType
    End Sub

    ''' <summary>
    ''' Builds the visible dialog: captions, icon, folder tree, filter label and the optional
    ''' marked-only view. IsParentChecked is stored first because FillFolderListEx and
    ''' AddCustomFolders read it. Any exception, including the one FillTexts rethrows, is logged
    ''' here and leaves the dialog partly built.
    ''' </summary>
    Public Sub Initialize(ByVal IsParentChecked As Boolean)
        Try
            ' Reset so that IsEnabled reflects only the save performed by OK in this session.
            Me.IsEnabled = False

            Me.IsParentChecked = IsParentChecked
            FillTexts()

            ' These two captions replace the values FillTexts just loaded for LabelTop and the
            ' window title. LocDescr fills the {0} slot, so for example "Music" gives "Music "
            ' followed by the localized main caption.
            Me.LabelTop.Text = String.Format("{0} " & ModuleGetStrings.GetString(Me.Name, "MainLabelCaption"), Me.LocDescr)
            Me.Text = String.Format(ModuleGetStrings.GetString(Me.Name, "WindowCaption") & " {0} Sync Settings", Me.LocDescr)
            Me.PictureBox1.Image = Me.GetSettingsIcon(Me.DataType)

            'Root Path is empty, that means here is some troubles 
            If Me.DataType <> JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Other AndAlso (String.IsNullOrEmpty(Me._RootPath) OrElse Not Directory.Exists(Me._RootPath)) Then Exit Sub

            ' tc holds the tick count at the start, so the time spent filling the tree can be
            ' reported in milliseconds at the end.
            Dim tc As Integer
            tc = System.Environment.TickCount
            ' Favorites offers neither custom folders nor the filter settings, so both controls
            ' are hidden; every other category shows them.
            If Me.DataType = JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Favorites Then
                Me.ButtonAddFolders.Visible = False
                Me.LinkLabelAdvanced.Visible = False
            Else
                Me.LinkLabelAdvanced.Visible = True
                Me.ButtonAddFolders.Visible = True
            End If
            FillFolderListEx(Me.DataType)

            Me.ReevalFilters()

            ' Setting Checked here raises CheckBoxShowMarked_CheckedChanged, which copies the
            ' freshly built tree into FullTree and prunes the view to marked folders.
            If ModuleMains.ShowMarkedForSync Then
                Me.CheckBoxShowMarked.Checked = True
            End If

            ModuleMains.PerformanceOutput("FillFolderList completed in " & (Environment.TickCount - tc).ToString & " ms")
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    Public Property RootPath() As String
        Get
            Return _RootPath
        End Get
        Set(ByVal Value As String)
            _RootPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Opens the shared filter dialog for this category, then refreshes the on/off filter label,
    ''' since the dialog may have changed the setting.
    ''' </summary>
    Private Sub LinkLabelAdvanced_MouseClick(ByVal sender As System.Object, ByVal e As MouseEventArgs) Handles LinkLabelAdvanced.MouseClick
        FormMyDocumentsFilters.DataType = Me.DataType
        FormMyDocumentsFilters.ShowDialog(Me)
        Me.ReevalFilters()
    End Sub

    ''' <summary>
    ''' Adds a folder chosen by the user as a new top-level node with its whole subtree and checks
    ''' it. In trial mode it shows the limited-functionality dialog instead; that Return still runs
    ''' the Finally block.
    ''' </summary>
    Private Sub ButtonAddFolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddFolders.Click

        Dim WaitScreen As JaldaRel.CustomUI.FTWaitScreen = Nothing

        Try
            If (Me.IsTrial) Then
                FormLimitedFunctionality.ShowDialog()
                Return
            End If

            Me.SuspendLayout()
            Me.Cursor = Cursors.WaitCursor
            Me.TreeViewFolders.BeginUpdate()

            Me.FolderBrowserDialogAddFolder.Description = ModuleGetStrings.GetString(Me.Name, "FolderBrowserDialogAddFolder.Description") & " " & Me.LabelTop.Text
            Dim res As Windows.Forms.DialogResult = Me.FolderBrowserDialogAddFolder.ShowDialog(Me)

            ' The wait screen appears after the folder dialog closes, whether or not the user
            ' pressed OK; the Finally block hides and disposes it on every path.
            WaitScreen = New JaldaRel.CustomUI.FTWaitScreen
            WaitScreen.Show(Me)

            If res = DialogResult.OK Then

                Dim tmpDirInfo As New DirectoryInfo(Me.FolderBrowserDialogAddFolder.SelectedPath)

                ' A folder that no longer exists is ignored without a message.
                If Not tmpDirInfo.Exists Then Exit Sub

                ' Special folders, as judged from SettingCustomFolders and the current category,
                ' cannot be added as custom folders.
                If JaldaRel.FileSyncCommon.FTFileSyncFolders.IsSpecialFolder(tmpDirInfo.FullName, Me.SettingCustomFolders, Me.Drive, Me.DataType) Then
                    MessageBox.Show(ModuleGetStrings.GetString(Me.Name, "SystemFolder"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' Folders on the sync drive itself are refused. Example: the root of
                ' "E:\Backup\Work" is "E:\", trimmed to "E:", which equals Drive when the drive is
                ' E:.
                Dim rootDrive As String = System.IO.Directory.GetDirectoryRoot(tmpDirInfo.FullName)
                If rootDrive.EndsWith("\") Then
                    rootDrive = rootDrive.TrimEnd("\"c)
                End If

                If rootDrive = Me.Drive Then
                    MessageBox.Show(Me, ModuleGetStrings.GetString(Me.Name, "SystemFolder"), My.Application.Info.ProductName, _
                                                                                MessageBoxButtons.OK, _
                                                                                MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' The gray placeholder shown for an empty Other category is removed from both
                ' trees before the first real folder goes in. This reads Nodes(0), so the tree
                ' must hold at least one node here.
                If Me.TreeViewFolders.Nodes(0).Name = "___empty_node___" Then
                    Me.TreeViewFolders.Nodes(0).Remove()
                    Me.FullTree.Nodes.RemoveByKey("___empty_node___")
                End If

                ' Node keys are virtual paths; they are how duplicates are found and the key under
                ' which the folder is stored on save.
                Dim virtualPath As String = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetVirtualEntryPath(tmpDirInfo.FullName)
                'We must edit path correctly
                If Me.DataType = JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Other Then
                    ' Assumes the virtual path starts with "{", one digit and "}". Substring(1, 1)
                    ' reads only that digit. A path under another category is re-rooted under the
                    ' OtherFolders prefix. Example: "{2}\Reports" becomes "\Reports" and then
                    ' "{7}\Reports".
                    If Convert.ToInt32(virtualPath.Substring(1, 1)) <> Convert.ToInt32(JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Other) Then
                        virtualPath = virtualPath.Substring(3)
                        virtualPath = String.Format("{{{0}}}{1}", Convert.ToInt32(JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Other), virtualPath)
                    End If
                End If

                ' The search covers every level, so a folder already present anywhere in the tree,
                ' at top level or as a subfolder, is only scrolled into view and not added twice.
                Dim findedNodes() As TreeNode = Me.TreeViewFolders.Nodes.Find(virtualPath, True)
                If findedNodes IsNot Nothing AndAlso findedNodes.Length > 0 Then
                    findedNodes(0).EnsureVisible()
                    Exit Sub
                End If

                ' Image index 0 matches the other top-level nodes. The DirectoryInfo tag and the
                ' tooltip hold the PC path that the save methods write.
                Dim newNode As TreeNode = Me.TreeViewFolders.Nodes.Add(virtualPath, tmpDirInfo.Name, 0)
                newNode.Tag = tmpDirInfo
                newNode.ToolTipText = tmpDirInfo.FullName
                ' Children are built with no drive-side listing and no stored records, so every
                ' child copies the new node's check state, which is still unchecked at this point.
                Me.AddChildNode(newNode, virtualPath, tmpDirInfo, Nothing, (New Dictionary(Of String, JaldaRel.DriveDatabase.FTIgnoredFolder)), Me.SettingCustomFolders)

                newNode.Expand()
                ' Checking the node only after its children exist lets TreeViewFolders_AfterCheck
                ' carry the check down to the whole new subtree.
                If Not newNode.Checked Then
                    newNode.Checked = True
                End If
                ' While "show only marked" is on, OK and the filter's end copy the full tree back,
                ' so it gets the new folder too.
                If Me.CheckBoxShowMarked.Checked Then Me.FullTree.Nodes.Add(newNode.Clone())
            End If

            ' ForceClose is set only when the method gets this far; the early Exit Sub paths leave
            ' the Finally block to hide the wait screen.
            WaitScreen.ForceClose = True

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        Finally
            Me.TreeViewFolders.EndUpdate()
            Me.ResumeLayout()
            Me.Cursor = Cursors.Default

            If Not WaitScreen Is Nothing AndAlso WaitScreen.Visible Then
                WaitScreen.Hide()
                WaitScreen.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure a chain of nodes exists for each segment of DirectoryPath, reusing any node whose
    ''' virtual key is already present under the current parent and creating the rest with AddNode.
    ''' Example: "D:\Data\Work" splits into "D:", "Data" and "Work"; "D:" is looked up at top level,
    ''' "D:\Data" under it, then "D:\Data\Work". An error is logged and stops the walk at the
    ''' failing segment.
    ''' </summary>
    Private Sub AddCustomNode(ByVal DirectoryPath As String)
        Try
            Dim searchPath As String = ""
            Dim listPath() As String = DirectoryPath.Split(New String() {"\"}, StringSplitOptions.RemoveEmptyEntries)
            Dim current As TreeNode = Nothing
            Dim prevSearchPath As String = ""
            For Each itemPath As String In listPath

                ' prevSearchPath keeps the parent path, from which the new node's parent virtual
                ' key is derived; on the first segment it equals the segment itself.
                prevSearchPath = searchPath
                If String.IsNullOrEmpty(searchPath) Then
                    searchPath = itemPath
                    prevSearchPath = searchPath
                ElseIf searchPath.EndsWith("\") = False Then
                    searchPath &= Path.DirectorySeparatorChar & itemPath
                Else
                    searchPath &= itemPath
                End If

                Dim virtPath As String = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetVirtualEntryPath(searchPath)

                Dim found() As TreeNode
                If current IsNot Nothing Then
                    found = current.Nodes.Find(virtPath, False)
                Else
                    found = Me.TreeViewFolders.Nodes.Find(virtPath, False)
                End If

                Dim currentChild As TreeNode = Nothing

                ' The trailing backslash makes a drive segment such as "D:" the root "D:\" rather
                ' than the current directory on that drive; the next segment is then appended
                ' without another separator.
                If Not searchPath.EndsWith("\") Then searchPath &= "\"
                Dim currentDir As New DirectoryInfo(searchPath)
                ' A missing segment is created under current, or at top level for the first
                ' segment, with its full path also passed as the PC path.
                If found.Length <= 0 Then
                    currentChild = Me.AddNode(current, currentDir.Name, JaldaRel.FileSyncCommon.FTFileSyncFolders.GetVirtualEntryPath(prevSearchPath), currentDir, (New Dictionary(Of String, JaldaRel.DriveDatabase.FTIgnoredFolder)), currentDir.FullName)
                Else
                    currentChild = found(0)
                End If
                current = currentChild
            Next

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads every caption from the localized strings, keyed by the form name and the control name.
    ''' A failure is logged and rethrown as a new exception, so Initialize stops before building the
    ''' tree.
    ''' </summary>
    Private Sub FillTexts()
        Try
            Me.Text = ModuleGetStrings.GetString(Me.Name, "Me.Text")
            Me.LabelTop.Text = ModuleGetStrings.GetString(Me.Name, "LabelTop.Text")
            Me.Label2.Text = ModuleGetStrings.GetString(Me.Name, "Label2.Text")

            Me.CheckBoxShowMarked.Text = ModuleGetStrings.GetString(Me.Name, "CheckBoxShowMarked.Text")

            Me.LinkLabelAdvanced.Text = ModuleGetStrings.GetString(Me.Name, "LinkLabelAdvanced.Text")
            Me.Label3.Text = ModuleGetStrings.GetString(Me.Name, "Label3.Text")
            Me.LabelFilter.Text = ModuleGetStrings.GetString(Me.Name, "LabelFilter.Text")

            Me.ButtonHelp.Text = ModuleGetStrings.GetString(Me.Name, "ButtonHelp.Text")
            Me.ButtonAddFolders.Text = ModuleGetStrings.GetString(Me.Name, "ButtonAddFolders.Text")

            Me.ButtonOK.Text = ModuleGetStrings.GetString(Me.Name, "ButtonOK.Text")
            Me.ButtonCancel.Text = ModuleGetStrings.GetString(Me.Name, "ButtonCancel.Text")

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormSyncFolderList_FillTexts()")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the tree for one category. It adds a root node for the category's PC folder (except
    ''' for Other), merges its subfolders with the mirrored folder on the drive, then adds one
    ''' top-level node per stored custom folder. Check states come from the ignored-folder records
    ''' in the drive database. The branches test Me.DataType while paths come from Type; every shown
    ''' caller passes Me.DataType. Nodes are added to whatever the tree already holds, because the
    ''' method does not clear it.
    ''' </summary>
    Private Sub FillFolderListEx(ByVal Type As JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders)
        Try
            Me.TreeViewFolders.BeginUpdate()

            Dim realFolder As String = ""
            Dim virtualEntryPath As String = ""
            Dim fileSyncFolders As New JaldaRel.FileSyncCommon.FTFileSyncFolders(Me.SettingCustomFolders)

            If Me.DataType = JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Other Then
                ' Other has no single PC folder, so its virtual root is just the enum value of
                ' Other in braces, and the real folder is resolved from that root.
                virtualEntryPath = String.Format("{{{0}}}", Convert.ToInt32(JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Other))
                realFolder = fileSyncFolders.GetRealEntryPath(virtualEntryPath, Type, "")
            Else
                'get path
                realFolder = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetFolderPath(Type)

                'Virtual Entry path
                virtualEntryPath = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetVirtualEntryPath(realFolder)
            End If

            'get path for drive 
            Dim drivePath As String = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetDriveRealEntryPath(virtualEntryPath, Me.Drive, Me.DataType, "")

            ' drivePath is the mirror of the same virtual root on the drive; these two
            ' DirectoryInfo objects become the PC side and the drive side of the merge in
            ' AddChildNode.
            Dim tmpDirInfo As New DirectoryInfo(realFolder)
            Dim driveTmpDirInfo As New DirectoryInfo(drivePath)

            ' Stays empty when the database is not read, so every folder then falls back to its
            ' default check state. Keys are full folder paths, from either the PC side or the
            ' drive side.
            Dim IgnoredFolders As New Dictionary(Of String, JaldaRel.DriveDatabase.FTIgnoredFolder)
            Using driveDbProvider As New JaldaRel.DriveDatabase.FTDriveDbProvider(Me.Drive)
                ' An established drive is read unconditionally; otherwise the database is read
                ' only if its file already exists. Both branches make the same call.
                If Me.IsEstablished Then
                    IgnoredFolders = driveDbProvider.GetIgnoredFileFolders(JaldaRel.Log.FTLog.ComputerID, ModuleMains.ActiveDrive.DrivePlug2SyncID, Me.DataType, fileSyncFolders, Me.UseParntersFolders)
                ElseIf File.Exists(driveDbProvider.DatabasePath) Then
                    IgnoredFolders = driveDbProvider.GetIgnoredFileFolders(JaldaRel.Log.FTLog.ComputerID, ModuleMains.ActiveDrive.DrivePlug2SyncID, Me.DataType, fileSyncFolders, Me.UseParntersFolders)
                End If
            End Using

            ' For Other the tree holds only custom folders. Every other category starts with its
            ' known folder as node 0, which SaveIngoredFolders and SaveCustomFolders treat
            ' differently from the nodes after it.
            If Me.DataType <> JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Other Then
                Dim newNode As TreeNode = Me.TreeViewFolders.Nodes.Add(virtualEntryPath, tmpDirInfo.Name, 0)
                newNode.Tag = tmpDirInfo
                newNode.ToolTipText = tmpDirInfo.FullName
                ' The root takes its check state from its stored record when there is one;
                ' otherwise it stays unchecked unless the first-visit rule below checks it.
                If IgnoredFolders.ContainsKey(tmpDirInfo.FullName) Then
                    Dim statusChecked As Boolean = Not IgnoredFolders.Item(tmpDirInfo.FullName).IsIgnored
                    If newNode.Checked <> statusChecked Then newNode.Checked = statusChecked
                End If
                ' AddChildNode may set tmpDirInfo to Nothing, because its DirectoryInfo parameters
                ' are ByRef; tmpDirInfo is not read afterwards.
                AddChildNode(newNode, virtualEntryPath, tmpDirInfo, driveTmpDirInfo, IgnoredFolders, Me.SettingCustomFolders)
                newNode.Expand()
            End If

            ' A second provider for the same drive is opened after the first has been disposed;
            ' AddCustomFolders may delete stale custom-folder records through it.
            Using customDbProvider As New JaldaRel.DriveDatabase.FTDriveDbProvider(Me.Drive)
                If Me.IsEstablished Then
                    AddCustomFolders(Type, customDbProvider, IgnoredFolders)
                ElseIf File.Exists(customDbProvider.DatabasePath) Then
                    AddCustomFolders(Type, customDbProvider, IgnoredFolders)
                End If
            End Using

            If Me.DataType = JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Other Then
                If Me.TreeViewFolders.Nodes.Count = 0 Then
                    ' The placeholder has a fixed key so ButtonAddFolders_Click can find and
                    ' remove it; its gray color keeps it from being checked or saved.
                    Dim NewNode As TreeNode = Me.TreeViewFolders.Nodes.Add("___empty_node___", ModuleGetStrings.GetString(Me.Name, "NoFoldersSelected"), 0)
                    NewNode.ForeColor = Color.Gray
                End If
            ElseIf Me.IsParentChecked AndAlso IgnoredFolders IsNot Nothing AndAlso IgnoredFolders.Count <= 0 Then
                Try
                    If Not Me.TreeViewFolders.Nodes(0).Checked Then
                        Me.TreeViewFolders.Nodes(0).Checked = True
                    End If
                Catch
                End Try
            End If

            ' When custom folders follow the root, the view is scrolled back to the first node
            ' after the later ones were added and expanded.
            If Me.TreeViewFolders.Nodes.Count > 1 Then
                Me.TreeViewFolders.Nodes(0).EnsureVisible()
            End If
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        Finally
            Me.TreeViewFolders.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Adds one top-level node, keyed by its virtual path, for each custom folder stored in the
    ''' drive database for DirType. A folder may exist on the PC, on the drive, or on both; one
    ''' found on neither side is skipped, and one recorded on the PC but missing on the drive is
    ''' deleted from the database. Errors are logged per folder so the remaining folders still load.
    ''' </summary>
    Private Sub AddCustomFolders(ByVal DirType As JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders, ByRef DriveDbProvider As JaldaRel.DriveDatabase.FTDriveDbProvider, ByRef IgnoredFolders As Dictionary(Of String, JaldaRel.DriveDatabase.FTIgnoredFolder))
        Try
            ' Custom folders are stored per category, under the integer value of DirType.
            Dim myDeviceFolders As List(Of String) = DriveDbProvider.GetCustomFolders(Convert.ToInt32(DirType))
            If myDeviceFolders Is Nothing Then Exit Sub
            If myDeviceFolders.Count <= 0 Then Exit Sub

            For Each customPath As String In myDeviceFolders

                Try
                    ' realFolder is the PC path recorded for this virtual path and drive;
                    ' drivePath is its mirror on the drive.
                    Dim realFolder As String = JaldaRel.Database.FTDbProvider.GetFileFoldersRealPath(customPath, ModuleMains.ActiveDrive.DrivePlug2SyncID)
                    Dim drivePath As String = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetDriveRealEntryPath(customPath, Me.Drive, Me.DataType, customPath)


                    ' With a PC path on record but no drive folder, the stored custom folder is
                    ' removed and no node is shown. When no PC path is recorded, the entry is kept
                    ' even if the drive folder is missing, and the existence checks below then
                    ' skip it.
                    If Not String.IsNullOrEmpty(realFolder) AndAlso Not Directory.Exists(drivePath) Then
                        DriveDbProvider.RemoveCustomFolder(customPath)
                        Continue For
                    End If

                    Dim tmpDirInfo As DirectoryInfo = Nothing
                    If Not String.IsNullOrEmpty(realFolder) Then tmpDirInfo = New DirectoryInfo(realFolder)

                    Dim driveTmpDirInfo As DirectoryInfo = Nothing
                    If Not String.IsNullOrEmpty(drivePath) Then driveTmpDirInfo = New DirectoryInfo(drivePath)

                    ' When both sides exist, the drive folder's name becomes the node text because
                    ' it is assigned last.
                    Dim nodeText As String = ""
                    If tmpDirInfo IsNot Nothing Then
                        If Not tmpDirInfo.Exists Then
                            tmpDirInfo = Nothing
                        Else
                            nodeText = tmpDirInfo.Name
                        End If
                    End If

                    If driveTmpDirInfo IsNot Nothing Then
                        If Not driveTmpDirInfo.Exists Then
                            driveTmpDirInfo = Nothing
                        Else
                            nodeText = driveTmpDirInfo.Name
                        End If
                    End If

                    If tmpDirInfo Is Nothing And driveTmpDirInfo Is Nothing Then Continue For

                    ' The tag prefers the PC folder. A tooltip is set only when the PC folder
                    ' exists, and SaveCustomFolders reads an empty tooltip as a PC folder that
                    ' still has to be resolved and created.
                    Dim newNode As TreeNode = Me.TreeViewFolders.Nodes.Add(customPath, nodeText, 0)
                    Dim nodePath As String = ""
                    If tmpDirInfo IsNot Nothing Then
                        newNode.Tag = tmpDirInfo
                        nodePath = tmpDirInfo.FullName
                    Else
                        newNode.Tag = driveTmpDirInfo
                    End If

                    If Not String.IsNullOrEmpty(nodePath) Then newNode.ToolTipText = nodePath

                    ' Check state precedence: a record for the PC path, then a record for the
                    ' drive path, then IsParentChecked. Example: with no PC record but the drive
                    ' path stored as not ignored, the node is checked.
                    Dim modifiedSideLefted As Boolean = False
                    If tmpDirInfo IsNot Nothing Then
                        If IgnoredFolders.ContainsKey(tmpDirInfo.FullName) Then
                            Dim statusChecked As Boolean = Not IgnoredFolders.Item(tmpDirInfo.FullName).IsIgnored
                            If newNode.Checked <> statusChecked Then newNode.Checked = statusChecked
                            modifiedSideLefted = True
                        End If
                    End If

                    If Not modifiedSideLefted AndAlso driveTmpDirInfo IsNot Nothing Then
                        If IgnoredFolders.ContainsKey(driveTmpDirInfo.FullName) Then
                            Dim statusChecked As Boolean = Not IgnoredFolders.Item(driveTmpDirInfo.FullName).IsIgnored
                            If newNode.Checked <> statusChecked Then newNode.Checked = statusChecked
                            modifiedSideLefted = True
                        End If
                    End If

                    If Not modifiedSideLefted AndAlso newNode.Checked <> Me.IsParentChecked Then
                        newNode.Checked = Me.IsParentChecked
                    End If

                    ' CustomFolders is Nothing here, so GetDirInfos lists the subfolders without
                    ' hiding special folders.
                    AddChildNode(newNode, customPath, tmpDirInfo, driveTmpDirInfo, IgnoredFolders, Nothing)

                    newNode.Expand()
                Catch ex As Exception
                    JaldaRel.Log.FTLog.Error(ex.Message)
                End Try

            Next

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the subfolders of DirInfo1 (PC side) and DirInfo2 (drive side) under Node by merging
    ''' the two name-sorted listings, so a folder present on both sides gets a single node. Each new
    ''' node is filled by a recursive call with the sides on which it exists, and either side may be
    ''' Nothing. DirInfo1 and DirInfo2 are ByRef and are reassigned during the merge, so each shown
    ''' caller either stops reading them or reassigns them right after the call.
    ''' </summary>
    Private Sub AddChildNode(ByRef Node As TreeNode, ByVal VirtualPath As String, ByRef DirInfo1 As DirectoryInfo, ByRef DirInfo2 As DirectoryInfo, ByRef IgnoredFolders As Dictionary(Of String, JaldaRel.DriveDatabase.FTIgnoredFolder), ByRef CustomFolders As JaldaRel.FileSyncCommon.FTCustomFolders)
        Try
            Dim myDirInfos1 As SortedDictionary(Of String, DirectoryInfo) = Nothing
            Dim myDirInfos2 As SortedDictionary(Of String, DirectoryInfo) = Nothing

            If DirInfo1 IsNot Nothing Then
                myDirInfos1 = Me.GetDirInfos(DirInfo1.FullName, CustomFolders)
            End If

            If DirInfo2 IsNot Nothing Then
                myDirInfos2 = Me.GetDirInfos(DirInfo2.FullName, CustomFolders)
            End If

            ' Each side is primed to its first entry, or set to Nothing when its listing is empty;
            ' a side passed as Nothing stays Nothing.
            Dim enumerator1 As SortedDictionary(Of String, DirectoryInfo).Enumerator
            Dim enumerator2 As SortedDictionary(Of String, DirectoryInfo).Enumerator

            If myDirInfos1 IsNot Nothing Then
                If myDirInfos1.Count > 0 Then
                    enumerator1 = myDirInfos1.GetEnumerator()
                    enumerator1.MoveNext()
                    DirInfo1 = enumerator1.Current.Value
                Else
                    DirInfo1 = Nothing
                End If
            End If
            If myDirInfos2 IsNot Nothing Then
                If myDirInfos2.Count > 0 Then
                    enumerator2 = myDirInfos2.GetEnumerator()
                    enumerator2.MoveNext()
                    DirInfo2 = enumerator2.Current.Value
                Else
                    DirInfo2 = Nothing
                End If
            End If

            ' Merge step on lowercase names. Example: PC has A and C, drive has B and C. A sorts
            ' first and is added PC-only, then B is added drive-only, then C is matched and added
            ' once with both sides passed on to its children. An exhausted enumerator's Current is
            ' a default pair whose Value is Nothing, which ends the loop.
            While (Not DirInfo1 Is Nothing) And (Not DirInfo2 Is Nothing)
                Try
                    Dim name1 As String = DirInfo1.Name.ToLower
                    Dim name2 As String = DirInfo2.Name.ToLower

                    If name1.CompareTo(name2) > 0 Then
                        ' Drive-only folder: the PC path is empty, so the node gets no tooltip,
                        ' and its check state comes from a record for the drive path or else from
                        ' the default.
                        Dim NewNode As TreeNode = AddNode(Node, DirInfo2.Name, VirtualPath, DirInfo2, IgnoredFolders, "")
                        AddChildNode(NewNode, NewNode.Name, Nothing, DirInfo2, IgnoredFolders, CustomFolders)
                        enumerator2.MoveNext()
                        DirInfo2 = enumerator2.Current.Value
                    ElseIf name1.CompareTo(name2) < 0 Then
                        Dim NewNode As TreeNode = AddNode(Node, DirInfo1.Name, VirtualPath, DirInfo1, IgnoredFolders, DirInfo1.FullName)
                        AddChildNode(NewNode, NewNode.Name, DirInfo1, Nothing, IgnoredFolders, CustomFolders)
                        enumerator1.MoveNext()
                        DirInfo1 = enumerator1.Current.Value
                    Else
                        ' Matched folder: the node is tagged with the PC folder, and the drive
                        ' folder is still passed down so that its subfolders are merged too.
                        Dim NewNode As TreeNode = AddNode(Node, DirInfo1.Name, VirtualPath, DirInfo1, IgnoredFolders, DirInfo1.FullName)
                        AddChildNode(NewNode, Path.Combine(VirtualPath, name1), DirInfo1, DirInfo2, IgnoredFolders, CustomFolders)
                        enumerator1.MoveNext()
                        DirInfo1 = enumerator1.Current.Value
                        enumerator2.MoveNext()
                        DirInfo2 = enumerator2.Current.Value
                    End If
                Catch ex As Exception
                    JaldaRel.Log.FTLog.Error(ex.Message)
                End Try

                ' DoEvents keeps the form and the wait screen painting during long listings; it
                ' also lets other UI events run in the middle of the build.
                Application.DoEvents()
            End While

            ' Only one side still has entries, so its remaining folders are added one-sided; in
            ' these tails, folders with the hidden or system attribute are skipped.
            If Not DirInfo1 Is Nothing And DirInfo2 Is Nothing Then

                While Not DirInfo1 Is Nothing
                    Try
                        'check nodes for system attributes
                        If (DirInfo1.Attributes And FileAttributes.System) <> FileAttributes.System And (DirInfo1.Attributes And FileAttributes.Hidden) <> FileAttributes.Hidden Then
                            Dim NewNode As TreeNode = AddNode(Node, DirInfo1.Name, VirtualPath, DirInfo1, IgnoredFolders, DirInfo1.FullName)
                            AddChildNode(NewNode, NewNode.Name, DirInfo1, Nothing, IgnoredFolders, CustomFolders)
                        End If

                        enumerator1.MoveNext()
                        DirInfo1 = enumerator1.Current.Value

                    Catch ex As Exception
                        JaldaRel.Log.FTLog.Error(ex.Message)
                    End Try
                    Application.DoEvents()
                End While
            ElseIf DirInfo1 Is Nothing And Not DirInfo2 Is Nothing Then
                While Not DirInfo2 Is Nothing
                    Try
                        'check nodes for system attributes
                        If (DirInfo2.Attributes And FileAttributes.System) <> FileAttributes.System And (DirInfo2.Attributes And FileAttributes.Hidden) <> FileAttributes.Hidden Then
                            Dim NewNode As TreeNode = AddNode(Node, DirInfo2.Name, VirtualPath, DirInfo2, IgnoredFolders, "")
                            AddChildNode(NewNode, NewNode.Name, Nothing, DirInfo2, IgnoredFolders, CustomFolders)
                        End If

                        enumerator2.MoveNext()
                        DirInfo2 = enumerator2.Current.Value

                    Catch ex As Exception
                        JaldaRel.Log.FTLog.Error(ex.Message)
                    End Try
                    Application.DoEvents()
                End While
            End If
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a node for DirName under Node, or at top level when Node is Nothing, then colors it
    ''' and sets its check state. Tag is the folder the node stands for; FolderPathPC is the PC
    ''' path, or empty for a drive-only folder. Setting Checked raises the check events, which at
    ''' this point have no children to update.
    ''' </summary>
    Private Function AddNode(ByRef Node As TreeNode, ByVal DirName As String, ByVal ParentVirtualPath As String, ByRef Tag As DirectoryInfo, ByRef IgnoredFolders As Dictionary(Of String, JaldaRel.DriveDatabase.FTIgnoredFolder), ByVal FolderPathPC As String)
        ' The child key is the parent's virtual path plus the folder name, built before any
        ' trailing backslash is trimmed. Example: "Root\Docs" and "Work" give "Root\Docs\Work".
        Dim VirtualPath As String = Path.Combine(ParentVirtualPath, DirName)
        Dim NewNode As TreeNode = Nothing

        If DirName.EndsWith("\") Then DirName = DirName.TrimEnd("\"c)

        If Node Is Nothing Then
            ' A top-level node is keyed by the virtual path of DirName itself and gets no image
            ' index.
            Dim virtName As String = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetVirtualEntryPath(DirName)
            NewNode = Me.TreeViewFolders.Nodes.Add(virtName, DirName)
        Else
            NewNode = Node.Nodes.Add(VirtualPath, DirName, 0)
        End If

        NewNode.Tag = Tag
        If Not String.IsNullOrEmpty(FolderPathPC) Then NewNode.ToolTipText = FolderPathPC

        ' A gray parent makes the whole subtree gray, so nothing under a special folder can be
        ' checked or saved; otherwise the node is grayed only if it is itself a special folder.
        If NewNode.Parent IsNot Nothing Then
            If NewNode.Parent.ForeColor = Color.Gray Then
                NewNode.ForeColor = NewNode.Parent.ForeColor
            Else
                Me.SetNodeColor(NewNode)
            End If
        Else
            Me.SetNodeColor(NewNode)
        End If

        ' Check state precedence: a record for the tagged folder; else, when the PC path differs
        ' from it, a record for the PC path; else the default. The default is unchecked when
        ' UseParntersFolders is set and otherwise the parent's state. Example: a drive-only node
        ' with no record under a checked parent ends up checked.
        If IgnoredFolders.ContainsKey(Tag.FullName) Then
            Dim statusChecked As Boolean = Not IgnoredFolders.Item(Tag.FullName).IsIgnored
            If NewNode.Checked <> statusChecked Then NewNode.Checked = statusChecked
        ElseIf Tag.FullName <> FolderPathPC Then
            If IgnoredFolders.ContainsKey(FolderPathPC) Then
                Dim statusChecked As Boolean = Not IgnoredFolders.Item(FolderPathPC).IsIgnored
                If NewNode.Checked <> statusChecked Then NewNode.Checked = statusChecked
            Else
                If Me.UseParntersFolders Then
                    If NewNode.Checked Then NewNode.Checked = False
                Else
                    If NewNode.Parent IsNot Nothing AndAlso NewNode.Checked <> NewNode.Parent.Checked Then NewNode.Checked = NewNode.Parent.Checked
                End If
            End If
        Else
            If Me.UseParntersFolders Then
                If NewNode.Checked Then NewNode.Checked = False
            Else
                If NewNode.Parent IsNot Nothing AndAlso NewNode.Checked <> NewNode.Parent.Checked Then NewNode.Checked = NewNode.Parent.Checked
            End If
        End If

        Return NewNode
    End Function

    ''' <summary>
    ''' Grays a node whose tagged folder is a special folder for this drive and category. It never
    ''' turns a gray node back to normal.
    ''' </summary>
    Private Sub SetNodeColor(ByRef Node As TreeNode)
        Try
            If Node IsNot Nothing AndAlso Node.Tag IsNot Nothing Then
                Dim dirInfo As DirectoryInfo = TryCast(Node.Tag, DirectoryInfo)
                If dirInfo IsNot Nothing Then
                    If JaldaRel.FileSyncCommon.FTFileSyncFolders.IsSpecialFolder(dirInfo.FullName, Me.SettingCustomFolders, Me.Drive, Me.DataType) Then
                        Node.ForeColor = Color.Gray
                    End If
                End If
            End If
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Grays every descendant of Node, but not Node itself; errors are ignored.
    ''' </summary>
    Private Sub SetGrayChilds(ByRef Node As TreeNode)
        Try
            For Each itm As TreeNode In Node.Nodes()
                itm.ForeColor = Color.Gray
                Me.SetGrayChilds(itm)
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Lists the direct subfolders of FolderPath, keyed and sorted by name. It returns an empty
    ''' dictionary when the path is a special folder (tested only if CustomFolders is given), does
    ''' not exist, or cannot be read, so such folders show no children. Two subfolders with the same
    ''' name would make Add throw, because keys must be unique.
    ''' </summary>
    Private Function GetDirInfos(ByVal FolderPath As String, ByRef CustomFolders As JaldaRel.FileSyncCommon.FTCustomFolders) As SortedDictionary(Of String, DirectoryInfo)
        Dim RetValue As New SortedDictionary(Of String, DirectoryInfo)
        Dim BaseDir As DirectoryInfo = New DirectoryInfo(FolderPath)
        If Not CustomFolders Is Nothing AndAlso JaldaRel.FileSyncCommon.FTFileSyncFolders.IsSpecialFolder(FolderPath, CustomFolders, Me.Drive, Me.DataType) Then
            Return RetValue
        End If

        Dim dirs() As DirectoryInfo
        Dim objDirInfo As DirectoryInfo
        If Not BaseDir Is Nothing Then
            Try
                If BaseDir.Exists Then
                    dirs = BaseDir.GetDirectories()
                Else
                    Return RetValue
                End If

            Catch ex As Exception
                Return RetValue
            End Try
        Else
            Throw New Exception("Directory is null")
        End If
        For Each objDirInfo In dirs
            RetValue.Add(objDirInfo.Name, objDirInfo)
            Application.DoEvents()
        Next
        Return RetValue
    End Function

    ''' <summary>
    ''' Rebuilds SpecialFoldersCollection with the PC path and the drive mirror of Favorites,
    ''' documents, music, pictures and videos, then of the custom locations from
    ''' SettingsFormCustomFolders. Paths are added as keys with empty items, so a later Contains
    ''' tests a path. A path that repeats an earlier key makes Add throw; the error is logged, and
    ''' the collection keeps only the entries added before it.
    ''' </summary>
    Private Sub CreateSpecialFoldersCollection()
        Try
            Me.SpecialFoldersCollection = New Collection
            Dim PathVirual As String = ""
            Dim PathReal As String = ""
            Dim PathList As String = ""

            PathList = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetFolderPath(JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Favorites)
            PathVirual = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetVirtualEntryPath(PathList)
            PathReal = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetDriveRealEntryPath(PathVirual, Me.Drive, Me.DataType, "")

            Me.SpecialFoldersCollection.Add("", PathList)
            Me.SpecialFoldersCollection.Add("", PathReal)

            PathList = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetFolderPath(JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.MyDocuments)
            PathVirual = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetVirtualEntryPath(PathList)
            PathReal = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetDriveRealEntryPath(PathVirual, Me.Drive, Me.DataType, "")

            Me.SpecialFoldersCollection.Add("", PathList)
            Me.SpecialFoldersCollection.Add("", PathReal)

            PathList = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetFolderPath(JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.MyMusic)
            PathVirual = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetVirtualEntryPath(PathList)
            PathReal = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetDriveRealEntryPath(PathVirual, Me.Drive, Me.DataType, "")

            Me.SpecialFoldersCollection.Add("", PathList)
            Me.SpecialFoldersCollection.Add("", PathReal)

            PathList = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetFolderPath(JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.MyPictures)
            PathVirual = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetVirtualEntryPath(PathList)
            PathReal = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetDriveRealEntryPath(PathVirual, Me.Drive, Me.DataType, "")

            Me.SpecialFoldersCollection.Add("", PathList)
            Me.SpecialFoldersCollection.Add("", PathReal)

            PathList = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetFolderPath(JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.MyVideos)
            PathVirual = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetVirtualEntryPath(PathList)
            PathReal = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetDriveRealEntryPath(PathVirual, Me.Drive, Me.DataType, "")

            Me.SpecialFoldersCollection.Add("", PathList)
            Me.SpecialFoldersCollection.Add("", PathReal)

            With SettingsFormCustomFolders.Default
                Dim myCustomFolders As New JaldaRel.FileSyncCommon.FTCustomFolders("", .MyDocsPath, .MyMusicPath, .MyPicsPath, .MyVideosPath, .MyOtherFoldersPath)
                PathList = myCustomFolders.MyDocuments
                PathVirual = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetVirtualEntryPath(PathList)
                PathReal = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetDriveRealEntryPath(PathVirual, Me.Drive, Me.DataType, "")

                Me.SpecialFoldersCollection.Add("", PathList)
                Me.SpecialFoldersCollection.Add("", PathReal)

                PathList = myCustomFolders.MyMusic
                PathVirual = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetVirtualEntryPath(PathList)
                PathReal = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetDriveRealEntryPath(PathVirual, Me.Drive, Me.DataType, "")

                Me.SpecialFoldersCollection.Add("", PathList)
                Me.SpecialFoldersCollection.Add("", PathReal)

                PathList = myCustomFolders.Other
                PathVirual = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetVirtualEntryPath(PathList)
                PathReal = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetDriveRealEntryPath(PathVirual, Me.Drive, Me.DataType, "")

                Me.SpecialFoldersCollection.Add("", PathList)
                Me.SpecialFoldersCollection.Add("", PathReal)

                PathList = myCustomFolders.MyPictures
                PathVirual = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetVirtualEntryPath(PathList)
                PathReal = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetDriveRealEntryPath(PathVirual, Me.Drive, Me.DataType, "")

                Me.SpecialFoldersCollection.Add("", PathList)
                Me.SpecialFoldersCollection.Add("", PathReal)

                PathList = myCustomFolders.MyVideos
                PathVirual = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetVirtualEntryPath(PathList)
                PathReal = JaldaRel.FileSyncCommon.FTFileSyncFolders.GetDriveRealEntryPath(PathVirual, Me.Drive, Me.DataType, "")

                Me.SpecialFoldersCollection.Add("", PathList)
                Me.SpecialFoldersCollection.Add("", PathReal)

            End With
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every descendant of Node to Value, depth first. IgnoredCheckEvent is raised before each
    ''' change and is read by TreeViewFolders_AfterCheck, while TreeViewFolders_BeforeCheck clears
    ''' it. Gray descendants refuse the change, yet their own subtrees are still visited. An error
    ''' on one node is ignored and the walk goes on.
    ''' </summary>
    Private Sub SetCheckBoxes(ByRef Node As TreeNode, ByVal Value As Boolean)
        For Each fld As TreeNode In Node.Nodes()

            Try
                If fld.Checked <> Value Then
                    Me.IgnoredCheckEvent = True
                    If fld.Checked <> Value Then
                        fld.Checked = Value
                    End If
                End If

                Me.SetCheckBoxes(fld, Value)
            Catch
            End Try
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Sets Node and every node below it to Value, expanding those set to True. A node whose key
    ''' equals the first top-level node's key keeps its state, but its children are still visited.
    ''' Mark is passed along unchanged, and an error is logged and rethrown as a new exception.
    ''' </summary>
    Private Sub GetNode(ByRef Node As TreeNode, ByRef Value As Boolean, ByVal Mark As Boolean)
        Try
            Dim tc As Integer
            If Me.TreeViewFolders.Nodes.Count <= 0 Then Exit Sub

            If Node.Name <> TreeViewFolders.Nodes(0).Name Then
                If Node.Checked <> Value Then
                    Node.Checked = Value
                End If
                If Value Then
                    Node.Expand()
                End If
            End If
            tc = 170
            For Each DirNode As TreeNode In Node.Nodes()
                tc = 180
                GetNode(DirNode, Value, Mark)
            Next

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormSyncOutlookList_GetNode()")
        End Try
    End Sub

    Private IgnoredCheckEvent As Boolean = False

    ''' <summary>
    ''' Passes a node's new check state down to all its descendants. If IgnoredCheckEvent is set,
    ''' the flag is cleared and this one event is skipped instead.
    ''' </summary>
    Private Sub TreeViewFolders_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewFolders.AfterCheck
        Try
            If Me.IgnoredCheckEvent Then
                Me.IgnoredCheckEvent = False
                Return
            End If

            Dim tc As Integer = 110

            If Me.TreeViewFolders.Nodes.Count > 0 Then
                With e
                    Me.SetCheckBoxes(.Node, .Node.Checked)
                End With
            End If

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes an ignored flag, the inverse of the check box, for every non-gray node inside one
    ''' drive-database transaction. Node 0 and its subtree are written here. For Other, and for
    ''' other categories with more than one top-level node, SaveCustomFolders also writes the
    ''' custom-folder nodes. Any failure rolls the transaction back and comes out as a new
    ''' exception, which makes ButtonOK_Click keep the dialog from answering OK.
    ''' </summary>
    Private Sub SaveIngoredFolders()
        Try
            Dim NodeTree As TreeView = Nothing
            ' The pruned view lacks unmarked folders, so their unchecked state would not be saved.
            ' The checked keys are collected, the full tree is restored from FullTree (CopyTreview
            ' unchecks it first), and those keys are checked again before writing.
            If Me.CheckBoxShowMarked.Checked Then
                Dim myItemsCollection As Collection
                Dim tc As Integer = 125

                myItemsCollection = New Collection
                Me.BuildCheckedFolderCollection(myItemsCollection)

                If Me.FullTree.Nodes.Count > 0 Then
                    Me.CopyTreview(Me.FullTree, Me.TreeViewFolders)
                End If

                If Not myItemsCollection Is Nothing Then
                    tc = 204
                    Me.CheckCheckedFolders(myItemsCollection)
                End If

                NodeTree = Me.TreeViewFolders
            Else
                NodeTree = Me.TreeViewFolders
            End If

            ' With no nodes nothing is written, and OK stays enabled.
            If NodeTree.Nodes.Count <= 0 Then Exit Sub
            Me.ButtonOK.Enabled = False

            Dim fileSyncFolders As New JaldaRel.FileSyncCommon.FTFileSyncFolders(Me.SettingCustomFolders)
            Using DeviceDbProvider As New JaldaRel.DriveDatabase.FTDriveDbProvider(Me.Drive)

                Try
                    DeviceDbProvider.Transaction = DeviceDbProvider.BeginTransaction()
                    Try
                        For Each Node As TreeNode In NodeTree.Nodes
                            If Node.ForeColor = Color.Gray Then Continue For

                            ' Only the first top-level node is written in this loop, with a fresh
                            ' sync ID; for categories other than Other it is the known folder's
                            ' root.
                            If Node.Index <= 0 Then
                                Dim newSyncID As Integer = DeviceDbProvider.AddSyncID(JaldaRel.Log.FTLog.ComputerID, ModuleMains.ActiveDrive.DrivePlug2SyncID)
                                Try
                                    Dim objFolder As DirectoryInfo = CType(Node.Tag, DirectoryInfo)
                                    With objFolder
                                        ' The record path is the tagged folder's full path,
                                        ' falling back to the tooltip; Node.Name, the virtual key,
                                        ' is stored with it.
                                        If Not String.IsNullOrEmpty(.FullName) Then
                                            DeviceDbProvider.AddIgnoredFolderFiles(.FullName, Not Node.Checked, newSyncID, Me.DataType, Node.Name)
                                        ElseIf Not String.IsNullOrEmpty(Node.ToolTipText) Then
                                            DeviceDbProvider.AddIgnoredFolderFiles(Node.ToolTipText, Not Node.Checked, newSyncID, Me.DataType, Node.Name)
                                        End If
                                    End With

                                    If Not Me.IsEnabled AndAlso Node.Checked Then
                                        Me.IsEnabled = True
                                    End If

                                    Application.DoEvents()

                                Catch ex As Exception
                                    JaldaRel.Log.FTLog.Error(ex.Message)
                                End Try


                                'save ingnored folders
                                Dim currentVirtRoot As String = ""
                                ' For Other, the node's virtual key is the root from which
                                ' SaveIgnoredFoldersDeep resolves real paths; other categories
                                ' pass an empty root.
                                If Me.DataType = JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Other Then currentVirtRoot = Node.Name

                                SaveIgnoredFoldersDeep(Node, DeviceDbProvider, newSyncID, fileSyncFolders, currentVirtRoot)

                            End If
                        Next

                        ' Custom folders are always saved for Other; for other categories they are
                        ' saved only when nodes exist beyond the known folder's root.
                        If (Me.DataType <> JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Other And Me.TreeViewFolders.Nodes.Count > 1) Or _
                            Me.DataType = JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Other Then
                            'Add custom folders folder
                            Me.SaveCustomFolders(DeviceDbProvider, fileSyncFolders)
                        End If


                        ' The commit comes only after every write succeeded; the inner Catch
                        ' rethrows to the outer one, which rolls back.
                        DeviceDbProvider.CommitTransaction()
                    Catch ex As Exception
                        Throw
                    Finally
                    End Try
                Catch
                    DeviceDbProvider.RollbackTransaction()
                    Throw
                End Try
            End Using

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormSyncFolderList_SaveIngoredFolders()")
        End Try
    End Sub

    ''' <summary>
    ''' Writes an ignored record for each non-gray descendant of Node, depth first, under SyncID. A
    ''' gray node is skipped together with its whole subtree. Errors on a single node are swallowed,
    ''' so one bad folder does not stop the rest.
    ''' </summary>
    Private Sub SaveIgnoredFoldersDeep(ByVal Node As TreeNode, ByRef DeviceDbProvider As JaldaRel.DriveDatabase.FTDriveDbProvider, ByVal SyncID As Integer, ByRef FileSyncFolders As JaldaRel.FileSyncCommon.FTFileSyncFolders, Optional RootFolder As String = "")

        For Each childNode As TreeNode In Node.Nodes
            Try
                If childNode.ForeColor = Color.Gray Then Continue For

                Dim objFolder As DirectoryInfo = CType(childNode.Tag, DirectoryInfo)
                If objFolder IsNot Nothing Then

                    With objFolder

                        If Not String.IsNullOrEmpty(.FullName) Then
                            DeviceDbProvider.AddIgnoredFolderFiles(.FullName, Not childNode.Checked, SyncID, Me.DataType, childNode.Name)

                        ElseIf Not String.IsNullOrEmpty(childNode.ToolTipText) Then
                            DeviceDbProvider.AddIgnoredFolderFiles(childNode.ToolTipText, Not childNode.Checked, SyncID, Me.DataType, childNode.Name)
                        End If

                        ' A checked folder is also recorded under the path GetRealEntryPath
                        ' derives from its virtual key and RootFolder, when that differs from the
                        ' tagged path. Example: a drive-only node tagged with the drive folder
                        ' also gets a not-ignored record for its derived real path.
                        If childNode.Checked Then
                            Dim currentPath As String = FileSyncFolders.GetRealEntryPath(childNode.Name, Me.DataType, RootFolder)

                            ' The comparison ignores case through ToLower, so "C:\Docs" and
                            ' "c:\docs" count as the same path and no second record is written.
                            If Not currentPath.ToLower = .FullName.ToLower Then
                                DeviceDbProvider.AddIgnoredFolderFiles(currentPath, Not childNode.Checked, SyncID, Me.DataType, childNode.Name)
                            End If

                        End If

                    End With


                    ' IsEnabled turns True at the first checked folder saved; while it is still
                    ' False, SelectedNode is cleared for each node processed.
                    If Not Me.IsEnabled Then
                        If childNode.Checked Then Me.IsEnabled = True
                        Me.TreeViewFolders.SelectedNode = Nothing
                    End If

                End If

                Me.SaveIgnoredFoldersDeep(childNode, DeviceDbProvider, SyncID, FileSyncFolders, RootFolder)
                Application.DoEvents()

            Catch
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Adds the keys of all unchecked descendants of Node to IgnoredFolders, depth first; Node
    ''' itself is not examined.
    ''' </summary>
    Private Sub GetFolders(ByVal Node As TreeNode, ByRef IgnoredFolders As Collection)
        For Each Fldr As TreeNode In Node.Nodes()
            If Not Fldr.Checked Then
                IgnoredFolders.Add(Fldr.Name)
            End If
            Me.GetFolders(Fldr, IgnoredFolders)
        Next
    End Sub

    ''' <summary>
    ''' Replaces the whole content of tblIgnoredFolders on the shared SQLite connection with the
    ''' given keys, one row each with a NULL id. The delete and the inserts run in one transaction
    ''' that is committed in the Finally block, so rows written before an error are kept. Errors on
    ''' single rows are logged and the rest continue. The connection is closed at the end even if it
    ''' was already open on entry.
    ''' </summary>
    Private Sub RemindIgnoredFolders(ByRef IgnoredFolders As Collection)
        Dim SQLite As New SQLite.SQLiteCommand
        Dim SQLParam1 As New SQLite.SQLiteParameter
        Dim Folder As String

        Dim SQLTrans As SQLite.SQLiteTransaction = Nothing

        Try
            Dim tc As Integer
            If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then FTDbHelper.SQLConnection.Open()
            tc = 100

            If Not FTDbHelper.SQLConnection Is Nothing Then
                tc = 110
                With FTDbHelper.SQLConnection
                    tc = 120
                    SQLTrans = .BeginTransaction()
                    tc = 130
                    SQLite = .CreateCommand
                End With
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If


            If Not SQLite Is Nothing Then
                With SQLite
                    .CommandText = "DELETE FROM tblIgnoredFolders"
                    .ExecuteNonQuery()
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            SQLite = FTDbHelper.SQLConnection.CreateCommand
            tc = 140
            If Not SQLite Is Nothing Then
                tc = 150
                With SQLite
                    tc = 160
                    ' One command with a single positional parameter is reused for every row; only
                    ' the parameter's value changes per folder.
                    .CommandText = "REPLACE INTO tblIgnoredFolders VALUES (NULL, ?) "
                    tc = 170
                    .Parameters.Add(SQLParam1)
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            For Each Folder In IgnoredFolders

                Try

                    tc = 250
                    If Not SQLParam1 Is Nothing Then
                        tc = 260
                        SQLParam1.Value = Folder
                    Else
                        Throw New Exception("SQLParam1 Is Nothing")
                    End If
                    tc = 350

                    If Not SQLite Is Nothing Then
                        tc = 360
                        SQLite.ExecuteNonQuery()

                    Else

                        Throw New Exception("SQLCommand Is Nothing")
                    End If

                Catch ex As Exception
                    JaldaRel.Log.FTLog.Error(ex.Message)
                End Try
            Next

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        Finally
            If Not SQLTrans Is Nothing Then
                Try
                    SQLTrans.Commit()
                    SQLTrans.Dispose()
                Catch
                End Try
            End If

            Try
                If FTDbHelper.SQLConnection.State = ConnectionState.Open Then
                    FTDbHelper.SQLConnection.Close()
                End If
            Catch
            End Try

            SQLTrans = Nothing
            SQLParam1 = Nothing
            SQLite = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Saves the dialog's state. Controls, cursor and layout are restored in the Finally block
    ''' whatever happens, and the wait screen is disposed there.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

        Dim WaitScreen As JaldaRel.CustomUI.FTWaitScreen = Nothing
        Try

            WaitScreen = New JaldaRel.CustomUI.FTWaitScreen
            WaitScreen.Show(Me)
            Me.ButtonAddFolders.Enabled = False
            Me.TreeViewFolders.Enabled = True
            Me.TreeViewFolders.IgnoreEvents = True
            Me.Cursor = Cursors.WaitCursor
            Me.SuspendLayout()

            ' A drive without a sync ID gets a new GUID before anything is written, so the device
            ' record and the folder records share one ID.
            If String.IsNullOrEmpty(ModuleMains.ActiveDrive.DrivePlug2SyncID) Then
                ModuleMains.ActiveDrive.DrivePlug2SyncID = Guid.NewGuid.ToString
            End If

            'We need to create or update database 

            'This need for old database from previouse vewrsion
            JaldaRel.Database.FTDbProvider.AddDeviceInfo(ModuleMains.ActiveDrive.DriveInfo.VolumeLabel, ModuleMains.ActiveDrive.DriveLetter, ModuleMains.ActiveDrive.DrivePlug2SyncID)

            'Next ingnored folders for drive                    
            Me.SaveIngoredFolders()

            WaitScreen.ForceClose = True

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            ' Nothing was saved, so the dialog must not answer OK.
            Me.DialogResult = Windows.Forms.DialogResult.None
        Finally
            Me.TreeViewFolders.IgnoreEvents = False
            Me.ButtonAddFolders.Enabled = True
            Me.TreeViewFolders.Enabled = True
            Me.ResumeLayout()
            Me.Cursor = Cursors.Default
            Me.Refresh()

            If Not WaitScreen Is Nothing AndAlso WaitScreen.Visible Then
                WaitScreen.Hide()
                WaitScreen.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Stores each custom folder: for Other every top-level node, otherwise every node after the
    ''' known folder's root, skipping gray nodes. For each one it registers the folder, creates the
    ''' drive folder when the node is checked, and records or resolves its PC folder. It then writes
    ''' the ignored flag and the subtree. All of them share one new sync ID, and errors on a single
    ''' folder are swallowed.
    ''' </summary>
    Private Sub SaveCustomFolders(ByRef DriveDbProvider As JaldaRel.DriveDatabase.FTDriveDbProvider, ByRef FileSyncFolders As JaldaRel.FileSyncCommon.FTFileSyncFolders)
        Try
            Dim messageIsShown As Boolean = False
            ' One sync ID is created for this pass and shared by every custom folder written
            ' below.
            Dim NewSyncID As Integer = DriveDbProvider.AddSyncID(JaldaRel.Log.FTLog.ComputerID, ModuleMains.ActiveDrive.DrivePlug2SyncID)
            'check first level
            For Each folder As TreeNode In Me.TreeViewFolders.Nodes
                If folder.ForeColor = Color.Gray Then Continue For
                If Me.DataType = JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Other OrElse folder.Index <> 0 Then
                    Try
                        'Save folder
                        If DriveDbProvider.AddCustomFolder(folder.Name, Convert.ToInt32(Me.DataType)) = False Then
                            If Not messageIsShown Then
                                MessageBox.Show(ModuleGetStrings.GetString(Me.Name, "OtherCategory"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                messageIsShown = True
                                Continue For
                            End If
                        End If

                        ' Only checked folders get their drive folder created.
                        If folder.Checked Then
                            'Create locale folder
                            JaldaRel.FileSyncCommon.FTFileSyncFolders.CheckDirectory(JaldaRel.FileSyncCommon.FTFileSyncFolders.GetDriveRealEntryPath(folder.Name, Me.Drive, Me.DataType, ""))
                        End If

                        ' An empty tooltip marks a folder with no known PC side (see
                        ' AddCustomFolders). Its PC path is taken from the stored metadata, or
                        ' else derived from the virtual key, and is then created and recorded,
                        ' whether or not the folder is checked.
                        If String.IsNullOrEmpty(folder.ToolTipText) Then
                            Dim realPath As String = ""
                            'PC Path
                            realPath = JaldaRel.Database.FTDbProvider.GetFileFoldersRealPath(folder.Name, ModuleMains.ActiveDrive.DrivePlug2SyncID)
                            If String.IsNullOrEmpty(realPath) Then
                                realPath = FileSyncFolders.GetRealEntryPath(folder.Name, Me.DataType, "")
                            End If

                            If Not String.IsNullOrEmpty(realPath) Then
                                'Create PC folder
                                JaldaRel.FileSyncCommon.FTFileSyncFolders.CheckDirectory(realPath)
                                'Save folder
                                JaldaRel.Database.FTDbProvider.AddFileFoldersMetadata(folder.Name, realPath, ModuleMains.ActiveDrive.DrivePlug2SyncID)
                            End If
                        Else
                            ' When a PC folder is known, its tagged path is recorded as the PC
                            ' location for this virtual key.
                            JaldaRel.Database.FTDbProvider.AddFileFoldersMetadata(folder.Name, CType(folder.Tag, DirectoryInfo).FullName, ModuleMains.ActiveDrive.DrivePlug2SyncID)
                        End If

                        Dim objFolder As DirectoryInfo = CType(folder.Tag, DirectoryInfo)
                        With objFolder
                            If Not String.IsNullOrEmpty(.FullName) Then
                                DriveDbProvider.AddIgnoredFolderFiles(.FullName, Not folder.Checked, NewSyncID, Me.DataType, folder.Name)
                            ElseIf Not String.IsNullOrEmpty(folder.ToolTipText) Then
                                DriveDbProvider.AddIgnoredFolderFiles(folder.ToolTipText, Not folder.Checked, NewSyncID, Me.DataType, folder.Name)
                            End If
                        End With

                        ' The folder's own key is the root used to resolve its subfolders' real
                        ' paths.
                        Me.SaveIgnoredFoldersDeep(folder, DriveDbProvider, NewSyncID, FileSyncFolders, folder.Name)

                        If Not Me.IsEnabled AndAlso folder.Checked Then
                            Me.IsEnabled = True
                        End If
                    Catch

                    End Try
                    Application.DoEvents()
                End If
            Next
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recursive variant for subfolders. It writes each non-gray subfolder's ignored flag and
    ''' creates the drive folder for top-level nodes. For checked subfolders it records their PC
    ''' path, creating that folder only on the first two levels. childChecked is always True, so
    ''' every non-gray subfolder is processed and recursed into. Errors are swallowed without
    ''' logging.
    ''' </summary>
    Private Sub SaveCustomFolder(ByRef RootNode As TreeNode, ByRef MessageBoxIsShown As Boolean, ByRef DriveDbProvider As JaldaRel.DriveDatabase.FTDriveDbProvider, ByRef FileSyncFolders As JaldaRel.FileSyncCommon.FTFileSyncFolders, ByVal RootPath As String, ByVal SyncID As Integer)
        Try
            For Each subfolder As TreeNode In RootNode.Nodes

                Try
                    If subfolder.ForeColor = Color.Gray Then Continue For
                    Dim objFolder As DirectoryInfo = CType(subfolder.Tag, DirectoryInfo)
                    With objFolder
                        If Not String.IsNullOrEmpty(.FullName) Then
                            DriveDbProvider.AddIgnoredFolderFiles(.FullName, Not subfolder.Checked, SyncID, Me.DataType, subfolder.Name)
                        ElseIf Not String.IsNullOrEmpty(subfolder.ToolTipText) Then
                            DriveDbProvider.AddIgnoredFolderFiles(subfolder.ToolTipText, Not subfolder.Checked, SyncID, Me.DataType, subfolder.Name)
                        End If
                    End With

                    Dim childChecked As Boolean = True
                    If childChecked Or subfolder.Checked Then
                        If subfolder.Level < 1 Then
                            'Create drive folder.Name
                            JaldaRel.FileSyncCommon.FTFileSyncFolders.CheckDirectory(JaldaRel.FileSyncCommon.FTFileSyncFolders.GetDriveRealEntryPath(subfolder.Name, Me.Drive, Me.DataType, RootPath))
                        End If

                        If subfolder.Checked Then
                            If String.IsNullOrEmpty(subfolder.ToolTipText) Then

                                Dim realPath As String = JaldaRel.Database.FTDbProvider.GetFileFoldersRealPath(subfolder.Name, ModuleMains.ActiveDrive.DrivePlug2SyncID)
                                'real folder not in database, so we use FileSyncFolders GetRealEntryPath
                                If String.IsNullOrEmpty(realPath) Then
                                    realPath = FileSyncFolders.GetRealEntryPath(subfolder.Name, Me.DataType, RootPath)
                                End If

                                If Not String.IsNullOrEmpty(realPath) Then
                                    If subfolder.Level < 2 Then
                                        JaldaRel.FileSyncCommon.FTFileSyncFolders.CheckDirectory(realPath)
                                    End If
                                    JaldaRel.Database.FTDbProvider.AddFileFoldersMetadata(subfolder.Name, realPath, ModuleMains.ActiveDrive.DrivePlug2SyncID)
                                End If


                            Else
                                JaldaRel.Database.FTDbProvider.AddFileFoldersMetadata(subfolder.Name, CType(subfolder.Tag, DirectoryInfo).FullName, ModuleMains.ActiveDrive.DrivePlug2SyncID)
                            End If
                        End If

                        If Not Me.IsEnabled AndAlso subfolder.Checked Then
                            Me.IsEnabled = True
                        End If

                        If childChecked Then
                            Me.SaveCustomFolder(subfolder, MessageBoxIsShown, DriveDbProvider, FileSyncFolders, RootPath, SyncID)
                        End If
                    End If
                Catch
                End Try

                Application.DoEvents()
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns True as soon as any descendant, at any depth, is checked; Node itself is not tested,
    ''' and an empty subtree gives False.
    ''' </summary>
    Private Function IsChildrenChecked(ByRef RootNode As TreeNode) As Boolean
        For Each childNode As TreeNode In RootNode.Nodes
            If childNode.Checked Then Return True
            If IsChildrenChecked(childNode) Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Switches between the full tree and the view pruned to checked folders, keeping unsaved check
    ''' changes in both directions.
    ''' </summary>
    Private Sub CheckBoxShowMarked_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxShowMarked.CheckedChanged
        Dim myItemsCollection As Collection

        Try
            ' The box is disabled during the switch so a second click cannot start another
            ' rebuild; Finally enables it again.
            Me.CheckBoxShowMarked.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Me.SuspendLayout()
            Me.TreeViewFolders.BeginUpdate()
            Me.TreeViewFolders.IgnoreEvents = True

            myItemsCollection = Nothing
            ' Show all: the keys checked in the pruned view are collected, the full tree is
            ' restored, and those keys are checked again.
            If Not Me.CheckBoxShowMarked.Checked Then
                Dim tc As Integer = 125
                ' show all

                'build collection from checked - this actually is reset unsaved actions 
                BuildCheckedFolderCollection(myItemsCollection)

                ' FullTree is empty when no copy has been taken yet; the tree is then refilled
                ' from disk and a copy kept.
                If Me.FullTree.Nodes.Count > 0 Then
                    Me.CopyTreview(Me.FullTree, Me.TreeViewFolders)
                    Me.TreeViewFolders.Nodes(0).Expand()
                Else
                    Me.FillFolderListEx(Me.DataType)
                    Me.CopyTreview(Me.TreeViewFolders, Me.FullTree)
                End If

                '-- check and expand items based on collection
                If Not myItemsCollection Is Nothing Then
                    tc = 204
                    Me.CheckCheckedFolders(myItemsCollection)
                End If
            Else
                ' show only items marked for sync
                Me.CopyTreview(Me.TreeViewFolders, Me.FullTree)
            End If


            ' When the box is on, the full tree has just been copied to FullTree and this call
            ' prunes the visible tree. The choice is then stored in ModuleMains, where Initialize
            ' reads it the next time.
            Me.CheckBoxMarked4SyncCheckedChanged()
            ModuleMains.ShowMarkedForSync = Me.CheckBoxShowMarked.Checked
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        Finally
            Me.TreeViewFolders.IgnoreEvents = False
            Me.TreeViewFolders.EndUpdate()
            Me.ResumeLayout()
            Me.Cursor = Cursors.Default
            Me.CheckBoxShowMarked.Enabled = True
            Me.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Replaces DestTree's nodes with deep clones of BaseTree's top-level nodes. When DestTree has
    ''' nodes and BaseTree holds more in total, as when FullTree is restored over a pruned view,
    ''' every BaseTree node is unchecked first. Only the states reapplied afterwards by
    ''' CheckCheckedFolders then remain. Example: a FullTree of 40 nodes over a view of 6 is
    ''' unchecked, then cloned.
    ''' </summary>
    Private Sub CopyTreview(ByRef BaseTree As TreeView, ByRef DestTree As TreeView)
        Dim countNodes As Integer = DestTree.GetNodeCount(True)

        If countNodes > 0 AndAlso BaseTree.GetNodeCount(True) > countNodes Then
            For Each itm As TreeNode In BaseTree.Nodes
                Me.UncheckNode(itm)
                Application.DoEvents()
            Next
        End If

        DestTree.Nodes.Clear()
        For Each itm As TreeNode In BaseTree.Nodes
            DestTree.Nodes.Add(itm.Clone())
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Clears the check on Node and on every descendant; an error ends the walk without logging.
    ''' </summary>
    Private Sub UncheckNode(ByRef Node As TreeNode)
        Try
            With Node
                If .Checked Then .Checked = False
            End With

            For Each currentNode As TreeNode In Node.Nodes
                With currentNode
                    If .Checked Then .Checked = False
                End With
                Me.UncheckNode(currentNode)
                Application.DoEvents()
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Prunes the visible tree when the box is checked, then scrolls to the first node. With no
    ''' nodes, the box is forced off instead.
    ''' </summary>
    Private Sub CheckBoxMarked4SyncCheckedChanged()
        Dim myCollection As Collection = Nothing
        ' check for marked for sync flag
        Dim countTC As Integer
        Try
            countTC = 50
            If Me.TreeViewFolders.Nodes.Count <= 0 Then
                countTC = 60
                Me.CheckBoxShowMarked.CheckState = CheckState.Unchecked
                Exit Sub
            End If


            countTC = 70
            Me.CheckBoxShowMarked.Enabled = False

            'Before save check marked folders we must check this folder
            countTC = 100
            If Me.CheckBoxShowMarked.CheckState = CheckState.Checked Then
                countTC = 110
                Me.HideUncheckedFolders()
            Else
                countTC = 215
            End If

            If Me.TreeViewFolders.Nodes.Count > 0 Then
                Me.TreeViewFolders.Nodes(0).EnsureVisible()
            End If

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        Finally
            Me.CheckBoxShowMarked.Enabled = True
            myCollection = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Gathers into a new Collection the keys (virtual paths) of every checked node, top-level and
    ''' nested, in tree order. The caller's variable receives the new instance because the parameter
    ''' is ByRef.
    ''' </summary>
    Private Sub BuildCheckedFolderCollection(ByRef myCollection As Collection)
        Dim tc As Integer
        Try
            tc = 100
            'always creat collection here
            myCollection = New Collection()

            tc = 110
            For Each objIgnoredFolder As TreeNode In Me.TreeViewFolders.Nodes
                With objIgnoredFolder
                    tc = 130
                    If objIgnoredFolder.Checked AndAlso Not myCollection.Contains(.Name) Then myCollection.Add(.Name)
                    tc = 140
                    Me.BuildCheckedFolderCollectionDeep(objIgnoredFolder, myCollection)
                End With
            Next
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Recursive part of BuildCheckedFolderCollection for all descendants of myTreeNode. It is
    ''' declared as a Function but assigns no result, so it returns False.
    ''' </summary>
    Private Function BuildCheckedFolderCollectionDeep(ByRef myTreeNode As TreeNode, ByRef myCollection As Collection) As Boolean
        Dim tc As Integer

        Try
            tc = 100
            For Each objTreeNode As TreeNode In myTreeNode.Nodes

                With objTreeNode
                    tc = 110

                    If .Checked AndAlso Not myCollection.Contains(.Name) Then
                        myCollection.Add(.Name)
                    End If

                    tc = 120
                    '-- call recurse
                    Me.BuildCheckedFolderCollectionDeep(objTreeNode, myCollection)
                End With
            Next
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' For each collected key, checks the first node found anywhere in the tree, leaving nodes that
    ''' are already checked alone; keys with no matching node are ignored.
    ''' </summary>
    Private Sub CheckCheckedFolders(ByRef myCollection As Collection)
        Dim searchString As String = ""
        Dim objNodes() As TreeNode
        Try
            Dim tc As Integer
            tc = 100
            'use collection to find node  - then check it and expand it
            For Each objItem As Object In myCollection
                searchString = CType(objItem, String)
                tc = 120
                objNodes = Me.TreeViewFolders.Nodes.Find(searchString, True)

                If objNodes IsNot Nothing Then
                    tc = 130
                    If objNodes.Length > 0 AndAlso Not objNodes(0).Checked Then
                        Me.IgnoredCheckEvent = True
                        objNodes(0).Checked = True
                    End If
                End If

            Next

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        Finally
            objNodes = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Removes every unchecked folder that has no checked descendant, while leaving the top-level
    ''' nodes in place. The tree is hidden during the pass and shown again in Finally; errors are
    ''' logged and rethrown as a new exception.
    ''' </summary>
    Private Sub HideUncheckedFolders()

        Try
            Me.TreeViewFolders.Visible = False
            Dim tc As Integer = 110
            For Each objTreeNode As TreeNode In Me.TreeViewFolders.Nodes
                tc = 120
                If Not objTreeNode Is Nothing Then
                    ' then recurse down
                    tc = 130
                    Me.CheckChilds(objTreeNode)
                Else
                    Throw New Exception("Node Is Nothing")
                End If
            Next

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormSyncOutlookList_HideUncheckedFolders()")
        Finally
            Me.TreeViewFolders.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when any child of ThisTreeNode is checked or still has a checked descendant,
    ''' and removes every child for which neither holds. Checked nodes are expanded and scrolled
    ''' into view.
    ''' </summary>
    Private Function CheckChilds(ByRef ThisTreeNode As TreeNode) As Boolean

        Dim RetValue As Boolean
        Dim i As Integer ' index knoten id
        Dim nc As Integer ' in recursion rascounted als erstes nc 
        Dim nr As Integer ' also, achtung anz knoten chlid durchges

        Try
            Dim tc As Integer
            Dim tmpNode As TreeNode

            tc = 100
            If ThisTreeNode IsNot Nothing Then
                tc = 110
                nc = ThisTreeNode.Nodes.Count
            Else
                Throw New Exception("ThisTreeNode Is Nothing")
            End If

            nr = 0

            'now go dowen through list und check wether items have to remain visible 
            tc = 120
            ' The For limit is evaluated only once, so the explicit i >= nc test is what stops the
            ' loop after removals have shrunk nc.
            For i = 0 To nc
                tc = 130
                If i >= nc Then Exit For
                tc = 140

                tmpNode = ThisTreeNode.Nodes(i)
                tc = 150
                If Not tmpNode Is Nothing Then
                    tc = 160
                    If tmpNode.Checked Then
                        'First recirvise check current parent node

                        tc = 170
                        RetValue = True

                        If Not tmpNode.IsExpanded Then
                            tmpNode.Expand()
                        End If
                        If Not tmpNode.IsVisible Then
                            tmpNode.EnsureVisible()
                        End If
                    End If

                    'if there are child checked - skip this node
                    tc = 180
                    ' Children of tmpNode are pruned first; tmpNode survives if it is checked or
                    ' still has a checked descendant.
                    If Not Me.CheckChilds(tmpNode) Then
                        tc = 190
                        With tmpNode
                            ' all child unchecked?
                            tc = 200
                            If Not .Checked Then
                                ' remove this node
                                tc = 210
                                .Remove()
                                ' und correct counter

                                ' bcs node removed
                                tc = 220
                                ' After a removal, the next child moves into slot i, so i steps
                                ' back to visit it. Example: with children A (unchecked, nothing
                                ' checked below) and B (checked), A is removed, nc drops to 1, i
                                ' goes to -1 and then to 0, and B is processed at index 0.
                                nc = nc - 1
                                tc = 230
                                If i >= 0 Then i = i - 1
                            Else
                                ' make sure this node is expanded und visible
                                If Not .IsExpanded Then
                                    .Expand()
                                End If
                                If Not .IsVisible Then
                                    .EnsureVisible()
                                End If
                                tc = 240
                                RetValue = True
                            End If
                        End With
                    Else

                        tc = 250
                        RetValue = True
                    End If
                Else
                    Throw New Exception("tmpNode Is Nothing")
                End If


            Next
        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormMain_CheckChilds()")
        Finally

        End Try

        Return RetValue

    End Function

    ''' <summary>
    ''' Resolves a folder number. The MyVideo value goes through FTEnviroment; any other value is
    ''' cast to Environment.SpecialFolder and resolved by the framework, which returns an empty
    ''' string for a folder that does not exist.
    ''' </summary>
    Private Function GetSpecialFolder(ByVal folder As Integer) As String

        Dim RetPath As String = String.Empty
        If folder = JaldaRel.Utils.AdditionalSpecialFolders.MyVideo Then
            RetPath = JaldaRel.Utils.FTEnviroment.GetFolderPath(JaldaRel.Utils.AdditionalSpecialFolders.MyVideo)
        Else
            RetPath = System.Environment.GetFolderPath(CType(folder, System.Environment.SpecialFolder))
        End If

        Return RetPath
    End Function


    ''' <summary>
    ''' Picks the 32x32 header icon for the category. An unmatched category gets the documents icon,
    ''' and a failure to load a resource returns Nothing.
    ''' </summary>
    Private Function GetSettingsIcon(ByVal Type As JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders) As Drawing.Image
        Try
            Select Case Type
                Case JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.MyDocuments
                    Return My.Resources.Resources.mydocuments_32x32
                Case JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Favorites
                    Return My.Resources.Resources.myfavorites_32x32
                Case JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.MyMusic
                    Return My.Resources.Resources.mymusic_32x32
                Case JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.Other
                    Return My.Resources.Resources.otherfolders_32x32
                Case JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.MyPictures
                    Return My.Resources.Resources.mypictures_32x32
                Case JaldaRel.FileSyncCommon.FTFileSyncFolders.FTSpecialFolders.MyVideos
                    Return My.Resources.Resources.myvideo_32x32
                Case Else
                    Return My.Resources.Resources.mydocuments_32x32
            End Select
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Records a device in tblDevices on the shared SQLite connection. It looks up the row by
    ''' SyncID, inserts name, letter, ID and the current time when no row exists, and otherwise
    ''' updates only LastSyncTime. The connection is closed at the end; errors are logged and
    ''' rethrown as a new exception.
    ''' </summary>
    Private Sub UpdatePSTSQLInfo(ByRef deviceID As String, ByRef deviceLetter As String, ByRef deviceName As String)
        Dim SQLite As New SQLite.SQLiteCommand
        Dim SQLReader As SQLite.SQLiteDataReader
        Dim currentTime As Date
        Dim deviceidentifier As Integer


        Dim tc As Integer
        Try
            If Not FTDbHelper.SQLConnection Is Nothing Then
                If FTDbHelper.SQLConnection.State <> ConnectionState.Open Then FTDbHelper.SQLConnection.Open()
                tc = 100
                SQLite = FTDbHelper.SQLConnection.CreateCommand
            Else
                Throw New Exception("SQLConnection Is Nothing")
            End If

            If Not SQLite Is Nothing Then
                currentTime = Now()
                With SQLite
                    .CommandText = "SELECT ID FROM tblDevices WHERE SyncID = @SyncID"
                    .Parameters.AddWithValue("@SyncID", deviceID)
                    tc = 120
                    SQLReader = .ExecuteReader
                    tc = 130
                    .Dispose()
                End With
            Else
                Throw New Exception("SQLCommand Is Nothing")
            End If

            If Not SQLReader Is Nothing Then

                With SQLReader
                    If Not .Read Then
                        SQLite = FTDbHelper.SQLConnection.CreateCommand
                        With SQLite
                            ' Name, letter and ID are bound as parameters; only the numeric file
                            ' time from ToFileTime is formatted into the SQL text.
                            .CommandText = String.Format("INSERT INTO tblDevices(ID, DeviceName, DeviceLetter, SyncID, LastSyncTime) VALUES(NULL, @DeviceName, @DeviceLetter, @SyncID, {0})", currentTime.ToFileTime)
                            .Parameters.AddWithValue("@DeviceName", deviceName)
                            .Parameters.AddWithValue("@DeviceLetter", deviceLetter)
                            .Parameters.AddWithValue("@SyncID", deviceID)
                            .ExecuteNonQuery()
                        End With
                    Else
                        deviceidentifier = .GetInt32(0)
                        SQLite = FTDbHelper.SQLConnection.CreateCommand
                        SQLite.CommandText = String.Format("UPDATE tblDevices SET LastSyncTime = {0} WHERE ID = {1}", currentTime.ToFileTime, deviceidentifier)
                        SQLite.ExecuteNonQuery()
                    End If

                    .Close()
                End With

            End If

            Application.DoEvents()

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
            Throw New Exception("Error have been already logged in FormMain_UpdatePSTSQLInfo()")
        Finally
            Try
                If FTDbHelper.SQLConnection.State = ConnectionState.Open Then
                    FTDbHelper.SQLConnection.Close()
                End If
            Catch
            End Try

            SQLite = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Refuses check changes on gray nodes, that is special folders and the empty placeholder, and
    ''' clears IgnoredCheckEvent on every check attempt.
    ''' </summary>
    Private Sub TreeViewFolders_BeforeCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeViewFolders.BeforeCheck
        Try
            If e.Node.ForeColor = Color.Gray Then
                e.Cancel = True
            End If
            Me.IgnoredCheckEvent = False
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Shows whether file filtering is on for this category. FilterStatus is a localized pair split
    ''' at ";", with the first part for on and the second for off. Example: "enabled;disabled" with
    ''' filtering on shows "enabled".
    ''' </summary>
    Private Sub ReevalFilters()
        Dim Fc As Boolean = SettingsFileFilters.Default.IsFilterEnabled(Me.DataType)
        Dim StateMap() As String
        Dim FilterOptions As String = ModuleGetStrings.GetString(Me.Name, "FilterStatus")

        StateMap = Split(FilterOptions, ";")
        If StateMap.Length <> 2 Then
            ' If the text does not split into exactly two parts, "on" and "off" are used. ReDim
            ' creates three slots, of which only the first two are filled and read.
            ReDim StateMap(2)
            StateMap(StateMap.GetLowerBound(0)) = "on"
            StateMap(StateMap.GetLowerBound(0) + 1) = "off"
        End If
        Me.LabelFilter.Text = If(Fc, StateMap(StateMap.GetLowerBound(0)), StateMap(StateMap.GetLowerBound(0) + 1))
    End Sub

    ''' <summary>
    ''' Opens the overview help page through the help object in ModuleMains; a failure is only
    ''' logged.
    ''' </summary>
    Private Sub ButtonHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonHelp.Click
        Try
            ModuleMains.oLib4Team.ShowContextHelp("overview.htm")

        Catch ex As Exception
            JaldaRel.Log.FTLog.Error(ex.Message)
        End Try
    End Sub
End Class
