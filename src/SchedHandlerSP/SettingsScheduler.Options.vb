' Drives the scheduler settings form: each "Active" check box enables or disables the controls
' that belong to it, and list buttons move mailbox or time-plan entries. chkScanWheelTimeActive is
' a master switch over four scan check boxes, and each of those only updates its text box while
' the master is checked. The OK and Cancel handlers set Pressed_Cancel_Scheduler to False or True
' before closing the form, so code that reads the flag after the form closes can tell how the
' dialog was dismissed. Many handlers in the last region have empty bodies and change nothing.
Option Explicit On 
Option Strict On

Partial Public Class SettingsScheduler
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every check state change, including changes made in code, so the two mailbox lists,
    ''' both buttons and the reset option always follow the IMAP idle box together.
    ''' </summary>
    Private Sub chkScanImapIdleActive_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScanImapIdleActive.CheckStateChanged
        lstMailboxes.Enabled = chkScanImapIdleActive.Checked
        lstScanImapIdle.Enabled = chkScanImapIdleActive.Checked
        bt_ImapIdleAdd.Enabled = chkScanImapIdleActive.Checked
        bt_ImapIdleRemove.Enabled = chkScanImapIdleActive.Checked
        chkScanImapIdleEmailEXISTSReset.Enabled = chkScanImapIdleActive.Checked
    End Sub

    ''' <summary>
    ''' Acts only while the wheel-time master box is checked; when the master is unchecked the text
    ''' box keeps whatever Enabled state it last had. For example, with master on and this box
    ''' checked the text box is enabled, and unchecking the master later disables this check box but
    ''' leaves tbScanFileExist enabled.
    ''' </summary>
    Private Sub chkScanFileExistActive_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScanFileExistActive.CheckStateChanged
        If chkScanWheelTimeActive.Checked = True Then
            tbScanFileExist.Enabled = chkScanFileExistActive.Checked
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the file-exist box: the text box changes only while chkScanWheelTimeActive is
    ''' checked.
    ''' </summary>
    Private Sub chkScanFileNotExistActive_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScanFileNotExistActive.CheckStateChanged
        If chkScanWheelTimeActive.Checked = True Then
            tbScanFileNotExist.Enabled = chkScanFileNotExistActive.Checked
        End If
    End Sub

    ''' <summary>
    ''' Same master-gated rule, applied to the running-application text box.
    ''' </summary>
    Private Sub chkScanApplRunningActive_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScanApplRunningActive.CheckStateChanged
        If chkScanWheelTimeActive.Checked = True Then
            tbScanApplRunning.Enabled = chkScanApplRunningActive.Checked
        End If
    End Sub

    ''' <summary>
    ''' Same master-gated rule, applied to the not-running-application text box.
    ''' </summary>
    Private Sub chkScanApplNotRunningActive_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScanApplNotRunningActive.CheckStateChanged
        If chkScanWheelTimeActive.Checked = True Then
            tbScanApplNotRunning.Enabled = chkScanApplNotRunningActive.Checked
        End If
    End Sub

    ''' <summary>
    ''' Enables the interval control and the four scan check boxes, but not their text boxes; those
    ''' change only through each check box's own handler and only while this box is checked.
    ''' </summary>
    Private Sub chkScanWheelTimeActive_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScanWheelTimeActive.CheckStateChanged
        nudScanWheelTime.Enabled = chkScanWheelTimeActive.Checked
        chkScanFileExistActive.Enabled = chkScanWheelTimeActive.Checked
        chkScanFileNotExistActive.Enabled = chkScanWheelTimeActive.Checked
        chkScanApplRunningActive.Enabled = chkScanWheelTimeActive.Checked
        chkScanApplNotRunningActive.Enabled = chkScanWheelTimeActive.Checked
    End Sub

    ''' <summary>
    ''' Both poll lists and both buttons follow this box, so no entries can be added or removed
    ''' while polling is off.
    ''' </summary>
    Private Sub chkExecutePollMailboxActive_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExecutePollMailboxActive.CheckStateChanged
        lstExecutePollMailboxes.Enabled = chkExecutePollMailboxActive.Checked
        lstPollMailboxes.Enabled = chkExecutePollMailboxActive.Checked
        bt_AddPoll.Enabled = chkExecutePollMailboxActive.Checked
        bt_PollRemove.Enabled = chkExecutePollMailboxActive.Checked
    End Sub

    ''' <summary>
    ''' SelectedIndex &gt; -1 requires a selected source entry, and the Contains test compares by
    ''' text to keep the target list free of duplicates. If "Inbox" is selected and already listed,
    ''' nothing is added.
    ''' </summary>
    Private Sub bt_AddPoll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_AddPoll.Click
        If (lstPollMailboxes.SelectedIndex > -1) AndAlso (Not lstExecutePollMailboxes.Items.Contains(lstPollMailboxes.Text)) Then
            lstExecutePollMailboxes.Items.Add(lstPollMailboxes.Text)
        End If
    End Sub

    ''' <summary>
    ''' Removes by the selected text rather than by index; Items.Remove drops the first item equal
    ''' to that text, which is the selected one because the add handler keeps names unique.
    ''' </summary>
    Private Sub bt_PollRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_PollRemove.Click
        If lstExecutePollMailboxes.SelectedIndex > -1 Then
            lstExecutePollMailboxes.Items.Remove(lstExecutePollMailboxes.Text)
        End If
    End Sub

    ''' <summary>
    ''' The command text box is editable only while its check box is checked.
    ''' </summary>
    Private Sub chkExecuteCmdActive_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExecuteCmdActive.CheckStateChanged
        tbExecuteCmd.Enabled = chkExecuteCmdActive.Checked
    End Sub

    Private Sub chkExecuteKillActive_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExecuteKillActive.CheckStateChanged
        tbExecuteKill.Enabled = chkExecuteKillActive.Checked
    End Sub

    Private Sub chkExecutePlaySoundActive_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExecutePlaySoundActive.CheckStateChanged
        tbExecutePlaySound.Enabled = chkExecutePlaySoundActive.Checked
    End Sub

    ''' <summary>
    ''' The message box appears on every state change, both when checking and when unchecking,
    ''' before the three radio buttons are enabled or disabled.
    ''' </summary>
    Private Sub chkExecuteSwitchRadioActive_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExecuteSwitchRadioActive.CheckStateChanged
        MsgBox("Only config parts are implemented. If Service wanted please let me know.")
        rdExecuteSwitchRadioOn.Enabled = chkExecuteSwitchRadioActive.Checked
        rdExecuteSwitchRadioOff.Enabled = chkExecuteSwitchRadioActive.Checked
        rdExecuteSwitchRadioToggle.Enabled = chkExecuteSwitchRadioActive.Checked
    End Sub

    ''' <summary>
    ''' Same pattern as the radio switch: a message on every change, then the three GPRS radio
    ''' buttons follow the box.
    ''' </summary>
    Private Sub chkExecuteSwitchGPRSActive_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExecuteSwitchGPRSActive.CheckStateChanged
        MsgBox("Only config parts are implemented. If Service wanted please let me know.")
        rdExecuteSwitchGPRSOn.Enabled = chkExecuteSwitchGPRSActive.Checked
        rdExecuteSwitchGPRSOff.Enabled = chkExecuteSwitchGPRSActive.Checked
        rdExecuteSwitchGPRSToggle.Enabled = chkExecuteSwitchGPRSActive.Checked
    End Sub

    ''' <summary>
    ''' Same pattern for the three WLAN radio buttons.
    ''' </summary>
    Private Sub chkExecuteSwitchWlanActive_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExecuteSwitchWlanActive.CheckStateChanged
        MsgBox("Only config parts are implemented. If Service wanted please let me know.")
        rdExecuteSwitchWlanOn.Enabled = chkExecuteSwitchWlanActive.Checked
        rdExecuteSwitchWlanOff.Enabled = chkExecuteSwitchWlanActive.Checked
        rdExecuteSwitchWlanToggle.Enabled = chkExecuteSwitchWlanActive.Checked
    End Sub

    ''' <summary>
    ''' Same pattern for the three Bluetooth radio buttons.
    ''' </summary>
    Private Sub chkExecuteSwitchBluetoothActive_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExecuteSwitchBluetoothActive.CheckStateChanged
        MsgBox("Only config parts are implemented. If Service wanted please let me know.")
        rdExecuteSwitchBluetoothOn.Enabled = chkExecuteSwitchBluetoothActive.Checked
        rdExecuteSwitchBluetoothOff.Enabled = chkExecuteSwitchBluetoothActive.Checked
        rdExecuteSwitchBluetoothToggle.Enabled = chkExecuteSwitchBluetoothActive.Checked
    End Sub

    ''' <summary>
    ''' Removal is by the selected entry's text, and nothing happens when no entry is selected.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If (lstTimePlanCheck.SelectedIndex > -1) Then
            lstTimePlanCheck.Items.Remove(lstTimePlanCheck.Text)
        End If
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if it is attached to an event with AddHandler; once
    ''' run, it marks the dialog as accepted.
    ''' </summary>
    Private Sub btnSettings_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Pressed_Cancel_Scheduler = False
        Me.Close()
    End Sub

    Private Sub btnSettings_OK1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Pressed_Cancel_Scheduler = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Also has no Handles clause; when run, it marks the dialog as cancelled before closing.
    ''' </summary>
    Private Sub btnSettings_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Pressed_Cancel_Scheduler = True
        Me.Close()
    End Sub

    Private Sub btnSettings_Cancel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Pressed_Cancel_Scheduler = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' The flag is set before Close so it already holds False by the time closing begins and any
    ''' code that reads it afterwards runs.
    ''' </summary>
    Private Sub miSchedulerSettingsOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSchedulerSettingsOK.Click
        Pressed_Cancel_Scheduler = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Menu counterpart of cancel: the flag becomes True first, then the form closes.
    ''' </summary>
    Private Sub miSchedulerSettingsCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSchedulerSettingsCancel.Click
        Pressed_Cancel_Scheduler = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' All five network-check controls, including the refresh interval, are enabled or disabled
    ''' together with this box.
    ''' </summary>
    Private Sub chkScanNetworkConnectionActive_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScanNetworkConnectionActive.CheckStateChanged
        tbScanNetworkConnectionServer.Enabled = chkScanNetworkConnectionActive.Checked
        cbScanNetworkConnection.Enabled = chkScanNetworkConnectionActive.Checked
        chkScanNetworkConnectionSpecStrict.Enabled = chkScanNetworkConnectionActive.Checked
        chkScanNetworkConnectionSpecAlternative.Enabled = chkScanNetworkConnectionActive.Checked
        nudScanNetworkConnectionRefresh.Enabled = chkScanNetworkConnectionActive.Checked
    End Sub

#Region "Language"

#Region "Others, unknown"
    ''' <summary>
    ''' This handler and the others in this region have empty bodies; their Handles clauses only
    ''' require the named controls to exist as WithEvents fields, and the events cause no effect.
    ''' </summary>
    Private Sub lstPollMailboxes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPollMailboxes.SelectedIndexChanged

    End Sub

    Private Sub lstExecutePollMailboxes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstExecutePollMailboxes.SelectedIndexChanged

    End Sub

    Private Sub Label23_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label23.ParentChanged

    End Sub

    Private Sub tbScanApplRunning_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbScanApplRunning.TextChanged

    End Sub

    Private Sub Label22_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label22.ParentChanged

    End Sub

    Private Sub tbScanApplNotRunning_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbScanApplNotRunning.TextChanged

    End Sub

    Private Sub Label21_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label21.ParentChanged

    End Sub

    ''' <summary>
    ''' Text changes on the interval control trigger nothing here; its Enabled state is set only by
    ''' the wheel-time master box.
    ''' </summary>
    Private Sub nudScanWheelTime_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudScanWheelTime.TextChanged

    End Sub

    Private Sub lstMailboxes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstMailboxes.SelectedIndexChanged

    End Sub

    Private Sub lstScanImapIdle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstScanImapIdle.SelectedIndexChanged

    End Sub

    Private Sub Label26_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label26.ParentChanged

    End Sub

    Private Sub tbScanFileExist_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbScanFileExist.TextChanged

    End Sub

    Private Sub Label44_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label44.ParentChanged

    End Sub

    Private Sub Label16_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label16.ParentChanged

    End Sub

    Private Sub Label42_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label42.ParentChanged

    End Sub

    Private Sub tbScanNetworkConnectionServer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbScanNetworkConnectionServer.TextChanged

    End Sub

    ''' <summary>
    ''' Changing the reset option's own state does nothing here; only chkScanImapIdleActive changes
    ''' whether the option is enabled.
    ''' </summary>
    Private Sub chkScanImapIdleEmailEXISTSReset_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScanImapIdleEmailEXISTSReset.CheckStateChanged

    End Sub

    Private Sub Label1_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.ParentChanged

    End Sub

    Private Sub Label45_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label45.ParentChanged

    End Sub

    Private Sub Label30_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label30.ParentChanged

    End Sub

    Private Sub Label28_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label28.ParentChanged

    End Sub

    Private Sub Label18_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label18.ParentChanged

    End Sub

    Private Sub Label46_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label46.ParentChanged

    End Sub

#End Region

#End Region

End Class
