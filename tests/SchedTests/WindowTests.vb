Public Class WindowTests

    Private Shared Sub ClearSettings()
        Dim xSettings As New AppSettingsCollection
        xSettings.SettingsScheduler.Clear()
        xSettings.SettingsMailbox.Clear()
        xSettings.Save()
    End Sub

    <Fact>
    Public Sub MailboxAddEditCancelDelete()
        ClearSettings()
        Dim xWindow As SchedHandler = StartForm(Function() New SchedHandler)
        Try
            ClickAndAnswer(Of SettingsMailbox)(xWindow, xWindow.miImapIdleMailboxNew,
                Sub(d)
                    d.tbBoxName.Text = "Home"
                    d.tbBoxFolder.Text = "INBOX;Work;"
                    d.chkBoxActiveIdle.CheckState = CheckState.Unchecked
                    d.tbServer.Text = "localhost"
                    d.nudPort.Text = "10143"
                    d.tbUserName.Text = "sched"
                    d.tbPassword.Text = "secret"
                    d.chkSaveSettings.CheckState = CheckState.Unchecked
                    d.miMailboxOK.PerformClick()
                End Sub)
            Assert.Equal({"Home(Idle-Dis)"}, Items(xWindow.lstMailboxes))
            Dim xStored As AppSettingsMailbox = New AppSettingsCollection().SettingsMailbox("Home")
            Assert.Equal(New Object() {"INBOX;Work;", False, "localhost", 10143, "sched", ""},
                         New Object() {xStored.MailboxFolder, xStored.MailboxActiveIdle, xStored.Server, xStored.Port, xStored.Username, xStored.Password})

            ' Edit shows what is stored, renames and stores the password.
            OnUI(xWindow, Sub() xWindow.lstMailboxes.SelectedIndex = 0)
            ClickAndAnswer(Of SettingsMailbox)(xWindow, xWindow.btnEdit,
                Sub(d)
                    Assert.Equal({"Home", "INBOX;Work;", "10143", "sched", ""},
                                 {d.tbBoxName.Text, d.tbBoxFolder.Text, d.nudPort.Text, d.tbUserName.Text, d.tbPassword.Text})
                    d.tbBoxName.Text = "Office"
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
            Assert.Equal({"Office"}, New AppSettingsCollection().SettingsMailbox.Keys.ToArray)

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

    Private Shared Sub SetupProfileSources()
        ClearSettings()
        Dim xSettings As New AppSettingsCollection
        xSettings.SettingsMailbox.Add("Idle1", New AppSettingsMailbox With {.MailboxName = "Idle1", .MailboxActiveIdle = True, .Password = ""})
        xSettings.SettingsMailbox.Add("Off1", New AppSettingsMailbox With {.MailboxName = "Off1", .MailboxActiveIdle = False, .Password = ""})
        xSettings.Save()
        Dim xAccounts As String = NativeFuncs.GetFileNameFromApplicationData("EmailAccounts.txt", "PocketOutlook", True)
        IO.File.WriteAllLines(xAccounts, {"Work|IMAP4", "Pop|POP3", "Sms|SMS"})
    End Sub

    <Fact>
    Public Sub SchedulerProfileAddEditDelete()
        SetupProfileSources()
        Dim xWindow As SchedHandler = StartForm(Function() New SchedHandler)
        Try
            Using xBox As New BoxDismisser("^SchedHandler$")
                ClickAndAnswer(Of SettingsScheduler)(xWindow, xWindow.miSchedulerProfileNew,
                    Sub(d)
                        Assert.Equal({"Idle1"}, Items(d.lstMailboxes))
                        Assert.Equal({"Work", "Pop"}, Items(d.lstPollMailboxes))
                        Assert.Equal({"Auto"}.Concat(ConnectionsEnumerator.GetAvailableConnections).ToArray, Items(d.cbScanNetworkConnection))
                        d.chkSchedulerServiceActive.CheckState = CheckState.Checked
                        d.tbSchedulerServiceName.Text = "Night"
                        d.chkTimePlanActive.CheckState = CheckState.Checked
                        d.lstTimePlanCheck.Items.Add("08:00:00|17:30:00|X|0|0|0|X|0|0|")
                        d.chkScanNetworkConnectionActive.CheckState = CheckState.Checked
                        d.tbScanNetworkConnectionServer.Text = "localhost"
                        d.cbScanNetworkConnection.SelectedIndex = 1
                        d.chkScanNetworkConnectionSpecStrict.CheckState = CheckState.Checked
                        d.nudScanNetworkConnectionRefresh.Text = "45"
                        d.chkScanPowerHeartbeatActive.CheckState = CheckState.Checked
                        d.nudScanPowerHeartbeat.Text = "600"
                        d.chkScanImapIdleActive.CheckState = CheckState.Checked
                        d.lstMailboxes.SelectedIndex = 0
                        d.bt_ImapIdleAdd.PerformClick()
                        d.chkScanImapIdleEmailEXISTSReset.CheckState = CheckState.Checked
                        d.chkScanWheelTimeActive.CheckState = CheckState.Checked
                        d.nudScanWheelTime.Text = "120"
                        d.chkScanFileExistActive.CheckState = CheckState.Checked
                        d.tbScanFileExist.Text = "/tmp/exists"
                        d.chkScanApplNotRunningActive.CheckState = CheckState.Checked
                        d.tbScanApplNotRunning.Text = "other.exe"
                        d.chkExecutePollMailboxActive.CheckState = CheckState.Checked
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
                        d.rdExecuteSwitchBluetoothOn.Checked = True
                        d.miSchedulerSettingsOK.PerformClick()
                    End Sub)
                Assert.Equal({"Night"}, Items(xWindow.lstSchedPlans))
                Dim xP As AppSettingsScheduler = New AppSettingsCollection().SettingsScheduler("Night")
                Assert.Equal(New Object() {True, True, "08:00:00|17:30:00|X|0|0|0|X|0|0|;", True, "localhost", 1, True, 45, True, 600, True, "Idle1;", True, True, 120,
                                           True, "/tmp/exists", True, "other.exe", True, "Pop;", True, "/bin/true", True, "killme", True, "/tmp/ding.wav", True, True, False, False},
                             New Object() {xP.SchedulerServiceActive, xP.TimePlanActive, xP.TimePlanList, xP.ScanNetworkConnectionActive, xP.ScanNetworkConnectionServer, xP.ScanNetworkConnection,
                                           xP.ScanNetworkConnectionStrict, xP.ScanNetworkConnectionRefresh, xP.ScanPowerHeartbeatActive, xP.ScanPowerHeartbeat, xP.ScanImapIdleActive, xP.ScanImapIdleList,
                                           xP.ScanImapIdleEmailEXISTSReset, xP.ScanWheelTimeActive, xP.ScanWheelTime, xP.ScanFileExistActive, xP.ScanFileExist, xP.ScanApplNotRunningActive,
                                           xP.ScanApplNotRunning, xP.ExecutePollMailboxActive, xP.ExecutePollMailboxList, xP.ExecuteCmdActive, xP.ExecuteCmd, xP.ExecuteKillActive, xP.ExecuteKill,
                                           xP.ExecutePlaySoundActive, xP.ExecutePlaySound, xP.ExecuteSwitchBluetoothActive, xP.ExecuteSwitchBluetoothOn, xP.ExecuteSwitchBluetoothOff, xP.ExecuteSwitchBluetoothToggle})

                ' Edit shows each field again; Cancel stores nothing.
                OnUI(xWindow, Sub() xWindow.lstSchedPlans.SelectedIndex = 0)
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
                Assert.Equal({"Night"}, New AppSettingsCollection().SettingsScheduler.Keys.ToArray)

                ' A disabled profile with no action is stored after a warning, and listed as disabled.
                Dim xWarnings As Integer = xBox.Dismissed
                ClickAndAnswer(Of SettingsScheduler)(xWindow, xWindow.miSchedulerProfileNew,
                    Sub(d)
                        d.tbSchedulerServiceName.Text = "Empty"
                        d.chkSchedulerServiceActive.CheckState = CheckState.Unchecked
                        d.miSchedulerSettingsOK.PerformClick()
                    End Sub)
                Assert.Equal(xWarnings + 1, xBox.Dismissed)
                Assert.Equal({"Night", "Empty(Sched-Dis)"}, Items(xWindow.lstSchedPlans))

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

End Class
