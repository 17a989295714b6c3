''' <summary>
''' Drives the SchedHandler window and its SettingsMailbox and SettingsScheduler dialogs by clicking
''' menu items and buttons, then checks both the lists shown and what a fresh AppSettingsCollection
''' loads from disk. Each test starts from settings cleared by ClearSettings and closes its window
''' in Finally. UI work goes through OnUI, and dialogs are answered in a callback given to
''' ClickAndAnswer. Message boxes are closed by a BoxDismisser, and the tests assert its title
''' pattern and its count. Further tests start the service program, follow its trace file and log
''' lines, and feed the window a status connection from a local listener.
''' </summary>
Public Class WindowTests

    ''' <summary>
    ''' Saves empty scheduler and mailbox lists with log auto-update off, so each test opens the
    ''' window on the same known state, because settings persist on disk between tests.
    ''' </summary>
    Private Shared Sub ClearSettings()
        Dim xSettings As New AppSettingsCollection
        xSettings.SettingsScheduler.Clear()
        xSettings.SettingsMailbox.Clear()
        ' AutostartLogScreenTracePortAndExit relies on this flag starting off when the window
        ' opens.
        xSettings.AutoLogUpdate = False
        xSettings.Save()
    End Sub

    <Fact>
    Public Sub MailboxAddEditCancelDelete()
        ClearSettings()
        Dim xWindow As SchedHandler = StartForm(Function() New SchedHandler)
        Try
            ' ClickAndAnswer clicks the item and runs the callback on the dialog of the given type
            ' that opens; the callback ends that dialog with OK or Cancel.
            ClickAndAnswer(Of SettingsMailbox)(xWindow, xWindow.miImapIdleMailboxNew,
                Sub(d)
                    d.tbBoxName.Text = "Home"
                    d.tbBoxFolder.Text = "INBOX;Work;"
                    ' With idle unchecked, the list shows the name with the (Idle-Dis) suffix.
                    d.chkBoxActiveIdle.CheckState = CheckState.Unchecked
                    d.tbServer.Text = "localhost"
                    ' The port is set through the numeric box's text and is stored as the Integer
                    ' 10143.
                    d.nudPort.Text = "10143"
                    d.tbUserName.Text = "sched"
                    d.tbPassword.Text = "secret"
                    ' With save-settings unchecked, the typed password is not stored: the loaded
                    ' mailbox below has an empty password.
                    d.chkSaveSettings.CheckState = CheckState.Unchecked
                    d.miMailboxOK.PerformClick()
                End Sub)
            Assert.Equal({"Home(Idle-Dis)"}, Items(xWindow.lstMailboxes))
            Dim xStored As AppSettingsMailbox = New AppSettingsCollection().SettingsMailbox("Home")
            Assert.Equal(New Object() {"INBOX;Work;", False, "localhost", 10143, "sched", ""},
                         New Object() {xStored.MailboxFolder, xStored.MailboxActiveIdle, xStored.Server, xStored.Port, xStored.Username, xStored.Password})

            ' Edit shows what is stored, renames and stores the password.
            OnUI(xWindow, Sub() xWindow.lstMailboxes.SelectedIndex = 0)
            ' Edit acts on the entry selected just before, on the UI thread, and the dialog opens
            ' filled from the stored mailbox.
            ClickAndAnswer(Of SettingsMailbox)(xWindow, xWindow.btnEdit,
                Sub(d)
                    Assert.Equal({"Home", "INBOX;Work;", "10143", "sched", ""},
                                 {d.tbBoxName.Text, d.tbBoxFolder.Text, d.nudPort.Text, d.tbUserName.Text, d.tbPassword.Text})
                    ' The rename stores the mailbox under the new key and drops the old key, as
                    ' ContainsKey checks below.
                    d.tbBoxName.Text = "Office"
                    ' With idle checked, the list shows the bare name without a suffix.
                    d.chkBoxActiveIdle.CheckState = CheckState.Checked
                    d.tbPassword.Text = "secret"
                    d.chkSaveSettings.CheckState = CheckState.Checked
                    d.miMailboxOK.PerformClick()
                End Sub)
            Assert.Equal({"Office"}, Items(xWindow.lstMailboxes))
            Dim xSettings As New AppSettingsCollection
            Assert.False(xSettings.SettingsMailbox.ContainsKey("Home"))
            Assert.Equal("secret", xSettings.SettingsMailbox("Office").Password)

            ' Cancel stores nothing.
            ClickAndAnswer(Of SettingsMailbox)(xWindow, xWindow.miImapIdleMailboxNew,
                Sub(d)
                    d.tbBoxName.Text = "Other"
                    d.miMailboxCancel.PerformClick()
                End Sub)
            Assert.Equal({"Office"}, Items(xWindow.lstMailboxes))
            ' Comparing all the keys means any entry left by Cancel would fail here.
            Assert.Equal({"Office"}, New AppSettingsCollection().SettingsMailbox.Keys.ToArray)

            ' A new mailbox under a name in use is refused and stores nothing.
            Using xBox As New BoxDismisser("^SchedHandler-Mailbox$")
                ' The refusal appears as a box titled SchedHandler-Mailbox. The dismisser closes
                ' boxes whose title matches its pattern, and WaitDismissed returns the count it
                ' reached.
                ClickAndAnswer(Of SettingsMailbox)(xWindow, xWindow.miImapIdleMailboxNew,
                    Sub(d)
                        d.tbBoxName.Text = "Office"
                        d.miMailboxOK.PerformClick()
                    End Sub)
                Assert.Equal(1, xBox.WaitDismissed(1))
            End Using
            Assert.Equal({"Office"}, Items(xWindow.lstMailboxes))
            ' The existing entry keeps its server, so the refused duplicate overwrote nothing.
            Assert.Equal("localhost", New AppSettingsCollection().SettingsMailbox("Office").Server)

            ' Selection and delete run in one UI call, so the delete acts on that selection.
            OnUI(xWindow, Sub()
                              xWindow.lstMailboxes.SelectedIndex = 0
                              xWindow.btnDelete.PerformClick()
                          End Sub)
            Assert.Empty(Items(xWindow.lstMailboxes))
            Assert.Empty(New AppSettingsCollection().SettingsMailbox)
        Finally
            CloseForm(xWindow)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares both sources the profile dialog lists: stored mailboxes, one idle-active and one
    ''' not, and an account file under the PocketOutlook application data folder whose lines are a
    ''' name, a bar and a kind.
    ''' </summary>
    Private Shared Sub SetupProfileSources()
        ClearSettings()
        Dim xSettings As New AppSettingsCollection
        xSettings.SettingsMailbox.Add("Idle1", New AppSettingsMailbox With {.MailboxName = "Idle1", .MailboxActiveIdle = True, .Password = ""})
        xSettings.SettingsMailbox.Add("Off1", New AppSettingsMailbox With {.MailboxName = "Off1", .MailboxActiveIdle = False, .Password = ""})
        xSettings.Save()
        Dim xAccounts As String = NativeFuncs.GetFileNameFromApplicationData("EmailAccounts.txt", "PocketOutlook", True)
        ' Only the IMAP4 and POP3 accounts are offered for polling; the dialog leaves the SMS line
        ' out, as the lstPollMailboxes check shows.
        IO.File.WriteAllLines(xAccounts, {"Work|IMAP4", "Pop|POP3", "Sms|SMS"})
    End Sub

    <Fact>
    Public Sub SchedulerProfileAddEditDelete()
        SetupProfileSources()
        Dim xWindow As SchedHandler = StartForm(Function() New SchedHandler)
        Try
            ' This dismisser stays open for the whole test and closes boxes titled exactly
            ' SchedHandler; its Dismissed count is read later to await the empty-profile warning.
            Using xBox As New BoxDismisser("^SchedHandler$")
                ClickAndAnswer(Of SettingsScheduler)(xWindow, xWindow.miSchedulerProfileNew,
                    Sub(d)
                        ' Off1 is not offered because its idle flag is off.
                        Assert.Equal({"Idle1"}, Items(d.lstMailboxes))
                        Assert.Equal({"Work", "Pop"}, Items(d.lstPollMailboxes))
                        ' The connection box lists Auto first, then each available connection in
                        ' order.
                        Assert.Equal({"Auto"}.Concat(ConnectionsEnumerator.GetAvailableConnections).ToArray, Items(d.cbScanNetworkConnection))
                        d.chkSchedulerServiceActive.CheckState = CheckState.Checked
                        d.tbSchedulerServiceName.Text = "Night"
                        d.chkTimePlanActive.CheckState = CheckState.Checked
                        ' The entry goes straight into the list without a semicolon; the stored
                        ' TimePlanList adds one after it.
                        d.lstTimePlanCheck.Items.Add("08:00:00|17:30:00|X|0|0|0|X|0|0|")
                        d.chkScanNetworkConnectionActive.CheckState = CheckState.Checked
                        d.tbScanNetworkConnectionServer.Text = "localhost"
                        ' Index 1, the first connection after Auto, is stored as
                        ' ScanNetworkConnection 1.
                        d.cbScanNetworkConnection.SelectedIndex = 1
                        d.chkScanNetworkConnectionSpecStrict.CheckState = CheckState.Checked
                        d.nudScanNetworkConnectionRefresh.Text = "45"
                        d.chkScanPowerHeartbeatActive.CheckState = CheckState.Checked
                        d.nudScanPowerHeartbeat.Text = "600"
                        d.chkScanImapIdleActive.CheckState = CheckState.Checked
                        d.lstMailboxes.SelectedIndex = 0
                        ' The add button copies the selected Idle1 into the idle list, stored as
                        ' Idle1 with a trailing semicolon.
                        d.bt_ImapIdleAdd.PerformClick()
                        d.chkScanImapIdleEmailEXISTSReset.CheckState = CheckState.Checked
                        d.chkScanWheelTimeActive.CheckState = CheckState.Checked
                        d.nudScanWheelTime.Text = "120"
                        d.chkScanFileExistActive.CheckState = CheckState.Checked
                        d.tbScanFileExist.Text = "/tmp/exists"
                        d.chkScanApplNotRunningActive.CheckState = CheckState.Checked
                        d.tbScanApplNotRunning.Text = "other.exe"
                        d.chkExecutePollMailboxActive.CheckState = CheckState.Checked
                        ' Index 1 of Work and Pop is Pop, stored as Pop followed by a semicolon.
                        d.lstPollMailboxes.SelectedIndex = 1
                        d.bt_AddPoll.PerformClick()
                        d.chkExecuteCmdActive.CheckState = CheckState.Checked
                        d.tbExecuteCmd.Text = "/bin/true"
                        d.chkExecuteKillActive.CheckState = CheckState.Checked
                        d.tbExecuteKill.Text = "killme"
                        d.chkExecutePlaySoundActive.CheckState = CheckState.Checked
                        d.tbExecutePlaySound.Text = "/tmp/ding.wav"
                        d.chkExecuteSwitchBluetoothActive.CheckState = CheckState.Checked
                        ' On, Off and Toggle act as one radio group.
                        d.rdExecuteSwitchBluetoothToggle.Checked = True
                        d.rdExecuteSwitchBluetoothOn.Checked = True
                        Assert.False(d.rdExecuteSwitchBluetoothToggle.Checked)
                        d.rdExecuteSwitchBluetoothOff.Checked = True
                        Assert.False(d.rdExecuteSwitchBluetoothOn.Checked)
                        ' On is left selected, so the stored profile has On true and Off and
                        ' Toggle false.
                        d.rdExecuteSwitchBluetoothOn.Checked = True
                        d.miSchedulerSettingsOK.PerformClick()
                    End Sub)
                Assert.Equal({"Night"}, Items(xWindow.lstSchedPlans))
                Dim xP As AppSettingsScheduler = New AppSettingsCollection().SettingsScheduler("Night")
                ' The texts 45, 600 and 120 typed into numeric boxes are stored as numbers, and
                ' each boxed value must match in type as well.
                Assert.Equal(New Object() {True, True, "08:00:00|17:30:00|X|0|0|0|X|0|0|;", True, "localhost", 1, True, 45, True, 600, True, "Idle1;", True, True, 120,
                                           True, "/tmp/exists", True, "other.exe", True, "Pop;", True, "/bin/true", True, "killme", True, "/tmp/ding.wav", True, True, False, False},
                             New Object() {xP.SchedulerServiceActive, xP.TimePlanActive, xP.TimePlanList, xP.ScanNetworkConnectionActive, xP.ScanNetworkConnectionServer, xP.ScanNetworkConnection,
                                           xP.ScanNetworkConnectionStrict, xP.ScanNetworkConnectionRefresh, xP.ScanPowerHeartbeatActive, xP.ScanPowerHeartbeat, xP.ScanImapIdleActive, xP.ScanImapIdleList,
                                           xP.ScanImapIdleEmailEXISTSReset, xP.ScanWheelTimeActive, xP.ScanWheelTime, xP.ScanFileExistActive, xP.ScanFileExist, xP.ScanApplNotRunningActive,
                                           xP.ScanApplNotRunning, xP.ExecutePollMailboxActive, xP.ExecutePollMailboxList, xP.ExecuteCmdActive, xP.ExecuteCmd, xP.ExecuteKillActive, xP.ExecuteKill,
                                           xP.ExecutePlaySoundActive, xP.ExecutePlaySound, xP.ExecuteSwitchBluetoothActive, xP.ExecuteSwitchBluetoothOn, xP.ExecuteSwitchBluetoothOff, xP.ExecuteSwitchBluetoothToggle})

                ' Edit shows each field again; Cancel stores nothing.
                OnUI(xWindow, Sub() xWindow.lstSchedPlans.SelectedIndex = 0)
                ' The numeric boxes show their values as text again, the time plan entry comes
                ' back without its stored semicolon, and the idle and poll lists each hold one
                ' item.
                ClickAndAnswer(Of SettingsScheduler)(xWindow, xWindow.btnSchedEdit,
                    Sub(d)
                        Assert.Equal(New Object() {"Night", True, "localhost", 1, "45", "600", "120", "/tmp/exists", "other.exe", "/bin/true", "killme", "/tmp/ding.wav", True, False},
                                     New Object() {d.tbSchedulerServiceName.Text, d.chkScanImapIdleEmailEXISTSReset.Checked, d.tbScanNetworkConnectionServer.Text, d.cbScanNetworkConnection.SelectedIndex,
                                                   d.nudScanNetworkConnectionRefresh.Text, d.nudScanPowerHeartbeat.Text, d.nudScanWheelTime.Text, d.tbScanFileExist.Text, d.tbScanApplNotRunning.Text,
                                                   d.tbExecuteCmd.Text, d.tbExecuteKill.Text, d.tbExecutePlaySound.Text, d.rdExecuteSwitchBluetoothOn.Checked, d.rdExecuteSwitchBluetoothToggle.Checked})
                        Assert.Equal({"08:00:00|17:30:00|X|0|0|0|X|0|0|"}, Items(d.lstTimePlanCheck))
                        Assert.Equal({"Idle1"}, Items(d.lstScanImapIdle))
                        Assert.Equal({"Pop"}, Items(d.lstExecutePollMailboxes))
                        d.tbSchedulerServiceName.Text = "Changed"
                        d.miSchedulerSettingsCancel.PerformClick()
                    End Sub)
                ' Only the original key remains, so the rename to Changed was not stored.
                Assert.Equal({"Night"}, New AppSettingsCollection().SettingsScheduler.Keys.ToArray)

                ' A new profile under a name in use is refused and stores nothing.
                Using xTaken As New BoxDismisser("^SchedHandler-Scheduler$")
                    ' The refusal box is titled SchedHandler-Scheduler, which this inner dismisser
                    ' matches, while the outer one's anchored pattern does not.
                    ClickAndAnswer(Of SettingsScheduler)(xWindow, xWindow.miSchedulerProfileNew,
                        Sub(d)
                            d.tbSchedulerServiceName.Text = "Night"
                            d.chkExecuteCmdActive.CheckState = CheckState.Checked
                            d.miSchedulerSettingsOK.PerformClick()
                        End Sub)
                    Assert.Equal(1, xTaken.WaitDismissed(1))
                End Using
                Assert.Equal({"Night"}, Items(xWindow.lstSchedPlans))
                ' The Night profile still holds its command, so the refused save wrote nothing.
                Assert.Equal("/bin/true", New AppSettingsCollection().SettingsScheduler("Night").ExecuteCmd)

                ' A disabled profile with no action is stored after a warning, and listed as disabled.
                Dim xWarnings As Integer = xBox.Dismissed
                ' The outer dismisser's count so far is the baseline, and the warning for the
                ' disabled profile with no action must raise it by exactly one.
                ClickAndAnswer(Of SettingsScheduler)(xWindow, xWindow.miSchedulerProfileNew,
                    Sub(d)
                        d.tbSchedulerServiceName.Text = "Empty"
                        d.chkSchedulerServiceActive.CheckState = CheckState.Unchecked
                        d.miSchedulerSettingsOK.PerformClick()
                    End Sub)
                Assert.Equal(xWarnings + 1, xBox.WaitDismissed(xWarnings + 1))
                ' The disabled profile is listed after the existing one with the (Sched-Dis)
                ' suffix.
                Assert.Equal({"Night", "Empty(Sched-Dis)"}, Items(xWindow.lstSchedPlans))

                ' Deleting entry 0 removes Night from both the list and the stored keys.
                OnUI(xWindow, Sub()
                                  xWindow.lstSchedPlans.SelectedIndex = 0
                                  xWindow.btnSchedDelete.PerformClick()
                              End Sub)
                Assert.Equal({"Empty(Sched-Dis)"}, Items(xWindow.lstSchedPlans))
                Assert.Equal({"Empty"}, New AppSettingsCollection().SettingsScheduler.Keys.ToArray)
            End Using
        Finally
            CloseForm(xWindow)
        End Try
    End Sub

    <Fact>
    Public Sub TimePlanEditor()
        ClearSettings()
        Dim xWindow As SchedHandler = StartForm(Function() New SchedHandler)
        Try
            ' The refusals show boxes titled TimePlan Adding or SchedHandler - Timeplan; the
            ' pattern takes either, and two must be closed by the end.
            Using xBox As New BoxDismisser("^(TimePlan Adding|SchedHandler - Timeplan)$")
                ClickAndAnswer(Of SettingsScheduler)(xWindow, xWindow.miSchedulerProfileNew,
                    Sub(d)
                        d.chkTimePlanActive.CheckState = CheckState.Checked
                        ' New shows the panel for entering one time plan entry.
                        d.btnNew.PerformClick()
                        Assert.True(d.paTimePlan.Visible)
                        ' Refused: the end before the start, then no day checked.
                        d.dtTimeplanTimeStart.Value = #1/1/2000 9:00:00 AM#
                        d.dtTimeplanTimeEnd.Value = #1/1/2000 8:00:00 AM#
                        d.chkTimeplanDayMo.Checked = True
                        d.btpbTimePlanAdd.PerformClick()
                        Assert.Empty(Items(d.lstTimePlanCheck))
                        d.dtTimeplanTimeEnd.Value = #1/1/2000 5:00:00 PM#
                        d.chkTimeplanDayMo.Checked = False
                        d.btpbTimePlanAdd.PerformClick()
                        Assert.Empty(Items(d.lstTimePlanCheck))
                        d.chkTimeplanDayMo.Checked = True
                        d.chkTimeplanDaySo.Checked = True
                        ' Monday and Sunday set the first and seventh day fields, giving
                        ' 09:00:00|17:00:00|X|0|0|0|0|0|X|.
                        d.btpbTimePlanAdd.PerformClick()
                        ' A new entry goes before the selected one.
                        d.lstTimePlanCheck.SelectedIndex = 0
                        ' Tuesday alone sets the second field, giving
                        ' 06:00:00|07:00:00|0|X|0|0|0|0|0|, inserted at index 0 because entry 0 is
                        ' selected.
                        d.btnNew.PerformClick()
                        d.dtTimeplanTimeStart.Value = #1/1/2000 6:00:00 AM#
                        d.dtTimeplanTimeEnd.Value = #1/1/2000 7:00:00 AM#
                        d.chkTimeplanDayTu.Checked = True
                        d.btpbTimePlanAdd.PerformClick()
                        Assert.Equal({"06:00:00|07:00:00|0|X|0|0|0|0|0|", "09:00:00|17:00:00|X|0|0|0|0|0|X|"}, Items(d.lstTimePlanCheck))
                        ' Edit takes the entry out into the editor.
                        d.lstTimePlanCheck.SelectedIndex = 1
                        ' The entry leaves the list and its times and days fill the editor; only
                        ' TimeOfDay is compared, not the pickers' date part.
                        d.btnEdit.PerformClick()
                        Assert.Equal({"06:00:00|07:00:00|0|X|0|0|0|0|0|"}, Items(d.lstTimePlanCheck))
                        Assert.Equal(New Object() {#9:00:00 AM#.TimeOfDay, #5:00:00 PM#.TimeOfDay, True, False, True},
                                     New Object() {d.dtTimeplanTimeStart.Value.TimeOfDay, d.dtTimeplanTimeEnd.Value.TimeOfDay, d.chkTimeplanDayMo.Checked, d.chkTimeplanDayTu.Checked, d.chkTimeplanDaySo.Checked})
                        d.lstTimePlanCheck.SelectedIndex = 0
                        ' Delete removes the selected entry outright, leaving the list empty.
                        d.btnDelete.PerformClick()
                        Assert.Empty(Items(d.lstTimePlanCheck))
                        ' Cancel closes the dialog, so this test stores no profile.
                        d.miSchedulerSettingsCancel.PerformClick()
                    End Sub)
                ' Two boxes were closed, one for each refused add.
                Assert.Equal(2, xBox.WaitDismissed(2))
            End Using
        Finally
            CloseForm(xWindow)
        End Try
    End Sub

    <Fact>
    Public Sub ServiceStartStatusStop()
        ClearSettings()
        ' The service writes its trace to the path set in the window, and the test reads that text
        ' to know the service is up.
        Dim xTrace As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "service-trace.txt")
        Dim xWindow As SchedHandler = StartForm(Function() New SchedHandler)
        Try
            Using xBox As New BoxDismisser("^SchedHandler-Service$")
                OnUI(xWindow, Sub() xWindow.tbLogToFileName.Text = xTrace)
                OnUI(xWindow, Sub() xWindow.miServiceStart.PerformClick())
                ' Start returns before the service has written anything, so WaitFor polls the
                ' trace file until the start line appears.
                Assert.True(WaitFor(Function() IO.File.Exists(xTrace) AndAlso IO.File.ReadAllText(xTrace).Contains("Starting Scheduler Service"), 15))
                Assert.Equal(1, TaskCMD.SearchTask(Win32.ServicePrg))
                ' Status answers with a box and logs how many copies run; ClickAndAnswerBox waits
                ' until that box is closed.
                ClickAndAnswerBox(xWindow, xWindow.miServiceStatus, xBox)
                Assert.Contains(xWindow.m_Log, Function(l) l.EndsWith("seems to be running: 1 times."))
                ' Start again asks before it kills the running copy.
                ClickAndAnswerBox(xWindow, xWindow.miServiceStart, xBox)
                ' Once the question is answered, the old copy is killed and a new one started, so
                ' the count returns to one, not two.
                Assert.True(WaitFor(Function() TaskCMD.SearchTask(Win32.ServicePrg) = 1, 10))
                Assert.Contains(xWindow.m_Log, Function(l) l.EndsWith("successfully started."))
                ' Stop shows no box; it ends the service and logs that it stopped.
                OnUI(xWindow, Sub() xWindow.miServiceStop.PerformClick())
                Assert.Contains(xWindow.m_Log, Function(l) l.EndsWith("is now stopped."))
                Assert.Equal(0, TaskCMD.SearchTask(Win32.ServicePrg))
                ClickAndAnswerBox(xWindow, xWindow.miServiceStatus, xBox)
                Assert.Contains(xWindow.m_Log, Function(l) l.EndsWith("is not running."))
            End Using
        Finally
            ' Ends any service copy that a failed assertion left running.
            TaskCMD.KillTask(Win32.ServicePrg)
            CloseForm(xWindow)
        End Try
    End Sub

    ''' <summary>
    ''' Clicks the item and waits until the dismisser has closed one more box than before the click,
    ''' so boxes closed earlier are not counted.
    ''' </summary>
    Private Shared Sub ClickAndAnswerBox(ByVal pWindow As Form, ByVal pItem As MenuItem, ByVal pBox As BoxDismisser)
        Dim xBefore As Integer = pBox.Dismissed
        OnUI(pWindow, Sub() pItem.PerformClick())
        Assert.Equal(xBefore + 1, pBox.WaitDismissed(xBefore + 1))
    End Sub

    <Fact>
    Public Sub AutostartLogScreenTracePortAndExit()
        ClearSettings()
        ' The autostart shortcut file in the startup folder is named after the service.
        Dim xShortcut As String = NativeFuncs.GetFileNameFromStartup(Win32.ServiceName & ".lnk", "", False)
        Dim xWindow As SchedHandler = StartForm(Function() New SchedHandler)
        Try
            OnUI(xWindow, Sub() xWindow.miServiceAutostart.PerformClick())
            Dim xTarget As String = """" & IO.Path.Combine(NativeFuncs.GetApplicationDirectory, Win32.ServicePrg) & """"
            ' The shortcut text is the quoted path's length, a #, then the quoted path of the
            ' service program; a 20-character quoted path is written as 20# followed by the path.
            Assert.Equal(xTarget.Length & "#" & xTarget, IO.File.ReadAllText(xShortcut))
            Assert.True(xWindow.miServiceAutostart.Checked)
            ' A second click deletes the shortcut file.
            OnUI(xWindow, Sub() xWindow.miServiceAutostart.PerformClick())
            Assert.False(IO.File.Exists(xShortcut))

            ' Log maximized by the menu, back by a click on the label.
            OnUI(xWindow, Sub() xWindow.miLogscreenSize.PerformClick())
            ' The label text shows the state: max. after the menu, min. after a click on the
            ' label.
            Assert.Equal("Log Screen (max.)", xWindow.btnLog.Text)
            Dim xLabel As Drawing.Point
            ' The label's screen point at 5,5 is read on the UI thread; xdotool then moves the
            ' real mouse there and clicks, so the click goes through the window's own event
            ' handling.
            OnUI(xWindow, Sub() xLabel = xWindow.btnLog.PointToScreen(New Drawing.Point(5, 5)))
            Process.Start("xdotool", "mousemove " & xLabel.X & " " & xLabel.Y & " click 1").WaitForExit()
            ' The click is handled on the window's thread, so the test waits a second before
            ' reading the label.
            Thread.Sleep(1000)
            Assert.Equal("Log Screen (min.)", xWindow.btnLog.Text)

            ' AutoUpdate, stored off, stays off as the window opens; the menu switches it on, which
            ' fills the log box in the background, then off and on again, and it is stored.
            Assert.False(xWindow.miLogScreenUpdate.Checked Or New AppSettingsCollection().AutoLogUpdate)
            ' Each click flips the stored AutoLogUpdate at once, as a fresh collection loaded
            ' after each click shows.
            OnUI(xWindow, Sub() xWindow.miLogScreenUpdate.PerformClick())
            Assert.True(New AppSettingsCollection().AutoLogUpdate)
            ' The log box is filled in the background, so its text is polled until the minimized
            ' message written by the label click appears.
            Assert.True(WaitFor(Function() xWindow.tbLog.Text.Contains("Logscreen minimized"), 5))
            OnUI(xWindow, Sub() xWindow.miLogScreenUpdate.PerformClick())
            Assert.False(New AppSettingsCollection().AutoLogUpdate)
            OnUI(xWindow, Sub() xWindow.miLogScreenUpdate.PerformClick())
            Assert.True(New AppSettingsCollection().AutoLogUpdate)
            Assert.True(WaitFor(Function() xWindow.tbLog.Text.Contains("Automatically updating disabled."), 5))

            ' All three changes run in one UI call, so the port box goes from 4712 to empty with
            ' no other UI work in between.
            OnUI(xWindow, Sub()
                              xWindow.tbLogToFileName.Text = "/tmp/sched-trace.txt"
                              xWindow.nudPort.Text = "4712"
                              ' Emptied to type another port, as Backspace on the selected port empties it.
                              xWindow.nudPort.Text = ""
                          End Sub)
            ' The empty text does not replace the stored port, so 4712 stays stored.
            Assert.Equal(4712, New AppSettingsCollection().StatusPortBasic)
            ' Typing 4713 stores it at once, before the window closes.
            OnUI(xWindow, Sub() xWindow.nudPort.Text = "4713")
            Assert.False(xWindow.IsDisposed)
            Assert.Equal(4713, New AppSettingsCollection().StatusPortBasic)
            ' Exit disposes the window, and the trace path is stored by then.
            OnUI(xWindow, Sub() xWindow.miExit.PerformClick())
            Assert.True(xWindow.IsDisposed)
            Assert.Equal("/tmp/sched-trace.txt", New AppSettingsCollection().TraceFileLocationBasic)

            xWindow = StartForm(Function() New SchedHandler)
            ' A new window shows the stored trace path and port.
            Assert.Equal({"/tmp/sched-trace.txt", "4713"}, {xWindow.tbLogToFileName.Text, xWindow.nudPort.Text})

            ' Tracing, on with a stored path, switched off stays off.
            Assert.True(xWindow.chkTracingBasic.Checked)
            ' Unchecking tracing is stored, so the next window opens with it unchecked and
            ' DoTracing false.
            OnUI(xWindow, Sub() xWindow.chkTracingBasic.CheckState = CheckState.Unchecked)
            OnUI(xWindow, Sub() xWindow.miExit.PerformClick())
            xWindow = StartForm(Function() New SchedHandler)
            Assert.False(xWindow.chkTracingBasic.Checked Or New AppSettingsCollection().DoTracing)
        Finally
            CloseForm(xWindow)
        End Try
    End Sub

    <Fact>
    Public Sub WindowHearsTheRunningServicesPid()
        ClearSettings()
        ' The service reads the trace path and status port from the stored settings, so both are
        ' saved before it starts.
        Dim xSettings As New AppSettingsCollection
        xSettings.TraceFileLocationBasic = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "status-trace.txt")
        xSettings.StatusPortBasic = 4714
        xSettings.Save()
        ' The service runs under mono as its own process, and its Id is the PID the window must
        ' report.
        Dim xService As Process = Process.Start("mono", IO.Path.Combine(NativeFuncs.GetApplicationDirectory, Win32.ServicePrg))
        Dim xWindow As SchedHandler = Nothing
        Try
            Dim xTrace As String = xSettings.TraceFileLocationBasic
            ' Scanning Listener in the trace marks the service as ready, and only then is the
            ' window opened.
            Assert.True(WaitFor(Function() IO.File.Exists(xTrace) AndAlso IO.File.ReadAllText(xTrace).Contains("Scanning Listener"), 15))
            xWindow = StartForm(Function() New SchedHandler)
            ' The window learns the service's PID over the status port and logs it.
            Assert.True(WaitFor(Function() xWindow.m_Log.ToArray.Any(Function(l) l.EndsWith("PID changed to " & xService.Id)), 10))

            ' A status connection that is reset, as by a killed service, ends the reading: each
            ' line it sent is handled once.
            xSettings.StatusPortBasic = 4716
            ' The window's status port moves to 4716, where this test's listener accepts the
            ' window's connection.
            xSettings.Save()
            ' The listener starts before the new window opens, so the window's connection finds
            ' it.
            Dim xListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 4716)
            xListener.Start()
            CloseForm(xWindow)
            xWindow = StartForm(Function() New SchedHandler)
            ' AcceptSocket blocks until the new window connects.
            Dim xStatus As Net.Sockets.Socket = xListener.AcceptSocket()
            ' One write sends 100 lines of LOG@S@status line, each ending in CR LF.
            xStatus.Send(Text.Encoding.ASCII.GetBytes(String.Concat(Enumerable.Repeat("LOG@S@status line" & vbCrLf, 100))))
            ' Linger on with a zero timeout makes Close send a reset instead of a normal shutdown.
            xStatus.LingerState = New Net.Sockets.LingerOption(True, 0)
            xStatus.Close()
            xListener.Stop()
            ' The window logs the text after the LOG@S@ prefix, and this wait sees the first line
            ' arrive.
            Assert.True(WaitFor(Function() xWindow.m_Log.ToArray.Any(Function(l) l.EndsWith("status line")), 10))
            ' The extra second lets handling of the reset finish, so a line read twice would raise
            ' the count above 100.
            Thread.Sleep(1000)
            Assert.Equal(100, xWindow.m_Log.ToArray.Count(Function(l) l.EndsWith("status line")))
        Finally
            ' Ends the service this test started, whatever the outcome.
            xService.Kill()
            If xWindow IsNot Nothing Then CloseForm(xWindow)
        End Try
    End Sub

End Class
