''' <summary>
''' The phone radio, through the phone's stand-in: 0 off, 1 on, 2 toggle.
''' </summary>
Public Class PhoneRadio

    Public Shared Sub Switch_RADIO(ByVal pMode As Integer)
        Microsoft.WindowsMobile.Phone.SwitchRadio(pMode)
    End Sub

End Class
