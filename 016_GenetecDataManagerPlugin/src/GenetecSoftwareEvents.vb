Imports System.Reflection
Imports System.Threading
Imports System.Xml.Serialization
Imports DataManagerBase.modDataManagerEnums
Imports Genetec.Sdk.Entities
Imports Ralvaria.Models
Imports Ralvaria.Utilities.Logging

' What the plug-in's pieces call and none of them holds: the software events it queues (XML, in
' table software_event_queue or MSMQ), the SDK loader, the start of its event listener, the
' adapters that join the async syncs (EntityCacheAndAsyncSyncs, UpdateSingleTableAsync) to the
' mappers (CustomEventsBadgesAndGroupMembers, EntityMappers) and small helpers.

''' <summary>A software event of Security Center: the entity it is about.</summary>
<XmlInclude(GetType(SerializableEntitySWEvent)), XmlInclude(GetType(SerializableAccessLevelEntitySWEvent)), XmlInclude(GetType(SerializableActivitySWEvent))>
Public Class SerializableSWEvent
    Public guid As Guid

    ''' <summary>The public fields as "name: value" lines.</summary>
    Public Function PrintFieldValues() As String
        Dim sb As New Text.StringBuilder(Me.GetType().Name & vbCrLf)
        For Each fi In Me.GetType().GetFields(BindingFlags.Public Or BindingFlags.Instance)
            Dim v = fi.GetValue(Me)
            If TypeOf v Is IEnumerable AndAlso Not TypeOf v Is String Then v = String.Join(", ", CType(v, IEnumerable).Cast(Of Object)())
            sb.AppendLine(fi.Name & ": " & Convert.ToString(v))
        Next
        Return sb.ToString()
    End Function
End Class

''' <summary>A cardholder or credential was added or changed (bAddOrUpdate) or removed.</summary>
Public Class SerializableEntitySWEvent
    Inherits SerializableSWEvent
    Public bAddOrUpdate As Boolean

    Public Sub New()
    End Sub

    Public Sub New(g As Guid, bAdd As Boolean)
        guid = g
        bAddOrUpdate = bAdd
    End Sub
End Class

''' <summary>An access rule changed, with the cardholders and credentials changed with it.</summary>
Public Class SerializableAccessLevelEntitySWEvent
    Inherits SerializableEntitySWEvent
    Public lcardholderGuids As New List(Of Guid)
    Public lcredentialGuids As New List(Of Guid)

    Public Sub New()
    End Sub

    Public Sub New(g As Guid, bAdd As Boolean, lCardholders As List(Of Guid), lCredentials As List(Of Guid))
        MyBase.New(g, bAdd)
        lcardholderGuids = New List(Of Guid)(lCardholders)
        lcredentialGuids = New List(Of Guid)(lCredentials)
    End Sub
End Class

''' <summary>A cardholder was granted access at an access point (the event's source) with these credentials.</summary>
Public Class SerializableActivitySWEvent
    Inherits SerializableSWEvent
    Public AccessPointGuid As String = ""
    Public dtTimestamp As DateTime
    Public lCredentialsGuids As New List(Of Guid)

    Public Sub New()
    End Sub

    Public Sub New(ev As Genetec.Sdk.Events.Cardholder.CardholderAccessGrantedEvent, srcGuid As Guid)
        guid = ev.CardholderGuid
        AccessPointGuid = srcGuid.ToString()
        dtTimestamp = ev.Timestamp
        lCredentialsGuids = New List(Of Guid)(ev.Credentials)
    End Sub
End Class

''' <summary>A software event as the message queue carries it: the event, its list and whether it removes.</summary>
Public Class GenetecMSMQEvent
    Public o As SerializableSWEvent
    Public lType As LISTS
    Public bRemoveEvent As Boolean

    Public Sub New()
    End Sub

    Public Sub New(obj As SerializableSWEvent, l As LISTS, bRemove As Boolean)
        o = obj
        lType = l
        bRemoveEvent = bRemove
    End Sub
End Class

''' <summary>Finds the Security Center SDK's folder (GSC_SDK, as the installer sets it) and loads its assemblies from there.</summary>
Public NotInheritable Class SdkAssemblyLoader
    Private Shared s_bStarted As Boolean

    Public Shared Function GetSdkLocation() As String
        Return If(Environment.GetEnvironmentVariable("GSC_SDK"), "")
    End Function

    Public Shared Sub Start()
        If s_bStarted Then Return
        s_bStarted = True
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender, e)
                Dim sFile = IO.Path.Combine(GetSdkLocation(), New AssemblyName(e.Name).Name & ".dll")
                Return If(IO.File.Exists(sFile), Assembly.LoadFrom(sFile), Nothing)
            End Function
    End Sub
End Class

Partial Public Class GenetecDataManager

    ''' <summary>Another version of a Genetec assembly than the one loaded: the loaded one.</summary>
    Private Function OnAssemblyResolve(sender As Object, e As ResolveEventArgs) As Assembly
        Dim sName = New AssemblyName(e.Name).Name
        If Not sName.StartsWith("Genetec", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Return AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(a) a.GetName().Name = sName)
    End Function

    ''' <summary>Listens to the directory's events and, with RIO, starts the thread that keeps the doors online.</summary>
    Public Sub StartEventListener()
        RaiseLoggedEvent("Enabling SDK Event handlers", LOG_TYPE.DEBUG)
        RegisterEventHandlers()
        If m_bRIOEnabled AndAlso m_AuthThread Is Nothing Then
            m_bKillThread = False
            m_AuthThread = New Thread(AddressOf DoorOnlineThread) With {.IsBackground = True}
            m_AuthThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Hands the records a software event was mapped to on to the server, table by table (users
    ''' first, so the records that depend on a user get its id): those with deleted_at are removed.
    ''' </summary>
    Private Sub RaiseSoftwareEventRecords(lst As List(Of BaseData))
        Dim lstTables As New List(Of Tuple(Of Type, Action(Of List(Of BaseData)), Action(Of List(Of BaseData)))) From {
            Tuple.Create(Of Type, Action(Of List(Of BaseData)), Action(Of List(Of BaseData)))(GetType(UserData), Sub(l) RaiseUsersUpdated(l), AddressOf RaiseUsersRemoved),
            Tuple.Create(Of Type, Action(Of List(Of BaseData)), Action(Of List(Of BaseData)))(GetType(BadgeData), AddressOf RaiseBadgesUpdated, AddressOf RaiseBadgesRemoved),
            Tuple.Create(Of Type, Action(Of List(Of BaseData)), Action(Of List(Of BaseData)))(GetType(PictureData), AddressOf RaisePicturesUpdated, AddressOf RaisePicturesRemoved),
            Tuple.Create(Of Type, Action(Of List(Of BaseData)), Action(Of List(Of BaseData)))(GetType(GroupUserData), AddressOf RaiseGroupsUsersUpdated, AddressOf RaiseGroupsUsersRemoved)}
        For Each t In lstTables
            Dim lstOfType = lst.Where(Function(d) t.Item1.IsInstanceOfType(d)).ToList()
            t.Item2.Invoke(lstOfType.Where(Function(d) d.deleted_at = DateTime.MinValue).ToList())
            t.Item3.Invoke(lstOfType.Where(Function(d) d.deleted_at <> DateTime.MinValue).ToList())
        Next
        RaiseActivitiesAdded(lst.OfType(Of ActivityData)().Cast(Of BaseData)().ToList())
        RaiseUsersLastZoneUpdated(lst.OfType(Of UserLastZoneData)().Cast(Of BaseData)().ToList(), False)
    End Sub

#Region "Adapters of the sync pieces to the mappers"
    Private Function MapGroupData(o As Object) As BaseData
        Return GenetecMapGroup(CType(o, AccessRule))
    End Function
    Private Function MapReaderData(o As Object) As BaseData
        Return GenetecMapReader(CType(o, AccessPoint))
    End Function
    Private Function MapZoneData(o As Object) As BaseData
        Return GenetecMapZone(CType(o, Area))
    End Function
    Private Function MapDoorData(o As Object, conn As Common.DbConnection, trans As Common.DbTransaction) As BaseData
        Return GenetecMapDoor(CType(o, Door), conn, trans)
    End Function
    Private Function MapBadgeData(o As Object, conn As Common.DbConnection, trans As Common.DbTransaction) As BaseData
        Return GenetecMapBadge(o, conn, trans)
    End Function
    Private Function MapGroupReaderData(o As Object, conn As Common.DbConnection, trans As Common.DbTransaction) As List(Of BaseData)
        Return GenetecMapGroupReader(CType(o, AccessRule), conn, trans)
    End Function
    Private Function MapGroupUserData(o As Object, conn As Common.DbConnection, trans As Common.DbTransaction) As List(Of BaseData)
        Return GenetecMapGroupUser(CType(o, AccessRule), conn, trans)
    End Function
#End Region

End Class

Partial Public Class GenetecDataManager

    ''' <summary>"1A" gives "00011010": four bits a hex digit.</summary>
    Private Shared Function HexStringToBinStr(sHex As String) As String
        Return String.Concat(sHex.Select(Function(ch) Convert.ToString(Convert.ToInt32(ch.ToString(), 16), 2).PadLeft(4, "0"c)))
    End Function

    Private Shared Function ConvertHexToBinary(sHex As String) As String
        Return HexStringToBinStr(sHex)
    End Function

    ''' <summary>The number a binary string ("00011010") stands for (26).</summary>
    Private Shared Function b2d(sBinary As String) As Long
        Return Convert.ToInt64(sBinary, 2)
    End Function

End Class
