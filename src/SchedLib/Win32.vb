Imports System.Threading

''' <summary>
''' The program's names and the waits the workers block on. A wait ends when its seconds run out,
''' or earlier when the event it waits for has come.
''' </summary>
Public Class Win32

    Public Const SetupName As String = "SchedHandler"
    Public Const ServiceName As String = "SchedService"
    Public Const ServicePrg As String = "SchedService.exe"

    ''' <summary>
    ''' The callers count whole seconds from now, so the wait ends as the second they name begins.
    ''' </summary>
    Public Shared Sub NotifyWaiting(ByVal pKey As String, ByVal pSeconds As Long)
        If pSeconds > 0 Then Thread.Sleep(TimeSpan.FromSeconds(pSeconds) + TimeSpan.FromMilliseconds(1000 - DateTime.Now.Millisecond))
    End Sub

    ''' <summary>
    ''' Waits until the network worker has found the connection up.
    ''' </summary>
    Public Shared Sub NotifyEventNetConnect(ByVal pKey As String, ByVal pSeconds As Long)
        Dim xEnd As DateTime = DateTime.Now.AddSeconds(pSeconds)
        While Not SchedLibClient.NETWORKCONNECTIONUP And DateTime.Now < xEnd
            Thread.Sleep(1000)
        End While
    End Sub

    ''' <summary>
    ''' Waits until the machine has no network any more.
    ''' </summary>
    Public Shared Sub NotifyEventNetDisconnect(ByVal pKey As String, ByVal pSeconds As Long)
        Dim xEnd As DateTime = DateTime.Now.AddSeconds(pSeconds)
        While ConnectionsEnumerator.EnsureConnMgrReady() And DateTime.Now < xEnd
            Thread.Sleep(1000)
        End While
    End Sub

    Public Shared Sub NotifyPowerHeartbeatWaiting(ByVal pKey As String, ByVal pSeconds As Long, ByVal pWakeUp As Boolean)
        NotifyWaiting(pKey, pSeconds)
    End Sub

    Public Shared Function CloseHandle(ByVal pHandle As IntPtr) As Boolean
        Return True
    End Function

End Class
