' Sends CAPABILITY and records from the untagged reply whether the server lists IDLE. On the
' tagged OK it enqueues a SelectInboxCommand for the folder passed in, which moves the session on
' toward IDLE. If IDLE was not listed, the OK handler throws instead, and NO or BAD stop the
' session with CantContinueException.
Imports System.Net.Sockets

Public Class CapabilitiesCommand
    Inherits BaseCommand

    Private Const CMD_NAME As String = "CAPABILITY"

    Public Sub New(ByVal pClient As SchedLibClient)
        MyBase.New(pClient)
    End Sub


    Private m_CanIdle As Boolean = False

    Public Overrides Function ProcessUntagged(ByVal pLine As String, _
                            ByVal pMailboxName As String, _
                            ByRef pMailboxEmailEXISTS As Integer, _
                            ByRef pMailboxEmailEXISTSDiff As Boolean, _
                            ByRef pMailboxEmailUIDNEXT As Integer, _
                            ByVal pAppSettingsScheduler As AppSettingsScheduler) As Boolean

        ' This override replaces the base handler entirely, so no EXISTS or UIDNEXT counting
        ' happens while this command is current, and every line is reported as handled.
        If pLine.Contains(CMD_NAME) Then
            ' A plain substring test on the whole line.
            If pLine.Contains("IDLE") Then
                m_CanIdle = True
            Else
                System.Diagnostics.Trace.WriteLine("Very interesting. No *IDLE* CAPABILITY in server response. Please check server answer line:" & ControlChars.Lf & pLine)
                MsgBox("Very interesting. No *IDLE* CAPABILITY in server response. Please check server answer line:" & ControlChars.Lf & pLine)
                MsgBox("Please inform the developer of this problem (if you think, that your server support IMAP IDLE).")
            End If
        End If

        Return True
    End Function

    Public Overrides Sub Send()

        SendCore(CMD_NAME)

    End Sub


    Public Overrides Function ProcessOK(ByVal pLine As String, ByVal pMailboxFolder As String) As Boolean

        ' Relies on the untagged CAPABILITY line having arrived before the tagged OK.
        If m_CanIdle Then
            Dim SelectCmd As New SelectInboxCommand(m_Client, pMailboxFolder)
            m_Client.CmdQueue.Enqueue(SelectCmd)
        Else
            ' Throwing here skips MyBase.ProcessOK, so the command is not marked completed.
            Throw New Exception("The server doesn't support IMAP IDLE in CAPABILITY command ? Please check this line: " & ControlChars.Lf & pLine)
        End If

        Return MyBase.ProcessOK(pLine, pMailboxFolder)

    End Function

    Public Overrides Function ProcessNO(ByVal pLine As String) As Boolean
        Throw New CantContinueException("Capabilities refused, can't continue", pLine)
    End Function

    Public Overrides Function ProcessBAD(ByVal pLine As String) As Boolean
        Throw New CantContinueException("Capabilities error, can't continue", pLine)
    End Function

End Class
