Public Class ImapTests

    <Theory>
    <InlineData(10143, False, "INBOX;Work;", "Work")>
    <InlineData(10993, True, "", "INBOX")>
    Public Sub IdleWorkerRunsThePlanOnNewMailAndLogsOutWhenThePlanEnds(ByVal pPort As Integer, ByVal pSSL As Boolean, ByVal pFolders As String, ByVal pDeliverTo As String)
        ' GetTempFileName creates the marker empty, so ReadAllText in the wait below works before
        ' the command has ever run, and each run of the plan adds one "ran" line.
        Dim xMarker As String = IO.Path.GetTempFileName()
        Dim xCommand As String = xMarker & ".sh"
        IO.File.WriteAllText(xCommand, "#!/bin/sh" & vbLf & "echo ran >> " & xMarker & vbLf)
        ' Without the execute bit the script could not be started directly as a program.
        Process.Start("chmod", "+x " & xCommand).WaitForExit()

        Dim xSettings As New AppSettingsCollection
        xSettings.SettingsScheduler.Clear()
        xSettings.SettingsMailbox.Clear()
        Dim xProfile As AppSettingsScheduler = NewProfile("Idle")
        xProfile.TimePlanActive = True
        ' The window closes twenty seconds from now; its end is what stops the worker and lets the
        ' join below succeed.
        xProfile.TimePlanList = PlanUntil(20)
        xProfile.ScanImapIdleActive = True
        xProfile.ScanImapIdleList = "Home;"
        xProfile.ExecuteCmdActive = True
        xProfile.ExecuteCmd = xCommand
        xProfile.ExecuteSwitchBluetoothActive = True
        xProfile.ExecuteSwitchBluetoothOn = True
        xSettings.SettingsScheduler.Add("Idle", xProfile)
        ' The first case selects INBOX and Work over a plain socket and gets the mail in Work; the
        ' second leaves the folder list empty, uses SSL and expects the mail in INBOX to be seen.
        xSettings.SettingsMailbox.Add("Home", New AppSettingsMailbox With {.MailboxName = "Home", .MailboxFolder = pFolders, .MailboxActiveIdle = True,
            .Server = "localhost", .Port = pPort, .PortSSL = pSSL, .Username = "sched", .Password = "secret", .RefreshSocketReset = 2, .RefreshSocketRead = 60})
        ' No network worker runs in this test, so the shared flag that Win32's network wait polls
        ' is set by hand.
        SchedLibClient.NETWORKCONNECTIONUP = True

        Using xTrace As New TraceCapture, xBox As New BoxDismisser("Please donate !!")
            Dim xWorker As New ThreadManager(xSettings, "Home", "Idle", True)
            Dim xThread As New Thread(AddressOf xWorker.WorkerThreadIdle)
            xThread.Start()
            ' The first SELECT finds the counts unknown and runs the plan once.
            Assert.True(WaitFor(Function() xTrace.ToString.Contains("+ idling") And IO.File.ReadAllText(xMarker).Length > 0, 15), xTrace.ToString)
            DeliverMail(pDeliverTo)
            ' Forty seconds leave room past the twenty-second window for the worker to see the end
            ' and log out.
            Assert.True(xThread.Join(40000), xTrace.ToString)
            Dim xLog As String = xTrace.ToString
            ' Two lines: one run from the first SELECT, one from the delivered mail.
            Assert.Equal(2, IO.File.ReadAllLines(xMarker).Length)
            ' The new mail's EXISTS line is handled once, not again after each read timeout.
            Assert.Single(xLog.Split({vbLf}, StringSplitOptions.None), Function(l) l.Contains("*EXISTS* for Mailbox *Home* are now #1"))
            Assert.Contains("Setup socket *" & If(pSSL, "SSL", "PLAIN") & "*", xLog)
            Assert.Contains("Login SUCCESSFULL", xLog)
            Assert.Contains("Sending: DONE", xLog)
            Assert.Contains("Bluetooth switched (mode 1) to on", xLog)
            Assert.Contains("Timeplan not valid any more", xLog)
            Assert.Contains("LOGOUT", xLog)
            ' With an empty folder list this loop checks nothing.
            For Each xFolder As String In pFolders.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
                Assert.Contains("SELECT """ & xFolder & """", xLog)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub LoginRefusedEndsTheSession()
        Dim xClient As New SchedLibClient("localhost", 10143, False, 5, 60)
        SchedLibClient.NETWORKCONNECTIONUP = True
        Dim xExists, xUidNext As Integer
        Dim xDiff As Boolean
        ' A wrong password ends the session with CantContinueException carrying the server's
        ' AUTHENTICATIONFAILED code.
        Dim xError As CantContinueException = Assert.Throws(Of CantContinueException)(
            Sub() xClient.Connect("Home", "sched", "wrong", "INBOX", xExists, xDiff, xUidNext, NewProfile("Refused")))
        Assert.Contains("Login refused", xError.Message)
        Assert.Contains("AUTHENTICATIONFAILED", xError.Message)

        ' A BAD reply that echoes the user and password must give a message naming the mailbox
        ' followed by MASKED.
        Dim xBad As CantContinueException = Assert.Throws(Of CantContinueException)(
            Function() New LoginCommand(xClient, "Home", "sched", "secret").ProcessBAD("BAD Error in IMAP command LOGIN for sched secret"))
        Assert.Contains("for Home MASKED", xBad.Message)
    End Sub

    <Fact>
    Public Sub CapabilityWithoutIdleStopsTheSession()
        ' Port 1 is never connected; the command only parses the lines handed to it.
        Dim xCapabilities As New CapabilitiesCommand(New SchedLibClient("localhost", 1, False, 1, 1))
        ' The ^ and $ anchor xdotool's name search, so only a window titled exactly SchedLib is
        ' answered.
        Using xBox As New BoxDismisser("^SchedLib$")
            xCapabilities.ProcessUntagged("* CAPABILITY IMAP4rev1 AUTH=PLAIN", "Home", 0, False, 0, NewProfile("NoIdle"))
        End Using
        ' xUnit's Assert.Throws matches the exact type, so the OK line must raise a plain
        ' Exception, not a subclass of it.
        Assert.Throws(Of Exception)(Function() xCapabilities.ProcessOK("OK Capability completed.", "INBOX"))
    End Sub

    <Fact>
    Public Sub NewMailRulesOfSelectAndIdle()
        Dim xClient As New SchedLibClient("localhost", 1, False, 1, 1)
        Dim xRuns As Integer
        ' ExecutePlan is raised once per plan run, so xRuns counts the runs.
        AddHandler xClient.ExecutePlan, Sub(p) xRuns += 1
        Dim xProfile As AppSettingsScheduler = NewProfile("Rules")
        Dim xExists As Integer = 5, xUidNext As Integer = 10, xDiff As Boolean = False
        Dim xSelect As BaseCommand

        ' After SELECT: unchanged counts run nothing, a higher UIDNEXT runs the plan.
        xSelect = New SelectInboxCommand(xClient, "INBOX")
        xSelect.Process("* 5 EXISTS", "Home", "INBOX", xExists, xDiff, xUidNext, xProfile)
        xSelect.Process("* OK [UIDNEXT 10] Predicted next UID", "Home", "INBOX", xExists, xDiff, xUidNext, xProfile)
        Assert.Equal(0, xRuns)
        ' A fresh command stands for each new SELECT; UIDNEXT 11 is above the stored 10, so the
        ' plan runs and 11 is stored.
        xSelect = New SelectInboxCommand(xClient, "INBOX")
        xSelect.Process("* OK [UIDNEXT 11] Predicted next UID", "Home", "INBOX", xExists, xDiff, xUidNext, xProfile)
        Assert.Equal(New Object() {1, 11}, New Object() {xRuns, xUidNext})

        ' Fewer mails run the plan only in diff mode, which then ends. UIDNEXT is read from a
        ' STATUS line too.
        xSelect = New SelectInboxCommand(xClient, "INBOX")
        ' Stored 5, reply 4: fewer mails with diff off, so nothing runs.
        xSelect.Process("* 4 EXISTS", "Home", "INBOX", xExists, xDiff, xUidNext, xProfile)
        xSelect.Process("* STATUS INBOX (MESSAGES 4 UIDNEXT 11)", "Home", "INBOX", xExists, xDiff, xUidNext, xProfile)
        Assert.Equal(1, xRuns)
        ' With diff on and the count set back to 5, the same drop to 4 runs the plan once and
        ' clears the flag.
        xDiff = True
        xExists = 5
        xSelect = New SelectInboxCommand(xClient, "INBOX")
        xSelect.Process("* 4 EXISTS", "Home", "INBOX", xExists, xDiff, xUidNext, xProfile)
        xSelect.Process("* OK [UIDNEXT 11] Predicted next UID", "Home", "INBOX", xExists, xDiff, xUidNext, xProfile)
        Assert.Equal(New Object() {2, False}, New Object() {xRuns, xDiff})

        ' While idling: more mails run the plan, fewer only in diff mode.
        Dim xIdle As New IdleCommand(xClient)
        ' A count above the stored one runs the plan at once while idling.
        xIdle.Process("* 5 EXISTS", "Home", "INBOX", xExists, xDiff, xUidNext, xProfile)
        Assert.Equal(3, xRuns)
        ' The drop to 3 runs nothing without diff mode, but 3 is still stored.
        xIdle.Process("* 3 EXISTS", "Home", "INBOX", xExists, xDiff, xUidNext, xProfile)
        Assert.Equal(New Object() {3, 3}, New Object() {xRuns, xExists})
        xDiff = True
        ' In diff mode the drop from 3 to 2 runs the plan and switches diff off.
        xIdle.Process("* 2 EXISTS", "Home", "INBOX", xExists, xDiff, xUidNext, xProfile)
        Assert.Equal(New Object() {4, False}, New Object() {xRuns, xDiff})
    End Sub

End Class
