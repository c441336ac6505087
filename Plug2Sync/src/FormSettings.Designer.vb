<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSettings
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.RadioButtonInstantly = New System.Windows.Forms.RadioButton()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LabelTab1Top = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.RadioButtonAutomatically = New System.Windows.Forms.RadioButton()
        Me.RadioButtonManually = New System.Windows.Forms.RadioButton()
        Me.GroupBoxStartAutomatically = New System.Windows.Forms.GroupBox()
        Me.LabelAtTime = New System.Windows.Forms.Label()
        Me.DateTimeAtTimeMonth = New System.Windows.Forms.DateTimePicker()
        Me.CheckBoxWed = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSat = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTue = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFri = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMon = New System.Windows.Forms.CheckBox()
        Me.CheckBoxThu = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSun = New System.Windows.Forms.CheckBox()
        Me.LabelDay1 = New System.Windows.Forms.Label()
        Me.LabelMonth = New System.Windows.Forms.Label()
        Me.LabelWeek = New System.Windows.Forms.Label()
        Me.LabelDay = New System.Windows.Forms.Label()
        Me.LabelEvery = New System.Windows.Forms.Label()
        Me.CheckBoxTime3 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTime2 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTime1 = New System.Windows.Forms.CheckBox()
        Me.DateTimePickerTime3 = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePickerTime2 = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePickerTime1 = New System.Windows.Forms.DateTimePicker()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.ComboBoxTab1Every = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LabelTab1Every = New System.Windows.Forms.Label()
        Me.RadioButtonMonthly = New System.Windows.Forms.RadioButton()
        Me.RadioButtonWeekly = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDaily = New System.Windows.Forms.RadioButton()
        Me.RadioButtonHourly = New System.Windows.Forms.RadioButton()
        Me.LabelTab1General = New JaldaRel.CustomUI.FTGroupLine()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.ButtonDeletionOptions = New System.Windows.Forms.Button()
        Me.CheckBoxNewSubfolder = New System.Windows.Forms.CheckBox()
        Me.LabelDeletionRulesDesc = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonOutlookDataFolders = New System.Windows.Forms.Button()
        Me.ButtonReadUnread = New System.Windows.Forms.Button()
        Me.LabelOutlookFilters = New System.Windows.Forms.Label()
        Me.ButtonMyFavorites = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ButtonMyMusic = New System.Windows.Forms.Button()
        Me.ButtonMyPictures = New System.Windows.Forms.Button()
        Me.ButtonOtherFolders = New System.Windows.Forms.Button()
        Me.ButtonMyVideos = New System.Windows.Forms.Button()
        Me.ButtonMyDocuments = New System.Windows.Forms.Button()
        Me.LabelTab2Top = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LabelTab2SyncFilters = New JaldaRel.CustomUI.FTGroupLine()
        Me.LabelTab2OutlookData = New JaldaRel.CustomUI.FTGroupLine()
        Me.Label2DeletionRules = New JaldaRel.CustomUI.FTGroupLine()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.ButtonCustomFolders = New System.Windows.Forms.Button()
        Me.ButtonExludedDrives = New System.Windows.Forms.Button()
        Me.ComboBoxDrives = New System.Windows.Forms.ComboBox()
        Me.RadioButtonDoNotTryKeeping = New System.Windows.Forms.RadioButton()
        Me.RadioButtonKeepOriginal = New System.Windows.Forms.RadioButton()
        Me.RadioButtonTryKeeping = New System.Windows.Forms.RadioButton()
        Me.LabelMappingDescr = New System.Windows.Forms.Label()
        Me.CheckBoxIcon = New System.Windows.Forms.CheckBox()
        Me.CheckBoxStartUp = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.LabelTab3Mapping = New JaldaRel.CustomUI.FTGroupLine()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.LabelTab3Start = New JaldaRel.CustomUI.FTGroupLine()
        Me.ButtonHelp = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonApply = New System.Windows.Forms.Button()
        Me.ButtonSetDefaults = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxStartAutomatically.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(519, 358)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.RadioButtonInstantly)
        Me.TabPage1.Controls.Add(Me.PictureBox1)
        Me.TabPage1.Controls.Add(Me.LabelTab1Top)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.RadioButtonAutomatically)
        Me.TabPage1.Controls.Add(Me.RadioButtonManually)
        Me.TabPage1.Controls.Add(Me.GroupBoxStartAutomatically)
        Me.TabPage1.Controls.Add(Me.LabelTab1General)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(511, 332)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Synchronization Schedule"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'RadioButtonInstantly
        '
        Me.RadioButtonInstantly.AutoSize = True
        Me.RadioButtonInstantly.Checked = True
        Me.RadioButtonInstantly.Location = New System.Drawing.Point(78, 62)
        Me.RadioButtonInstantly.Name = "RadioButtonInstantly"
        Me.RadioButtonInstantly.Size = New System.Drawing.Size(64, 17)
        Me.RadioButtonInstantly.TabIndex = 9
        Me.RadioButtonInstantly.TabStop = True
        Me.RadioButtonInstantly.Text = "Instantly"
        Me.RadioButtonInstantly.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.sync_schedule
        Me.PictureBox1.Location = New System.Drawing.Point(25, 32)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 8
        Me.PictureBox1.TabStop = False
        '
        'LabelTab1Top
        '
        Me.LabelTab1Top.Location = New System.Drawing.Point(75, 33)
        Me.LabelTab1Top.Name = "LabelTab1Top"
        Me.LabelTab1Top.Size = New System.Drawing.Size(430, 26)
        Me.LabelTab1Top.TabIndex = 7
        Me.LabelTab1Top.Text = "Choose how the selected storage files will be synchronized"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label4.Location = New System.Drawing.Point(56, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(449, 1)
        Me.Label4.TabIndex = 6
        Me.Label4.Visible = False
        '
        'RadioButtonAutomatically
        '
        Me.RadioButtonAutomatically.AutoSize = True
        Me.RadioButtonAutomatically.Location = New System.Drawing.Point(194, 62)
        Me.RadioButtonAutomatically.Name = "RadioButtonAutomatically"
        Me.RadioButtonAutomatically.Size = New System.Drawing.Size(87, 17)
        Me.RadioButtonAutomatically.TabIndex = 5
        Me.RadioButtonAutomatically.Text = "Automatically"
        Me.RadioButtonAutomatically.UseVisualStyleBackColor = True
        '
        'RadioButtonManually
        '
        Me.RadioButtonManually.AutoSize = True
        Me.RadioButtonManually.Location = New System.Drawing.Point(381, 62)
        Me.RadioButtonManually.Name = "RadioButtonManually"
        Me.RadioButtonManually.Size = New System.Drawing.Size(67, 17)
        Me.RadioButtonManually.TabIndex = 4
        Me.RadioButtonManually.Text = "Manually"
        Me.RadioButtonManually.UseVisualStyleBackColor = True
        '
        'GroupBoxStartAutomatically
        '
        Me.GroupBoxStartAutomatically.Controls.Add(Me.LabelAtTime)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.DateTimeAtTimeMonth)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxWed)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxSat)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxTue)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxFri)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxMon)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxThu)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxSun)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.LabelDay1)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.LabelMonth)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.LabelWeek)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.LabelDay)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.LabelEvery)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxTime3)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxTime2)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.CheckBoxTime1)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.DateTimePickerTime3)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.DateTimePickerTime2)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.DateTimePickerTime1)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.NumericUpDown1)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.ComboBoxTab1Every)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.Label3)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.LabelTab1Every)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.RadioButtonMonthly)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.RadioButtonWeekly)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.RadioButtonDaily)
        Me.GroupBoxStartAutomatically.Controls.Add(Me.RadioButtonHourly)
        Me.GroupBoxStartAutomatically.Location = New System.Drawing.Point(6, 104)
        Me.GroupBoxStartAutomatically.Name = "GroupBoxStartAutomatically"
        Me.GroupBoxStartAutomatically.Size = New System.Drawing.Size(499, 176)
        Me.GroupBoxStartAutomatically.TabIndex = 1
        Me.GroupBoxStartAutomatically.TabStop = False
        Me.GroupBoxStartAutomatically.Text = "Start Synchronization Automatically"
        '
        'LabelAtTime
        '
        Me.LabelAtTime.AutoSize = True
        Me.LabelAtTime.Location = New System.Drawing.Point(322, 53)
        Me.LabelAtTime.Name = "LabelAtTime"
        Me.LabelAtTime.Size = New System.Drawing.Size(39, 13)
        Me.LabelAtTime.TabIndex = 27
        Me.LabelAtTime.Text = "Label1"
        '
        'DateTimeAtTimeMonth
        '
        Me.DateTimeAtTimeMonth.CustomFormat = "hh:mm tt"
        Me.DateTimeAtTimeMonth.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimeAtTimeMonth.Location = New System.Drawing.Point(402, 49)
        Me.DateTimeAtTimeMonth.Name = "DateTimeAtTimeMonth"
        Me.DateTimeAtTimeMonth.ShowUpDown = True
        Me.DateTimeAtTimeMonth.Size = New System.Drawing.Size(87, 20)
        Me.DateTimeAtTimeMonth.TabIndex = 26
        Me.DateTimeAtTimeMonth.Value = New Date(2008, 5, 30, 16, 0, 0, 0)
        Me.DateTimeAtTimeMonth.Visible = False
        '
        'CheckBoxWed
        '
        Me.CheckBoxWed.AutoSize = True
        Me.CheckBoxWed.Checked = True
        Me.CheckBoxWed.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxWed.Location = New System.Drawing.Point(408, 102)
        Me.CheckBoxWed.Name = "CheckBoxWed"
        Me.CheckBoxWed.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxWed.TabIndex = 25
        Me.CheckBoxWed.Text = "CheckBox7"
        Me.CheckBoxWed.UseVisualStyleBackColor = True
        '
        'CheckBoxSat
        '
        Me.CheckBoxSat.AutoSize = True
        Me.CheckBoxSat.Checked = True
        Me.CheckBoxSat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSat.Location = New System.Drawing.Point(321, 134)
        Me.CheckBoxSat.Name = "CheckBoxSat"
        Me.CheckBoxSat.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxSat.TabIndex = 24
        Me.CheckBoxSat.Text = "CheckBox6"
        Me.CheckBoxSat.UseVisualStyleBackColor = True
        '
        'CheckBoxTue
        '
        Me.CheckBoxTue.AutoSize = True
        Me.CheckBoxTue.Checked = True
        Me.CheckBoxTue.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTue.Location = New System.Drawing.Point(321, 102)
        Me.CheckBoxTue.Name = "CheckBoxTue"
        Me.CheckBoxTue.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxTue.TabIndex = 23
        Me.CheckBoxTue.Text = "CheckBox5"
        Me.CheckBoxTue.UseVisualStyleBackColor = True
        '
        'CheckBoxFri
        '
        Me.CheckBoxFri.AutoSize = True
        Me.CheckBoxFri.Checked = True
        Me.CheckBoxFri.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxFri.Location = New System.Drawing.Point(234, 134)
        Me.CheckBoxFri.Name = "CheckBoxFri"
        Me.CheckBoxFri.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxFri.TabIndex = 22
        Me.CheckBoxFri.Text = "CheckBox4"
        Me.CheckBoxFri.UseVisualStyleBackColor = True
        '
        'CheckBoxMon
        '
        Me.CheckBoxMon.AutoSize = True
        Me.CheckBoxMon.Checked = True
        Me.CheckBoxMon.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxMon.Location = New System.Drawing.Point(234, 102)
        Me.CheckBoxMon.Name = "CheckBoxMon"
        Me.CheckBoxMon.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxMon.TabIndex = 21
        Me.CheckBoxMon.Text = "CheckBox3"
        Me.CheckBoxMon.UseVisualStyleBackColor = True
        '
        'CheckBoxThu
        '
        Me.CheckBoxThu.AutoSize = True
        Me.CheckBoxThu.Checked = True
        Me.CheckBoxThu.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxThu.Location = New System.Drawing.Point(147, 134)
        Me.CheckBoxThu.Name = "CheckBoxThu"
        Me.CheckBoxThu.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxThu.TabIndex = 20
        Me.CheckBoxThu.Text = "CheckBox2"
        Me.CheckBoxThu.UseVisualStyleBackColor = True
        '
        'CheckBoxSun
        '
        Me.CheckBoxSun.AutoSize = True
        Me.CheckBoxSun.Checked = True
        Me.CheckBoxSun.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSun.Location = New System.Drawing.Point(147, 102)
        Me.CheckBoxSun.Name = "CheckBoxSun"
        Me.CheckBoxSun.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxSun.TabIndex = 19
        Me.CheckBoxSun.Text = "CheckBox1"
        Me.CheckBoxSun.UseVisualStyleBackColor = True
        '
        'LabelDay1
        '
        Me.LabelDay1.AutoSize = True
        Me.LabelDay1.Location = New System.Drawing.Point(133, 52)
        Me.LabelDay1.Name = "LabelDay1"
        Me.LabelDay1.Size = New System.Drawing.Size(34, 13)
        Me.LabelDay1.TabIndex = 18
        Me.LabelDay1.Text = "Every"
        '
        'LabelMonth
        '
        Me.LabelMonth.AutoSize = True
        Me.LabelMonth.Location = New System.Drawing.Point(231, 53)
        Me.LabelMonth.Name = "LabelMonth"
        Me.LabelMonth.Size = New System.Drawing.Size(39, 13)
        Me.LabelMonth.TabIndex = 17
        Me.LabelMonth.Text = "Label2"
        '
        'LabelWeek
        '
        Me.LabelWeek.AutoSize = True
        Me.LabelWeek.Location = New System.Drawing.Point(232, 52)
        Me.LabelWeek.Name = "LabelWeek"
        Me.LabelWeek.Size = New System.Drawing.Size(39, 13)
        Me.LabelWeek.TabIndex = 16
        Me.LabelWeek.Text = "Label2"
        '
        'LabelDay
        '
        Me.LabelDay.AutoSize = True
        Me.LabelDay.Location = New System.Drawing.Point(232, 55)
        Me.LabelDay.Name = "LabelDay"
        Me.LabelDay.Size = New System.Drawing.Size(39, 13)
        Me.LabelDay.TabIndex = 15
        Me.LabelDay.Text = "Label2"
        '
        'LabelEvery
        '
        Me.LabelEvery.AutoSize = True
        Me.LabelEvery.Location = New System.Drawing.Point(133, 53)
        Me.LabelEvery.Name = "LabelEvery"
        Me.LabelEvery.Size = New System.Drawing.Size(34, 13)
        Me.LabelEvery.TabIndex = 14
        Me.LabelEvery.Text = "Every"
        '
        'CheckBoxTime3
        '
        Me.CheckBoxTime3.AutoSize = True
        Me.CheckBoxTime3.Checked = True
        Me.CheckBoxTime3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTime3.Location = New System.Drawing.Point(297, 79)
        Me.CheckBoxTime3.Name = "CheckBoxTime3"
        Me.CheckBoxTime3.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxTime3.TabIndex = 13
        Me.CheckBoxTime3.Text = "CheckBox3"
        Me.CheckBoxTime3.UseVisualStyleBackColor = True
        Me.CheckBoxTime3.Visible = False
        '
        'CheckBoxTime2
        '
        Me.CheckBoxTime2.AutoSize = True
        Me.CheckBoxTime2.Checked = True
        Me.CheckBoxTime2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTime2.Location = New System.Drawing.Point(297, 52)
        Me.CheckBoxTime2.Name = "CheckBoxTime2"
        Me.CheckBoxTime2.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxTime2.TabIndex = 12
        Me.CheckBoxTime2.Text = "CheckBox2"
        Me.CheckBoxTime2.UseVisualStyleBackColor = True
        Me.CheckBoxTime2.Visible = False
        '
        'CheckBoxTime1
        '
        Me.CheckBoxTime1.AutoSize = True
        Me.CheckBoxTime1.Checked = True
        Me.CheckBoxTime1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTime1.Location = New System.Drawing.Point(297, 26)
        Me.CheckBoxTime1.Name = "CheckBoxTime1"
        Me.CheckBoxTime1.Size = New System.Drawing.Size(81, 17)
        Me.CheckBoxTime1.TabIndex = 11
        Me.CheckBoxTime1.Text = "CheckBox1"
        Me.CheckBoxTime1.UseVisualStyleBackColor = True
        Me.CheckBoxTime1.Visible = False
        '
        'DateTimePickerTime3
        '
        Me.DateTimePickerTime3.CustomFormat = "hh:mm tt"
        Me.DateTimePickerTime3.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerTime3.Location = New System.Drawing.Point(402, 76)
        Me.DateTimePickerTime3.Name = "DateTimePickerTime3"
        Me.DateTimePickerTime3.ShowUpDown = True
        Me.DateTimePickerTime3.Size = New System.Drawing.Size(87, 20)
        Me.DateTimePickerTime3.TabIndex = 10
        Me.DateTimePickerTime3.Value = New Date(2008, 5, 30, 17, 0, 0, 0)
        Me.DateTimePickerTime3.Visible = False
        '
        'DateTimePickerTime2
        '
        Me.DateTimePickerTime2.CustomFormat = "hh:mm tt"
        Me.DateTimePickerTime2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerTime2.Location = New System.Drawing.Point(402, 49)
        Me.DateTimePickerTime2.Name = "DateTimePickerTime2"
        Me.DateTimePickerTime2.ShowUpDown = True
        Me.DateTimePickerTime2.Size = New System.Drawing.Size(87, 20)
        Me.DateTimePickerTime2.TabIndex = 9
        Me.DateTimePickerTime2.Value = New Date(2008, 5, 30, 13, 0, 0, 0)
        Me.DateTimePickerTime2.Visible = False
        '
        'DateTimePickerTime1
        '
        Me.DateTimePickerTime1.CustomFormat = "hh:mm tt"
        Me.DateTimePickerTime1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerTime1.Location = New System.Drawing.Point(402, 23)
        Me.DateTimePickerTime1.Name = "DateTimePickerTime1"
        Me.DateTimePickerTime1.ShowUpDown = True
        Me.DateTimePickerTime1.Size = New System.Drawing.Size(87, 20)
        Me.DateTimePickerTime1.TabIndex = 8
        Me.DateTimePickerTime1.TabStop = False
        Me.DateTimePickerTime1.Value = New Date(2009, 1, 12, 8, 30, 0, 0)
        Me.DateTimePickerTime1.Visible = False
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(188, 50)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(38, 20)
        Me.NumericUpDown1.TabIndex = 7
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ComboBoxTab1Every
        '
        Me.ComboBoxTab1Every.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTab1Every.FormattingEnabled = True
        Me.ComboBoxTab1Every.Items.AddRange(New Object() {"5", "10", "15", "30", "1", "2", "3", "4", "6", "8", "10", "12"})
        Me.ComboBoxTab1Every.Location = New System.Drawing.Point(200, 26)
        Me.ComboBoxTab1Every.Name = "ComboBoxTab1Every"
        Me.ComboBoxTab1Every.Size = New System.Drawing.Size(172, 21)
        Me.ComboBoxTab1Every.TabIndex = 5
        Me.ComboBoxTab1Every.Tag = ""
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label3.Location = New System.Drawing.Point(130, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(1, 87)
        Me.Label3.TabIndex = 4
        '
        'LabelTab1Every
        '
        Me.LabelTab1Every.AutoSize = True
        Me.LabelTab1Every.Location = New System.Drawing.Point(145, 29)
        Me.LabelTab1Every.Name = "LabelTab1Every"
        Me.LabelTab1Every.Size = New System.Drawing.Size(34, 13)
        Me.LabelTab1Every.TabIndex = 2
        Me.LabelTab1Every.Text = "Every"
        '
        'RadioButtonMonthly
        '
        Me.RadioButtonMonthly.AutoSize = True
        Me.RadioButtonMonthly.Location = New System.Drawing.Point(15, 99)
        Me.RadioButtonMonthly.Name = "RadioButtonMonthly"
        Me.RadioButtonMonthly.Size = New System.Drawing.Size(62, 17)
        Me.RadioButtonMonthly.TabIndex = 3
        Me.RadioButtonMonthly.Text = "Monthly"
        Me.RadioButtonMonthly.UseVisualStyleBackColor = True
        '
        'RadioButtonWeekly
        '
        Me.RadioButtonWeekly.AutoSize = True
        Me.RadioButtonWeekly.Location = New System.Drawing.Point(15, 76)
        Me.RadioButtonWeekly.Name = "RadioButtonWeekly"
        Me.RadioButtonWeekly.Size = New System.Drawing.Size(61, 17)
        Me.RadioButtonWeekly.TabIndex = 2
        Me.RadioButtonWeekly.Text = "Weekly"
        Me.RadioButtonWeekly.UseVisualStyleBackColor = True
        '
        'RadioButtonDaily
        '
        Me.RadioButtonDaily.AutoSize = True
        Me.RadioButtonDaily.Location = New System.Drawing.Point(15, 53)
        Me.RadioButtonDaily.Name = "RadioButtonDaily"
        Me.RadioButtonDaily.Size = New System.Drawing.Size(48, 17)
        Me.RadioButtonDaily.TabIndex = 1
        Me.RadioButtonDaily.Text = "Daily"
        Me.RadioButtonDaily.UseVisualStyleBackColor = True
        '
        'RadioButtonHourly
        '
        Me.RadioButtonHourly.AutoSize = True
        Me.RadioButtonHourly.Checked = True
        Me.RadioButtonHourly.Location = New System.Drawing.Point(15, 30)
        Me.RadioButtonHourly.Name = "RadioButtonHourly"
        Me.RadioButtonHourly.Size = New System.Drawing.Size(55, 17)
        Me.RadioButtonHourly.TabIndex = 0
        Me.RadioButtonHourly.TabStop = True
        Me.RadioButtonHourly.Text = "Hourly"
        Me.RadioButtonHourly.UseVisualStyleBackColor = True
        '
        'LabelTab1General
        '
        Me.LabelTab1General.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelTab1General.Location = New System.Drawing.Point(6, 13)
        Me.LabelTab1General.Name = "LabelTab1General"
        Me.LabelTab1General.Size = New System.Drawing.Size(499, 13)
        Me.LabelTab1General.TabIndex = 0
        Me.LabelTab1General.Text = "General"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.PictureBox4)
        Me.TabPage2.Controls.Add(Me.PictureBox3)
        Me.TabPage2.Controls.Add(Me.ButtonDeletionOptions)
        Me.TabPage2.Controls.Add(Me.CheckBoxNewSubfolder)
        Me.TabPage2.Controls.Add(Me.LabelDeletionRulesDesc)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.ButtonOutlookDataFolders)
        Me.TabPage2.Controls.Add(Me.ButtonReadUnread)
        Me.TabPage2.Controls.Add(Me.LabelOutlookFilters)
        Me.TabPage2.Controls.Add(Me.ButtonMyFavorites)
        Me.TabPage2.Controls.Add(Me.PictureBox2)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.ButtonMyMusic)
        Me.TabPage2.Controls.Add(Me.ButtonMyPictures)
        Me.TabPage2.Controls.Add(Me.ButtonOtherFolders)
        Me.TabPage2.Controls.Add(Me.ButtonMyVideos)
        Me.TabPage2.Controls.Add(Me.ButtonMyDocuments)
        Me.TabPage2.Controls.Add(Me.LabelTab2Top)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.LabelTab2SyncFilters)
        Me.TabPage2.Controls.Add(Me.LabelTab2OutlookData)
        Me.TabPage2.Controls.Add(Me.Label2DeletionRules)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(511, 332)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Synchronization Options"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = My.Resources.Resources.sync_options_newdeleted
        Me.PictureBox4.Location = New System.Drawing.Point(25, 236)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox4.TabIndex = 32
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.sync_options_outlook
        Me.PictureBox3.Location = New System.Drawing.Point(25, 147)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox3.TabIndex = 31
        Me.PictureBox3.TabStop = False
        '
        'ButtonDeletionOptions
        '
        Me.ButtonDeletionOptions.Location = New System.Drawing.Point(372, 297)
        Me.ButtonDeletionOptions.Name = "ButtonDeletionOptions"
        Me.ButtonDeletionOptions.Size = New System.Drawing.Size(108, 23)
        Me.ButtonDeletionOptions.TabIndex = 30
        Me.ButtonDeletionOptions.Text = "ButtonDeletionOptions"
        Me.ButtonDeletionOptions.UseVisualStyleBackColor = True
        '
        'CheckBoxNewSubfolder
        '
        Me.CheckBoxNewSubfolder.Checked = True
        Me.CheckBoxNewSubfolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxNewSubfolder.Enabled = False
        Me.CheckBoxNewSubfolder.Location = New System.Drawing.Point(78, 268)
        Me.CheckBoxNewSubfolder.Name = "CheckBoxNewSubfolder"
        Me.CheckBoxNewSubfolder.Size = New System.Drawing.Size(416, 35)
        Me.CheckBoxNewSubfolder.TabIndex = 29
        Me.CheckBoxNewSubfolder.Text = "CheckBoxNewSubfolder"
        Me.CheckBoxNewSubfolder.UseVisualStyleBackColor = True
        '
        'LabelDeletionRulesDesc
        '
        Me.LabelDeletionRulesDesc.Location = New System.Drawing.Point(72, 236)
        Me.LabelDeletionRulesDesc.Name = "LabelDeletionRulesDesc"
        Me.LabelDeletionRulesDesc.Size = New System.Drawing.Size(430, 28)
        Me.LabelDeletionRulesDesc.TabIndex = 28
        Me.LabelDeletionRulesDesc.Text = "Configure filters that should be applied during synchronization for each type of " & _
            "folder"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label1.Location = New System.Drawing.Point(83, 223)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(419, 1)
        Me.Label1.TabIndex = 27
        Me.Label1.Visible = False
        '
        'ButtonOutlookDataFolders
        '
        Me.ButtonOutlookDataFolders.Location = New System.Drawing.Point(301, 185)
        Me.ButtonOutlookDataFolders.Name = "ButtonOutlookDataFolders"
        Me.ButtonOutlookDataFolders.Size = New System.Drawing.Size(179, 23)
        Me.ButtonOutlookDataFolders.TabIndex = 25
        Me.ButtonOutlookDataFolders.Text = "Outlook Data Folders and Filters..."
        Me.ButtonOutlookDataFolders.UseVisualStyleBackColor = True
        '
        'ButtonReadUnread
        '
        Me.ButtonReadUnread.Enabled = False
        Me.ButtonReadUnread.Location = New System.Drawing.Point(89, 185)
        Me.ButtonReadUnread.Name = "ButtonReadUnread"
        Me.ButtonReadUnread.Size = New System.Drawing.Size(179, 23)
        Me.ButtonReadUnread.TabIndex = 24
        Me.ButtonReadUnread.Text = "Read/Unread Options..."
        Me.ButtonReadUnread.UseVisualStyleBackColor = True
        '
        'LabelOutlookFilters
        '
        Me.LabelOutlookFilters.Location = New System.Drawing.Point(75, 147)
        Me.LabelOutlookFilters.Name = "LabelOutlookFilters"
        Me.LabelOutlookFilters.Size = New System.Drawing.Size(430, 28)
        Me.LabelOutlookFilters.TabIndex = 23
        Me.LabelOutlookFilters.Text = "Configure filters that should be applied during synchronization for each type of " & _
            "folder"
        '
        'ButtonMyFavorites
        '
        Me.ButtonMyFavorites.Enabled = False
        Me.ButtonMyFavorites.Location = New System.Drawing.Point(372, 99)
        Me.ButtonMyFavorites.Name = "ButtonMyFavorites"
        Me.ButtonMyFavorites.Size = New System.Drawing.Size(108, 23)
        Me.ButtonMyFavorites.TabIndex = 22
        Me.ButtonMyFavorites.Text = "My Favorites..."
        Me.ButtonMyFavorites.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.sync_options_files
        Me.PictureBox2.Location = New System.Drawing.Point(25, 32)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 21
        Me.PictureBox2.TabStop = False
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label9.Location = New System.Drawing.Point(83, 135)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(419, 1)
        Me.Label9.TabIndex = 16
        Me.Label9.Visible = False
        '
        'ButtonMyMusic
        '
        Me.ButtonMyMusic.Location = New System.Drawing.Point(229, 99)
        Me.ButtonMyMusic.Name = "ButtonMyMusic"
        Me.ButtonMyMusic.Size = New System.Drawing.Size(108, 23)
        Me.ButtonMyMusic.TabIndex = 14
        Me.ButtonMyMusic.Text = "My Music..."
        Me.ButtonMyMusic.UseVisualStyleBackColor = True
        '
        'ButtonMyPictures
        '
        Me.ButtonMyPictures.Location = New System.Drawing.Point(89, 99)
        Me.ButtonMyPictures.Name = "ButtonMyPictures"
        Me.ButtonMyPictures.Size = New System.Drawing.Size(108, 23)
        Me.ButtonMyPictures.TabIndex = 13
        Me.ButtonMyPictures.Text = "My Pictures..."
        Me.ButtonMyPictures.UseVisualStyleBackColor = True
        '
        'ButtonOtherFolders
        '
        Me.ButtonOtherFolders.Location = New System.Drawing.Point(372, 70)
        Me.ButtonOtherFolders.Name = "ButtonOtherFolders"
        Me.ButtonOtherFolders.Size = New System.Drawing.Size(108, 23)
        Me.ButtonOtherFolders.TabIndex = 12
        Me.ButtonOtherFolders.Text = "Other Folders..."
        Me.ButtonOtherFolders.UseVisualStyleBackColor = True
        '
        'ButtonMyVideos
        '
        Me.ButtonMyVideos.Location = New System.Drawing.Point(229, 70)
        Me.ButtonMyVideos.Name = "ButtonMyVideos"
        Me.ButtonMyVideos.Size = New System.Drawing.Size(108, 23)
        Me.ButtonMyVideos.TabIndex = 11
        Me.ButtonMyVideos.Text = "My Videos..."
        Me.ButtonMyVideos.UseVisualStyleBackColor = True
        '
        'ButtonMyDocuments
        '
        Me.ButtonMyDocuments.Location = New System.Drawing.Point(89, 70)
        Me.ButtonMyDocuments.Name = "ButtonMyDocuments"
        Me.ButtonMyDocuments.Size = New System.Drawing.Size(108, 23)
        Me.ButtonMyDocuments.TabIndex = 10
        Me.ButtonMyDocuments.Text = "My Documents..."
        Me.ButtonMyDocuments.UseVisualStyleBackColor = True
        '
        'LabelTab2Top
        '
        Me.LabelTab2Top.Location = New System.Drawing.Point(75, 32)
        Me.LabelTab2Top.Name = "LabelTab2Top"
        Me.LabelTab2Top.Size = New System.Drawing.Size(430, 28)
        Me.LabelTab2Top.TabIndex = 9
        Me.LabelTab2Top.Text = "Configure filters that should be applied during synchronization for each type of " & _
            "folder"
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label6.Location = New System.Drawing.Point(124, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(381, 1)
        Me.Label6.TabIndex = 8
        Me.Label6.Visible = False
        '
        'LabelTab2SyncFilters
        '
        Me.LabelTab2SyncFilters.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelTab2SyncFilters.Location = New System.Drawing.Point(6, 13)
        Me.LabelTab2SyncFilters.Name = "LabelTab2SyncFilters"
        Me.LabelTab2SyncFilters.Size = New System.Drawing.Size(496, 13)
        Me.LabelTab2SyncFilters.TabIndex = 7
        Me.LabelTab2SyncFilters.Text = "Synchronization Filters"
        '
        'LabelTab2OutlookData
        '
        Me.LabelTab2OutlookData.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelTab2OutlookData.Location = New System.Drawing.Point(3, 128)
        Me.LabelTab2OutlookData.Name = "LabelTab2OutlookData"
        Me.LabelTab2OutlookData.Size = New System.Drawing.Size(499, 13)
        Me.LabelTab2OutlookData.TabIndex = 15
        Me.LabelTab2OutlookData.Text = "Outlook data"
        '
        'Label2DeletionRules
        '
        Me.Label2DeletionRules.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.Label2DeletionRules.Location = New System.Drawing.Point(6, 217)
        Me.Label2DeletionRules.Name = "Label2DeletionRules"
        Me.Label2DeletionRules.Size = New System.Drawing.Size(496, 13)
        Me.Label2DeletionRules.TabIndex = 26
        Me.Label2DeletionRules.Text = "label"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.PictureBox5)
        Me.TabPage3.Controls.Add(Me.ButtonCustomFolders)
        Me.TabPage3.Controls.Add(Me.ButtonExludedDrives)
        Me.TabPage3.Controls.Add(Me.ComboBoxDrives)
        Me.TabPage3.Controls.Add(Me.RadioButtonDoNotTryKeeping)
        Me.TabPage3.Controls.Add(Me.RadioButtonKeepOriginal)
        Me.TabPage3.Controls.Add(Me.RadioButtonTryKeeping)
        Me.TabPage3.Controls.Add(Me.LabelMappingDescr)
        Me.TabPage3.Controls.Add(Me.CheckBoxIcon)
        Me.TabPage3.Controls.Add(Me.CheckBoxStartUp)
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Controls.Add(Me.LabelTab3Mapping)
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Controls.Add(Me.LabelTab3Start)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(511, 332)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Advanced Options"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = My.Resources.Resources.other_options
        Me.PictureBox5.Location = New System.Drawing.Point(25, 32)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox5.TabIndex = 31
        Me.PictureBox5.TabStop = False
        '
        'ButtonCustomFolders
        '
        Me.ButtonCustomFolders.Location = New System.Drawing.Point(345, 303)
        Me.ButtonCustomFolders.Name = "ButtonCustomFolders"
        Me.ButtonCustomFolders.Size = New System.Drawing.Size(139, 23)
        Me.ButtonCustomFolders.TabIndex = 30
        Me.ButtonCustomFolders.Text = "Button2"
        Me.ButtonCustomFolders.UseVisualStyleBackColor = True
        '
        'ButtonExludedDrives
        '
        Me.ButtonExludedDrives.Enabled = False
        Me.ButtonExludedDrives.Location = New System.Drawing.Point(183, 303)
        Me.ButtonExludedDrives.Name = "ButtonExludedDrives"
        Me.ButtonExludedDrives.Size = New System.Drawing.Size(139, 23)
        Me.ButtonExludedDrives.TabIndex = 29
        Me.ButtonExludedDrives.Text = "Button1"
        Me.ButtonExludedDrives.UseVisualStyleBackColor = True
        '
        'ComboBoxDrives
        '
        Me.ComboBoxDrives.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxDrives.Enabled = False
        Me.ComboBoxDrives.FormattingEnabled = True
        Me.ComboBoxDrives.Location = New System.Drawing.Point(303, 238)
        Me.ComboBoxDrives.Name = "ComboBoxDrives"
        Me.ComboBoxDrives.Size = New System.Drawing.Size(181, 21)
        Me.ComboBoxDrives.TabIndex = 28
        '
        'RadioButtonDoNotTryKeeping
        '
        Me.RadioButtonDoNotTryKeeping.Checked = True
        Me.RadioButtonDoNotTryKeeping.Location = New System.Drawing.Point(43, 265)
        Me.RadioButtonDoNotTryKeeping.Name = "RadioButtonDoNotTryKeeping"
        Me.RadioButtonDoNotTryKeeping.Size = New System.Drawing.Size(441, 32)
        Me.RadioButtonDoNotTryKeeping.TabIndex = 27
        Me.RadioButtonDoNotTryKeeping.TabStop = True
        Me.RadioButtonDoNotTryKeeping.Text = "RadioButton3"
        Me.RadioButtonDoNotTryKeeping.UseVisualStyleBackColor = True
        '
        'RadioButtonKeepOriginal
        '
        Me.RadioButtonKeepOriginal.Enabled = False
        Me.RadioButtonKeepOriginal.Location = New System.Drawing.Point(43, 199)
        Me.RadioButtonKeepOriginal.Name = "RadioButtonKeepOriginal"
        Me.RadioButtonKeepOriginal.Size = New System.Drawing.Size(441, 33)
        Me.RadioButtonKeepOriginal.TabIndex = 26
        Me.RadioButtonKeepOriginal.Text = "RadioButton2"
        Me.RadioButtonKeepOriginal.UseVisualStyleBackColor = True
        '
        'RadioButtonTryKeeping
        '
        Me.RadioButtonTryKeeping.Enabled = False
        Me.RadioButtonTryKeeping.Location = New System.Drawing.Point(41, 159)
        Me.RadioButtonTryKeeping.Name = "RadioButtonTryKeeping"
        Me.RadioButtonTryKeeping.Size = New System.Drawing.Size(441, 34)
        Me.RadioButtonTryKeeping.TabIndex = 25
        Me.RadioButtonTryKeeping.Text = "RadioButton1"
        Me.RadioButtonTryKeeping.UseVisualStyleBackColor = True
        '
        'LabelMappingDescr
        '
        Me.LabelMappingDescr.Location = New System.Drawing.Point(18, 128)
        Me.LabelMappingDescr.Name = "LabelMappingDescr"
        Me.LabelMappingDescr.Size = New System.Drawing.Size(466, 28)
        Me.LabelMappingDescr.TabIndex = 24
        Me.LabelMappingDescr.Text = "Label"
        '
        'CheckBoxIcon
        '
        Me.CheckBoxIcon.Location = New System.Drawing.Point(68, 72)
        Me.CheckBoxIcon.Name = "CheckBoxIcon"
        Me.CheckBoxIcon.Size = New System.Drawing.Size(427, 27)
        Me.CheckBoxIcon.TabIndex = 23
        Me.CheckBoxIcon.Text = "CheckBox2"
        Me.CheckBoxIcon.UseVisualStyleBackColor = True
        '
        'CheckBoxStartUp
        '
        Me.CheckBoxStartUp.Location = New System.Drawing.Point(68, 38)
        Me.CheckBoxStartUp.Name = "CheckBoxStartUp"
        Me.CheckBoxStartUp.Size = New System.Drawing.Size(427, 28)
        Me.CheckBoxStartUp.TabIndex = 22
        Me.CheckBoxStartUp.Text = "CheckBox1"
        Me.CheckBoxStartUp.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label15.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label15.Location = New System.Drawing.Point(40, 114)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(465, 1)
        Me.Label15.TabIndex = 21
        Me.Label15.Visible = False
        '
        'LabelTab3Mapping
        '
        Me.LabelTab3Mapping.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelTab3Mapping.Location = New System.Drawing.Point(6, 108)
        Me.LabelTab3Mapping.Name = "LabelTab3Mapping"
        Me.LabelTab3Mapping.Size = New System.Drawing.Size(499, 13)
        Me.LabelTab3Mapping.TabIndex = 20
        Me.LabelTab3Mapping.Text = "Label"
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label13.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Label13.Location = New System.Drawing.Point(38, 19)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(467, 1)
        Me.Label13.TabIndex = 8
        Me.Label13.Visible = False
        '
        'LabelTab3Start
        '
        Me.LabelTab3Start.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelTab3Start.Location = New System.Drawing.Point(6, 13)
        Me.LabelTab3Start.Name = "LabelTab3Start"
        Me.LabelTab3Start.Size = New System.Drawing.Size(499, 13)
        Me.LabelTab3Start.TabIndex = 7
        Me.LabelTab3Start.Text = "Label"
        '
        'ButtonHelp
        '
        Me.ButtonHelp.Location = New System.Drawing.Point(13, 376)
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ButtonHelp.Size = New System.Drawing.Size(107, 25)
        Me.ButtonHelp.TabIndex = 1
        Me.ButtonHelp.Text = "Help"
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(291, 376)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 25)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(372, 376)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 25)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonApply
        '
        Me.ButtonApply.Enabled = False
        Me.ButtonApply.Location = New System.Drawing.Point(453, 376)
        Me.ButtonApply.Name = "ButtonApply"
        Me.ButtonApply.Size = New System.Drawing.Size(75, 25)
        Me.ButtonApply.TabIndex = 4
        Me.ButtonApply.Text = "Button1"
        Me.ButtonApply.UseVisualStyleBackColor = True
        '
        'ButtonSetDefaults
        '
        Me.ButtonSetDefaults.Location = New System.Drawing.Point(126, 376)
        Me.ButtonSetDefaults.Name = "ButtonSetDefaults"
        Me.ButtonSetDefaults.Size = New System.Drawing.Size(108, 25)
        Me.ButtonSetDefaults.TabIndex = 17
        Me.ButtonSetDefaults.Text = "Set to Default"
        Me.ButtonSetDefaults.UseVisualStyleBackColor = True
        Me.ButtonSetDefaults.Visible = False
        '
        'FormSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(543, 413)
        Me.Controls.Add(Me.ButtonSetDefaults)
        Me.Controls.Add(Me.ButtonApply)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonHelp)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Plug2Sync - Settings"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxStartAutomatically.ResumeLayout(False)
        Me.GroupBoxStartAutomatically.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ButtonHelp As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents LabelTab1General As JaldaRel.CustomUI.FTGroupLine
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBoxStartAutomatically As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonHourly As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelTab1Every As System.Windows.Forms.Label
    Friend WithEvents RadioButtonMonthly As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonWeekly As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDaily As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBoxTab1Every As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButtonAutomatically As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonManually As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LabelTab1Top As System.Windows.Forms.Label
    Friend WithEvents LabelTab2Top As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LabelTab2SyncFilters As JaldaRel.CustomUI.FTGroupLine
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LabelTab2OutlookData As JaldaRel.CustomUI.FTGroupLine
    Friend WithEvents ButtonMyMusic As System.Windows.Forms.Button
    Friend WithEvents ButtonMyPictures As System.Windows.Forms.Button
    Friend WithEvents ButtonOtherFolders As System.Windows.Forms.Button
    Friend WithEvents ButtonMyVideos As System.Windows.Forms.Button
    Friend WithEvents ButtonMyDocuments As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents LabelTab3Start As JaldaRel.CustomUI.FTGroupLine
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents LabelTab3Mapping As New JaldaRel.CustomUI.FTGroupLine
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents ButtonSetDefaults As System.Windows.Forms.Button
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents DateTimePickerTime1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents CheckBoxTime3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTime2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTime1 As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimePickerTime3 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePickerTime2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents LabelWeek As System.Windows.Forms.Label
    Friend WithEvents LabelDay As System.Windows.Forms.Label
    Friend WithEvents LabelEvery As System.Windows.Forms.Label
    Friend WithEvents LabelDay1 As System.Windows.Forms.Label
    Friend WithEvents LabelMonth As System.Windows.Forms.Label
    Friend WithEvents CheckBoxWed As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSat As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTue As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxFri As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMon As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxThu As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSun As System.Windows.Forms.CheckBox
    Friend WithEvents DateTimeAtTimeMonth As System.Windows.Forms.DateTimePicker
    Friend WithEvents LabelAtTime As System.Windows.Forms.Label
    Friend WithEvents RadioButtonInstantly As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonMyFavorites As System.Windows.Forms.Button
    Friend WithEvents LabelOutlookFilters As System.Windows.Forms.Label
    Friend WithEvents ButtonOutlookDataFolders As System.Windows.Forms.Button
    Friend WithEvents ButtonReadUnread As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2DeletionRules As JaldaRel.CustomUI.FTGroupLine
    Friend WithEvents LabelDeletionRulesDesc As System.Windows.Forms.Label
    Friend WithEvents CheckBoxNewSubfolder As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonDeletionOptions As System.Windows.Forms.Button
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBoxIcon As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxStartUp As System.Windows.Forms.CheckBox
    Friend WithEvents LabelMappingDescr As System.Windows.Forms.Label
    Friend WithEvents RadioButtonDoNotTryKeeping As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonKeepOriginal As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonTryKeeping As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBoxDrives As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonCustomFolders As System.Windows.Forms.Button
    Friend WithEvents ButtonExludedDrives As System.Windows.Forms.Button
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
End Class
