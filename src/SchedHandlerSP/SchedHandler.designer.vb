<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SchedHandler
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.miExit = New System.Windows.Forms.MenuItem
        Me.miMenuMain = New System.Windows.Forms.MenuItem
        Me.miImapIdleMailboxNew = New System.Windows.Forms.MenuItem
        Me.btnEdit = New System.Windows.Forms.MenuItem
        Me.btnDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.miSchedulerProfileNew = New System.Windows.Forms.MenuItem
        Me.btnSchedEdit = New System.Windows.Forms.MenuItem
        Me.btnSchedDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.miLogscreenSize = New System.Windows.Forms.MenuItem
        Me.miLogScreenUpdate = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.miServiceAutostart = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.miServiceStatus = New System.Windows.Forms.MenuItem
        Me.miServiceStart = New System.Windows.Forms.MenuItem
        Me.miServiceStop = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkTracingBasic = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.tbLog = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.chktbLogUpdate = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.tbLogToFileName = New System.Windows.Forms.TextBox
        Me.chkAutoStartUp = New System.Windows.Forms.CheckBox
        Me.lstSchedPlans = New System.Windows.Forms.ComboBox
        Me.lstMailboxes = New System.Windows.Forms.ComboBox
        Me.nudPort = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.btnLog = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.miExit)
        Me.mainMenu1.MenuItems.Add(Me.miMenuMain)
        '
        'miExit
        '
        Me.miExit.Text = "Exit"
        '
        'miMenuMain
        '
        Me.miMenuMain.MenuItems.Add(Me.miImapIdleMailboxNew)
        Me.miMenuMain.MenuItems.Add(Me.btnEdit)
        Me.miMenuMain.MenuItems.Add(Me.btnDelete)
        Me.miMenuMain.MenuItems.Add(Me.MenuItem4)
        Me.miMenuMain.MenuItems.Add(Me.miSchedulerProfileNew)
        Me.miMenuMain.MenuItems.Add(Me.btnSchedEdit)
        Me.miMenuMain.MenuItems.Add(Me.btnSchedDelete)
        Me.miMenuMain.MenuItems.Add(Me.MenuItem3)
        Me.miMenuMain.MenuItems.Add(Me.miLogscreenSize)
        Me.miMenuMain.MenuItems.Add(Me.miLogScreenUpdate)
        Me.miMenuMain.MenuItems.Add(Me.MenuItem2)
        Me.miMenuMain.MenuItems.Add(Me.miServiceAutostart)
        Me.miMenuMain.MenuItems.Add(Me.MenuItem1)
        Me.miMenuMain.MenuItems.Add(Me.miServiceStatus)
        Me.miMenuMain.MenuItems.Add(Me.miServiceStart)
        Me.miMenuMain.MenuItems.Add(Me.miServiceStop)
        Me.miMenuMain.Text = "Menu"
        '
        'miImapIdleMailboxNew
        '
        Me.miImapIdleMailboxNew.Text = "Add Imap Idle Mailbox"
        '
        'btnEdit
        '
        Me.btnEdit.Text = "Edit Imap Idle Mailbox"
        '
        'btnDelete
        '
        Me.btnDelete.Text = "Delete Imap Idle Mailbox"
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "-"
        '
        'miSchedulerProfileNew
        '
        Me.miSchedulerProfileNew.Text = "Add Scheduler Profile"
        '
        'btnSchedEdit
        '
        Me.btnSchedEdit.Text = "Edit Scheduler Profile"
        '
        'btnSchedDelete
        '
        Me.btnSchedDelete.Text = "Delete Scheduler Profile"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'miLogscreenSize
        '
        Me.miLogscreenSize.Text = "Log Maximized"
        '
        'miLogScreenUpdate
        '
        Me.miLogScreenUpdate.Text = "Log AutoUpdate"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "-"
        '
        'miServiceAutostart
        '
        Me.miServiceAutostart.Text = "Autostart Service"
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "-"
        '
        'miServiceStatus
        '
        Me.miServiceStatus.Text = "Status Service"
        '
        'miServiceStart
        '
        Me.miServiceStart.Text = "Start Service"
        '
        'miServiceStop
        '
        Me.miServiceStop.Text = "Stop Service"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Segoe Condensed", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(0, 85)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(181, 26)
        Me.Label1.Text = "Imap Idle Mailboxes"
        '
        'chkTracingBasic
        '
        Me.chkTracingBasic.Location = New System.Drawing.Point(67, 168)
        Me.chkTracingBasic.Name = "chkTracingBasic"
        Me.chkTracingBasic.Size = New System.Drawing.Size(19, 19)
        Me.chkTracingBasic.TabIndex = 80
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.Location = New System.Drawing.Point(0, 194)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(153, 19)
        Me.Label2.Text = "Status-Port for Tracer "
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.Location = New System.Drawing.Point(0, 168)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(74, 17)
        Me.Label9.Text = "Trace file"
        '
        'tbLog
        '
        Me.tbLog.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.tbLog.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbLog.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.tbLog.Location = New System.Drawing.Point(3, 234)
        Me.tbLog.MaxLength = 65535
        Me.tbLog.Multiline = True
        Me.tbLog.Name = "tbLog"
        Me.tbLog.Size = New System.Drawing.Size(225, 32)
        Me.tbLog.TabIndex = 70
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.Location = New System.Drawing.Point(58, 27)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(109, 17)
        Me.Label5.Text = "Auto update"
        Me.Label5.Visible = False
        '
        'chktbLogUpdate
        '
        Me.chktbLogUpdate.Checked = True
        Me.chktbLogUpdate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chktbLogUpdate.Location = New System.Drawing.Point(40, 25)
        Me.chktbLogUpdate.Name = "chktbLogUpdate"
        Me.chktbLogUpdate.Size = New System.Drawing.Size(19, 19)
        Me.chktbLogUpdate.TabIndex = 50
        Me.chktbLogUpdate.Visible = False
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Segoe Condensed", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(160, 23)
        Me.Label4.Text = "Scheduler Profiles"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.Location = New System.Drawing.Point(182, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(46, 20)
        Me.Label6.Text = "v1.01"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label6.Visible = False
        '
        'tbLogToFileName
        '
        Me.tbLogToFileName.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbLogToFileName.Location = New System.Drawing.Point(87, 166)
        Me.tbLogToFileName.Name = "tbLogToFileName"
        Me.tbLogToFileName.Size = New System.Drawing.Size(141, 25)
        Me.tbLogToFileName.TabIndex = 90
        Me.tbLogToFileName.Text = "\Storage Card\SchedTracer.txt"
        '
        'chkAutoStartUp
        '
        Me.chkAutoStartUp.Location = New System.Drawing.Point(148, 47)
        Me.chkAutoStartUp.Name = "chkAutoStartUp"
        Me.chkAutoStartUp.Size = New System.Drawing.Size(19, 19)
        Me.chkAutoStartUp.TabIndex = 10
        Me.chkAutoStartUp.Visible = False
        '
        'lstSchedPlans
        '
        Me.lstSchedPlans.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lstSchedPlans.Location = New System.Drawing.Point(3, 19)
        Me.lstSchedPlans.Name = "lstSchedPlans"
        Me.lstSchedPlans.Size = New System.Drawing.Size(225, 25)
        Me.lstSchedPlans.TabIndex = 110
        '
        'lstMailboxes
        '
        Me.lstMailboxes.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lstMailboxes.Location = New System.Drawing.Point(3, 106)
        Me.lstMailboxes.Name = "lstMailboxes"
        Me.lstMailboxes.Size = New System.Drawing.Size(225, 25)
        Me.lstMailboxes.TabIndex = 150
        '
        'nudPort
        '
        Me.nudPort.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.nudPort.Location = New System.Drawing.Point(175, 193)
        Me.nudPort.Name = "nudPort"
        Me.nudPort.Size = New System.Drawing.Size(53, 25)
        Me.nudPort.TabIndex = 100
        Me.nudPort.Text = "51982"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label7.Location = New System.Drawing.Point(33, 47)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(125, 23)
        Me.Label7.Text = "Service Autostart"
        Me.Label7.Visible = False
        '
        'btnLog
        '
        Me.btnLog.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.btnLog.Location = New System.Drawing.Point(0, 215)
        Me.btnLog.Name = "btnLog"
        Me.btnLog.Size = New System.Drawing.Size(228, 19)
        Me.btnLog.Text = "Log Screen (min.)"
        '
        'SchedHandler
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(131.0!, 131.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 266)
        Me.Controls.Add(Me.nudPort)
        Me.Controls.Add(Me.tbLog)
        Me.Controls.Add(Me.btnLog)
        Me.Controls.Add(Me.chkTracingBasic)
        Me.Controls.Add(Me.lstSchedPlans)
        Me.Controls.Add(Me.tbLogToFileName)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkAutoStartUp)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.chktbLogUpdate)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstMailboxes)
        Me.Menu = Me.mainMenu1
        Me.Name = "SchedHandler"
        Me.Text = "SchedHandler v.1.00"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkTracingBasic As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbLog As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chktbLogUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbLogToFileName As System.Windows.Forms.TextBox
    Friend WithEvents chkAutoStartUp As System.Windows.Forms.CheckBox
    Friend WithEvents miExit As System.Windows.Forms.MenuItem
    Friend WithEvents miMenuMain As System.Windows.Forms.MenuItem
    Friend WithEvents miServiceStart As System.Windows.Forms.MenuItem
    Friend WithEvents miServiceStop As System.Windows.Forms.MenuItem
    Friend WithEvents miServiceStatus As System.Windows.Forms.MenuItem
    Friend WithEvents miLogscreenSize As System.Windows.Forms.MenuItem
    Friend WithEvents miSchedulerProfileNew As System.Windows.Forms.MenuItem
    Friend WithEvents miImapIdleMailboxNew As System.Windows.Forms.MenuItem
    Friend WithEvents miServiceAutostart As System.Windows.Forms.MenuItem
    Friend WithEvents miLogScreenUpdate As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents lstSchedPlans As System.Windows.Forms.ComboBox
    Friend WithEvents lstMailboxes As System.Windows.Forms.ComboBox
    Friend WithEvents btnEdit As System.Windows.Forms.MenuItem
    Friend WithEvents btnDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents btnSchedEdit As System.Windows.Forms.MenuItem
    Friend WithEvents btnSchedDelete As System.Windows.Forms.MenuItem
    Friend WithEvents nudPort As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnLog As System.Windows.Forms.Label
End Class
