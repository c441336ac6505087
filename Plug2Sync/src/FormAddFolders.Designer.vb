<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAddFolders
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("A:")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Config.Msi")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("docs")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Documents and Settings")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("DynaZip Max")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("InstallShield 2008 Projects")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("MSOCache")
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Program Files")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("RECYCLER")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("System Volume Information")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("TEMP")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("TestMac")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("WINDOWS")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("C:", New System.Windows.Forms.TreeNode() {TreeNode2, TreeNode3, TreeNode4, TreeNode5, TreeNode6, TreeNode7, TreeNode8, TreeNode9, TreeNode10, TreeNode11, TreeNode12, TreeNode13})
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("14a86e5868ddd091e05991d575")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("braveBex Helps")
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("a")
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ab")
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ATI")
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("bb43408e710c554d9d4d39f1")
        Dim TreeNode21 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("building_machine")
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Counter-Strike")
        Dim TreeNode23 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("CS")
        Dim TreeNode24 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("d")
        Dim TreeNode25 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Data")
        Dim TreeNode26 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("desktop")
        Dim TreeNode27 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("DynaZip")
        Dim TreeNode28 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ea52cce09a97af6f2e3d60")
        Dim TreeNode29 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("EmailEdition")
        Dim TreeNode30 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Folder1")
        Dim TreeNode31 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Folder2")
        Dim TreeNode32 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Folder3")
        Dim TreeNode33 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("FolderShareTemp")
        Dim TreeNode34 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("I386")
        Dim TreeNode35 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("i780_utils")
        Dim TreeNode36 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("iGo8")
        Dim TreeNode37 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("inetpub")
        Dim TreeNode38 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("inst")
        Dim TreeNode39 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Installs")
        Dim TreeNode40 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("InstallShield 2009 Projects")
        Dim TreeNode41 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("James Blunt")
        Dim TreeNode42 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("joomla")
        Dim TreeNode43 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Lib4TeamTest")
        Dim TreeNode44 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Lib4Team_source")
        Dim TreeNode45 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("malcishneg")
        Dim TreeNode46 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Peter")
        Dim TreeNode47 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Miller")
        Dim TreeNode48 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("MSDN")
        Dim TreeNode49 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("MSOCache")
        Dim TreeNode50 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("My InstallShield Express Projects")
        Dim TreeNode51 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("New Folder")
        Dim TreeNode52 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("no permissions")
        Dim TreeNode53 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("NOKIA N73")
        Dim TreeNode54 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Alex")
        Dim TreeNode55 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("anna_p")
        Dim TreeNode56 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("PDA")
        Dim TreeNode57 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Plug2Sync")
        Dim TreeNode58 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Program Files")
        Dim TreeNode59 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("PROJECTS")
        Dim TreeNode60 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ptnc")
        Dim TreeNode61 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("RECYCLER")
        Dim TreeNode62 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Seapine")
        Dim TreeNode63 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SendReceive")
        Dim TreeNode64 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Share")
        Dim TreeNode65 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Shared Folder")
        Dim TreeNode66 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ShareONE")
        Dim TreeNode67 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SHAREONE_DN")
        Dim TreeNode68 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SitePics")
        Dim TreeNode69 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SMRTNTKY")
        Dim TreeNode70 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("sqlite docs")
        Dim TreeNode71 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("sumetimui")
        Dim TreeNode72 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Sync2all")
        Dim TreeNode73 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Sync2DB")
        Dim TreeNode74 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Sync2DB_Subscription")
        Dim TreeNode75 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SyncFramework")
        Dim TreeNode76 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SyncFramework 2.0")
        Dim TreeNode77 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SyncPeer2Peer")
        Dim TreeNode78 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SyncPSTInstall")
        Dim TreeNode79 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("System Volume Information")
        Dim TreeNode80 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Taikiniai")
        Dim TreeNode81 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("temp")
        Dim TreeNode82 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("test")
        Dim TreeNode83 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("test1")
        Dim TreeNode84 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("test2")
        Dim TreeNode85 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("test3")
        Dim TreeNode86 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("test4")
        Dim TreeNode87 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("test6")
        Dim TreeNode88 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("test7")
        Dim TreeNode89 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("TestBE")
        Dim TreeNode90 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("TryInno")
        Dim TreeNode91 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("VB")
        Dim TreeNode92 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("vm")
        Dim TreeNode93 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("vms")
        Dim TreeNode94 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("VS2008")
        Dim TreeNode95 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("D:", New System.Windows.Forms.TreeNode() {TreeNode15, TreeNode16, TreeNode17, TreeNode18, TreeNode19, TreeNode20, TreeNode21, TreeNode22, TreeNode23, TreeNode24, TreeNode25, TreeNode26, TreeNode27, TreeNode28, TreeNode29, TreeNode30, TreeNode31, TreeNode32, TreeNode33, TreeNode34, TreeNode35, TreeNode36, TreeNode37, TreeNode38, TreeNode39, TreeNode40, TreeNode41, TreeNode42, TreeNode43, TreeNode44, TreeNode45, TreeNode46, TreeNode47, TreeNode48, TreeNode49, TreeNode50, TreeNode51, TreeNode52, TreeNode53, TreeNode54, TreeNode55, TreeNode56, TreeNode57, TreeNode58, TreeNode59, TreeNode60, TreeNode61, TreeNode62, TreeNode63, TreeNode64, TreeNode65, TreeNode66, TreeNode67, TreeNode68, TreeNode69, TreeNode70, TreeNode71, TreeNode72, TreeNode73, TreeNode74, TreeNode75, TreeNode76, TreeNode77, TreeNode78, TreeNode79, TreeNode80, TreeNode81, TreeNode82, TreeNode83, TreeNode84, TreeNode85, TreeNode86, TreeNode87, TreeNode88, TreeNode89, TreeNode90, TreeNode91, TreeNode92, TreeNode93, TreeNode94})
        Dim TreeNode96 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("F:")
        Dim TreeNode97 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("G:")
        Dim TreeNode98 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("My Computer", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode14, TreeNode95, TreeNode96, TreeNode97})
        Me.PanelTop = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.TreeViewFolders = New JaldaRel.CustomUI.FTFolderTreeView
        Me.PanelTop.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelTop
        '
        Me.PanelTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelTop.BackColor = System.Drawing.SystemColors.Window
        Me.PanelTop.Controls.Add(Me.Label1)
        Me.PanelTop.Controls.Add(Me.PictureBox1)
        Me.PanelTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(352, 58)
        Me.PanelTop.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(82, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(244, 19)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Select Folders to add to Sync"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.mydocuments_32x32
        Me.PictureBox1.Location = New System.Drawing.Point(19, 7)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Location = New System.Drawing.Point(-3, -3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(359, 66)
        Me.TabControl1.TabIndex = 17
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(264, 410)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(76, 24)
        Me.ButtonCancel.TabIndex = 19
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(182, 410)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(76, 24)
        Me.ButtonOK.TabIndex = 21
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'TreeViewFolders
        '
        Me.TreeViewFolders.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeViewFolders.CheckBoxes = True
        Me.TreeViewFolders.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeViewFolders.ImageIndex = 0
        Me.TreeViewFolders.Location = New System.Drawing.Point(12, 71)
        Me.TreeViewFolders.Name = "TreeViewFolders"
        TreeNode1.ImageKey = "A:\"
        TreeNode1.Name = "A:\"
        TreeNode1.SelectedImageKey = "A:\"
        TreeNode1.Tag = "A:\"
        TreeNode1.Text = "A:"
        TreeNode2.ImageIndex = 0
        TreeNode2.Name = ""
        TreeNode2.Tag = "C:\Config.Msi"
        TreeNode2.Text = "Config.Msi"
        TreeNode3.ImageIndex = 0
        TreeNode3.Name = ""
        TreeNode3.Tag = "C:\docs"
        TreeNode3.Text = "docs"
        TreeNode4.ImageIndex = 0
        TreeNode4.Name = ""
        TreeNode4.Tag = "C:\Documents and Settings"
        TreeNode4.Text = "Documents and Settings"
        TreeNode5.ImageIndex = 0
        TreeNode5.Name = ""
        TreeNode5.Tag = "C:\DynaZip Max"
        TreeNode5.Text = "DynaZip Max"
        TreeNode6.ImageIndex = 0
        TreeNode6.Name = ""
        TreeNode6.Tag = "C:\InstallShield 2008 Projects"
        TreeNode6.Text = "InstallShield 2008 Projects"
        TreeNode7.ImageIndex = 0
        TreeNode7.Name = ""
        TreeNode7.Tag = "C:\MSOCache"
        TreeNode7.Text = "MSOCache"
        TreeNode8.ImageIndex = 0
        TreeNode8.Name = ""
        TreeNode8.Tag = "C:\Program Files"
        TreeNode8.Text = "Program Files"
        TreeNode9.ImageIndex = 0
        TreeNode9.Name = ""
        TreeNode9.Tag = "C:\RECYCLER"
        TreeNode9.Text = "RECYCLER"
        TreeNode10.ImageIndex = 0
        TreeNode10.Name = ""
        TreeNode10.Tag = "C:\System Volume Information"
        TreeNode10.Text = "System Volume Information"
        TreeNode11.ImageIndex = 0
        TreeNode11.Name = ""
        TreeNode11.Tag = "C:\TEMP"
        TreeNode11.Text = "TEMP"
        TreeNode12.ImageIndex = 0
        TreeNode12.Name = ""
        TreeNode12.Tag = "C:\TestMac"
        TreeNode12.Text = "TestMac"
        TreeNode13.ImageIndex = 0
        TreeNode13.Name = ""
        TreeNode13.Tag = "C:\WINDOWS"
        TreeNode13.Text = "WINDOWS"
        TreeNode14.ImageKey = "C:\"
        TreeNode14.Name = "C:\"
        TreeNode14.SelectedImageKey = "C:\"
        TreeNode14.Tag = "C:\"
        TreeNode14.Text = "C:"
        TreeNode15.ImageIndex = 0
        TreeNode15.Name = ""
        TreeNode15.Tag = "D:\14a86e5868ddd091e05991d575"
        TreeNode15.Text = "14a86e5868ddd091e05991d575"
        TreeNode16.ImageIndex = 0
        TreeNode16.Name = ""
        TreeNode16.Tag = "D:\braveBex Helps"
        TreeNode16.Text = "braveBex Helps"
        TreeNode17.ImageIndex = 0
        TreeNode17.Name = ""
        TreeNode17.Tag = "D:\a"
        TreeNode17.Text = "a"
        TreeNode18.ImageIndex = 0
        TreeNode18.Name = ""
        TreeNode18.Tag = "D:\ab"
        TreeNode18.Text = "ab"
        TreeNode19.ImageIndex = 0
        TreeNode19.Name = ""
        TreeNode19.Tag = "D:\ATI"
        TreeNode19.Text = "ATI"
        TreeNode20.ImageIndex = 0
        TreeNode20.Name = ""
        TreeNode20.Tag = "D:\bb43408e710c554d9d4d39f1"
        TreeNode20.Text = "bb43408e710c554d9d4d39f1"
        TreeNode21.ImageIndex = 0
        TreeNode21.Name = ""
        TreeNode21.Tag = "D:\building_machine"
        TreeNode21.Text = "building_machine"
        TreeNode22.ImageIndex = 0
        TreeNode22.Name = ""
        TreeNode22.Tag = "D:\Counter-Strike"
        TreeNode22.Text = "Counter-Strike"
        TreeNode23.ImageIndex = 0
        TreeNode23.Name = ""
        TreeNode23.Tag = "D:\CS"
        TreeNode23.Text = "CS"
        TreeNode24.ImageIndex = 0
        TreeNode24.Name = ""
        TreeNode24.Tag = "D:\d"
        TreeNode24.Text = "d"
        TreeNode25.ImageIndex = 0
        TreeNode25.Name = ""
        TreeNode25.Tag = "D:\Data"
        TreeNode25.Text = "Data"
        TreeNode26.ImageIndex = 0
        TreeNode26.Name = ""
        TreeNode26.Tag = "D:\desktop"
        TreeNode26.Text = "desktop"
        TreeNode27.ImageIndex = 0
        TreeNode27.Name = ""
        TreeNode27.Tag = "D:\DynaZip"
        TreeNode27.Text = "DynaZip"
        TreeNode28.ImageIndex = 0
        TreeNode28.Name = ""
        TreeNode28.Tag = "D:\ea52cce09a97af6f2e3d60"
        TreeNode28.Text = "ea52cce09a97af6f2e3d60"
        TreeNode29.ImageIndex = 0
        TreeNode29.Name = ""
        TreeNode29.Tag = "D:\EmailEdition"
        TreeNode29.Text = "EmailEdition"
        TreeNode30.ImageIndex = 0
        TreeNode30.Name = ""
        TreeNode30.Tag = "D:\Folder1"
        TreeNode30.Text = "Folder1"
        TreeNode31.ImageIndex = 0
        TreeNode31.Name = ""
        TreeNode31.Tag = "D:\Folder2"
        TreeNode31.Text = "Folder2"
        TreeNode32.ImageIndex = 0
        TreeNode32.Name = ""
        TreeNode32.Tag = "D:\Folder3"
        TreeNode32.Text = "Folder3"
        TreeNode33.ImageIndex = 0
        TreeNode33.Name = ""
        TreeNode33.Tag = "D:\FolderShareTemp"
        TreeNode33.Text = "FolderShareTemp"
        TreeNode34.ImageIndex = 0
        TreeNode34.Name = ""
        TreeNode34.Tag = "D:\I386"
        TreeNode34.Text = "I386"
        TreeNode35.ImageIndex = 0
        TreeNode35.Name = ""
        TreeNode35.Tag = "D:\i780_utils"
        TreeNode35.Text = "i780_utils"
        TreeNode36.ImageIndex = 0
        TreeNode36.Name = ""
        TreeNode36.Tag = "D:\iGo8"
        TreeNode36.Text = "iGo8"
        TreeNode37.ImageIndex = 0
        TreeNode37.Name = ""
        TreeNode37.Tag = "D:\inetpub"
        TreeNode37.Text = "inetpub"
        TreeNode38.ImageIndex = 0
        TreeNode38.Name = ""
        TreeNode38.Tag = "D:\inst"
        TreeNode38.Text = "inst"
        TreeNode39.ImageIndex = 0
        TreeNode39.Name = ""
        TreeNode39.Tag = "D:\Installs"
        TreeNode39.Text = "Installs"
        TreeNode40.ImageIndex = 0
        TreeNode40.Name = ""
        TreeNode40.Tag = "D:\InstallShield 2009 Projects"
        TreeNode40.Text = "InstallShield 2009 Projects"
        TreeNode41.ImageIndex = 0
        TreeNode41.Name = ""
        TreeNode41.Tag = "D:\James Blunt"
        TreeNode41.Text = "James Blunt"
        TreeNode42.ImageIndex = 0
        TreeNode42.Name = ""
        TreeNode42.Tag = "D:\joomla"
        TreeNode42.Text = "joomla"
        TreeNode43.ImageIndex = 0
        TreeNode43.Name = ""
        TreeNode43.Tag = "D:\Lib4TeamTest"
        TreeNode43.Text = "Lib4TeamTest"
        TreeNode44.ImageIndex = 0
        TreeNode44.Name = ""
        TreeNode44.Tag = "D:\Lib4Team_source"
        TreeNode44.Text = "Lib4Team_source"
        TreeNode45.ImageIndex = 0
        TreeNode45.Name = ""
        TreeNode45.Tag = "D:\malcishneg"
        TreeNode45.Text = "malcishneg"
        TreeNode46.ImageIndex = 0
        TreeNode46.Name = ""
        TreeNode46.Tag = "D:\Peter"
        TreeNode46.Text = "Peter"
        TreeNode47.ImageIndex = 0
        TreeNode47.Name = ""
        TreeNode47.Tag = "D:\Miller"
        TreeNode47.Text = "Miller"
        TreeNode48.ImageIndex = 0
        TreeNode48.Name = ""
        TreeNode48.Tag = "D:\MSDN"
        TreeNode48.Text = "MSDN"
        TreeNode49.ImageIndex = 0
        TreeNode49.Name = ""
        TreeNode49.Tag = "D:\MSOCache"
        TreeNode49.Text = "MSOCache"
        TreeNode50.ImageIndex = 0
        TreeNode50.Name = ""
        TreeNode50.Tag = "D:\My InstallShield Express Projects"
        TreeNode50.Text = "My InstallShield Express Projects"
        TreeNode51.ImageIndex = 0
        TreeNode51.Name = ""
        TreeNode51.Tag = "D:\New Folder"
        TreeNode51.Text = "New Folder"
        TreeNode52.ImageIndex = 0
        TreeNode52.Name = ""
        TreeNode52.Tag = "D:\no permissions"
        TreeNode52.Text = "no permissions"
        TreeNode53.ImageIndex = 0
        TreeNode53.Name = ""
        TreeNode53.Tag = "D:\NOKIA N73"
        TreeNode53.Text = "NOKIA N73"
        TreeNode54.ImageIndex = 0
        TreeNode54.Name = ""
        TreeNode54.Tag = "D:\Alex"
        TreeNode54.Text = "Alex"
        TreeNode55.ImageIndex = 0
        TreeNode55.Name = ""
        TreeNode55.Tag = "D:\anna_p"
        TreeNode55.Text = "anna_p"
        TreeNode56.ImageIndex = 0
        TreeNode56.Name = ""
        TreeNode56.Tag = "D:\PDA"
        TreeNode56.Text = "PDA"
        TreeNode57.ImageIndex = 0
        TreeNode57.Name = ""
        TreeNode57.Tag = "D:\Plug2Sync"
        TreeNode57.Text = "Plug2Sync"
        TreeNode58.ImageIndex = 0
        TreeNode58.Name = ""
        TreeNode58.Tag = "D:\Program Files"
        TreeNode58.Text = "Program Files"
        TreeNode59.ImageIndex = 0
        TreeNode59.Name = ""
        TreeNode59.Tag = "D:\PROJECTS"
        TreeNode59.Text = "PROJECTS"
        TreeNode60.ImageIndex = 0
        TreeNode60.Name = ""
        TreeNode60.Tag = "D:\ptnc"
        TreeNode60.Text = "ptnc"
        TreeNode61.ImageIndex = 0
        TreeNode61.Name = ""
        TreeNode61.Tag = "D:\RECYCLER"
        TreeNode61.Text = "RECYCLER"
        TreeNode62.ImageIndex = 0
        TreeNode62.Name = ""
        TreeNode62.Tag = "D:\Seapine"
        TreeNode62.Text = "Seapine"
        TreeNode63.ImageIndex = 0
        TreeNode63.Name = ""
        TreeNode63.Tag = "D:\SendReceive"
        TreeNode63.Text = "SendReceive"
        TreeNode64.ImageIndex = 0
        TreeNode64.Name = ""
        TreeNode64.Tag = "D:\Share"
        TreeNode64.Text = "Share"
        TreeNode65.ImageIndex = 0
        TreeNode65.Name = ""
        TreeNode65.Tag = "D:\Shared Folder"
        TreeNode65.Text = "Shared Folder"
        TreeNode66.ImageIndex = 0
        TreeNode66.Name = ""
        TreeNode66.Tag = "D:\ShareONE"
        TreeNode66.Text = "ShareONE"
        TreeNode67.ImageIndex = 0
        TreeNode67.Name = ""
        TreeNode67.Tag = "D:\SHAREONE_DN"
        TreeNode67.Text = "SHAREONE_DN"
        TreeNode68.ImageIndex = 0
        TreeNode68.Name = ""
        TreeNode68.Tag = "D:\SitePics"
        TreeNode68.Text = "SitePics"
        TreeNode69.ImageIndex = 0
        TreeNode69.Name = ""
        TreeNode69.Tag = "D:\SMRTNTKY"
        TreeNode69.Text = "SMRTNTKY"
        TreeNode70.ImageIndex = 0
        TreeNode70.Name = ""
        TreeNode70.Tag = "D:\sqlite docs"
        TreeNode70.Text = "sqlite docs"
        TreeNode71.ImageIndex = 0
        TreeNode71.Name = ""
        TreeNode71.Tag = "D:\sumetimui"
        TreeNode71.Text = "sumetimui"
        TreeNode72.ImageIndex = 0
        TreeNode72.Name = ""
        TreeNode72.Tag = "D:\Sync2all"
        TreeNode72.Text = "Sync2all"
        TreeNode73.ImageIndex = 0
        TreeNode73.Name = ""
        TreeNode73.Tag = "D:\Sync2DB"
        TreeNode73.Text = "Sync2DB"
        TreeNode74.ImageIndex = 0
        TreeNode74.Name = ""
        TreeNode74.Tag = "D:\Sync2DB_Subscription"
        TreeNode74.Text = "Sync2DB_Subscription"
        TreeNode75.ImageIndex = 0
        TreeNode75.Name = ""
        TreeNode75.Tag = "D:\SyncFramework"
        TreeNode75.Text = "SyncFramework"
        TreeNode76.ImageIndex = 0
        TreeNode76.Name = ""
        TreeNode76.Tag = "D:\SyncFramework 2.0"
        TreeNode76.Text = "SyncFramework 2.0"
        TreeNode77.ImageIndex = 0
        TreeNode77.Name = ""
        TreeNode77.Tag = "D:\SyncPeer2Peer"
        TreeNode77.Text = "SyncPeer2Peer"
        TreeNode78.ImageIndex = 0
        TreeNode78.Name = ""
        TreeNode78.Tag = "D:\SyncPSTInstall"
        TreeNode78.Text = "SyncPSTInstall"
        TreeNode79.ImageIndex = 0
        TreeNode79.Name = ""
        TreeNode79.Tag = "D:\System Volume Information"
        TreeNode79.Text = "System Volume Information"
        TreeNode80.ImageIndex = 0
        TreeNode80.Name = ""
        TreeNode80.Tag = "D:\Taikiniai"
        TreeNode80.Text = "Taikiniai"
        TreeNode81.ImageIndex = 0
        TreeNode81.Name = ""
        TreeNode81.Tag = "D:\temp"
        TreeNode81.Text = "temp"
        TreeNode82.ImageIndex = 0
        TreeNode82.Name = ""
        TreeNode82.Tag = "D:\test"
        TreeNode82.Text = "test"
        TreeNode83.ImageIndex = 0
        TreeNode83.Name = ""
        TreeNode83.Tag = "D:\test1"
        TreeNode83.Text = "test1"
        TreeNode84.ImageIndex = 0
        TreeNode84.Name = ""
        TreeNode84.Tag = "D:\test2"
        TreeNode84.Text = "test2"
        TreeNode85.ImageIndex = 0
        TreeNode85.Name = ""
        TreeNode85.Tag = "D:\test3"
        TreeNode85.Text = "test3"
        TreeNode86.ImageIndex = 0
        TreeNode86.Name = ""
        TreeNode86.Tag = "D:\test4"
        TreeNode86.Text = "test4"
        TreeNode87.ImageIndex = 0
        TreeNode87.Name = ""
        TreeNode87.Tag = "D:\test6"
        TreeNode87.Text = "test6"
        TreeNode88.ImageIndex = 0
        TreeNode88.Name = ""
        TreeNode88.Tag = "D:\test7"
        TreeNode88.Text = "test7"
        TreeNode89.ImageIndex = 0
        TreeNode89.Name = ""
        TreeNode89.Tag = "D:\TestBE"
        TreeNode89.Text = "TestBE"
        TreeNode90.ImageIndex = 0
        TreeNode90.Name = ""
        TreeNode90.Tag = "D:\TryInno"
        TreeNode90.Text = "TryInno"
        TreeNode91.ImageIndex = 0
        TreeNode91.Name = ""
        TreeNode91.Tag = "D:\VB"
        TreeNode91.Text = "VB"
        TreeNode92.ImageIndex = 0
        TreeNode92.Name = ""
        TreeNode92.Tag = "D:\vm"
        TreeNode92.Text = "vm"
        TreeNode93.ImageIndex = 0
        TreeNode93.Name = ""
        TreeNode93.Tag = "D:\vms"
        TreeNode93.Text = "vms"
        TreeNode94.ImageIndex = 0
        TreeNode94.Name = ""
        TreeNode94.Tag = "D:\VS2008"
        TreeNode94.Text = "VS2008"
        TreeNode95.ImageKey = "D:\"
        TreeNode95.Name = "D:\"
        TreeNode95.SelectedImageKey = "D:\"
        TreeNode95.Tag = "D:\"
        TreeNode95.Text = "D:"
        TreeNode96.ImageKey = "F:\"
        TreeNode96.Name = "F:\"
        TreeNode96.SelectedImageKey = "F:\"
        TreeNode96.Tag = "F:\"
        TreeNode96.Text = "F:"
        TreeNode97.ImageKey = "G:\"
        TreeNode97.Name = "G:\"
        TreeNode97.SelectedImageKey = "G:\"
        TreeNode97.Tag = "G:\"
        TreeNode97.Text = "G:"
        TreeNode98.ImageKey = "My Computer"
        TreeNode98.Name = "My Computer"
        TreeNode98.SelectedImageKey = "My Computer"
        TreeNode98.Text = "My Computer"
        Me.TreeViewFolders.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode98})
        Me.TreeViewFolders.SelectedImageIndex = 0
        Me.TreeViewFolders.Size = New System.Drawing.Size(328, 333)
        Me.TreeViewFolders.TabIndex = 22
        '
        'FormAddFolders
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(352, 446)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TreeViewFolders)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(360, 480)
        Me.Name = "FormAddFolders"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Plug2Sync – Add Folders to Sync"
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTop.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents TreeViewFolders As JaldaRel.CustomUI.FTFolderTreeView

End Class
