' Selects one or more mailbox folders and, on the tagged OK, enqueues an IdleCommand so the
' session starts idling; NO or BAD stop the session with CantContinueException.
Imports System.Net.Sockets
Imports System.Text

Public Class SelectInboxCommand
    Inherits BaseCommand

    Private Const CMD_NAME As String = "SELECT"
    Public Sub New(ByVal pClient As SchedLibClient, ByVal pMailboxFolder As String)
        MyBase.New(pClient)

        m_MailboxFolder = pMailboxFolder
    End Sub
    Private m_MailboxFolder As String

    Public Overrides Sub Send()

        ' True for any non-empty folder string, with Nothing treated as empty. "INBOX;Work"
        ' becomes "INBOX;Work;" and splits into INBOX, Work and an empty entry, which the length
        ' test skips, so two SELECT lines are sent under the same tag.
        If Len(m_MailboxFolder & "1") > 1 Then
            If Right(m_MailboxFolder, 1) <> ";" Then
                m_MailboxFolder = m_MailboxFolder & ";"
            End If

            Dim FldrList() As String = Split(m_MailboxFolder, ";")

            For Each fld As String In FldrList
                If Len("0" & fld) <= 1 Then
                Else
                    SendCore(CMD_NAME & " """ & fld & """")
                End If
            Next
        Else
            ' When no folder is given, INBOX is selected.
            SendCore(CMD_NAME & " ""INBOX""")
        End If


    End Sub


    Public Overrides Function ProcessOK(ByVal pLine As String, ByVal pMailboxFolder As String) As Boolean

        Dim IdleCmd As IdleCommand = New IdleCommand(m_Client)
        m_Client.CmdQueue.Enqueue(IdleCmd)

        Return MyBase.ProcessOK(pLine, pMailboxFolder)
    End Function

    Public Overrides Function ProcessBAD(ByVal pLine As String) As Boolean
        Throw New CantContinueException("Error selecting inbox.", pLine)
    End Function

    Public Overrides Function ProcessNO(ByVal pLine As String) As Boolean
        Throw New CantContinueException("Selecting inbox refused.", pLine)
    End Function
End Class
