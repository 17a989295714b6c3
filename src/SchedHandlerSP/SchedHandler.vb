' A Windows Mobile form that edits scheduler and mailbox profiles held in an
' AppSettingsCollection, starts, stops and queries a separate service program found by task name,
' and shows a rolling log. AddLog writes timestamped entries into a bounded queue under
' m_LockWriter. A background thread running update_tblog copies that queue into tbLog at a set
' interval, and each text box call is marshalled to the form's thread through Invoke. At load, if
' the service is already running, a ClientThread connects to it on the loopback status port and
' turns its CRLF-terminated statements into Health, Error, Log and PID events, which the form
' records under m_Lock. The profile dialogs return an object whose name is Nothing when nothing
' was saved, and list entries carry suffix texts that are stripped again to get the settings key.
Imports SchedLib

Public Class SchedHandler

#Region "Class and Objects"

    ''' <summary>
    ''' These suffix texts mark disabled profiles and mailboxes in the list boxes. Replace removes
    ''' them again before a list entry is used as a settings key, so the same three fields must be
    ''' used both to build and to strip an entry.
    ''' </summary>
    Public SchedulerDisableTxt As String = "(Sched-Dis)"
    Public MailboxIdleDisableTxt As String = "(Idle-Dis)"
    Public MailboxPollDisableTxt As String = "(Poll-Dis)"
    ''' <summary>
    ''' Set to the current process when the log loop starts. SchedHandler_Closed closes it, which
    ''' releases only this Process object's handle and does not end the program.
    ''' </summary>
    Private m_update_tblog_process As System.Diagnostics.Process
    ''' <summary>
    ''' m_AutoStartService and m_AutoStartCheckConfig are both set False in SchedHandler_Load just
    ''' before the branches that test them.
    ''' </summary>
    Public m_AutoStartService As Boolean
    Public m_AutoStartCheckConfig As Boolean
    ''' <summary>
    ''' Keeps the update_tblog loop running. Clearing it ends the loop only after the current sleep
    ''' has finished, so the loop can run for up to one more interval.
    ''' </summary>
    Public m_AutoLogUpdate As Boolean
    ''' <summary>
    ''' The time in seconds between log passes. Load raises a stored value below 1 to 1, and the
    ''' loop raises any value below 1 to 5.
    ''' </summary>
    Public m_AutoLogUpdateTimer As Int32
    Public InitStartDone As Boolean = False

    Dim m_StatusInfo As StatusInfo
    ''' <summary>
    ''' AddLog sets this after each entry is queued, and update_tblog clears it under m_Locktblog. A
    ''' pass that finds it False leaves the text box as it is.
    ''' </summary>
    Public gotnewitem As Boolean
    ''' <summary>
    ''' Mirrors tbLogToFileName.Text and is copied into the settings before every save that the form
    ''' makes.
    ''' </summary>
    Private m_TraceFileLocationBasic As String

    ''' <summary>
    ''' Holds -1 until Shell returns the started service's process id or the service reports one
    ''' through the PID event.
    ''' </summary>
    Private m_Id As Integer = -1
    ''' <summary>
    ''' The ClientThread constructor sets this through SchedHandler.StartServiceError when it can't
    ''' connect to the status port.
    ''' </summary>
    Public StartServiceError As Boolean

#End Region

#Region "Update tblog"


    ''' <summary>
    ''' Serializes the passes of update_tblog. AddLog doesn't take this lock, only m_LockWriter.
    ''' </summary>
    Dim m_Locktblog As New Object

    ''' <summary>
    ''' The body of mTh. It runs only when doit is True or m_AutoLogUpdate is set. While the flag
    ''' stays set, each pass rebuilds the whole log text from m_Log, replaces tbLog's text, puts the
    ''' caret at the end and scrolls there, and then sleeps. mRunning is True for the whole loop,
    ''' and SchedLogAutoUpdate checks it so it doesn't start a second loop.
    ''' </summary>
    Sub update_tblog(Optional ByVal doit As Boolean = False)
        Dim TextLen As Int32
        If doit Or m_AutoLogUpdate Then
            mRunning = True
            m_update_tblog_process = System.Diagnostics.Process.GetCurrentProcess()
            System.Threading.Thread.Sleep(1000)
            While m_AutoLogUpdate
                SyncLock m_Locktblog
                    If gotnewitem Then
                        ' The text box gets the whole queue on every pass, not only the new
                        ' entries, so up to 3000 entries are redrawn each time.
                        Dim mySb As New System.Text.StringBuilder

                        Try
                            gotnewitem = False
                            ' Counted anew each pass, lines and their breaks, so the caret goes to
                            ' the end of the text.
                            TextLen = 0
                            ' AddLog waits while the queue is copied.
                            SyncLock m_LockWriter
                                For Each tmp As String In Me.m_Log
                                    ' For the entries "ab" and "c" with a two-character NewLine,
                                    ' TextLen is 2+2+1+2 = 7. That is the length of the text
                                    ' AppendLine builds, so the caret lands after the last line
                                    ' break.
                                    TextLen = TextLen + Len(tmp) + Len(Environment.NewLine)
                                    mySb.AppendLine(tmp)
                                Next
                            End SyncLock

                        Catch ex As Exception

                        End Try
                        ' The three calls marshal to the UI thread one after another. If one
                        ' throws, the rest of this pass's display steps are skipped, but the loop
                        ' goes on to its next pass.
                        Try
                            AddText(mySb.ToString)
                            SelectionEnd(TextLen)
                            ScrollBottom()

                        Catch ex As Exception

                        End Try
                    End If
                End SyncLock
                ' Load already keeps the value at 1 or more, so this only applies when the field
                ' is changed after load. A value of 0 here gives a 5-second wait.
                If m_AutoLogUpdateTimer < 1 Then m_AutoLogUpdateTimer = 5
                ' The sleep happens outside m_Locktblog, and m_AutoLogUpdate is checked again only
                ' after it ends. A timer of 3 means each pass starts about 3000 ms after the last
                ' one finished.
                System.Threading.Thread.Sleep(m_AutoLogUpdateTimer * 1000)
            End While
            ' The loop reaches this only when it ends through the flag. An aborted thread never
            ' gets here.
            mRunning = False
        End If

    End Sub
    ''' <summary>
    ''' The delegate matches AddText, so Invoke can call AddText again on the UI thread. There
    ''' InvokeRequired is False and the else branch sets the text.
    ''' </summary>
    Delegate Function DelgAddText(ByVal Text As String) As Integer
    Private Function AddText(ByVal Text As String) As Integer
        If tbLog.InvokeRequired Then
            Dim d As New DelgAddText(AddressOf AddText)
            ' Invoke blocks the calling thread until the UI thread has run AddText, so the log
            ' thread waits for each update to finish.
            Invoke(d, New Object() {Text})
        Else
            Me.tbLog.Text = Text
        End If
    End Function

    Delegate Sub DelgSelectionStart(ByVal Cnt As Integer)
    Private Function SelectionEnd(ByVal Cnt As Integer) As Integer
        ' Same marshalling as AddText. The caret is placed at the summed entry and line break
        ' lengths, the end of the text.
        If tbLog.InvokeRequired Then
            Dim d As New DelgSelectionStart(AddressOf SelectionEnd)
            Invoke(d, New Object() {Cnt})
        Else
            ' A TextBox with no selection length puts its caret at SelectionStart. Cnt equal to
            ' the text length places the caret after the last character, where ScrollToCaret then
            ' scrolls.
            Me.tbLog.SelectionStart = Cnt
        End If
    End Function

    Delegate Sub DelgScrollToCaret()
    Private Function ScrollBottom() As Integer
        If tbLog.InvokeRequired Then
            Dim d As New DelgScrollToCaret(AddressOf ScrollBottom)
            ' The delegate takes no arguments, so Invoke is called without an argument array.
            Invoke(d)
        Else
            Me.tbLog.ScrollToCaret()
        End If
    End Function


#End Region


    Sub New()


        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Initialisieren Sie Komponenten nach dem Aufruf von InitializeComponentInitialize components after calling InitializeComponent
    End Sub

    ''' <summary>
    ''' Application.Run shows the form from My.Forms and returns when that form closes.
    ''' </summary>
    Shared Sub Main()
        Application.Run(My.Forms.SchedHandler)
    End Sub
#Region "Get Available Destinations"

    ''' <summary>
    ''' The order of this list matters. The scheduler dialog offers these entries after "Auto", and
    ''' a profile stores the position of the chosen entry in that combo box.
    ''' </summary>
    Function GetAvailableDestinations() As List(Of String)
        Return SchedLib.ConnectionsEnumerator.GetAvailableConnections
    End Function

#End Region

#Region "LogWriter"
    ''' <summary>
    ''' Written by AddLog and read by update_tblog, both under m_LockWriter.
    ''' </summary>
    Public m_Log As New Queue(Of String)

    Dim m_LockWriter As New Object

    ''' <summary>
    ''' The text "CLEARLOG" is a command rather than an entry. It empties the queue, adds a "Clear
    ''' log" entry, and then queues "CLEARLOG" itself as well, so two stamped entries remain. The
    ''' backslash before the slash in the format makes it a literal slash instead of the culture's
    ''' date separator.
    ''' </summary>
    Public Sub AddLog(ByVal pLog As String, Optional ByVal doit As Boolean = False)

        SyncLock m_LockWriter
            Try


                If pLog = "CLEARLOG" Then
                    m_Log.Clear()
                    m_Log.Enqueue(DateTime.Now.ToString("yyyy-MM-dd\/HH:mm:ss ") & "Clear log")
                End If
                m_Log.Enqueue(DateTime.Now.ToString("yyyy-MM-dd\/HH:mm:ss ") & pLog)
                ' Each call adds one entry, or two after a clear has emptied the queue, so
                ' removing the oldest entry once keeps the count at 3000. When the 3001st entry
                ' arrives, the first one is dropped.
                If m_Log.Count > 3000 Then
                    m_Log.Dequeue()
                End If
            Catch ex As Exception
                ' The message box is shown while m_LockWriter is held. Other callers of AddLog,
                ' and the log loop's copy step, wait until it is closed.
                MsgBox(DateTime.Now.ToString("yyyy-MM-dd\/HH:mm:ss ") & vbLf & "Error on writing logging with item:" & pLog & vbLf & "Exception message: " & ex.Message)
            End Try
        End SyncLock
        ' Set once the entry is queued, so the pass that clears it shows the entry.
        gotnewitem = True
    End Sub


#End Region


    Public Sub CopyTo(ByVal array As Microsoft.WindowsMobile.PocketOutlook.EmailAccount(), ByVal index As Integer)
    End Sub
#Region "Settings-Scheduler.vb"

    ''' <summary>
    ''' Opens the scheduler profile dialog. It is filled from the stored profile named
    ''' pSchedulerName when one exists, and left empty otherwise. On OK the profile is stored under
    ''' the name from the dialog, replacing the old key, so a rename moves the entry, and everything
    ''' is saved. On Cancel, or for a name another profile has, the returned object has
    ''' SchedulerServiceName set to Nothing, which callers test to learn that nothing was saved.
    ''' </summary>
    Function GatherSettingsScheduler(ByVal pSchedulerName As String) As AppSettingsScheduler
        ' A fresh AppSettingsCollection supplies the stored profiles. Its trace location is taken
        ' from the text box so that the later Save writes the path currently shown.
        Dim xret As New AppSettingsScheduler
        Dim xsettings As New AppSettingsCollection
        m_TraceFileLocationBasic = tbLogToFileName.Text
        xsettings.TraceFileLocationBasic = m_TraceFileLocationBasic
        Dim xSettingsScheduler As New SettingsScheduler

        ' "Auto" is always item 0, and the destinations follow it from index 1. With destinations
        ' A and B the combo box holds Auto, A, B, so a stored ScanNetworkConnection of 2 selects
        ' B.
        xSettingsScheduler.cbScanNetworkConnection.Items.Add("Auto")
        For Each Dest As String In GetAvailableDestinations()
            xSettingsScheduler.cbScanNetworkConnection.Items.Add(Dest)
        Next

        ' A name of Nothing means a new profile, and the dialog opens with its designer defaults.
        ' A name that is not stored also leaves the dialog empty.
        If pSchedulerName IsNot Nothing Then
            If xsettings.SettingsScheduler.ContainsKey(pSchedulerName) Then
                With (xsettings.SettingsScheduler(pSchedulerName))
                    xSettingsScheduler.chkSchedulerServiceActive.Checked = .SchedulerServiceActive
                    xSettingsScheduler.tbSchedulerServiceName.Text = .SchedulerServiceName

                    xSettingsScheduler.chkTimePlanActive.Checked = .TimePlanActive
                    ' Stored lists end with ";" after every item. Splitting "08:00;12:00;"
                    ' therefore gives three parts, and the test below skips the empty third one.
                    ' Prefixing "0" makes both an empty part and Nothing measure exactly 1.
                    Dim xItemSplit As String() = Split(.TimePlanList, ";")
                    Dim xitem As String
                    For Each xitem In xItemSplit
                        If Len("0" & xitem) > 1 Then
                            xSettingsScheduler.lstTimePlanCheck.Items.Add(xitem)
                        End If
                    Next
                    xSettingsScheduler.chkScanNetworkConnectionActive.Checked = .ScanNetworkConnectionActive
                    xSettingsScheduler.tbScanNetworkConnectionServer.Text = .ScanNetworkConnectionServer
                    ' When no specific connection is used, the combo box shows "Auto". Otherwise
                    ' the stored number is used directly as the combo box index.
                    If .ScanNetworkConnectionUseSpecific Then
                        xSettingsScheduler.cbScanNetworkConnection.SelectedIndex = .ScanNetworkConnection
                    Else
                        xSettingsScheduler.cbScanNetworkConnection.SelectedIndex = 0
                    End If
                    xSettingsScheduler.chkScanNetworkConnectionSpecStrict.Checked = .ScanNetworkConnectionStrict
                    xSettingsScheduler.chkScanNetworkConnectionSpecAlternative.Checked = .ScanNetworkConnectionAlternative
                    ' The numeric up-down values go through their Text property, written with CStr
                    ' here and read back with CInt when the dialog is saved.
                    xSettingsScheduler.nudScanNetworkConnectionRefresh.Text = CStr(.ScanNetworkConnectionRefresh)

                    xSettingsScheduler.chkScanPowerHeartbeatActive.Checked = .ScanPowerHeartbeatActive
                    xSettingsScheduler.nudScanPowerHeartbeat.Text = CStr(.ScanPowerHeartbeat)

                    xSettingsScheduler.chkScanImapIdleActive.Checked = .ScanImapIdleActive
                    Dim xItemList As String = .ScanImapIdleList
                    xItemSplit = Split(xItemList, ";")
                    For Each xitem In xItemSplit
                        If Len("0" & xitem) > 1 Then
                            xSettingsScheduler.lstScanImapIdle.Items.Add(xitem)
                        End If
                    Next
                    xSettingsScheduler.chkScanImapIdleEmailEXISTSReset.Checked = .ScanImapIdleEmailEXISTSReset

                    xSettingsScheduler.chkScanWheelTimeActive.Checked = .ScanWheelTimeActive
                    xSettingsScheduler.nudScanWheelTime.Text = CStr(.ScanWheelTime)

                    xSettingsScheduler.chkScanFileExistActive.Checked = .ScanFileExistActive
                    xSettingsScheduler.tbScanFileExist.Text = .ScanFileExist

                    xSettingsScheduler.chkScanFileNotExistActive.Checked = .ScanFileNotExistActive
                    xSettingsScheduler.tbScanFileNotExist.Text = .ScanFileNotExist

                    xSettingsScheduler.chkScanApplRunningActive.Checked = .ScanApplRunningActive
                    xSettingsScheduler.tbScanApplRunning.Text = .ScanApplRunning


                    xSettingsScheduler.chkScanApplNotRunningActive.Checked = .ScanApplNotRunningActive
                    xSettingsScheduler.tbScanApplNotRunning.Text = .ScanApplNotRunning

                    xSettingsScheduler.chkExecutePollMailboxActive.Checked = .ExecutePollMailboxActive
                    xItemList = .ExecutePollMailboxList
                    xItemSplit = Split(xItemList, ";")
                    For Each xitem In xItemSplit
                        If Len("0" & xitem) > 1 Then
                            xSettingsScheduler.lstExecutePollMailboxes.Items.Add(xitem)
                        End If
                    Next

                    xSettingsScheduler.chkExecuteCmdActive.Checked = .ExecuteCmdActive
                    xSettingsScheduler.tbExecuteCmd.Text = .ExecuteCmd

                    xSettingsScheduler.chkExecuteKillActive.Checked = .ExecuteKillActive
                    xSettingsScheduler.tbExecuteKill.Text = .ExecuteKill

                    xSettingsScheduler.chkExecutePlaySoundActive.Checked = .ExecutePlaySoundActive
                    xSettingsScheduler.tbExecutePlaySound.Text = .ExecutePlaySound

                    xSettingsScheduler.chkExecuteSwitchRadioActive.Checked = .ExecuteSwitchRadioActive
                    xSettingsScheduler.rdExecuteSwitchRadioOn.Checked = .ExecuteSwitchRadioOn
                    xSettingsScheduler.rdExecuteSwitchRadioOff.Checked = .ExecuteSwitchRadioOff
                    xSettingsScheduler.rdExecuteSwitchRadioToggle.Checked = .ExecuteSwitchRadioToggle

                    xSettingsScheduler.chkExecuteSwitchGPRSActive.Checked = .ExecuteSwitchGPRSActive
                    xSettingsScheduler.rdExecuteSwitchGPRSOn.Checked = .ExecuteSwitchGPRSOn
                    xSettingsScheduler.rdExecuteSwitchGPRSOff.Checked = .ExecuteSwitchGPRSOff
                    xSettingsScheduler.rdExecuteSwitchGPRSToggle.Checked = .ExecuteSwitchGPRSToggle

                    xSettingsScheduler.chkExecuteSwitchWlanActive.Checked = .ExecuteSwitchWlanActive
                    xSettingsScheduler.rdExecuteSwitchWlanOn.Checked = .ExecuteSwitchWlanOn
                    xSettingsScheduler.rdExecuteSwitchWlanOff.Checked = .ExecuteSwitchWlanOff
                    xSettingsScheduler.rdExecuteSwitchWlanToggle.Checked = .ExecuteSwitchWlanToggle

                    xSettingsScheduler.chkExecuteSwitchBluetoothActive.Checked = .ExecuteSwitchBluetoothActive
                    xSettingsScheduler.rdExecuteSwitchBluetoothOn.Checked = .ExecuteSwitchBluetoothOn
                    xSettingsScheduler.rdExecuteSwitchBluetoothOff.Checked = .ExecuteSwitchBluetoothOff
                    xSettingsScheduler.rdExecuteSwitchBluetoothToggle.Checked = .ExecuteSwitchBluetoothToggle

                End With
            End If
        End If
        ' The dialog's mailbox list holds only those stored mailboxes that have MailboxActiveIdle
        ' set, whichever profile is being edited.
        For Each xsetM As SchedLib.AppSettingsMailbox In xsettings.SettingsMailbox.Values
            If xsetM.MailboxActiveIdle Then
                xSettingsScheduler.lstMailboxes.Items.Add(xsetM.MailboxName)
            End If
        Next

        ' Liste der Mailboxen
        Dim objOutlookSession As New Microsoft.WindowsMobile.PocketOutlook.OutlookSession


        ' The accounts come from the device's Pocket Outlook session. Only accounts whose
        ' Transport text contains POP or IMAP are offered for polling.
        For Each objOutlookAccount As Microsoft.WindowsMobile.PocketOutlook.EmailAccount In objOutlookSession.EmailAccounts

            ' An empty or Nothing Transport fails this length test and is skipped before Contains
            ' is called.
            If Len("0" & objOutlookAccount.Transport) > 1 Then
                If objOutlookAccount.Transport.Contains("POP") Or _
                    objOutlookAccount.Transport.Contains("IMAP") Then

                    xSettingsScheduler.lstPollMailboxes.Items.Add(objOutlookAccount.Name)
                End If
            End If
        Next
        ' ShowDialog blocks until the dialog closes. Pressed_Cancel_Scheduler is read only after
        ' that.
        xSettingsScheduler.ShowDialog()

        If Not xSettingsScheduler.Pressed_Cancel_Scheduler Then
            xret.SchedulerServiceActive = xSettingsScheduler.chkSchedulerServiceActive.Checked
            xret.SchedulerServiceName = xSettingsScheduler.tbSchedulerServiceName.Text

            xret.TimePlanActive = xSettingsScheduler.chkTimePlanActive.Checked
            Dim xElemCnt As Int32 = xSettingsScheduler.lstTimePlanCheck.Items.Count
            Dim xCntX As Int32
            Dim xCntX2 As Int32
            ' Every item is followed by ";", so the items "a" and "b" become "a;b;". This is the
            ' form that the loading code splits and filters.
            If xElemCnt > 0 Then
                For xCntX2 = 0 To xElemCnt - 1
                    xret.TimePlanList = xret.TimePlanList & _
                                    xSettingsScheduler.lstTimePlanCheck.Items(xCntX2) & ";"
                Next
            End If

            xret.ScanNetworkConnectionActive = xSettingsScheduler.chkScanNetworkConnectionActive.Checked
            xret.ScanNetworkConnectionServer = xSettingsScheduler.tbScanNetworkConnectionServer.Text
            Dim xUseSpecific As Boolean = False
            Dim xGetVal As Int32
            ' SelectedIndex 0 ("Auto") and -1 (nothing chosen) both store -1. Any other index is
            ' stored unchanged, because xGetVal subtracts 1 and the assignment adds it back:
            ' choosing B at index 2 stores 2.
            If (xSettingsScheduler.cbScanNetworkConnection.SelectedIndex <> 0) And (xSettingsScheduler.cbScanNetworkConnection.SelectedIndex <> -1) Then
                xGetVal = xSettingsScheduler.cbScanNetworkConnection.SelectedIndex - 1
                xUseSpecific = True
            End If
            If xUseSpecific Then
                xret.ScanNetworkConnection = xGetVal + 1
            Else
                xret.ScanNetworkConnection = -1
            End If

            xret.ScanNetworkConnectionStrict = xSettingsScheduler.chkScanNetworkConnectionSpecStrict.Checked
            xret.ScanNetworkConnectionAlternative = xSettingsScheduler.chkScanNetworkConnectionSpecAlternative.Checked
            ' CInt throws an InvalidCastException when the text is not a number. That leaves the
            ' function before anything is added or saved.
            xret.ScanNetworkConnectionRefresh = CInt(xSettingsScheduler.nudScanNetworkConnectionRefresh.Text)

            xret.ScanPowerHeartbeatActive = xSettingsScheduler.chkScanPowerHeartbeatActive.Checked
            xret.ScanPowerHeartbeat = CInt(xSettingsScheduler.nudScanPowerHeartbeat.Text)

            xret.ScanImapIdleActive = xSettingsScheduler.chkScanImapIdleActive.Checked
            xElemCnt = xSettingsScheduler.lstScanImapIdle.Items.Count
            xCntX = 0
            Dim xios As String = ""
            Do While xCntX < xElemCnt
                xios = xios & xSettingsScheduler.lstScanImapIdle.Items(xCntX) & ";"
                xCntX = xCntX + 1
            Loop
            xret.ScanImapIdleList = xios
            xret.ScanImapIdleEmailEXISTSReset = xSettingsScheduler.chkScanImapIdleEmailEXISTSReset.Checked

            xret.ScanFileExistActive = xSettingsScheduler.chkScanFileExistActive.Checked
            xret.ScanFileExist = xSettingsScheduler.tbScanFileExist.Text

            xret.ScanFileNotExistActive = xSettingsScheduler.chkScanFileNotExistActive.Checked
            xret.ScanFileNotExist = xSettingsScheduler.tbScanFileNotExist.Text

            xret.ScanApplRunningActive = xSettingsScheduler.chkScanApplRunningActive.Checked
            xret.ScanApplRunning = xSettingsScheduler.tbScanApplRunning.Text


            xret.ScanApplNotRunningActive = xSettingsScheduler.chkScanApplNotRunningActive.Checked
            xret.ScanApplNotRunning = xSettingsScheduler.tbScanApplNotRunning.Text

            xret.ScanWheelTimeActive = xSettingsScheduler.chkScanWheelTimeActive.Checked
            xret.ScanWheelTime = CInt(xSettingsScheduler.nudScanWheelTime.Text)

            xret.ExecutePollMailboxActive = xSettingsScheduler.chkExecutePollMailboxActive.Checked
            xElemCnt = xSettingsScheduler.lstExecutePollMailboxes.Items.Count
            xCntX = 0
            xios = ""
            Do While xCntX < xElemCnt
                xios = xios & xSettingsScheduler.lstExecutePollMailboxes.Items(xCntX) & ";"
                xCntX = xCntX + 1
            Loop
            xret.ExecutePollMailboxList = xios

            xret.ExecuteCmdActive = xSettingsScheduler.chkExecuteCmdActive.Checked
            xret.ExecuteCmd = xSettingsScheduler.tbExecuteCmd.Text

            xret.ExecuteKillActive = xSettingsScheduler.chkExecuteKillActive.Checked
            xret.ExecuteKill = xSettingsScheduler.tbExecuteKill.Text

            xret.ExecutePlaySoundActive = xSettingsScheduler.chkExecutePlaySoundActive.Checked
            xret.ExecutePlaySound = xSettingsScheduler.tbExecutePlaySound.Text

            xret.ExecuteSwitchRadioActive = xSettingsScheduler.chkExecuteSwitchRadioActive.Checked
            xret.ExecuteSwitchRadioOn = xSettingsScheduler.rdExecuteSwitchRadioOn.Checked
            xret.ExecuteSwitchRadioOff = xSettingsScheduler.rdExecuteSwitchRadioOff.Checked
            xret.ExecuteSwitchRadioToggle = xSettingsScheduler.rdExecuteSwitchRadioToggle.Checked

            xret.ExecuteSwitchGPRSActive = xSettingsScheduler.chkExecuteSwitchGPRSActive.Checked
            xret.ExecuteSwitchGPRSOn = xSettingsScheduler.rdExecuteSwitchGPRSOn.Checked
            xret.ExecuteSwitchGPRSOff = xSettingsScheduler.rdExecuteSwitchGPRSOff.Checked
            xret.ExecuteSwitchGPRSToggle = xSettingsScheduler.rdExecuteSwitchGPRSToggle.Checked

            xret.ExecuteSwitchWlanActive = xSettingsScheduler.chkExecuteSwitchWlanActive.Checked
            xret.ExecuteSwitchWlanOn = xSettingsScheduler.rdExecuteSwitchWlanOn.Checked
            xret.ExecuteSwitchWlanOff = xSettingsScheduler.rdExecuteSwitchWlanOff.Checked
            xret.ExecuteSwitchWlanToggle = xSettingsScheduler.rdExecuteSwitchWlanToggle.Checked

            xret.ExecuteSwitchBluetoothActive = xSettingsScheduler.chkExecuteSwitchBluetoothActive.Checked
            xret.ExecuteSwitchBluetoothOn = xSettingsScheduler.rdExecuteSwitchBluetoothOn.Checked
            xret.ExecuteSwitchBluetoothOff = xSettingsScheduler.rdExecuteSwitchBluetoothOff.Checked
            xret.ExecuteSwitchBluetoothToggle = xSettingsScheduler.rdExecuteSwitchBluetoothToggle.Checked


            ' The old key is removed before the Add so that a rename moves the entry and an
            ' unchanged name can be added again. For a new profile pSchedulerName is Nothing, and
            ' any exception from this lookup is caught so the Add still runs.
            Try
                If xsettings.SettingsScheduler.ContainsKey(pSchedulerName) Then
                    xsettings.SettingsScheduler.Remove(pSchedulerName)
                End If
            Catch ex As Exception

            End Try
            ' A name that belongs to another profile is refused, and nothing is saved.
            Try
                xsettings.SettingsScheduler.Add(xret.SchedulerServiceName, xret)
            Catch ex As ArgumentException
                MsgBox("Scheduler profile *" & xret.SchedulerServiceName & "* exists already. Nothing was saved.", MsgBoxStyle.Information, Win32.SetupName & "-Scheduler")
                xret.SchedulerServiceName = Nothing
                Return xret
            End Try
            ' Saves the whole collection, including the TraceFileLocationBasic set at the start of
            ' this method.
            xsettings.Save()
        Else
            xret.SchedulerServiceName = Nothing
        End If


        Return xret
    End Function

#End Region

#Region "Settings-Mailbox.vb"
    ''' <summary>
    ''' Same flow as GatherSettingsScheduler, for a mailbox. On Cancel, or for a name another mailbox
    ''' has, MailboxName is Nothing.
    ''' </summary>
    Function GatherSettingsMailbox(ByVal pMailboxName As String) As AppSettingsMailbox
        ' Works like the scheduler version but has no combo box and no lists to join. Its stored
        ' values are read and written one field at a time.
        Dim xsettings As New AppSettingsCollection
        m_TraceFileLocationBasic = tbLogToFileName.Text
        xsettings.TraceFileLocationBasic = m_TraceFileLocationBasic

        Dim xSettingsMailbox As New SettingsMailbox
        Dim xret As New AppSettingsMailbox

        If pMailboxName IsNot Nothing Then
            If xsettings.SettingsMailbox.ContainsKey(pMailboxName) Then
                With (xsettings.SettingsMailbox(pMailboxName))
                    xSettingsMailbox.tbServer.Text = .Server
                    xSettingsMailbox.nudPort.Text = CStr(.Port)
                    xSettingsMailbox.chkSSL.Checked = .PortSSL
                    xSettingsMailbox.tbUserName.Text = .Username
                    xSettingsMailbox.tbPassword.Text = .Password
                    ' The save-password box is checked exactly when a non-empty password is
                    ' stored. On OK the password is kept only while that box is checked, so
                    ' unchecking it stores "".
                    If Not String.IsNullOrEmpty(.Password) Then
                        xSettingsMailbox.chkSaveSettings.Checked = True
                    End If
                    xSettingsMailbox.tbBoxName.Text = .MailboxName
                    xSettingsMailbox.tbBoxFolder.Text = .MailboxFolder
                    xSettingsMailbox.chkBoxActiveIdle.Checked = .MailboxActiveIdle
                    xSettingsMailbox.nudRefreshSocketReset.Text = CStr(.RefreshSocketReset)
                    xSettingsMailbox.nudRefreshSocketRead.Text = CStr(.RefreshSocketRead)
                End With
            End If
        End If

        xSettingsMailbox.ShowDialog()

        If Not xSettingsMailbox.Pressed_Cancel_Mailbox Then
            xret.MailboxName = xSettingsMailbox.tbBoxName.Text
            xret.MailboxFolder = xSettingsMailbox.tbBoxFolder.Text
            xret.MailboxActiveIdle = xSettingsMailbox.chkBoxActiveIdle.Checked

            xret.Server = xSettingsMailbox.tbServer.Text
            ' The three CInt conversions throw on text that is not a number, which ends the method
            ' before the settings change.
            xret.Port = CInt(xSettingsMailbox.nudPort.Text)
            xret.PortSSL = xSettingsMailbox.chkSSL.Checked
            xret.Username = xSettingsMailbox.tbUserName.Text
            If xSettingsMailbox.chkSaveSettings.Checked Then
                xret.Password = xSettingsMailbox.tbPassword.Text
            Else
                xret.Password = ""
            End If
            xret.RefreshSocketReset = CInt(xSettingsMailbox.nudRefreshSocketReset.Text)
            xret.RefreshSocketRead = CInt(xSettingsMailbox.nudRefreshSocketRead.Text)

            Try
                If xsettings.SettingsMailbox.ContainsKey(pMailboxName) Then
                    xsettings.SettingsMailbox.Remove(pMailboxName)
                End If

            Catch ex As Exception

            End Try
            ' A name that belongs to another mailbox is refused, and nothing is saved.
            Try
                xsettings.SettingsMailbox.Add(xret.MailboxName, xret)
            Catch ex As ArgumentException
                MsgBox("Mailbox *" & xret.MailboxName & "* exists already. Nothing was saved.", MsgBoxStyle.Information, Win32.SetupName & "-Mailbox")
                xret.MailboxName = Nothing
                Return xret
            End Try

            ' Sets the same trace location as at the start of the method again before saving.
            xsettings.TraceFileLocationBasic = m_TraceFileLocationBasic

            xsettings.Save()
        Else
            xret.MailboxName = Nothing
        End If


        Return xret
    End Function

#End Region

#Region "Button New/Edit/Delete Mailbox"


    ''' <summary>
    ''' This handler has no Handles clause, so it runs only when miImapIdleMailboxNew_Click calls
    ''' it. After a successful save the mailbox is added with the idle suffix when MailboxActiveIdle
    ''' is off.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim xSetting As AppSettingsMailbox = GatherSettingsMailbox(Nothing)
        Dim xname As String
        If xSetting.MailboxName IsNot Nothing Then
            If Not xSetting.MailboxActiveIdle Then
                xname = xSetting.MailboxName & MailboxIdleDisableTxt
            Else
                xname = xSetting.MailboxName
            End If
            Me.lstMailboxes.Items.Add(xname)
        End If

    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Call ImapIdleMailboxEdit()
    End Sub

    ''' <summary>
    ''' Edits the selected mailbox. The display text with the suffix texts removed is the settings
    ''' key.
    ''' </summary>
    Private Function ImapIdleMailboxEdit() As Boolean

        Dim xmbB As String
        Dim xmb As String


        If Me.lstMailboxes.SelectedIndex < 0 Then
        Else
            Dim xrestext As String

            ' Keeps the full display text, suffix included, because Items.Remove must match the
            ' list entry exactly.
            xrestext = lstMailboxes.Text
            xmb = Me.lstMailboxes.Text
            xmb = Replace(xmb, MailboxIdleDisableTxt, "")
            xmb = Replace(xmb, MailboxPollDisableTxt, "")


            Dim xSetting As AppSettingsMailbox = GatherSettingsMailbox(xmb)
            If xSetting.MailboxName IsNot Nothing Then

                If Not xSetting.MailboxActiveIdle Then
                    xmbB = xSetting.MailboxName & MailboxIdleDisableTxt
                Else
                    xmbB = xSetting.MailboxName
                End If

                Me.lstMailboxes.Items.Add(xmbB)
                Me.lstMailboxes.Items.Remove(xrestext)

            End If
        End If
    End Function

    ''' <summary>
    ''' The stripped name is removed from the stored mailboxes and saved. The list entry is then
    ''' removed by its display text.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim xmb As String
        If Me.lstMailboxes.SelectedIndex < 0 Then
            Exit Sub
        End If
        xmb = Me.lstMailboxes.Text
        xmb = Replace(xmb, MailboxIdleDisableTxt, "")
        xmb = Replace(xmb, MailboxPollDisableTxt, "")

        Dim xsettings As New AppSettingsCollection
        xsettings.SettingsMailbox.Remove(xmb)
        xsettings.Save()

        Me.lstMailboxes.Items.Remove(Me.lstMailboxes.Text)
    End Sub

    ''' <summary>
    ''' This handler also has no Handles clause. The stripped list name is passed to
    ''' NativeFuncs.MailSyncMessages, and a failure is reported in a message box, in the log and in
    ''' the trace.
    ''' </summary>
    Private Sub btnPollMailBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim xmb As String
        If Me.lstMailboxes.SelectedIndex < 0 Then
            Exit Sub
        End If
        xmb = Me.lstMailboxes.Text
        xmb = Replace(xmb, MailboxIdleDisableTxt, "")
        xmb = Replace(xmb, MailboxPollDisableTxt, "")
        Try
            NativeFuncs.MailSyncMessages(xmb, 9)
            MsgBox("Mailbox: " & xmb & " was polled.", MsgBoxStyle.Information, Win32.SetupName & "-Polling")
        Catch ex As Exception
            MsgBox("Error on polling Mailbox: " & xmb & vbLf & "Error Message:" & ex.Message, MsgBoxStyle.Information, Win32.SetupName & "-Polling")
            AddLog("Error on polling Mailbox: " & xmb & vbLf & "Error Message:" & ex.Message, False)
            Trace.WriteLine("Error on polling Mailbox: " & xmb & vbLf & "Error Message:" & ex.Message)
        End Try
    End Sub

#End Region

#Region "Button Start/Stop/Status Service"
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SchedServiceStart()
    End Sub

    ''' <summary>
    ''' Clears the log so that it shows only this start attempt, and saves the trace path shown. A
    ''' new service is started only when none is running, or when the user agrees to a kill and
    ''' KillTask reports more than 0. If the user declines, nothing starts and the refusal is
    ''' logged. If the kill reports 0, nothing starts and nothing is logged.
    ''' </summary>
    Private Function SchedServiceStart() As Boolean
        AddLog("CLEARLOG", False)


        m_TraceFileLocationBasic = tbLogToFileName.Text
        Dim xsettings As New AppSettingsCollection
        xsettings.TraceFileLocationBasic = tbLogToFileName.Text
        xsettings.Save()

        Dim xcnt As Int32
        Dim xAnswer As MsgBoxResult
        Dim xkill As Int32
        Dim xDoNew As Boolean
        Try
            xcnt = TaskCMD.SearchTask(Win32.ServicePrg)
            If xcnt > 0 Then
                xAnswer = MsgBox("Service *" & Win32.ServicePrg & "* seems to be running " & _
                                 xcnt & " times." & vbLf & _
                                 "I will kill all running services." & vbLf & _
                                 "Do you like this ?", MsgBoxStyle.YesNo, Win32.SetupName & "-Service")
                If xAnswer = MsgBoxResult.Yes Then
                    xkill = TaskCMD.KillTask(Win32.ServicePrg)
                    If xkill > 0 Then
                        xDoNew = True
                    End If
                Else
                    AddLog("Service *" & Win32.ServicePrg & "* not started, because canceled by user")
                End If
            Else
                xDoNew = True
            End If
            If xDoNew Then


                Dim runfile As String
                Dim runpath As String
                runpath = NativeFuncs.GetApplicationDirectory
                runfile = IO.Path.Combine(runpath, Win32.ServicePrg)

                ' The quotes keep a path with spaces together. The service starts hidden and Shell
                ' returns at once with the new process id, which goes into m_Id. Because m_Id is
                ' then no longer -1, a later PID event isn't logged.
                m_Id = Shell("""" & runfile & """", AppWinStyle.Hide, False, -1)

                Me.Focus()

                ' This entry is written once Shell has returned, without asking whether the
                ' service is now running.
                AddLog("Service *" & Win32.ServicePrg & "* successfully started.")
            End If
        Catch ex As Exception
            AddLog("Error:" & ex.Message)
            Trace.WriteLine("Error:" & ex.Message)
            MsgBox("Error:" & ex.Message, MsgBoxStyle.Information, Win32.SetupName & "-Service")
        End Try

    End Function

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SchedServiceStop()

    End Sub

    ''' <summary>
    ''' Kills every task named Win32.ServicePrg and logs the outcome based on the count KillTask
    ''' returns. Only exceptions are shown in a message box.
    ''' </summary>
    Private Function SchedServiceStop() As Boolean
        Dim xcnt As Int32
        Dim xkill As Int32
        Try
            xcnt = TaskCMD.SearchTask(Win32.ServicePrg)
            If xcnt > 0 Then
                AddLog("Service *" & Win32.ServicePrg & "* seems to be running " & xcnt.ToString & " times.")
                AddLog("I will stop(kill) service *" & Win32.ServicePrg & "* now.")
                xkill = TaskCMD.KillTask(Win32.ServicePrg)
                If xkill > 0 Then
                    AddLog("Service *" & Win32.ServicePrg & "* is now stopped.")
                Else
                    AddLog("Tried to kill Service *" & Win32.ServicePrg & "*, but it seems to be, that it can't be killed")
                End If
            Else
                AddLog("Service *" & Win32.ServicePrg & "* is not running.")
            End If
        Catch ex As Exception
            AddLog("Error:" & ex.Message)
            System.Diagnostics.Trace.WriteLine("Error:" & ex.Message)
            MsgBox("Error:" & ex.Message, MsgBoxStyle.Information, Win32.SetupName & "-Service")
        End Try
    End Function


    Private Sub btnStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SchedServiceStatus()
    End Sub

    ''' <summary>
    ''' Reports the running count, or that the service is not running, to the log, the trace and a
    ''' message box with the same text.
    ''' </summary>
    Private Function SchedServiceStatus() As Boolean
        Dim xcnt As Int32
        Try
            xcnt = TaskCMD.SearchTask(Win32.ServicePrg)
            If xcnt > 0 Then
                AddLog("Service *" & Win32.ServicePrg & "* seems to be running: " & xcnt.ToString & " times.")
                Trace.WriteLine("Service *" & Win32.ServicePrg & "* seems to be running: " & xcnt.ToString & " times.")
                MsgBox("Service *" & Win32.ServicePrg & "* seems to be running: " & xcnt.ToString & " times.", MsgBoxStyle.Information, Win32.SetupName & "-Service")
            Else
                AddLog("Service *" & Win32.ServicePrg & "* is not running.")
                Trace.WriteLine("Service *" & Win32.ServicePrg & "* is not running.")

                MsgBox("Service *" & Win32.ServicePrg & "* is not running.", MsgBoxStyle.Information, Win32.SetupName & "-Service")
            End If
        Catch ex As Exception
            AddLog("Error:" & ex.Message)
            Trace.WriteLine("Error:" & ex.Message)
            MsgBox("Error:" & ex.Message, MsgBoxStyle.Information, Win32.SetupName & "-Service")
        End Try
    End Function
#End Region


    ''' <summary>
    ''' Because the field is declared WithEvents, the Handles clauses below attach to whatever
    ''' instance is assigned to it. Its events are raised on the worker thread that runs WorkThread,
    ''' not on the UI thread.
    ''' </summary>
    Private WithEvents m_ClientThread As ClientThread
    Private m_Lock As New Object

    ''' <summary>
    ''' Keyed by mailbox name. An entry is created the first time an Error or Health event names
    ''' that mailbox.
    ''' </summary>
    Private m_Status As New Dictionary(Of String, StatusInfo)

#Region "Form events"


    ''' <summary>
    ''' On Error with Resume Next traces every failing step and carries on with the next one. If the
    ''' log loop never ran, mTh and m_update_tblog_process are Nothing, so their calls fail, are
    ''' traced, and closing goes on.
    ''' </summary>
    Private Sub SchedHandler_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        On Error GoTo closeerror
        m_TraceFileLocationBasic = tbLogToFileName.Text

        Dim xsetting As New AppSettingsCollection
        xsetting.TraceFileLocationBasic = tbLogToFileName.Text
        xsetting.Save()

        ' The flag is cleared before the abort, so a loop that survives the abort still ends after
        ' its current sleep.
        m_AutoLogUpdate = False
        mTh.Abort()
        System.Threading.Thread.Sleep(1000)
        m_update_tblog_process.Close()
        System.Diagnostics.Process.GetCurrentProcess.Close()

        Me.Close()
        Exit Sub
closeerror:
        System.Diagnostics.Trace.WriteLine(("Error-CLosing #" & Err.Number & "# with Message: " & Err.Description))
        Resume Next
    End Sub


    Private Sub SchedHandler_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim xAutoStartupFile As String
        ' The autostart check boxes reflect whether a shortcut named after the service exists in
        ' the startup folder, the same path that SchedAutostart creates and deletes.
        xAutoStartupFile = NativeFuncs.GetFileNameFromStartup(SchedLib.Win32.ServiceName & ".lnk", "", False)
        If IO.File.Exists(xAutoStartupFile) Then
            chkAutoStartUp.Checked = True
            miServiceAutostart.Checked = True
        Else
            chkAutoStartUp.Checked = False
            miServiceAutostart.Checked = False
        End If
        m_AutoStartCheckConfig = False
        m_AutoStartService = False

        Dim xsettings As New AppSettingsCollection
        m_AutoLogUpdate = xsettings.AutoLogUpdate
        m_AutoLogUpdateTimer = xsettings.AutoLogUpdateTimer
        If m_AutoLogUpdateTimer < 1 Then m_AutoLogUpdateTimer = 1
        ' Entries are built the same way as in the New and Edit handlers: the profile name, plus a
        ' suffix when the profile is disabled.
        For Each xSetting As AppSettingsScheduler In xsettings.SettingsScheduler.Values
            Dim xname As String
            xname = xSetting.SchedulerServiceName
            If Not xSetting.SchedulerServiceActive Then
                xname = xname & SchedulerDisableTxt
            End If
            lstSchedPlans.Items.Add(xname)

        Next
        For Each xSetting As AppSettingsMailbox In xsettings.SettingsMailbox.Values
            Dim xname As String
            xname = xSetting.MailboxName
            If Not xSetting.MailboxActiveIdle Then
                xname = xname & MailboxIdleDisableTxt
            End If
            lstMailboxes.Items.Add(xname)
        Next

        chktbLogUpdate.Checked = xsettings.AutoLogUpdate
        miLogScreenUpdate.Checked = xsettings.AutoLogUpdate
        ' Switched on only when stored on; stored off, it stays off.
        If miLogScreenUpdate.Checked Then SchedLogAutoUpdate(True)
        chkTracingBasic.Checked = xsettings.DoTracing
        tbLogToFileName.Text = xsettings.TraceFileLocationBasic


        ' -1 means that no port is stored, and the designer's value is kept.
        If xsettings.StatusPortBasic <> -1 Then nudPort.Text = CStr(xsettings.StatusPortBasic)
        ' Attached only now, so the designer's port doesn't overwrite the stored one; the port
        ' shown is stored, for the service to listen on.
        AddHandler nudPort.TextChanged, AddressOf nudPort_ValueChanged
        nudPort_ValueChanged(nudPort, e)

        If m_AutoStartCheckConfig Then
            InitStartDone = True
            AddLog("Starting verifying connection (set via autostart option)")


        End If
        If m_AutoStartService Then
            btnStart_Click(0, e)
            AddLog("Starting mail service (set via autostart option)")
        End If
        If Not m_AutoStartService Then


            Dim xcnt As Int32
            Try
                xcnt = TaskCMD.SearchTask(Win32.ServicePrg)
                If xcnt > 0 Then
                    AddLog("Service *" & Win32.ServicePrg & "* seems to be running: " & xcnt.ToString & " times.")
                    ' The running service reports on its status port.
                    m_ClientThread = New ClientThread(CInt(nudPort.Text))
                    ' When the connect fails, no worker thread is started and the constructor has
                    ' already set StartServiceError.
                    If Not m_ClientThread.m_ConnectionProblem Then
                        m_ClientThread.Thread = New System.Threading.Thread(AddressOf m_ClientThread.WorkThread)
                        ' A background thread doesn't keep the program alive after the form
                        ' closes.
                        m_ClientThread.Thread.IsBackground = True
                        m_ClientThread.Thread.Start()
                    End If
                Else
                    AddLog("Service *" & Win32.ServicePrg & "* is not running.")
                End If
            Catch ex As Exception
                AddLog("Error:" & ex.Message)
            End Try

        End If
        Me.lstSchedPlans.Focus()

        NativeFuncs.SetCursor(IntPtr.Zero)

    End Sub

    Private Sub chkTracingBasic_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTracingBasic.CheckStateChanged
        ' Tracing is on while a trace path is stored, so switching it off empties the path.
        If Not chkTracingBasic.Checked Then Me.tbLogToFileName.Text = ""
        m_TraceFileLocationBasic = Me.tbLogToFileName.Text
        Me.tbLogToFileName.Enabled = chkTracingBasic.Checked
        Dim xsettings As New AppSettingsCollection
        xsettings.TraceFileLocationBasic = m_TraceFileLocationBasic
        xsettings.Save()
    End Sub
    Private Sub nudPort_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' While the box holds no number (emptied to type another), the stored port stays.
        If Not IsNumeric(nudPort.Text) Then Exit Sub
        Dim xsettings As New AppSettingsCollection
        xsettings.StatusPortBasic = CInt(nudPort.Text)
        xsettings.Save()
    End Sub

    ''' <summary>
    ''' The Error, Health and Log handlers run on the ClientThread worker and take m_Lock, so
    ''' m_Status changes one event at a time.
    ''' </summary>
    Private Sub m_ClientThread_Error(ByVal pMailbox As String, ByVal pInfo As String) Handles m_ClientThread.Error
        SyncLock m_Lock
            If Not m_Status.ContainsKey(pMailbox) Then
                m_Status.Add(pMailbox, New StatusInfo())
            End If
            m_Status(pMailbox).AddError(pInfo)
        End SyncLock
    End Sub

    Private Sub m_ClientThread_Health(ByVal pMailbox As String, ByVal pInfo As String) Handles m_ClientThread.Health
        SyncLock m_Lock
            If Not m_Status.ContainsKey(pMailbox) Then
                m_Status.Add(pMailbox, New StatusInfo())
            End If
            m_Status(pMailbox).AddHealthy()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Takes m_Lock and then, inside AddLog, m_LockWriter. Both are always taken in that order
    ''' here.
    ''' </summary>
    Private Sub m_ClientThread_Log(ByVal pInfo As String) Handles m_ClientThread.Log
        SyncLock m_Lock
            AddLog(pInfo)

        End SyncLock
    End Sub

    ''' <summary>
    ''' Logs the reported id only while m_Id is still -1, which is the case when the service was
    ''' already running at load rather than started by this form through Shell.
    ''' </summary>
    Private Sub m_ClientThread_PID(ByVal pValue As Integer) Handles m_ClientThread.PID
        SyncLock m_Lock
            If m_Id = -1 Then
                AddLog("PID changed to " & CStr(pValue))
            End If
            m_Id = pValue
        End SyncLock
    End Sub


#End Region

#Region "Button Logger maximized/minimized"

    Private Sub btnLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLog.Click
        SchedLoggerSize()

    End Sub

    ''' <summary>
    ''' Positions are written for a 240 x 320 layout and scaled by the ratio of the screen to that
    ''' layout. On a 480 x 640 screen wrat and hrat are both 2, so a width of 225 becomes 450. The
    ''' check state of miLogscreenSize chooses which layout is applied, and the method then flips
    ''' that state.
    ''' </summary>
    Private Function SchedLoggerSize() As Boolean

        Dim myRect As System.Drawing.Rectangle = System.Windows.Forms.Screen.PrimaryScreen.Bounds
        Dim wrat As Single = myRect.Width / 240
        Dim hrat As Single = myRect.Height / 320

        If miLogscreenSize.Checked Then
            Me.btnLog.Location = New System.Drawing.Point(CInt(0 * wrat), CInt(222 * wrat))
            Me.tbLog.Location = New System.Drawing.Point(CInt(3 * wrat), CInt(241 * wrat))
            Me.tbLog.Size = New System.Drawing.Size(CInt(225 * wrat), CInt(32 * wrat))
            Me.btnLog.Text = "Log Screen (min.)"
            AddLog("Logscreen minimized")
            Me.chktbLogUpdate.Checked = False
            miLogscreenSize.Checked = False

        Else
            Me.btnLog.Location = New System.Drawing.Point(CInt(0 * wrat), CInt(0 * wrat))
            Me.tbLog.Location = New System.Drawing.Point(CInt(3 * wrat), CInt(19 * wrat))
            Me.tbLog.Size = New System.Drawing.Size(CInt(225 * wrat), CInt(247 * hrat))
            Me.btnLog.Text = "Log Screen (max.)"
            AddLog("Logscreen maximized.")
            Me.chktbLogUpdate.Checked = True
            miLogscreenSize.Checked = True
            ' This replaces the size set a few steps earlier, so the maximized log ends at 224 by
            ' 196 scaled units.
            Me.tbLog.Size = New System.Drawing.Size(CInt(224 * wrat), CInt(196 * hrat))

        End If
    End Function

#End Region

#Region "Auto Update tblog"
    ''' <summary>
    ''' mTh runs update_tblog. mRunning is True while that loop runs, and SchedLogAutoUpdate sets
    ''' mUnloadFlag when it switches updating off while the loop is running.
    ''' </summary>
    Dim mTh As System.Threading.Thread
    Dim mUnloadFlag As Boolean
    Dim mRunning As Boolean


    ''' <summary>
    ''' Turns updating on when the menu item is unchecked or SetToTrue is given, and off otherwise.
    ''' Turning it on starts a new thread only when no loop is running, after aborting any old
    ''' thread and waiting 1.5 seconds on the calling thread. In both cases the resulting check
    ''' state is saved as AutoLogUpdate.
    ''' </summary>
    Private Function SchedLogAutoUpdate(Optional ByVal SetToTrue As Boolean = False) As Boolean
        Dim xsettings As New AppSettingsCollection
        If (Not miLogScreenUpdate.Checked) Or SetToTrue Then

            m_AutoLogUpdate = True
            miLogScreenUpdate.Checked = True
            chktbLogUpdate.Checked = True
            If Not mRunning Then
                Try
                    ' On the first start mTh is Nothing, and the exception this raises is caught.
                    mTh.Abort()
                Catch ex As Exception

                End Try
                AddLog("Automatically updating enabled.")
                System.Threading.Thread.Sleep(1500)

                mTh = New Threading.Thread(AddressOf update_tblog)
                Try
                    mTh.Start()
                Catch ex As Exception

                End Try
            End If

        Else
            ' Clearing the flag alone would only end the loop after its sleep, so the thread is
            ' also aborted at once below.
            m_AutoLogUpdate = False
            miLogScreenUpdate.Checked = False
            chktbLogUpdate.Checked = False
            If mRunning Then mUnloadFlag = True

            AddLog("Automatically updating disabled.")
            Try
                mTh.Abort()
            Catch ex As Exception

            End Try
            ' The aborted loop never clears mRunning itself, so switching on again starts a new one.
            mRunning = False
            Try
                mTh = Nothing
            Catch ex As Exception

            End Try

        End If
        ' Both branches have just set chktbLogUpdate, so this stores the state the method chose.
        xsettings.AutoLogUpdate = chktbLogUpdate.Checked
        xsettings.Save()

    End Function

#End Region

#Region "Button Scheduler Profiles"

    Private Sub btnSchedNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SchedulerProfileNew()
    End Sub

    ''' <summary>
    ''' The suffix is added to the returned object's name only after GatherSettingsScheduler has
    ''' already saved it, so it appears in the list but not in the stored key.
    ''' </summary>
    Private Function SchedulerProfileNew() As Boolean
        Dim xSetting As AppSettingsScheduler = GatherSettingsScheduler(Nothing)
        If xSetting.SchedulerServiceName IsNot Nothing Then
            If Not xSetting.SchedulerServiceActive Then
                xSetting.SchedulerServiceName = xSetting.SchedulerServiceName & SchedulerDisableTxt
            End If
            lstSchedPlans.Items.Add(xSetting.SchedulerServiceName)
        End If
    End Function

    ''' <summary>
    ''' Strips the suffix to get the settings key. After a successful save the old entry is replaced
    ''' by the new display text at the end of the list.
    ''' </summary>
    Private Sub btnSchedEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSchedEdit.Click
        Dim xRestext As String
        If Me.lstSchedPlans.SelectedIndex < 0 Then
            Exit Sub
        End If
        xRestext = lstSchedPlans.Text
        Dim xmbB As String
        Dim xsched As String
        xsched = lstSchedPlans.Text
        xsched = Replace(xsched, SchedulerDisableTxt, "")
        Dim xSetting As AppSettingsScheduler = GatherSettingsScheduler(xsched)
        If xSetting.SchedulerServiceName IsNot Nothing Then
            If Not xSetting.SchedulerServiceActive Then
                xmbB = xSetting.SchedulerServiceName & SchedulerDisableTxt
            Else
                xmbB = xSetting.SchedulerServiceName
            End If
            Me.lstSchedPlans.Items.Add(xmbB)
            Me.lstSchedPlans.Items.Remove(xRestext)
        End If
    End Sub

    ''' <summary>
    ''' The settings key is the list text with the scheduler suffix removed. The entry is removed by
    ''' its full display text after the save.
    ''' </summary>
    Private Sub btnSchedDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSchedDelete.Click
        If Me.lstSchedPlans.SelectedIndex < 0 Then
            Exit Sub
        End If

        Dim xsettings As New AppSettingsCollection
        xsettings.SettingsScheduler.Remove(Replace(lstSchedPlans.Text, SchedulerDisableTxt, ""))
        xsettings.Save()

        Me.lstSchedPlans.Items.Remove(Me.lstSchedPlans.Text)
    End Sub

#End Region

#Region "Button Autostart"

    ''' <summary>
    ''' Turns autostart on when the menu item is unchecked and off otherwise. Turning it on creates
    ''' a startup shortcut to the quoted service path, unless the shortcut already exists, and
    ''' unchecks both controls again if SHCreateShortcut fails. Turning it off deletes the shortcut
    ''' file if it exists.
    ''' </summary>
    Private Function SchedAutostart() As Boolean
        Dim xAutoStartupFile As String
        xAutoStartupFile = NativeFuncs.GetFileNameFromStartup(SchedLib.Win32.ServiceName & ".lnk", "", False)

        If Not miServiceAutostart.Checked Then
            'write Shortcut Service to startup
            chkAutoStartUp.Checked = True
            miServiceAutostart.Checked = True
            If Not IO.File.Exists(xAutoStartupFile) Then
                Dim xSBTarget As Text.StringBuilder = New Text.StringBuilder(xAutoStartupFile)
                Dim xPath As String
                xPath = NativeFuncs.GetApplicationDirectory
                xPath = IO.Path.Combine(xPath, SchedLib.Win32.ServicePrg)
                xPath = """" & xPath & """"
                Dim xSBargument As Text.StringBuilder = New Text.StringBuilder(xPath)
                If Not NativeFuncs.SHCreateShortcut(xSBTarget, xSBargument) Then
                    MsgBox("Tried to create *" & xAutoStartupFile & "*, but there was a problem on creating AutoStart Service." & vbLf & "Please inform Developer for fixing.", MsgBoxStyle.Critical, SchedLib.Win32.ServicePrg & " - Autostart")
                    chkAutoStartUp.Checked = False
                    miServiceAutostart.Checked = False
                End If
            End If
        Else
            'if service is included at startup then delete it
            chkAutoStartUp.Checked = False
            miServiceAutostart.Checked = False
            If IO.File.Exists(xAutoStartupFile) Then
                IO.File.Delete(xAutoStartupFile)
            End If
        End If

    End Function

    Private Sub btn_EXIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

#End Region

#Region "Button Menu"

    Private Sub miExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miExit.Click

        Me.Close()


    End Sub

    Private Sub miServiceStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miServiceStop.Click
        SchedServiceStop()
    End Sub

    Private Sub miServiceStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miServiceStart.Click
        SchedServiceStart()
    End Sub

    Private Sub miServiceStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miServiceStatus.Click
        SchedServiceStatus()
    End Sub


    Private Sub miLogscreenSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miLogscreenSize.Click
        SchedLoggerSize()
    End Sub

    Private Sub miServiceAutostart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miServiceAutostart.Click
        SchedAutostart()
    End Sub

    Private Sub miLogscreenUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miLogScreenUpdate.Click
        SchedLogAutoUpdate()
    End Sub

    Private Sub miSchedulerProfileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSchedulerProfileNew.Click
        SchedulerProfileNew()
    End Sub

    Private Sub miImapIdleMailboxNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miImapIdleMailboxNew.Click
        btnNew_Click(sender, e)
    End Sub
#End Region

    ''' <summary>
    ''' Connects to the service on the loopback address when it is constructed. The form then runs
    ''' WorkThread on a thread stored in the Thread property. Each statement ends with CRLF and has
    ''' the form "COMMAND@S@parameter". For example, "ERROR@S@Box1@S@timeout" raises Error("Box1",
    ''' "timeout").
    ''' </summary>
    Private Class ClientThread

        Public m_ConnectionProblem As Boolean = False
        Public Sub New(ByVal pPort As Integer)
            Try
                m_Client = New Net.Sockets.TcpClient
                m_Client.Connect(New Net.IPEndPoint(Net.IPAddress.Loopback, pPort))
            Catch ex As Exception
                m_ConnectionProblem = True
                SchedHandler.StartServiceError = True
            End Try
        End Sub
        Private m_Client As Net.Sockets.TcpClient

        Public Event Health(ByVal pMailbox As String, ByVal pInfo As String)
        Public Event [Error](ByVal pMailbox As String, ByVal pInfo As String)
        Public Event Log(ByVal pInfo As String)
        Public Event PID(ByVal pValue As Integer)

        Protected Sub GetHeadTail(ByVal pString As String, ByRef pHead As String, ByRef pTail As String)
            Dim xIndex As Integer

            xIndex = pString.IndexOf("@S@")
            pHead = pString.Substring(0, xIndex)
            pTail = pString.Substring(xIndex + 3)
        End Sub

        Protected Sub ProcessHealth(ByVal pStatement As String)
            Dim xCommand As String = Nothing
            Dim xParam1 As String = Nothing

            GetHeadTail(pStatement, xCommand, xParam1)
            ' ProcessStatement only tested the prefix, so the head must match exactly here.
            ' "HEALTHY@S@x" passes the prefix test but is dropped at this point.
            If xCommand IsNot Nothing AndAlso xCommand = "HEALTH" Then
                RaiseEvent Health(xParam1, "")
            End If
        End Sub

        Protected Sub ProcessError(ByVal pStatement As String)
            Dim xCommand As String = Nothing
            Dim xParam1 As String = Nothing

            GetHeadTail(pStatement, xCommand, xParam1)
            If xCommand IsNot Nothing AndAlso xCommand = "ERROR" Then
                GetHeadTail(xParam1, xCommand, xParam1)

                ' The second split takes the mailbox name from the tail. Only the first separator
                ' splits, so an info text that contains "@S@" stays whole.
                RaiseEvent [Error](xCommand, xParam1)
            End If
        End Sub

        Protected Sub ProcessLog(ByVal pStatement As String)
            Dim xCommand As String = Nothing
            Dim xParam1 As String = Nothing

            GetHeadTail(pStatement, xCommand, xParam1)
            If xCommand IsNot Nothing AndAlso xCommand = "LOG" Then
                RaiseEvent Log(xParam1)
            End If
        End Sub

        Protected Sub ProcessPID(ByVal pStatement As String)
            Dim xCommand As String = Nothing
            Dim xParam1 As String = Nothing

            GetHeadTail(pStatement, xCommand, xParam1)
            If xCommand IsNot Nothing AndAlso xCommand = "PID" Then
                ' CInt throws on a parameter that is not a number.
                RaiseEvent PID(CInt(xParam1))
            End If
        End Sub

        ''' <summary>
        ''' The four prefix tests are independent, with no Else between them. A statement that
        ''' matches none of them is ignored.
        ''' </summary>
        Protected Sub ProcessStatement(ByVal pStatement As String)
            If pStatement.StartsWith("HEALTH") Then
                ProcessHealth(pStatement)
            End If
            If pStatement.StartsWith("ERROR") Then
                ProcessError(pStatement)
            End If
            If pStatement.StartsWith("LOG") Then
                ProcessLog(pStatement)
            End If
            If pStatement.StartsWith("PID") Then
                ProcessPID(pStatement)
            End If
        End Sub

        ''' <summary>
        ''' Cuts off the first statement before its CRLF and writes the remainder back through pLine
        ''' before processing. "LOG@S@hi" CRLF "PID@S@12" CRLF "HE" handles "LOG@S@hi" and leaves
        ''' "PID@S@12" CRLF "HE". The caller must make sure that a CRLF is present.
        ''' </summary>
        Protected Sub ProcessLine(ByRef pLine As String)
            Dim xStatement, xRest As String

            xStatement = pLine.Substring(0, pLine.IndexOf(vbCrLf))
            xRest = pLine.Substring(pLine.IndexOf(vbCrLf) + 2)
            pLine = xRest
            ProcessStatement(xStatement)
        End Sub

        ''' <summary>
        ''' Reads the status stream in chunks of up to 1024 bytes until Read returns 0, which
        ''' happens when the other side closes the connection, or fails. Bytes are decoded as ASCII.
        ''' A line split across two reads stays in xBigBuffer until its CRLF arrives, so statements are
        ''' only handled whole. The events raised here run on the thread that calls this method,
        ''' which is why the form's handlers take m_Lock.
        ''' </summary>
        Public Sub WorkThread()
            Dim xBuffer(1023) As Byte
            Dim xString As String
            Dim xReadCount As Integer
            Dim xBigBuffer As String
            Dim xStream As Net.Sockets.NetworkStream

            ' The form starts this method only when the constructor connected. GetStream needs a
            ' connected client.
            xStream = m_Client.GetStream()
            Try
                ' If the first read fails, xReadCount stays 0 and the loop below never runs.
                xReadCount = xStream.Read(xBuffer, 0, xBuffer.Length)
            Catch ex As Exception

            End Try
            xBigBuffer = ""
            Do While xReadCount <> 0
                ' ASCII decoding turns any byte above 127 into "?". Each byte decodes on its own,
                ' so a chunk boundary never splits a character.
                xString = System.Text.Encoding.ASCII.GetString(xBuffer, 0, xReadCount)
                xBigBuffer = xBigBuffer & xString

                While xBigBuffer.IndexOf(vbCrLf) >= 0
                    ProcessLine(xBigBuffer)
                End While
                Try
                    xReadCount = xStream.Read(xBuffer, 0, xBuffer.Length)
                Catch ex As Exception
                    ' A broken connection ends the loop as a closed one does.
                    xReadCount = 0
                End Try

            Loop
        End Sub

        Private m_Thread As System.Threading.Thread
        Public Property Thread() As System.Threading.Thread
            Get
                Return m_Thread
            End Get
            Set(ByVal value As System.Threading.Thread)
                m_Thread = value
            End Set
        End Property

        ''' <summary>
        ''' Closing the client makes a Read that is waiting in WorkThread fail or return 0, and
        ''' either ends its loop.
        ''' </summary>
        Public Sub Close()
            m_Client.Close()
        End Sub

    End Class

End Class
