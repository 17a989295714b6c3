''' <summary>
''' Numbers the IMAP command tags. Shared by all clients, so no two commands get the same tag.
''' </summary>
Public Class CommandIndex

    Private Shared m_Index As Integer
    Private Shared m_Lock As New Object

    Public Shared Function GetNextIndex() As Integer
        SyncLock m_Lock
            m_Index = m_Index + 1
            Return m_Index
        End SyncLock
    End Function

End Class
