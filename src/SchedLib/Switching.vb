''' <summary>
''' Bluetooth, through the phone's stand-in: 0 off, 1 on, 2 toggle.
''' </summary>
Public Class Switching

    Public Shared Sub Switch_BT(ByVal pMode As Integer)
        Microsoft.WindowsMobile.Phone.SwitchBluetooth(pMode)
    End Sub

End Class
