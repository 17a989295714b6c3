' Loads the application's settings from an XML file in the application data folder and writes them
' back to the same path with Save. The constructor reads the root attributes for tracing, status
' port, auto-start and log-update options. Only if the root is named Settings does it then build
' scheduler and mailbox entries from the child elements, keyed by service or mailbox name. Save
' deletes the old file, rebuilds the document from the current fields and dictionaries, and lets
' each entry write its own attributes.
Option Explicit On          ' Make sure that all variables are declared

Imports System.Xml
Imports Microsoft.VisualBasic
Imports System

Public Class AppSettingsCollection

#Region " Variables - AppSettings "
    Private m_AppSettingsScheduler As New Dictionary(Of String, AppSettingsScheduler)
    Private m_AppSettingsMailbox As New Dictionary(Of String, AppSettingsMailbox)
    Private m_TraceFileLocationBasic As String
    ''' <summary>
    ''' -1 means no port is set: the constructor keeps it when the attribute is missing or empty,
    ''' and Save leaves the attribute out while the value stays -1.
    ''' </summary>
    Private m_StatusPortBasic As Integer = -1
    Private m_AutoStartService As Boolean
    Private m_AutoStartCheckConfig As Boolean
    Private m_AutoLogUpdate As Boolean
    Private m_AutoLogUpdateTimer As Integer
#End Region

#Region " Properties - AppSettings "
    Public ReadOnly Property DoTracing() As Boolean
        Get
            ' Any non-empty trace path turns tracing on; a missing attribute loads as an empty
            ' string and gives False.
            Return Not String.IsNullOrEmpty(m_TraceFileLocationBasic)
        End Get
    End Property
    Public Property TraceFileLocationBasic() As String
        Get
            Return m_TraceFileLocationBasic
        End Get
        Set(value As String)
            m_TraceFileLocationBasic = value
        End Set
    End Property
    Public Property StatusPortBasic() As Integer
        Get
            Return m_StatusPortBasic
        End Get
        Set(value As Integer)
            m_StatusPortBasic = value
        End Set
    End Property
    Public Property AutoStartService() As Boolean
        Get
            Return m_AutoStartService
        End Get
        Set(value As Boolean)
            m_AutoStartService = value
        End Set
    End Property
    Public Property AutoStartCheckConfig() As Boolean
        Get
            Return m_AutoStartCheckConfig
        End Get
        Set(value As Boolean)
            m_AutoStartCheckConfig = value
        End Set
    End Property
    Public Property AutoLogUpdate() As Boolean
        Get
            Return m_AutoLogUpdate
        End Get
        Set(value As Boolean)
            m_AutoLogUpdate = value
        End Set
    End Property
    Public Property AutoLogUpdateTimer() As Integer
        Get
            Return m_AutoLogUpdateTimer
        End Get
        Set(value As Integer)
            m_AutoLogUpdateTimer = value
        End Set
    End Property
    Public Property SettingsScheduler() As Dictionary(Of String, AppSettingsScheduler)
        Get
            Return m_AppSettingsScheduler
        End Get
        Set(value As Dictionary(Of String, AppSettingsScheduler))
            m_AppSettingsScheduler = value
        End Set
    End Property
    Public Property SettingsMailbox() As Dictionary(Of String, AppSettingsMailbox)
        Get
            Return m_AppSettingsMailbox
        End Get
        Set(value As Dictionary(Of String, AppSettingsMailbox))
            m_AppSettingsMailbox = value
        End Set
    End Property
#End Region

#Region " Constructor - AppSettings "
    Public Sub New()
        ' If the file is absent, the instance keeps its defaults: empty dictionaries, port -1,
        ' False flags and timer 0.
        Dim fileName As String = NativeFuncs.GetFileNameFromApplicationData(Win32.SetupName & ".xml", Win32.SetupName, True)
        If Not System.IO.File.Exists(fileName) Then Return
        Dim doc As New XmlDocument()
        doc.Load(fileName)
        ' The document's first child is taken as the settings element, and the cast requires that
        ' node to be an element.
        Dim setting As XmlElement = DirectCast(doc.FirstChild, XmlElement)
        m_TraceFileLocationBasic = setting.GetAttribute("TraceFileLocationBasic")
        Dim newStatusPortBasic As String = setting.GetAttribute("StatusPortBasic")
        If Not String.IsNullOrEmpty(newStatusPortBasic) Then m_StatusPortBasic = Integer.Parse(newStatusPortBasic)
        ' These three attributes must hold parsable Boolean text; a missing one comes back as an
        ' empty string and Boolean.Parse throws, unlike the port and timer, which are checked
        ' first.
        m_AutoStartService = Boolean.Parse(setting.GetAttribute("AutoStartService"))
        m_AutoStartCheckConfig = Boolean.Parse(setting.GetAttribute("AutoStartCheckConfig"))
        m_AutoLogUpdate = Boolean.Parse(setting.GetAttribute("AutoLogUpdate"))
        Dim autoLogUpdateTimerText As String = setting.GetAttribute("AutoLogUpdateTimer")
        If Not String.IsNullOrEmpty(autoLogUpdateTimerText) Then m_AutoLogUpdateTimer = Integer.Parse(autoLogUpdateTimerText)
        ' The root attributes have already been read at this point, so a root with another name
        ' still supplies them but adds no scheduler or mailbox entries.
        If Not setting.Name = "Settings" Then Exit Sub
        For Each rootNodeXMLScheduler As XmlElement In setting.ChildNodes
            If rootNodeXMLScheduler.Name = "AppSettingsScheduler" Then
                Dim AppSettingsSchedulerNode As New AppSettingsScheduler()
                AppSettingsSchedulerNode.Load(rootNodeXMLScheduler)
                ' Add throws if two scheduler elements load the same SchedulerServiceName, so
                ' those names must be unique in the file.
                m_AppSettingsScheduler.Add(AppSettingsSchedulerNode.SchedulerServiceName, AppSettingsSchedulerNode)
            End If
        Next
        ' A second pass over the same children collects the mailbox elements, and MailboxName must
        ' be unique in the same way.
        For Each rootNodeXMLMailbox As XmlElement In setting.ChildNodes
            If rootNodeXMLMailbox.Name = "AppSettingsMailbox" Then
                Dim AppSettingsMailboxNode As New AppSettingsMailbox()
                AppSettingsMailboxNode.Load(rootNodeXMLMailbox)
                m_AppSettingsMailbox.Add(AppSettingsMailboxNode.MailboxName, AppSettingsMailboxNode)
            End If
        Next
    End Sub
#End Region

#Region " Save "
    Public Sub Save()
        Dim fileName As String = NativeFuncs.GetFileNameFromApplicationData(Win32.SetupName & ".xml", Win32.SetupName, True)
        ' The file is deleted before the new document is built, so an exception later in Save
        ' leaves no file, and the next load falls back to defaults.
        If System.IO.File.Exists(fileName) Then System.IO.File.Delete(fileName)
        Dim rootNodeXml As XmlElement
        Dim documentXml As New XmlDocument()
        rootNodeXml = documentXml.CreateElement("Settings")
        ' A Nothing path writes no attribute, while an empty string is written as an empty
        ' attribute, which DoTracing still reads as off.
        If Not m_TraceFileLocationBasic Is Nothing Then rootNodeXml.SetAttribute("TraceFileLocationBasic", m_TraceFileLocationBasic)
        If m_StatusPortBasic <> -1 Then rootNodeXml.SetAttribute("StatusPortBasic", m_StatusPortBasic.ToString())
        rootNodeXml.SetAttribute("AutoStartService", m_AutoStartService.ToString())
        rootNodeXml.SetAttribute("AutoStartCheckConfig", m_AutoStartCheckConfig.ToString())
        rootNodeXml.SetAttribute("AutoLogUpdate", m_AutoLogUpdate.ToString())
        ' A timer of zero or less becomes 5 in both the file and this instance; for example, a
        ' file without a timer loads as 0, so the next Save writes "5".
        If m_AutoLogUpdateTimer > 0 Then
            rootNodeXml.SetAttribute("AutoLogUpdateTimer", m_AutoLogUpdateTimer.ToString())
        Else
            rootNodeXml.SetAttribute("AutoLogUpdateTimer", "5")
            m_AutoLogUpdateTimer = 5
        End If
        documentXml.AppendChild(rootNodeXml)

        For Each appSetScheduler As AppSettingsScheduler In m_AppSettingsScheduler.Values
            Dim innerNodeXml As XmlElement = documentXml.CreateElement("AppSettingsScheduler")
            ' The dictionary key is not written separately; on load it comes back from the entry's
            ' own name property.
            appSetScheduler.Save(innerNodeXml)
            rootNodeXml.AppendChild(innerNodeXml)
        Next
        ' The root is already the document element, so this call moves the same node and the
        ' document keeps a single root.
        documentXml.AppendChild(rootNodeXml)

        For Each appSetMailbox As AppSettingsMailbox In m_AppSettingsMailbox.Values
            Dim innerNodeXml As XmlElement = documentXml.CreateElement("AppSettingsMailbox")
            appSetMailbox.Save(innerNodeXml)
            rootNodeXml.AppendChild(innerNodeXml)
        Next
        documentXml.Save(fileName)
    End Sub
#End Region
End Class
