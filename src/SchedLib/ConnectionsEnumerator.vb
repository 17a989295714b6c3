Imports System.Net.NetworkInformation

''' <summary>
''' The machine's network connections: its interfaces but loopback.
''' </summary>
Public Class ConnectionsEnumerator

    Friend Shared Function GetInterfaces() As List(Of NetworkInterface)
        Dim xList As New List(Of NetworkInterface)
        For Each xInterface As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If xInterface.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then xList.Add(xInterface)
        Next
        Return xList
    End Function

    Public Shared Function GetAvailableConnections() As List(Of String)
        Dim xList As New List(Of String)
        For Each xInterface As NetworkInterface In GetInterfaces()
            xList.Add(xInterface.Name)
        Next
        Return xList
    End Function

    ''' <summary>
    ''' Whether the machine has a network at all.
    ''' </summary>
    Public Shared Function EnsureConnMgrReady() As Boolean
        Return NetworkInterface.GetIsNetworkAvailable()
    End Function

End Class
