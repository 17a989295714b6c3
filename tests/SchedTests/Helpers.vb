Imports System.Threading

''' <summary>
''' Dismisses the message boxes with a title, as a user would: it finds the visible window under
''' Xvfb and presses Return on it (xdotool).
''' </summary>
Public Class BoxDismisser
    Implements IDisposable

    Private m_Title As String
    Private m_Key As String
    Private m_Stop As Boolean
    Private m_Thread As Thread
    Public Dismissed As Integer

    Public Sub New(ByVal pTitle As String, Optional ByVal pKey As String = "Return")
        m_Title = pTitle
        m_Key = pKey
        m_Thread = New Thread(AddressOf Run) With {.IsBackground = True}
        m_Thread.Start()
    End Sub

    Private Shared Function Xdotool(ByVal pArgs As String) As String
        Dim xInfo As New ProcessStartInfo("xdotool", pArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using xProcess As Process = Process.Start(xInfo)
            Dim xOut As String = xProcess.StandardOutput.ReadToEnd()
            xProcess.WaitForExit()
            Return xOut
        End Using
    End Function

    Private Function Search() As String()
        Return Xdotool("search --onlyvisible --name """ & m_Title & """").Split({ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Private Sub Run()
        While Not m_Stop
            For Each xWindow As String In Search()
                Thread.Sleep(300)
                Xdotool("windowfocus " & xWindow & " key " & m_Key)
                Thread.Sleep(700)
                If Not Search.Contains(xWindow) Then Interlocked.Increment(Dismissed)
            Next
            Thread.Sleep(200)
        End While
    End Sub

    ''' <summary>
    ''' Waits until pCount boxes have been dismissed.
    ''' </summary>
    Public Function WaitDismissed(ByVal pCount As Integer) As Integer
        Dim xEnd As DateTime = Now.AddSeconds(5)
        While Dismissed < pCount And Now < xEnd
            Thread.Sleep(100)
        End While
        Return Dismissed
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Stop = True
        m_Thread.Join()
    End Sub
End Class

''' <summary>
''' Collects what the code traces while a test runs.
''' </summary>
Public Class TraceCapture
    Implements IDisposable

    Private m_Writer As New IO.StringWriter
    Private m_Synchronized As IO.TextWriter = IO.TextWriter.Synchronized(m_Writer)
    Private m_Listener As TextWriterTraceListener

    Public Sub New()
        m_Listener = New TextWriterTraceListener(m_Synchronized)
        Trace.Listeners.Add(m_Listener)
        Trace.AutoFlush = True
    End Sub

    Public Overrides Function ToString() As String
        SyncLock m_Synchronized
            Return m_Writer.ToString
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Trace.Listeners.Remove(m_Listener)
    End Sub
End Class

Public Module Fixtures

    Public Const DovecotMail As String = "/tmp/sched-dovecot/mail/sched"

    ''' <summary>
    ''' A condition that throws counts as not met yet: a copy of the window's log queue can fail
    ''' while the status thread adds to it.
    ''' </summary>
    Public Function WaitFor(ByVal pCondition As Func(Of Boolean), ByVal pSeconds As Integer) As Boolean
        Dim xEnd As DateTime = Now.AddSeconds(pSeconds)
        Do
            Try
                If pCondition() Then Return True
            Catch ex As ArgumentException
            End Try
            If Now > xEnd Then Return False
            Thread.Sleep(200)
        Loop
    End Function

    ''' <summary>
    ''' Delivers a mail into a folder of the dovecot user (Maildir), as a mail server would.
    ''' </summary>
    Public Sub DeliverMail(ByVal pFolder As String)
        Dim xDir As String = If(pFolder = "INBOX", DovecotMail, IO.Path.Combine(DovecotMail, "." & pFolder))
        Dim xFile As String = IO.Path.Combine(xDir, "tmp", Guid.NewGuid.ToString("N"))
        IO.File.WriteAllText(xFile, "From: test@localhost" & vbCrLf & "Subject: new" & vbCrLf & vbCrLf & "hello" & vbCrLf)
        IO.File.Move(xFile, IO.Path.Combine(xDir, "new", IO.Path.GetFileName(xFile)))
    End Sub

    ''' <summary>
    ''' A profile with no scan and no action set; tests switch on what they need.
    ''' </summary>
    Public Function NewProfile(ByVal pName As String) As AppSettingsScheduler
        Return New AppSettingsScheduler With {.SchedulerServiceName = pName, .SchedulerServiceActive = True,
            .ScanNetworkConnection = -1}
    End Function

    ''' <summary>
    ''' A time plan entry for every day from midnight until pSeconds from now.
    ''' </summary>
    Public Function PlanUntil(ByVal pSeconds As Integer) As String
        Return "00:00:00|" & Now.AddSeconds(pSeconds).ToString("HH:mm:ss") & "|X|X|X|X|X|X|X|;"
    End Function

End Module

''' <summary>
''' Runs a form on a thread of its own, as the program's message loop runs it, so that a test can
''' click its menu and answer the dialogs it opens.
''' </summary>
Public Module UI

    Public Function StartForm(Of T As Form)(ByVal pMake As Func(Of T)) As T
        Dim xForm As T = Nothing
        Dim xShown As New ManualResetEvent(False)
        Dim xThread As New Thread(Sub()
                                      xForm = pMake()
                                      AddHandler xForm.Shown, Sub() xShown.Set()
                                      Application.Run(xForm)
                                  End Sub)
        xThread.IsBackground = True
        xThread.Start()
        Assert.True(xShown.WaitOne(30000))
        Return xForm
    End Function

    Public Sub OnUI(ByVal pControl As Control, ByVal pAction As Action)
        pControl.Invoke(pAction)
    End Sub

    ''' <summary>
    ''' Clicks a menu item whose handler opens a modal dialog, answers the dialog while it is open,
    ''' and waits until the handler has finished.
    ''' </summary>
    Public Sub ClickAndAnswer(Of T As Form)(ByVal pOwner As Form, ByVal pItem As MenuItem, ByVal pAnswer As Action(Of T))
        Dim xDone As IAsyncResult = pOwner.BeginInvoke(New Action(AddressOf pItem.PerformClick))
        Dim xDialog As T = Nothing
        Dim xEnd As DateTime = Now.AddSeconds(30)
        While xDialog Is Nothing And Now < xEnd
            Thread.Sleep(200)
            pOwner.Invoke(New Action(Sub() xDialog = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible)))
        End While
        Assert.NotNull(xDialog)
        xDialog.Invoke(New Action(Sub()
                                      Try
                                          pAnswer(xDialog)
                                      Finally
                                          If xDialog.Visible Then xDialog.Close()
                                      End Try
                                  End Sub))
        Assert.True(xDone.AsyncWaitHandle.WaitOne(30000))
        pOwner.EndInvoke(xDone)
        ' The program leaves its dialogs to the finalizer, which can't free a window off its thread.
        pOwner.Invoke(New Action(AddressOf xDialog.Dispose))
    End Sub

    Public Function Items(ByVal pCombo As ComboBox) As String()
        Return pCombo.Items.Cast(Of Object).Select(Function(i) i.ToString).ToArray
    End Function

    Public Sub CloseForm(ByVal pForm As Form)
        If Not pForm.IsDisposed Then OnUI(pForm, Sub() pForm.Close())
    End Sub

End Module
