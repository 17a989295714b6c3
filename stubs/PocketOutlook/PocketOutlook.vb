' Stand-in for the phone: the mail client's accounts (Pocket Outlook), their sync, and the
' phone radio and Bluetooth state. It is not a rebuild of the device: each request is traced,
' so a trace file shows what the program asked of the phone.
' The accounts come from a plain text file, one "Name|Transport" line an account, at
' <application data>/PocketOutlook/EmailAccounts.txt; without that file there are none.

Namespace Microsoft.WindowsMobile.PocketOutlook

    Public Class OutlookSession

        Public ReadOnly Property EmailAccounts() As List(Of EmailAccount)
            Get
                Dim xAccounts As New List(Of EmailAccount)
                Dim xFile As String = IO.Path.Combine(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "PocketOutlook"), "EmailAccounts.txt")
                If IO.File.Exists(xFile) Then
                    For Each xLine As String In IO.File.ReadAllLines(xFile)
                        Dim xParts() As String = xLine.Split("|"c)
                        If xParts.Length = 2 Then xAccounts.Add(New EmailAccount(xParts(0).Trim, xParts(1).Trim))
                    Next
                End If
                Return xAccounts
            End Get
        End Property
    End Class

    Public Class EmailAccount
        Private m_Name As String
        Private m_Transport As String

        Public Sub New(ByVal pName As String, ByVal pTransport As String)
            m_Name = pName
            m_Transport = pTransport
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property Transport() As String
            Get
                Return m_Transport
            End Get
        End Property

        Public Sub Synchronize()
            Trace.WriteLine("Phone stand-in: sync of account *" & m_Name & "* (" & m_Transport & ") requested.")
        End Sub
    End Class

End Namespace

Namespace Microsoft.WindowsMobile

    ''' <summary>
    ''' The phone's radio and Bluetooth: 0 off, 1 on, 2 toggle.
    ''' </summary>
    Public Class Phone
        Public Shared RadioOn As Boolean
        Public Shared BluetoothOn As Boolean

        Private Shared Function Switch(ByVal pName As String, ByVal pState As Boolean, ByVal pMode As Integer) As Boolean
            If pMode = 2 Then pState = Not pState Else pState = (pMode = 1)
            Trace.WriteLine("Phone stand-in: " & pName & " switched (mode " & pMode & ") to " & If(pState, "on", "off") & ".")
            Return pState
        End Function

        Public Shared Sub SwitchRadio(ByVal pMode As Integer)
            RadioOn = Switch("phone radio", RadioOn, pMode)
        End Sub

        Public Shared Sub SwitchBluetooth(ByVal pMode As Integer)
            BluetoothOn = Switch("Bluetooth", BluetoothOn, pMode)
        End Sub
    End Class

End Namespace
