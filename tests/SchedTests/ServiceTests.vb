''' <summary>
''' Exercises the scheduler service at three levels: the time plan arithmetic, single worker loops
''' run on the test's own threads, and whole service processes started under mono. Workers report
''' through the trace, which TraceCapture collects, and through message boxes titled "Please donate
''' !!", which BoxDismisser answers and counts. Several tests learn that a worker ended at such a
''' box only from that count. For the process tests the settings are saved before the service
''' starts, each with its own trace file and status port, and a Finally block kills the copy they
''' may leave running.
''' </summary>
Public Class ServiceTests

    ''' <summary>
    ''' Wraps TimeCheckingValid for a throwaway profile; both out values start at 0, so a -1 seen
    ''' afterwards was written by the check.
    ''' </summary>
    Private Shared Function Plan(ByVal pList As String, ByVal pScanTime As DateTime, ByRef pToNext As Long, ByRef pHowLong As Long, Optional ByVal pActive As Boolean = True) As Boolean
        Dim xProfile As AppSettingsScheduler = NewProfile("Plan")
        xProfile.TimePlanActive = pActive
        xProfile.TimePlanList = pList
        pToNext = 0
        pHowLong = 0
        Return SchedLibClient.TimeCheckingValid(True, xProfile, pScanTime, pToNext, pHowLong)
    End Function

    <Fact>
    Public Sub TimePlanRules()
        Dim xToNext, xHowLong As Long
        ' 14 December 2026 is a Monday; the X in the first day field of MondayMorning marks
        ' Monday, as the Tuesday and Sunday cases below bear out.
        Dim xMonday As New DateTime(2026, 12, 14, 9, 15, 0)
        ' Split on "|" an entry gives ten fields: start, end, seven day flags where X marks a day,
        ' and the empty field after the last bar; ";" ends each entry.
        Const MondayMorning As String = "08:00:00|17:30:00|X|0|0|0|0|0|0|;"

        ' An inactive or empty plan is always valid, with no limits.
        Assert.True(Plan(MondayMorning, xMonday.AddDays(1), xToNext, xHowLong, False))
        Assert.Equal({-1L, -1L}, {xToNext, xHowLong})
        ' An empty list counts as no plan at all.
        Assert.True(Plan("", xMonday, xToNext, xHowLong))
        Assert.Equal({-1L, -1L}, {xToNext, xHowLong})

        ' Inside a window: the seconds left in it.
        Assert.True(Plan(MondayMorning, xMonday, xToNext, xHowLong))
        ' From 09:15 to 17:30 is 8 h 15 min, that is 28800 + 900 = 29700 seconds.
        Assert.Equal(29700L, xHowLong)

        ' Outside: the seconds to the next window, later the same week or the next.
        Assert.False(Plan(MondayMorning, xMonday.AddHours(9), xToNext, xHowLong))
        ' At Monday 18:15 the window is over; the next one opens the following Monday at 08:00, 6
        ' days 13 h 45 min later.
        Assert.Equal(6 * 86400L + 13 * 3600L + 45 * 60L, xToNext)
        Assert.False(Plan(MondayMorning & "10:00:00|11:00:00|0|X|0|0|0|0|0|;", xMonday.AddHours(9), xToNext, xHowLong))
        ' The added Tuesday 10:00 entry is only 15 h 45 min away, so the shortest wait over all
        ' entries is the one reported.
        Assert.Equal(15 * 3600L + 45 * 60L, xToNext)
        ' Sunday 09:15 lies on no marked day, so the plan is not valid.
        Assert.False(Plan(MondayMorning, xMonday.AddDays(6), xToNext, xHowLong))

        ' Entries without ten fields are passed over.
        Assert.False(Plan("08:00:00|17:30:00|X|;", xMonday, xToNext, xHowLong))
    End Sub

    <Fact>
    Public Sub NetworkScanRoundSetsTheFlagsForTheImapWorkers()
        ' The listener plays the server the network scan asks; nothing listens on 18081, so
        ' requests there fail.
        Dim xServer As New Net.HttpListener
        xServer.Prefixes.Add("http://127.0.0.1:18080/")
        xServer.Start()
        Dim xFlakyAnswered As Boolean
        Dim xAnswering As New Thread(Sub()
                                         Try
                                             While True
                                                 Dim xContext As Net.HttpListenerContext = xServer.GetContext()
                                                 Dim xPath As String = xContext.Request.Url.AbsolutePath
                                                 ' "/flaky" gets 503 on its first request and 200
                                                 ' after it; every other path gets 200.
                                                 xContext.Response.StatusCode = If(xPath = "/flaky" And Not xFlakyAnswered, 503, 200)
                                                 xFlakyAnswered = xFlakyAnswered Or xPath = "/flaky"
                                                 xContext.Response.Close()
                                             End While
                                         Catch ex As Exception
                                         End Try
                                     End Sub)
        ' Once the listener is closed in the Finally, GetContext throws and the empty Catch ends
        ' the loop.
        xAnswering.IsBackground = True
        xAnswering.Start()
        ' xUp numbers the first non-loopback interface that is up from 1, by its place in
        ' GetAvailableConnections, to match the "Connection#" numbers in the trace.
        Dim xUp As Integer = ConnectionsEnumerator.GetAvailableConnections.IndexOf(
            Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces.First(Function(i) i.OperationalStatus = Net.NetworkInformation.OperationalStatus.Up And
                i.NetworkInterfaceType <> Net.NetworkInformation.NetworkInterfaceType.Loopback).Name) + 1
        Try
            ' Server, "Try Alternative", and whether it answers in the end: "/flaky" fails its first
            ' request only, as a network that comes up while the alternatives are tried.
            For Each xCase As Object() In {New Object() {"127.0.0.1:18080", True, True}, New Object() {"127.0.0.1:18081", True, False}, New Object() {"127.0.0.1:18081", False, False},
                                       New Object() {"127.0.0.1:18080/flaky", True, True}}
                Dim xSettings As New AppSettingsCollection
                xSettings.SettingsScheduler.Clear()
                Dim xProfile As AppSettingsScheduler = NewProfile("Net")
                xProfile.ScanNetworkConnectionActive = True
                xProfile.ScanNetworkConnectionServer = xCase(0)
                xProfile.ScanNetworkConnectionStrict = True
                xProfile.ScanNetworkConnectionAlternative = xCase(1)
                xSettings.SettingsScheduler.Add("Net", xProfile)
                ' The flag starts opposite to the expected result and the checked flag is cleared,
                ' so the asserts below show that the round wrote both.
                SchedLibClient.NETWORKCONNECTIONUP = Not xCase(2)
                SchedLibClient.NETWORKCONNECTIONUP_CHECKED = False
                Using xTrace As New TraceCapture, xBox As New BoxDismisser("Please donate !!")
                    ' One round, then the dated box ends the worker.
                    Dim xWorker As New ThreadManager(xSettings, "Net", "Net", True)
                    xWorker.WorkerThreadScanNetworkConnection()
                    ' One dismissed box marks the end of the single round.
                    Assert.Equal(1, xBox.WaitDismissed(1))
                    Assert.Equal(xCase(2), SchedLibClient.NETWORKCONNECTIONUP)
                    Assert.True(SchedLibClient.NETWORKCONNECTIONUP_CHECKED)
                    ' Each connection is tried by its own number: the one that is up is never refused.
                    Dim xRefused As String() = xTrace.ToString.Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.Contains("Can't use this kind of connection")).ToArray
                    ' The "/" after the number keeps Connection#1 from matching Connection#10.
                    Assert.DoesNotContain(xRefused, Function(l) l.Contains(":Connection#" & xUp & "/"))
                End Using
            Next
        Finally
            xServer.Close()
        End Try
    End Sub

    <Fact>
    Public Sub WheelTimeWorkerEndsAtTheDonateBoxOrWithoutAction()
        ' The worker runs twice: once with the command switched on and once with no action at all.
        For Each xWithAction As Boolean In {True, False}
            Dim xSettings As New AppSettingsCollection
            xSettings.SettingsScheduler.Clear()
            Dim xProfile As AppSettingsScheduler = NewProfile("Wheel")
            xProfile.ScanWheelTimeActive = True
            xProfile.ScanWheelTime = 1
            xProfile.ExecuteCmdActive = xWithAction
            xProfile.ExecuteCmd = "/usr/bin/touch"
            xSettings.SettingsScheduler.Add("Wheel", xProfile)
            Using xTrace As New TraceCapture, xBox As New BoxDismisser("Please donate !!")
                Dim xWorker As New ThreadManager(xSettings, "Wheel", "Wheel", True)
                Dim xThread As New Thread(AddressOf xWorker.WorkerThreadWheelTime)
                xThread.Start()
                ' With an action the worker ends at the donate box; without one it ends by itself
                ' and traces EXIT THREAD Wheeltime.
                Assert.True(xThread.Join(20000))
                ' WaitDismissed(0) returns at once, so the no-action case only checks that no box
                ' was answered.
                Assert.Equal(If(xWithAction, 1, 0), xBox.WaitDismissed(If(xWithAction, 1, 0)))
                ' In neither case may the trace show the command being executed.
                Assert.DoesNotContain("ExecuteCommand", xTrace.ToString)
                Assert.Equal(Not xWithAction, xTrace.ToString.Contains("EXIT THREAD Wheeltime"))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub WorkerWaitsForTheTimePlanWindowAndGoesOn()
        Dim xSettings As New AppSettingsCollection
        xSettings.SettingsScheduler.Clear()
        Dim xProfile As AppSettingsScheduler = NewProfile("Later")
        xProfile.TimePlanActive = True
        ' A window ends the day it begins: near midnight it ends at 23:59:59.
        Dim xStart As DateTime = Now.AddSeconds(3)
        ' Example: a start at 23:57:00 plus five minutes gives 00:02:00 the next day, a different
        ' date, so 23:59:59 is used instead.
        Dim xEnd As DateTime = If(xStart.AddMinutes(5).Date = xStart.Date, xStart.AddMinutes(5), xStart.Date.AddDays(1).AddSeconds(-1))
        xProfile.TimePlanList = xStart.ToString("HH:mm:ss") & "|" & xEnd.ToString("HH:mm:ss") & "|X|X|X|X|X|X|X|;"
        xProfile.ScanWheelTimeActive = True
        xProfile.ScanWheelTime = 1
        xProfile.ExecuteCmdActive = True
        xProfile.ExecuteCmd = "/usr/bin/touch"
        xSettings.SettingsScheduler.Add("Later", xProfile)
        Using xTrace As New TraceCapture, xBox As New BoxDismisser("Please donate !!")
            Dim xWorker As New ThreadManager(xSettings, "Later", "Later", True)
            Dim xThread As New Thread(AddressOf xWorker.WorkerThreadWheelTime)
            xThread.Start()
            Assert.True(xThread.Join(20000))
            ' The trace key shows that the worker waited for the window; round 2 shows that it
            ' went on after the window opened.
            Assert.Contains("_ScanWheeltime_WaitTimePlan_Later", xTrace.ToString)
            Assert.Contains("Round#000002#", xTrace.ToString)
            Assert.Equal(1, xBox.WaitDismissed(1))
        End Using
    End Sub

    <Fact>
    Public Sub SecondStartEndsTheRunningCopyOrSaysItCantBeKilled()
        Dim xSettings As New AppSettingsCollection
        xSettings.SettingsScheduler.Clear()
        ' The test reads this trace file to know that the first copy is up.
        xSettings.TraceFileLocationBasic = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "second-start.txt")
        xSettings.StatusPortBasic = 4715
        ' Saved before any copy starts, because the service writes its trace to the file named
        ' here.
        xSettings.Save()
        Dim xService As String = IO.Path.Combine(NativeFuncs.GetApplicationDirectory, Win32.ServicePrg)
        ' A copy run by another user can't be killed by the second start. That copy runs as nobody,
        ' from a folder anybody can read.
        Dim xCopy As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath, "sched-nobody")).FullName
        ' The service and each DLL beside it are copied, so the copy finds them next to it.
        For Each xFile As String In IO.Directory.GetFiles(NativeFuncs.GetApplicationDirectory, "*.dll").Concat({xService})
            IO.File.Copy(xFile, IO.Path.Combine(xCopy, IO.Path.GetFileName(xFile)), True)
        Next
        For Each xOtherUser As Boolean In {False, True}
            ' Deleted each round so that the wait below sees the new first copy's "Scanning
            ' Listener", not a line from the round before.
            IO.File.Delete(xSettings.TraceFileLocationBasic)
            Dim xFirst As Process = Process.Start("mono", xService)
            Try
                Assert.True(WaitFor(Function() IO.File.Exists(xSettings.TraceFileLocationBasic) AndAlso
                    IO.File.ReadAllText(xSettings.TraceFileLocationBasic).Contains("Scanning Listener"), 15))
                ' Only a box titled exactly SchedService-Starter is answered here.
                Using xBox As New BoxDismisser("^SchedService-Starter$")
                    Dim xSecond As Process = If(xOtherUser,
                        Process.Start("setpriv", "--reuid=nobody --regid=nogroup --clear-groups mono " & IO.Path.Combine(xCopy, Win32.ServicePrg)),
                        Process.Start("mono", xService))
                    ' In both cases the second start must end by itself within 20 seconds.
                    Assert.True(xSecond.WaitForExit(20000))
                    ' Same user: the first copy must be gone within 10 s. Other user:
                    ' WaitForExit(0) only checks that the first copy still runs.
                    Assert.Equal(Not xOtherUser, xFirst.WaitForExit(If(xOtherUser, 0, 10000)))
                    ' Only the start that can't end the first copy shows the box; in the same-user
                    ' round WaitDismissed waits its full five seconds and returns 0.
                    Assert.Equal(If(xOtherUser, 1, 0), xBox.WaitDismissed(1))
                End Using
            Finally
                ' The first copy is still running after the other-user round, so it is killed
                ' here.
                If Not xFirst.HasExited Then xFirst.Kill()
            End Try
        Next
    End Sub

    <Fact>
    Public Sub ServiceGoesOnWhenTwoWorkersReachTheirBoxesAtOnce()
        Dim xSettings As New AppSettingsCollection
        xSettings.SettingsScheduler.Clear()
        xSettings.TraceFileLocationBasic = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "two-boxes.txt")
        xSettings.StatusPortBasic = 4716
        ' Two profiles in one service: Wheel scans every 3 s and Beat on a 30 s heartbeat, and
        ' both run the same command.
        For Each xName As String In {"Wheel", "Beat"}
            Dim xProfile As AppSettingsScheduler = NewProfile(xName)
            xProfile.ScanWheelTimeActive = xName = "Wheel"
            xProfile.ScanWheelTime = 3
            xProfile.ScanPowerHeartbeatActive = xName = "Beat"
            xProfile.ScanPowerHeartbeat = 30
            xProfile.ExecuteCmdActive = True
            xProfile.ExecuteCmd = "/usr/bin/touch"
            xSettings.SettingsScheduler.Add(xName, xProfile)
        Next
        xSettings.Save()
        Using xBox As New BoxDismisser("Please donate !!")
            Dim xService As Process = Process.Start("mono", IO.Path.Combine(NativeFuncs.GetApplicationDirectory, Win32.ServicePrg))
            Try
                ' Both workers end at their dated boxes, answered one after the other.
                Assert.True(WaitFor(Function() xBox.Dismissed = 2, 30))
                ' WaitForExit returning False after two seconds shows that the process lives on
                ' after both boxes.
                Assert.False(xService.WaitForExit(2000))
            Finally
                If Not xService.HasExited Then xService.Kill()
            End Try
        End Using
    End Sub

End Class
