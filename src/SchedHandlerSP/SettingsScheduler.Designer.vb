Partial Class SettingsScheduler
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.miSchedulerSettingsOK = New System.Windows.Forms.MenuItem()
        Me.miSchedulerSettingsCancel = New System.Windows.Forms.MenuItem()
        Me.btpbTimePlanAdd = New System.Windows.Forms.MenuItem()
        Me.btpbTimePlanClose = New System.Windows.Forms.MenuItem()
        Me.bt_AddPoll = New System.Windows.Forms.MenuItem()
        Me.bt_PollRemove = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.btnNew = New System.Windows.Forms.MenuItem()
        Me.btnEdit = New System.Windows.Forms.MenuItem()
        Me.btnDelete = New System.Windows.Forms.MenuItem()
        Me.bt_ImapIdleRemove = New System.Windows.Forms.MenuItem()
        Me.bt_ImapIdleAdd = New System.Windows.Forms.MenuItem()
        Me.chkScanImapIdleActive = New System.Windows.Forms.CheckBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.tbScanApplNotRunning = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.tbScanApplRunning = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.tbScanFileNotExist = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.tbScanFileExist = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.chkScanFileExistActive = New System.Windows.Forms.CheckBox()
        Me.chkScanFileNotExistActive = New System.Windows.Forms.CheckBox()
        Me.chkScanApplRunningActive = New System.Windows.Forms.CheckBox()
        Me.chkScanApplNotRunningActive = New System.Windows.Forms.CheckBox()
        Me.chkScanWheelTimeActive = New System.Windows.Forms.CheckBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.chkTimePlanActive = New System.Windows.Forms.CheckBox()
        Me.tbExecuteKill = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.tbExecuteCmd = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbExecutePlaySound = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkExecutePollMailboxActive = New System.Windows.Forms.CheckBox()
        Me.chkExecuteCmdActive = New System.Windows.Forms.CheckBox()
        Me.chkExecuteKillActive = New System.Windows.Forms.CheckBox()
        Me.chkExecutePlaySoundActive = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkExecuteSwitchRadioActive = New System.Windows.Forms.CheckBox()
        Me.chkExecuteSwitchGPRSActive = New System.Windows.Forms.CheckBox()
        Me.chkExecuteSwitchWlanActive = New System.Windows.Forms.CheckBox()
        Me.chkExecuteSwitchBluetoothActive = New System.Windows.Forms.CheckBox()
        Me.chkSchedulerServiceActive = New System.Windows.Forms.CheckBox()
        Me.paTimePlan = New System.Windows.Forms.Panel()
        Me.dtTimeplanTimeEnd = New System.Windows.Forms.DateTimePicker()
        Me.dtTimeplanTimeStart = New System.Windows.Forms.DateTimePicker()
        Me.chkTimeplanDaySo = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.chkTimeplanDaySa = New System.Windows.Forms.CheckBox()
        Me.chkTimeplanDayFr = New System.Windows.Forms.CheckBox()
        Me.chkTimeplanDayTh = New System.Windows.Forms.CheckBox()
        Me.chkTimeplanDayWe = New System.Windows.Forms.CheckBox()
        Me.chkTimeplanDayTu = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkTimeplanDayMo = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rdExecuteSwitchRadioToggle = New System.Windows.Forms.CheckBox()
        Me.rdExecuteSwitchRadioOff = New System.Windows.Forms.CheckBox()
        Me.rdExecuteSwitchRadioOn = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.rdExecuteSwitchGPRSToggle = New System.Windows.Forms.CheckBox()
        Me.rdExecuteSwitchGPRSOff = New System.Windows.Forms.CheckBox()
        Me.rdExecuteSwitchGPRSOn = New System.Windows.Forms.CheckBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.rdExecuteSwitchWlanToggle = New System.Windows.Forms.CheckBox()
        Me.rdExecuteSwitchWlanOff = New System.Windows.Forms.CheckBox()
        Me.rdExecuteSwitchWlanOn = New System.Windows.Forms.CheckBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.rdExecuteSwitchBluetoothToggle = New System.Windows.Forms.CheckBox()
        Me.rdExecuteSwitchBluetoothOff = New System.Windows.Forms.CheckBox()
        Me.rdExecuteSwitchBluetoothOn = New System.Windows.Forms.CheckBox()
        Me.chkScanNetworkConnectionSpecStrict = New System.Windows.Forms.CheckBox()
        Me.cbScanNetworkConnection = New System.Windows.Forms.ComboBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.tbScanNetworkConnectionServer = New System.Windows.Forms.TextBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chkScanPowerHeartbeatActive = New System.Windows.Forms.CheckBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.chkScanImapIdleEmailEXISTSReset = New System.Windows.Forms.CheckBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.lstTimePlanCheck = New System.Windows.Forms.ComboBox()
        Me.nudScanNetworkConnectionRefresh = New System.Windows.Forms.TextBox()
        Me.nudScanPowerHeartbeat = New System.Windows.Forms.TextBox()
        Me.lstScanImapIdle = New System.Windows.Forms.ComboBox()
        Me.lstMailboxes = New System.Windows.Forms.ComboBox()
        Me.nudScanWheelTime = New System.Windows.Forms.TextBox()
        Me.lstExecutePollMailboxes = New System.Windows.Forms.ComboBox()
        Me.tbSchedulerServiceName = New System.Windows.Forms.TextBox()
        Me.lstPollMailboxes = New System.Windows.Forms.ComboBox()
        Me.chkScanNetworkConnectionActive = New System.Windows.Forms.CheckBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.chkScanNetworkConnectionSpecAlternative = New System.Windows.Forms.CheckBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.paTimePlan.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.mainMenu1.MenuItems.Add(Me.MenuItem2)
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.miSchedulerSettingsOK)
        Me.MenuItem1.MenuItems.Add(Me.miSchedulerSettingsCancel)
        Me.MenuItem1.MenuItems.Add(Me.btpbTimePlanAdd)
        Me.MenuItem1.MenuItems.Add(Me.btpbTimePlanClose)
        Me.MenuItem1.MenuItems.Add(Me.bt_AddPoll)
        Me.MenuItem1.MenuItems.Add(Me.bt_PollRemove)
        Me.MenuItem1.Text = "Exit"
        '
        'miSchedulerSettingsOK
        '
        Me.miSchedulerSettingsOK.Text = "Save Settings"
        '
        'miSchedulerSettingsCancel
        '
        Me.miSchedulerSettingsCancel.Text = "Cancel Settings"
        '
        'btpbTimePlanAdd
        '
        Me.btpbTimePlanAdd.Text = "Add to Timeplan"
        '
        'btpbTimePlanClose
        '
        Me.btpbTimePlanClose.Text = "Hide Input Menu for Timeplan"
        '
        'bt_AddPoll
        '
        Me.bt_AddPoll.Text = "<< Add to Polling List"
        '
        'bt_PollRemove
        '
        Me.bt_PollRemove.Text = ">> Remove from Polling List"
        '
        'MenuItem2
        '
        Me.MenuItem2.MenuItems.Add(Me.btnNew)
        Me.MenuItem2.MenuItems.Add(Me.btnEdit)
        Me.MenuItem2.MenuItems.Add(Me.btnDelete)
        Me.MenuItem2.MenuItems.Add(Me.bt_ImapIdleRemove)
        Me.MenuItem2.MenuItems.Add(Me.bt_ImapIdleAdd)
        Me.MenuItem2.Text = "Menu"
        '
        'btnNew
        '
        Me.btnNew.Text = "New Timeplan"
        '
        'btnEdit
        '
        Me.btnEdit.Text = "Edit Timeplan"
        '
        'btnDelete
        '
        Me.btnDelete.Text = "Delete Timeplan"
        '
        'bt_ImapIdleRemove
        '
        Me.bt_ImapIdleRemove.Text = ">> Remove from Imap Idle List"
        '
        'bt_ImapIdleAdd
        '
        Me.bt_ImapIdleAdd.Text = "<< Add to Imap Idle List"
        '
        'chkScanImapIdleActive
        '
        Me.chkScanImapIdleActive.Location = New System.Drawing.Point(59, 268)
        Me.chkScanImapIdleActive.Name = "chkScanImapIdleActive"
        Me.chkScanImapIdleActive.Size = New System.Drawing.Size(19, 19)
        Me.chkScanImapIdleActive.TabIndex = 240
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label21.Location = New System.Drawing.Point(0, 269)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(63, 18)
        Me.Label21.Text = "Imap Idle"
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Segoe Condensed", 9.0!, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline)
        Me.Label19.Location = New System.Drawing.Point(0, 101)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(110, 20)
        Me.Label19.Text = "Scanning Events"
        '
        'Label24
        '
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label24.Location = New System.Drawing.Point(1, 11)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(226, 25)
        Me.Label24.Text = "___________________________________________"
        '
        'tbScanApplNotRunning
        '
        Me.tbScanApplNotRunning.Enabled = False
        Me.tbScanApplNotRunning.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbScanApplNotRunning.Location = New System.Drawing.Point(92, 449)
        Me.tbScanApplNotRunning.Name = "tbScanApplNotRunning"
        Me.tbScanApplNotRunning.Size = New System.Drawing.Size(134, 25)
        Me.tbScanApplNotRunning.TabIndex = 380
        '
        'Label22
        '
        Me.Label22.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label22.Location = New System.Drawing.Point(0, 449)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(95, 18)
        Me.Label22.Text = "Appl.NotRun."
        '
        'tbScanApplRunning
        '
        Me.tbScanApplRunning.Enabled = False
        Me.tbScanApplRunning.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbScanApplRunning.Location = New System.Drawing.Point(92, 425)
        Me.tbScanApplRunning.Name = "tbScanApplRunning"
        Me.tbScanApplRunning.Size = New System.Drawing.Size(134, 25)
        Me.tbScanApplRunning.TabIndex = 360
        '
        'Label23
        '
        Me.Label23.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label23.Location = New System.Drawing.Point(0, 425)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(95, 18)
        Me.Label23.Text = "Appl.Running"
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Segoe Condensed", 9.0!, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline)
        Me.Label13.Location = New System.Drawing.Point(0, 34)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(140, 20)
        Me.Label13.Text = "Time Plan Validation"
        '
        'tbScanFileNotExist
        '
        Me.tbScanFileNotExist.Enabled = False
        Me.tbScanFileNotExist.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbScanFileNotExist.Location = New System.Drawing.Point(92, 401)
        Me.tbScanFileNotExist.Name = "tbScanFileNotExist"
        Me.tbScanFileNotExist.Size = New System.Drawing.Size(134, 25)
        Me.tbScanFileNotExist.TabIndex = 340
        '
        'Label25
        '
        Me.Label25.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label25.Location = New System.Drawing.Point(0, 406)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(75, 18)
        Me.Label25.Text = "FileNotExist"
        '
        'tbScanFileExist
        '
        Me.tbScanFileExist.Enabled = False
        Me.tbScanFileExist.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbScanFileExist.Location = New System.Drawing.Point(92, 377)
        Me.tbScanFileExist.Name = "tbScanFileExist"
        Me.tbScanFileExist.Size = New System.Drawing.Size(134, 25)
        Me.tbScanFileExist.TabIndex = 320
        '
        'Label26
        '
        Me.Label26.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label26.Location = New System.Drawing.Point(0, 380)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(63, 18)
        Me.Label26.Text = "FileExist"
        '
        'Label27
        '
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label27.Location = New System.Drawing.Point(1, 518)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(222, 25)
        Me.Label27.Text = "___________________________________________"
        '
        'Label28
        '
        Me.Label28.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label28.Location = New System.Drawing.Point(0, 357)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(151, 20)
        Me.Label28.Text = "Wheel time checking"
        '
        'chkScanFileExistActive
        '
        Me.chkScanFileExistActive.Enabled = False
        Me.chkScanFileExistActive.Location = New System.Drawing.Point(72, 379)
        Me.chkScanFileExistActive.Name = "chkScanFileExistActive"
        Me.chkScanFileExistActive.Size = New System.Drawing.Size(19, 19)
        Me.chkScanFileExistActive.TabIndex = 310
        '
        'chkScanFileNotExistActive
        '
        Me.chkScanFileNotExistActive.Enabled = False
        Me.chkScanFileNotExistActive.Location = New System.Drawing.Point(72, 405)
        Me.chkScanFileNotExistActive.Name = "chkScanFileNotExistActive"
        Me.chkScanFileNotExistActive.Size = New System.Drawing.Size(19, 19)
        Me.chkScanFileNotExistActive.TabIndex = 330
        '
        'chkScanApplRunningActive
        '
        Me.chkScanApplRunningActive.Enabled = False
        Me.chkScanApplRunningActive.Location = New System.Drawing.Point(72, 424)
        Me.chkScanApplRunningActive.Name = "chkScanApplRunningActive"
        Me.chkScanApplRunningActive.Size = New System.Drawing.Size(19, 19)
        Me.chkScanApplRunningActive.TabIndex = 350
        '
        'chkScanApplNotRunningActive
        '
        Me.chkScanApplNotRunningActive.Enabled = False
        Me.chkScanApplNotRunningActive.Location = New System.Drawing.Point(72, 448)
        Me.chkScanApplNotRunningActive.Name = "chkScanApplNotRunningActive"
        Me.chkScanApplNotRunningActive.Size = New System.Drawing.Size(19, 19)
        Me.chkScanApplNotRunningActive.TabIndex = 370
        '
        'chkScanWheelTimeActive
        '
        Me.chkScanWheelTimeActive.Location = New System.Drawing.Point(120, 356)
        Me.chkScanWheelTimeActive.Name = "chkScanWheelTimeActive"
        Me.chkScanWheelTimeActive.Size = New System.Drawing.Size(19, 19)
        Me.chkScanWheelTimeActive.TabIndex = 290
        '
        'Label29
        '
        Me.Label29.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label29.Location = New System.Drawing.Point(0, 84)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(227, 25)
        Me.Label29.Text = "___________________________________________"
        '
        'chkTimePlanActive
        '
        Me.chkTimePlanActive.Location = New System.Drawing.Point(135, 35)
        Me.chkTimePlanActive.Name = "chkTimePlanActive"
        Me.chkTimePlanActive.Size = New System.Drawing.Size(19, 19)
        Me.chkTimePlanActive.TabIndex = 30
        '
        'tbExecuteKill
        '
        Me.tbExecuteKill.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbExecuteKill.Location = New System.Drawing.Point(95, 644)
        Me.tbExecuteKill.Name = "tbExecuteKill"
        Me.tbExecuteKill.Size = New System.Drawing.Size(131, 25)
        Me.tbExecuteKill.TabIndex = 470
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label11.Location = New System.Drawing.Point(0, 645)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(75, 18)
        Me.Label11.Text = "Kill Task"
        '
        'Label31
        '
        Me.Label31.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label31.Location = New System.Drawing.Point(3, 558)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(105, 18)
        Me.Label31.Text = "Polling Mailboxes"
        '
        'Label32
        '
        Me.Label32.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label32.Location = New System.Drawing.Point(186, 690)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(41, 18)
        Me.Label32.Text = "Toggle"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label33
        '
        Me.Label33.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label33.Location = New System.Drawing.Point(160, 690)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(25, 18)
        Me.Label33.Text = "Off"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label34
        '
        Me.Label34.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label34.Location = New System.Drawing.Point(131, 690)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(25, 18)
        Me.Label34.Text = "On"
        '
        'Label35
        '
        Me.Label35.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label35.Location = New System.Drawing.Point(0, 690)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(115, 18)
        Me.Label35.Text = "Switch Command"
        '
        'Label36
        '
        Me.Label36.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label36.Location = New System.Drawing.Point(0, 759)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(98, 18)
        Me.Label36.Text = "Switch Bluetooth"
        '
        'Label37
        '
        Me.Label37.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label37.Location = New System.Drawing.Point(0, 741)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(98, 16)
        Me.Label37.Text = "Switch Wlan"
        '
        'Label38
        '
        Me.Label38.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label38.Location = New System.Drawing.Point(0, 723)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(98, 18)
        Me.Label38.Text = "Switch GPRS"
        '
        'tbExecuteCmd
        '
        Me.tbExecuteCmd.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbExecuteCmd.Location = New System.Drawing.Point(95, 623)
        Me.tbExecuteCmd.Name = "tbExecuteCmd"
        Me.tbExecuteCmd.Size = New System.Drawing.Size(131, 25)
        Me.tbExecuteCmd.TabIndex = 450
        '
        'Label39
        '
        Me.Label39.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label39.Location = New System.Drawing.Point(0, 624)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(81, 18)
        Me.Label39.Text = "Execute Cmd"
        '
        'Label40
        '
        Me.Label40.Font = New System.Drawing.Font("Segoe Condensed", 9.0!, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline)
        Me.Label40.Location = New System.Drawing.Point(3, 536)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(167, 20)
        Me.Label40.Text = "Execute Plan (If Valid )"
        '
        'Label41
        '
        Me.Label41.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label41.Location = New System.Drawing.Point(0, 706)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(98, 16)
        Me.Label41.Text = "Switch Radio"
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label16.Location = New System.Drawing.Point(0, 286)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(101, 18)
        Me.Label16.Text = "Mailboxes Check"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(138, 287)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 17)
        Me.Label1.Text = "Imap Mailboxes"
        '
        'tbExecutePlaySound
        '
        Me.tbExecutePlaySound.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbExecutePlaySound.Location = New System.Drawing.Point(95, 665)
        Me.tbExecutePlaySound.Name = "tbExecutePlaySound"
        Me.tbExecutePlaySound.Size = New System.Drawing.Size(131, 25)
        Me.tbExecutePlaySound.TabIndex = 490
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(0, 666)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 18)
        Me.Label2.Text = "Play Sound"
        '
        'chkExecutePollMailboxActive
        '
        Me.chkExecutePollMailboxActive.Location = New System.Drawing.Point(107, 557)
        Me.chkExecutePollMailboxActive.Name = "chkExecutePollMailboxActive"
        Me.chkExecutePollMailboxActive.Size = New System.Drawing.Size(19, 19)
        Me.chkExecutePollMailboxActive.TabIndex = 390
        '
        'chkExecuteCmdActive
        '
        Me.chkExecuteCmdActive.Location = New System.Drawing.Point(75, 623)
        Me.chkExecuteCmdActive.Name = "chkExecuteCmdActive"
        Me.chkExecuteCmdActive.Size = New System.Drawing.Size(19, 19)
        Me.chkExecuteCmdActive.TabIndex = 440
        '
        'chkExecuteKillActive
        '
        Me.chkExecuteKillActive.Location = New System.Drawing.Point(75, 644)
        Me.chkExecuteKillActive.Name = "chkExecuteKillActive"
        Me.chkExecuteKillActive.Size = New System.Drawing.Size(19, 19)
        Me.chkExecuteKillActive.TabIndex = 460
        '
        'chkExecutePlaySoundActive
        '
        Me.chkExecutePlaySoundActive.Location = New System.Drawing.Point(75, 665)
        Me.chkExecutePlaySoundActive.Name = "chkExecutePlaySoundActive"
        Me.chkExecutePlaySoundActive.Size = New System.Drawing.Size(19, 19)
        Me.chkExecutePlaySoundActive.TabIndex = 480
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.Location = New System.Drawing.Point(3, 577)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 18)
        Me.Label3.Text = "Mailboxes Check"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.Location = New System.Drawing.Point(132, 578)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(95, 17)
        Me.Label4.Text = "Outlook Mailbox"
        '
        'chkExecuteSwitchRadioActive
        '
        Me.chkExecuteSwitchRadioActive.Location = New System.Drawing.Point(104, 704)
        Me.chkExecuteSwitchRadioActive.Name = "chkExecuteSwitchRadioActive"
        Me.chkExecuteSwitchRadioActive.Size = New System.Drawing.Size(19, 19)
        Me.chkExecuteSwitchRadioActive.TabIndex = 500
        '
        'chkExecuteSwitchGPRSActive
        '
        Me.chkExecuteSwitchGPRSActive.Location = New System.Drawing.Point(104, 722)
        Me.chkExecuteSwitchGPRSActive.Name = "chkExecuteSwitchGPRSActive"
        Me.chkExecuteSwitchGPRSActive.Size = New System.Drawing.Size(19, 19)
        Me.chkExecuteSwitchGPRSActive.TabIndex = 540
        '
        'chkExecuteSwitchWlanActive
        '
        Me.chkExecuteSwitchWlanActive.Location = New System.Drawing.Point(104, 740)
        Me.chkExecuteSwitchWlanActive.Name = "chkExecuteSwitchWlanActive"
        Me.chkExecuteSwitchWlanActive.Size = New System.Drawing.Size(19, 19)
        Me.chkExecuteSwitchWlanActive.TabIndex = 580
        '
        'chkExecuteSwitchBluetoothActive
        '
        Me.chkExecuteSwitchBluetoothActive.Location = New System.Drawing.Point(104, 758)
        Me.chkExecuteSwitchBluetoothActive.Name = "chkExecuteSwitchBluetoothActive"
        Me.chkExecuteSwitchBluetoothActive.Size = New System.Drawing.Size(19, 19)
        Me.chkExecuteSwitchBluetoothActive.TabIndex = 620
        '
        'chkSchedulerServiceActive
        '
        Me.chkSchedulerServiceActive.Checked = True
        Me.chkSchedulerServiceActive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSchedulerServiceActive.Location = New System.Drawing.Point(87, 2)
        Me.chkSchedulerServiceActive.Name = "chkSchedulerServiceActive"
        Me.chkSchedulerServiceActive.Size = New System.Drawing.Size(19, 19)
        Me.chkSchedulerServiceActive.TabIndex = 10
        '
        'paTimePlan
        '
        Me.paTimePlan.BackColor = System.Drawing.SystemColors.Info
        Me.paTimePlan.Controls.Add(Me.dtTimeplanTimeEnd)
        Me.paTimePlan.Controls.Add(Me.dtTimeplanTimeStart)
        Me.paTimePlan.Controls.Add(Me.chkTimeplanDaySo)
        Me.paTimePlan.Controls.Add(Me.Label17)
        Me.paTimePlan.Controls.Add(Me.chkTimeplanDaySa)
        Me.paTimePlan.Controls.Add(Me.chkTimeplanDayFr)
        Me.paTimePlan.Controls.Add(Me.chkTimeplanDayTh)
        Me.paTimePlan.Controls.Add(Me.chkTimeplanDayWe)
        Me.paTimePlan.Controls.Add(Me.chkTimeplanDayTu)
        Me.paTimePlan.Controls.Add(Me.Label15)
        Me.paTimePlan.Controls.Add(Me.Label14)
        Me.paTimePlan.Controls.Add(Me.Label12)
        Me.paTimePlan.Controls.Add(Me.Label10)
        Me.paTimePlan.Controls.Add(Me.Label9)
        Me.paTimePlan.Controls.Add(Me.Label8)
        Me.paTimePlan.Controls.Add(Me.Label7)
        Me.paTimePlan.Controls.Add(Me.chkTimeplanDayMo)
        Me.paTimePlan.Controls.Add(Me.Label6)
        Me.paTimePlan.Location = New System.Drawing.Point(4, 303)
        Me.paTimePlan.Name = "paTimePlan"
        Me.paTimePlan.Size = New System.Drawing.Size(218, 72)
        Me.paTimePlan.Visible = False
        '
        'dtTimeplanTimeEnd
        '
        Me.dtTimeplanTimeEnd.CalendarFont = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.dtTimeplanTimeEnd.CustomFormat = "HH':'mm':'ss"
        Me.dtTimeplanTimeEnd.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.dtTimeplanTimeEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtTimeplanTimeEnd.Location = New System.Drawing.Point(140, 8)
        Me.dtTimeplanTimeEnd.Name = "dtTimeplanTimeEnd"
        Me.dtTimeplanTimeEnd.Size = New System.Drawing.Size(67, 24)
        Me.dtTimeplanTimeEnd.TabIndex = 90
        Me.dtTimeplanTimeEnd.Value = New Date(2000, 1, 1, 0, 0, 0, 0)
        '
        'dtTimeplanTimeStart
        '
        Me.dtTimeplanTimeStart.CalendarFont = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.dtTimeplanTimeStart.CustomFormat = "HH':'mm':'ss"
        Me.dtTimeplanTimeStart.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.dtTimeplanTimeStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtTimeplanTimeStart.Location = New System.Drawing.Point(39, 7)
        Me.dtTimeplanTimeStart.Name = "dtTimeplanTimeStart"
        Me.dtTimeplanTimeStart.Size = New System.Drawing.Size(63, 24)
        Me.dtTimeplanTimeStart.TabIndex = 80
        Me.dtTimeplanTimeStart.Value = New Date(2000, 1, 1, 0, 0, 0, 0)
        '
        'chkTimeplanDaySo
        '
        Me.chkTimeplanDaySo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkTimeplanDaySo.Location = New System.Drawing.Point(158, 48)
        Me.chkTimeplanDaySo.Name = "chkTimeplanDaySo"
        Me.chkTimeplanDaySo.Size = New System.Drawing.Size(19, 15)
        Me.chkTimeplanDaySo.TabIndex = 160
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label17.Location = New System.Drawing.Point(161, 34)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(23, 18)
        Me.Label17.Text = "So"
        '
        'chkTimeplanDaySa
        '
        Me.chkTimeplanDaySa.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkTimeplanDaySa.Location = New System.Drawing.Point(138, 48)
        Me.chkTimeplanDaySa.Name = "chkTimeplanDaySa"
        Me.chkTimeplanDaySa.Size = New System.Drawing.Size(19, 15)
        Me.chkTimeplanDaySa.TabIndex = 150
        '
        'chkTimeplanDayFr
        '
        Me.chkTimeplanDayFr.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkTimeplanDayFr.Location = New System.Drawing.Point(118, 48)
        Me.chkTimeplanDayFr.Name = "chkTimeplanDayFr"
        Me.chkTimeplanDayFr.Size = New System.Drawing.Size(19, 15)
        Me.chkTimeplanDayFr.TabIndex = 140
        '
        'chkTimeplanDayTh
        '
        Me.chkTimeplanDayTh.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkTimeplanDayTh.Location = New System.Drawing.Point(98, 48)
        Me.chkTimeplanDayTh.Name = "chkTimeplanDayTh"
        Me.chkTimeplanDayTh.Size = New System.Drawing.Size(19, 15)
        Me.chkTimeplanDayTh.TabIndex = 130
        '
        'chkTimeplanDayWe
        '
        Me.chkTimeplanDayWe.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkTimeplanDayWe.Location = New System.Drawing.Point(78, 48)
        Me.chkTimeplanDayWe.Name = "chkTimeplanDayWe"
        Me.chkTimeplanDayWe.Size = New System.Drawing.Size(19, 15)
        Me.chkTimeplanDayWe.TabIndex = 120
        '
        'chkTimeplanDayTu
        '
        Me.chkTimeplanDayTu.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkTimeplanDayTu.Location = New System.Drawing.Point(58, 48)
        Me.chkTimeplanDayTu.Name = "chkTimeplanDayTu"
        Me.chkTimeplanDayTu.Size = New System.Drawing.Size(19, 15)
        Me.chkTimeplanDayTu.TabIndex = 110
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label15.Location = New System.Drawing.Point(140, 34)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(23, 18)
        Me.Label15.Text = "Sa"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label14.Location = New System.Drawing.Point(121, 34)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(23, 18)
        Me.Label14.Text = "Fr"
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label12.Location = New System.Drawing.Point(100, 34)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(23, 18)
        Me.Label12.Text = "Th"
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label10.Location = New System.Drawing.Point(79, 34)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(23, 18)
        Me.Label10.Text = "We"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.Location = New System.Drawing.Point(60, 34)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(23, 18)
        Me.Label9.Text = "Tu"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label8.Location = New System.Drawing.Point(112, 10)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(27, 18)
        Me.Label8.Text = "End"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label7.Location = New System.Drawing.Point(8, 10)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(33, 18)
        Me.Label7.Text = "Start"
        '
        'chkTimeplanDayMo
        '
        Me.chkTimeplanDayMo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkTimeplanDayMo.Location = New System.Drawing.Point(38, 48)
        Me.chkTimeplanDayMo.Name = "chkTimeplanDayMo"
        Me.chkTimeplanDayMo.Size = New System.Drawing.Size(19, 15)
        Me.chkTimeplanDayMo.TabIndex = 100
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.Location = New System.Drawing.Point(39, 34)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(23, 18)
        Me.Label6.Text = "Mo"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rdExecuteSwitchRadioToggle)
        Me.Panel1.Controls.Add(Me.rdExecuteSwitchRadioOff)
        Me.Panel1.Controls.Add(Me.rdExecuteSwitchRadioOn)
        Me.Panel1.Location = New System.Drawing.Point(131, 705)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(95, 17)
        '
        'rdExecuteSwitchRadioToggle
        '
        Me.rdExecuteSwitchRadioToggle.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.rdExecuteSwitchRadioToggle.Location = New System.Drawing.Point(66, 0)
        Me.rdExecuteSwitchRadioToggle.Name = "rdExecuteSwitchRadioToggle"
        Me.rdExecuteSwitchRadioToggle.Size = New System.Drawing.Size(23, 19)
        Me.rdExecuteSwitchRadioToggle.TabIndex = 846
        '
        'rdExecuteSwitchRadioOff
        '
        Me.rdExecuteSwitchRadioOff.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.rdExecuteSwitchRadioOff.Location = New System.Drawing.Point(32, 0)
        Me.rdExecuteSwitchRadioOff.Name = "rdExecuteSwitchRadioOff"
        Me.rdExecuteSwitchRadioOff.Size = New System.Drawing.Size(23, 19)
        Me.rdExecuteSwitchRadioOff.TabIndex = 845
        '
        'rdExecuteSwitchRadioOn
        '
        Me.rdExecuteSwitchRadioOn.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.rdExecuteSwitchRadioOn.Location = New System.Drawing.Point(0, 0)
        Me.rdExecuteSwitchRadioOn.Name = "rdExecuteSwitchRadioOn"
        Me.rdExecuteSwitchRadioOn.Size = New System.Drawing.Size(23, 19)
        Me.rdExecuteSwitchRadioOn.TabIndex = 844
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rdExecuteSwitchGPRSToggle)
        Me.Panel2.Controls.Add(Me.rdExecuteSwitchGPRSOff)
        Me.Panel2.Controls.Add(Me.rdExecuteSwitchGPRSOn)
        Me.Panel2.Location = New System.Drawing.Point(131, 723)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(95, 17)
        '
        'rdExecuteSwitchGPRSToggle
        '
        Me.rdExecuteSwitchGPRSToggle.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.rdExecuteSwitchGPRSToggle.Location = New System.Drawing.Point(66, 0)
        Me.rdExecuteSwitchGPRSToggle.Name = "rdExecuteSwitchGPRSToggle"
        Me.rdExecuteSwitchGPRSToggle.Size = New System.Drawing.Size(23, 19)
        Me.rdExecuteSwitchGPRSToggle.TabIndex = 849
        '
        'rdExecuteSwitchGPRSOff
        '
        Me.rdExecuteSwitchGPRSOff.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.rdExecuteSwitchGPRSOff.Location = New System.Drawing.Point(32, 0)
        Me.rdExecuteSwitchGPRSOff.Name = "rdExecuteSwitchGPRSOff"
        Me.rdExecuteSwitchGPRSOff.Size = New System.Drawing.Size(23, 19)
        Me.rdExecuteSwitchGPRSOff.TabIndex = 848
        '
        'rdExecuteSwitchGPRSOn
        '
        Me.rdExecuteSwitchGPRSOn.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.rdExecuteSwitchGPRSOn.Location = New System.Drawing.Point(0, 0)
        Me.rdExecuteSwitchGPRSOn.Name = "rdExecuteSwitchGPRSOn"
        Me.rdExecuteSwitchGPRSOn.Size = New System.Drawing.Size(23, 19)
        Me.rdExecuteSwitchGPRSOn.TabIndex = 847
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.rdExecuteSwitchWlanToggle)
        Me.Panel3.Controls.Add(Me.rdExecuteSwitchWlanOff)
        Me.Panel3.Controls.Add(Me.rdExecuteSwitchWlanOn)
        Me.Panel3.Location = New System.Drawing.Point(131, 741)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(95, 17)
        '
        'rdExecuteSwitchWlanToggle
        '
        Me.rdExecuteSwitchWlanToggle.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.rdExecuteSwitchWlanToggle.Location = New System.Drawing.Point(66, 0)
        Me.rdExecuteSwitchWlanToggle.Name = "rdExecuteSwitchWlanToggle"
        Me.rdExecuteSwitchWlanToggle.Size = New System.Drawing.Size(23, 19)
        Me.rdExecuteSwitchWlanToggle.TabIndex = 849
        '
        'rdExecuteSwitchWlanOff
        '
        Me.rdExecuteSwitchWlanOff.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.rdExecuteSwitchWlanOff.Location = New System.Drawing.Point(32, 0)
        Me.rdExecuteSwitchWlanOff.Name = "rdExecuteSwitchWlanOff"
        Me.rdExecuteSwitchWlanOff.Size = New System.Drawing.Size(23, 19)
        Me.rdExecuteSwitchWlanOff.TabIndex = 848
        '
        'rdExecuteSwitchWlanOn
        '
        Me.rdExecuteSwitchWlanOn.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.rdExecuteSwitchWlanOn.Location = New System.Drawing.Point(0, 0)
        Me.rdExecuteSwitchWlanOn.Name = "rdExecuteSwitchWlanOn"
        Me.rdExecuteSwitchWlanOn.Size = New System.Drawing.Size(23, 19)
        Me.rdExecuteSwitchWlanOn.TabIndex = 847
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.rdExecuteSwitchBluetoothToggle)
        Me.Panel4.Controls.Add(Me.rdExecuteSwitchBluetoothOff)
        Me.Panel4.Controls.Add(Me.rdExecuteSwitchBluetoothOn)
        Me.Panel4.Location = New System.Drawing.Point(131, 759)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(95, 17)
        '
        'rdExecuteSwitchBluetoothToggle
        '
        Me.rdExecuteSwitchBluetoothToggle.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.rdExecuteSwitchBluetoothToggle.Location = New System.Drawing.Point(66, 0)
        Me.rdExecuteSwitchBluetoothToggle.Name = "rdExecuteSwitchBluetoothToggle"
        Me.rdExecuteSwitchBluetoothToggle.Size = New System.Drawing.Size(23, 19)
        Me.rdExecuteSwitchBluetoothToggle.TabIndex = 849
        '
        'rdExecuteSwitchBluetoothOff
        '
        Me.rdExecuteSwitchBluetoothOff.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.rdExecuteSwitchBluetoothOff.Location = New System.Drawing.Point(32, 0)
        Me.rdExecuteSwitchBluetoothOff.Name = "rdExecuteSwitchBluetoothOff"
        Me.rdExecuteSwitchBluetoothOff.Size = New System.Drawing.Size(23, 19)
        Me.rdExecuteSwitchBluetoothOff.TabIndex = 848
        '
        'rdExecuteSwitchBluetoothOn
        '
        Me.rdExecuteSwitchBluetoothOn.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.rdExecuteSwitchBluetoothOn.Location = New System.Drawing.Point(0, 0)
        Me.rdExecuteSwitchBluetoothOn.Name = "rdExecuteSwitchBluetoothOn"
        Me.rdExecuteSwitchBluetoothOn.Size = New System.Drawing.Size(23, 19)
        Me.rdExecuteSwitchBluetoothOn.TabIndex = 847
        '
        'chkScanNetworkConnectionSpecStrict
        '
        Me.chkScanNetworkConnectionSpecStrict.Location = New System.Drawing.Point(208, 186)
        Me.chkScanNetworkConnectionSpecStrict.Name = "chkScanNetworkConnectionSpecStrict"
        Me.chkScanNetworkConnectionSpecStrict.Size = New System.Drawing.Size(19, 19)
        Me.chkScanNetworkConnectionSpecStrict.TabIndex = 220
        '
        'cbScanNetworkConnection
        '
        Me.cbScanNetworkConnection.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.cbScanNetworkConnection.Location = New System.Drawing.Point(87, 166)
        Me.cbScanNetworkConnection.Name = "cbScanNetworkConnection"
        Me.cbScanNetworkConnection.Size = New System.Drawing.Size(140, 20)
        Me.cbScanNetworkConnection.TabIndex = 210
        '
        'Label30
        '
        Me.Label30.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label30.Location = New System.Drawing.Point(0, 212)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(144, 20)
        Me.Label30.Text = "Impossible Conn. Recheck"
        '
        'Label42
        '
        Me.Label42.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label42.Location = New System.Drawing.Point(0, 168)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(87, 16)
        Me.Label42.Text = "Connection"
        '
        'tbScanNetworkConnectionServer
        '
        Me.tbScanNetworkConnectionServer.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbScanNetworkConnectionServer.Location = New System.Drawing.Point(87, 140)
        Me.tbScanNetworkConnectionServer.Name = "tbScanNetworkConnectionServer"
        Me.tbScanNetworkConnectionServer.Size = New System.Drawing.Size(140, 25)
        Me.tbScanNetworkConnectionServer.TabIndex = 200
        '
        'Label44
        '
        Me.Label44.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label44.Location = New System.Drawing.Point(0, 143)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(86, 18)
        Me.Label44.Text = "Server address"
        '
        'Label45
        '
        Me.Label45.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label45.Location = New System.Drawing.Point(177, 187)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(34, 20)
        Me.Label45.Text = "Strict"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Segoe Condensed", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(91, 24)
        Me.Label5.Text = "Profile Name"
        '
        'chkScanPowerHeartbeatActive
        '
        Me.chkScanPowerHeartbeatActive.Location = New System.Drawing.Point(122, 241)
        Me.chkScanPowerHeartbeatActive.Name = "chkScanPowerHeartbeatActive"
        Me.chkScanPowerHeartbeatActive.Size = New System.Drawing.Size(19, 19)
        Me.chkScanPowerHeartbeatActive.TabIndex = 236
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label18.Location = New System.Drawing.Point(0, 243)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(105, 20)
        Me.Label18.Text = "Power Heartbeat"
        '
        'chkScanImapIdleEmailEXISTSReset
        '
        Me.chkScanImapIdleEmailEXISTSReset.Location = New System.Drawing.Point(206, 329)
        Me.chkScanImapIdleEmailEXISTSReset.Name = "chkScanImapIdleEmailEXISTSReset"
        Me.chkScanImapIdleEmailEXISTSReset.Size = New System.Drawing.Size(19, 19)
        Me.chkScanImapIdleEmailEXISTSReset.TabIndex = 713
        '
        'Label46
        '
        Me.Label46.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label46.Location = New System.Drawing.Point(-2, 329)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(223, 17)
        Me.Label46.Text = "Reset emails(EXISTS) on every timeplan"
        '
        'lstTimePlanCheck
        '
        Me.lstTimePlanCheck.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lstTimePlanCheck.Location = New System.Drawing.Point(2, 55)
        Me.lstTimePlanCheck.Name = "lstTimePlanCheck"
        Me.lstTimePlanCheck.Size = New System.Drawing.Size(225, 25)
        Me.lstTimePlanCheck.TabIndex = 40
        '
        'nudScanNetworkConnectionRefresh
        '
        Me.nudScanNetworkConnectionRefresh.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.nudScanNetworkConnectionRefresh.Location = New System.Drawing.Point(145, 211)
        Me.nudScanNetworkConnectionRefresh.Name = "nudScanNetworkConnectionRefresh"
        Me.nudScanNetworkConnectionRefresh.Size = New System.Drawing.Size(57, 25)
        Me.nudScanNetworkConnectionRefresh.TabIndex = 230
        Me.nudScanNetworkConnectionRefresh.Text = "30"
        '
        'nudScanPowerHeartbeat
        '
        Me.nudScanPowerHeartbeat.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.nudScanPowerHeartbeat.Location = New System.Drawing.Point(145, 239)
        Me.nudScanPowerHeartbeat.Name = "nudScanPowerHeartbeat"
        Me.nudScanPowerHeartbeat.Size = New System.Drawing.Size(57, 25)
        Me.nudScanPowerHeartbeat.TabIndex = 238
        Me.nudScanPowerHeartbeat.Text = "300"
        '
        'lstScanImapIdle
        '
        Me.lstScanImapIdle.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lstScanImapIdle.Location = New System.Drawing.Point(3, 305)
        Me.lstScanImapIdle.Name = "lstScanImapIdle"
        Me.lstScanImapIdle.Size = New System.Drawing.Size(86, 25)
        Me.lstScanImapIdle.TabIndex = 250
        '
        'lstMailboxes
        '
        Me.lstMailboxes.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lstMailboxes.Location = New System.Drawing.Point(134, 305)
        Me.lstMailboxes.Name = "lstMailboxes"
        Me.lstMailboxes.Size = New System.Drawing.Size(89, 25)
        Me.lstMailboxes.TabIndex = 280
        '
        'nudScanWheelTime
        '
        Me.nudScanWheelTime.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.nudScanWheelTime.Location = New System.Drawing.Point(147, 353)
        Me.nudScanWheelTime.Name = "nudScanWheelTime"
        Me.nudScanWheelTime.Size = New System.Drawing.Size(79, 25)
        Me.nudScanWheelTime.TabIndex = 300
        Me.nudScanWheelTime.Text = "300"
        '
        'lstExecutePollMailboxes
        '
        Me.lstExecutePollMailboxes.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lstExecutePollMailboxes.Location = New System.Drawing.Point(2, 596)
        Me.lstExecutePollMailboxes.Name = "lstExecutePollMailboxes"
        Me.lstExecutePollMailboxes.Size = New System.Drawing.Size(86, 25)
        Me.lstExecutePollMailboxes.TabIndex = 400
        '
        'tbSchedulerServiceName
        '
        Me.tbSchedulerServiceName.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbSchedulerServiceName.Location = New System.Drawing.Point(108, 0)
        Me.tbSchedulerServiceName.Name = "tbSchedulerServiceName"
        Me.tbSchedulerServiceName.Size = New System.Drawing.Size(119, 25)
        Me.tbSchedulerServiceName.TabIndex = 756
        Me.tbSchedulerServiceName.Text = "Sched_"
        '
        'lstPollMailboxes
        '
        Me.lstPollMailboxes.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lstPollMailboxes.Location = New System.Drawing.Point(137, 596)
        Me.lstPollMailboxes.Name = "lstPollMailboxes"
        Me.lstPollMailboxes.Size = New System.Drawing.Size(89, 25)
        Me.lstPollMailboxes.TabIndex = 430
        '
        'chkScanNetworkConnectionActive
        '
        Me.chkScanNetworkConnectionActive.Location = New System.Drawing.Point(119, 120)
        Me.chkScanNetworkConnectionActive.Name = "chkScanNetworkConnectionActive"
        Me.chkScanNetworkConnectionActive.Size = New System.Drawing.Size(19, 19)
        Me.chkScanNetworkConnectionActive.TabIndex = 799
        '
        'Label43
        '
        Me.Label43.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label43.Location = New System.Drawing.Point(0, 122)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(122, 18)
        Me.Label43.Text = "Network Connection"
        '
        'chkScanNetworkConnectionSpecAlternative
        '
        Me.chkScanNetworkConnectionSpecAlternative.Location = New System.Drawing.Point(164, 186)
        Me.chkScanNetworkConnectionSpecAlternative.Name = "chkScanNetworkConnectionSpecAlternative"
        Me.chkScanNetworkConnectionSpecAlternative.Size = New System.Drawing.Size(19, 19)
        Me.chkScanNetworkConnectionSpecAlternative.TabIndex = 215
        '
        'Label49
        '
        Me.Label49.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label49.Location = New System.Drawing.Point(0, 187)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(177, 17)
        Me.Label49.Text = "Use Connection: Try Alternative"
        '
        'SettingsScheduler
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(131.0!, 131.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(230, 266)
        Me.Controls.Add(Me.chkScanNetworkConnectionSpecAlternative)
        Me.Controls.Add(Me.Label49)
        Me.Controls.Add(Me.nudScanWheelTime)
        Me.Controls.Add(Me.chkScanImapIdleEmailEXISTSReset)
        Me.Controls.Add(Me.paTimePlan)
        Me.Controls.Add(Me.cbScanNetworkConnection)
        Me.Controls.Add(Me.nudScanNetworkConnectionRefresh)
        Me.Controls.Add(Me.tbScanNetworkConnectionServer)
        Me.Controls.Add(Me.chkScanNetworkConnectionActive)
        Me.Controls.Add(Me.Label43)
        Me.Controls.Add(Me.chkSchedulerServiceActive)
        Me.Controls.Add(Me.tbSchedulerServiceName)
        Me.Controls.Add(Me.Label46)
        Me.Controls.Add(Me.chkScanPowerHeartbeatActive)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.chkExecutePollMailboxActive)
        Me.Controls.Add(Me.chkScanWheelTimeActive)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.chkScanNetworkConnectionSpecStrict)
        Me.Controls.Add(Me.Label45)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.tbExecutePlaySound)
        Me.Controls.Add(Me.tbExecuteKill)
        Me.Controls.Add(Me.tbExecuteCmd)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label44)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label42)
        Me.Controls.Add(Me.chkScanImapIdleActive)
        Me.Controls.Add(Me.chkExecuteSwitchBluetoothActive)
        Me.Controls.Add(Me.chkExecuteSwitchWlanActive)
        Me.Controls.Add(Me.chkExecuteSwitchGPRSActive)
        Me.Controls.Add(Me.chkExecuteSwitchRadioActive)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.chkExecutePlaySoundActive)
        Me.Controls.Add(Me.chkExecuteKillActive)
        Me.Controls.Add(Me.chkExecuteCmdActive)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.chkTimePlanActive)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.chkScanApplNotRunningActive)
        Me.Controls.Add(Me.chkScanApplRunningActive)
        Me.Controls.Add(Me.chkScanFileNotExistActive)
        Me.Controls.Add(Me.chkScanFileExistActive)
        Me.Controls.Add(Me.tbScanApplNotRunning)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.tbScanApplRunning)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.tbScanFileNotExist)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.tbScanFileExist)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.lstTimePlanCheck)
        Me.Controls.Add(Me.nudScanPowerHeartbeat)
        Me.Controls.Add(Me.lstScanImapIdle)
        Me.Controls.Add(Me.lstMailboxes)
        Me.Controls.Add(Me.lstExecutePollMailboxes)
        Me.Controls.Add(Me.lstPollMailboxes)
        Me.KeyPreview = True
        Me.Menu = Me.mainMenu1
        Me.Name = "SettingsScheduler"
        Me.Text = "Scheduler Settings"
        Me.TopMost = True
        Me.paTimePlan.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
