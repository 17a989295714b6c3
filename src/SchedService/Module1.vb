' Starts the scheduler program's watchers, each on its own thread: an IMAP idle worker per listed
' mailbox, a network connection scanner, a power heartbeat, a timed wheel per scheduler, and a
' loopback status listener. Main reads an AppSettingsCollection and ends early when the program is
' found running more than once. It then builds one ThreadManager per worker, and each worker loop
' looks up its scheduler or mailbox by name in the shared settings. The network scanner publishes
' its result through the shared SchedLibClient.NETWORKCONNECTIONUP and NETWORKCONNECTIONUP_CHECKED
' flags, which the IMAP workers read to decide whether to connect or wait. Status text goes to one
' loopback client at a time through ServerManager, and trace lines are timestamped by
' TimeTextWriterTraceListener.
Imports System.Threading
Imports System.Net.Sockets
Imports SchedLib
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Module Module1

    ''' <summary>
    ''' Holds the settings and names for one worker. Main builds one instance per thread and gives
    ''' exactly one WorkerThread method as that thread's entry point. Between rounds, each worker
    ''' loop blocks in a SchedLib.Win32 Notify call under a key built from SetupName plus the
    ''' mailbox or scheduler name, so each worker waits on its own key.
    ''' </summary>
    Public Class ThreadManager
        Private m_Thread As Thread
        Private m_AppSettingsCollection As AppSettingsCollection
        Private m_AppSettingsScheduler As AppSettingsScheduler
        Private m_AppSettingsMailbox As AppSettingsMailbox
        ''' <summary>
        ''' For IMAP workers this is a mailbox name. For the network, heartbeat and wheel workers,
        ''' Main passes the scheduler service name here, and those workers use it to look up their
        ''' scheduler.
        ''' </summary>
        Private m_MailboxName As String
        Private m_SchedulerServiceName As String
        Private m_RefreshConnection As Integer
        ''' <summary>
        ''' Read only by WorkerThreadScanNetworkConnection, where it gates the per-connection
        ''' retries. Main passes True for every worker except the IMAP workers.
        ''' </summary>
        Private m_ConnMgrReady As Boolean
        ''' <summary>
        ''' Declared WithEvents so the ExecutePlan event of whichever client is currently assigned
        ''' reaches m_client_ExecutePlan. Reassigning the field in WorkerThreadIdle moves the
        ''' handler over to the new client.
        ''' </summary>
        Private WithEvents m_Client As SchedLibClient

        Property Thread() As Thread
            Get
                Return Me.m_Thread
            End Get
            Set(ByVal value As Thread)
                Me.m_Thread = value
            End Set
        End Property

        Property AppSettingsCollection() As AppSettingsCollection
            Get
                Return Me.m_AppSettingsCollection
            End Get
            Set(ByVal value As AppSettingsCollection)
                Me.m_AppSettingsCollection = value
            End Set
        End Property

        Property AppSettingsScheduler() As AppSettingsScheduler
            Get
                Return Me.m_AppSettingsScheduler
            End Get
            Set(ByVal value As AppSettingsScheduler)
                Me.m_AppSettingsScheduler = value
            End Set
        End Property

        Property AppSettingsMailbox() As AppSettingsMailbox
            Get
                Return Me.m_AppSettingsMailbox
            End Get
            Set(ByVal value As AppSettingsMailbox)
                Me.m_AppSettingsMailbox = value
            End Set
        End Property

        Property MailboxName() As String
            Get
                Return Me.m_MailboxName
            End Get
            Set(ByVal value As String)
                Me.m_MailboxName = value
            End Set
        End Property

        Property SchedulerServiceName() As String
            Get
                Return Me.m_SchedulerServiceName
            End Get
            Set(ByVal value As String)
                Me.m_SchedulerServiceName = value
            End Set
        End Property

        Property RefreshConnection() As Integer
            Get
                Return Me.m_RefreshConnection
            End Get
            Set(ByVal value As Integer)
                Me.m_RefreshConnection = value
            End Set
        End Property

        Property ConnMgrReady() As Boolean
            Get
                Return Me.m_ConnMgrReady
            End Get
            Set(ByVal value As Boolean)
                Me.m_ConnMgrReady = value
            End Set
        End Property

        Property Client() As SchedLibClient
            Get
                Return Me.m_Client
            End Get
            Set(ByVal value As SchedLibClient)
                Me.m_Client = value
            End Set
        End Property


        ''' <summary>
        ''' Runs the scheduler's plan when the client raises ExecutePlan. The wheel worker calls the
        ''' same shared ExecutePlanDoIt directly.
        ''' </summary>
        Private Sub m_client_ExecutePlan(ByVal pAppSettingsScheduler As AppSettingsScheduler) Handles m_Client.ExecutePlan
            SchedLibClient.ExecutePlanDoIt(pAppSettingsScheduler)
        End Sub

        ''' <summary>
        ''' Stores only the settings, the two names and the flag. Thread, Client and the scheduler
        ''' and mailbox settings properties are left unset by this constructor, and WorkerThreadIdle
        ''' creates its own client.
        ''' </summary>
        Public Sub New(ByVal pAppSettingsCollection As AppSettingsCollection, ByVal pMailboxName As String, ByVal pSchedulerServiceName As String, ByVal pConnMgrReady As Boolean)
            Me.m_AppSettingsCollection = pAppSettingsCollection
            Me.m_MailboxName = pMailboxName
            Me.m_SchedulerServiceName = pSchedulerServiceName
            Me.m_ConnMgrReady = pConnMgrReady
        End Sub


        ''' <summary>
        ''' Keeps one mailbox under IMAP idle for as long as the scheduler's time plan allows. Each
        ''' round takes one of three paths. When the network flag is up it calls Connect once. When
        ''' the scanner has checked and found no network it waits for a network-connect event.
        ''' Outside the time plan it sleeps until the next window.
        ''' </summary>
        Public Sub WorkerThreadIdle()
            With Me
                Dim Scheduler As AppSettingsScheduler
                Dim M As AppSettingsMailbox

                ' Both lookups index the shared settings by name. The scheduler comes from
                ' SchedulerServiceName, and the mailbox from MailboxName, which Main takes from
                ' the scheduler's ScanImapIdleList.
                Scheduler = .AppSettingsCollection.SettingsScheduler(.SchedulerServiceName)
                M = .AppSettingsCollection.SettingsMailbox(.MailboxName)

                Dim rnd As Integer = 0
                Dim key As String
                ' Set only by a CantContinueException. It is acted on at the start of the next
                ' round that falls inside the time plan, where the thread disconnects and ends.
                Dim FATALCRASH As Boolean = False

                ' _EXISTS, _UIDNEXT and _EXISTSDiff live outside the loop, so they carry across
                ' rounds. They are reset only in the time-plan wait branch, and _EXISTS and _UIDNEXT
                ' only when ScanImapIdleEmailEXISTSReset is set.
                Dim _EXISTS As Integer = -1
                Dim _UIDNEXT As Integer = -1
                Dim _EXISTSDiff As Boolean = True


                ' One client per thread. It is replaced after every Connect failure, so the next
                ' round starts from a new client object built from the same mailbox settings.
                .Client = New SchedLibClient(M.Server, M.Port, M.PortSSL, M.RefreshSocketReset, M.RefreshSocketRead)
                Do
                    Dim _WaitForTime As Boolean = False
                    Dim _TimeBegin As Long = -1
                    Dim _WaitSec As Long = -1
                    ' Without an active time plan the worker always proceeds, and _TimeBegin and
                    ' _WaitSec stay at -1. With a plan, the check decides whether now is inside a
                    ' window. _TimeBegin then gives the delay until the next window starts, and
                    ' _WaitSec gives the longest the network wait may last, as their log lines
                    ' state.
                    If Scheduler.TimePlanActive Then _WaitForTime = SchedLibClient.TimeCheckingValid(True, Scheduler, Now, _TimeBegin, _WaitSec) Else _WaitForTime = True
                    ' A go-ahead with no limit from the check gets the fallback 24*60*60*1000 =
                    ' 86,400,000, so the network-connect wait below still receives a positive
                    ' bound.
                    If _WaitForTime And _WaitSec = -1 Then _WaitSec = 24 * 60 * 60 * 1000
                    ' For any positive _WaitSec this lies after Now, so the comparison below
                    ' passes and the network flag decides the branch.
                    Dim verylongtimeafter As Date = DateAdd(DateInterval.Second, _WaitSec, Now)
                    If _WaitForTime Then
                        ' A failure recorded in an earlier round ends the thread here. Disconnect
                        ' errors are swallowed because the thread is leaving either way.
                        If FATALCRASH Then
                            Try
                                Trace.WriteLine("ScanImapIdle: EXIT THREAD in round #" & Right("00000" & rnd, 6) & "# for Mailbox: " & Me.MailboxName & ", because critical error doesn't makes sense to proceed any more.")
                                .Client.Disconnect()
                            Catch ex As Exception
                            End Try
                            Exit Do
                        Else

                            ' Connects only when the flag is up, either set by the network scanner
                            ' or fixed by Main when no scanner is configured.
                            If SchedLibClient.NETWORKCONNECTIONUP And (verylongtimeafter > Now) Then
                                ' Counts connect attempts only. It appears in the exit trace
                                ' padded to six digits, so 7 becomes 000007 and 123 becomes
                                ' 000123.
                                rnd += 1

                                Try
                                    Trace.WriteLine("ScanImapIdle: Connection to mailbox *" & Me.MailboxName & "*. Now will check Imap Idle Mailbox.")
                                    ' _EXISTS, _EXISTSDiff and _UIDNEXT go into every Connect, so
                                    ' values from the previous round reach the next one. Scheduler
                                    ' is passed as well.
                                    .Client.Connect(M.MailboxName, M.Username, M.Password, M.MailboxFolder, _EXISTS, _EXISTSDiff, _UIDNEXT, Scheduler)
                                    Trace.WriteLine("ScanImapIdle: Connection closed to mailbox *" & Me.MailboxName & "*. Now will proceed with handling for Imap Idle.")


                                    Dim DateBasic As New Date(2010, 2, 10)
                                    ' Past a fixed date, a modal message box blocks this thread
                                    ' until it is dismissed, and Exit Do then ends the worker
                                    ' after a Connect that did not throw.
                                    If Now > DateBasic Then MsgBox("Please help to hold the application on *FREEWARE* mode and DONATE my work !" & vbLf & "Otherwise i must sell it !" & vbLf & "How to do it ?" & vbLf & "Please look at XDA and search for *" & SchedLib.Win32.SetupName & "*" & vbLf & "There you'll find it on first posting" & vbLf & "Thank you - See you Dorian", MsgBoxStyle.OkOnly, "Please donate !!") : Exit Do
                                Catch ex As SchedLib.CantContinueException
                                    ' A CantContinueException is not retried. The flag makes the
                                    ' next in-plan round end the thread, and the client is still
                                    ' replaced so that round's Disconnect has an object to call.
                                    ' MsgBox blocks this worker until the user closes it.
                                    MsgBox("ScanImapIdle: This error shouldn't happen. Mailbox: *" & Me.MailboxName & "* can't continue, exiting thread worker." & vbLf & "Exception Message: " & ex.Message)
                                    Trace.WriteLine("ScanImapIdle: This error shouldn't happen. Mailbox: *" & Me.MailboxName & "* can't continue, exiting thread worker." & vbLf & "Exception Message: " & ex.Message)
                                    FATALCRASH = True
                                    .Client.Disconnect()
                                    .Client = New SchedLibClient(M.Server, M.Port, M.PortSSL, M.RefreshSocketReset, M.RefreshSocketRead)
                                Catch ex As Exception
                                    ' Any other failure is treated as a socket problem: the client
                                    ' is rebuilt and the next round retries. IsConnected only
                                    ' chooses between the two log lines and does not change the
                                    ' flow.
                                    Trace.WriteLine("ScanImapIdle: Connect-Exception of Mailbox: *" & Me.MailboxName & "*. Socket errored out. Error message:" & vbCrLf & ex.ToString)
                                    .Client.Disconnect()
                                    .Client = New SchedLibClient(M.Server, M.Port, M.PortSSL, M.RefreshSocketReset, M.RefreshSocketRead)
                                    If .Client.IsConnected(M.Server) Then
                                        Trace.WriteLine("ScanImapIdle: Connect-Exception repaired: Connection to Server:  *" & M.Server & "* seems to be, that connection now established again.")
                                    Else
                                        Trace.WriteLine("ScanImapIdle: Connect-Exception not repaired: Connection to Server:  *" & M.Server & "* seems to be, that connection couldn't established.")
                                    End If

                                End Try

                            ElseIf SchedLibClient.NETWORKCONNECTIONUP = False And SchedLibClient.NETWORKCONNECTIONUP_CHECKED Then


                                ' Reached only when the scanner has finished a check and found no
                                ' network. If no check has finished yet, neither branch runs and
                                ' the loop starts the next round at once.
                                Trace.WriteLine("ScanImapIdle: Waiting for valid NetworkConnection (but max until " & DateAdd(DateInterval.Second, _WaitSec, Now).ToString("yyyy-MM-dd\/HH:mm:ss") & " = " & _WaitSec & "sec.) to proceed with checking Mailbox: *" & Me.MailboxName & "*")
                                ' The key carries the mailbox name, so each IMAP worker waits on
                                ' its own entry while the network-connect event is awaited for at
                                ' most _WaitSec.
                                key = SchedLib.Win32.SetupName & "_ScanImapIdle_WaitForConnect_" & Me.MailboxName
                                SchedLib.Win32.NotifyEventNetConnect(key, _WaitSec)

                                Trace.WriteLine("ScanImapIdle: Found a valid NetworkConnection to proceed with checking Mailbox: *" & Me.MailboxName & "*")

                                Dim DateBasic As New Date(2010, 2, 15)
                                ' This is the same fixed-date box as after Connect, but here Exit
                                ' Sub leaves the worker directly.
                                If Now > DateBasic Then MsgBox("Please help to hold the application on *FREEWARE* mode and DONATE my work !" & vbLf & "Otherwise i must sell it !" & vbLf & "How to do it ?" & vbLf & "Please look at XDA and search for *" & SchedLib.Win32.SetupName & "*" & vbLf & "There you'll find it on first posting" & vbLf & "Thank you - See you Dorian", MsgBoxStyle.OkOnly, "Please donate !!") : Exit Sub
                            End If
                        End If
                    Else
                        ' Outside the time plan, the worker sleeps until the next window, using
                        ' _TimeBegin from the time check. The log shows the start as Now plus that
                        ' many seconds, so 3600 gives a start one hour ahead.
                        key = SchedLib.Win32.SetupName & "_ScanImapIdle_WaitTimePlan_" & Me.MailboxName
                        Trace.WriteLine("ScanImapIdle: TimePlan Waiting: *" & key & "*. Start on: " & DateAdd(DateInterval.Second, _TimeBegin, Now))
                        SchedLib.Win32.NotifyWaiting(key, _TimeBegin)

                        Dim DateBasic As New Date(2010, 2, 15)
                        If Now > DateBasic Then MsgBox("Please help to hold the application on *FREEWARE* mode and DONATE my work !" & vbLf & "Otherwise i must sell it !" & vbLf & "How to do it ?" & vbLf & "Please look at XDA and search for *" & SchedLib.Win32.SetupName & "*" & vbLf & "There you'll find it on first posting" & vbLf & "Thank you - See you Dorian", MsgBoxStyle.OkOnly, "Please donate !!") : Exit Sub
                        ' With the reset option, the next window starts with no remembered mailbox
                        ' counters, as on the thread's first round.
                        If Scheduler.ScanImapIdleEmailEXISTSReset Then
                            _EXISTS = -1
                            _UIDNEXT = -1
                        End If
                        ' _EXISTSDiff is set back to True before every new time-plan window.
                        _EXISTSDiff = True
                    End If
                Loop

            End With
        End Sub

        ''' <summary>
        ''' Decides whether the network is usable and publishes the answer in the shared
        ''' SchedLibClient flags for the IMAP workers. A round asks the native connection manager
        ''' for the configured connection, then probes the server by DNS and then by HTTP. If both
        ''' probes fail, it tries connections one by one, and it ends with a final HTTP test that
        ''' alone sets NETWORKCONNECTIONUP. It then waits either for the refresh interval or for a
        ''' disconnect event.
        ''' </summary>
        Public Sub WorkerThreadScanNetworkConnection()
            With Me

                Dim Scheduler As AppSettingsScheduler
                ' MailboxName holds the scheduler service name for this worker, because Main
                ' passes that name for both.
                Scheduler = .AppSettingsCollection.SettingsScheduler(.MailboxName)
                Dim _strServerSource As String = Scheduler.ScanNetworkConnectionServer
                Dim URL As String

                If _strServerSource.Contains("http://") Then URL = _strServerSource Else URL = "http://" & _strServerSource
                Dim _UseSpecific As Boolean = Scheduler.ScanNetworkConnectionUseSpecific
                Dim _Strict As Boolean = Scheduler.ScanNetworkConnectionStrict
                Dim _Alternative As Boolean = Scheduler.ScanNetworkConnectionAlternative
                Dim _Connection As Integer = Scheduler.ScanNetworkConnection
                ' Per its log line, _Refresh is the number of seconds to wait before the next
                ' round when the network is found down.
                Dim _Refresh As Integer = Scheduler.ScanNetworkConnectionRefresh

                Dim key As String
                Dim rnd As Integer = 0
                ' RES is set by the first probe of each round.
                Dim RES As Boolean

                Do

                    rnd += 1

                    Dim _WaitForTime As Boolean = False
                    Dim _TimeBegin As Long = -1
                    Dim _WaitSec As Long = -1
                    ' With no time plan every round runs, and _WaitSec then stays -1.
                    If Scheduler.TimePlanActive Then _WaitForTime = SchedLibClient.TimeCheckingValid(True, Scheduler, Now, _TimeBegin, _WaitSec) Else _WaitForTime = True
                    If _WaitForTime Then
                        Dim _ErrorText As New System.Text.StringBuilder(1024)
                        ' A first attempt with the configured connection. A result of -1 only adds
                        ' a log line, and the round continues with the probes either way.
                        Dim cmr As Integer = NativeFuncs.ensureconnected(_ErrorText, URL, _UseSpecific, _Strict, _Connection)
                        If cmr = -1 Then
                            Trace.WriteLine("ScanNetworkConnection: Connection Manager: can't ensure connected-continuing anyway." & _ErrorText.ToString)
                        Else
                            Trace.WriteLine("ScanNetworkConnection: Connection Manager: ready and seems to be working.")
                        End If

                        ' The request object built here is used only when the DNS probe fails.
                        Dim httpRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(URL)
                        Dim httpResponse As System.Net.HttpWebResponse

                        ' CouldItConnected resolves the server name, and a failed lookup marks the
                        ' network down at once, before the HTTP probe. RES ends False only when
                        ' both the DNS lookup and the HTTP request fail.
                        If Not CouldItConnected(_strServerSource) Then
                            SchedLibClient.NETWORKCONNECTIONUP = False

                            Trace.WriteLine("ScanNetworkConnection: Connection Manager: Only IP-Address 127.0.0.1 is configured. Seems to be no connection is established.")

                            Try
                                httpResponse = httpRequest.GetResponse()
                                httpResponse.Close()
                                RES = True


                            Catch ex As Exception
                                Trace.WriteLine("ScanNetworkConnection: HTTP request error:" & ex.ToString)
                                RES = False

                            End Try

                        Else
                            Trace.WriteLine("ScanNetworkConnection: Connection is established and tested against server: " & _strServerSource)
                            RES = True
                        End If


                        ' Retries over individual connections run only after both probes failed,
                        ' and only when the connection manager was reported ready.
                        If Not RES Then

                            ' Used for connmax and for naming connection N in the logs as list
                            ' entry N - 1.
                            Dim l As List(Of String) = ConnectionsEnumerator.GetAvailableConnections()
                            Dim connmax As Integer = l.Count


                            If (.ConnMgrReady) Then

                                Dim connstrict As String
                                ' This is only a log label; the _Strict flag itself goes to the
                                ' native call.
                                If (_Strict) Then
                                    connstrict = "Force"
                                Else
                                    connstrict = "Flexi"
                                End If


                                Dim InpChkConn As Integer
                                ' Alternative mode tries every available connection in turn.
                                ' InpChkConn is 1-based, as the stored connection, for the log and
                                ' the native call, and InpChkConn - 1 indexes the list. With
                                ' connmax = 3, connections 1, 2 and 3 are tried. An empty list
                                ' tries nothing.
                                If (_Alternative) Then
                                    InpChkConn = 1
                                    While InpChkConn < connmax + 1

                                        ' Passes True to force the numbered connection, unlike the
                                        ' single mode, which passes _UseSpecific.
                                        Dim _cres As Integer = NativeFuncs.ensureconnected(_ErrorText, URL, True, _Strict, InpChkConn)
                                        If _cres = -1 Then
                                            Trace.WriteLine("ScanNetworkConnection: Multi/" & _
                                                connstrict & _
                                                ":Connection#" & InpChkConn & _
                                                "/" & connmax & _
                                                "#(" & l.Item(InpChkConn - 1) & ")" & _
                                                " Mailbox:" & Me.MailboxName & _
                                                ":Can't use this kind of connection.")
                                        Else


                                            Try
                                                ' The HTTP request is only a probe. Its failure is
                                                ' logged, and the loop still consults DNS below.
                                                Dim _httpRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(URL)
                                                Dim _httpResponse As System.Net.HttpWebResponse = _httpRequest.GetResponse()
                                                _httpResponse.Close()


                                            Catch ex As Exception
                                                Trace.WriteLine("ScanNetworkConnection: Multi/" & _
                                                    connstrict & _
                                                    ":Connection#" & InpChkConn & _
                                                    "/" & connmax & _
                                                    "#(" & l.Item(InpChkConn - 1) & ")" & _
                                                    " Mailbox:" & Me.MailboxName & _
                                                    ":Http request error:" & ex.ToString)

                                            End Try

                                        End If

                                        ' Success is judged by DNS alone, after the HTTP attempt.
                                        ' The first connection that makes the server resolve ends
                                        ' the search, and later connections are not tried.
                                        If CouldItConnected(_strServerSource) Then _
                                            Trace.WriteLine("ScanNetworkConnection: Multi/" & _
                                                connstrict & _
                                                ":Connection#" & InpChkConn & _
                                                "/" & connmax & _
                                                "#(" & l.Item(InpChkConn - 1) & ")" & _
                                                " Mailbox:" & Me.MailboxName & _
                                                ":Http request successfull, this connection is active working now") : Exit While

                                        InpChkConn += 1
                                    End While

                                Else
                                    ' Single mode tries only the configured connection, using the
                                    ' _UseSpecific flag instead of forcing it.
                                    InpChkConn = _Connection

                                    ' _Connection is not bounded by connmax. ElementAtOrDefault
                                    ' keeps the log lines from throwing and writes an empty name
                                    ' when, for instance, _Connection is 5 but only 3 connections
                                    ' exist.
                                    Dim _cres As Integer = NativeFuncs.ensureconnected(_ErrorText, URL, _UseSpecific, _Strict, InpChkConn)
                                    If _cres = -1 Then
                                        Trace.WriteLine("ScanNetworkConnection: Singl/" & _
                                            connstrict & _
                                            ":Connection#" & InpChkConn & _
                                            "/" & connmax & _
                                            "#(" & l.ElementAtOrDefault(InpChkConn - 1) & ")" & _
                                            " Mailbox:" & Me.MailboxName & _
                                            ":Can't use this kind of connection.")
                                    Else


                                        Try
                                            Dim _httpRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(URL)
                                            Dim _httpResponse As System.Net.HttpWebResponse = _httpRequest.GetResponse()
                                            _httpResponse.Close()


                                        Catch ex As Exception
                                            Trace.WriteLine("ScanNetworkConnection: Singl/" & _
                                                connstrict & _
                                                ":Connection#" & InpChkConn & _
                                                "/" & connmax & _
                                                "#(" & l.ElementAtOrDefault(InpChkConn - 1) & ")" & _
                                                " Mailbox:" & Me.MailboxName & _
                                                ":Http request error:" & ex.ToString)

                                        End Try

                                    End If

                                    ' Only logs; unlike the alternative mode, there is no loop to
                                    ' leave.
                                    If CouldItConnected(_strServerSource) Then _
                                        Trace.WriteLine("ScanNetworkConnection: Singl/" & _
                                            connstrict & _
                                            ":Connection#" & InpChkConn & _
                                            "/" & connmax & _
                                            "#(" & l.ElementAtOrDefault(InpChkConn - 1) & ")" & _
                                            " Mailbox:" & Me.MailboxName & _
                                            ":Http request successfull, this connection is active working now")
                                End If



                            End If


                        End If

                        ' Final test. Both branches first clear the flag, and only a successful
                        ' HTTP request to the server sets it back to True. The DNS result only
                        ' changes the log text. A new request asks again over the connection now
                        ' in use.
                        httpRequest = System.Net.WebRequest.Create(URL)
                        If Not CouldItConnected(_strServerSource) Then
                            SchedLibClient.NETWORKCONNECTIONUP = False

                            Trace.WriteLine("ScanNetworkConnection: Final Test: Seems to be no connection is established.")

                            Try
                                httpResponse = httpRequest.GetResponse()
                                httpResponse.Close()

                                Trace.WriteLine("ScanNetworkConnection: Final Test: Connection is established and tested(small problems) against server: " & _strServerSource)
                                SchedLibClient.NETWORKCONNECTIONUP = True

                            Catch ex As Exception
                                Trace.WriteLine("ScanNetworkConnection: Final Test: Against: server: " & _strServerSource & ". HTTP request error:" & ex.ToString)
                                SchedLibClient.NETWORKCONNECTIONUP = False

                            End Try

                        Else
                            SchedLibClient.NETWORKCONNECTIONUP = False

                            Trace.WriteLine("ScanNetworkConnection: Final Test: Seems to be connection is established.")

                            Try
                                httpResponse = httpRequest.GetResponse()
                                httpResponse.Close()

                                Trace.WriteLine("ScanNetworkConnection: Final Test: Connection is established and tested(no problems) against server: " & _strServerSource)
                                SchedLibClient.NETWORKCONNECTIONUP = True

                            Catch ex As Exception
                                Trace.WriteLine("ScanNetworkConnection: Final Test: Against: server: " & _strServerSource & ". HTTP request error:" & ex.ToString)
                                SchedLibClient.NETWORKCONNECTIONUP = False

                            End Try


                        End If

                        ' Set after every in-plan round, so IMAP workers that find the flag down
                        ' switch from retrying rounds to waiting on the network-connect event.
                        SchedLibClient.NETWORKCONNECTIONUP_CHECKED = True

                        Dim DateBasic As New Date(2010, 2, 10)
                        ' After the fixed date, a blocking message box appears and the worker
                        ' ends, leaving both flags as just set.
                        If Now > DateBasic Then MsgBox("Please help to hold the application on *FREEWARE* mode and DONATE my work !" & vbLf & "Otherwise i must sell it !" & vbLf & "How to do it ?" & vbLf & "Please look at XDA and search for *" & SchedLib.Win32.SetupName & "*" & vbLf & "There you'll find it on first posting" & vbLf & "Thank you - See you Dorian", MsgBoxStyle.OkOnly, "Please donate !!") : Exit Sub

                        ' When the network is down, the worker sleeps _Refresh and tests again.
                        ' When it is up, it waits for a disconnect event for at most _WaitSec + 1.
                        ' With no time plan _WaitSec is -1, so the value passed is 0.
                        If Not SchedLibClient.NETWORKCONNECTIONUP Then
                            key = SchedLib.Win32.SetupName & "_ScanNetworkConnection_" & Scheduler.SchedulerServiceName
                            Trace.WriteLine("ScanNetworkConnection: Connection Refresh Waiter: Wheel starting again in " & _Refresh & "sec.")
                            SchedLib.Win32.NotifyWaiting(key, _Refresh)
                        Else
                            Trace.WriteLine("ScanNetworkConnection: Connection is established and checking against *Network Disconnection* (but max until " & DateAdd(DateInterval.Second, _WaitSec, Now).ToString("yyyy-MM-dd\/HH:mm:ss") & " = " & _WaitSec & "sec.) is activated.")
                            key = SchedLib.Win32.SetupName & "_ScanNetworkConnection_WaitForDisconnect_" & Scheduler.SchedulerServiceName
                            SchedLib.Win32.NotifyEventNetDisconnect(key, _WaitSec + 1)
                        End If
                    Else
                        ' Outside the plan both flags are cleared. This keeps IMAP workers from
                        ' connecting, and also from the network-connect wait, which needs the
                        ' checked flag.
                        SchedLibClient.NETWORKCONNECTIONUP = False
                        SchedLibClient.NETWORKCONNECTIONUP_CHECKED = False
                        key = SchedLib.Win32.SetupName & "_ScanNetworkConnection_WaitTimePlan_" & Scheduler.SchedulerServiceName
                        Trace.WriteLine("TimePlan Waiting: *" & key & "*. Start on: " & DateAdd(DateInterval.Second, _TimeBegin, Now))
                        SchedLib.Win32.NotifyWaiting(key, _TimeBegin)
                    End If
                Loop
            End With
        End Sub

        Public Shared Function CouldItConnected(ByVal server As String) As Boolean
            Try

                ' Get DNS host information.
                Try
                    ' Len(server & "_") is 1 only for an empty or Nothing server. "" gives "_"
                    ' with length 1 and skips the lookup, while "host" gives "host_" with length
                    ' 5.
                    If Len(server & "_") > 1 Then
                        System.Net.Dns.GetHostEntry(server)

                        Return True
                    End If
                Catch ex As Exception
                    Return False
                End Try

                Dim hostloopip As String
                Dim hostNameToResolve As String = System.Net.Dns.GetHostName()
                Dim hostName As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(hostNameToResolve)
                hostloopip = hostName.AddressList(0).ToString



                If hostloopip <> System.Net.IPAddress.Parse("127.0.0.1").ToString Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                Trace.WriteLine(":Error in function IsConnected() with Message: " & ex.Message)


                Return False

            End Try
        End Function

        ''' <summary>
        ''' Runs the scheduler's plan on a fixed interval while inside the time plan and while every
        ''' enabled file and process condition holds. If no Execute action is active, the worker
        ''' ends on its first pass.
        ''' </summary>
        Public Sub WorkerThreadWheelTime()
            With Me

                Dim Scheduler As AppSettingsScheduler
                Scheduler = .AppSettingsCollection.SettingsScheduler(.MailboxName)
                Dim _TimePlanActive As Boolean = Scheduler.TimePlanActive

                Dim key As String
                Dim rnd As Integer
                Dim FATALCRASH As Boolean

                ' Here FATALCRASH means that no action is enabled. It is decided once, before the
                ' loop, and never changes afterwards.
                If Scheduler.ExecutePollMailboxActive Or Scheduler.ExecuteCmdActive Or Scheduler.ExecuteKillActive Or Scheduler.ExecutePlaySoundActive Or Scheduler.ExecuteSwitchRadioActive Or Scheduler.ExecuteSwitchGPRSActive Or Scheduler.ExecuteSwitchWlanActive Or Scheduler.ExecuteSwitchBluetoothActive Then
                    FATALCRASH = False
                Else
                    FATALCRASH = True
                End If

                Do
                    If FATALCRASH Then
                        Try
                            Trace.WriteLine("---------------------------------------------------------------------------------------------")
                            ' rnd is still 0 on this path, so the log shows round 000000.
                            Trace.WriteLine("EXIT THREAD Wheeltime: Round #" & Right("00000" & rnd, 6) & "# for Scheduler Plan: " & Scheduler.SchedulerServiceName & ", because error doesn't makes sense to proceed any more.")
                            Trace.WriteLine("---------------------------------------------------------------------------------------------")
                            ' Client is not set by the constructor; any failure of this call is
                            ' absorbed by the Try.
                            .Client.Disconnect()
                        Catch ex As Exception
                        End Try
                        Exit Do
                    Else
                        rnd += 1
                        Trace.WriteLine("Wheeltime Waiting: Round#" & Right("00000" & rnd, 6) & "# :Begin now for Scheduler Plan:" & Scheduler.SchedulerServiceName)

                        Dim _WaitForTime As Boolean
                        Dim _TimeBegin As Long
                        Dim _WaitSec As Long
                        If _TimePlanActive Then _WaitForTime = SchedLibClient.TimeCheckingValid(True, Scheduler, Now, _TimeBegin, _WaitSec) Else _WaitForTime = True
                        If _WaitForTime Then

                            Dim DateBasic As New Date(2010, 2, 12)
                            If Now > DateBasic Then MsgBox("Please help to hold the application on *FREEWARE* mode and DONATE my work !" & vbLf & "Otherwise i must sell it !" & vbLf & "How to do it ?" & vbLf & "Please look at XDA and search for *" & SchedLib.Win32.SetupName & "*" & vbLf & "There you'll find it on first posting" & vbLf & "Thank you - See you Dorian", MsgBoxStyle.OkOnly, "Please donate !!") : Exit Sub

                            ' The four checks form an AND chain. Each enabled check first clears
                            ' the go-ahead and sets it back only if its condition holds, and once
                            ' the go-ahead is False the later checks are skipped. Len("0" & name)
                            ' > 1 just requires a non-empty name, so "" gives "0" of length 1 and
                            ' the check is skipped.
                            If _WaitForTime And Scheduler.ScanFileExistActive And Len("0" & Scheduler.ScanFileExist) > 1 Then
                                _WaitForTime = False
                                If System.IO.File.Exists(Scheduler.ScanFileExist) Then
                                    _WaitForTime = True
                                End If
                            End If

                            If _WaitForTime And Scheduler.ScanFileNotExistActive And Len("0" & Scheduler.ScanFileNotExist) > 1 Then
                                _WaitForTime = False
                                If Not System.IO.File.Exists(Scheduler.ScanFileNotExist) Then
                                    _WaitForTime = True
                                End If
                            End If

                            If _WaitForTime And Scheduler.ScanApplRunningActive And Len("0" & Scheduler.ScanApplRunning) > 1 Then
                                _WaitForTime = False
                                ' SearchTask is read as a count of matching processes: more than 0
                                ' means running, and less than 1 means not running.
                                If SchedLib.TaskCMD.SearchTask(Scheduler.ScanApplRunning) > 0 Then
                                    _WaitForTime = True
                                End If
                            End If

                            If _WaitForTime And Scheduler.ScanApplNotRunningActive And Len("0" & Scheduler.ScanApplNotRunning) > 1 Then
                                _WaitForTime = False
                                If SchedLib.TaskCMD.SearchTask(Scheduler.ScanApplNotRunning) < 1 Then
                                    _WaitForTime = True
                                End If
                            End If

                            ' The wait below starts only after ExecutePlanDoIt returns. Whether or
                            ' not the conditions let the plan run, the wheel then waits
                            ' ScanWheelTime.
                            If _WaitForTime Then
                                SchedLibClient.ExecutePlanDoIt(Scheduler)
                            End If

                            key = SchedLib.Win32.SetupName & "_ScanWheeltime_" & Scheduler.SchedulerServiceName

                            Trace.WriteLine("Wheeltime Waiting: Starting wheel again in " & Scheduler.ScanWheelTime & "sec. = " & Now.ToString("yyyy-MM-dd\/HH:mm:ss"))
                            SchedLib.Win32.NotifyWaiting(key, Scheduler.ScanWheelTime)
                        Else
                            ' Outside the plan, the wait runs until the next window, and no
                            ' conditions are evaluated.
                            key = SchedLib.Win32.SetupName & "_ScanWheeltime_WaitTimePlan_" & Scheduler.SchedulerServiceName
                            Trace.WriteLine("Wheeltime Waiting: *" & key & "*. Start on: " & DateAdd(DateInterval.Second, _TimeBegin, Now).ToString("yyyy-MM-dd\/HH:mm:ss"))
                            SchedLib.Win32.NotifyWaiting(key, _TimeBegin)
                        End If
                    End If
                Loop

            End With
        End Sub


        ''' <summary>
        ''' Waits through NotifyPowerHeartbeatWaiting for ScanPowerHeartbeat on each round inside
        ''' the time plan, and sleeps until the next window otherwise. It uses the same one-time
        ''' action check as the wheel worker and ends at once when the scheduler has no Execute
        ''' action enabled.
        ''' </summary>
        Public Sub WorkerThreadPowerHeartbeat()
            With Me

                Dim Scheduler As AppSettingsScheduler
                Scheduler = .AppSettingsCollection.SettingsScheduler(.MailboxName)
                Dim _TimePlanActive As Boolean = Scheduler.TimePlanActive

                Dim key As String
                Dim rnd As Integer
                Dim FATALCRASH As Boolean

                If Scheduler.ExecutePollMailboxActive Or Scheduler.ExecuteCmdActive Or Scheduler.ExecuteKillActive Or Scheduler.ExecutePlaySoundActive Or Scheduler.ExecuteSwitchRadioActive Or Scheduler.ExecuteSwitchGPRSActive Or Scheduler.ExecuteSwitchWlanActive Or Scheduler.ExecuteSwitchBluetoothActive Then
                    FATALCRASH = False
                Else
                    FATALCRASH = True
                End If

                Do
                    If FATALCRASH Then
                        Try
                            Trace.WriteLine("---------------------------------------------------------------------------------------------")
                            Trace.WriteLine("EXIT THREAD PowerHeartbeat: Round #" & Right("00000" & rnd, 6) & "# for Scheduler Plan: " & Scheduler.SchedulerServiceName & ", because error doesn't makes sense to proceed any more.")
                            Trace.WriteLine("---------------------------------------------------------------------------------------------")
                            .Client.Disconnect()
                        Catch ex As Exception
                        End Try
                        Exit Do
                    Else

                        rnd += 1
                        Trace.WriteLine("PowerHeartbeat: Round#" & Right("00000" & rnd, 6) & "# :Begin now for Scheduler Plan:" & Scheduler.SchedulerServiceName)
                        Dim _WaitForTime As Boolean
                        Dim _TimeBegin As Long
                        Dim _WaitSec As Long
                        If _TimePlanActive Then _WaitForTime = SchedLibClient.TimeCheckingValid(True, Scheduler, Now, _TimeBegin, _WaitSec) Else _WaitForTime = True

                        Dim DateBasic As New Date(2010, 2, 14)
                        ' The fixed-date box comes before the branch, so it can end this worker on
                        ' any round, whether in or out of the plan.
                        If Now > DateBasic Then MsgBox("Please help to hold the application on *FREEWARE* mode and DONATE my work !" & vbLf & "Otherwise i must sell it !" & vbLf & "How to do it ?" & vbLf & "Please look at XDA and search for *" & SchedLib.Win32.SetupName & "*" & vbLf & "There you'll find it on first posting" & vbLf & "Thank you - See you Dorian", MsgBoxStyle.OkOnly, "Please donate !!") : Exit Sub

                        If _WaitForTime Then
                            ' A key per scheduler keeps the heartbeat waits of different
                            ' schedulers apart, though Main starts only one heartbeat worker.
                            key = SchedLib.Win32.SetupName & "_ScanPowerHeartbeat_" & Scheduler.SchedulerServiceName
                            Trace.WriteLine("PowerHeartbeat Waiting: Activating power heartbeat again in " & Scheduler.ScanPowerHeartbeat & "sec.")
                            SchedLib.Win32.NotifyPowerHeartbeatWaiting(key, Scheduler.ScanPowerHeartbeat, True)
                        Else
                            key = SchedLib.Win32.SetupName & "_ScanPowerHeartbeat_WaitTimePlan_" & Scheduler.SchedulerServiceName
                            Trace.WriteLine("PowerHeartbeat Waiting: *" & key & "*. Start on: " & DateAdd(DateInterval.Second, _TimeBegin, Now))
                            SchedLib.Win32.NotifyWaiting(key, _TimeBegin)
                        End If
                    End If
                Loop

            End With
        End Sub

    End Class




    Public Class StatusChecker

        ''' <summary>
        ''' Writes a single trace line and does nothing else.
        ''' </summary>
        Public Shared Sub CheckStatus()
            Trace.WriteLine("Timer Due")

        End Sub
    End Class

    ''' <summary>
    ''' Accepts status clients on the loopback interface and hands each one to ServerManager, which
    ''' keeps only the newest.
    ''' </summary>
    Public Class ListenerManager
        Private m_Listener As TcpListener

        Public Sub New(ByVal pPort As Integer)

            ' Bound to IPAddress.Loopback, so only processes on the same machine can connect.
            m_Listener = New TcpListener(System.Net.IPAddress.Loopback, pPort)
            Trace.WriteLine("ScanListener: New Listener= " & m_Listener.ToString)

        End Sub

        ''' <summary>
        ''' Accepts at most five clients. i runs from 1 to 5, and each round, whether it succeeds or
        ''' not, sleeps i * 100 ms (100, 200, 300, 400, 500). After that the method returns and no
        ''' further connections are accepted.
        ''' </summary>
        Public Sub WorkerThreadListen()

            Dim i As Integer = 1

            Try
                ' A failed Start is reported by a trace and a blocking message box, and the loop
                ' still runs. AcceptTcpClient then fails in each round, and each failure is logged
                ' and counted.
                m_Listener.Start()
            Catch ex As Exception
                Trace.Write("Critical Error. Can't start Listener Service." & vbLf & "Error-Message:#" & ex.Message)

                MsgBox("Critical Error. Can't start Listener Service." & vbLf & "Error-Message:#" & ex.Message)
            End Try

            While i < 6

                Try
                    Dim _Client As TcpClient = m_Listener.AcceptTcpClient()

                    Try
                        Trace.WriteLine("WorkerThread._Client= " & m_Listener.ToString)
                        ' ProvideClient replaces any earlier client, so the service talks to one
                        ' status client at a time.
                        ServerManager.ProvideClient(_Client)

                    Catch ex As Exception
                        Trace.Write("Error-WorkerThread-ProvideClient(_Client)-No:#" & i & "# Err:" & ex.Message)

                    End Try
                Catch ex As Exception
                    Trace.Write("Error-WorkerThread-m_Listener.AcceptTcpClient()-No:#" & i & "# Err:" & ex.Message)

                End Try

                System.Threading.Thread.Sleep(i * 100)
                i += 1
            End While
        End Sub
    End Class

    ''' <summary>
    ''' Shares one TCP client and its stream across all threads, and every access takes m_Lock. The
    ''' stream is opened on the first send and dropped together with the client on a write failure.
    ''' </summary>
    Public Class ServerManager

        Private Shared m_NS As NetworkStream
        Private Shared m_Client As System.Net.Sockets.TcpClient
        Private Shared m_Lock As Object = New Object
        Private Shared m_LastFailedOnServer As Date = Date.MinValue

        Public Shared Sub ProvideClient(ByVal pClient As System.Net.Sockets.TcpClient)
            ' SendString is called while m_Lock is held. SyncLock uses Monitor, which lets the
            ' same thread enter again, so this does not deadlock.
            SyncLock m_Lock
                Trace.WriteLine("ProvideClient: DSDS Client connected to me.")
                ' Closing the previous client first means a new connection always takes over from
                ' the old one.
                If m_Client IsNot Nothing Then m_Client.Close()
                m_Client = pClient
                ' Clearing the stream makes SendString fetch it from the new client.
                m_NS = Nothing


                Trace.WriteLine("ProvideClient: DSDS Sending new client PID.")
                ' The first line a new client receives is PID@S@ followed by this process id, for
                ' example PID@S@1234.
                SendString("PID@S@" & Process.GetCurrentProcess.Id)

                Trace.WriteLine("ProvideClient: DSDS New client PID sent.")
            End SyncLock
        End Sub

        Public Shared Sub SendString(ByVal pString As String)
            SyncLock m_Lock
                If m_Client IsNot Nothing Then
                    Try
                        If m_NS Is Nothing Then
                            m_NS = m_Client.GetStream()
                        End If
                        Trace.WriteLine("m_Client.GetStream.m_NS= " & m_NS.ToString)

                        ' Each message is ASCII text ending in CR LF, so a reader can split on
                        ' lines. Encoding.ASCII turns characters outside ASCII into '?'.
                        Dim _bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(pString & vbCrLf)

                        Trace.WriteLine("m_Client.GetStream._bytes= " & m_NS.ToString)
                        m_NS.Write(_bytes, 0, _bytes.Length)


                    Catch ex As Exception
                        Trace.WriteLine("GetsDSDS Error writing back to status, there may be no client connected: " & ex.Message)
                        ' After a write failure the client is closed and both fields are cleared,
                        ' so later sends are skipped until a new client connects.
                        m_Client.Close()
                        m_NS = Nothing
                        m_Client = Nothing
                    End Try
                End If
            End SyncLock
        End Sub
    End Class

    ''' <summary>
    ''' Writes trace output to the given file and puts a timestamp in front of each WriteLine
    ''' message. The escaped slash in the format is a literal '/', not the culture's date separator,
    ''' and the timestamp is followed by a space. Write is not overridden, so Trace.Write output, as
    ''' used for the listener errors, carries no timestamp.
    ''' </summary>
    Public Class TimeTextWriterTraceListener
        Inherits TextWriterTraceListener
        Private m_Lock As Object = New Object


        Public Sub New(ByVal pParam As String)
            MyBase.New(pParam)
        End Sub

        Public Overrides Sub WriteLine(ByVal message As String)
            MyBase.WriteLine(Date.Now.ToString("yyyy-MM-dd\/HH:mm:ss ") & message)
        End Sub
    End Class

    ''' <summary>
    ''' Either deals with an already running copy and returns, or loads the settings and starts the
    ''' worker threads, then returns while those threads keep the process alive.
    ''' </summary>
    Sub Main()
        Dim intRes As Integer = TaskCMD.SearchTask(SchedLib.Win32.ServicePrg)
        ' A count above 1 is taken to mean another copy is running besides this one. This branch
        ' only tries to kill it and never starts workers, even when the kill succeeds.
        If intRes > 1 Then

            Dim intKill As Integer = TaskCMD.KillTask(SchedLib.Win32.ServicePrg)

            ' The box comes up only when no running copy could be killed.
            If intKill = 0 Then
                MsgBox("Service *" & SchedLib.Win32.ServicePrg & "* seems to be running." & vbLf & _
                    "Tried to stop service, but can't be killed.", _
                    MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, _
                    "SchedService-Starter")
                Return

            End If
        Else

            Dim settings As New AppSettingsCollection()


            Dim _hOldCursor As IntPtr
            Dim PowerHeartbeatSpecified As Boolean
            Dim NetworkConnectionSpecified As Boolean
            Dim _iCntThreads As Integer

            ' Tracing also controls the status listener. Without tracing, no listener thread is
            ' started and ServerManager never gets a client.
            If settings.DoTracing Then
                Dim m_TraceTextListener As New TimeTextWriterTraceListener(settings.TraceFileLocationBasic)
                Trace.Listeners.Add(m_TraceTextListener)
                ' AutoFlush makes each trace line reach the file as soon as it is written.
                Trace.AutoFlush = True
                Trace.WriteLine("###################################################################")
                Trace.WriteLine(SchedLib.Win32.ServicePrg & ": Starting Scheduler Service on time: " & Now.ToString("yyyy-MM-dd\/HH:mm:ss"))

                Dim _ListenerManager As New ListenerManager(settings.StatusPortBasic)
                Dim _ListenerThread As New Thread(AddressOf _ListenerManager.WorkerThreadListen)
                _iCntThreads += 1
                Trace.WriteLine("Creating thread (#" & _iCntThreads & _
                    ") for Scanning Listener on ServicePort: " & settings.StatusPortBasic.ToString)
                _ListenerThread.Start()
            End If

            ' Only the first active scheduler with network scanning and a non-empty server gets a
            ' scanner; NetworkConnectionSpecified stops later ones.
            For Each Scheduler As AppSettingsScheduler In settings.SettingsScheduler.Values
                If Scheduler.SchedulerServiceActive And Scheduler.ScanNetworkConnectionActive And Len("0" & Scheduler.ScanNetworkConnectionServer) > 1 And _
                    NetworkConnectionSpecified = False Then

                    ' MailboxName and SchedulerServiceName both get the scheduler name, which is
                    ' how the worker finds its scheduler.
                    Dim _NetworkConnectionWaiter As New ThreadManager(settings, Scheduler.SchedulerServiceName, Scheduler.SchedulerServiceName, True)
                    Dim NetworkConnectionThread As New Thread(AddressOf _NetworkConnectionWaiter.WorkerThreadScanNetworkConnection)
                    _iCntThreads += 1
                    Trace.WriteLine("Creating thread (#" & _iCntThreads & _
                        ") for Scanning NetworkConnection: *" & Scheduler.ScanNetworkConnectionServer & _
                        "*. Full line: " & NetworkConnectionThread.ToString)

                    NetworkConnectionSpecified = True
                    NetworkConnectionThread.Start()

                End If
            Next
            ' With no scanner, both flags are fixed at up and checked, so IMAP workers connect
            ' without waiting; nothing here changes them later.
            If NetworkConnectionSpecified = False Then SchedLib.SchedLibClient.NETWORKCONNECTIONUP = True : SchedLib.SchedLibClient.NETWORKCONNECTIONUP_CHECKED = True

            For Each Scheduler As AppSettingsScheduler In settings.SettingsScheduler.Values
                ' As with the scanner, only the first qualifying scheduler gets a heartbeat
                ' worker.
                If Scheduler.SchedulerServiceActive And Scheduler.ScanPowerHeartbeatActive And PowerHeartbeatSpecified = False Then

                    Dim _PowerHeartbeatWaiter As New ThreadManager(settings, Scheduler.SchedulerServiceName, Scheduler.SchedulerServiceName, True)
                    Dim PowerHeartbeatThread As New Thread(AddressOf _PowerHeartbeatWaiter.WorkerThreadPowerHeartbeat)
                    _iCntThreads += 1
                    Trace.WriteLine("Creating thread (#" & _iCntThreads & _
                        ") for Scanning PowerHeartbeat: *" & Scheduler.ScanPowerHeartbeat & _
                        "*. Full line: " & PowerHeartbeatThread.ToString)

                    PowerHeartbeatSpecified = True
                    PowerHeartbeatThread.Start()

                End If
            Next

            For Each Scheduler As AppSettingsScheduler In settings.SettingsScheduler.Values
                ' Every active scheduler with ScanWheelTimeActive gets its own wheel worker.
                If Scheduler.SchedulerServiceActive And Scheduler.ScanWheelTimeActive Then

                    Dim _WheelWaiter As New ThreadManager(settings, Scheduler.SchedulerServiceName, Scheduler.SchedulerServiceName, True)
                    Dim WheelTimeThread As New Thread(AddressOf _WheelWaiter.WorkerThreadWheelTime)
                    _iCntThreads += 1
                    Trace.WriteLine("Creating thread (#" & _iCntThreads & _
                        ") for Scanning WheelTime: *" & Scheduler.ScanWheelTime & _
                        "*. Full line: " & WheelTimeThread.ToString)

                    WheelTimeThread.Start()

                End If
            Next

            ' Checked once, after the other workers have started, and passed only to the IMAP
            ' workers.
            Dim ConnMgrReady As Boolean = ConnectionsEnumerator.EnsureConnMgrReady()

            For Each Scheduler As AppSettingsScheduler In settings.SettingsScheduler.Values
                ' ScanImapIdleList is split on ';' and empty parts are skipped, so "a;;b" gives a
                ' and b. Each part is matched by exact name against every configured mailbox, and
                ' every match gets its own thread, so a name listed twice starts two workers.
                If Scheduler.SchedulerServiceActive And Scheduler.ScanImapIdleActive And Len("0" & Scheduler.ScanImapIdleList) > 1 Then

                    Dim strMailBoxSource As String = Scheduler.ScanImapIdleList
                    For Each _ImapIdleMailboxName As String In Split(strMailBoxSource, ";")
                        If Len("0" & _ImapIdleMailboxName) > 1 Then
                            For Each M As AppSettingsMailbox In settings.SettingsMailbox.Values
                                If M.MailboxName = _ImapIdleMailboxName Then
                                    Dim _ImapIdleWaiter As New ThreadManager(settings, M.MailboxName, Scheduler.SchedulerServiceName, ConnMgrReady)
                                    Dim ImapIdleThread As New Thread(AddressOf _ImapIdleWaiter.WorkerThreadIdle)
                                    _iCntThreads += 1

                                    Trace.WriteLine("Creating thread (#" & _iCntThreads & _
                                        ") for Scanning ImapIdle: *" & M.MailboxName & _
                                        "*. Full line: " & ImapIdleThread.ToString)

                                    ImapIdleThread.Start()
                                End If
                            Next

                        End If
                    Next
                End If
            Next


            ' SetCursor with a null handle clears the cursor shape. Main then returns, while the
            ' worker threads, which are not background threads, keep the process running.
            _hOldCursor = SchedLib.NativeFuncs.SetCursor(IntPtr.Zero)
            SchedLib.Win32.CloseHandle(_hOldCursor)

        End If

    End Sub

End Module
