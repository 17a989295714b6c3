Partial Class SettingsScheduler
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkScanImapIdleActive As System.Windows.Forms.CheckBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents tbScanApplNotRunning As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents tbScanApplRunning As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents tbScanFileNotExist As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents tbScanFileExist As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents chkScanFileExistActive As System.Windows.Forms.CheckBox
    Friend WithEvents chkScanFileNotExistActive As System.Windows.Forms.CheckBox
    Friend WithEvents chkScanApplRunningActive As System.Windows.Forms.CheckBox
    Friend WithEvents chkScanApplNotRunningActive As System.Windows.Forms.CheckBox
    Friend WithEvents chkScanWheelTimeActive As System.Windows.Forms.CheckBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents chkTimePlanActive As System.Windows.Forms.CheckBox
    Friend WithEvents tbExecuteKill As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents tbExecuteCmd As System.Windows.Forms.TextBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbExecutePlaySound As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkExecutePollMailboxActive As System.Windows.Forms.CheckBox
    Friend WithEvents chkExecuteCmdActive As System.Windows.Forms.CheckBox
    Friend WithEvents chkExecuteKillActive As System.Windows.Forms.CheckBox
    Friend WithEvents chkExecutePlaySoundActive As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkExecuteSwitchRadioActive As System.Windows.Forms.CheckBox
    Friend WithEvents chkExecuteSwitchGPRSActive As System.Windows.Forms.CheckBox
    Friend WithEvents chkExecuteSwitchWlanActive As System.Windows.Forms.CheckBox
    Friend WithEvents chkExecuteSwitchBluetoothActive As System.Windows.Forms.CheckBox

End Class
