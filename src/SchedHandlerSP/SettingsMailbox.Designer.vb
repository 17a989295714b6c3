<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsMailbox
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.miMailboxCancel = New System.Windows.Forms.MenuItem()
        Me.miMailboxOK = New System.Windows.Forms.MenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbUserName = New System.Windows.Forms.TextBox()
        Me.tbPassword = New System.Windows.Forms.TextBox()
        Me.tbServer = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbBoxName = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkSaveSettings = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkSSL = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.chkTLS = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.chkBoxActiveIdle = New System.Windows.Forms.CheckBox()
        Me.tbBoxFolder = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.nudRefreshSocketRead = New System.Windows.Forms.TextBox()
        Me.nudRefreshSocketReset = New System.Windows.Forms.TextBox()
        Me.nudPort = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.miMailboxCancel)
        Me.mainMenu1.MenuItems.Add(Me.miMailboxOK)
        '
        'miMailboxCancel
        '
        Me.miMailboxCancel.Text = "Cancel"
        '
        'miMailboxOK
        '
        Me.miMailboxOK.Text = "Save"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(1, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 20)
        Me.Label1.Text = "User"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.Location = New System.Drawing.Point(1, 107)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 20)
        Me.Label2.Text = "Pwd"
        '
        'tbUserName
        '
        Me.tbUserName.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbUserName.Location = New System.Drawing.Point(63, 79)
        Me.tbUserName.Name = "tbUserName"
        Me.tbUserName.Size = New System.Drawing.Size(172, 25)
        Me.tbUserName.TabIndex = 40
        Me.tbUserName.Text = "@.com"
        '
        'tbPassword
        '
        Me.tbPassword.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbPassword.Location = New System.Drawing.Point(63, 106)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbPassword.Size = New System.Drawing.Size(84, 25)
        Me.tbPassword.TabIndex = 50
        '
        'tbServer
        '
        Me.tbServer.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbServer.Location = New System.Drawing.Point(63, 133)
        Me.tbServer.Name = "tbServer"
        Me.tbServer.Size = New System.Drawing.Size(172, 25)
        Me.tbServer.TabIndex = 70
        Me.tbServer.Text = ".com"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.Location = New System.Drawing.Point(1, 134)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 20)
        Me.Label3.Text = "Server"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.Location = New System.Drawing.Point(1, 188)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 20)
        Me.Label4.Text = "Port"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.Location = New System.Drawing.Point(1, 209)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 34)
        Me.Label5.Text = "Reset Socket"
        '
        'tbBoxName
        '
        Me.tbBoxName.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbBoxName.Location = New System.Drawing.Point(63, 52)
        Me.tbBoxName.Name = "tbBoxName"
        Me.tbBoxName.Size = New System.Drawing.Size(172, 25)
        Me.tbBoxName.TabIndex = 30
        Me.tbBoxName.Text = "ImapIdle_"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.Location = New System.Drawing.Point(1, 53)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 20)
        Me.Label6.Text = "Mailbox"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label8.Location = New System.Drawing.Point(0, 3)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 16)
        Me.Label8.Text = "Connection"
        Me.Label8.Visible = False
        '
        'chkSaveSettings
        '
        Me.chkSaveSettings.Checked = True
        Me.chkSaveSettings.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSaveSettings.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkSaveSettings.Location = New System.Drawing.Point(216, 110)
        Me.chkSaveSettings.Name = "chkSaveSettings"
        Me.chkSaveSettings.Size = New System.Drawing.Size(19, 19)
        Me.chkSaveSettings.TabIndex = 60
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.Location = New System.Drawing.Point(146, 109)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 19)
        Me.Label9.Text = "Save Pwd"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label7.Location = New System.Drawing.Point(181, 189)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(37, 21)
        Me.Label7.Text = "SSL"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkSSL
        '
        Me.chkSSL.Checked = True
        Me.chkSSL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSSL.Location = New System.Drawing.Point(216, 190)
        Me.chkSSL.Name = "chkSSL"
        Me.chkSSL.Size = New System.Drawing.Size(19, 19)
        Me.chkSSL.TabIndex = 100
        '
        'CheckBox1
        '
        Me.CheckBox1.Enabled = False
        Me.CheckBox1.Location = New System.Drawing.Point(136, 133)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(19, 19)
        Me.CheckBox1.TabIndex = 8
        Me.CheckBox1.Visible = False
        '
        'chkTLS
        '
        Me.chkTLS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkTLS.Enabled = False
        Me.chkTLS.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkTLS.Location = New System.Drawing.Point(113, 135)
        Me.chkTLS.Name = "chkTLS"
        Me.chkTLS.Size = New System.Drawing.Size(22, 16)
        Me.chkTLS.Text = "TLS"
        Me.chkTLS.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.chkTLS.Visible = False
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label10.Location = New System.Drawing.Point(134, 209)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(52, 34)
        Me.Label10.Text = "Read Socket"
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label13.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label13.Location = New System.Drawing.Point(1, 24)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(81, 24)
        Me.Label13.Text = "Idle Active"
        '
        'chkBoxActiveIdle
        '
        Me.chkBoxActiveIdle.Checked = True
        Me.chkBoxActiveIdle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBoxActiveIdle.Location = New System.Drawing.Point(59, 25)
        Me.chkBoxActiveIdle.Name = "chkBoxActiveIdle"
        Me.chkBoxActiveIdle.Size = New System.Drawing.Size(19, 19)
        Me.chkBoxActiveIdle.TabIndex = 10
        '
        'tbBoxFolder
        '
        Me.tbBoxFolder.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbBoxFolder.Location = New System.Drawing.Point(63, 160)
        Me.tbBoxFolder.Name = "tbBoxFolder"
        Me.tbBoxFolder.Size = New System.Drawing.Size(172, 25)
        Me.tbBoxFolder.TabIndex = 80
        Me.tbBoxFolder.Text = "INBOX"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label14.Location = New System.Drawing.Point(1, 161)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(68, 20)
        Me.Label14.Text = "Folder"
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Segoe Condensed", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.Label20.Location = New System.Drawing.Point(0, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(155, 20)
        Me.Label20.Text = "Mailbox Settings"
        '
        'nudRefreshSocketRead
        '
        Me.nudRefreshSocketRead.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.nudRefreshSocketRead.Location = New System.Drawing.Point(187, 214)
        Me.nudRefreshSocketRead.Name = "nudRefreshSocketRead"
        Me.nudRefreshSocketRead.Size = New System.Drawing.Size(48, 25)
        Me.nudRefreshSocketRead.TabIndex = 120
        Me.nudRefreshSocketRead.Text = "30"
        '
        'nudRefreshSocketReset
        '
        Me.nudRefreshSocketReset.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.nudRefreshSocketReset.Location = New System.Drawing.Point(63, 214)
        Me.nudRefreshSocketReset.Name = "nudRefreshSocketReset"
        Me.nudRefreshSocketReset.Size = New System.Drawing.Size(65, 25)
        Me.nudRefreshSocketReset.TabIndex = 110
        Me.nudRefreshSocketReset.Text = "300"
        '
        'nudPort
        '
        Me.nudPort.Font = New System.Drawing.Font("Segoe Condensed", 8.0!, System.Drawing.FontStyle.Regular)
        Me.nudPort.Location = New System.Drawing.Point(63, 187)
        Me.nudPort.Name = "nudPort"
        Me.nudPort.Size = New System.Drawing.Size(65, 25)
        Me.nudPort.TabIndex = 90
        Me.nudPort.Text = "993"
        '
        'SettingsMailbox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(131.0!, 131.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 266)
        Me.Controls.Add(Me.chkBoxActiveIdle)
        Me.Controls.Add(Me.nudRefreshSocketReset)
        Me.Controls.Add(Me.nudRefreshSocketRead)
        Me.Controls.Add(Me.nudPort)
        Me.Controls.Add(Me.tbBoxName)
        Me.Controls.Add(Me.tbUserName)
        Me.Controls.Add(Me.tbPassword)
        Me.Controls.Add(Me.tbServer)
        Me.Controls.Add(Me.tbBoxFolder)
        Me.Controls.Add(Me.chkSaveSettings)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.chkSSL)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.chkTLS)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label8)
        Me.Menu = Me.mainMenu1
        Me.Name = "SettingsMailbox"
        Me.Text = "Mailbox Settings"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbUserName As System.Windows.Forms.TextBox
    Friend WithEvents tbPassword As System.Windows.Forms.TextBox
    Friend WithEvents tbServer As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbBoxName As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkSaveSettings As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkSSL As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTLS As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents chkBoxActiveIdle As System.Windows.Forms.CheckBox
    Friend WithEvents tbBoxFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents miMailboxCancel As System.Windows.Forms.MenuItem
    Friend WithEvents miMailboxOK As System.Windows.Forms.MenuItem
    Friend WithEvents nudRefreshSocketRead As System.Windows.Forms.TextBox
    Friend WithEvents nudRefreshSocketReset As System.Windows.Forms.TextBox
    Friend WithEvents nudPort As System.Windows.Forms.TextBox
End Class
