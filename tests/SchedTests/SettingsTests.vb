''' <summary>
''' Tests that a fresh AppSettingsCollection reads back what another instance saved, and that
''' TaskCMD counts and ends processes by name. Each settings test clears the stored lists, sets
''' values, calls Save, then builds a new collection, which picks up the saved file when it is
''' constructed. The round trip covers a scheduler profile, a mailbox and its password, and the
''' status port. The task tests start a renamed copy of a sleep program so the name lookup has one
''' known target.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub ProfileAndMailboxAreSavedAndLoadedBack()
        Dim xSettings As New AppSettingsCollection
        ' Clearing both dictionaries first means the saved file holds only the entries added
        ' below, whatever earlier tests stored.
        xSettings.SettingsScheduler.Clear()
        xSettings.SettingsMailbox.Clear()
        xSettings.StatusPortBasic = 4712
        ' A time plan entry is a start time, an end time and seven day flags (X on, 0 off), each
        ' followed by a bar; the stored list ends each entry with a semicolon.
        Dim xProfile As New AppSettingsScheduler With {.SchedulerServiceName = "Work", .SchedulerServiceActive = True,
            .TimePlanList = "08:00:00|17:00:00|X|X|X|X|X|0|0|;", .ScanNetworkConnection = -1,
            .ExecuteCmdActive = True, .ExecuteCmd = "/bin/true"}
        xSettings.SettingsScheduler.Add(xProfile.SchedulerServiceName, xProfile)
        Dim xMailbox As New AppSettingsMailbox With {.MailboxName = "Home", .MailboxFolder = "INBOX;Work;", .MailboxActiveIdle = True,
            .Server = "localhost", .Port = 993, .PortSSL = True, .Username = "sched", .Password = "p4ssw0rd-plain",
            .RefreshSocketReset = 300, .RefreshSocketRead = 60}
        xSettings.SettingsMailbox.Add(xMailbox.MailboxName, xMailbox)
        xSettings.Save()

        ' The settings file sits in the application data folder, named after Win32.SetupName with
        ' an .xml extension; its raw text shows how the password was written.
        Dim xFile As String = NativeFuncs.GetFileNameFromApplicationData(Win32.SetupName & ".xml", Win32.SetupName, False)
        ' The password must not appear in the file as typed, yet the loaded mailbox below still
        ' returns it as given.
        Assert.DoesNotContain("p4ssw0rd-plain", IO.File.ReadAllText(xFile))

        Dim xLoaded As New AppSettingsCollection
        Assert.Equal(4712, xLoaded.StatusPortBasic)
        Dim xP As AppSettingsScheduler = xLoaded.SettingsScheduler("Work")
        Assert.True(xP.SchedulerServiceActive And xP.ExecuteCmdActive And Not xP.ScanNetworkConnectionUseSpecific)
        ' A mailbox list never set is stored empty, and the fields after it are stored too.
        Assert.Equal({"", "/bin/true"}, {xP.ExecutePollMailboxList, xP.ExecuteCmd})
        Assert.Equal(xProfile.TimePlanList, xP.TimePlanList)
        Dim xM As AppSettingsMailbox = xLoaded.SettingsMailbox("Home")
        ' Boxed values compare by type as well as by value, so Port must load as the Integer 993
        ' and the flags as Boolean.
        Assert.Equal(New Object() {"INBOX;Work;", True, "localhost", 993, True, "sched", "p4ssw0rd-plain", 300, 60},
                     New Object() {xM.MailboxFolder, xM.MailboxActiveIdle, xM.Server, xM.Port, xM.PortSSL, xM.Username, xM.Password, xM.RefreshSocketReset, xM.RefreshSocketRead})
    End Sub

    <Fact>
    Public Sub EmptyPasswordStaysEmpty()
        Dim xSettings As New AppSettingsCollection
        xSettings.SettingsMailbox.Clear()
        xSettings.SettingsMailbox.Add("NoPwd", New AppSettingsMailbox With {.MailboxName = "NoPwd", .Password = ""})
        xSettings.Save()
        ' An empty password saved and loaded again must still be the empty string.
        Assert.Equal("", New AppSettingsCollection().SettingsMailbox("NoPwd").Password)
    End Sub

End Class

Public Class TaskTests

    <Fact>
    Public Sub TaskCmdCountsAndKillsAProgram()
        Dim xProgram As String = IO.Path.Combine(IO.Path.GetTempPath(), "schedtasksleep")
        ' The copy gives the process its own name, so the counts below see only this process.
        IO.File.Copy("/bin/sleep", xProgram, True)
        Dim xProcess As Process = Process.Start(xProgram, "60")
        Try
            ' The program was started as schedtasksleep and is found as SchedTaskSleep.EXE, so the
            ' lookup ignores case and the .EXE suffix.
            Assert.Equal(1, TaskCMD.SearchTask("SchedTaskSleep.EXE"))
            Assert.Equal(1, TaskCMD.KillTask("schedtasksleep"))
            Assert.True(xProcess.WaitForExit(5000))
            ' Once the process has exited, the same name counts zero.
            Assert.Equal(0, TaskCMD.SearchTask("schedtasksleep"))
        Finally
            ' If an assertion failed before KillTask ran, this ends the 60-second sleeper so it is
            ' not left running.
            If Not xProcess.HasExited Then xProcess.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub KillTaskSparesTheCallingProcess()
        Dim xSelf As String = IO.Path.GetFileName(Environment.GetCommandLineArgs()(0))
        ' KillTask returns zero for the process that calls it, and that process still counts at
        ' least once afterwards.
        Assert.Equal(0, TaskCMD.KillTask(xSelf))
        Assert.True(TaskCMD.SearchTask(xSelf) >= 1)
    End Sub

End Class
