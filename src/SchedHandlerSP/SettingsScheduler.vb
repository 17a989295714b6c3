' Defines a settings form whose fields cover a scheduler service switch and name, a
' weekday-and-time plan, network-connection checks, a power heartbeat, IMAP idle and mailbox
' polling lists, and on/off/toggle switches for radio, GPRS, WLAN and Bluetooth. The constructor
' calls InitializeComponent, which creates and lays out these controls. Dispose then releases the
' component container before the base form tears down its window. Pressed_Cancel_Scheduler is the
' only public state on the form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SettingsScheduler
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The main menu is not declared WithEvents, so Handles clauses cannot bind to it directly; its
    ''' menu items are declared WithEvents separately below.
    ''' </summary>
    Private mainMenu1 As System.Windows.Forms.MainMenu
    ''' <summary>
    ''' WithEvents on these Friend fields lets Handles clauses in any part of this partial class
    ''' attach to the control's events, and other code in the same assembly can read the fields.
    ''' </summary>
    Friend WithEvents chkSchedulerServiceActive As System.Windows.Forms.CheckBox
    Friend WithEvents paTimePlan As System.Windows.Forms.Panel
    Friend WithEvents chkTimeplanDaySa As System.Windows.Forms.CheckBox
    Friend WithEvents dtTimeplanTimeStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkTimeplanDayMo As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimeplanDayTu As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimeplanDayWe As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimeplanDayTh As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimeplanDayFr As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimeplanDaySo As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents dtTimeplanTimeEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents chkScanNetworkConnectionSpecStrict As System.Windows.Forms.CheckBox
    Friend WithEvents cbScanNetworkConnection As System.Windows.Forms.ComboBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents tbScanNetworkConnectionServer As System.Windows.Forms.TextBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkScanPowerHeartbeatActive As System.Windows.Forms.CheckBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents miSchedulerSettingsCancel As System.Windows.Forms.MenuItem
    Friend WithEvents miSchedulerSettingsOK As System.Windows.Forms.MenuItem
    Friend WithEvents chkScanImapIdleEmailEXISTSReset As System.Windows.Forms.CheckBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents btnNew As System.Windows.Forms.MenuItem
    Friend WithEvents btnEdit As System.Windows.Forms.MenuItem
    Friend WithEvents btnDelete As System.Windows.Forms.MenuItem
    Friend WithEvents lstTimePlanCheck As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' These nud fields are TextBoxes, not numeric up-down controls, so their values come back as
    ''' free text and must be parsed wherever they are read.
    ''' </summary>
    Friend WithEvents nudScanNetworkConnectionRefresh As System.Windows.Forms.TextBox
    Friend WithEvents nudScanPowerHeartbeat As System.Windows.Forms.TextBox
    Friend WithEvents lstScanImapIdle As System.Windows.Forms.ComboBox
    Friend WithEvents bt_ImapIdleAdd As System.Windows.Forms.MenuItem
    Friend WithEvents bt_ImapIdleRemove As System.Windows.Forms.MenuItem
    Friend WithEvents lstMailboxes As System.Windows.Forms.ComboBox
    Friend WithEvents nudScanWheelTime As System.Windows.Forms.TextBox
    Friend WithEvents lstExecutePollMailboxes As System.Windows.Forms.ComboBox
    Friend WithEvents tbSchedulerServiceName As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem1 As MenuItem
    Friend WithEvents MenuItem2 As MenuItem
    Friend WithEvents btpbTimePlanAdd As MenuItem
    Friend WithEvents btpbTimePlanClose As MenuItem
    Friend WithEvents bt_AddPoll As MenuItem
    Friend WithEvents bt_PollRemove As MenuItem
    Friend WithEvents lstPollMailboxes As ComboBox
    Friend WithEvents chkScanNetworkConnectionActive As CheckBox
    Friend WithEvents Label43 As Label
    Friend WithEvents RadioButton1 As RadioButton
    ''' <summary>
    ''' These rdExecuteSwitch fields are CheckBoxes, not RadioButtons, so Windows Forms does not
    ''' make them mutually exclusive. More than one of On, Off and Toggle can be checked for the
    ''' same device at once.
    ''' </summary>
    Friend WithEvents rdExecuteSwitchRadioToggle As CheckBox
    Friend WithEvents rdExecuteSwitchRadioOff As CheckBox
    Friend WithEvents rdExecuteSwitchRadioOn As CheckBox
    Friend WithEvents rdExecuteSwitchGPRSToggle As CheckBox
    Friend WithEvents rdExecuteSwitchGPRSOff As CheckBox
    Friend WithEvents rdExecuteSwitchGPRSOn As CheckBox
    Friend WithEvents rdExecuteSwitchWlanToggle As CheckBox
    Friend WithEvents rdExecuteSwitchWlanOff As CheckBox
    Friend WithEvents rdExecuteSwitchWlanOn As CheckBox
    Friend WithEvents rdExecuteSwitchBluetoothToggle As CheckBox
    Friend WithEvents rdExecuteSwitchBluetoothOff As CheckBox
    Friend WithEvents rdExecuteSwitchBluetoothOn As CheckBox
    Friend WithEvents chkScanNetworkConnectionSpecAlternative As CheckBox
    Friend WithEvents Label49 As Label

    ''' <summary>
    ''' Public field that defaults to False on each new instance. Callers can read it after the form
    ''' closes.
    ''' </summary>
    Public Pressed_Cancel_Scheduler As Boolean

    ''' <summary>
    ''' Until InitializeComponent returns, every control field is Nothing, so nothing should touch
    ''' the controls before this call completes.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container can be Nothing when no designer component needed one. AndAlso skips the
        ' call in that case. When disposing is False, the call comes from finalization, and
        ' managed objects must not be touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths, so the form's window handle and child controls are
        ' still released when the container is absent.
        MyBase.Dispose(disposing)
    End Sub

End Class
