Imports System.Text
Imports System.Net.NetworkInformation
Imports Microsoft.WindowsMobile.PocketOutlook

''' <summary>
''' The device functions the program calls: its folders, shortcuts, sound, mail sync and
''' connection manager.
''' </summary>
Public Class NativeFuncs

    Private Shared m_Cursor As IntPtr = IntPtr.Zero

    ''' <summary>
    ''' The file pFile in the folder pFolder of the user's application data, the folder made when
    ''' pCreate is set.
    ''' </summary>
    Public Shared Function GetFileNameFromApplicationData(ByVal pFile As String, ByVal pFolder As String, ByVal pCreate As Boolean) As String
        Return GetFileName(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), pFile, pFolder, pCreate)
    End Function

    ''' <summary>
    ''' The same in the startup folder; where the system names none, the "autostart" folder of the
    ''' user's config folder.
    ''' </summary>
    Public Shared Function GetFileNameFromStartup(ByVal pFile As String, ByVal pFolder As String, ByVal pCreate As Boolean) As String
        Dim xStartup As String = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
        If xStartup = "" Then xStartup = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "autostart")
        Return GetFileName(xStartup, pFile, pFolder, pCreate)
    End Function

    Private Shared Function GetFileName(ByVal pBase As String, ByVal pFile As String, ByVal pFolder As String, ByVal pCreate As Boolean) As String
        Dim xFolder As String = IO.Path.Combine(pBase, pFolder)
        If pCreate And Not IO.Directory.Exists(xFolder) Then IO.Directory.CreateDirectory(xFolder)
        Return IO.Path.Combine(xFolder, pFile)
    End Function

    Public Shared Function GetApplicationDirectory() As String
        Return AppDomain.CurrentDomain.BaseDirectory
    End Function

    ''' <summary>
    ''' Writes the phone's text shortcut "length#argument" to pTarget.
    ''' </summary>
    Public Shared Function SHCreateShortcut(ByVal pTarget As StringBuilder, ByVal pArgument As StringBuilder) As Boolean
        Try
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(pTarget.ToString))
            IO.File.WriteAllText(pTarget.ToString, pArgument.Length & "#" & pArgument.ToString)
            Return True
        Catch ex As Exception
            Trace.WriteLine("SHCreateShortcut: " & ex.Message)
            Return False
        End Try
    End Function

    Public Shared Sub PlaySound(ByVal pFile As String)
        Using xPlayer As New Media.SoundPlayer(pFile)
            xPlayer.PlaySync()
        End Using
    End Sub

    ''' <summary>
    ''' Syncs the Pocket Outlook account named pAccount.
    ''' </summary>
    Public Shared Sub MailSyncMessages(ByVal pAccount As String, ByVal pFlags As Integer)
        For Each xAccount As EmailAccount In New OutlookSession().EmailAccounts
            If xAccount.Name = pAccount Then
                xAccount.Synchronize()
                Return
            End If
        Next
        Throw New ArgumentException("Unknown Pocket Outlook account: " & pAccount)
    End Sub

    Public Shared Function SetCursor(ByVal pCursor As IntPtr) As IntPtr
        SetCursor = m_Cursor
        m_Cursor = pCursor
    End Function

    ''' <summary>
    ''' Returns 0 when the connection numbered pConnection (1-based, as in
    ''' ConnectionsEnumerator.GetAvailableConnections) is up; without pUseSpecific, or when it is
    ''' down and pStrict is off, any connection will do. Else -1, with the reason in pErrorText.
    ''' </summary>
    Public Shared Function ensureconnected(ByVal pErrorText As StringBuilder, ByVal pUrl As String, ByVal pUseSpecific As Boolean, ByVal pStrict As Boolean, ByVal pConnection As Integer) As Integer
        Dim xInterfaces As List(Of NetworkInterface) = ConnectionsEnumerator.GetInterfaces()
        pErrorText.Length = 0
        If pUseSpecific Then
            If pConnection < 1 Or pConnection > xInterfaces.Count Then
                pErrorText.Append("No connection #" & pConnection & " of " & xInterfaces.Count & ".")
                If pStrict Then Return -1
            ElseIf xInterfaces(pConnection - 1).OperationalStatus = OperationalStatus.Up Then
                Return 0
            Else
                pErrorText.Append("Connection #" & pConnection & " (" & xInterfaces(pConnection - 1).Name & ") is down.")
                If pStrict Then Return -1
            End If
        End If
        For Each xInterface As NetworkInterface In xInterfaces
            If xInterface.OperationalStatus = OperationalStatus.Up Then Return 0
        Next
        pErrorText.Append(" No connection is up for " & pUrl & ".")
        Return -1
    End Function

End Class
