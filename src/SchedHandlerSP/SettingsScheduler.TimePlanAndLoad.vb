' Manages the scheduler settings form: it edits a list of time-plan entries, keeps each
' On/Off/Toggle switch group to one choice, enables controls according to their activation
' checkboxes, maintains the IMAP idle mailbox list and checks the configuration on close. Each
' time-plan entry is a pipe-delimited string in lstTimePlanCheck. btnNew or btnEdit fills the
' paTimePlan editor and shows it, and btpbTimePlanAdd turns the editor state back into a string.
' An edited entry is taken out of the list when editing starts and goes back only through Add.
' Load sets the starting enabled state, and the CheckStateChanged handlers at the end repeat the
' same rules when the user toggles a checkbox.
Imports System
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Microsoft.WindowsMobile.PocketOutlook
Imports SchedLib

Partial Public Class SettingsScheduler
    Inherits System.Windows.Forms.Form

#Region "Global Variables"

    ''' <summary>
    ''' Down and Right are marked handled so default key processing skips them, while Up and Left
    ''' are left unhandled; the values put into sender only change the local parameter.
    ''' </summary>
    Private Sub SettingsScheduler_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Up Then sender = Keys.None : e.Handled = False  'UP
        If e.KeyCode = Keys.Down Then sender = Keys.Tab : e.Handled = True  'DOWN
        If e.KeyCode = Keys.Left Then sender = Keys.None : e.Handled = False  'LEFT
        If e.KeyCode = Keys.Right Then sender = Keys.None : e.Handled = True  'RIGHT
        If e.KeyCode = Keys.Return Then Exit Sub 'RETURN

    End Sub

    Public Sub AddRange(ByVal items As System.Windows.Forms.ListView.ListViewItemCollection)

    End Sub

#End Region

#Region "Timer Scheduler"

    ''' <summary>
    ''' Hiding the editor panel leaves the time-plan list as it is, so an entry removed by Edit
    ''' stays out unless Add was pressed first.
    ''' </summary>
    Private Sub btpbTimePlanClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btpbTimePlanClose.Click
        paTimePlan.Visible = False
        lstTimePlanCheck.Focus()

    End Sub

    ''' <summary>
    ''' Starts a blank entry: both pickers go to midnight and every day box is cleared, so Add will
    ''' refuse it until at least one day is ticked.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        ' Both pickers share the same fixed calendar date, so the start/end comparison in Add
        ' depends only on the time of day.
        dtTimeplanTimeStart.Value = CDate("#1/1/2000 00:00:00#")
        dtTimeplanTimeEnd.Value = CDate("#1/1/2000 00:00:00#")
        chkTimeplanDayMo.Checked = False
        chkTimeplanDayTu.Checked = False
        chkTimeplanDayWe.Checked = False
        chkTimeplanDayTh.Checked = False
        chkTimeplanDayFr.Checked = False
        chkTimeplanDaySa.Checked = False
        chkTimeplanDaySo.Checked = False
        paTimePlan.Visible = True
        dtTimeplanTimeStart.Focus()

    End Sub

    ''' <summary>
    ''' Loads the selected entry back into the editor for changing; nothing happens when no row is
    ''' selected.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Dim lMaxValue As Integer

        If lstTimePlanCheck.SelectedIndex < 0 Then Exit Sub

        ' An entry written by Add ends with a pipe, so it splits into ten parts. For example,
        ' "08:00:00|17:30:00|X|0|0|0|X|0|0|" gives times in parts 0 and 1, day flags Monday to
        ' Sunday in parts 2 to 8, and an empty part 9.
        Dim separator() As String = Split(lstTimePlanCheck.Text, "|")
        lMaxValue = UBound(separator)
        ' Only a string with exactly ten parts is parsed; for any other shape the editor keeps its
        ' current values, but the row is still removed and the panel opened.
        If lMaxValue = 9 Then
            dtTimeplanTimeStart.Value = CDate("#1/1/2000 " & separator(0) & "#")
            dtTimeplanTimeEnd.Value = CDate("#1/1/2000 " & separator(1) & "#")
            ' Only the letter X counts as a selected day; any other text, such as "0", clears the
            ' box.
            If separator(2) = "X" Then chkTimeplanDayMo.Checked = True Else chkTimeplanDayMo.Checked = False
            If separator(3) = "X" Then chkTimeplanDayTu.Checked = True Else chkTimeplanDayTu.Checked = False
            If separator(4) = "X" Then chkTimeplanDayWe.Checked = True Else chkTimeplanDayWe.Checked = False
            If separator(5) = "X" Then chkTimeplanDayTh.Checked = True Else chkTimeplanDayTh.Checked = False
            If separator(6) = "X" Then chkTimeplanDayFr.Checked = True Else chkTimeplanDayFr.Checked = False
            If separator(7) = "X" Then chkTimeplanDaySa.Checked = True Else chkTimeplanDaySa.Checked = False
            If separator(8) = "X" Then chkTimeplanDaySo.Checked = True Else chkTimeplanDaySo.Checked = False
        End If
        ' Items.Remove by text takes out the first item with equal text, so the entry leaves the
        ' list while it is edited.
        lstTimePlanCheck.Items.Remove(lstTimePlanCheck.Text)
        paTimePlan.Visible = True
        dtTimeplanTimeStart.Focus()

    End Sub

    ''' <summary>
    ''' Each switch (radio, GPRS, WLAN, Bluetooth) has an On/Off/Toggle trio. Checking one clears
    ''' the other two in code, so at most one is selected whatever container holds them.
    ''' </summary>
    Private Sub rdExecuteSwitchRadioOn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdExecuteSwitchRadioOn.CheckedChanged
        If rdExecuteSwitchRadioOn.Checked Then
            rdExecuteSwitchRadioOff.Checked = False
            rdExecuteSwitchRadioToggle.Checked = False
        End If

    End Sub

    Private Sub rdExecuteSwitchRadioOff_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdExecuteSwitchRadioOff.CheckedChanged
        If rdExecuteSwitchRadioOff.Checked Then
            rdExecuteSwitchRadioOn.Checked = False
            rdExecuteSwitchRadioToggle.Checked = False
        End If

    End Sub

    Private Sub rdExecuteSwitchRadioToggle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdExecuteSwitchRadioToggle.CheckedChanged
        If rdExecuteSwitchRadioToggle.Checked Then
            rdExecuteSwitchRadioOn.Checked = False
            rdExecuteSwitchRadioOff.Checked = False
        End If


    End Sub

    ''' <summary>
    ''' GPRS trio, with the same one-of-three rule as the radio trio.
    ''' </summary>
    Private Sub rdExecuteSwitchGPRSOn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdExecuteSwitchGPRSOn.CheckedChanged
        If rdExecuteSwitchGPRSOn.Checked Then
            rdExecuteSwitchGPRSOff.Checked = False
            rdExecuteSwitchGPRSToggle.Checked = False
        End If

    End Sub

    Private Sub rdExecuteSwitchGPRSOff_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdExecuteSwitchGPRSOff.CheckedChanged
        If rdExecuteSwitchGPRSOff.Checked Then
            rdExecuteSwitchGPRSOn.Checked = False
            rdExecuteSwitchGPRSToggle.Checked = False
        End If

    End Sub

    Private Sub rdExecuteSwitchGPRSToggle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdExecuteSwitchGPRSToggle.CheckedChanged
        If rdExecuteSwitchGPRSToggle.Checked Then
            rdExecuteSwitchGPRSOn.Checked = False
            rdExecuteSwitchGPRSOff.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' WLAN trio, with the same one-of-three rule.
    ''' </summary>
    Private Sub rdExecuteSwitchWlanOn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdExecuteSwitchWlanOn.CheckedChanged
        If rdExecuteSwitchWlanOn.Checked Then
            rdExecuteSwitchWlanOff.Checked = False
            rdExecuteSwitchWlanToggle.Checked = False
        End If

    End Sub

    Private Sub rdExecuteSwitchWlanOff_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdExecuteSwitchWlanOff.CheckedChanged
        If rdExecuteSwitchWlanOff.Checked Then
            rdExecuteSwitchWlanOn.Checked = False
            rdExecuteSwitchWlanToggle.Checked = False
        End If

    End Sub

    Private Sub rdExecuteSwitchWlanToggle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdExecuteSwitchWlanToggle.CheckedChanged
        If rdExecuteSwitchWlanToggle.Checked Then
            rdExecuteSwitchWlanOn.Checked = False
            rdExecuteSwitchWlanOff.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Bluetooth trio, with the same one-of-three rule.
    ''' </summary>
    Private Sub rdExecuteSwitchBluetoothOn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdExecuteSwitchBluetoothOn.CheckedChanged
        If rdExecuteSwitchBluetoothOn.Checked Then
            rdExecuteSwitchBluetoothOff.Checked = False
            rdExecuteSwitchBluetoothToggle.Checked = False
        End If

    End Sub

    Private Sub rdExecuteSwitchBluetoothOff_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdExecuteSwitchBluetoothOff.CheckedChanged
        If rdExecuteSwitchBluetoothOff.Checked Then
            rdExecuteSwitchBluetoothOn.Checked = False
            rdExecuteSwitchBluetoothToggle.Checked = False
        End If

    End Sub

    Private Sub rdExecuteSwitchBluetoothToggle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdExecuteSwitchBluetoothToggle.CheckedChanged
        If rdExecuteSwitchBluetoothToggle.Checked Then
            rdExecuteSwitchBluetoothOn.Checked = False
            rdExecuteSwitchBluetoothOff.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Checks the editor state and turns it into an entry string; the panel stays open afterwards
    ''' so more entries can be added.
    ''' </summary>
    Private Sub btpbTimePlanAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btpbTimePlanAdd.Click
        Dim stemp As String

        ' Both pickers sit on the same date, so this compares times: start 18:00 with end 08:00 is
        ' rejected, and equal times pass. A span across midnight cannot be entered as one entry.
        If dtTimeplanTimeStart.Value > dtTimeplanTimeEnd.Value Then
            MsgBox("End-Date must be greater or equal as Start-Date", MsgBoxStyle.Critical, "TimePlan Adding")
            Exit Sub
        End If

        ' If no day is ticked, only a message is shown and nothing is added.
        If chkTimeplanDayMo.Checked = False And chkTimeplanDayMo.Checked = False And chkTimeplanDayTu.Checked = False And chkTimeplanDayWe.Checked = False And chkTimeplanDayTh.Checked = False And chkTimeplanDayFr.Checked = False And chkTimeplanDaySa.Checked = False And chkTimeplanDaySo.Checked = False Then
            MsgBox("One days must be minimum selected", MsgBoxStyle.Information, Win32.SetupName & " - Timeplan")
        Else
            ' Times are written as 24-hour HH:mm:ss, then one X or 0 per day from Monday to
            ' Sunday, each followed by a pipe. Monday and Friday from 08:00 to 17:30 gives
            ' "08:00:00|17:30:00|X|0|0|0|X|0|0|", the ten-part shape that btnEdit parses.
            stemp = Format(dtTimeplanTimeStart.Value, "HH:mm:ss") & "|" & Format(dtTimeplanTimeEnd.Value, "HH:mm:ss") & "|"
            If chkTimeplanDayMo.Checked Then stemp &= "X|" Else stemp &= "0|"
            If chkTimeplanDayTu.Checked Then stemp &= "X|" Else stemp &= "0|"
            If chkTimeplanDayWe.Checked Then stemp &= "X|" Else stemp &= "0|"
            If chkTimeplanDayTh.Checked Then stemp &= "X|" Else stemp &= "0|"
            If chkTimeplanDayFr.Checked Then stemp &= "X|" Else stemp &= "0|"
            If chkTimeplanDaySa.Checked Then stemp &= "X|" Else stemp &= "0|"
            If chkTimeplanDaySo.Checked Then stemp &= "X|" Else stemp &= "0|"
            ' With a row selected, the new entry is inserted at that index, which pushes the
            ' selected row down one place; otherwise it is appended at the end.
            If lstTimePlanCheck.SelectedIndex > -1 Then
                lstTimePlanCheck.Items.Insert(lstTimePlanCheck.SelectedIndex, stemp)
            Else
                lstTimePlanCheck.Items.Add(stemp)
            End If
        End If
        dtTimeplanTimeStart.Focus()

    End Sub

#End Region

#Region "Load Configuration"

    ''' <summary>
    ''' Sets the starting enabled state of every dependent control from its checkbox, then picks the
    ''' first focus.
    ''' </summary>
    Private Sub SettingsScheduler_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The heartbeat interval is raised to at least 30; a stored 10 is shown as 30, and larger
        ' values stay as they are.
        If CInt(nudScanPowerHeartbeat.Text) < 30 Then nudScanPowerHeartbeat.Text = 30

#Region "Checkbox Active State"

        ' Each dependent control follows its activation checkbox, so disabled sections start
        ' greyed out.
        tbSchedulerServiceName.Enabled = chkSchedulerServiceActive.Checked

        btnNew.Enabled = chkTimePlanActive.Checked
        btnEdit.Enabled = chkTimePlanActive.Checked
        btnDelete.Enabled = chkTimePlanActive.Checked
        lstTimePlanCheck.Enabled = chkTimePlanActive.Checked
        ' The time-plan editor starts hidden and appears only through btnNew or btnEdit.
        paTimePlan.Visible = False

        tbScanNetworkConnectionServer.Enabled = chkScanNetworkConnectionActive.Checked
        cbScanNetworkConnection.Enabled = chkScanNetworkConnectionActive.Checked
        chkScanNetworkConnectionSpecStrict.Enabled = chkScanNetworkConnectionActive.Checked
        chkScanNetworkConnectionSpecAlternative.Enabled = chkScanNetworkConnectionActive.Checked
        nudScanNetworkConnectionRefresh.Enabled = chkScanNetworkConnectionActive.Checked
        nudScanPowerHeartbeat.Enabled = chkScanPowerHeartbeatActive.Checked

        lstMailboxes.Enabled = chkScanImapIdleActive.Checked
        lstScanImapIdle.Enabled = chkScanImapIdleActive.Checked
        bt_ImapIdleAdd.Enabled = chkScanImapIdleActive.Checked
        bt_ImapIdleRemove.Enabled = chkScanImapIdleActive.Checked
        chkScanImapIdleEmailEXISTSReset.Enabled = chkScanImapIdleActive.Checked

        ' Two levels: the wheel-time checkbox enables the four file/application checkboxes, and
        ' each text box follows only its own checkbox. A text box can therefore stay enabled while
        ' its checkbox is disabled.
        nudScanWheelTime.Enabled = chkScanWheelTimeActive.Checked
        chkScanFileExistActive.Enabled = chkScanWheelTimeActive.Checked
        tbScanFileExist.Enabled = chkScanFileExistActive.Checked
        chkScanFileNotExistActive.Enabled = chkScanWheelTimeActive.Checked
        tbScanFileNotExist.Enabled = chkScanFileNotExistActive.Checked
        chkScanApplRunningActive.Enabled = chkScanWheelTimeActive.Checked
        tbScanApplRunning.Enabled = chkScanApplRunningActive.Checked
        chkScanApplNotRunningActive.Enabled = chkScanWheelTimeActive.Checked
        tbScanApplNotRunning.Enabled = chkScanApplNotRunningActive.Checked

        lstExecutePollMailboxes.Enabled = chkExecutePollMailboxActive.Checked
        lstPollMailboxes.Enabled = chkExecutePollMailboxActive.Checked
        bt_AddPoll.Enabled = chkExecutePollMailboxActive.Checked
        bt_PollRemove.Enabled = chkExecutePollMailboxActive.Checked
        tbExecuteCmd.Enabled = chkExecuteCmdActive.Checked
        tbExecuteKill.Enabled = chkExecuteKillActive.Checked
        tbExecutePlaySound.Enabled = chkExecutePlaySoundActive.Checked

        rdExecuteSwitchRadioOn.Enabled = chkExecuteSwitchRadioActive.Checked
        rdExecuteSwitchRadioOff.Enabled = chkExecuteSwitchRadioActive.Checked
        rdExecuteSwitchRadioToggle.Enabled = chkExecuteSwitchRadioActive.Checked

        rdExecuteSwitchGPRSOn.Enabled = chkExecuteSwitchGPRSActive.Checked
        rdExecuteSwitchGPRSOff.Enabled = chkExecuteSwitchGPRSActive.Checked
        rdExecuteSwitchGPRSToggle.Enabled = chkExecuteSwitchGPRSActive.Checked

        rdExecuteSwitchWlanOn.Enabled = chkExecuteSwitchWlanActive.Checked
        rdExecuteSwitchWlanOff.Enabled = chkExecuteSwitchWlanActive.Checked
        rdExecuteSwitchWlanToggle.Enabled = chkExecuteSwitchWlanActive.Checked

        rdExecuteSwitchBluetoothOn.Enabled = chkExecuteSwitchBluetoothActive.Checked
        rdExecuteSwitchBluetoothOff.Enabled = chkExecuteSwitchBluetoothActive.Checked
        rdExecuteSwitchBluetoothToggle.Enabled = chkExecuteSwitchBluetoothActive.Checked

#End Region

        ' Focus goes to the service name when the service option is on, otherwise to its checkbox.
        If chkSchedulerServiceActive.Checked Then
            tbSchedulerServiceName.Focus()
        Else
            chkSchedulerServiceActive.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Runs after the form has closed. Unless cancel was pressed, it checks that some execution
    ''' option is set, and any runtime error is traced and skipped.
    ''' </summary>
    Private Sub SettingsScheduler_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed

        On Error GoTo ErrorHandler

        If Pressed_Cancel_Scheduler = False Then
            ' If any execute option is ticked, the configuration counts as complete and Close is
            ' called.
            If chkExecutePollMailboxActive.Checked = True Or chkExecuteCmdActive.Checked = True Or chkExecuteKillActive.Checked = True Or chkExecutePlaySoundActive.Checked = True Or chkExecuteSwitchRadioActive.Checked = True Or chkExecuteSwitchGPRSActive.Checked = True Or chkExecuteSwitchWlanActive.Checked = True Or chkExecuteSwitchBluetoothActive.Checked = True Then
                Me.Close()
            ElseIf Not chkSchedulerServiceActive.Checked Then
                If Not chkSchedulerServiceActive.Checked Then
                    MsgBox("A Scheduler *scanning profile* without an execution option doesn't make sense." & _
                        vbLf & "Please check your configuration again.")
                End If
            End If
        End If

        Exit Sub

ErrorHandler:
        ' Logs the error number and description through Trace; Resume Next then carries on after
        ' the failing statement, so a fault never stops the close.
        Trace.WriteLine("Error-CLosing #" & Err.Number & "# with Message: " & Err.Description)
        Resume Next

    End Sub

#End Region

#Region "Mailboxes"
    ''' <summary>
    ''' Copies the selected mailbox into the IMAP idle list. A name already present, compared by its
    ''' text, is not added again, so the list holds no duplicates.
    ''' </summary>
    Private Sub bt_ImapIdleAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_ImapIdleAdd.Click
        If lstMailboxes.SelectedIndex > -1 Then
            If lstScanImapIdle.Items.Contains(lstMailboxes.Text) Then Exit Sub
            lstScanImapIdle.Items.Add(lstMailboxes.Text)
        End If
    End Sub

    Private Sub bt_ImapIdleRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_ImapIdleRemove.Click
        ' Removes the first item whose text equals the selection; nothing happens when no row is
        ' selected.
        If lstScanImapIdle.SelectedIndex > -1 Then lstScanImapIdle.Items.Remove(lstScanImapIdle.Text)
    End Sub

#End Region

#Region "Checkbox Active Changed"
    ''' <summary>
    ''' Repeats the Load rule when the user toggles the time-plan option, so the list and its
    ''' New/Edit/Delete buttons stay in step with the checkbox.
    ''' </summary>
    Private Sub chkTimePlanActive_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTimePlanActive.CheckStateChanged
        btnNew.Enabled = chkTimePlanActive.Checked
        btnEdit.Enabled = chkTimePlanActive.Checked
        btnDelete.Enabled = chkTimePlanActive.Checked
        lstTimePlanCheck.Enabled = chkTimePlanActive.Checked
    End Sub

    ''' <summary>
    ''' Keeps the service name box editable only while the service option is checked.
    ''' </summary>
    Private Sub chkSchedulerServiceActive_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSchedulerServiceActive.CheckStateChanged
        tbSchedulerServiceName.Enabled = chkSchedulerServiceActive.Checked
    End Sub

    ''' <summary>
    ''' Enables the heartbeat spinner only while its option is checked; the minimum of 30 is applied
    ''' only at Load.
    ''' </summary>
    Private Sub chkScanPowerHeartbeatActive_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkScanPowerHeartbeatActive.CheckStateChanged
        nudScanPowerHeartbeat.Enabled = chkScanPowerHeartbeatActive.Checked

    End Sub
#End Region

End Class
