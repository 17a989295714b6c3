' Sends a tagged IDLE, treats the server's "+" continuation as the start of idling, and while
' idling turns untagged EXISTS lines into the client's execute-plan event. RefreshSocketReset ends
' the current IDLE with a DONE line and queues a fresh IdleCommand, so idling restarts under a new
' tag. Its own Shared m_Lock hides the base one, so Send, the continuation and EXISTS handling are
' serialized among IdleCommand instances only.
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

Public Class IdleCommand
    Inherits BaseCommand

    Private Const CMD_NAME As String = "IDLE"
    Private m_Idling As Boolean = False
    Public m_EXISTS As Int64
    Public m_UIDNEXT As Int64

    Private Shared m_Lock As New Object

    Public Sub New(ByVal pClient As SchedLibClient)
        MyBase.New(pClient)
    End Sub

    ''' <summary>
    ''' Any "+" line counts as the server accepting IDLE.
    ''' </summary>
    Public Overrides Function ProcessContinuation(ByVal pLine As String) As Boolean

        SyncLock m_Lock
            m_Idling = True
            Return True
        End SyncLock

    End Function

    Public Sub RefreshSocketReset()
        System.Diagnostics.Trace.WriteLine("refreshing socket idle")

        ' send DONE to end the current IDLE
        Dim idleResp As New DoneCommand(m_Client)
        ' DONE is written directly instead of going through the queue; the new IdleCommand below
        ' gets its own tag from the base constructor.
        idleResp.Send()
        m_IsCompleted = True

        ' queue IDLE command again
        Dim refresh As New IdleCommand(m_Client)
        m_Client.CmdQueue.Enqueue(refresh)
    End Sub

    Public Overrides Function ProcessUntagged(ByVal pLine As String, _
                            ByVal pMailboxName As String, _
                            ByRef pMailboxEmailEXISTS As Integer, _
                            ByRef pMailboxEmailEXISTSDiff As Boolean, _
                            ByRef pMailboxEmailUIDNEXT As Integer, _
                            ByVal pAppSettingsScheduler As AppSettingsScheduler) As Boolean

        ' This override replaces the base handler, so UIDNEXT is not consulted and the plan runs
        ' on the EXISTS count alone.
        SyncLock m_Lock
            If pLine.Contains("EXISTS") Then
                Dim m As Match = Regex.Match(pLine, "\s+(?<num>\d+)\s+EXISTS")
                Dim lActualExistsEmailCount As Int64 = m.Result("${num}")

                System.Diagnostics.Trace.WriteLine("ScanImapIdle: Mails *EXISTS* for Mailbox *" & pMailboxName & "* are now #" & lActualExistsEmailCount.ToString & " / old value was #" & pMailboxEmailEXISTS.ToString)

                ' Seeds m_EXISTS with the first count this instance recorded, if there is one; it
                ' is overwritten further down.
                If m_EXISTS_First > -1 Then
                    m_EXISTS = m_EXISTS_First
                End If

                ' Difference mode fires once on any change and then clears itself; after that only
                ' rises fire. With a stored count of 20, "* 19 EXISTS" fires and stores 19, a
                ' later "* 18 EXISTS" does not fire, and a following "* 19 EXISTS" does.
                If pMailboxEmailEXISTSDiff Then
                    If lActualExistsEmailCount <> pMailboxEmailEXISTS Then
                        m_LooksLikeNewEmailArraived = True
                        System.Diagnostics.Trace.WriteLine("ScanImapIdle: New Emails arraived - doing Execute Jobs now.")
                        m_Client.RaiseExecutePlan(pAppSettingsScheduler)
                        pMailboxEmailEXISTSDiff = False
                    End If
                Else
                    If lActualExistsEmailCount > pMailboxEmailEXISTS Then
                        m_LooksLikeNewEmailArraived = True
                        System.Diagnostics.Trace.WriteLine("ScanImapIdle: New Emails arraived - doing Execute Jobs now.")
                        m_Client.RaiseExecutePlan(pAppSettingsScheduler)
                    End If
                End If
                m_EXISTS = lActualExistsEmailCount
                pMailboxEmailEXISTS = lActualExistsEmailCount
            End If

            ' Every untagged line is reported as handled, whether or not it carried EXISTS.
            Return True
        End SyncLock
    End Function


    Public Overrides Sub Send()
        SyncLock m_Lock
            SendCore(CMD_NAME)
        End SyncLock
    End Sub
End Class
