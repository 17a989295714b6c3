''' <summary>
''' Sends the bare DONE line that ends IDLE, bypassing SendCore so no tag is added.
''' </summary>
Public Class DoneCommand
    Inherits BaseCommand

    Public Sub New(ByVal pClient As SchedLibClient)
        MyBase.New(pClient)
    End Sub

    Public Overrides Sub Send()
        Trace("DONE" & ControlChars.CrLf)
        m_Client.Send("DONE" & ControlChars.CrLf)
    End Sub
End Class
