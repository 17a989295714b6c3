Imports System.Net.Sockets

''' <summary>
''' Sends LOGOUT. Its OK queues a new CapabilitiesCommand.
''' </summary>
Public Class LogoutCommand
    Inherits BaseCommand

    Private Const CMD_NAME As String = "LOGOUT"

    Public Sub New(ByVal pClient As SchedLibClient)
        MyBase.New(pClient)
    End Sub

    ''' <summary>
    ''' Overrides the base trace to write the outgoing line without the "ScanImapIdle: Sending: "
    ''' prefix. Nothing is masked, because LOGOUT carries no credentials.
    ''' </summary>
    Public Overrides Sub Trace(ByVal pCmd As String)
        System.Diagnostics.Trace.WriteLine(pCmd)
    End Sub


    Public Overrides Sub Send()

        ' Goes out as the tag, a space, "LOGOUT" and CRLF, for example "IMAP000000000007 LOGOUT".
        SendCore(CMD_NAME)

    End Sub

    Public Overrides Function ProcessOK(ByVal pLine As String, ByVal pMailboxFolder As String) As Boolean
        Dim CapCmd As CapabilitiesCommand = New CapabilitiesCommand(m_Client)
        m_Client.CmdQueue.Enqueue(CapCmd)

        System.Diagnostics.Trace.WriteLine("ScanImapIdle: Logout ok, proceeding closing socket.")
        ' The base call sets IsCompleted and returns True, after the CapabilitiesCommand is
        ' already in the queue.
        Return MyBase.ProcessOK(pLine, pMailboxFolder)
    End Function

    ''' <summary>
    ''' NO and BAD both end with CantContinueException.
    ''' </summary>
    Public Overrides Function ProcessBAD(ByVal pLine As String) As Boolean
        ' The server line is passed on unchanged, since this command sent no user name or password
        ' to mask.
        Throw New CantContinueException("ScanImapIdle: Error on logout, please check credentials.", pLine)
    End Function

    Public Overrides Function ProcessNO(ByVal pLine As String) As Boolean
        Throw New CantContinueException("ScanImapIdle: Logout refused, please check credentials.", pLine)
    End Function
End Class
