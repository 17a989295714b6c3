' Base for tagged IMAP commands: each instance takes a fresh tag from CommandIndex, SendCore
' writes "tag command" lines to the client, and Process routes each server reply line to an
' overridable handler. Untagged "*" lines go to ProcessUntagged, "+" continuations go to
' ProcessContinuation, and lines carrying this command's tag go to ProcessOK, ProcessBAD,
' ProcessNO or ProcessResponse. The base ProcessUntagged compares EXISTS and UIDNEXT values with
' counts the caller passes ByRef. When mail looks new it raises the client's execute-plan event,
' and it writes the new counts back to the caller. Derived commands move the session forward by
' enqueueing the next command from their ProcessOK.
Imports System.Text.RegularExpressions

Public MustInherit Class BaseCommand
    Implements ICommand

    Protected m_Prefix As String
    Protected m_Client As SchedLibClient
    ''' <summary>
    ''' Holds the last EXISTS count this instance parsed; -1 means none has been seen yet.
    ''' </summary>
    Public m_EXISTS_First As Int64 = -1
    Public m_UIDNEXT_First As Int64 = -1
    ''' <summary>
    ''' An EXISTS change sets this, and once set it also makes the UIDNEXT check fire; nothing in
    ''' this class clears it.
    ''' </summary>
    Public m_LooksLikeNewEmailArraived As Boolean

    ''' <summary>
    ''' Becomes True after the first UIDNEXT line; from then on the base untagged handler ignores
    ''' every line for this instance.
    ''' </summary>
    Private m_OnlyOnFirstStart As Boolean

    Public Sub New(ByVal pClient As SchedLibClient)
        m_Client = pClient
        ' The custom format copies IMAP literally and zero-pads the index to twelve digits, so
        ' index 7 gives the tag IMAP000000000007.
        m_Prefix = CommandIndex.GetNextIndex.ToString("IMAP000000000000")
    End Sub

    Protected m_IsCompleted As Boolean
    Public Overridable ReadOnly Property IsCompleted() As Boolean Implements ICommand.IsCompleted
        Get
            Return m_IsCompleted
        End Get
    End Property

    Public Function Process(ByVal pLine As String, _
                            ByVal pMailboxName As String, _
                            ByVal pMailboxFolder As String, _
                            ByRef pMailboxEmailEXISTS As Integer, _
                            ByRef pMailboxEmailEXISTSDiff As Boolean, _
                            ByRef pMailboxEmailUIDNEXT As Integer, _
                            ByVal pAppSettingsScheduler As AppSettingsScheduler) As Boolean Implements ICommand.Process

        ' Any command handles untagged and continuation lines whatever their tag; only tagged
        ' lines are matched to this instance.
        If pLine.StartsWith("*") Then
            Return ProcessUntagged(pLine, pMailboxName, pMailboxEmailEXISTS, pMailboxEmailEXISTSDiff, pMailboxEmailUIDNEXT, pAppSettingsScheduler)
        End If

        If pLine.StartsWith("+") Then
            Return ProcessContinuation(pLine)
        End If

        If pLine.StartsWith(m_Prefix) Then
            ' Drops the tag and the single space after it, so "IMAP000000000003 OK done" becomes
            ' "OK done".
            pLine = pLine.Substring(m_Prefix.Length + 1, pLine.Length - (m_Prefix.Length + 1))

            If pLine.StartsWith("OK") Then
                System.Diagnostics.Trace.WriteLine("ScanImapIdle: Processing OK")
                Return ProcessOK(pLine, pMailboxFolder)
            ElseIf pLine.StartsWith("BAD") Then
                System.Diagnostics.Trace.WriteLine("ScanImapIdle: Processing BAD")
                Return ProcessBAD(pLine)
            ElseIf pLine.StartsWith("NO") Then
                System.Diagnostics.Trace.WriteLine("ScanImapIdle: Processing NO")
                Return ProcessNO(pLine)
            Else
                ' Any tagged text other than OK, BAD or NO reaches ProcessResponse.
                System.Diagnostics.Trace.WriteLine("ScanImapIdle: Processing RESPONSE")
                Return ProcessResponse(pLine)
            End If
        Else
            ' A line tagged for another command is not handled here and yields False.
            Return False
        End If

    End Function

    ''' <summary>
    ''' By default OK, BAD and NO all end the command; derived classes add follow-up commands or
    ''' throw instead.
    ''' </summary>
    Public Overridable Function ProcessOK(ByVal pLine As String, ByVal pMailboxFolder As String) As Boolean
        m_IsCompleted = True
        Return True
    End Function

    Public Overridable Function ProcessBAD(ByVal pLine As String) As Boolean
        m_IsCompleted = True
        Return True

    End Function

    Public Overridable Function ProcessNO(ByVal pLine As String) As Boolean
        m_IsCompleted = True
        Return True
    End Function

    Public Overridable Function ProcessResponse(ByVal pLine As String) As Boolean
        Return False
    End Function

    Public Overridable Function ProcessUntagged(ByVal pLine As String, _
                            ByVal pMailboxName As String, _
                            ByRef pMailboxEmailEXISTS As Integer, _
                            ByRef pMailboxEmailEXISTSDiff As Boolean, _
                            ByRef pMailboxEmailUIDNEXT As Integer, _
                            ByVal pAppSettingsScheduler As AppSettingsScheduler) As Boolean

        ' After one UIDNEXT line has been handled, this instance returns False for all later
        ' untagged lines.
        If m_OnlyOnFirstStart Then Return False
        ' m_Lock is Shared, so one thread at a time runs this block, across every instance that
        ' uses this lock.
        SyncLock m_Lock

            If pLine.Contains("EXISTS") Then
                ' Takes the number before EXISTS, so "* 17 EXISTS" gives 17.
                Dim m As Match = Regex.Match(pLine, "\s+(?<num>\d+)\s+EXISTS")
                Dim lActualExistsEmailCount As Int64 = m.Result("${num}")

                System.Diagnostics.Trace.WriteLine("ScanImapIdle: Mails *EXISTS*(first) for Mailbox *" & pMailboxName & "* are now #" & lActualExistsEmailCount.ToString & " / old value was #" & pMailboxEmailEXISTS.ToString)

                ' With the difference flag set, any change counts as new mail, even a drop;
                ' otherwise only a rise does. With a stored count of 10, the line "* 9 EXISTS" is
                ' flagged only in the first mode.
                If pMailboxEmailEXISTSDiff Then
                    If lActualExistsEmailCount <> pMailboxEmailEXISTS Then
                        m_LooksLikeNewEmailArraived = True
                        System.Diagnostics.Trace.WriteLine("ScanImapIdle: New (EXISTS <>) Emails arraived - looking now for extra check UIDNEXT.")
                    End If
                Else
                    If lActualExistsEmailCount > pMailboxEmailEXISTS Then
                        m_LooksLikeNewEmailArraived = True
                        System.Diagnostics.Trace.WriteLine("ScanImapIdle: New (EXISTS >) Emails arraived - looking now for extra check UIDNEXT.")
                    End If
                End If

                ' Writes the count back so the caller's stored value follows the server.
                pMailboxEmailEXISTS = lActualExistsEmailCount
                m_EXISTS_First = lActualExistsEmailCount
            End If

            If pLine.Contains("UIDNEXT") Then
                ' "* OK [UIDNEXT 4392] Predicted next UID" and "* STATUS INBOX (UIDNEXT 4392)" give
                ' 4392.
                Dim lActualUidNextEmailCount As Int64 = Regex.Match(pLine, "UIDNEXT\s+(?<num>\d+)").Result("${num}")

                System.Diagnostics.Trace.WriteLine("ScanImapIdle: Mails *UIDNEXT*(first) for Mailbox *" & pMailboxName & "* are now #" & lActualUidNextEmailCount.ToString & " / old value was #" & pMailboxEmailUIDNEXT.ToString)

                ' Mail counts as new when UIDNEXT changed (in difference mode) or grew
                ' (otherwise), or when the EXISTS step already flagged it. With a stored UIDNEXT
                ' of 50, a line with UIDNEXT 51 raises the plan; a line with 50 raises it only if
                ' the flag is set.
                If pMailboxEmailEXISTSDiff Then
                    If lActualUidNextEmailCount <> pMailboxEmailUIDNEXT Or m_LooksLikeNewEmailArraived = True Then
                        System.Diagnostics.Trace.WriteLine("ScanImapIdle: New (UIDNEXT <>) Emails arraived - looking now for Execute Job.")

                        System.Diagnostics.Trace.WriteLine("ScanImapIdle: New Emails arraived - doing Execute Jobs now.")
                        m_Client.RaiseExecutePlan(pAppSettingsScheduler)
                        ' Once the plan fires in difference mode the flag is cleared, so later
                        ' lines use the rising-only comparisons.
                        pMailboxEmailEXISTSDiff = False
                    End If
                Else
                    If lActualUidNextEmailCount > pMailboxEmailUIDNEXT Or m_LooksLikeNewEmailArraived = True Then
                        System.Diagnostics.Trace.WriteLine("ScanImapIdle: New (UIDNEXT >) Emails arraived - looking now for Execute Job.")

                        System.Diagnostics.Trace.WriteLine("ScanImapIdle: New Emails arraived - doing Execute Jobs now.")
                        m_Client.RaiseExecutePlan(pAppSettingsScheduler)
                    End If
                End If

                ' Do    NOT    put pMailboxEmailUIDNEXT in Brackets !!!
                pMailboxEmailUIDNEXT = lActualUidNextEmailCount
                m_UIDNEXT_First = lActualUidNextEmailCount
                m_OnlyOnFirstStart = True
            End If

            ' The base untagged handler returns False whether or not it acted on the line.
            Return False
        End SyncLock
    End Function


    Public Overridable Function ProcessContinuation(ByVal pLine As String) As Boolean
        Return False
    End Function


    Public Overridable Sub Trace(ByVal pCmd As String) Implements ICommand.Trace
        System.Diagnostics.Trace.WriteLine("ScanImapIdle: Sending: " & pCmd)
    End Sub

    Public Overridable Sub Debugger(ByVal pCmd As String) Implements ICommand.Debugger
        ' Shows a modal message box, so the calling thread waits until the box is dismissed.
        MsgBox("ScanImapIdle: Sending: " & pCmd, MsgBoxStyle.Information, "Debugger")
    End Sub

    ''' <summary>
    ''' One lock object shared across all instances rather than one per command.
    ''' </summary>
    Private Shared m_Lock As New Object
    Public MustOverride Sub Send() Implements ICommand.Send
    Public Sub SendCore(ByVal pCmd As String)
        ' The line is the tag, a space, the command and CRLF, e.g. "IMAP000000000004 CAPABILITY"
        ' plus CRLF; Trace logs exactly the text that is sent.
        Dim s As String = m_Prefix & " " & pCmd & ControlChars.CrLf
        Trace(s)
        m_Client.Send(s)
    End Sub

End Class
