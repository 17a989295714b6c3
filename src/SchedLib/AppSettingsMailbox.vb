Imports System.Xml
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' One IMAP idle mailbox. Save and Load map every field to an XML attribute of the same name
''' without the m_ prefix, as AppSettingsScheduler does. The password is stored encrypted for the
''' current user; an empty one stays empty.
''' </summary>
Public Class AppSettingsMailbox

    ''' <summary>
    ''' AppSettingsCollection uses this name as the mailbox dictionary key. Two mailboxes with the
    ''' same name make loading throw on Add. A missing attribute loads as an empty string, so only
    ''' one unnamed mailbox can load.
    ''' </summary>
    Private m_MailboxName As String
    Private m_MailboxFolder As String
    Private m_MailboxActiveIdle As Boolean

    Private m_Server As String
    Private m_Port As Integer
    Private m_PortSSL As Boolean
    Private m_Username As String
    Private m_Password As String

    Private m_RefreshSocketReset As Integer
    Private m_RefreshSocketRead As Integer

#Region "Property"
    Public Property MailboxName() As String
        Get
            Return Me.m_MailboxName
        End Get
        Set(ByVal value As String)
            Me.m_MailboxName = value
        End Set
    End Property
    Public Property MailboxFolder() As String
        Get
            Return Me.m_MailboxFolder
        End Get
        Set(ByVal value As String)
            Me.m_MailboxFolder = value
        End Set
    End Property
    Public Property MailboxActiveIdle() As Boolean
        Get
            Return Me.m_MailboxActiveIdle
        End Get
        Set(ByVal value As Boolean)
            Me.m_MailboxActiveIdle = value
        End Set
    End Property
    Public Property Server() As String
        Get
            Return Me.m_Server
        End Get
        Set(ByVal value As String)
            Me.m_Server = value
        End Set
    End Property
    Public Property Port() As Integer
        Get
            Return Me.m_Port
        End Get
        Set(ByVal value As Integer)
            Me.m_Port = value
        End Set
    End Property
    Public Property PortSSL() As Boolean
        Get
            Return Me.m_PortSSL
        End Get
        Set(ByVal value As Boolean)
            Me.m_PortSSL = value
        End Set
    End Property
    Public Property Username() As String
        Get
            Return Me.m_Username
        End Get
        Set(ByVal value As String)
            Me.m_Username = value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return Me.m_Password
        End Get
        Set(ByVal value As String)
            Me.m_Password = value
        End Set
    End Property
    Public Property RefreshSocketReset() As Integer
        Get
            Return Me.m_RefreshSocketReset
        End Get
        Set(ByVal value As Integer)
            Me.m_RefreshSocketReset = value
        End Set
    End Property
    Public Property RefreshSocketRead() As Integer
        Get
            Return Me.m_RefreshSocketRead
        End Get
        Set(ByVal value As Integer)
            Me.m_RefreshSocketRead = value
        End Set
    End Property
#End Region

#Region "Save/Load Command"

    ''' <summary>
    ''' Fills an element the caller creates and appends. AppSettingsCollection.Save passes a new
    ''' "AppSettingsMailbox" element, and its constructor reads such elements back through Load.
    ''' </summary>
    Public Sub Save(ByVal pEle As XmlElement)

        pEle.SetAttribute("MailboxName", m_MailboxName)
        pEle.SetAttribute("MailboxFolder", m_MailboxFolder)
        ' Boolean.ToString writes "True" or "False", which Boolean.Parse in Load reads back.
        pEle.SetAttribute("MailboxActiveIdle", m_MailboxActiveIdle.ToString)

        pEle.SetAttribute("Server", m_Server)
        pEle.SetAttribute("Port", m_Port.ToString)
        pEle.SetAttribute("PortSSL", m_PortSSL.ToString)
        pEle.SetAttribute("Username", m_Username)
        ' A null or empty password is written as an empty attribute, so Load sees "" and skips
        ' decryption.
        If String.IsNullOrEmpty(m_Password) Then
            pEle.SetAttribute("Password", "")
        Else
            ' The UTF-8 bytes are encrypted with DPAPI at user scope with no extra entropy, and
            ' Base64 makes the binary blob fit in attribute text. Only the same Windows user
            ' account can decrypt it later.
            pEle.SetAttribute("Password", Convert.ToBase64String(ProtectedData.Protect(Encoding.UTF8.GetBytes(m_Password), Nothing, DataProtectionScope.CurrentUser)))
        End If

        pEle.SetAttribute("RefreshSocketReset", m_RefreshSocketReset.ToString)
        pEle.SetAttribute("RefreshSocketRead", m_RefreshSocketRead.ToString)

    End Sub

    ''' <summary>
    ''' As in AppSettingsScheduler, a missing or malformed attribute is traced and skipped, and
    ''' loading carries on with the next line.
    ''' </summary>
    Public Sub Load(ByVal pEle As XmlElement)

        ' On an error, the failing line is skipped and its field keeps its previous value, which
        ' for a new object is False, 0 or Nothing. For example, Port="abc" makes Integer.Parse
        ' throw, m_Port stays 0, and loading goes on with PortSSL.
        On Error GoTo ExitP

        m_MailboxName = pEle.GetAttribute("MailboxName")
        m_MailboxFolder = pEle.GetAttribute("MailboxFolder")
        m_MailboxActiveIdle = Boolean.Parse(pEle.GetAttribute("MailboxActiveIdle"))

        m_Server = pEle.GetAttribute("Server")
        m_Port = Integer.Parse(pEle.GetAttribute("Port"))
        m_PortSSL = Boolean.Parse(pEle.GetAttribute("PortSSL"))
        m_Username = pEle.GetAttribute("Username")
        m_Password = pEle.GetAttribute("Password")
        ' If Base64 decoding or Unprotect fails, for example because another user saved the file,
        ' the handler resumes after this line. m_Password then still holds the stored Base64 text
        ' from the line above.
        If m_Password <> "" Then m_Password = Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(m_Password), Nothing, DataProtectionScope.CurrentUser))

        m_RefreshSocketReset = Integer.Parse(pEle.GetAttribute("RefreshSocketReset"))
        m_RefreshSocketRead = Integer.Parse(pEle.GetAttribute("RefreshSocketRead"))

        Exit Sub

ExitP:
        ' The name is read first, so the trace of any later failure names the mailbox it belongs
        ' to.
        System.Diagnostics.Trace.WriteLine("Error on loading Mailbox:*" & m_MailboxName & "* Error#" & Err.Number & "# with Message: " & Err.Description)
        Resume Next

    End Sub

#End Region

End Class
