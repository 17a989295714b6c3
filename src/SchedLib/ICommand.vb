''' <summary>
''' One IMAP command as SchedLibClient runs it: sent once, then fed each server line until it is
''' completed.
''' </summary>
Public Interface ICommand

    ReadOnly Property IsCompleted() As Boolean

    Function Process(ByVal pLine As String, _
                     ByVal pMailboxName As String, _
                     ByVal pMailboxFolder As String, _
                     ByRef pMailboxEmailEXISTS As Integer, _
                     ByRef pMailboxEmailEXISTSDiff As Boolean, _
                     ByRef pMailboxEmailUIDNEXT As Integer, _
                     ByVal pAppSettingsScheduler As AppSettingsScheduler) As Boolean

    Sub Trace(ByVal pCmd As String)
    Sub Debugger(ByVal pCmd As String)
    Sub Send()

End Interface
