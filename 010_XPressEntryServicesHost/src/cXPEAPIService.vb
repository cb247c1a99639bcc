Imports System.Data.Common
Imports System.ServiceModel
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Models
Imports Ralvaria.Utilities

''' <summary>
''' The service side of the XPressEntry API calls (IXPEAPIService), answered from the program's
''' database through modXpressEntry and the services' host; also the server's API as a data manager
''' sees it (IXPressEntryAPI), which the data-manager host hands to each plug-in as xpe_api_instance.
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class cXPEAPIService
    Implements IXPEAPIService, XPressEntry.IXPressEntryAPI

    Private ReadOnly m_host As cXPEServiceHost

    Public Sub New(host As cXPEServiceHost)
        m_host = host
    End Sub

    Public Function GetZones() As List(Of ZoneData) Implements IXPEAPIService.GetZones
        Return GetZonesWithOccupancy()
    End Function

    ''' <summary>The number of alarms not yet acknowledged.</summary>
    Public Function GetAlarmsCount() As Integer Implements IXPEAPIService.GetAlarmsCount
        Return NullToInteger(ExecuteScalarQuery("SELECT COUNT(id) FROM alarm_activities WHERE acknowledged = 0 AND deleted_at IS NULL"))
    End Function

    ''' <summary>
    ''' Exits the user from the zone he is in to the outside zone, as an exit at reader iReaderID
    ''' with the notes sNotes. A user in no zone but the outside one has nothing to exit.
    ''' </summary>
    Public Function ExitUser(iUserID As Integer, iReaderID As Integer, sNotes As String, ByRef sError As String) As Boolean Implements IXPEAPIService.ExitUser
        Dim lstParams As New List(Of DbParameter) From {NewDbParameter("@user_id", DbType.Int32, iUserID)}
        Dim rowsUser = GetDataRowsBySQL("SELECT users.first_name, users.last_name, user_occupancy.current_zone_id, badges.id AS badge_id, badges.badge_no FROM users " &
                                        "LEFT JOIN user_occupancy ON user_occupancy.id = users.id LEFT JOIN badges ON badges.user_id = users.id AND badges.deleted_at IS NULL " &
                                        "WHERE users.id = @user_id", lstParams, sErr:=sError)
        If rowsUser Is Nothing OrElse rowsUser.Count = 0 Then
            If sError = "" Then sError = "User not found: " & iUserID
            Return False
        End If
        Dim rowsOutside = GetDataRowsBySQL("SELECT id FROM zones WHERE zone_outside <> 0 AND deleted_at IS NULL ORDER BY id", sErr:=sError)
        If rowsOutside Is Nothing OrElse rowsOutside.Count = 0 Then
            If sError = "" Then sError = "No outside zone"
            Return False
        End If
        Dim dr = rowsUser(0)
        Dim iOutsideID = NullToInteger(rowsOutside(0)("id"))
        Dim iZoneID = NullToInteger(dr("current_zone_id"), -1)
        If iZoneID <= 0 OrElse iZoneID = iOutsideID Then Return True
        Dim iDoorID = NullToInteger(GetFieldFromID(iReaderID, "readers", "door_id", "", Nothing, Nothing, "id", -1), -1)
        Dim act As ActivityData = Nothing
        Return m_host.SaveEntryActivity(iUserID, (NullToString(dr("first_name")) & " " & NullToString(dr("last_name"))).Trim(), NullToInteger(dr("badge_id"), -1),
                                        NullToString(dr("badge_no")), True, iReaderID, iDoorID, UtcNowForDBInsert(), iZoneID, iOutsideID, act, sNotes, -1, 0, "", "",
                                        Nothing, Nothing, sError, "", "", "", -1)
    End Function

    ''' <summary>The handhelds: the readers that are neither server nor external readers.</summary>
    Public Function GetAllHandhelds(ByRef sErr As String) As List(Of ReaderData) Implements XPressEntry.IXPressEntryAPI.GetAllHandhelds
        Dim rows = GetDataRowsBySQL("SELECT id, name, door_id, last_ip_address FROM readers WHERE deleted_at IS NULL AND server_reader = 0 AND external_reader = 0 ORDER BY name", sErr:=sErr)
        Return If(rows Is Nothing, New List(Of ReaderData), rows.Cast(Of DataRow)().Select(Function(dr) New ReaderData(dr)).ToList())
    End Function

    ''' <summary>
    ''' The handhelds whose reader stream is connected: none, as nothing in these parts connects a
    ''' reader stream (the server window's ReaderStreamConnected has no caller).
    ''' </summary>
    Public Function GetConnectedReaderStreams() As List(Of ReaderData) Implements XPressEntry.IXPressEntryAPI.GetConnectedReaderStreams
        Return New List(Of ReaderData)
    End Function

    Public Sub DataManagerSync(gDataManager As Guid, eSyncType As modXPEModelDataTypes.SyncType) Implements IXPEAPIService.DataManagerSync
        modDataManagerHost.DataManagerSync(gDataManager, eSyncType)
    End Sub

    ''' <summary>
    ''' The services keep no cached answer of the handhelds' file versions (the handheld server
    ''' that would is not in these services), so there is nothing to read again.
    ''' </summary>
    Public Sub UpdateCachedVersionsResponse() Implements IXPEAPIService.UpdateCachedVersionsResponse
    End Sub

    ''' <summary>The services run without a window of their own, so there is no reader status window to show.</summary>
    Public Sub ShowfrmReaderStatus() Implements IXPEAPIService.ShowfrmReaderStatus
    End Sub
End Class
