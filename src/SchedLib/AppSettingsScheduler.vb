' Holds one scheduler profile's settings as plain fields behind properties: a name and master
' switch, a time plan, a set of scan conditions (network connection, power heartbeat, IMAP idle,
' file presence, running applications, wheel time) and a set of execute actions (mailbox poll,
' command, kill, sound, and on/off/toggle flags for radio, GPRS, WLAN and Bluetooth). Save writes
' every field as a text attribute on an XmlElement the caller supplies, and Load reads the same
' attribute names back, so the two methods must change together whenever a setting is added or
' renamed. Load tolerates missing or unparsable attributes. It reports the problem once per call,
' traces each failure and carries on, leaving the affected field at its prior value. The
' properties do no validation, so callers own the consistency of paired flags and values.
Imports System.Xml
Imports Microsoft.WindowsMobile
Public Class AppSettingsScheduler

    ''' <summary>
    ''' Profile name. Load reads it first, so the error dialog and trace lines can name the profile
    ''' even when a later attribute fails to parse.
    ''' </summary>
    Private m_SchedulerServiceName As String

    ''' <summary>
    ''' Master switch for the profile. It round-trips through the "True"/"False" text that Save
    ''' writes and Boolean.Parse accepts.
    ''' </summary>
    Private m_SchedulerServiceActive As Boolean

    Private m_TimePlanActive As Boolean
    ''' <summary>
    ''' Time plan entries kept as one opaque string. This class neither splits nor checks it, so its
    ''' format is defined by whatever code reads TimePlanList.
    ''' </summary>
    Private m_TimePlanList As String

    Private m_ScanNetworkConnectionActive As Boolean
    Private m_ScanNetworkConnectionServer As String
    ''' <summary>
    ''' Selected connection, where -1 means no specific one. ScanNetworkConnectionUseSpecific
    ''' derives its answer from this value, so any other number, including 0, counts as a specific
    ''' choice.
    ''' </summary>
    Private m_ScanNetworkConnection As Integer
    Private m_ScanNetworkConnectionStrict As Boolean
    Private m_ScanNetworkConnectionAlternative As Boolean
    ''' <summary>
    ''' Plain Integer with no range enforced here. Zero or negative values pass through Save and
    ''' Load unchanged.
    ''' </summary>
    Private m_ScanNetworkConnectionRefresh As Integer

    Private m_ScanPowerHeartbeatActive As Boolean
    ''' <summary>
    ''' Like the other Integer settings, this is persisted with ToString and restored with
    ''' Integer.Parse. No bounds are checked.
    ''' </summary>
    Private m_ScanPowerHeartbeat As Integer

    Private m_ScanImapIdleActive As Boolean
    ''' <summary>
    ''' Stored as one string, like TimePlanList. Any list structure inside it is interpreted
    ''' elsewhere.
    ''' </summary>
    Private m_ScanImapIdleList As String
    Private m_ScanImapIdleEmailEXISTSReset As Boolean

    Private m_ScanFileExistActive As Boolean
    Private m_ScanFileExist As String

    Private m_ScanFileNotExistActive As Boolean
    Private m_ScanFileNotExist As String

    Private m_ScanApplRunningActive As Boolean
    Private m_ScanApplRunning As String

    Private m_ScanApplNotRunningActive As Boolean
    Private m_ScanApplNotRunning As String

    Private m_ScanWheelTimeActive As Boolean
    ''' <summary>
    ''' Integer persisted as text. On a failed parse during Load it keeps its previous value rather
    ''' than being reset.
    ''' </summary>
    Private m_ScanWheelTime As Integer

    Private m_ExecutePollMailboxActive As Boolean
    ''' <summary>
    ''' Kept separately from its Active flag. Clearing ExecutePollMailboxActive leaves this text
    ''' intact and still saved.
    ''' </summary>
    Private m_ExecutePollMailboxList As String

    Private m_ExecuteCmdActive As Boolean
    Private m_ExecuteCmd As String

    Private m_ExecuteKillActive As Boolean
    Private m_ExecuteKill As String

    Private m_ExecutePlaySoundActive As Boolean
    Private m_ExecutePlaySound As String

    Private m_ExecuteSwitchRadioActive As Boolean
    ''' <summary>
    ''' On, Off and Toggle are independent Booleans. Nothing in this class stops more than one of
    ''' them being True at once, so the code acting on them decides which one takes effect. The
    ''' GPRS, WLAN and Bluetooth groups below follow the same rule.
    ''' </summary>
    Private m_ExecuteSwitchRadioOn As Boolean
    Private m_ExecuteSwitchRadioOff As Boolean
    Private m_ExecuteSwitchRadioToggle As Boolean

    Private m_ExecuteSwitchGPRSActive As Boolean
    Private m_ExecuteSwitchGPRSOn As Boolean
    Private m_ExecuteSwitchGPRSOff As Boolean
    Private m_ExecuteSwitchGPRSToggle As Boolean

    Private m_ExecuteSwitchWlanActive As Boolean
    Private m_ExecuteSwitchWlanOn As Boolean
    Private m_ExecuteSwitchWlanOff As Boolean
    Private m_ExecuteSwitchWlanToggle As Boolean

    Private m_ExecuteSwitchBluetoothActive As Boolean
    Private m_ExecuteSwitchBluetoothOn As Boolean
    Private m_ExecuteSwitchBluetoothOff As Boolean
    Private m_ExecuteSwitchBluetoothToggle As Boolean

#Region "Property"
    ''' <summary>
    ''' Every property in this region is a direct pass-through to its backing field. A value set
    ''' here reaches the XML only when Save is called, and Load overwrites it only for attributes
    ''' that parse.
    ''' </summary>
    Public Property SchedulerServiceName() As String
        Get
            Return Me.m_SchedulerServiceName
        End Get
        Set(ByVal value As String)
            Me.m_SchedulerServiceName = value
        End Set
    End Property

    ''' <summary>
    ''' Getter and setter touch only m_SchedulerServiceActive. Changing it has no side effect until
    ''' the profile is saved and read by other code.
    ''' </summary>
    Public Property SchedulerServiceActive() As Boolean
        Get
            Return Me.m_SchedulerServiceActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_SchedulerServiceActive = value
        End Set
    End Property

    Public Property TimePlanActive() As Boolean
        Get
            Return Me.m_TimePlanActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_TimePlanActive = value
        End Set
    End Property

    ''' <summary>
    ''' Any string, including Nothing, is accepted as is.
    ''' </summary>
    Public Property TimePlanList() As String
        Get
            Return Me.m_TimePlanList
        End Get
        Set(ByVal value As String)
            Me.m_TimePlanList = value
        End Set
    End Property


    ''' <summary>
    ''' Enables the network-connection scan. The server, connection, strict, alternative and refresh
    ''' settings below keep their values whether this is True or False.
    ''' </summary>
    Public Property ScanNetworkConnectionActive() As Boolean
        Get
            Return Me.m_ScanNetworkConnectionActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ScanNetworkConnectionActive = value
        End Set
    End Property
    ''' <summary>
    ''' Opaque string, stored and saved without trimming or checking.
    ''' </summary>
    Public Property ScanNetworkConnectionServer() As String
        Get
            Return Me.m_ScanNetworkConnectionServer
        End Get
        Set(ByVal value As String)
            Me.m_ScanNetworkConnectionServer = value
        End Set
    End Property
    ''' <summary>
    ''' Accepts any Integer. Setting -1 switches ScanNetworkConnectionUseSpecific to False, and any
    ''' other value switches it to True.
    ''' </summary>
    Public Property ScanNetworkConnection() As Integer
        Get
            Return Me.m_ScanNetworkConnection
        End Get
        Set(ByVal value As Integer)
            Me.m_ScanNetworkConnection = value
        End Set
    End Property
    ''' <summary>
    ''' Computed, not stored, so Save writes no attribute for it. For example, ScanNetworkConnection
    ''' = 3 gives True, and ScanNetworkConnection = -1 gives False.
    ''' </summary>
    Public ReadOnly Property ScanNetworkConnectionUseSpecific() As Boolean
        Get
            Return Me.ScanNetworkConnection <> -1
        End Get
    End Property
    ''' <summary>
    ''' Boolean flag persisted under an attribute of the same name.
    ''' </summary>
    Public Property ScanNetworkConnectionStrict() As Boolean
        Get
            Return Me.m_ScanNetworkConnectionStrict
        End Get
        Set(ByVal value As Boolean)
            Me.m_ScanNetworkConnectionStrict = value
        End Set
    End Property
    ''' <summary>
    ''' Boolean flag persisted under an attribute of the same name and parsed back with
    ''' Boolean.Parse.
    ''' </summary>
    Public Property ScanNetworkConnectionAlternative() As Boolean
        Get
            Return Me.m_ScanNetworkConnectionAlternative
        End Get
        Set(ByVal value As Boolean)
            Me.m_ScanNetworkConnectionAlternative = value
        End Set
    End Property
    ''' <summary>
    ''' No range check. The Integer is stored exactly as given.
    ''' </summary>
    Public Property ScanNetworkConnectionRefresh() As Integer
        Get
            Return Me.m_ScanNetworkConnectionRefresh
        End Get
        Set(ByVal value As Integer)
            Me.m_ScanNetworkConnectionRefresh = value
        End Set
    End Property

    ''' <summary>
    ''' Enables the heartbeat scan. ScanPowerHeartbeat keeps its value independently.
    ''' </summary>
    Public Property ScanPowerHeartbeatActive() As Boolean
        Get
            Return Me.m_ScanPowerHeartbeatActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ScanPowerHeartbeatActive = value
        End Set
    End Property
    Public Property ScanPowerHeartbeat() As Integer
        Get
            Return Me.m_ScanPowerHeartbeat
        End Get
        Set(ByVal value As Integer)
            Me.m_ScanPowerHeartbeat = value
        End Set
    End Property

    ''' <summary>
    ''' Enables the IMAP idle scan. The list and reset flag below are saved regardless of this
    ''' value.
    ''' </summary>
    Public Property ScanImapIdleActive() As Boolean
        Get
            Return Me.m_ScanImapIdleActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ScanImapIdleActive = value
        End Set
    End Property
    Public Property ScanImapIdleList() As String
        Get
            Return Me.m_ScanImapIdleList
        End Get
        Set(ByVal value As String)
            Me.m_ScanImapIdleList = value
        End Set
    End Property
    ''' <summary>
    ''' Boolean persisted like the other flags. The attribute name keeps the same capitalisation as
    ''' the property, and Load must match it exactly.
    ''' </summary>
    Public Property ScanImapIdleEmailEXISTSReset() As Boolean
        Get
            Return Me.m_ScanImapIdleEmailEXISTSReset
        End Get
        Set(ByVal value As Boolean)
            Me.m_ScanImapIdleEmailEXISTSReset = value
        End Set
    End Property

    ''' <summary>
    ''' The file-exists and file-not-exists conditions each have their own flag and path string.
    ''' Nothing prevents both being active at once.
    ''' </summary>
    Public Property ScanFileExistActive() As Boolean
        Get
            Return Me.m_ScanFileExistActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ScanFileExistActive = value
        End Set
    End Property
    Public Property ScanFileExist() As String
        Get
            Return Me.m_ScanFileExist
        End Get
        Set(ByVal value As String)
            Me.m_ScanFileExist = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of ScanFileExistActive. Both pairs are saved and loaded separately.
    ''' </summary>
    Public Property ScanFileNotExistActive() As Boolean
        Get
            Return Me.m_ScanFileNotExistActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ScanFileNotExistActive = value
        End Set
    End Property
    Public Property ScanFileNotExist() As String
        Get
            Return Me.m_ScanFileNotExist
        End Get
        Set(ByVal value As String)
            Me.m_ScanFileNotExist = value
        End Set
    End Property

    ''' <summary>
    ''' The running and not-running application conditions are separate pairs with their own flags
    ''' and strings.
    ''' </summary>
    Public Property ScanApplRunningActive() As Boolean
        Get
            Return Me.m_ScanApplRunningActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ScanApplRunningActive = value
        End Set
    End Property
    Public Property ScanApplRunning() As String
        Get
            Return Me.m_ScanApplRunning
        End Get
        Set(ByVal value As String)
            Me.m_ScanApplRunning = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of ScanApplRunningActive. Both can be True together.
    ''' </summary>
    Public Property ScanApplNotRunningActive() As Boolean
        Get
            Return Me.m_ScanApplNotRunningActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ScanApplNotRunningActive = value
        End Set
    End Property
    Public Property ScanApplNotRunning() As String
        Get
            Return Me.m_ScanApplNotRunning
        End Get
        Set(ByVal value As String)
            Me.m_ScanApplNotRunning = value
        End Set
    End Property

    ''' <summary>
    ''' Enables the wheel-time scan. ScanWheelTime is an Integer with no bounds enforced.
    ''' </summary>
    Public Property ScanWheelTimeActive() As Boolean
        Get
            Return Me.m_ScanWheelTimeActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ScanWheelTimeActive = value
        End Set
    End Property
    Public Property ScanWheelTime() As Integer
        Get
            Return Me.m_ScanWheelTime
        End Get
        Set(ByVal value As Integer)
            Me.m_ScanWheelTime = value
        End Set
    End Property


    ''' <summary>
    ''' Enables the mailbox poll action. The list is persisted even when this is False.
    ''' </summary>
    Public Property ExecutePollMailboxActive() As Boolean
        Get
            Return Me.m_ExecutePollMailboxActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecutePollMailboxActive = value
        End Set
    End Property
    Public Property ExecutePollMailboxList() As String
        Get
            Return Me.m_ExecutePollMailboxList
        End Get
        Set(ByVal value As String)
            Me.m_ExecutePollMailboxList = value
        End Set
    End Property

    ''' <summary>
    ''' Flag for running the ExecuteCmd string. The string itself is stored verbatim.
    ''' </summary>
    Public Property ExecuteCmdActive() As Boolean
        Get
            Return Me.m_ExecuteCmdActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteCmdActive = value
        End Set
    End Property
    ''' <summary>
    ''' Command text is kept exactly as set. This class does not quote, split or check it.
    ''' </summary>
    Public Property ExecuteCmd() As String
        Get
            Return Me.m_ExecuteCmd
        End Get
        Set(ByVal value As String)
            Me.m_ExecuteCmd = value
        End Set
    End Property

    ''' <summary>
    ''' Flag paired with the ExecuteKill string, which is stored and saved verbatim.
    ''' </summary>
    Public Property ExecuteKillActive() As Boolean
        Get
            Return Me.m_ExecuteKillActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteKillActive = value
        End Set
    End Property
    Public Property ExecuteKill() As String
        Get
            Return Me.m_ExecuteKill
        End Get
        Set(ByVal value As String)
            Me.m_ExecuteKill = value
        End Set
    End Property

    ''' <summary>
    ''' Flag paired with the ExecutePlaySound string.
    ''' </summary>
    Public Property ExecutePlaySoundActive() As Boolean
        Get
            Return Me.m_ExecutePlaySoundActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecutePlaySoundActive = value
        End Set
    End Property
    Public Property ExecutePlaySound() As String
        Get
            Return Me.m_ExecutePlaySound
        End Get
        Set(ByVal value As String)
            Me.m_ExecutePlaySound = value
        End Set
    End Property

    ''' <summary>
    ''' Master flag for the radio group. The On/Off/Toggle flags keep their values and are saved
    ''' even while this is False.
    ''' </summary>
    Public Property ExecuteSwitchRadioActive() As Boolean
        Get
            Return Me.m_ExecuteSwitchRadioActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchRadioActive = value
        End Set
    End Property
    Public Property ExecuteSwitchRadioOn() As Boolean
        Get
            Return Me.m_ExecuteSwitchRadioOn
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchRadioOn = value
        End Set
    End Property
    Public Property ExecuteSwitchRadioOff() As Boolean
        Get
            Return Me.m_ExecuteSwitchRadioOff
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchRadioOff = value
        End Set
    End Property
    Public Property ExecuteSwitchRadioToggle() As Boolean
        Get
            Return Me.m_ExecuteSwitchRadioToggle
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchRadioToggle = value
        End Set
    End Property

    ''' <summary>
    ''' Master flag for the GPRS group. It is saved with ToString, while its On/Off/Toggle flags use
    ''' CStr.
    ''' </summary>
    Public Property ExecuteSwitchGPRSActive() As Boolean
        Get
            Return Me.m_ExecuteSwitchGPRSActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchGPRSActive = value
        End Set
    End Property
    Public Property ExecuteSwitchGPRSOn() As Boolean
        Get
            Return Me.m_ExecuteSwitchGPRSOn
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchGPRSOn = value
        End Set
    End Property
    Public Property ExecuteSwitchGPRSOff() As Boolean
        Get
            Return Me.m_ExecuteSwitchGPRSOff
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchGPRSOff = value
        End Set
    End Property
    Public Property ExecuteSwitchGPRSToggle() As Boolean
        Get
            Return Me.m_ExecuteSwitchGPRSToggle
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchGPRSToggle = value
        End Set
    End Property

    ''' <summary>
    ''' Master flag for the WLAN group. It behaves like the radio and GPRS groups.
    ''' </summary>
    Public Property ExecuteSwitchWlanActive() As Boolean
        Get
            Return Me.m_ExecuteSwitchWlanActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchWlanActive = value
        End Set
    End Property
    Public Property ExecuteSwitchWlanOn() As Boolean
        Get
            Return Me.m_ExecuteSwitchWlanOn
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchWlanOn = value
        End Set
    End Property
    Public Property ExecuteSwitchWlanOff() As Boolean
        Get
            Return Me.m_ExecuteSwitchWlanOff
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchWlanOff = value
        End Set
    End Property
    Public Property ExecuteSwitchWlanToggle() As Boolean
        Get
            Return Me.m_ExecuteSwitchWlanToggle
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchWlanToggle = value
        End Set
    End Property

    ''' <summary>
    ''' Master flag for the Bluetooth group. It behaves like the other switch groups.
    ''' </summary>
    Public Property ExecuteSwitchBluetoothActive() As Boolean
        Get
            Return Me.m_ExecuteSwitchBluetoothActive
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchBluetoothActive = value
        End Set
    End Property
    Public Property ExecuteSwitchBluetoothOn() As Boolean
        Get
            Return Me.m_ExecuteSwitchBluetoothOn
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchBluetoothOn = value
        End Set
    End Property
    Public Property ExecuteSwitchBluetoothOff() As Boolean
        Get
            Return Me.m_ExecuteSwitchBluetoothOff
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchBluetoothOff = value
        End Set
    End Property
    Public Property ExecuteSwitchBluetoothToggle() As Boolean
        Get
            Return Me.m_ExecuteSwitchBluetoothToggle
        End Get
        Set(ByVal value As Boolean)
            Me.m_ExecuteSwitchBluetoothToggle = value
        End Set
    End Property

#End Region
#Region "Save/Load Command"

    ''' <summary>
    ''' Overwrites any existing attributes of the same names on pEle and leaves all other attributes
    ''' and child nodes alone. The caller owns the element and its document.
    ''' </summary>
    Public Sub Save(ByVal pEle As XmlElement)

        ' String fields are written as stored. Boolean and Integer fields become text through
        ' ToString, which is the form Boolean.Parse and Integer.Parse in Load expect.
        pEle.SetAttribute("SchedulerServiceName", m_SchedulerServiceName)
        pEle.SetAttribute("SchedulerServiceActive", m_SchedulerServiceActive.ToString)

        pEle.SetAttribute("TimePlanActive", m_TimePlanActive.ToString)
        pEle.SetAttribute("TimePlanList", m_TimePlanList)

        pEle.SetAttribute("ScanNetworkConnectionActive", m_ScanNetworkConnectionActive.ToString)
        pEle.SetAttribute("ScanNetworkConnectionServer", m_ScanNetworkConnectionServer)
        ' ScanNetworkConnectionUseSpecific is not written, because Load rebuilds it from this
        ' value.
        pEle.SetAttribute("ScanNetworkConnection", m_ScanNetworkConnection.ToString)
        pEle.SetAttribute("ScanNetworkConnectionStrict", m_ScanNetworkConnectionStrict.ToString)
        pEle.SetAttribute("ScanNetworkConnectionAlternative", m_ScanNetworkConnectionAlternative.ToString)
        pEle.SetAttribute("ScanNetworkConnectionRefresh", m_ScanNetworkConnectionRefresh.ToString)

        pEle.SetAttribute("ScanPowerHeartbeatActive", m_ScanPowerHeartbeatActive.ToString)
        pEle.SetAttribute("ScanPowerHeartbeat", m_ScanPowerHeartbeat.ToString)

        pEle.SetAttribute("ScanImapIdleActive", m_ScanImapIdleActive.ToString)
        pEle.SetAttribute("ScanImapIdleList", m_ScanImapIdleList)
        pEle.SetAttribute("ScanImapIdleEmailEXISTSReset", m_ScanImapIdleEmailEXISTSReset.ToString)

        ' Attribute order on the element does not matter, because Load looks up each attribute by
        ' name. This block can sit before the file checks here and after them in Load.
        pEle.SetAttribute("ScanWheelTimeActive", m_ScanWheelTimeActive.ToString)
        pEle.SetAttribute("ScanWheelTime", m_ScanWheelTime.ToString)

        pEle.SetAttribute("ScanFileExistActive", m_ScanFileExistActive.ToString)
        pEle.SetAttribute("ScanFileExist", m_ScanFileExist)
        pEle.SetAttribute("ScanFileNotExistActive", m_ScanFileNotExistActive.ToString)
        pEle.SetAttribute("ScanFileNotExist", m_ScanFileNotExist)

        pEle.SetAttribute("ScanApplRunningActive", m_ScanApplRunningActive.ToString)
        pEle.SetAttribute("ScanApplRunning", m_ScanApplRunning)
        pEle.SetAttribute("ScanApplNotRunningActive", m_ScanApplNotRunningActive.ToString)
        pEle.SetAttribute("ScanApplNotRunning", m_ScanApplNotRunning)

        pEle.SetAttribute("ExecutePollMailboxActive", m_ExecutePollMailboxActive.ToString)
        pEle.SetAttribute("ExecutePollMailboxList", m_ExecutePollMailboxList)

        pEle.SetAttribute("ExecuteCmdActive", m_ExecuteCmdActive.ToString)
        pEle.SetAttribute("ExecuteCmd", m_ExecuteCmd)

        pEle.SetAttribute("ExecuteKillActive", m_ExecuteKillActive.ToString)
        pEle.SetAttribute("ExecuteKill", m_ExecuteKill)

        pEle.SetAttribute("ExecutePlaySoundActive", m_ExecutePlaySoundActive.ToString)
        pEle.SetAttribute("ExecutePlaySound", m_ExecutePlaySound)

        pEle.SetAttribute("ExecuteSwitchRadioActive", m_ExecuteSwitchRadioActive.ToString)
        ' CStr on a Boolean gives the same "True"/"False" text as ToString, so these attributes
        ' parse back with Boolean.Parse just like the Active flags.
        pEle.SetAttribute("ExecuteSwitchRadioOn", CStr(m_ExecuteSwitchRadioOn))
        pEle.SetAttribute("ExecuteSwitchRadioOff", CStr(m_ExecuteSwitchRadioOff))
        pEle.SetAttribute("ExecuteSwitchRadioToggle", CStr(m_ExecuteSwitchRadioToggle))

        pEle.SetAttribute("ExecuteSwitchGPRSActive", m_ExecuteSwitchGPRSActive.ToString)
        pEle.SetAttribute("ExecuteSwitchGPRSOn", CStr(m_ExecuteSwitchGPRSOn))
        pEle.SetAttribute("ExecuteSwitchGPRSOff", CStr(m_ExecuteSwitchGPRSOff))
        pEle.SetAttribute("ExecuteSwitchGPRSToggle", CStr(m_ExecuteSwitchGPRSToggle))

        pEle.SetAttribute("ExecuteSwitchWlanActive", m_ExecuteSwitchWlanActive.ToString)
        pEle.SetAttribute("ExecuteSwitchWlanOn", CStr(m_ExecuteSwitchWlanOn))
        pEle.SetAttribute("ExecuteSwitchWlanOff", CStr(m_ExecuteSwitchWlanOff))
        pEle.SetAttribute("ExecuteSwitchWlanToggle", CStr(m_ExecuteSwitchWlanToggle))

        pEle.SetAttribute("ExecuteSwitchBluetoothActive", m_ExecuteSwitchBluetoothActive.ToString)
        pEle.SetAttribute("ExecuteSwitchBluetoothOn", CStr(m_ExecuteSwitchBluetoothOn))
        pEle.SetAttribute("ExecuteSwitchBluetoothOff", CStr(m_ExecuteSwitchBluetoothOff))
        pEle.SetAttribute("ExecuteSwitchBluetoothToggle", CStr(m_ExecuteSwitchBluetoothToggle))

    End Sub

    ''' <summary>
    ''' Reads back the attributes that Save writes, using the same names. Fields are assigned
    ''' directly, bypassing the properties.
    ''' </summary>
    Public Sub Load(ByVal pEle As XmlElement)

        ' Any exception from here on jumps to ExitP. Because ExitP ends with Resume Next, the
        ' failing assignment is skipped and loading continues with the next line, so one bad
        ' attribute never stops the rest from loading.
        On Error GoTo ExitP

        ' GetAttribute returns an empty string when the attribute is absent. String fields
        ' therefore become "" instead of raising an error.
        m_SchedulerServiceName = pEle.GetAttribute("SchedulerServiceName")
        ' Boolean.Parse throws on empty or non-boolean text, for example when the profile was
        ' saved before this setting existed. The assignment then never runs, and the field keeps
        ' what it held before Load, which is False on a fresh instance.
        m_SchedulerServiceActive = Boolean.Parse(pEle.GetAttribute("SchedulerServiceActive"))


        m_TimePlanActive = Boolean.Parse(pEle.GetAttribute("TimePlanActive"))
        m_TimePlanList = pEle.GetAttribute("TimePlanList")

        m_ScanNetworkConnectionActive = Boolean.Parse(pEle.GetAttribute("ScanNetworkConnectionActive"))
        m_ScanNetworkConnectionServer = pEle.GetAttribute("ScanNetworkConnectionServer")
        ' Integer.Parse fails the same way on empty text. A missing attribute leaves the field at
        ' 0 on a fresh instance, and ScanNetworkConnectionUseSpecific then reports True, because
        ' only -1 means no specific connection.
        m_ScanNetworkConnection = Integer.Parse(pEle.GetAttribute("ScanNetworkConnection"))
        m_ScanNetworkConnectionStrict = Boolean.Parse(pEle.GetAttribute("ScanNetworkConnectionStrict"))
        m_ScanNetworkConnectionAlternative = Boolean.Parse(pEle.GetAttribute("ScanNetworkConnectionAlternative"))
        m_ScanNetworkConnectionRefresh = Integer.Parse(pEle.GetAttribute("ScanNetworkConnectionRefresh"))

        m_ScanPowerHeartbeatActive = Boolean.Parse(pEle.GetAttribute("ScanPowerHeartbeatActive"))
        m_ScanPowerHeartbeat = Integer.Parse(pEle.GetAttribute("ScanPowerHeartbeat"))

        m_ScanImapIdleActive = Boolean.Parse(pEle.GetAttribute("ScanImapIdleActive"))
        m_ScanImapIdleList = pEle.GetAttribute("ScanImapIdleList")
        m_ScanImapIdleEmailEXISTSReset = Boolean.Parse(pEle.GetAttribute("ScanImapIdleEmailEXISTSReset"))

        m_ScanWheelTimeActive = Boolean.Parse(pEle.GetAttribute("ScanWheelTimeActive"))
        m_ScanWheelTime = Integer.Parse(pEle.GetAttribute("ScanWheelTime"))

        m_ScanFileExistActive = Boolean.Parse(pEle.GetAttribute("ScanFileExistActive"))
        m_ScanFileExist = pEle.GetAttribute("ScanFileExist")
        m_ScanFileNotExistActive = Boolean.Parse(pEle.GetAttribute("ScanFileNotExistActive"))
        m_ScanFileNotExist = pEle.GetAttribute("ScanFileNotExist")

        m_ScanApplRunningActive = Boolean.Parse(pEle.GetAttribute("ScanApplRunningActive"))
        m_ScanApplRunning = pEle.GetAttribute("ScanApplRunning")
        m_ScanApplNotRunningActive = Boolean.Parse(pEle.GetAttribute("ScanApplNotRunningActive"))
        m_ScanApplNotRunning = pEle.GetAttribute("ScanApplNotRunning")

        ' The list is read before its Active flag, unlike the other pairs. This is harmless
        ' because each line is independent and a failure in one does not skip the other.
        m_ExecutePollMailboxList = pEle.GetAttribute("ExecutePollMailboxList")

        m_ExecutePollMailboxActive = Boolean.Parse(pEle.GetAttribute("ExecutePollMailboxActive"))
        m_ExecuteCmdActive = Boolean.Parse(pEle.GetAttribute("ExecuteCmdActive"))
        m_ExecuteCmd = pEle.GetAttribute("ExecuteCmd")

        m_ExecuteKillActive = Boolean.Parse(pEle.GetAttribute("ExecuteKillActive"))
        m_ExecuteKill = pEle.GetAttribute("ExecuteKill")

        m_ExecutePlaySoundActive = Boolean.Parse(pEle.GetAttribute("ExecutePlaySoundActive"))
        m_ExecutePlaySound = pEle.GetAttribute("ExecutePlaySound")

        m_ExecuteSwitchRadioActive = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchRadioActive"))
        m_ExecuteSwitchRadioOn = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchRadioOn"))
        m_ExecuteSwitchRadioOff = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchRadioOff"))
        m_ExecuteSwitchRadioToggle = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchRadioToggle"))

        m_ExecuteSwitchGPRSActive = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchGPRSActive"))
        m_ExecuteSwitchGPRSOn = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchGPRSOn"))
        m_ExecuteSwitchGPRSOff = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchGPRSOff"))
        m_ExecuteSwitchGPRSToggle = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchGPRSToggle"))

        m_ExecuteSwitchWlanActive = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchWlanActive"))
        m_ExecuteSwitchWlanOn = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchWlanOn"))
        m_ExecuteSwitchWlanOff = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchWlanOff"))
        m_ExecuteSwitchWlanToggle = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchWlanToggle"))

        m_ExecuteSwitchBluetoothActive = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchBluetoothActive"))
        m_ExecuteSwitchBluetoothOn = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchBluetoothOn"))
        m_ExecuteSwitchBluetoothOff = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchBluetoothOff"))
        m_ExecuteSwitchBluetoothToggle = Boolean.Parse(pEle.GetAttribute("ExecuteSwitchBluetoothToggle"))

        ' Without this line, a load with no errors would fall through into ExitP and show the
        ' warning anyway.
        Exit Sub

ExitP:

        ' cnt is a procedure-level local with no initializer. It starts False on each Load call
        ' and is not reset when execution reaches this Dim again, so after the first failure it
        ' stays True and the dialog appears at most once per call.
        Dim cnt As Boolean
        If Not cnt Then
            ' The modal dialog blocks the calling thread until it is dismissed. It names the
            ' profile using whatever m_SchedulerServiceName holds at that moment, which may be ""
            ' if that attribute was absent.
            MsgBox("It seems to be, that some parameter on Schedulerprofile: " & m_SchedulerServiceName & " are new or changed." & ControlChars.Lf & "Please recheck all your parameter with " & Win32.SetupName & ".", vbInformation + vbOKOnly, Win32.SetupName & " - Loading Parameter")
            cnt = True
        End If

        ' Written for every failure, including those after the dialog has already been shown. The
        ' line carries the profile name, Err.Number and Err.Description, but not the attribute
        ' name.
        System.Diagnostics.Trace.WriteLine("Error on loading Scheduler:*" & m_SchedulerServiceName & "* Error#" & Err.Number & "# with Message: " & Err.Description)

        ' Continues with the statement after the one that raised the error. The On Error GoTo
        ' stays in force, so a later failure in the same call lands in ExitP again.
        Resume Next

    End Sub

#End Region

End Class
