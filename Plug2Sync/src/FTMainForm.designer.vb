Partial Class FTMainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ColumnHeader2 As System.Windows.Forms.ColumnHeader
        Dim ColumnHeader1 As System.Windows.Forms.ColumnHeader
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FTMainForm))
        Me.pnl_locations = New System.Windows.Forms.Panel()
        Me.pic_wait = New System.Windows.Forms.PictureBox()
        Me.AllFolders = New Plug2Sync.FTListView()
        Me.main_menu = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSafeRemove1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sep1ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CloseminimizeToTrayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowIconInTrayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SyncToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopSyncToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sep1ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuSafeRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.RightSyncNowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LeftSyncNowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_help = New System.Windows.Forms.ToolStripMenuItem()
        Me.Plug2SynchelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sep1ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReportAProblemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActivateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sep2ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.TrayMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenPlug2SyncToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sep1ToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.RemovePlug2SyncIconToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sep2ToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.StopSyncToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SyncNowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimerPathChecker = New System.Windows.Forms.Timer(Me.components)
        Me.TimerAutoSync = New System.Windows.Forms.Timer(Me.components)
        Me.PopupMenuTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TimerSaveSettings = New System.Windows.Forms.Timer(Me.components)
        Me.TimerDelayedLoad = New System.Windows.Forms.Timer(Me.components)
        Me.gradient_panel = New Plug2Sync.FTGradientPanel()
        Me.device_last_sync_caption = New System.Windows.Forms.Label()
        Me.device_status_caption = New System.Windows.Forms.Label()
        Me.device_name_caption = New System.Windows.Forms.Label()
        Me.split = New System.Windows.Forms.Label()
        Me.btn_netbook = New JaldaRel.CustomUI.FTSplitButton()
        Me.btn_sync = New System.Windows.Forms.Button()
        Me.LabelInstantMode = New System.Windows.Forms.Label()
        Me.hint = New Plug2Sync.FTBlinkingLabel()
        Me.sync_progress = New System.Windows.Forms.ProgressBar()
        Me.TimerSwitchImmediateMode = New System.Windows.Forms.Timer(Me.components)
        ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.pnl_locations.SuspendLayout()
        CType(Me.pic_wait, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.main_menu.SuspendLayout()
        Me.TrayMenuStrip.SuspendLayout()
        Me.gradient_panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ColumnHeader2
        '
        ColumnHeader2.Text = "Location"
        '
        'ColumnHeader1
        '
        ColumnHeader1.Width = 350
        '
        'pnl_locations
        '
        Me.pnl_locations.BackColor = System.Drawing.SystemColors.Window
        Me.pnl_locations.Controls.Add(Me.pic_wait)
        Me.pnl_locations.Controls.Add(Me.AllFolders)
        Me.pnl_locations.Location = New System.Drawing.Point(0, 146)
        Me.pnl_locations.Name = "pnl_locations"
        Me.pnl_locations.Size = New System.Drawing.Size(390, 299)
        Me.pnl_locations.TabIndex = 8
        '
        'pic_wait
        '
        Me.pic_wait.Image = CType(resources.GetObject("pic_wait.Image"), System.Drawing.Image)
        Me.pic_wait.Location = New System.Drawing.Point(169, 39)
        Me.pic_wait.Name = "pic_wait"
        Me.pic_wait.Size = New System.Drawing.Size(52, 50)
        Me.pic_wait.TabIndex = 18
        Me.pic_wait.TabStop = False
        Me.pic_wait.Visible = False
        '
        'AllFolders
        '
        Me.AllFolders.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.AllFolders.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.AllFolders.BackColor = System.Drawing.SystemColors.Window
        Me.AllFolders.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {ColumnHeader2, ColumnHeader1})
        Me.AllFolders.DisabledIndexes = CType(resources.GetObject("AllFolders.DisabledIndexes"), System.Collections.Generic.List(Of Integer))
        Me.AllFolders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AllFolders.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.AllFolders.FullRowSelect = True
        Me.AllFolders.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.AllFolders.HideSelection = False
        Me.AllFolders.HotTracking = True
        Me.AllFolders.HoverSelection = True
        Me.AllFolders.Location = New System.Drawing.Point(0, 0)
        Me.AllFolders.MultiSelect = False
        Me.AllFolders.Name = "AllFolders"
        Me.AllFolders.OwnerDraw = True
        Me.AllFolders.Scrollable = False
        Me.AllFolders.ShowGroups = False
        Me.AllFolders.Size = New System.Drawing.Size(390, 299)
        Me.AllFolders.TabIndex = 2
        Me.AllFolders.UseCompatibleStateImageBehavior = False
        Me.AllFolders.View = System.Windows.Forms.View.Details
        '
        'main_menu
        '
        Me.main_menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.ActionsToolStripMenuItem, Me.mnu_help})
        Me.main_menu.Location = New System.Drawing.Point(0, 0)
        Me.main_menu.Name = "main_menu"
        Me.main_menu.Size = New System.Drawing.Size(390, 24)
        Me.main_menu.TabIndex = 10
        Me.main_menu.Text = "main_menu"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSafeRemove1, Me.Sep1ToolStripMenuItem1, Me.CloseminimizeToTrayToolStripMenuItem, Me.ExitToolStripMenuItem1})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'MenuSafeRemove1
        '
        Me.MenuSafeRemove1.Name = "MenuSafeRemove1"
        Me.MenuSafeRemove1.Size = New System.Drawing.Size(200, 22)
        Me.MenuSafeRemove1.Text = "Safely Remove"
        Me.MenuSafeRemove1.Visible = False
        '
        'Sep1ToolStripMenuItem1
        '
        Me.Sep1ToolStripMenuItem1.Name = "Sep1ToolStripMenuItem1"
        Me.Sep1ToolStripMenuItem1.Size = New System.Drawing.Size(197, 6)
        Me.Sep1ToolStripMenuItem1.Visible = False
        '
        'CloseminimizeToTrayToolStripMenuItem
        '
        Me.CloseminimizeToTrayToolStripMenuItem.Name = "CloseminimizeToTrayToolStripMenuItem"
        Me.CloseminimizeToTrayToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.CloseminimizeToTrayToolStripMenuItem.Text = "&Close (minimize to tray)"
        '
        'ExitToolStripMenuItem1
        '
        Me.ExitToolStripMenuItem1.Name = "ExitToolStripMenuItem1"
        Me.ExitToolStripMenuItem1.Size = New System.Drawing.Size(200, 22)
        Me.ExitToolStripMenuItem1.Text = "&Exit Plug2Sync"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowIconInTrayToolStripMenuItem, Me.OptionsToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'ShowIconInTrayToolStripMenuItem
        '
        Me.ShowIconInTrayToolStripMenuItem.Name = "ShowIconInTrayToolStripMenuItem"
        Me.ShowIconInTrayToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.ShowIconInTrayToolStripMenuItem.Text = "Show icon in tray"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.OptionsToolStripMenuItem.Text = "&Options..."
        '
        'ActionsToolStripMenuItem
        '
        Me.ActionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SyncToolStripMenuItem, Me.StopSyncToolStripMenuItem1, Me.Sep1ToolStripMenuItem2, Me.MenuSafeRemove, Me.RightSyncNowToolStripMenuItem, Me.LeftSyncNowToolStripMenuItem})
        Me.ActionsToolStripMenuItem.Name = "ActionsToolStripMenuItem"
        Me.ActionsToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.ActionsToolStripMenuItem.Text = "Actions"
        '
        'SyncToolStripMenuItem
        '
        Me.SyncToolStripMenuItem.Name = "SyncToolStripMenuItem"
        Me.SyncToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.SyncToolStripMenuItem.Text = "&Sync now"
        '
        'StopSyncToolStripMenuItem1
        '
        Me.StopSyncToolStripMenuItem1.Name = "StopSyncToolStripMenuItem1"
        Me.StopSyncToolStripMenuItem1.Size = New System.Drawing.Size(155, 22)
        Me.StopSyncToolStripMenuItem1.Text = "S&top sync"
        '
        'Sep1ToolStripMenuItem2
        '
        Me.Sep1ToolStripMenuItem2.Name = "Sep1ToolStripMenuItem2"
        Me.Sep1ToolStripMenuItem2.Size = New System.Drawing.Size(152, 6)
        '
        'MenuSafeRemove
        '
        Me.MenuSafeRemove.Name = "MenuSafeRemove"
        Me.MenuSafeRemove.Size = New System.Drawing.Size(155, 22)
        Me.MenuSafeRemove.Text = "Safely Remove"
        '
        'RightSyncNowToolStripMenuItem
        '
        Me.RightSyncNowToolStripMenuItem.Name = "RightSyncNowToolStripMenuItem"
        Me.RightSyncNowToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.RightSyncNowToolStripMenuItem.Text = "&Right sync now"
        Me.RightSyncNowToolStripMenuItem.Visible = False
        '
        'LeftSyncNowToolStripMenuItem
        '
        Me.LeftSyncNowToolStripMenuItem.Name = "LeftSyncNowToolStripMenuItem"
        Me.LeftSyncNowToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.LeftSyncNowToolStripMenuItem.Text = "&Left sync now"
        Me.LeftSyncNowToolStripMenuItem.Visible = False
        '
        'mnu_help
        '
        Me.mnu_help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Plug2SynchelpToolStripMenuItem, Me.Sep1ToolStripMenuItem3, Me.ReportAProblemToolStripMenuItem, Me.ActivateToolStripMenuItem, Me.Sep2ToolStripMenuItem1, Me.AboutToolStripMenuItem})
        Me.mnu_help.Name = "mnu_help"
        Me.mnu_help.Size = New System.Drawing.Size(44, 20)
        Me.mnu_help.Text = "Help"
        '
        'Plug2SynchelpToolStripMenuItem
        '
        Me.Plug2SynchelpToolStripMenuItem.Name = "Plug2SynchelpToolStripMenuItem"
        Me.Plug2SynchelpToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.Plug2SynchelpToolStripMenuItem.Text = "Plug2Sync &Help"
        '
        'Sep1ToolStripMenuItem3
        '
        Me.Sep1ToolStripMenuItem3.Name = "Sep1ToolStripMenuItem3"
        Me.Sep1ToolStripMenuItem3.Size = New System.Drawing.Size(172, 6)
        '
        'ReportAProblemToolStripMenuItem
        '
        Me.ReportAProblemToolStripMenuItem.Name = "ReportAProblemToolStripMenuItem"
        Me.ReportAProblemToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.ReportAProblemToolStripMenuItem.Text = "&Report a problem..."
        '
        'ActivateToolStripMenuItem
        '
        Me.ActivateToolStripMenuItem.Name = "ActivateToolStripMenuItem"
        Me.ActivateToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.ActivateToolStripMenuItem.Text = "Acti&vate..."
        '
        'Sep2ToolStripMenuItem1
        '
        Me.Sep2ToolStripMenuItem1.Name = "Sep2ToolStripMenuItem1"
        Me.Sep2ToolStripMenuItem1.Size = New System.Drawing.Size(172, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.AboutToolStripMenuItem.Text = "&About Plug2Sync"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NotifyIcon1.BalloonTipText = "text"
        Me.NotifyIcon1.BalloonTipTitle = "test"
        Me.NotifyIcon1.ContextMenuStrip = Me.TrayMenuStrip
        Me.NotifyIcon1.Text = "Plug2Sync"
        Me.NotifyIcon1.Visible = True
        '
        'TrayMenuStrip
        '
        Me.TrayMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenPlug2SyncToolStripMenuItem, Me.Sep1ToolStripMenuItem, Me.RemovePlug2SyncIconToolStripMenuItem, Me.Sep2ToolStripMenuItem, Me.StopSyncToolStripMenuItem, Me.SyncNowToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.TrayMenuStrip.Name = "TrayMenuStrip"
        Me.TrayMenuStrip.Size = New System.Drawing.Size(202, 132)
        '
        'OpenPlug2SyncToolStripMenuItem
        '
        Me.OpenPlug2SyncToolStripMenuItem.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.OpenPlug2SyncToolStripMenuItem.Name = "OpenPlug2SyncToolStripMenuItem"
        Me.OpenPlug2SyncToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.OpenPlug2SyncToolStripMenuItem.Text = "&Open Plug2Sync"
        '
        'Sep1ToolStripMenuItem
        '
        Me.Sep1ToolStripMenuItem.Name = "Sep1ToolStripMenuItem"
        Me.Sep1ToolStripMenuItem.Size = New System.Drawing.Size(198, 6)
        '
        'RemovePlug2SyncIconToolStripMenuItem
        '
        Me.RemovePlug2SyncIconToolStripMenuItem.Name = "RemovePlug2SyncIconToolStripMenuItem"
        Me.RemovePlug2SyncIconToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.RemovePlug2SyncIconToolStripMenuItem.Text = "&Remove Plug2Sync icon"
        '
        'Sep2ToolStripMenuItem
        '
        Me.Sep2ToolStripMenuItem.Name = "Sep2ToolStripMenuItem"
        Me.Sep2ToolStripMenuItem.Size = New System.Drawing.Size(198, 6)
        '
        'StopSyncToolStripMenuItem
        '
        Me.StopSyncToolStripMenuItem.Enabled = False
        Me.StopSyncToolStripMenuItem.Name = "StopSyncToolStripMenuItem"
        Me.StopSyncToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.StopSyncToolStripMenuItem.Text = "S&top sync"
        '
        'SyncNowToolStripMenuItem
        '
        Me.SyncNowToolStripMenuItem.Enabled = False
        Me.SyncNowToolStripMenuItem.Name = "SyncNowToolStripMenuItem"
        Me.SyncNowToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.SyncNowToolStripMenuItem.Text = "&Sync now"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(198, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.ExitToolStripMenuItem.Text = "&Exit"
        '
        'TimerPathChecker
        '
        Me.TimerPathChecker.Interval = 15000
        '
        'TimerAutoSync
        '
        Me.TimerAutoSync.Interval = 1000000
        '
        'PopupMenuTimer
        '
        '
        'TimerSaveSettings
        '
        Me.TimerSaveSettings.Interval = 30000
        '
        'TimerDelayedLoad
        '
        '
        'gradient_panel
        '
        Me.gradient_panel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.gradient_panel.ColorA = CType(System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(151, Byte), Integer)), Object)
        Me.gradient_panel.ColorB = CType(System.Drawing.Color.White, Object)
        Me.gradient_panel.Controls.Add(Me.device_last_sync_caption)
        Me.gradient_panel.Controls.Add(Me.device_status_caption)
        Me.gradient_panel.Controls.Add(Me.device_name_caption)
        Me.gradient_panel.Controls.Add(Me.split)
        Me.gradient_panel.Controls.Add(Me.btn_netbook)
        Me.gradient_panel.Controls.Add(Me.btn_sync)
        Me.gradient_panel.Controls.Add(Me.LabelInstantMode)
        Me.gradient_panel.Controls.Add(Me.hint)
        Me.gradient_panel.Controls.Add(Me.sync_progress)
        Me.gradient_panel.Location = New System.Drawing.Point(0, 24)
        Me.gradient_panel.Name = "gradient_panel"
        Me.gradient_panel.Size = New System.Drawing.Size(390, 122)
        Me.gradient_panel.TabIndex = 0
        '
        'device_last_sync_caption
        '
        Me.device_last_sync_caption.BackColor = System.Drawing.Color.Transparent
        Me.device_last_sync_caption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.device_last_sync_caption.Location = New System.Drawing.Point(97, 60)
        Me.device_last_sync_caption.Name = "device_last_sync_caption"
        Me.device_last_sync_caption.Size = New System.Drawing.Size(202, 26)
        Me.device_last_sync_caption.TabIndex = 15
        Me.device_last_sync_caption.Text = "Last Sync: " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Today"
        '
        'device_status_caption
        '
        Me.device_status_caption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.device_status_caption.BackColor = System.Drawing.Color.Transparent
        Me.device_status_caption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.device_status_caption.Location = New System.Drawing.Point(97, 42)
        Me.device_status_caption.Name = "device_status_caption"
        Me.device_status_caption.Size = New System.Drawing.Size(202, 35)
        Me.device_status_caption.TabIndex = 14
        Me.device_status_caption.Text = "Connected"
        '
        'device_name_caption
        '
        Me.device_name_caption.BackColor = System.Drawing.Color.Transparent
        Me.device_name_caption.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.device_name_caption.Location = New System.Drawing.Point(96, 12)
        Me.device_name_caption.Name = "device_name_caption"
        Me.device_name_caption.Size = New System.Drawing.Size(192, 19)
        Me.device_name_caption.TabIndex = 13
        Me.device_name_caption.Text = "My Netbook"
        '
        'split
        '
        Me.split.BackColor = System.Drawing.Color.Transparent
        Me.split.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.split.Location = New System.Drawing.Point(96, 35)
        Me.split.Name = "split"
        Me.split.Size = New System.Drawing.Size(192, 1)
        Me.split.TabIndex = 12
        '
        'btn_netbook
        '
        Me.btn_netbook.AutoSize = True
        Me.btn_netbook.BackColor = System.Drawing.SystemColors.Control
        Me.btn_netbook.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_netbook.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btn_netbook.Location = New System.Drawing.Point(16, 17)
        Me.btn_netbook.Name = "btn_netbook"
        Me.btn_netbook.Size = New System.Drawing.Size(67, 67)
        Me.btn_netbook.TabIndex = 1
        Me.btn_netbook.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_netbook.UseVisualStyleBackColor = False
        '
        'btn_sync
        '
        Me.btn_sync.BackColor = System.Drawing.Color.Transparent
        Me.btn_sync.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btn_sync.Image = CType(resources.GetObject("btn_sync.Image"), System.Drawing.Image)
        Me.btn_sync.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btn_sync.Location = New System.Drawing.Point(305, 17)
        Me.btn_sync.Name = "btn_sync"
        Me.btn_sync.Size = New System.Drawing.Size(67, 67)
        Me.btn_sync.TabIndex = 2
        Me.btn_sync.Text = "Sync Now"
        Me.btn_sync.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_sync.UseVisualStyleBackColor = True
        '
        'LabelInstantMode
        '
        Me.LabelInstantMode.BackColor = System.Drawing.Color.Transparent
        Me.LabelInstantMode.Location = New System.Drawing.Point(19, 87)
        Me.LabelInstantMode.Name = "LabelInstantMode"
        Me.LabelInstantMode.Size = New System.Drawing.Size(351, 24)
        Me.LabelInstantMode.TabIndex = 18
        Me.LabelInstantMode.Text = "Label1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "a"
        Me.LabelInstantMode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelInstantMode.Visible = False
        '
        'hint
        '
        Me.hint.BackColor = System.Drawing.Color.Transparent
        Me.hint.Bold = True
        Me.hint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.hint.Location = New System.Drawing.Point(16, 87)
        Me.hint.Name = "hint"
        Me.hint.Size = New System.Drawing.Size(354, 24)
        Me.hint.TabIndex = 16
        Me.hint.Text = "Click on ""Sync Now"" to start synchronization." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "a"
        Me.hint.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'sync_progress
        '
        Me.sync_progress.Location = New System.Drawing.Point(96, 63)
        Me.sync_progress.Name = "sync_progress"
        Me.sync_progress.Size = New System.Drawing.Size(192, 14)
        Me.sync_progress.TabIndex = 17
        Me.sync_progress.Visible = False
        '
        'TimerSwitchImmediateMode
        '
        Me.TimerSwitchImmediateMode.Interval = 5000
        '
        'FTMainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(390, 444)
        Me.Controls.Add(Me.pnl_locations)
        Me.Controls.Add(Me.main_menu)
        Me.Controls.Add(Me.gradient_panel)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FTMainForm"
        Me.Text = "Plug2Sync"
        Me.pnl_locations.ResumeLayout(False)
        CType(Me.pic_wait, System.ComponentModel.ISupportInitialize).EndInit()
        Me.main_menu.ResumeLayout(False)
        Me.main_menu.PerformLayout()
        Me.TrayMenuStrip.ResumeLayout(False)
        Me.gradient_panel.ResumeLayout(False)
        Me.gradient_panel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btn_sync As System.Windows.Forms.Button

End Class
