Partial Public Class SettingsFrm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SettingsFrm))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage9 = New System.Windows.Forms.TabPage
        Me.GroupBox14 = New System.Windows.Forms.GroupBox
        Me.ProxyButton = New System.Windows.Forms.Button
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.StartUPInterface = New System.Windows.Forms.CheckBox
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox13 = New System.Windows.Forms.GroupBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.RadioButton45 = New System.Windows.Forms.RadioButton
        Me.RadioButton44 = New System.Windows.Forms.RadioButton
        Me.RadioButton43 = New System.Windows.Forms.RadioButton
        Me.TabPage13 = New System.Windows.Forms.TabPage
        Me.GroupBox17 = New System.Windows.Forms.GroupBox
        Me.TestPhone = New System.Windows.Forms.Button
        Me.Label25 = New System.Windows.Forms.Label
        Me.SMSNotificationComPort = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.SMSNotificationEnabled = New System.Windows.Forms.CheckBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.SMSNotificationReceiver = New System.Windows.Forms.TextBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.LogFileNotification = New System.Windows.Forms.TextBox
        Me.SelectLogFile = New System.Windows.Forms.Button
        Me.LogFileNotificationEnabled = New System.Windows.Forms.CheckBox
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.TxtFromName = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.SMTPPassword = New System.Windows.Forms.TextBox
        Me.SMTPUsername = New System.Windows.Forms.TextBox
        Me.SMTPAuthentication = New System.Windows.Forms.CheckBox
        Me.EMailNotificationEnabled = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtSMTPServer = New System.Windows.Forms.TextBox
        Me.TxtTo = New System.Windows.Forms.TextBox
        Me.TxtFrom = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.TabPage11 = New System.Windows.Forms.TabPage
        Me.GroupBox16 = New System.Windows.Forms.GroupBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.NETSENDNotificationEnabled = New System.Windows.Forms.CheckBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.TabPage14 = New System.Windows.Forms.TabPage
        Me.GroupBox18 = New System.Windows.Forms.GroupBox
        Me.ScriptNotificationArguments = New System.Windows.Forms.TextBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.ScriptNotificationPath = New System.Windows.Forms.TextBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.ScriptNotificationEnabled = New System.Windows.Forms.CheckBox
        Me.TestScriptNotification = New System.Windows.Forms.Button
        Me.TabPage10 = New System.Windows.Forms.TabPage
        Me.GroupBox15 = New System.Windows.Forms.GroupBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.TextBoxDBName = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.TextBoxSqlLoginPassword = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.TextBoxSqlLoginAccount = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.TextBoxSqlServerName = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.CheckBoxSqlEnabled = New System.Windows.Forms.CheckBox
        Me.ButtonTestConnect = New System.Windows.Forms.Button
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.CheckDiskEnabled = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.CheckDiskTime = New System.Windows.Forms.TextBox
        Me.RadioButton10 = New System.Windows.Forms.RadioButton
        Me.RadioButton11 = New System.Windows.Forms.RadioButton
        Me.RadioButton12 = New System.Windows.Forms.RadioButton
        Me.RadioButton13 = New System.Windows.Forms.RadioButton
        Me.RadioButton14 = New System.Windows.Forms.RadioButton
        Me.RadioButton15 = New System.Windows.Forms.RadioButton
        Me.RadioButton16 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.CheckDiskValue = New System.Windows.Forms.TextBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.CheckEventEnabled = New System.Windows.Forms.CheckBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.RadioButton47 = New System.Windows.Forms.RadioButton
        Me.RadioButton46 = New System.Windows.Forms.RadioButton
        Me.EventInfoLbl = New System.Windows.Forms.Label
        Me.TreeView2 = New System.Windows.Forms.TreeView
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.CheckMemoryEnabled = New System.Windows.Forms.CheckBox
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.CheckMemoryTime = New System.Windows.Forms.TextBox
        Me.RadioButton42 = New System.Windows.Forms.RadioButton
        Me.RadioButton39 = New System.Windows.Forms.RadioButton
        Me.RadioButton40 = New System.Windows.Forms.RadioButton
        Me.RadioButton41 = New System.Windows.Forms.RadioButton
        Me.RadioButton38 = New System.Windows.Forms.RadioButton
        Me.RadioButton37 = New System.Windows.Forms.RadioButton
        Me.RadioButton36 = New System.Windows.Forms.RadioButton
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.CheckMemoryValue = New System.Windows.Forms.TextBox
        Me.RadioButton35 = New System.Windows.Forms.RadioButton
        Me.RadioButton34 = New System.Windows.Forms.RadioButton
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.RadioButton33 = New System.Windows.Forms.RadioButton
        Me.RadioButton32 = New System.Windows.Forms.RadioButton
        Me.RadioButton31 = New System.Windows.Forms.RadioButton
        Me.CheckCPUEnabled = New System.Windows.Forms.CheckBox
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.CheckCPUTime = New System.Windows.Forms.TextBox
        Me.RadioButton30 = New System.Windows.Forms.RadioButton
        Me.RadioButton27 = New System.Windows.Forms.RadioButton
        Me.RadioButton28 = New System.Windows.Forms.RadioButton
        Me.RadioButton29 = New System.Windows.Forms.RadioButton
        Me.RadioButton26 = New System.Windows.Forms.RadioButton
        Me.RadioButton25 = New System.Windows.Forms.RadioButton
        Me.RadioButton24 = New System.Windows.Forms.RadioButton
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.TrackBar1 = New System.Windows.Forms.TrackBar
        Me.Label10 = New System.Windows.Forms.Label
        Me.CheckCPUValue = New System.Windows.Forms.TextBox
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.CheckServiceEnabled = New System.Windows.Forms.CheckBox
        Me.Reload = New System.Windows.Forms.Button
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.CheckServiceTime = New System.Windows.Forms.TextBox
        Me.RadioButton23 = New System.Windows.Forms.RadioButton
        Me.RadioButton20 = New System.Windows.Forms.RadioButton
        Me.RadioButton21 = New System.Windows.Forms.RadioButton
        Me.RadioButton22 = New System.Windows.Forms.RadioButton
        Me.RadioButton19 = New System.Windows.Forms.RadioButton
        Me.RadioButton18 = New System.Windows.Forms.RadioButton
        Me.RadioButton17 = New System.Windows.Forms.RadioButton
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.TabPage12 = New System.Windows.Forms.TabPage
        Me.chkIncludeSubFolders = New System.Windows.Forms.CheckBox
        Me.grpChangesToCheck = New System.Windows.Forms.GroupBox
        Me.chkSize = New System.Windows.Forms.CheckBox
        Me.chkSecuritySettings = New System.Windows.Forms.CheckBox
        Me.chkLastWrite = New System.Windows.Forms.CheckBox
        Me.chkLastAccess = New System.Windows.Forms.CheckBox
        Me.chkFileName = New System.Windows.Forms.CheckBox
        Me.chkFolderName = New System.Windows.Forms.CheckBox
        Me.chkCreationTime = New System.Windows.Forms.CheckBox
        Me.chkAttributes = New System.Windows.Forms.CheckBox
        Me.ButtonRemoveAllFilePattern = New System.Windows.Forms.Button
        Me.ButtonRemoveFilePattern = New System.Windows.Forms.Button
        Me.ButtonAddFilePattern = New System.Windows.Forms.Button
        Me.ListBoxFilePattern = New System.Windows.Forms.ListBox
        Me.CheckFilesEnabled = New System.Windows.Forms.CheckBox
        Me.TreeViewFileSystem = New System.Windows.Forms.TreeView
        Me.grpFoldersToCheck = New System.Windows.Forms.GroupBox
        Me.grpFilePatterns = New System.Windows.Forms.GroupBox
        Me.TabPage15 = New System.Windows.Forms.TabPage
        Me.CheckCustom1Enabled = New System.Windows.Forms.CheckBox
        Me.GroupBox19 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.CheckCustom1Time = New System.Windows.Forms.TextBox
        Me.RadioButton9 = New System.Windows.Forms.RadioButton
        Me.RadioButton6 = New System.Windows.Forms.RadioButton
        Me.RadioButton7 = New System.Windows.Forms.RadioButton
        Me.RadioButton8 = New System.Windows.Forms.RadioButton
        Me.RadioButton5 = New System.Windows.Forms.RadioButton
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.GroupBox20 = New System.Windows.Forms.GroupBox
        Me.Custom1Alias = New System.Windows.Forms.TextBox
        Me.Label36 = New System.Windows.Forms.Label
        Me.Button4 = New System.Windows.Forms.Button
        Me.Custom1FileName = New System.Windows.Forms.TextBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.OKbutton = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.ApplyButton = New System.Windows.Forms.Button
        Me.ActivateApplyButton = New System.Windows.Forms.Button
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.TabControl1.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.TabPage13.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage11.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.TabPage14.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage12.SuspendLayout()
        Me.grpChangesToCheck.SuspendLayout()
        Me.TabPage15.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage9)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage13)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage11)
        Me.TabControl1.Controls.Add(Me.TabPage14)
        Me.TabControl1.Controls.Add(Me.TabPage10)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage12)
        Me.TabControl1.Controls.Add(Me.TabPage15)
        Me.TabControl1.Location = New System.Drawing.Point(16, 16)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(504, 384)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.GroupBox14)
        Me.TabPage9.Location = New System.Drawing.Point(4, 58)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Size = New System.Drawing.Size(496, 322)
        Me.TabPage9.TabIndex = 8
        Me.TabPage9.Text = "General Settings"
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.ProxyButton)
        Me.GroupBox14.Controls.Add(Me.CheckBox1)
        Me.GroupBox14.Controls.Add(Me.Label8)
        Me.GroupBox14.Controls.Add(Me.StartUPInterface)
        Me.GroupBox14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox14.Location = New System.Drawing.Point(32, 24)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(448, 256)
        Me.GroupBox14.TabIndex = 10
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Interface Configuration"
        '
        'ProxyButton
        '
        Me.ProxyButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ProxyButton.Location = New System.Drawing.Point(320, 216)
        Me.ProxyButton.Name = "ProxyButton"
        Me.ProxyButton.Size = New System.Drawing.Size(64, 24)
        Me.ProxyButton.TabIndex = 12
        Me.ProxyButton.Text = "Set Proxy"
        '
        'CheckBox1
        '
        Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox1.Location = New System.Drawing.Point(96, 216)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(216, 24)
        Me.CheckBox1.TabIndex = 11
        Me.CheckBox1.Text = "Check for a newer version on StartUp"
        '
        'Label8
        '
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Location = New System.Drawing.Point(32, 32)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(384, 152)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Label8"
        '
        'StartUPInterface
        '
        Me.StartUPInterface.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.StartUPInterface.Location = New System.Drawing.Point(96, 192)
        Me.StartUPInterface.Name = "StartUPInterface"
        Me.StartUPInterface.Size = New System.Drawing.Size(232, 24)
        Me.StartUPInterface.TabIndex = 8
        Me.StartUPInterface.Text = "Run HealthMonitor Interface on StartUp"
        Me.ToolTip1.SetToolTip(Me.StartUPInterface, "This user interface will start (iconified) every time the user logon")
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox13)
        Me.TabPage1.Location = New System.Drawing.Point(4, 58)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(496, 322)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Notification Rules"
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Label15)
        Me.GroupBox13.Controls.Add(Me.ComboBox1)
        Me.GroupBox13.Controls.Add(Me.RadioButton45)
        Me.GroupBox13.Controls.Add(Me.RadioButton44)
        Me.GroupBox13.Controls.Add(Me.RadioButton43)
        Me.GroupBox13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox13.Location = New System.Drawing.Point(16, 24)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(464, 256)
        Me.GroupBox13.TabIndex = 0
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Main Rule"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label15.Location = New System.Drawing.Point(24, 128)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(408, 104)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "Label15"
        '
        'ComboBox1
        '
        Me.ComboBox1.Enabled = False
        Me.ComboBox1.Items.AddRange(New Object() {"1 Hour", "2 Hour", "3 Hour", "6 Hour", "12 Hour", "18 Hour", "24 Hour"})
        Me.ComboBox1.Location = New System.Drawing.Point(304, 83)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(80, 21)
        Me.ComboBox1.TabIndex = 3
        Me.ComboBox1.Text = "3 Hour"
        '
        'RadioButton45
        '
        Me.RadioButton45.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton45.Location = New System.Drawing.Point(24, 80)
        Me.RadioButton45.Name = "RadioButton45"
        Me.RadioButton45.Size = New System.Drawing.Size(280, 24)
        Me.RadioButton45.TabIndex = 2
        Me.RadioButton45.Text = "Send notification whenever status change or every:"
        '
        'RadioButton44
        '
        Me.RadioButton44.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton44.Location = New System.Drawing.Point(24, 56)
        Me.RadioButton44.Name = "RadioButton44"
        Me.RadioButton44.Size = New System.Drawing.Size(240, 24)
        Me.RadioButton44.TabIndex = 1
        Me.RadioButton44.Text = "Send notification whenever status change"
        '
        'RadioButton43
        '
        Me.RadioButton43.Checked = True
        Me.RadioButton43.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton43.Location = New System.Drawing.Point(24, 32)
        Me.RadioButton43.Name = "RadioButton43"
        Me.RadioButton43.Size = New System.Drawing.Size(144, 24)
        Me.RadioButton43.TabIndex = 0
        Me.RadioButton43.TabStop = True
        Me.RadioButton43.Text = "Always send notification"
        '
        'TabPage13
        '
        Me.TabPage13.Controls.Add(Me.GroupBox17)
        Me.TabPage13.Location = New System.Drawing.Point(4, 58)
        Me.TabPage13.Name = "TabPage13"
        Me.TabPage13.Size = New System.Drawing.Size(496, 322)
        Me.TabPage13.TabIndex = 12
        Me.TabPage13.Text = "SMS Notification"
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.TestPhone)
        Me.GroupBox17.Controls.Add(Me.Label25)
        Me.GroupBox17.Controls.Add(Me.SMSNotificationComPort)
        Me.GroupBox17.Controls.Add(Me.Label22)
        Me.GroupBox17.Controls.Add(Me.SMSNotificationEnabled)
        Me.GroupBox17.Controls.Add(Me.Label23)
        Me.GroupBox17.Controls.Add(Me.SMSNotificationReceiver)
        Me.GroupBox17.Controls.Add(Me.Button3)
        Me.GroupBox17.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox17.Location = New System.Drawing.Point(16, 32)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(456, 256)
        Me.GroupBox17.TabIndex = 9
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "SMS Sender Configuration:"
        '
        'TestPhone
        '
        Me.TestPhone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TestPhone.Location = New System.Drawing.Point(144, 96)
        Me.TestPhone.Name = "TestPhone"
        Me.TestPhone.Size = New System.Drawing.Size(72, 24)
        Me.TestPhone.TabIndex = 16
        Me.TestPhone.Text = "Test Phone"
        '
        'Label25
        '
        Me.Label25.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label25.Location = New System.Drawing.Point(24, 80)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(144, 16)
        Me.Label25.TabIndex = 15
        Me.Label25.Text = "Com Port     (e.g. COM1)"
        '
        'SMSNotificationComPort
        '
        Me.SMSNotificationComPort.Location = New System.Drawing.Point(24, 96)
        Me.SMSNotificationComPort.Name = "SMSNotificationComPort"
        Me.SMSNotificationComPort.Size = New System.Drawing.Size(104, 20)
        Me.SMSNotificationComPort.TabIndex = 14
        Me.SMSNotificationComPort.Text = ""
        Me.ToolTip1.SetToolTip(Me.SMSNotificationComPort, "You can use more than one receiver using "";"" (e.g. administrator@mydomain.com; ITsupport@mydomain.com)")
        '
        'Label22
        '
        Me.Label22.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label22.Location = New System.Drawing.Point(24, 128)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(408, 40)
        Me.Label22.TabIndex = 13
        Me.Label22.Text = "This notification requires a GSM cellular phone installed as a modem over Serial cable, Infrared, Bluetooth, PCCard etc.."
        '
        'SMSNotificationEnabled
        '
        Me.SMSNotificationEnabled.Checked = True
        Me.SMSNotificationEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SMSNotificationEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SMSNotificationEnabled.Location = New System.Drawing.Point(352, 216)
        Me.SMSNotificationEnabled.Name = "SMSNotificationEnabled"
        Me.SMSNotificationEnabled.Size = New System.Drawing.Size(72, 22)
        Me.SMSNotificationEnabled.TabIndex = 12
        Me.SMSNotificationEnabled.Text = "Enabled"
        '
        'Label23
        '
        Me.Label23.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label23.Location = New System.Drawing.Point(24, 32)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(352, 16)
        Me.Label23.TabIndex = 10
        Me.Label23.Text = "Receiver Mobile Phone Number    (e.g. +39123456789)"
        '
        'SMSNotificationReceiver
        '
        Me.SMSNotificationReceiver.Location = New System.Drawing.Point(24, 48)
        Me.SMSNotificationReceiver.Name = "SMSNotificationReceiver"
        Me.SMSNotificationReceiver.Size = New System.Drawing.Size(192, 20)
        Me.SMSNotificationReceiver.TabIndex = 7
        Me.SMSNotificationReceiver.Text = ""
        Me.ToolTip1.SetToolTip(Me.SMSNotificationReceiver, "You can use more than one receiver using "";"" (e.g. administrator@mydomain.com; ITsupport@mydomain.com)")
        '
        'Button3
        '
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button3.Location = New System.Drawing.Point(192, 216)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(120, 24)
        Me.Button3.TabIndex = 8
        Me.Button3.Text = "Test SMS Notification"
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.GroupBox12)
        Me.TabPage8.Location = New System.Drawing.Point(4, 58)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(496, 322)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "Text File Notification"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.LogFileNotification)
        Me.GroupBox12.Controls.Add(Me.SelectLogFile)
        Me.GroupBox12.Controls.Add(Me.LogFileNotificationEnabled)
        Me.GroupBox12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox12.Location = New System.Drawing.Point(24, 32)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(456, 56)
        Me.GroupBox12.TabIndex = 9
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Log File Configuration"
        '
        'LogFileNotification
        '
        Me.LogFileNotification.Location = New System.Drawing.Point(24, 24)
        Me.LogFileNotification.Name = "LogFileNotification"
        Me.LogFileNotification.ReadOnly = True
        Me.LogFileNotification.Size = New System.Drawing.Size(248, 20)
        Me.LogFileNotification.TabIndex = 2
        Me.LogFileNotification.Text = "TextBox1"
        '
        'SelectLogFile
        '
        Me.SelectLogFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SelectLogFile.Location = New System.Drawing.Point(280, 24)
        Me.SelectLogFile.Name = "SelectLogFile"
        Me.SelectLogFile.Size = New System.Drawing.Size(40, 23)
        Me.SelectLogFile.TabIndex = 1
        Me.SelectLogFile.Text = "Find"
        '
        'LogFileNotificationEnabled
        '
        Me.LogFileNotificationEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LogFileNotificationEnabled.Location = New System.Drawing.Point(352, 24)
        Me.LogFileNotificationEnabled.Name = "LogFileNotificationEnabled"
        Me.LogFileNotificationEnabled.Size = New System.Drawing.Size(80, 22)
        Me.LogFileNotificationEnabled.TabIndex = 0
        Me.LogFileNotificationEnabled.Text = "Enabled"
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.GroupBox1)
        Me.TabPage7.Location = New System.Drawing.Point(4, 58)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(496, 322)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "E-Mail Notification"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label32)
        Me.GroupBox1.Controls.Add(Me.TxtFromName)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.SMTPPassword)
        Me.GroupBox1.Controls.Add(Me.SMTPUsername)
        Me.GroupBox1.Controls.Add(Me.SMTPAuthentication)
        Me.GroupBox1.Controls.Add(Me.EMailNotificationEnabled)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TxtSMTPServer)
        Me.GroupBox1.Controls.Add(Me.TxtTo)
        Me.GroupBox1.Controls.Add(Me.TxtFrom)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(24, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(456, 264)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "E-Mail Configuration:"
        '
        'Label32
        '
        Me.Label32.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label32.Location = New System.Drawing.Point(240, 24)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(80, 16)
        Me.Label32.TabIndex = 19
        Me.Label32.Text = "Sender Name:"
        '
        'TxtFromName
        '
        Me.TxtFromName.Location = New System.Drawing.Point(240, 40)
        Me.TxtFromName.Name = "TxtFromName"
        Me.TxtFromName.Size = New System.Drawing.Size(192, 20)
        Me.TxtFromName.TabIndex = 2
        Me.TxtFromName.Text = "HealthMonitor"
        '
        'Label13
        '
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label13.Location = New System.Drawing.Point(240, 168)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(112, 16)
        Me.Label13.TabIndex = 17
        Me.Label13.Text = "SMTP Password:"
        '
        'Label14
        '
        Me.Label14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label14.Location = New System.Drawing.Point(24, 168)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(104, 16)
        Me.Label14.TabIndex = 16
        Me.Label14.Text = "SMTP Username:"
        '
        'SMTPPassword
        '
        Me.SMTPPassword.Enabled = False
        Me.SMTPPassword.Location = New System.Drawing.Point(240, 184)
        Me.SMTPPassword.Name = "SMTPPassword"
        Me.SMTPPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SMTPPassword.Size = New System.Drawing.Size(192, 20)
        Me.SMTPPassword.TabIndex = 7
        Me.SMTPPassword.Text = ""
        Me.ToolTip1.SetToolTip(Me.SMTPPassword, "You can use more than one receiver using "";"" (e.g. administrator@mydomain.com; ITsupport@mydomain.com)")
        '
        'SMTPUsername
        '
        Me.SMTPUsername.Enabled = False
        Me.SMTPUsername.Location = New System.Drawing.Point(24, 184)
        Me.SMTPUsername.Name = "SMTPUsername"
        Me.SMTPUsername.Size = New System.Drawing.Size(192, 20)
        Me.SMTPUsername.TabIndex = 6
        Me.SMTPUsername.Text = ""
        '
        'SMTPAuthentication
        '
        Me.SMTPAuthentication.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SMTPAuthentication.Location = New System.Drawing.Point(240, 136)
        Me.SMTPAuthentication.Name = "SMTPAuthentication"
        Me.SMTPAuthentication.Size = New System.Drawing.Size(192, 22)
        Me.SMTPAuthentication.TabIndex = 5
        Me.SMTPAuthentication.Text = "SMTP Require Authentication"
        '
        'EMailNotificationEnabled
        '
        Me.EMailNotificationEnabled.Checked = True
        Me.EMailNotificationEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.EMailNotificationEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.EMailNotificationEnabled.Location = New System.Drawing.Point(352, 224)
        Me.EMailNotificationEnabled.Name = "EMailNotificationEnabled"
        Me.EMailNotificationEnabled.Size = New System.Drawing.Size(72, 22)
        Me.EMailNotificationEnabled.TabIndex = 9
        Me.EMailNotificationEnabled.Text = "Enabled"
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(24, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "SMTP Server:"
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(24, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Receiver E-Mail:"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(24, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Sender E-Mail:"
        '
        'TxtSMTPServer
        '
        Me.TxtSMTPServer.Location = New System.Drawing.Point(24, 136)
        Me.TxtSMTPServer.Name = "TxtSMTPServer"
        Me.TxtSMTPServer.Size = New System.Drawing.Size(192, 20)
        Me.TxtSMTPServer.TabIndex = 4
        Me.TxtSMTPServer.Text = "[my smtp server address]"
        Me.ToolTip1.SetToolTip(Me.TxtSMTPServer, "Can be an IP address or the DNS name of the SMTP Server")
        '
        'TxtTo
        '
        Me.TxtTo.Location = New System.Drawing.Point(24, 88)
        Me.TxtTo.Name = "TxtTo"
        Me.TxtTo.Size = New System.Drawing.Size(408, 20)
        Me.TxtTo.TabIndex = 3
        Me.TxtTo.Text = "Administrator@mydomain.com"
        Me.ToolTip1.SetToolTip(Me.TxtTo, "You can use more than one receiver using "";"" (e.g. administrator@mydomain.com; ITsupport@mydomain.com)")
        '
        'TxtFrom
        '
        Me.TxtFrom.Location = New System.Drawing.Point(24, 40)
        Me.TxtFrom.Name = "TxtFrom"
        Me.TxtFrom.Size = New System.Drawing.Size(192, 20)
        Me.TxtFrom.TabIndex = 1
        Me.TxtFrom.Text = "HealthMonitor@mydomain.com"
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Location = New System.Drawing.Point(152, 224)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(160, 24)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "Test E-Mail Notification"
        '
        'TabPage11
        '
        Me.TabPage11.Controls.Add(Me.GroupBox16)
        Me.TabPage11.Location = New System.Drawing.Point(4, 58)
        Me.TabPage11.Name = "TabPage11"
        Me.TabPage11.Size = New System.Drawing.Size(496, 322)
        Me.TabPage11.TabIndex = 10
        Me.TabPage11.Text = "NET SEND Notification"
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.Label21)
        Me.GroupBox16.Controls.Add(Me.NETSENDNotificationEnabled)
        Me.GroupBox16.Controls.Add(Me.Label24)
        Me.GroupBox16.Controls.Add(Me.TextBox4)
        Me.GroupBox16.Controls.Add(Me.Button2)
        Me.GroupBox16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox16.Location = New System.Drawing.Point(24, 32)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(456, 216)
        Me.GroupBox16.TabIndex = 8
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "NET SEND Configuration:"
        '
        'Label21
        '
        Me.Label21.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label21.Location = New System.Drawing.Point(48, 88)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(344, 48)
        Me.Label21.TabIndex = 13
        Me.Label21.Text = "This notification require MESSENGER service started (not MSN messenger) either on sender and receiver; if you are experiencing problem, check if the receiver host is firewalled."
        '
        'NETSENDNotificationEnabled
        '
        Me.NETSENDNotificationEnabled.Checked = True
        Me.NETSENDNotificationEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.NETSENDNotificationEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.NETSENDNotificationEnabled.Location = New System.Drawing.Point(352, 176)
        Me.NETSENDNotificationEnabled.Name = "NETSENDNotificationEnabled"
        Me.NETSENDNotificationEnabled.Size = New System.Drawing.Size(72, 22)
        Me.NETSENDNotificationEnabled.TabIndex = 12
        Me.NETSENDNotificationEnabled.Text = "Enabled"
        '
        'Label24
        '
        Me.Label24.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label24.Location = New System.Drawing.Point(24, 32)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(88, 16)
        Me.Label24.TabIndex = 10
        Me.Label24.Text = "Receiver"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(24, 48)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(400, 20)
        Me.TextBox4.TabIndex = 7
        Me.TextBox4.Text = ""
        Me.ToolTip1.SetToolTip(Me.TextBox4, "You can use more than one receiver using "";"" (e.g. administrator@mydomain.com; ITsupport@mydomain.com)")
        '
        'Button2
        '
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button2.Location = New System.Drawing.Point(152, 176)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(160, 24)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Test NET SEND Notification"
        '
        'TabPage14
        '
        Me.TabPage14.Controls.Add(Me.GroupBox18)
        Me.TabPage14.Location = New System.Drawing.Point(4, 58)
        Me.TabPage14.Name = "TabPage14"
        Me.TabPage14.Size = New System.Drawing.Size(496, 322)
        Me.TabPage14.TabIndex = 13
        Me.TabPage14.Text = "Script Notification"
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.ScriptNotificationArguments)
        Me.GroupBox18.Controls.Add(Me.Label31)
        Me.GroupBox18.Controls.Add(Me.Label30)
        Me.GroupBox18.Controls.Add(Me.Label29)
        Me.GroupBox18.Controls.Add(Me.Label28)
        Me.GroupBox18.Controls.Add(Me.ScriptNotificationPath)
        Me.GroupBox18.Controls.Add(Me.Label26)
        Me.GroupBox18.Controls.Add(Me.Label27)
        Me.GroupBox18.Controls.Add(Me.ScriptNotificationEnabled)
        Me.GroupBox18.Controls.Add(Me.TestScriptNotification)
        Me.GroupBox18.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox18.Location = New System.Drawing.Point(20, 33)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(456, 256)
        Me.GroupBox18.TabIndex = 10
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "Script Configuration:"
        '
        'ScriptNotificationArguments
        '
        Me.ScriptNotificationArguments.Location = New System.Drawing.Point(24, 88)
        Me.ScriptNotificationArguments.Name = "ScriptNotificationArguments"
        Me.ScriptNotificationArguments.Size = New System.Drawing.Size(352, 20)
        Me.ScriptNotificationArguments.TabIndex = 22
        Me.ScriptNotificationArguments.Text = ""
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(24, 72)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(184, 16)
        Me.Label31.TabIndex = 21
        Me.Label31.Text = "Arguments"
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(24, 184)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(352, 23)
        Me.Label30.TabIndex = 20
        Me.Label30.Text = "Example3    RestartMe.bat"
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(24, 168)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(352, 23)
        Me.Label29.TabIndex = 19
        Me.Label29.Text = "Example2    LaunchMe.vbs %M"
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(24, 152)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(352, 23)
        Me.Label28.TabIndex = 18
        Me.Label28.Text = "Example1   NotifyMe.bat %S %M jdoe"
        '
        'ScriptNotificationPath
        '
        Me.ScriptNotificationPath.Location = New System.Drawing.Point(24, 48)
        Me.ScriptNotificationPath.Name = "ScriptNotificationPath"
        Me.ScriptNotificationPath.Size = New System.Drawing.Size(352, 20)
        Me.ScriptNotificationPath.TabIndex = 16
        Me.ScriptNotificationPath.Text = ""
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(24, 32)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(184, 16)
        Me.Label26.TabIndex = 15
        Me.Label26.Text = "Script file path"
        '
        'Label27
        '
        Me.Label27.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label27.Location = New System.Drawing.Point(24, 112)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(408, 32)
        Me.Label27.TabIndex = 13
        Me.Label27.Text = "You can customize your script arguments adding %S (notification subject) and %M (notification message). "
        '
        'ScriptNotificationEnabled
        '
        Me.ScriptNotificationEnabled.Checked = True
        Me.ScriptNotificationEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ScriptNotificationEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ScriptNotificationEnabled.Location = New System.Drawing.Point(352, 216)
        Me.ScriptNotificationEnabled.Name = "ScriptNotificationEnabled"
        Me.ScriptNotificationEnabled.Size = New System.Drawing.Size(72, 22)
        Me.ScriptNotificationEnabled.TabIndex = 12
        Me.ScriptNotificationEnabled.Text = "Enabled"
        '
        'TestScriptNotification
        '
        Me.TestScriptNotification.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TestScriptNotification.Location = New System.Drawing.Point(152, 216)
        Me.TestScriptNotification.Name = "TestScriptNotification"
        Me.TestScriptNotification.Size = New System.Drawing.Size(160, 24)
        Me.TestScriptNotification.TabIndex = 8
        Me.TestScriptNotification.Text = "Test Script Notification"
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.GroupBox15)
        Me.TabPage10.Location = New System.Drawing.Point(4, 58)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Size = New System.Drawing.Size(496, 322)
        Me.TabPage10.TabIndex = 9
        Me.TabPage10.Text = "MSSQL Logging"
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.Label20)
        Me.GroupBox15.Controls.Add(Me.TextBoxDBName)
        Me.GroupBox15.Controls.Add(Me.Label19)
        Me.GroupBox15.Controls.Add(Me.TextBoxSqlLoginPassword)
        Me.GroupBox15.Controls.Add(Me.Label16)
        Me.GroupBox15.Controls.Add(Me.TextBoxSqlLoginAccount)
        Me.GroupBox15.Controls.Add(Me.Label17)
        Me.GroupBox15.Controls.Add(Me.TextBoxSqlServerName)
        Me.GroupBox15.Controls.Add(Me.Label18)
        Me.GroupBox15.Controls.Add(Me.CheckBoxSqlEnabled)
        Me.GroupBox15.Controls.Add(Me.ButtonTestConnect)
        Me.GroupBox15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox15.Location = New System.Drawing.Point(24, 32)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(448, 264)
        Me.GroupBox15.TabIndex = 1
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "MSSQL Configuration:"
        '
        'Label20
        '
        Me.Label20.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label20.Location = New System.Drawing.Point(40, 208)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(392, 48)
        Me.Label20.TabIndex = 10
        Me.Label20.Text = "Test Connection button will check for the existance of DB and will check all the structure inside it.  If your DB is already existing, the Test Connection button will check its structure."
        '
        'TextBoxDBName
        '
        Me.TextBoxDBName.Location = New System.Drawing.Point(248, 40)
        Me.TextBoxDBName.Name = "TextBoxDBName"
        Me.TextBoxDBName.Size = New System.Drawing.Size(176, 20)
        Me.TextBoxDBName.TabIndex = 9
        Me.TextBoxDBName.Text = "Healthmonitor"
        '
        'Label19
        '
        Me.Label19.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label19.Location = New System.Drawing.Point(248, 24)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(93, 12)
        Me.Label19.TabIndex = 8
        Me.Label19.Text = "Database Name:"
        '
        'TextBoxSqlLoginPassword
        '
        Me.TextBoxSqlLoginPassword.Location = New System.Drawing.Point(248, 88)
        Me.TextBoxSqlLoginPassword.Name = "TextBoxSqlLoginPassword"
        Me.TextBoxSqlLoginPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxSqlLoginPassword.Size = New System.Drawing.Size(176, 20)
        Me.TextBoxSqlLoginPassword.TabIndex = 7
        Me.TextBoxSqlLoginPassword.Text = ""
        '
        'Label16
        '
        Me.Label16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label16.Location = New System.Drawing.Point(248, 72)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(93, 11)
        Me.Label16.TabIndex = 6
        Me.Label16.Text = "Login Password:"
        '
        'TextBoxSqlLoginAccount
        '
        Me.TextBoxSqlLoginAccount.Location = New System.Drawing.Point(27, 87)
        Me.TextBoxSqlLoginAccount.Name = "TextBoxSqlLoginAccount"
        Me.TextBoxSqlLoginAccount.Size = New System.Drawing.Size(180, 20)
        Me.TextBoxSqlLoginAccount.TabIndex = 5
        Me.TextBoxSqlLoginAccount.Text = ""
        '
        'Label17
        '
        Me.Label17.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label17.Location = New System.Drawing.Point(27, 69)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(93, 12)
        Me.Label17.TabIndex = 4
        Me.Label17.Text = "Login Account:"
        '
        'TextBoxSqlServerName
        '
        Me.TextBoxSqlServerName.Location = New System.Drawing.Point(27, 40)
        Me.TextBoxSqlServerName.Name = "TextBoxSqlServerName"
        Me.TextBoxSqlServerName.Size = New System.Drawing.Size(180, 20)
        Me.TextBoxSqlServerName.TabIndex = 3
        Me.TextBoxSqlServerName.Text = ""
        '
        'Label18
        '
        Me.Label18.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label18.Location = New System.Drawing.Point(27, 23)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(93, 12)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "Server Name:"
        '
        'CheckBoxSqlEnabled
        '
        Me.CheckBoxSqlEnabled.Checked = True
        Me.CheckBoxSqlEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSqlEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBoxSqlEnabled.Location = New System.Drawing.Point(304, 144)
        Me.CheckBoxSqlEnabled.Name = "CheckBoxSqlEnabled"
        Me.CheckBoxSqlEnabled.Size = New System.Drawing.Size(113, 18)
        Me.CheckBoxSqlEnabled.TabIndex = 1
        Me.CheckBoxSqlEnabled.Text = "Enabled"
        '
        'ButtonTestConnect
        '
        Me.ButtonTestConnect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonTestConnect.Location = New System.Drawing.Point(160, 140)
        Me.ButtonTestConnect.Name = "ButtonTestConnect"
        Me.ButtonTestConnect.Size = New System.Drawing.Size(113, 24)
        Me.ButtonTestConnect.TabIndex = 0
        Me.ButtonTestConnect.Text = "Test Connection"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.CheckDiskEnabled)
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 58)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(496, 322)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Check Disk"
        '
        'CheckDiskEnabled
        '
        Me.CheckDiskEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckDiskEnabled.Location = New System.Drawing.Point(176, 288)
        Me.CheckDiskEnabled.Name = "CheckDiskEnabled"
        Me.CheckDiskEnabled.TabIndex = 2
        Me.CheckDiskEnabled.Text = "Check Enabled"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label35)
        Me.GroupBox3.Controls.Add(Me.CheckDiskTime)
        Me.GroupBox3.Controls.Add(Me.RadioButton10)
        Me.GroupBox3.Controls.Add(Me.RadioButton11)
        Me.GroupBox3.Controls.Add(Me.RadioButton12)
        Me.GroupBox3.Controls.Add(Me.RadioButton13)
        Me.GroupBox3.Controls.Add(Me.RadioButton14)
        Me.GroupBox3.Controls.Add(Me.RadioButton15)
        Me.GroupBox3.Controls.Add(Me.RadioButton16)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Location = New System.Drawing.Point(288, 32)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(184, 256)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Frequency"
        '
        'Label35
        '
        Me.Label35.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label35.Location = New System.Drawing.Point(124, 214)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(48, 16)
        Me.Label35.TabIndex = 17
        Me.Label35.Text = "Seconds"
        '
        'CheckDiskTime
        '
        Me.CheckDiskTime.Location = New System.Drawing.Point(12, 214)
        Me.CheckDiskTime.Name = "CheckDiskTime"
        Me.CheckDiskTime.Size = New System.Drawing.Size(104, 20)
        Me.CheckDiskTime.TabIndex = 16
        Me.CheckDiskTime.Text = "TextBox2"
        '
        'RadioButton10
        '
        Me.RadioButton10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton10.Location = New System.Drawing.Point(12, 182)
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.Size = New System.Drawing.Size(88, 16)
        Me.RadioButton10.TabIndex = 15
        Me.RadioButton10.Text = "Custom"
        '
        'RadioButton11
        '
        Me.RadioButton11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton11.Location = New System.Drawing.Point(12, 94)
        Me.RadioButton11.Name = "RadioButton11"
        Me.RadioButton11.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton11.TabIndex = 14
        Me.RadioButton11.Text = "2 Hours"
        '
        'RadioButton12
        '
        Me.RadioButton12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton12.Location = New System.Drawing.Point(12, 118)
        Me.RadioButton12.Name = "RadioButton12"
        Me.RadioButton12.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton12.TabIndex = 13
        Me.RadioButton12.Text = "6 Hours"
        '
        'RadioButton13
        '
        Me.RadioButton13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton13.Location = New System.Drawing.Point(12, 142)
        Me.RadioButton13.Name = "RadioButton13"
        Me.RadioButton13.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton13.TabIndex = 12
        Me.RadioButton13.Text = "1 Day"
        '
        'RadioButton14
        '
        Me.RadioButton14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton14.Location = New System.Drawing.Point(12, 70)
        Me.RadioButton14.Name = "RadioButton14"
        Me.RadioButton14.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton14.TabIndex = 11
        Me.RadioButton14.Text = "1 Hour"
        '
        'RadioButton15
        '
        Me.RadioButton15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton15.Location = New System.Drawing.Point(12, 46)
        Me.RadioButton15.Name = "RadioButton15"
        Me.RadioButton15.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton15.TabIndex = 10
        Me.RadioButton15.Text = "30 Minutes"
        '
        'RadioButton16
        '
        Me.RadioButton16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton16.Location = New System.Drawing.Point(12, 22)
        Me.RadioButton16.Name = "RadioButton16"
        Me.RadioButton16.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton16.TabIndex = 9
        Me.RadioButton16.Text = "10 Minutes"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.CheckDiskValue)
        Me.GroupBox2.Controls.Add(Me.RadioButton2)
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(32, 32)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(152, 144)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Disk Free Space"
        '
        'Label4
        '
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(112, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 24)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Label4"
        '
        'CheckDiskValue
        '
        Me.CheckDiskValue.Location = New System.Drawing.Point(24, 104)
        Me.CheckDiskValue.Name = "CheckDiskValue"
        Me.CheckDiskValue.Size = New System.Drawing.Size(88, 20)
        Me.CheckDiskValue.TabIndex = 2
        Me.CheckDiskValue.Text = "TextBox1"
        Me.ToolTip1.SetToolTip(Me.CheckDiskValue, "Free Value Threshold")
        '
        'RadioButton2
        '
        Me.RadioButton2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton2.Location = New System.Drawing.Point(24, 56)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(56, 24)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "Value"
        Me.ToolTip1.SetToolTip(Me.RadioButton2, "This check will consider free space value in Megabytes")
        '
        'RadioButton1
        '
        Me.RadioButton1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton1.Location = New System.Drawing.Point(24, 32)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(80, 24)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "Percentage"
        Me.ToolTip1.SetToolTip(Me.RadioButton1, "This check will consider percentage free space value")
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.CheckEventEnabled)
        Me.TabPage3.Controls.Add(Me.GroupBox6)
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Location = New System.Drawing.Point(4, 58)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(496, 322)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Check Event"
        '
        'CheckEventEnabled
        '
        Me.CheckEventEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckEventEnabled.Location = New System.Drawing.Point(208, 296)
        Me.CheckEventEnabled.Name = "CheckEventEnabled"
        Me.CheckEventEnabled.TabIndex = 5
        Me.CheckEventEnabled.Text = "Check Enabled"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.RadioButton47)
        Me.GroupBox6.Controls.Add(Me.RadioButton46)
        Me.GroupBox6.Controls.Add(Me.EventInfoLbl)
        Me.GroupBox6.Controls.Add(Me.TreeView2)
        Me.GroupBox6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox6.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(240, 272)
        Me.GroupBox6.TabIndex = 3
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Event Filters"
        '
        'RadioButton47
        '
        Me.RadioButton47.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton47.Location = New System.Drawing.Point(120, 240)
        Me.RadioButton47.Name = "RadioButton47"
        Me.RadioButton47.Size = New System.Drawing.Size(80, 24)
        Me.RadioButton47.TabIndex = 3
        Me.RadioButton47.Text = "Exclusion"
        '
        'RadioButton46
        '
        Me.RadioButton46.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton46.Location = New System.Drawing.Point(32, 240)
        Me.RadioButton46.Name = "RadioButton46"
        Me.RadioButton46.Size = New System.Drawing.Size(80, 24)
        Me.RadioButton46.TabIndex = 2
        Me.RadioButton46.Text = "Inclusion"
        '
        'EventInfoLbl
        '
        Me.EventInfoLbl.Location = New System.Drawing.Point(40, 224)
        Me.EventInfoLbl.Name = "EventInfoLbl"
        Me.EventInfoLbl.Size = New System.Drawing.Size(136, 16)
        Me.EventInfoLbl.TabIndex = 1
        Me.EventInfoLbl.Text = "The filters are applied by:"
        '
        'TreeView2
        '
        Me.TreeView2.ImageIndex = -1
        Me.TreeView2.Location = New System.Drawing.Point(16, 24)
        Me.TreeView2.Name = "TreeView2"
        Me.TreeView2.SelectedImageIndex = -1
        Me.TreeView2.Size = New System.Drawing.Size(208, 192)
        Me.TreeView2.Sorted = True
        Me.TreeView2.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox4.Location = New System.Drawing.Point(272, 16)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(200, 272)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Info"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(168, 200)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "This check is no more scheduled, it intercept the event every time it is created."
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.CheckMemoryEnabled)
        Me.TabPage6.Controls.Add(Me.GroupBox10)
        Me.TabPage6.Controls.Add(Me.GroupBox11)
        Me.TabPage6.Location = New System.Drawing.Point(4, 58)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(496, 322)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Check Memory"
        '
        'CheckMemoryEnabled
        '
        Me.CheckMemoryEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckMemoryEnabled.Location = New System.Drawing.Point(192, 299)
        Me.CheckMemoryEnabled.Name = "CheckMemoryEnabled"
        Me.CheckMemoryEnabled.TabIndex = 5
        Me.CheckMemoryEnabled.Text = "Check Enabled"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Label11)
        Me.GroupBox10.Controls.Add(Me.CheckMemoryTime)
        Me.GroupBox10.Controls.Add(Me.RadioButton42)
        Me.GroupBox10.Controls.Add(Me.RadioButton39)
        Me.GroupBox10.Controls.Add(Me.RadioButton40)
        Me.GroupBox10.Controls.Add(Me.RadioButton41)
        Me.GroupBox10.Controls.Add(Me.RadioButton38)
        Me.GroupBox10.Controls.Add(Me.RadioButton37)
        Me.GroupBox10.Controls.Add(Me.RadioButton36)
        Me.GroupBox10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox10.Location = New System.Drawing.Point(296, 27)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(192, 256)
        Me.GroupBox10.TabIndex = 4
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Frequency"
        '
        'Label11
        '
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label11.Location = New System.Drawing.Point(128, 216)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 16)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Seconds"
        '
        'CheckMemoryTime
        '
        Me.CheckMemoryTime.Location = New System.Drawing.Point(16, 216)
        Me.CheckMemoryTime.Name = "CheckMemoryTime"
        Me.CheckMemoryTime.Size = New System.Drawing.Size(104, 20)
        Me.CheckMemoryTime.TabIndex = 7
        Me.CheckMemoryTime.Text = "TextBox2"
        '
        'RadioButton42
        '
        Me.RadioButton42.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton42.Location = New System.Drawing.Point(16, 184)
        Me.RadioButton42.Name = "RadioButton42"
        Me.RadioButton42.Size = New System.Drawing.Size(88, 16)
        Me.RadioButton42.TabIndex = 6
        Me.RadioButton42.Text = "Custom"
        '
        'RadioButton39
        '
        Me.RadioButton39.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton39.Location = New System.Drawing.Point(16, 96)
        Me.RadioButton39.Name = "RadioButton39"
        Me.RadioButton39.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton39.TabIndex = 5
        Me.RadioButton39.Text = "2 Hours"
        '
        'RadioButton40
        '
        Me.RadioButton40.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton40.Location = New System.Drawing.Point(16, 120)
        Me.RadioButton40.Name = "RadioButton40"
        Me.RadioButton40.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton40.TabIndex = 4
        Me.RadioButton40.Text = "6 Hours"
        '
        'RadioButton41
        '
        Me.RadioButton41.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton41.Location = New System.Drawing.Point(16, 144)
        Me.RadioButton41.Name = "RadioButton41"
        Me.RadioButton41.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton41.TabIndex = 3
        Me.RadioButton41.Text = "1 Day"
        '
        'RadioButton38
        '
        Me.RadioButton38.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton38.Location = New System.Drawing.Point(16, 72)
        Me.RadioButton38.Name = "RadioButton38"
        Me.RadioButton38.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton38.TabIndex = 2
        Me.RadioButton38.Text = "1 Hour"
        '
        'RadioButton37
        '
        Me.RadioButton37.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton37.Location = New System.Drawing.Point(16, 48)
        Me.RadioButton37.Name = "RadioButton37"
        Me.RadioButton37.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton37.TabIndex = 1
        Me.RadioButton37.Text = "30 Minutes"
        '
        'RadioButton36
        '
        Me.RadioButton36.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton36.Location = New System.Drawing.Point(16, 24)
        Me.RadioButton36.Name = "RadioButton36"
        Me.RadioButton36.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton36.TabIndex = 0
        Me.RadioButton36.Text = "10 Minutes"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Label12)
        Me.GroupBox11.Controls.Add(Me.CheckMemoryValue)
        Me.GroupBox11.Controls.Add(Me.RadioButton35)
        Me.GroupBox11.Controls.Add(Me.RadioButton34)
        Me.GroupBox11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox11.Location = New System.Drawing.Point(40, 27)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(152, 144)
        Me.GroupBox11.TabIndex = 3
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Memory Free Space"
        '
        'Label12
        '
        Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label12.Location = New System.Drawing.Point(112, 104)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(32, 24)
        Me.Label12.TabIndex = 3
        Me.Label12.Text = "Label4"
        '
        'CheckMemoryValue
        '
        Me.CheckMemoryValue.Location = New System.Drawing.Point(24, 104)
        Me.CheckMemoryValue.Name = "CheckMemoryValue"
        Me.CheckMemoryValue.Size = New System.Drawing.Size(88, 20)
        Me.CheckMemoryValue.TabIndex = 2
        Me.CheckMemoryValue.Text = "TextBox1"
        '
        'RadioButton35
        '
        Me.RadioButton35.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton35.Location = New System.Drawing.Point(24, 56)
        Me.RadioButton35.Name = "RadioButton35"
        Me.RadioButton35.Size = New System.Drawing.Size(56, 24)
        Me.RadioButton35.TabIndex = 1
        Me.RadioButton35.Text = "Value"
        '
        'RadioButton34
        '
        Me.RadioButton34.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton34.Location = New System.Drawing.Point(24, 32)
        Me.RadioButton34.Name = "RadioButton34"
        Me.RadioButton34.Size = New System.Drawing.Size(80, 24)
        Me.RadioButton34.TabIndex = 0
        Me.RadioButton34.Text = "Percentage"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox9)
        Me.TabPage5.Controls.Add(Me.CheckCPUEnabled)
        Me.TabPage5.Controls.Add(Me.GroupBox7)
        Me.TabPage5.Controls.Add(Me.GroupBox8)
        Me.TabPage5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TabPage5.Location = New System.Drawing.Point(4, 58)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(496, 322)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Check CPU"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.RadioButton33)
        Me.GroupBox9.Controls.Add(Me.RadioButton32)
        Me.GroupBox9.Controls.Add(Me.RadioButton31)
        Me.GroupBox9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox9.Location = New System.Drawing.Point(40, 168)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(216, 112)
        Me.GroupBox9.TabIndex = 6
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Check Type"
        '
        'RadioButton33
        '
        Me.RadioButton33.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton33.Location = New System.Drawing.Point(16, 72)
        Me.RadioButton33.Name = "RadioButton33"
        Me.RadioButton33.Size = New System.Drawing.Size(184, 24)
        Me.RadioButton33.TabIndex = 2
        Me.RadioButton33.Text = "Accurate"
        Me.ToolTip1.SetToolTip(Me.RadioButton33, "Check 3 times within 10 seconds")
        '
        'RadioButton32
        '
        Me.RadioButton32.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton32.Location = New System.Drawing.Point(16, 48)
        Me.RadioButton32.Name = "RadioButton32"
        Me.RadioButton32.Size = New System.Drawing.Size(184, 24)
        Me.RadioButton32.TabIndex = 1
        Me.RadioButton32.Text = "Medium"
        Me.ToolTip1.SetToolTip(Me.RadioButton32, "Check 2 times within 5 seconds")
        '
        'RadioButton31
        '
        Me.RadioButton31.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton31.Location = New System.Drawing.Point(16, 24)
        Me.RadioButton31.Name = "RadioButton31"
        Me.RadioButton31.Size = New System.Drawing.Size(184, 24)
        Me.RadioButton31.TabIndex = 0
        Me.RadioButton31.Text = "Simple"
        Me.ToolTip1.SetToolTip(Me.RadioButton31, "Check 1 time")
        '
        'CheckCPUEnabled
        '
        Me.CheckCPUEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckCPUEnabled.Location = New System.Drawing.Point(192, 299)
        Me.CheckCPUEnabled.Name = "CheckCPUEnabled"
        Me.CheckCPUEnabled.TabIndex = 5
        Me.CheckCPUEnabled.Text = "Check Enabled"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label9)
        Me.GroupBox7.Controls.Add(Me.CheckCPUTime)
        Me.GroupBox7.Controls.Add(Me.RadioButton30)
        Me.GroupBox7.Controls.Add(Me.RadioButton27)
        Me.GroupBox7.Controls.Add(Me.RadioButton28)
        Me.GroupBox7.Controls.Add(Me.RadioButton29)
        Me.GroupBox7.Controls.Add(Me.RadioButton26)
        Me.GroupBox7.Controls.Add(Me.RadioButton25)
        Me.GroupBox7.Controls.Add(Me.RadioButton24)
        Me.GroupBox7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox7.Location = New System.Drawing.Point(296, 27)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(192, 256)
        Me.GroupBox7.TabIndex = 4
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Frequency"
        '
        'Label9
        '
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label9.Location = New System.Drawing.Point(128, 216)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 16)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Seconds"
        '
        'CheckCPUTime
        '
        Me.CheckCPUTime.Location = New System.Drawing.Point(16, 216)
        Me.CheckCPUTime.Name = "CheckCPUTime"
        Me.CheckCPUTime.Size = New System.Drawing.Size(104, 20)
        Me.CheckCPUTime.TabIndex = 7
        Me.CheckCPUTime.Text = "TextBox2"
        Me.ToolTip1.SetToolTip(Me.CheckCPUTime, "The minimum value is 1 minute (60 seconds)")
        '
        'RadioButton30
        '
        Me.RadioButton30.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton30.Location = New System.Drawing.Point(16, 184)
        Me.RadioButton30.Name = "RadioButton30"
        Me.RadioButton30.Size = New System.Drawing.Size(88, 16)
        Me.RadioButton30.TabIndex = 6
        Me.RadioButton30.Text = "Custom"
        '
        'RadioButton27
        '
        Me.RadioButton27.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton27.Location = New System.Drawing.Point(16, 96)
        Me.RadioButton27.Name = "RadioButton27"
        Me.RadioButton27.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton27.TabIndex = 5
        Me.RadioButton27.Text = "2 Hours"
        '
        'RadioButton28
        '
        Me.RadioButton28.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton28.Location = New System.Drawing.Point(16, 120)
        Me.RadioButton28.Name = "RadioButton28"
        Me.RadioButton28.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton28.TabIndex = 4
        Me.RadioButton28.Text = "6 Hours"
        '
        'RadioButton29
        '
        Me.RadioButton29.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton29.Location = New System.Drawing.Point(16, 144)
        Me.RadioButton29.Name = "RadioButton29"
        Me.RadioButton29.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton29.TabIndex = 3
        Me.RadioButton29.Text = "1 Day"
        '
        'RadioButton26
        '
        Me.RadioButton26.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton26.Location = New System.Drawing.Point(16, 72)
        Me.RadioButton26.Name = "RadioButton26"
        Me.RadioButton26.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton26.TabIndex = 2
        Me.RadioButton26.Text = "1 Hour"
        '
        'RadioButton25
        '
        Me.RadioButton25.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton25.Location = New System.Drawing.Point(16, 48)
        Me.RadioButton25.Name = "RadioButton25"
        Me.RadioButton25.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton25.TabIndex = 1
        Me.RadioButton25.Text = "30 Minutes"
        '
        'RadioButton24
        '
        Me.RadioButton24.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton24.Location = New System.Drawing.Point(16, 24)
        Me.RadioButton24.Name = "RadioButton24"
        Me.RadioButton24.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton24.TabIndex = 0
        Me.RadioButton24.Text = "10 Minutes"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.TrackBar1)
        Me.GroupBox8.Controls.Add(Me.Label10)
        Me.GroupBox8.Controls.Add(Me.CheckCPUValue)
        Me.GroupBox8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox8.Location = New System.Drawing.Point(40, 27)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(216, 125)
        Me.GroupBox8.TabIndex = 3
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "CPU Load Percentage"
        '
        'TrackBar1
        '
        Me.TrackBar1.Location = New System.Drawing.Point(8, 72)
        Me.TrackBar1.Maximum = 100
        Me.TrackBar1.Minimum = 1
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(200, 45)
        Me.TrackBar1.TabIndex = 4
        Me.TrackBar1.Value = 1
        '
        'Label10
        '
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Location = New System.Drawing.Point(136, 40)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(32, 24)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "%"
        '
        'CheckCPUValue
        '
        Me.CheckCPUValue.Location = New System.Drawing.Point(72, 40)
        Me.CheckCPUValue.Name = "CheckCPUValue"
        Me.CheckCPUValue.Size = New System.Drawing.Size(64, 20)
        Me.CheckCPUValue.TabIndex = 2
        Me.CheckCPUValue.Text = "TextBox1"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.CheckServiceEnabled)
        Me.TabPage4.Controls.Add(Me.Reload)
        Me.TabPage4.Controls.Add(Me.GroupBox5)
        Me.TabPage4.Controls.Add(Me.TreeView1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 58)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(496, 322)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Check Services"
        '
        'CheckServiceEnabled
        '
        Me.CheckServiceEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckServiceEnabled.Location = New System.Drawing.Point(208, 296)
        Me.CheckServiceEnabled.Name = "CheckServiceEnabled"
        Me.CheckServiceEnabled.TabIndex = 4
        Me.CheckServiceEnabled.Text = "Check Enabled"
        '
        'Reload
        '
        Me.Reload.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Reload.Location = New System.Drawing.Point(344, 264)
        Me.Reload.Name = "Reload"
        Me.Reload.Size = New System.Drawing.Size(136, 24)
        Me.Reload.TabIndex = 3
        Me.Reload.Text = "Reload Service List"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label6)
        Me.GroupBox5.Controls.Add(Me.CheckServiceTime)
        Me.GroupBox5.Controls.Add(Me.RadioButton23)
        Me.GroupBox5.Controls.Add(Me.RadioButton20)
        Me.GroupBox5.Controls.Add(Me.RadioButton21)
        Me.GroupBox5.Controls.Add(Me.RadioButton22)
        Me.GroupBox5.Controls.Add(Me.RadioButton19)
        Me.GroupBox5.Controls.Add(Me.RadioButton18)
        Me.GroupBox5.Controls.Add(Me.RadioButton17)
        Me.GroupBox5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox5.Location = New System.Drawing.Point(328, 8)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(160, 248)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Frequency"
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Location = New System.Drawing.Point(104, 216)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 16)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Seconds"
        '
        'CheckServiceTime
        '
        Me.CheckServiceTime.Location = New System.Drawing.Point(16, 216)
        Me.CheckServiceTime.Name = "CheckServiceTime"
        Me.CheckServiceTime.Size = New System.Drawing.Size(88, 20)
        Me.CheckServiceTime.TabIndex = 7
        Me.CheckServiceTime.Text = "TextBox2"
        '
        'RadioButton23
        '
        Me.RadioButton23.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton23.Location = New System.Drawing.Point(16, 184)
        Me.RadioButton23.Name = "RadioButton23"
        Me.RadioButton23.Size = New System.Drawing.Size(88, 16)
        Me.RadioButton23.TabIndex = 6
        Me.RadioButton23.Text = "Custom"
        '
        'RadioButton20
        '
        Me.RadioButton20.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton20.Location = New System.Drawing.Point(16, 104)
        Me.RadioButton20.Name = "RadioButton20"
        Me.RadioButton20.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton20.TabIndex = 5
        Me.RadioButton20.Text = "2 Hours"
        '
        'RadioButton21
        '
        Me.RadioButton21.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton21.Location = New System.Drawing.Point(16, 128)
        Me.RadioButton21.Name = "RadioButton21"
        Me.RadioButton21.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton21.TabIndex = 4
        Me.RadioButton21.Text = "6 Hours"
        '
        'RadioButton22
        '
        Me.RadioButton22.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton22.Location = New System.Drawing.Point(16, 152)
        Me.RadioButton22.Name = "RadioButton22"
        Me.RadioButton22.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton22.TabIndex = 3
        Me.RadioButton22.Text = "1 Day"
        '
        'RadioButton19
        '
        Me.RadioButton19.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton19.Location = New System.Drawing.Point(16, 80)
        Me.RadioButton19.Name = "RadioButton19"
        Me.RadioButton19.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton19.TabIndex = 2
        Me.RadioButton19.Text = "1 Hour"
        '
        'RadioButton18
        '
        Me.RadioButton18.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton18.Location = New System.Drawing.Point(16, 56)
        Me.RadioButton18.Name = "RadioButton18"
        Me.RadioButton18.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton18.TabIndex = 1
        Me.RadioButton18.Text = "30 Minutes"
        '
        'RadioButton17
        '
        Me.RadioButton17.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton17.Location = New System.Drawing.Point(16, 32)
        Me.RadioButton17.Name = "RadioButton17"
        Me.RadioButton17.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton17.TabIndex = 0
        Me.RadioButton17.Text = "10 Minutes"
        '
        'TreeView1
        '
        Me.TreeView1.CheckBoxes = True
        Me.TreeView1.ImageIndex = -1
        Me.TreeView1.Location = New System.Drawing.Point(16, 8)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = -1
        Me.TreeView1.Size = New System.Drawing.Size(296, 272)
        Me.TreeView1.Sorted = True
        Me.TreeView1.TabIndex = 1
        '
        'TabPage12
        '
        Me.TabPage12.Controls.Add(Me.chkIncludeSubFolders)
        Me.TabPage12.Controls.Add(Me.grpChangesToCheck)
        Me.TabPage12.Controls.Add(Me.ButtonRemoveAllFilePattern)
        Me.TabPage12.Controls.Add(Me.ButtonRemoveFilePattern)
        Me.TabPage12.Controls.Add(Me.ButtonAddFilePattern)
        Me.TabPage12.Controls.Add(Me.ListBoxFilePattern)
        Me.TabPage12.Controls.Add(Me.CheckFilesEnabled)
        Me.TabPage12.Controls.Add(Me.TreeViewFileSystem)
        Me.TabPage12.Controls.Add(Me.grpFoldersToCheck)
        Me.TabPage12.Controls.Add(Me.grpFilePatterns)
        Me.TabPage12.Location = New System.Drawing.Point(4, 58)
        Me.TabPage12.Name = "TabPage12"
        Me.TabPage12.Size = New System.Drawing.Size(496, 322)
        Me.TabPage12.TabIndex = 11
        Me.TabPage12.Text = "Check File System"
        '
        'chkIncludeSubFolders
        '
        Me.chkIncludeSubFolders.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkIncludeSubFolders.Location = New System.Drawing.Point(4, 277)
        Me.chkIncludeSubFolders.Name = "chkIncludeSubFolders"
        Me.chkIncludeSubFolders.Size = New System.Drawing.Size(120, 24)
        Me.chkIncludeSubFolders.TabIndex = 19
        Me.chkIncludeSubFolders.Text = "Include subfolders"
        '
        'grpChangesToCheck
        '
        Me.grpChangesToCheck.Controls.Add(Me.chkSize)
        Me.grpChangesToCheck.Controls.Add(Me.chkSecuritySettings)
        Me.grpChangesToCheck.Controls.Add(Me.chkLastWrite)
        Me.grpChangesToCheck.Controls.Add(Me.chkLastAccess)
        Me.grpChangesToCheck.Controls.Add(Me.chkFileName)
        Me.grpChangesToCheck.Controls.Add(Me.chkFolderName)
        Me.grpChangesToCheck.Controls.Add(Me.chkCreationTime)
        Me.grpChangesToCheck.Controls.Add(Me.chkAttributes)
        Me.grpChangesToCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpChangesToCheck.Location = New System.Drawing.Point(224, 152)
        Me.grpChangesToCheck.Name = "grpChangesToCheck"
        Me.grpChangesToCheck.Size = New System.Drawing.Size(264, 96)
        Me.grpChangesToCheck.TabIndex = 18
        Me.grpChangesToCheck.TabStop = False
        Me.grpChangesToCheck.Text = "Changes to check"
        '
        'chkSize
        '
        Me.chkSize.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSize.Location = New System.Drawing.Point(152, 64)
        Me.chkSize.Name = "chkSize"
        Me.chkSize.Size = New System.Drawing.Size(72, 24)
        Me.chkSize.TabIndex = 7
        Me.chkSize.Text = "Size"
        '
        'chkSecuritySettings
        '
        Me.chkSecuritySettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSecuritySettings.Location = New System.Drawing.Point(40, 64)
        Me.chkSecuritySettings.Name = "chkSecuritySettings"
        Me.chkSecuritySettings.Size = New System.Drawing.Size(112, 24)
        Me.chkSecuritySettings.TabIndex = 6
        Me.chkSecuritySettings.Text = "Security settings"
        '
        'chkLastWrite
        '
        Me.chkLastWrite.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkLastWrite.Location = New System.Drawing.Point(168, 40)
        Me.chkLastWrite.Name = "chkLastWrite"
        Me.chkLastWrite.Size = New System.Drawing.Size(72, 24)
        Me.chkLastWrite.TabIndex = 5
        Me.chkLastWrite.Text = "Last write"
        '
        'chkLastAccess
        '
        Me.chkLastAccess.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkLastAccess.Location = New System.Drawing.Point(80, 40)
        Me.chkLastAccess.Name = "chkLastAccess"
        Me.chkLastAccess.Size = New System.Drawing.Size(88, 24)
        Me.chkLastAccess.TabIndex = 4
        Me.chkLastAccess.Text = "Last access"
        '
        'chkFileName
        '
        Me.chkFileName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFileName.Location = New System.Drawing.Point(8, 40)
        Me.chkFileName.Name = "chkFileName"
        Me.chkFileName.Size = New System.Drawing.Size(80, 24)
        Me.chkFileName.TabIndex = 3
        Me.chkFileName.Text = "File name"
        '
        'chkFolderName
        '
        Me.chkFolderName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFolderName.Location = New System.Drawing.Point(168, 16)
        Me.chkFolderName.Name = "chkFolderName"
        Me.chkFolderName.Size = New System.Drawing.Size(88, 24)
        Me.chkFolderName.TabIndex = 2
        Me.chkFolderName.Text = "Folder name"
        '
        'chkCreationTime
        '
        Me.chkCreationTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkCreationTime.Location = New System.Drawing.Point(80, 16)
        Me.chkCreationTime.Name = "chkCreationTime"
        Me.chkCreationTime.Size = New System.Drawing.Size(96, 24)
        Me.chkCreationTime.TabIndex = 1
        Me.chkCreationTime.Text = "Creation time"
        '
        'chkAttributes
        '
        Me.chkAttributes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAttributes.Location = New System.Drawing.Point(8, 16)
        Me.chkAttributes.Name = "chkAttributes"
        Me.chkAttributes.Size = New System.Drawing.Size(72, 24)
        Me.chkAttributes.TabIndex = 0
        Me.chkAttributes.Text = "Attributes"
        '
        'ButtonRemoveAllFilePattern
        '
        Me.ButtonRemoveAllFilePattern.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonRemoveAllFilePattern.Location = New System.Drawing.Point(408, 96)
        Me.ButtonRemoveAllFilePattern.Name = "ButtonRemoveAllFilePattern"
        Me.ButtonRemoveAllFilePattern.Size = New System.Drawing.Size(72, 23)
        Me.ButtonRemoveAllFilePattern.TabIndex = 15
        Me.ButtonRemoveAllFilePattern.Text = "Remove All"
        '
        'ButtonRemoveFilePattern
        '
        Me.ButtonRemoveFilePattern.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonRemoveFilePattern.Location = New System.Drawing.Point(408, 64)
        Me.ButtonRemoveFilePattern.Name = "ButtonRemoveFilePattern"
        Me.ButtonRemoveFilePattern.Size = New System.Drawing.Size(72, 23)
        Me.ButtonRemoveFilePattern.TabIndex = 14
        Me.ButtonRemoveFilePattern.Text = "Remove"
        '
        'ButtonAddFilePattern
        '
        Me.ButtonAddFilePattern.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonAddFilePattern.Location = New System.Drawing.Point(408, 32)
        Me.ButtonAddFilePattern.Name = "ButtonAddFilePattern"
        Me.ButtonAddFilePattern.Size = New System.Drawing.Size(72, 23)
        Me.ButtonAddFilePattern.TabIndex = 13
        Me.ButtonAddFilePattern.Text = "Add"
        '
        'ListBoxFilePattern
        '
        Me.ListBoxFilePattern.Location = New System.Drawing.Point(232, 29)
        Me.ListBoxFilePattern.Name = "ListBoxFilePattern"
        Me.ListBoxFilePattern.Size = New System.Drawing.Size(168, 95)
        Me.ListBoxFilePattern.TabIndex = 12
        '
        'CheckFilesEnabled
        '
        Me.CheckFilesEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckFilesEnabled.Location = New System.Drawing.Point(296, 280)
        Me.CheckFilesEnabled.Name = "CheckFilesEnabled"
        Me.CheckFilesEnabled.TabIndex = 11
        Me.CheckFilesEnabled.Text = "Check Enabled"
        '
        'TreeViewFileSystem
        '
        Me.TreeViewFileSystem.CheckBoxes = True
        Me.TreeViewFileSystem.ImageIndex = -1
        Me.TreeViewFileSystem.Location = New System.Drawing.Point(12, 29)
        Me.TreeViewFileSystem.Name = "TreeViewFileSystem"
        Me.TreeViewFileSystem.SelectedImageIndex = -1
        Me.TreeViewFileSystem.Size = New System.Drawing.Size(196, 240)
        Me.TreeViewFileSystem.Sorted = True
        Me.TreeViewFileSystem.TabIndex = 10
        '
        'grpFoldersToCheck
        '
        Me.grpFoldersToCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpFoldersToCheck.Location = New System.Drawing.Point(4, 13)
        Me.grpFoldersToCheck.Name = "grpFoldersToCheck"
        Me.grpFoldersToCheck.Size = New System.Drawing.Size(212, 264)
        Me.grpFoldersToCheck.TabIndex = 16
        Me.grpFoldersToCheck.TabStop = False
        Me.grpFoldersToCheck.Text = "Folders to check"
        '
        'grpFilePatterns
        '
        Me.grpFilePatterns.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpFilePatterns.Location = New System.Drawing.Point(224, 13)
        Me.grpFilePatterns.Name = "grpFilePatterns"
        Me.grpFilePatterns.Size = New System.Drawing.Size(264, 128)
        Me.grpFilePatterns.TabIndex = 17
        Me.grpFilePatterns.TabStop = False
        Me.grpFilePatterns.Text = "File Patterns"
        '
        'TabPage15
        '
        Me.TabPage15.Controls.Add(Me.CheckCustom1Enabled)
        Me.TabPage15.Controls.Add(Me.GroupBox19)
        Me.TabPage15.Controls.Add(Me.GroupBox20)
        Me.TabPage15.Location = New System.Drawing.Point(4, 58)
        Me.TabPage15.Name = "TabPage15"
        Me.TabPage15.Size = New System.Drawing.Size(496, 322)
        Me.TabPage15.TabIndex = 14
        Me.TabPage15.Text = "Check Custom1"
        '
        'CheckCustom1Enabled
        '
        Me.CheckCustom1Enabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckCustom1Enabled.Location = New System.Drawing.Point(172, 277)
        Me.CheckCustom1Enabled.Name = "CheckCustom1Enabled"
        Me.CheckCustom1Enabled.TabIndex = 5
        Me.CheckCustom1Enabled.Text = "Check Enabled"
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.Label5)
        Me.GroupBox19.Controls.Add(Me.CheckCustom1Time)
        Me.GroupBox19.Controls.Add(Me.RadioButton9)
        Me.GroupBox19.Controls.Add(Me.RadioButton6)
        Me.GroupBox19.Controls.Add(Me.RadioButton7)
        Me.GroupBox19.Controls.Add(Me.RadioButton8)
        Me.GroupBox19.Controls.Add(Me.RadioButton5)
        Me.GroupBox19.Controls.Add(Me.RadioButton4)
        Me.GroupBox19.Controls.Add(Me.RadioButton3)
        Me.GroupBox19.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox19.Location = New System.Drawing.Point(284, 21)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(184, 251)
        Me.GroupBox19.TabIndex = 4
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "Frequency"
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(128, 216)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Seconds"
        '
        'CheckCustom1Time
        '
        Me.CheckCustom1Time.Location = New System.Drawing.Point(16, 216)
        Me.CheckCustom1Time.Name = "CheckCustom1Time"
        Me.CheckCustom1Time.Size = New System.Drawing.Size(104, 20)
        Me.CheckCustom1Time.TabIndex = 7
        Me.CheckCustom1Time.Text = "TextBox2"
        '
        'RadioButton9
        '
        Me.RadioButton9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton9.Location = New System.Drawing.Point(16, 184)
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.Size = New System.Drawing.Size(88, 16)
        Me.RadioButton9.TabIndex = 6
        Me.RadioButton9.Text = "Custom"
        '
        'RadioButton6
        '
        Me.RadioButton6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton6.Location = New System.Drawing.Point(16, 96)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton6.TabIndex = 5
        Me.RadioButton6.Text = "2 Hours"
        '
        'RadioButton7
        '
        Me.RadioButton7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton7.Location = New System.Drawing.Point(16, 120)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton7.TabIndex = 4
        Me.RadioButton7.Text = "6 Hours"
        '
        'RadioButton8
        '
        Me.RadioButton8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton8.Location = New System.Drawing.Point(16, 144)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton8.TabIndex = 3
        Me.RadioButton8.Text = "1 Day"
        '
        'RadioButton5
        '
        Me.RadioButton5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton5.Location = New System.Drawing.Point(16, 72)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton5.TabIndex = 2
        Me.RadioButton5.Text = "1 Hour"
        '
        'RadioButton4
        '
        Me.RadioButton4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton4.Location = New System.Drawing.Point(16, 48)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton4.TabIndex = 1
        Me.RadioButton4.Text = "30 Minutes"
        '
        'RadioButton3
        '
        Me.RadioButton3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton3.Location = New System.Drawing.Point(16, 24)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(104, 16)
        Me.RadioButton3.TabIndex = 0
        Me.RadioButton3.Text = "10 Minutes"
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.Custom1Alias)
        Me.GroupBox20.Controls.Add(Me.Label36)
        Me.GroupBox20.Controls.Add(Me.Button4)
        Me.GroupBox20.Controls.Add(Me.Custom1FileName)
        Me.GroupBox20.Controls.Add(Me.Label33)
        Me.GroupBox20.Controls.Add(Me.Label34)
        Me.GroupBox20.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox20.Location = New System.Drawing.Point(28, 21)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Size = New System.Drawing.Size(236, 251)
        Me.GroupBox20.TabIndex = 3
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = "Custom Script"
        '
        'Custom1Alias
        '
        Me.Custom1Alias.Location = New System.Drawing.Point(16, 40)
        Me.Custom1Alias.MaxLength = 25
        Me.Custom1Alias.Name = "Custom1Alias"
        Me.Custom1Alias.Size = New System.Drawing.Size(184, 20)
        Me.Custom1Alias.TabIndex = 22
        Me.Custom1Alias.Text = "Custom Check 1"
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(16, 24)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(184, 16)
        Me.Label36.TabIndex = 21
        Me.Label36.Text = "Custom Check Alias"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(200, 88)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(24, 22)
        Me.Button4.TabIndex = 20
        Me.Button4.Text = "..."
        '
        'Custom1FileName
        '
        Me.Custom1FileName.Enabled = False
        Me.Custom1FileName.Location = New System.Drawing.Point(16, 88)
        Me.Custom1FileName.Name = "Custom1FileName"
        Me.Custom1FileName.Size = New System.Drawing.Size(184, 20)
        Me.Custom1FileName.TabIndex = 19
        Me.Custom1FileName.Text = ""
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(16, 72)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(184, 16)
        Me.Label33.TabIndex = 18
        Me.Label33.Text = "Script file path"
        '
        'Label34
        '
        Me.Label34.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label34.Location = New System.Drawing.Point(16, 120)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(208, 120)
        Me.Label34.TabIndex = 17
        Me.Label34.Text = "You could create your custom script that manage your specific needings, it could be a bat, a cmd or a vbscript.                            It should return OK or Error to the standard output.                                                     Some scripts are available in the CustomScripts directory."
        '
        'OKbutton
        '
        Me.OKbutton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OKbutton.Location = New System.Drawing.Point(168, 408)
        Me.OKbutton.Name = "OKbutton"
        Me.OKbutton.Size = New System.Drawing.Size(72, 24)
        Me.OKbutton.TabIndex = 1
        Me.OKbutton.Text = "&OK"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "log"
        Me.SaveFileDialog1.FileName = "Notification.log"
        Me.SaveFileDialog1.Filter = "File *.log|*.log|File *.txt|*.txt|All files|*.*"
        Me.SaveFileDialog1.InitialDirectory = "C:\Program Files\HealthMonitor"
        Me.SaveFileDialog1.Title = "Select a log file for notification"
        '
        'CancelBtn
        '
        Me.CancelBtn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CancelBtn.Location = New System.Drawing.Point(256, 408)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(72, 24)
        Me.CancelBtn.TabIndex = 2
        Me.CancelBtn.Text = "&Cancel"
        '
        'ApplyButton
        '
        Me.ApplyButton.Enabled = False
        Me.ApplyButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ApplyButton.Location = New System.Drawing.Point(344, 408)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(72, 24)
        Me.ApplyButton.TabIndex = 3
        Me.ApplyButton.Text = "&Apply"
        '
        'ActivateApplyButton
        '
        Me.ActivateApplyButton.Location = New System.Drawing.Point(424, 408)
        Me.ActivateApplyButton.Name = "ActivateApplyButton"
        Me.ActivateApplyButton.Size = New System.Drawing.Size(16, 16)
        Me.ActivateApplyButton.TabIndex = 4
        Me.ActivateApplyButton.Text = "ActivateApplyButton"
        Me.ActivateApplyButton.Visible = False
        '
        'CheckBox2
        '
        Me.CheckBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox2.Location = New System.Drawing.Point(176, 288)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.TabIndex = 2
        Me.CheckBox2.Text = "Check Enabled"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "VBScript|*.vbs|Batch|*.bat|Executables|*.exe|All files|*.*"
        Me.OpenFileDialog1.InitialDirectory = "C:\Program Files\Healthmonitor\CustomScripts"
        '
        'SettingsFrm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(536, 446)
        Me.Controls.Add(Me.ActivateApplyButton)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OKbutton)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SettingsFrm"
        Me.Text = "HealthMonitor 2.1  -  Application Settings"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage9.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.TabPage13.ResumeLayout(False)
        Me.GroupBox17.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage11.ResumeLayout(False)
        Me.GroupBox16.ResumeLayout(False)
        Me.TabPage14.ResumeLayout(False)
        Me.GroupBox18.ResumeLayout(False)
        Me.TabPage10.ResumeLayout(False)
        Me.GroupBox15.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.TabPage12.ResumeLayout(False)
        Me.grpChangesToCheck.ResumeLayout(False)
        Me.TabPage15.ResumeLayout(False)
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox20.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
