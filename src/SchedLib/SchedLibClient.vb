' Keeps one mailbox session open over a native socket library, plain or SSL, and turns the
' server's untagged lines into work for pending command objects. Connect drives the session: it
' checks the time plan, opens the socket, logs in, then loops between ReadPump, which splits
' received text into CRLF lines for ProcessLine, and Read, which blocks for the next data. A
' session timer set by Touch decides when ResetIdle runs, and read timeouts either rebuild the
' socket or only reset the idle state. The shared TimeCheckingValid parses the time plan list into
' weekday windows, and the shared ExecutePlanDoIt runs the configured actions.
Imports System.Runtime.InteropServices
Imports System.Text

Imports Microsoft.WindowsMobile.PocketOutlook
Imports Microsoft.WindowsMobile.PocketOutlook.MessageInterception
Imports System.Threading

''' <summary>
''' Each instance holds one socket, its running and queued commands and a line buffer, so it serves
''' one mailbox connection at a time.
''' </summary>
Public Class SchedLibClient

    ''' <summary>
    ''' Shared across all instances; Connect reads it at the top of each round and before each Read
    ''' and logs out as soon as it is False.
    ''' </summary>
    Public Shared NETWORKCONNECTIONUP As Boolean
    Public Shared NETWORKCONNECTIONUP_CHECKED As Boolean

    Private m_Server As String
    Private m_Port As Integer
    ''' <summary>
    ''' Chooses between the ssl* and PLAIN* native entry points in Read, Send, SetUpSocket and
    ''' Disconnect.
    ''' </summary>
    Private m_PortSSL As Boolean
    ''' <summary>
    ''' Holds received text that has not yet reached a CRLF; ReadPump appends to it and keeps
    ''' whatever follows the last complete line.
    ''' </summary>
    Private m_Buffer As String
    ''' <summary>
    ''' Commands whose replies are still expected; ProcessLine offers each line to them in list
    ''' order and removes those that report completion.
    ''' </summary>
    Private m_RunningCommands As New List(Of ICommand)
    ''' <summary>
    ''' Commands waiting to be sent; ProcessLine sends and moves all of them into m_RunningCommands
    ''' after each processed line, and SetUpSocket empties it.
    ''' </summary>
    Private m_CmdQueue As New Queue(Of ICommand)

    Private m_UserName As String
    Private m_Password As String
    Private m_MailboxName As String
    Private m_MailboxFolder As String
    ''' <summary>
    ''' Connect stores the caller's counters here as strings; the live values travel ByRef through
    ''' ReadPump and ProcessLine instead.
    ''' </summary>
    Private m_MailboxEmailEXISTS As String
    Private m_MailboxEmailEXISTSDiff As Boolean
    Private m_MailboxEmailUIDNEXT As String
    ''' <summary>
    ''' Seconds used both as the receive timeout in Read and as the idle refresh interval measured
    ''' from the last Touch in Connect.
    ''' </summary>
    Private m_RefreshSocketReset As Integer
    Private m_RefreshSocketRead As Integer

    Private m_EXISTS As Long
    Private m_UIDNEXT As Long
    Private m_LooksLikeNewEmailArraived As Boolean

    ''' <summary>
    ''' The native functions return a socket handle or byte count, with a negative value on failure
    ''' and the error code in pError or the text in pErrorString.
    ''' </summary>
    <DllImport("NetLib", EntryPoint:="sslsocketclose")> _
    Public Shared Function sslsocketclose(ByVal pSocket As Integer, ByRef pError As Integer) As Integer
    End Function

    <DllImport("NetLib", EntryPoint:="sslsocket")> _
    Public Shared Function sslsocket(ByVal pHostName As String, ByVal pPort As Integer, ByVal pErrorString As StringBuilder) As Integer
    End Function

    <DllImport("NetLib", EntryPoint:="sslsend")> _
    Public Shared Function sslsend(ByVal pSocket As Integer, ByVal pBuffer As String, ByRef pError As Integer) As Integer
    End Function

    ''' <summary>
    ''' Fills pBuffer with received text and returns 0 when pTimeoutSeconds pass without data, which
    ''' Read turns into a TimeoutException.
    ''' </summary>
    <DllImport("NetLib", EntryPoint:="sslrecv")> _
    Public Shared Function sslrecv(ByVal pSocket As Integer, ByVal pBuffer As StringBuilder, ByVal pTimeoutSeconds As Integer, ByRef pError As Integer) As Integer
    End Function

    <DllImport("NetLib", EntryPoint:="PLAINsocketclose")> _
    Public Shared Function PLAINsocketclose(ByVal pSocket As Integer, ByRef pError As Integer) As Integer
    End Function

    <DllImport("NetLib", EntryPoint:="PLAINsocket")> _
    Public Shared Function PLAINsocket(ByVal pHostName As String, ByVal pPort As Integer, ByVal pErrorString As StringBuilder) As Integer
    End Function

    <DllImport("NetLib", EntryPoint:="PLAINsend")> _
    Public Shared Function PLAINsend(ByVal pSocket As Integer, ByVal pBuffer As String, ByRef pError As Integer) As Integer
    End Function

    <DllImport("NetLib", EntryPoint:="PLAINrecv")> _
    Public Shared Function PLAINrecv(ByVal pSocket As Integer, ByVal pBuffer As StringBuilder, ByVal pTimeoutSeconds As Integer, ByRef pError As Integer) As Integer
    End Function


    ''' <summary>
    ''' Raised only through RaiseExecutePlan, which lets command objects holding this client trigger
    ''' the plan.
    ''' </summary>
    Public Event ExecutePlan(ByVal pAppSettingsScheduler As AppSettingsScheduler)
    Public Event TimePlanCheckingValid()


    ''' <summary>
    ''' Exposes the queue so other code can add commands; they go out only after ProcessLine handles
    ''' the next server line.
    ''' </summary>
    Public ReadOnly Property CmdQueue() As Queue(Of ICommand)
        Get
            Return m_CmdQueue
        End Get
    End Property

    ''' <summary>
    ''' Stores connection settings only; no socket is opened until SetUpSocket runs.
    ''' </summary>
    Public Sub New(ByVal pServer As String, ByVal pPort As Integer, ByVal pPortSSL As Boolean, ByVal pRefreshSocketReset As Integer, ByVal pRefreshSocketRead As Integer)
        m_Server = pServer
        m_Port = pPort
        m_PortSSL = pPortSSL
        m_RefreshSocketReset = pRefreshSocketReset
        m_RefreshSocketRead = pRefreshSocketRead
    End Sub
    
    ''' <summary>
    ''' Reads one chunk from the current socket, waiting up to m_RefreshSocketReset seconds, and
    ''' returns it as text.
    ''' </summary>
    Public Function Read() As String

        Dim sb As New StringBuilder(1024)
        Dim iBytes As Integer
        Dim iError As Integer = 0
        iBytes = -1
        Try
            If m_PortSSL Then
                iBytes = sslrecv(m_Socket, sb, m_RefreshSocketReset, iError)
            Else
                iBytes = PLAINrecv(m_Socket, sb, m_RefreshSocketReset, iError)
            End If
            ' The StringBuilder starts with capacity 1024 and is handed to the native call to
            ' fill.
            Trace.WriteLine("ScanImapIdle: Read Socket: " & sb.ToString())

        Catch ex As Exception
            ' If the native call throws, iBytes stays -1, so after this message the method still
            ' throws the generic receive error below.
            Trace.WriteLine("ScanImapIdle: Read Socket Exception on recv. " & ex.Message)
            MsgBox("ScanImapIdle: Read Socket Exception on recv. " & ex.Message)

        End Try

        ' Zero bytes means the wait ran out; Connect's second Try tells this case apart from other
        ' errors by the exception type.
        If iBytes = 0 Then
            Trace.WriteLine("ScanImapIdle: Read Socket: timeout")
            Throw New TimeoutException()
        ElseIf iBytes < 0 Then
            Trace.WriteLine("ScanImapIdle: Read Socket: error on recv. " & iError.ToString())
            Throw New Exception("ScanImapIdle: Read Socket: error on recv. " & iError.ToString())
        End If

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Hands the whole string to the native send and throws only on a negative result; a return of
    ''' 0 passes silently.
    ''' </summary>
    Public Sub Send(ByVal pBuffer As String)
        Dim iBytes As Integer
        Dim iError As Integer = 0
        iBytes = -1
        If m_PortSSL Then
            iBytes = sslsend(m_Socket, pBuffer, iError)
        Else
            iBytes = PLAINsend(m_Socket, pBuffer, iError)
        End If
        If iBytes < 0 Then
            Trace.WriteLine("socket error on send. " & iError.ToString())
            Throw New Exception("socket error on send. " & iError.ToString())
        End If
    End Sub

    ''' <summary>
    ''' Native handle of the open socket; 0 means none, and SetUpSocket closes it only when it is
    ''' above 0.
    ''' </summary>
    Private m_Socket As Integer
    ''' <summary>
    ''' Opens a fresh connection and immediately starts the login, so after it returns a
    ''' LoginCommand is waiting for its reply.
    ''' </summary>
    Public Sub SetUpSocket()

        ' The socket of the session before a reconnect is closed first.
        If m_Socket > 0 Then Disconnect()
        m_Socket = 0
        ' Drops commands queued for the previous connection so none of them is sent on the new
        ' one.
        m_CmdQueue.Clear()

        Dim sb As New StringBuilder(1024)
        If m_PortSSL Then
            m_Socket = sslsocket(m_Server, m_Port, sb)
        Else
            m_Socket = PLAINsocket(m_Server, m_Port, sb)
        End If
        ' A negative handle means the native open failed; the text it wrote into sb becomes the
        ' exception message.
        If m_Socket < 0 Then
            Trace.WriteLine("ScanImapIdle: Error on mailbox *" & m_MailboxName & "* via SetUpSocket() setting up socket: " & sb.ToString())
            Throw New Exception(sb.ToString())
        End If

        If m_PortSSL Then
            Trace.WriteLine("ScanImapIdle: Setup socket *SSL* on Server: " & m_Server)
        Else
            Trace.WriteLine("ScanImapIdle: Setup socket *PLAIN* on Server: " & m_Server)
        End If

        ' Login is sent right away; its reply is read later by Connect and routed to the
        ' LoginCommand through ProcessLine.
        Logon()

    End Sub

    Private Sub Logon()
        Dim logincommand As New LoginCommand(Me, m_MailboxName, m_UserName, m_Password)
        ' The command is registered before Send so that the reply lines can already find it in
        ' ProcessLine.
        m_RunningCommands.Add(logincommand)
        logincommand.Send()
    End Sub

    Private Sub Logout()
        Dim logoutcommand As New LogoutCommand(Me)
        m_RunningCommands.Add(logoutcommand)
        logoutcommand.Send()
    End Sub

    ''' <summary>
    ''' Restarts the idle command, if one is running, and restarts the refresh timer that Connect
    ''' compares against m_RefreshSocketReset.
    ''' </summary>
    Public Sub ResetIdle()
        Trace.WriteLine("resetting idle")

        Dim idle As IdleCommand = Nothing
        Dim cmd As BaseCommand
        ' If several IdleCommand objects are running, the loop keeps the last one, and only that
        ' one is refreshed.
        For Each cmd In Me.m_RunningCommands
            If TypeOf (cmd) Is IdleCommand Then
                idle = cmd
            End If
        Next
        If idle IsNot Nothing Then
            idle.RefreshSocketReset()
        End If

        ' Touch runs even when no idle command was found, so the next refresh is again
        ' m_RefreshSocketReset seconds away.
        Touch()
    End Sub

    ''' <summary>
    ''' Sent as a running command, so the server's reply to the select is handled by that command in
    ''' ProcessLine.
    ''' </summary>
    Public Sub SelectInbox()
        Dim cmd As New SelectInboxCommand(Me, m_MailboxFolder)
        m_RunningCommands.Add(cmd)
        cmd.Send()
    End Sub



    ''' <summary>
    ''' Runs a whole session and returns only when the network flag drops, the time window ends or
    ''' the plan check fails; other errors reach the caller as exceptions. The ByRef counters are
    ''' passed down to the command objects on every line, so the caller sees their last values.
    ''' </summary>
    Public Sub Connect( _
        ByVal pMailboxName As String, _
        ByVal pUserName As String, _
        ByVal pPassword As String, _
        ByVal pMailboxFolder As String, _
        ByRef pMailboxEmailEXISTS As Integer, _
        ByRef pMailboxEmailEXISTSDiff As Boolean, _
        ByRef pMailboxEmailUIDNEXT As Integer, _
        ByVal pAppSettingsScheduler As AppSettingsScheduler)

        ' vorbereiten
        ' LoginCommand quotes user name and password, so they are kept bare here.
        m_UserName = pUserName
        m_Password = pPassword
        m_MailboxName = pMailboxName
        m_MailboxFolder = pMailboxFolder
        ' CStr turns the counters into text once; later updates reach only the ByRef parameters,
        ' not these fields.
        m_MailboxEmailEXISTS = CStr(pMailboxEmailEXISTS)
        m_MailboxEmailEXISTSDiff = pMailboxEmailEXISTSDiff
        m_MailboxEmailUIDNEXT = CStr(pMailboxEmailUIDNEXT)

        ' check timeplan

        Dim TimeToNextValid As Long
        Dim TimeHowLongValid As Long

        Dim TimeCheck As Boolean

        ' With no active plan this returns True and -1, which the next line turns into 100 days
        ' (8,640,000 seconds) of validity.
        TimeCheck = TimeCheckingValid(True, pAppSettingsScheduler, Now(), TimeToNextValid, TimeHowLongValid)
        If TimeCheck = True And TimeHowLongValid = -1 Then
            TimeHowLongValid = 60 * 60 * 24 * 100  '100 days
        End If
        Dim TimeNext As DateTime

        ' For example, a check at 10:30 in an 08:00 to 18:00 window gives 27,000 seconds, so
        ' TimeNext is 18:00 today.
        TimeNext = DateAdd(DateInterval.Second, TimeHowLongValid, Now())

        ' Opens the socket and sends the login before the first Read, so that first Read receives
        ' what the server sends on connect.
        SetUpSocket()
        ' Starts the refresh timer at connect time, so the first idle reset comes
        ' m_RefreshSocketReset seconds after connecting.
        Touch()

        Dim ReceivedData As String = Read()

        Dim WhileCount As Long
        Dim l As DateTime
        Dim T As DateTime

        While True

            ' Checked before each ReadPump so a dropped network or an ended window leads to a
            ' logout instead of another round.
            If NETWORKCONNECTIONUP = False Or TimeNext < Now() Then
                If NETWORKCONNECTIONUP = False Then
                    Trace.WriteLine("ScanImapIdle: Connection not established. Closing connection for ImapIdle mailbox: " & pMailboxName)
                Else
                    Trace.WriteLine("ScanImapIdle: Timeplan not valid any more. Closing connection for ImapIdle mailbox: " & pMailboxName)
                End If
                Logout()
                Exit While
            End If

            Dim ReadPumpTest As Boolean
            ReadPumpTest = True

            Dim ReadingTest As Boolean
            ReadingTest = True

            Try

                WhileCount = WhileCount + 1

                Trace.WriteLine("ScanImapIdle: ReadPump: Round #" & CStr(WhileCount) & ". Start for mailbox: " & pMailboxName)

                ' ReceivedData is the chunk from the previous Read, or empty after a timeout;
                ' ReadPump keeps any incomplete line for the next round.
                ReadPump( _
                    ReceivedData, _
                    m_MailboxName, _
                    m_MailboxFolder, _
                    pMailboxEmailEXISTS, _
                    pMailboxEmailEXISTSDiff, _
                    pMailboxEmailUIDNEXT, pAppSettingsScheduler)

                ' Compares the time since the last Touch with m_RefreshSocketReset seconds; with
                ' 600 seconds, the 601st second after connecting triggers a plan recheck and idle
                ' reset.
                If DateTime.Now.Subtract(m_LastRefreshSocketReset) > New TimeSpan(0, 0, m_RefreshSocketReset) Then
                    Trace.WriteLine("ScanImapIdle: Connection is established and *refresh socket* has expired. Reset Socket for ImapIdle mailbox: " & pMailboxName)
                    ' The plan is checked again at each refresh so a window that closes is noticed
                    ' here as well as by TimeNext; a -1 now becomes 1000 days.
                    TimeCheck = TimeCheckingValid(True, pAppSettingsScheduler, Now(), TimeToNextValid, TimeHowLongValid)
                    If TimeCheck = True And TimeHowLongValid = -1 Then
                        TimeHowLongValid = 60 * 60 * 24 * 1000 '1000 days
                    End If
                    TimeNext = DateAdd(DateInterval.Second, TimeHowLongValid, Now())
                    If TimeCheck = False Then
                        Trace.WriteLine("ScanImapIdle: TimePlan not valid anymore. Closing connection to Imap Idle mailbox: *" & pMailboxName & "*.")
                        Logout()
                        Exit While
                    Else
                        ResetIdle()
                    End If

                End If

                ReadPumpTest = False

            Catch ex1 As CantContinueException
                ' This exception type is passed on without logging out or reconnecting.
                Trace.WriteLine("ScanImapIdle: Readpump: Round #" & CStr(WhileCount) & ". CantContinue exception for mailbox: " & pMailboxName & ". Error Message:" & ex1.Message)
                Throw

            Catch ex As Exception
                Trace.WriteLine("ScanImapIdle: Readpump: Round #" & CStr(WhileCount) & ". Generic exception for mailbox: " & pMailboxName & ". Error Message:" & ex.Message)
                ' Logs out and builds a new socket with a new login before rethrowing, so the
                ' caller receives the error while a fresh session is already starting.
                Logout()
                SetUpSocket()
                Throw

            End Try

            Try

                If NETWORKCONNECTIONUP = False Or TimeNext < Now() Then
                    If NETWORKCONNECTIONUP = False Then
                        Trace.WriteLine("ScanImapIdle: Connection not established. Closing connection for ImapIdle mailbox: " & pMailboxName)
                    Else
                        Trace.WriteLine("ScanImapIdle: Timeplan not valid any more. Closing connection for ImapIdle mailbox: " & pMailboxName)
                    End If
                    Logout()
                    Exit While
                End If

                Trace.WriteLine("ScanImapIdle: Reading: Round #" & CStr(WhileCount) & ". Start for mailbox: " & pMailboxName)
                ' Read start time, used in the timeout handler to measure how long the wait really
                ' took.
                l = Now()
                ReceivedData = Read()

                ReadingTest = False

            Catch ex2 As TimeoutException
                ' Nothing was read, so the next ReadPump gets no data of an earlier round again.
                ReceivedData = ""
                T = Now()
                ' With m_RefreshSocketReset at 600, a timeout after 5 seconds rebuilds the socket
                ' before resetting idle, while a timeout after 600 seconds only resets idle on the
                ' same socket.
                If DateDiff(DateInterval.Second, l, T) < m_RefreshSocketReset Then
                    Trace.WriteLine("ScanImapIdle: Reading: Round #" & CStr(WhileCount) & ". Got timeout exception after #" & DateDiff(DateInterval.Second, l, T).ToString & "sec.(limit=" & CStr(m_RefreshSocketReset) & "sec.) for mailbox: " & pMailboxName & ". Setup Socket + Reset Idle")
                    SetUpSocket()
                    ResetIdle()
                Else
                    Trace.WriteLine("ScanImapIdle: Reading: Round #" & CStr(WhileCount) & ". Got timeout exception after #" & DateDiff(DateInterval.Second, l, T).ToString & "sec.(limit=" & CStr(m_RefreshSocketReset) & "sec.) for mailbox: " & pMailboxName & ". Reset Idle")
                    ResetIdle()
                End If

            Catch ex As Exception
                Trace.WriteLine("ScanImapIdle: Reading: Round #" & CStr(WhileCount) & ". Generic exception for mailbox: " & pMailboxName & ". Error Message:" & ex.Message)
                ' Any other read failure rebuilds the socket and resets idle before rethrowing, so
                ' Connect leaves with a new session already logging in.
                SetUpSocket()
                ResetIdle()
                Throw

            End Try

            ' Both flags started True and are cleared only when their block finished, so a handled
            ' timeout is logged here as an error round.
            If ReadPumpTest = False And ReadingTest = False Then
                Trace.WriteLine("ScanImapIdle: ReadPump+Reading on Round #" & CStr(WhileCount) & " is OK for mailbox *" & pMailboxName & "*.")
            Else
                Trace.WriteLine("ScanImapIdle: ReadPump+Reading on Round #" & CStr(WhileCount) & " found an error for mailbox *" & pMailboxName & "*." & vbLf & "Error ReadPump:" & ReadPumpTest.ToString & " / Error Reading:" & ReadingTest.ToString)
            End If

        End While

    End Sub

    ''' <summary>
    ''' Appends new text to m_Buffer and handles only complete lines; text such as "* 3 EXISTS" CRLF
    ''' "* 1 RE" handles the first line and keeps "* 1 RE" for the next call.
    ''' </summary>
    Public Sub ReadPump( _
        ByVal pStr As String, _
        ByVal pMailboxName As String, _
        ByVal pMailboxFolder As String, _
        ByRef pMailboxEmailEXISTS As Integer, _
        ByRef pMailboxEmailEXISTSDiff As Boolean, _
        ByRef pMailboxEmailUIDNEXT As Integer, _
        ByVal pAppSettingsScheduler As AppSettingsScheduler)

        ' take current buffer
        m_Buffer &= pStr
        ' process complete lines from buffer
        While m_Buffer.Contains(vbNewLine)
            Dim i As Integer
            Dim line As String
            ' vbNewLine is CR plus LF, two characters, which is why the remainder starts at i + 2.
            i = m_Buffer.IndexOf(vbNewLine)
            line = m_Buffer.Substring(0, i)
            m_Buffer = m_Buffer.Substring(i + 2, m_Buffer.Length - (i + 2))
            ProcessLine( _
                line, _
                pMailboxName, _
                pMailboxFolder, _
                pMailboxEmailEXISTS, _
                pMailboxEmailEXISTSDiff, _
                pMailboxEmailUIDNEXT, pAppSettingsScheduler)
        End While
    End Sub

    ''' <summary>
    ''' Handles one server line: a BYE line aborts the session, otherwise the line goes to at most
    ''' one running command, finished commands are removed and all queued commands are sent.
    ''' </summary>
    Public Sub ProcessLine( _
        ByVal pLine As String, _
        ByVal pMailboxName As String, _
        ByVal pMailboxFolder As String, _
        ByRef pMailboxEmailEXISTS As Integer, _
        ByRef pMailboxEmailEXISTSDiff As Boolean, _
        ByRef pMailboxEmailUIDNEXT As Integer, _
        ByVal pAppSettingsScheduler As AppSettingsScheduler)

        ' process asynch lines
        If pLine.StartsWith("* BYE") Then
            ' Thrown before any command sees the line; in Connect this falls into the generic
            ' handler, which logs out, reconnects and rethrows.
            Trace.WriteLine("System disconnected unexpectedly. " & pLine)
            Throw New Exception("System disconnected unexpectedly.")
        End If

        ' assume no commands service
        Dim retiredcommands As New List(Of ICommand)
        ' Commands are tried in the order they were added; the first whose Process returns True
        ' takes the line and later commands do not see it.
        For Each cmd As ICommand In Me.m_RunningCommands
            If cmd.Process( _
                pLine, _
                pMailboxName, _
                pMailboxFolder, _
                pMailboxEmailEXISTS, _
                pMailboxEmailEXISTSDiff, _
                pMailboxEmailUIDNEXT, pAppSettingsScheduler) Then
                If cmd.IsCompleted Then
                    retiredcommands.Add(cmd)
                End If
                Exit For
            End If
            ' A completed command that did not take this line is retired as well, but only when
            ' the loop reaches it before some command takes the line.
            If cmd.IsCompleted Then
                retiredcommands.Add(cmd)
            End If
        Next

        ' retire completed commands
        For Each completedcmd As ICommand In retiredcommands
            ' Removal happens after the loop because changing the list while For Each walks it
            ' would throw.
            m_RunningCommands.Remove(completedcmd)
        Next

        ' trigger queued commands
        While Me.m_CmdQueue.Count > 0
            ' Each sent command joins m_RunningCommands first, so it can take the next server line
            ' that ProcessLine receives.
            Dim queuedcmd As ICommand = Me.m_CmdQueue.Dequeue()
            Me.m_RunningCommands.Add(queuedcmd)
            queuedcmd.Send()
        End While
    End Sub

    ''' <summary>
    ''' Time of the last Touch, the starting point for Connect's refresh interval.
    ''' </summary>
    Private m_LastRefreshSocketReset As DateTime
    Public Sub Touch()
        m_LastRefreshSocketReset = DateTime.Now
    End Sub

    
    ''' <summary>
    ''' Closes the current socket; failures are only traced and never thrown, so SetUpSocket can go
    ''' on to open a new one.
    ''' </summary>
    Public Sub Disconnect()
        Try
            Dim iBytes As Integer
            Dim iError As Integer = 0
            iBytes = -1
            If m_PortSSL Then
                iBytes = sslsocketclose(m_Socket, iError)
            Else
                iBytes = PLAINsocketclose(m_Socket, iError)
            End If
            If iBytes < 0 Then
                Trace.WriteLine("Error on disconnectiong client from service. " & iError.ToString())
            End If

        Catch ex As Exception
            Trace.WriteLine("Disconnect Exception: " + ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Public wrapper so code outside this class can raise ExecutePlan.
    ''' </summary>
    Public Sub RaiseExecutePlan(ByVal pAppSettingsScheduler As AppSettingsScheduler)
        RaiseEvent ExecutePlan(pAppSettingsScheduler)
    End Sub

    ''' <summary>
    ''' With a server name, success means the name resolves through DNS; without one, success means
    ''' the local host's first address is not the loopback address 127.0.0.1.
    ''' </summary>
    Public Function IsConnected(ByVal server As String) As Boolean
        Try

            Dim IPHostEntry1 As System.Net.IPHostEntry

            Try
                ' Adding "_" makes the length above 1 only when server is not empty, and it also
                ' works when server is Nothing.
                If Len(server & "_") > 1 Then
                    System.Net.Dns.GetHostEntry(server)
                    Return True
                End If

            Catch ex2 As Exception
                Return False
            End Try

            ' Only reached when no server name is given.
            Dim strHostName As String = System.Net.Dns.GetHostName()
            IPHostEntry1 = System.Net.Dns.GetHostEntry(strHostName)
            Dim IP_Address As String
            IP_Address = IPHostEntry1.AddressList(0).ToString()
            If IP_Address <> System.Net.IPAddress.Parse("127.0.0.1").ToString Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Trace.WriteLine("ScanImapIdle: Error on mailbox *" & m_MailboxName & "* in function IsConnected() with Message: " & ex.Message)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Returns True when ScanTime lies inside a window of the plan and sets TimeHowLongValid to the
    ''' seconds left; otherwise it returns False with TimeToNextValid as the seconds to the nearest
    ''' enabled start. With no active plan or an empty list it returns True and sets both outputs to
    ''' -1.
    ''' </summary>
    Public Shared Function TimeCheckingValid(ByVal CalcNextTimeDurations As Boolean, ByVal pAppSettingsScheduler As AppSettingsScheduler, ByVal ScanTime As DateTime, ByRef TimeToNextValid As Long, ByRef TimeHowLongValid As Long) As Boolean

        Dim DoMonday As Short      'Monday procession

        Dim DoTuesday As Short      'Tuesday
        Dim DoWednesday As Short      'Wednesday
        Dim DoThursday As Short     'Thursday
        Dim DoFriday As Short     'Friday
        Dim DoSaturday As Short     'Saturday
        Dim DoSunday As Short      'Sunday

        Dim TimeDurations As Long
        Dim TimeDurationsMini As Long
        Dim CounterTimesX As Integer
        Dim MinTimeStart As DateTime
        Dim MinTimeEnd As DateTime
        ' Prefixing "0" makes the length above 1 only for a non-empty list, including when the
        ' list is Nothing.
        If pAppSettingsScheduler.TimePlanActive = True And Len("0" & pAppSettingsScheduler.TimePlanList) > 1 Then

            Dim TimePlanList As String = pAppSettingsScheduler.TimePlanList
            ' Plans are separated by ";"; each plan has "|"-separated fields: start time, end
            ' time, then seven "X" flags for Monday through Sunday.
            Dim TimePlans() As String = Split(TimePlanList, ";")
            Dim TimePlan As String

            For Each TimePlan In TimePlans

                If Len("0" & TimePlan) > 1 Then
                    Dim parts() As String = Split(TimePlan, "|")
                    ' A plan is read only when it has exactly ten fields; for example
                    ' "08:00|18:00|X|X|X|X|X|||" enables Monday to Friday from 08:00 to 18:00.
                    If UBound(parts) = 9 Then
                        MinTimeStart = CDate("#1/1/2000 " & parts(0) & "#")
                        MinTimeEnd = CDate("#1/1/2000 " & parts(1) & "#")
                        ' Each day flag is stored as that day's number with Monday as 1, matching
                        ' Weekday with FirstDayOfWeek.Monday, or 0 when not set.
                        If parts(2) = "X" Then DoMonday = 1 Else DoMonday = 0
                        If parts(3) = "X" Then DoTuesday = 2 Else DoTuesday = 0
                        If parts(4) = "X" Then DoWednesday = 3 Else DoWednesday = 0
                        If parts(5) = "X" Then DoThursday = 4 Else DoThursday = 0
                        If parts(6) = "X" Then DoFriday = 5 Else DoFriday = 0
                        If parts(7) = "X" Then DoSaturday = 6 Else DoSaturday = 0
                        If parts(8) = "X" Then DoSunday = 7 Else DoSunday = 0
                    End If


                    Dim DiffSecondsToStart As Integer
                    Dim DiffSecondsToEnd As Integer
                    Dim WeekDayNo As Integer

                    ' Only times of day are compared; at 10:30 in an 08:00 to 18:00 window this
                    ' gives 9,000 seconds since start and 27,000 seconds to the end.
                    DiffSecondsToStart = CInt(DateDiff("s", TimeValue(CStr(MinTimeStart)), TimeValue(CStr(ScanTime)), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
                    DiffSecondsToEnd = CInt(DateDiff("s", TimeValue(CStr(ScanTime)), TimeValue(CStr(MinTimeEnd)), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))

                    WeekDayNo = Weekday(ScanTime, FirstDayOfWeek.Monday)
                    ' Both differences must be zero or more, so start and end are inclusive; a
                    ' window whose end is earlier than its start, such as 22:00 to 06:00, never
                    ' matches.
                    If (DiffSecondsToEnd > -1 And DiffSecondsToStart > -1 And WeekDayNo = DoMonday) Or _
                    (DiffSecondsToEnd > -1 And DiffSecondsToStart > -1 And WeekDayNo = DoTuesday) Or _
                    (DiffSecondsToEnd > -1 And DiffSecondsToStart > -1 And WeekDayNo = DoWednesday) Or _
                    (DiffSecondsToEnd > -1 And DiffSecondsToStart > -1 And WeekDayNo = DoThursday) Or _
                    (DiffSecondsToEnd > -1 And DiffSecondsToStart > -1 And WeekDayNo = DoFriday) Or _
                    (DiffSecondsToEnd > -1 And DiffSecondsToStart > -1 And WeekDayNo = DoSaturday) Or _
                    (DiffSecondsToEnd > -1 And DiffSecondsToStart > -1 And WeekDayNo = DoSunday) Then
                        TimeCheckingValid = True
                    Else
                        TimeCheckingValid = False
                    End If

                    ' The next-start search runs for every plan checked, even when the current
                    ' plan already matches.
                    If CalcNextTimeDurations = True Then

                        Dim StartMinimum As DateTime
                        ' Moves back to the Monday of ScanTime's week, for example from Wednesday
                        ' the 15th to Monday the 13th; DateSerial rolls a day below 1 into the
                        ' previous month.
                        StartMinimum = DateSerial(Year(ScanTime), Month(ScanTime), Day(ScanTime) - (Weekday(ScanTime, FirstDayOfWeek.Monday) - 1) + CInt(CounterTimesX))
                        Dim TimeOfDay As New TimeSpan(Hour(MinTimeStart), Minute(MinTimeStart), Second(MinTimeStart))

                        Dim StartTime1 As DateTime
                        Dim StartTime2 As DateTime
                        Dim StartTime3 As DateTime
                        Dim StartTime4 As DateTime
                        Dim StartTime5 As DateTime
                        Dim StartTime6 As DateTime
                        Dim StartTime7 As DateTime

                        ' StartTime1 to StartTime7 are Monday to Sunday of that week at the plan's
                        ' start time.
                        StartTime1 = StartMinimum + TimeOfDay
                        StartTime2 = DateAdd(DateInterval.Day, 1, StartTime1)
                        StartTime3 = DateAdd(DateInterval.Day, 2, StartTime1)
                        StartTime4 = DateAdd(DateInterval.Day, 3, StartTime1)
                        StartTime5 = DateAdd(DateInterval.Day, 4, StartTime1)
                        StartTime6 = DateAdd(DateInterval.Day, 5, StartTime1)
                        StartTime7 = DateAdd(DateInterval.Day, 6, StartTime1)


                        If DoMonday > 0 Then
                            ' tu tatsächlich MON !
                            If StartTime1 < ScanTime Then StartTime1 = DateAdd(DateInterval.Day, 7, StartTime1)
                            ' A start already passed is moved one week ahead; from Wednesday
                            ' 10:30, a Monday 08:00 start lies 423,000 seconds ahead.
                            TimeDurations = DateDiff("s", ScanTime, StartTime1, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                            ' TimeDurationsMini keeps the smallest positive distance found over
                            ' all enabled days and plans, with 0 meaning nothing found yet.
                            If (TimeDurations > 0 And TimeDurations < TimeDurationsMini) Or TimeDurationsMini = 0 Then TimeDurationsMini = TimeDurations
                            ' Only the day that is today and inside the window sets how long the
                            ' window still lasts.
                            If TimeCheckingValid And WeekDayNo = DoMonday Then
                                TimeHowLongValid = DiffSecondsToEnd
                            End If
                        End If

                        If DoTuesday > 0 Then
                            ' tu tatsächlich TUE !
                            If StartTime2 < ScanTime Then StartTime2 = DateAdd(DateInterval.Day, 7, StartTime2)
                            TimeDurations = DateDiff("s", ScanTime, StartTime2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                            If (TimeDurations > 0 And TimeDurations < TimeDurationsMini) Or TimeDurationsMini = 0 Then TimeDurationsMini = TimeDurations
                            If TimeCheckingValid And WeekDayNo = DoTuesday Then
                                TimeHowLongValid = DiffSecondsToEnd
                            End If
                        End If

                        If DoWednesday > 0 Then
                            ' tu tatsächlich WED !
                            If StartTime3 < ScanTime Then StartTime3 = DateAdd(DateInterval.Day, 7, StartTime3)
                            TimeDurations = DateDiff("s", ScanTime, StartTime3, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                            If (TimeDurations > 0 And TimeDurations < TimeDurationsMini) Or TimeDurationsMini = 0 Then TimeDurationsMini = TimeDurations
                            If TimeCheckingValid And WeekDayNo = DoWednesday Then
                                TimeHowLongValid = DiffSecondsToEnd
                            End If
                        End If

                        If DoThursday > 0 Then
                            ' tu tatsächlich THU !
                            If StartTime4 < ScanTime Then StartTime4 = DateAdd(DateInterval.Day, 7, StartTime4)
                            TimeDurations = DateDiff("s", ScanTime, StartTime4, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                            If (TimeDurations > 0 And TimeDurations < TimeDurationsMini) Or TimeDurationsMini = 0 Then TimeDurationsMini = TimeDurations
                            If TimeCheckingValid And WeekDayNo = DoThursday Then
                                TimeHowLongValid = DiffSecondsToEnd
                            End If
                        End If

                        If DoFriday > 0 Then
                            ' tu tatsächlich FRI !
                            If StartTime5 < ScanTime Then StartTime5 = DateAdd(DateInterval.Day, 7, StartTime5)
                            TimeDurations = DateDiff("s", ScanTime, StartTime5, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                            If (TimeDurations > 0 And TimeDurations < TimeDurationsMini) Or TimeDurationsMini = 0 Then TimeDurationsMini = TimeDurations
                            If TimeCheckingValid And WeekDayNo = DoFriday Then
                                TimeHowLongValid = DiffSecondsToEnd
                            End If
                        End If

                        If DoSaturday > 0 Then
                            ' tu tatsächlich SAT !
                            If StartTime6 < ScanTime Then StartTime6 = DateAdd(DateInterval.Day, 7, StartTime6)
                            TimeDurations = DateDiff("s", ScanTime, StartTime6, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                            If (TimeDurations > 0 And TimeDurations < TimeDurationsMini) Or TimeDurationsMini = 0 Then TimeDurationsMini = TimeDurations
                            If TimeCheckingValid And WeekDayNo = DoSaturday Then
                                TimeHowLongValid = DiffSecondsToEnd
                            End If
                        End If

                        If DoSunday > 0 Then
                            ' tu tatsächlich SUN !
                            If StartTime7 < ScanTime Then StartTime7 = DateAdd(DateInterval.Day, 7, StartTime7)
                            TimeDurations = DateDiff("s", ScanTime, StartTime7, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                            If (TimeDurations > 0 And TimeDurations < TimeDurationsMini) Or TimeDurationsMini = 0 Then TimeDurationsMini = TimeDurations
                            If TimeCheckingValid And WeekDayNo = DoSunday Then
                                TimeHowLongValid = DiffSecondsToEnd
                            End If
                        End If

                    End If
                End If

                ' The first matching plan ends the search, so its TimeHowLongValid is the one
                ' returned and later plans are not checked.
                If TimeCheckingValid = True Then
                    Return TimeCheckingValid
                End If

            Next


            ' Reached only when no plan matched; with no enabled day in any readable plan this
            ' stays 0.
            TimeToNextValid = TimeDurationsMini

            Return TimeCheckingValid


        Else
            ' No active plan means no restriction, which Connect treats as 100 or 1000 days of
            ' validity.
            TimeToNextValid = -1
            TimeHowLongValid = -1
            Return True
        End If


    End Function

    ''' <summary>
    ''' Runs the configured actions in this order: polling mailboxes, the optional notice, the
    ''' external command, stopping a task, playing a sound, the radio switch and Bluetooth. It never
    ''' assigns its return value, so it returns False in every case.
    ''' </summary>
    Public Shared Function ExecutePlanDoIt(ByVal pAppSettingsScheduler As AppSettingsScheduler) As Boolean

        ' The ";"-separated list names mailboxes, and each non-empty name is passed to the native
        ' sync call in turn.
        If pAppSettingsScheduler.ExecutePollMailboxActive = True And Len("0" & pAppSettingsScheduler.ExecutePollMailboxList) > 1 Then

            Dim ExecutePollMailboxList As String = pAppSettingsScheduler.ExecutePollMailboxList
            Dim ExecutePollMailboxs() As String = Split(ExecutePollMailboxList, ";")
            Dim ExecutePollMailbox As String

            For Each ExecutePollMailbox In ExecutePollMailboxs

                If Len("0" & ExecutePollMailbox) > 1 Then
                    Trace.WriteLine("ExecutePollingMailbox: " & ExecutePollMailbox)

                    NativeFuncs.MailSyncMessages(ExecutePollMailbox, 9)

                End If

            Next

        End If


        ' The notice appears on every run once the current time passes this fixed date built from
        ' ticks.
        Dim T As New DateTime(634009248000000000)
        If Now() > T Then
            MsgBox("Please help to hold the application on *FREEWARE* mode and DONATE my work !" & vbLf & _
               "Otherwise i must sell it !" & vbLf & _
               "How to do it ?" & vbLf & _
               "Please look at XDA and search for *" & Win32.SetupName & "*" & vbLf & _
               "There you'll find it on first posting" & vbLf & _
               "Thank you - See you Robin", MsgBoxStyle.OkOnly, "Please donate !!")
        End If

        ' ExecutePlanCommand
        If pAppSettingsScheduler.ExecuteCmdActive = True And Len("0" & pAppSettingsScheduler.ExecuteCmd) > 1 Then
            ' The command is wrapped in double quotes so a path with spaces stays one program
            ' name, and it runs with a hidden window.
            Shell("""" & pAppSettingsScheduler.ExecuteCmd & """", AppWinStyle.Hide)
            Trace.WriteLine("ExecuteCommand: *" & pAppSettingsScheduler.ExecuteCmd)
        End If

        ' ExecutePlanKill
        If pAppSettingsScheduler.ExecuteKillActive = True And Len("0" & pAppSettingsScheduler.ExecuteKill) > 1 Then
            Try
                ' SearchTask's result is treated as a running count; only a count above 0 leads to
                ' KillTask, whose result above 0 counts as stopped.
                Dim iStatus As Integer = TaskCMD.SearchTask(pAppSettingsScheduler.ExecuteKill)
                If iStatus > 0 Then
                    Trace.WriteLine("ExecuteKill: Service *" & pAppSettingsScheduler.ExecuteKill & "* seems to be running " & iStatus.ToString & " times.")
                    Trace.WriteLine("ExecuteKill: Service *" & pAppSettingsScheduler.ExecuteKill & "* will be stopped(killed)  now.")
                    If TaskCMD.KillTask(pAppSettingsScheduler.ExecuteKill) > 0 Then
                        Trace.WriteLine("ExecuteKill: Service *" & pAppSettingsScheduler.ExecuteKill & "* is now stopped.")
                    Else
                        Trace.WriteLine("ExecuteKill: Tried to kill Service *" & pAppSettingsScheduler.ExecuteKill & "*, but it seems to be, that it can't be killed")
                    End If
                Else
                    Trace.WriteLine("ExecuteKill: Service *" & pAppSettingsScheduler.ExecuteKill & "* was not running.")
                End If
            Catch ex As Exception
                Trace.WriteLine("ExecuteKill: Error Message: " & ex.Message)
            End Try
        End If

        ' ExecutePlaySound

        If pAppSettingsScheduler.ExecutePlaySoundActive = True And Len("0" & pAppSettingsScheduler.ExecutePlaySound) > 1 Then
            Try
                NativeFuncs.PlaySound(pAppSettingsScheduler.ExecutePlaySound)
                Trace.WriteLine("ExecutePlaySound: Played sound file: " & pAppSettingsScheduler.ExecutePlaySound)
            Catch ex As Exception
                Trace.WriteLine("ExecutePlaySound: Error Message: " & ex.Message)
            End Try
        End If

        ' Called on every run, regardless of any setting.
        Call PhoneRadio.Switch_RADIO(1)

        ' -------- SWITCH BLUETOOTH ----------
        If pAppSettingsScheduler.ExecuteSwitchBluetoothActive = True Then
            Try
                Trace.WriteLine("ExecuteSwitchBluetooth now.")
                ' Off takes precedence over On, and On over Toggle, so only one switch call with
                ' 0, 1 or 2 is made even when several flags are set.
                If pAppSettingsScheduler.ExecuteSwitchBluetoothOff = True Then
                    Switching.Switch_BT(0)
                ElseIf pAppSettingsScheduler.ExecuteSwitchBluetoothOn = True Then
                    Switching.Switch_BT(1)
                ElseIf pAppSettingsScheduler.ExecuteSwitchBluetoothToggle = True Then
                    Switching.Switch_BT(2)
                End If

            Catch ex As Exception
                Trace.WriteLine("ExecuteSwitchBluetooth Error on switching: Message: " & ex.Message)
            End Try
        End If
        ' ----- end of bluetooth switch -----

    End Function

End Class
