' Logs in with a quoted user name and password and, on the tagged OK, enqueues a
' CapabilitiesCommand to start the next step. Before any text is logged or put into an exception,
' Trace and the error paths replace the password with MASKED and the user name with the mailbox
' name.
Imports System.Net.Sockets

Public Class LoginCommand
    Inherits BaseCommand

    Private Const CMD_NAME As String = "LOGIN"

    Private m_MailboxName As String
    Private m_UserName As String
    Private m_Password As String

    Public Sub New(ByVal pClient As SchedLibClient, _
                    ByVal pMailboxName As String, ByVal pUserName As String, _
                    ByVal pPassword As String)

        MyBase.New(pClient)

        m_UserName = pUserName
        m_Password = pPassword
        m_MailboxName = pMailboxName
    End Sub

    ''' <summary>
    ''' Wraps a value in double quotes after dropping CR and LF, which would end the command line
    ''' early. Backslashes are escaped before quotes so the backslashes added for quotes are not
    ''' doubled: a"b\c becomes "a\"b\\c".
    ''' </summary>
    Private Shared Function QuoteString(ByVal pValue As String) As String
        If pValue Is Nothing Then pValue = ""
        Return """" & pValue.Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, "").Replace("\", "\\").Replace("""", "\""") & """"
    End Function

    Public Overrides Sub Trace(ByVal pCmd As String)
        ' The quoted password is masked first because escaping can make it differ from the raw
        ' password as it appears in the line.
        System.Diagnostics.Trace.WriteLine(pCmd.Replace(QuoteString(m_Password), """MASKED""").Replace(m_UserName, m_MailboxName).Replace(m_Password, "MASKED"))
    End Sub

    Public Overrides Sub Send()


        SendCore(CMD_NAME & " " & QuoteString(m_UserName) & " " & QuoteString(m_Password))

    End Sub

    Public Overrides Function ProcessOK(ByVal pLine As String, ByVal pMailboxFolder As String) As Boolean
        'caps
        Dim CapCmd As CapabilitiesCommand = New CapabilitiesCommand(m_Client)
        m_Client.CmdQueue.Enqueue(CapCmd)

        System.Diagnostics.Trace.WriteLine("ScanImapIdle: Login SUCCESSFULL, proceeding to capabilities.")

        Return MyBase.ProcessOK(pLine, pMailboxFolder)
    End Function


    Public Overrides Function ProcessBAD(ByVal pLine As String) As Boolean
        ' The server's line is masked the same way as in Trace before it goes into the exception.
        Throw New CantContinueException("ScanImapIdle: Error on login, please check credentials.", pLine.Replace(m_UserName, m_MailboxName).Replace(m_Password, "MASKED"))
    End Function

    Public Overrides Function ProcessNO(ByVal pLine As String) As Boolean
        Throw New CantContinueException("ScanImapIdle: Login refused, please check credentials.", pLine.Replace(m_UserName, m_MailboxName).Replace(m_Password, "MASKED"))
    End Function

End Class
