''' <summary>
''' The server refused a step the session can't go on without. The message carries the server
''' line too.
''' </summary>
Public Class CantContinueException
    Inherits Exception

    Public Sub New(ByVal pMessage As String, ByVal pServerLine As String)
        MyBase.New(pMessage & " Server line: " & pServerLine)
    End Sub

End Class
