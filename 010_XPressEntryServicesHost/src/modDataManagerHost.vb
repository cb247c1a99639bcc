Imports System.Data
Imports System.Data.Common
Imports System.IO
Imports System.Reflection
Imports DataManagerBase
Imports DataManagerBase.modDataManagerEnums
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Models
Imports Ralvaria.Models.modXPEModelDataTypes
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging

''' <summary>
''' The data managers hosted by the services: the plug-ins loaded from DataManagers\&lt;Name&gt; Plugin\
''' under the program's folder, for each enabled entry of g_Settings.DataManagerSettingsList.
''' </summary>
Public Module modDataManagerHost

    ''' <summary>The running data managers with their settings entries.</summary>
    Private ReadOnly m_lstDataManagers As New List(Of KeyValuePair(Of cBaseDataManager, Hashtable))
    Private ReadOnly m_lock As New Object
    ''' <summary>The services' host, which saves the activities the data managers raise (one of its own while the services do not run).</summary>
    Private m_serviceHost As cXPEServiceHost
    ''' <summary>Starts the syncs that are due, once a minute while the data managers run.</summary>
    Private m_tmrSyncs As Threading.Timer
    Private m_iCheckingSyncs As Integer

    ''' <summary>
    ''' The plug-in classes (a cBaseDataManager subclass in a .dll of the folder) by the
    ''' DATAMANAGER_TYPE their folder names: "CCURE 9000 Plugin" is CCURE_9000 (" Plugin" removed,
    ''' upper case, spaces as underscores).
    ''' </summary>
    Public Function LoadDataManagerPlugins() As Dictionary(Of DATAMANAGER_TYPE, Type)
        Dim dict As New Dictionary(Of DATAMANAGER_TYPE, Type)
        Dim sFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DataManagers")
        If Not Directory.Exists(sFolder) Then Return dict
        For Each sDir In Directory.GetDirectories(sFolder, "* Plugin")
            Dim sName = Path.GetFileName(sDir)
            sName = sName.Substring(0, sName.Length - " Plugin".Length).Trim().ToUpper().Replace(" ", "_")
            Dim eType As DATAMANAGER_TYPE
            If Not [Enum].TryParse(sName, False, eType) OrElse IsNumeric(sName) Then
                LogDataManager("No data manager type " & sName & " for folder " & sDir, LOG_TYPE.WARN)
                Continue For
            End If
            For Each sDll In Directory.GetFiles(sDir, "*.dll")
                Try
                    Dim t = Assembly.LoadFrom(sDll).GetExportedTypes().FirstOrDefault(Function(x) GetType(cBaseDataManager).IsAssignableFrom(x) AndAlso Not x.IsAbstract)
                    If t IsNot Nothing Then
                        dict(eType) = t
                        Exit For
                    End If
                Catch ex As Exception
                    LogDataManager("Unable to load " & sDll & ": " & ex.Message, LOG_TYPE.DEBUG)
                End Try
            Next
        Next
        Return dict
    End Function

    ''' <summary>Loads and starts the enabled data managers.</summary>
    Public Sub StartDataManagers()
        StopDataManagers()
        m_serviceHost = If(g_cXPEServiceHost, New cXPEServiceHost(g_sConn, g_iConnType))
        Dim db As New cDb(g_sConn, cDb.GetDbConnNameType(g_iConnType))
        Dim dictTypes = LoadDataManagerPlugins()
        Dim api As New cXPEAPIService(m_serviceHost)
        SyncLock m_lock
            For Each ht In g_Settings.DataManagerSettingsList
                If Not modGeneral.NullToBoolean(ht("enable_data_manager")) Then Continue For
                Dim eType = CType(modGeneral.NullToInteger(ht("data_manager_type")), DATAMANAGER_TYPE)
                Dim t As Type = Nothing
                If Not dictTypes.TryGetValue(eType, t) Then
                    LogDataManager("No plug-in found for data manager " & eType.ToString(), LOG_TYPE.ERR)
                    Continue For
                End If
                Try
                    Dim dm = CType(Activator.CreateInstance(t), cBaseDataManager)
                    AddHandler dm.LoggedEvent, AddressOf OnLogged
                    AddHandler dm.RecordsUpdated, AddressOf OnRecordsUpdated
                    AddHandler dm.RecordsRemoved, AddressOf OnRecordsRemoved
                    AddHandler dm.ActivitiesAdded, AddressOf OnActivitiesAdded
                    AddHandler dm.UsersLastZoneUpdated, AddressOf OnUsersLastZoneUpdated
                    AddHandler dm.TableStateChanged, AddressOf OnTableStateChanged
                    ht("xpe_api_instance") = api
                    dm.SetSettings(ht, db)
                    Dim sErr As String = ""
                    If dm.GetStatus(sErr) Then
                        LogDataManager(eType.ToString() & " connected", LOG_TYPE.INFO)
                    Else
                        LogDataManager(eType.ToString() & " not connected: " & sErr, LOG_TYPE.ERR)
                    End If
                    If modGeneral.NullToBoolean(ht("dm_watch_tables")) Then dm.StartWatchingTables()
                    m_lstDataManagers.Add(New KeyValuePair(Of cBaseDataManager, Hashtable)(dm, ht))
                Catch ex As Exception
                    LogDataManager("Unable to start data manager " & eType.ToString() & ": " & modGeneral.GetExceptionText(ex), LOG_TYPE.ERR)
                End Try
            Next
        End SyncLock
        m_tmrSyncs = New Threading.Timer(AddressOf RunDueSyncs, Nothing, 0, 60000)
    End Sub

    Private Function SyncKind(eSyncType As SyncType) As String
        Return If(eSyncType = SyncType.ZoneOccupancy, "occupancy", eSyncType.ToString().ToLower())
    End Function

    ''' <summary>
    ''' Runs the syncs whose time has come, through DataManagerSync: each kind of sync of a data
    ''' manager whose dm_&lt;kind&gt;_sync_frequency (minutes; migration 210 writes it, empty when
    ''' none was set) is a number runs that many minutes after its data_manager_&lt;kind&gt;_sync_last_run.
    ''' </summary>
    Private Sub RunDueSyncs(state As Object)
        If Threading.Interlocked.Exchange(m_iCheckingSyncs, 1) = 1 Then Return
        Try
            Dim lst As List(Of Hashtable)
            SyncLock m_lock
                lst = m_lstDataManagers.Select(Function(kv) kv.Value).ToList()
            End SyncLock
            For Each ht In lst
                For Each eSyncType In {SyncType.Full, SyncType.Partial, SyncType.ZoneOccupancy, SyncType.Activity}
                    Dim iMinutes = modGeneral.NullToInteger(ht("dm_" & SyncKind(eSyncType) & "_sync_frequency"))
                    Dim dtLast As DateTime
                    If iMinutes > 0 AndAlso (Not DateTime.TryParse(modGeneral.NullToString(ht("data_manager_" & SyncKind(eSyncType) & "_sync_last_run")), dtLast) OrElse dtLast.AddMinutes(iMinutes) <= DateTime.Now) Then
                        DataManagerSync(Guid.Parse(modGeneral.NullToString(ht("dm_guid"))), eSyncType)
                    End If
                Next
            Next
        Finally
            m_iCheckingSyncs = 0
        End Try
    End Sub

    ''' <summary>Runs the sync that the services were asked for on one data manager (Guid.Empty: all).</summary>
    Public Sub DataManagerSync(ByVal gDataManager As Guid, ByVal eSyncType As SyncType)
        SyncLock m_lock
            For Each kv In m_lstDataManagers
                If gDataManager <> Guid.Empty AndAlso modGeneral.NullToString(kv.Value("dm_guid")) <> gDataManager.ToString() Then Continue For
                Dim dm = kv.Key
                Dim bOK As Boolean = False
                Dim gDM As Guid
                Guid.TryParse(modGeneral.NullToString(kv.Value("dm_guid")), gDM)
                g_cXPEServiceHost?.RaiseSyncStatusChanged(gDM, eSyncType, True, False)
                Try
                    Select Case eSyncType
                        Case SyncType.Full
                            bOK = dm.UpdateTables(Nothing)
                        Case SyncType.Partial
                            bOK = dm.UpdatePartialTables(Nothing)
                            If bOK Then dm.ProcessSoftwareEvents()
                        Case SyncType.ZoneOccupancy
                            bOK = dm.UpdateOccupancy(Nothing)
                        Case SyncType.Activity
                            bOK = dm.UpdateActivities(Nothing)
                    End Select
                Catch ex As Exception
                    LogDataManager(eSyncType.ToString() & " sync of " & dm.GetDataManagerType().ToString() & " failed: " & modGeneral.GetExceptionText(ex), LOG_TYPE.ERR)
                End Try
                g_cXPEServiceHost?.RaiseSyncStatusChanged(gDM, eSyncType, False, bOK)
                If bOK Then
                    Dim sKey = "data_manager_" & SyncKind(eSyncType) & "_sync_last_run"
                    kv.Value(sKey) = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                    SaveDataManagerSettings(kv.Value)
                End If
            Next
        End SyncLock
    End Sub

    ''' <summary>Stops the data managers.</summary>
    Public Sub StopDataManagers()
        m_tmrSyncs?.Dispose()
        m_tmrSyncs = Nothing
        SyncLock m_lock
            For Each kv In m_lstDataManagers
                Try
                    kv.Key.StopWatchingTables()
                Catch ex As Exception
                    LogDataManager("Unable to stop data manager " & kv.Key.GetDataManagerType().ToString() & ": " & ex.Message, LOG_TYPE.WARN)
                End Try
                RemoveHandler kv.Key.LoggedEvent, AddressOf OnLogged
                RemoveHandler kv.Key.RecordsUpdated, AddressOf OnRecordsUpdated
                RemoveHandler kv.Key.RecordsRemoved, AddressOf OnRecordsRemoved
                RemoveHandler kv.Key.ActivitiesAdded, AddressOf OnActivitiesAdded
                RemoveHandler kv.Key.UsersLastZoneUpdated, AddressOf OnUsersLastZoneUpdated
                RemoveHandler kv.Key.TableStateChanged, AddressOf OnTableStateChanged
            Next
            m_lstDataManagers.Clear()
        End SyncLock
    End Sub

    ''' <summary>Writes one entry of g_Settings.DataManagerSettingsList back (the one of the same dm_guid), without the xpe_api_instance handed to the plug-in.</summary>
    Private Sub SaveDataManagerSettings(ht As Hashtable)
        Try
            ht = CType(ht.Clone(), Hashtable)
            ht.Remove("xpe_api_instance")
            Dim lst = g_Settings.DataManagerSettingsList
            Dim i = lst.FindIndex(Function(x) modGeneral.NullToString(x("dm_guid")) = modGeneral.NullToString(ht("dm_guid")))
            If i < 0 Then lst.Add(ht) Else lst(i) = ht
            g_Settings.DataManagerSettingsList = lst
        Catch ex As Exception
            LogDataManager("Unable to save the data manager settings: " & ex.Message, LOG_TYPE.ERR)
        End Try
    End Sub

    Private Sub LogDataManager(sMsg As String, eType As LOG_TYPE)
        DatabaseLogger.AddToDatabaseLog(sMsg, eType, LOG_SOURCE.lsDataManager)
    End Sub

    Private Sub OnLogged(dm As cBaseDataManager, sMsg As String, eType As LOG_TYPE)
        LogDataManager(dm.GetDataManagerType().ToString() & ": " & sMsg, eType)
    End Sub

#Region "Saving what the data managers raise"
    Private Function Param(sName As String, oValue As Object) As DbParameter
        Dim p = NewDbParameter(sName, DbType.Object, If(oValue, DBNull.Value))
        If TypeOf oValue Is DateTime Then p.DbType = DbType.DateTime
        If TypeOf oValue Is String Then p.DbType = DbType.String
        If TypeOf oValue Is Byte() Then p.DbType = DbType.Binary
        If TypeOf oValue Is Guid Then p.DbType = DbType.Guid
        Return p
    End Function

    ''' <summary>Runs fn in one transaction on a new connection of the program's database.</summary>
    Private Sub InTransaction(sWhat As String, fn As Action(Of DbConnection, DbTransaction))
        Try
            Using conn = NewDBConnection(g_sConn, g_iConnType)
                conn.Open()
                ' On SQLite the save takes the write lock as it begins (Serializable: BEGIN IMMEDIATE). Begun
                ' deferred, it reads first and then cannot write when another connection (a log line) wrote in between.
                Using trans = If(g_iConnType = DB_TYPES.SQLITE, conn.BeginTransaction(IsolationLevel.Serializable), conn.BeginTransaction())
                    fn(conn, trans)
                    trans.Commit()
                End Using
            End Using
        Catch ex As Exception
            LogDataManager("Unable to save " & sWhat & ": " & modGeneral.GetExceptionText(ex), LOG_TYPE.ERR)
        End Try
    End Sub

    ''' <summary>
    ''' Saves records into sTable: each public field named like a column (unset dates and Nothing
    ''' left out). A record whose id, or else external_id, is in the table updates its row and
    ''' restores it when deleted; any other is inserted and gets its new id.
    ''' </summary>
    Public Sub SaveRecords(sTable As String, lst As List(Of BaseData), bInsertOnly As Boolean)
        InTransaction(sTable,
            Sub(conn, trans)
                Dim hsColumns As New HashSet(Of String)(GetTableFieldsList(sTable, conn, trans), StringComparer.OrdinalIgnoreCase)
                Dim dtNow = UtcNowForDBInsert()
                For Each d In lst
                    Dim lstFields As New List(Of String), lstValues As New List(Of Object)
                    For Each fi In d.GetType().GetFields(BindingFlags.Public Or BindingFlags.Instance)
                        Dim v = fi.GetValue(d)
                        If fi.Name = "id" OrElse Not hsColumns.Contains(fi.Name) OrElse v Is Nothing OrElse (TypeOf v Is DateTime AndAlso CDate(v) = DateTime.MinValue) Then Continue For
                        lstFields.Add(fi.Name)
                        lstValues.Add(v)
                    Next
                    Dim iID = d.id
                    If iID <= 0 AndAlso Not bInsertOnly AndAlso d.external_id <> "" Then iID = GetIDFromField(d.external_id, sTable, "external_id", -1, True, conn, trans, True)
                    Dim sErr As String = ""
                    If iID > 0 Then
                        Dim lstParams As New List(Of DbParameter) From {Param("@id", iID), Param("@now", dtNow)}
                        Dim lstSets As New List(Of String) From {"updated_at = @now", "deleted_at = NULL"}
                        For i = 0 To lstFields.Count - 1
                            lstSets.Add(lstFields(i) & " = @p" & i)
                            lstParams.Add(Param("@p" & i, lstValues(i)))
                        Next
                        If ExecuteNonQuery("UPDATE " & sTable & " SET " & String.Join(", ", lstSets) & " WHERE id = @id", lstParams, sErr, conn, trans) < 0 Then Throw New Exception(sErr)
                    Else
                        lstFields.AddRange({"created_at", "updated_at"})
                        lstValues.AddRange({dtNow, dtNow})
                        If Not InsertRecord(lstFields, lstValues, sTable, "", 0, conn, trans, sErr, True, iID) Then Throw New Exception(sErr)
                    End If
                    d.id = iID
                    d.lstDependencies?.ForEach(Sub(x) x.Apply(iID))
                Next
            End Sub)
    End Sub

    Private Sub OnRecordsUpdated(dm As cBaseDataManager, sTable As String, lst As List(Of BaseData))
        If sTable = "pictures" Then SavePictures(lst) Else SaveRecords(sTable, lst, False)
        If sTable = "users" Then SaveUserCustomFields(lst)
    End Sub

    ''' <summary>
    ''' The users' custom field values (UserData.htCustomFields: UDF number → value) into table
    ''' users_udfs, one row a user and UDF (user_id, udf_id, value), as migration 227 fills it.
    ''' </summary>
    Private Sub SaveUserCustomFields(lst As List(Of BaseData))
        InTransaction("users_udfs",
            Sub(conn, trans)
                For Each u In lst.OfType(Of UserData)().Where(Function(x) x.id > 0 AndAlso x.htCustomFields IsNot Nothing)
                    For Each oUDF In u.htCustomFields.Keys
                        Dim sErr As String = ""
                        Dim lstParams As New List(Of DbParameter) From {Param("@user_id", u.id), Param("@udf_id", CInt(oUDF)), Param("@value", modGeneral.NullToString(u.htCustomFields(oUDF))),
                            Param("@external_id", u.id & "_" & CInt(oUDF)), Param("@now", UtcNowForDBInsert())}
                        Dim iRows = ExecuteNonQuery("UPDATE users_udfs SET value = @value, updated_at = @now, deleted_at = NULL WHERE user_id = @user_id AND udf_id = @udf_id", lstParams, sErr, conn, trans)
                        If iRows = 0 Then iRows = ExecuteNonQuery("INSERT INTO users_udfs (external_id, user_id, udf_id, value, created_at, updated_at) VALUES (@external_id, @user_id, @udf_id, @value, @now, @now)", lstParams, sErr, conn, trans)
                        If iRows < 0 Then Throw New Exception(sErr)
                    Next
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' Pictures: one without its user's id belongs to the user of its external_id (016 keys a
    ''' cardholder's picture by the cardholder); each user then points at his picture
    ''' (users.picture_id), where the program finds it, and StoreImageInDB gives it the thumbnails
    ''' that the program shows.
    ''' </summary>
    Private Sub SavePictures(lst As List(Of BaseData))
        For Each p In lst.OfType(Of PictureData)().Where(Function(x) x.user_id <= 0)
            p.user_id = GetIDFromField(p.external_id, "users", "external_id", -1, True)
        Next
        SaveRecords("pictures", lst, False)
        InTransaction("users.picture_id",
            Sub(conn, trans)
                For Each p In lst.OfType(Of PictureData)().Where(Function(x) x.user_id > 0 AndAlso x.id > 0)
                    Dim sErr As String = ""
                    Dim lstParams As New List(Of DbParameter) From {Param("@picture_id", p.id), Param("@now", UtcNowForDBInsert()), Param("@id", p.user_id)}
                    If ExecuteNonQuery("UPDATE users SET picture_id = @picture_id, updated_at = @now WHERE id = @id", lstParams, sErr, conn, trans) < 0 Then Throw New Exception(sErr)
                    If Not StoreImageInDB(p.picture, p.user_id, p.id, False, sErr, conn, trans) Then Throw New Exception(sErr)
                Next
            End Sub)
    End Sub

    Private Sub OnRecordsRemoved(dm As cBaseDataManager, sTable As String, lst As List(Of BaseData))
        RemoveRecords(sTable, lst)
    End Sub

    ''' <summary>Marks records of sTable deleted (deleted_at), by id or else external_id.</summary>
    Public Sub RemoveRecords(sTable As String, lst As List(Of BaseData))
        InTransaction(sTable,
            Sub(conn, trans)
                For Each d In lst
                    Dim sErr As String = ""
                    Dim lstParams As New List(Of DbParameter) From {Param("@now", UtcNowForDBInsert()), Param("@id", d.id), Param("@external_id", d.external_id)}
                    Dim sWhere = If(d.id > 0, "id = @id", "external_id = @external_id")
                    If ExecuteNonQuery("UPDATE " & sTable & " SET deleted_at = @now, updated_at = @now WHERE deleted_at IS NULL AND " & sWhere, lstParams, sErr, conn, trans) < 0 Then Throw New Exception(sErr)
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' The access-control system's activities, saved as the services save an entry of their own
    ''' readers (cXPEServiceHost.SaveEntryActivity: the user moves into the end zone). One flagged
    ''' ignore_occupancy_update is only recorded in badge_activities, and leaves the user where he is.
    ''' </summary>
    Private Sub OnActivitiesAdded(dm As cBaseDataManager, lst As List(Of BaseData))
        SaveRecords("badge_activities", lst.Where(Function(d) CType(d, ActivityData).ignore_occupancy_update).ToList(), True)
        InTransaction("badge_activities",
            Sub(conn, trans)
                For Each d In lst.OfType(Of ActivityData)().Where(Function(x) Not x.ignore_occupancy_update)
                    Dim sErr As String = "", act As ActivityData = Nothing
                    If Not m_serviceHost.SaveEntryActivity(d.user_id, d.user_name, d.badge_id, d.badge_no, d.entry_granted, d.reader_id, d.door_id, d.timestamp, d.zone_start_id, d.zone_end_id,
                                                           act, d.notes, -1, 0, "", "", conn, trans, sErr, "", d.full_text, d.external_data, -1) Then Throw New Exception(sErr)
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' The zones users were last seen in, into table user_occupancy (id = the user's id, or else the
    ''' id of the user of its external_id; one of no user is left out); with bUpdateLastSeenOnly the current zone stays.
    ''' </summary>
    Private Sub OnUsersLastZoneUpdated(dm As cBaseDataManager, lst As List(Of BaseData), bUpdateLastSeenOnly As Boolean)
        InTransaction("user_occupancy",
            Sub(conn, trans)
                For Each d As UserLastZoneData In lst.OfType(Of UserLastZoneData)()
                    If d.id <= 0 Then d.id = GetIDFromField(d.external_id, "users", "external_id", -1, True, conn, trans)
                    If d.id <= 0 Then Continue For
                    Dim sErr As String = ""
                    Dim lstParams As New List(Of DbParameter) From {Param("@id", d.id), Param("@zone", d.current_zone_id), Param("@reader", d.last_seen_reader_id),
                        Param("@seen", d.last_seen_timestamp), Param("@now", UtcNowForDBInsert())}
                    Dim sSet = If(bUpdateLastSeenOnly, "", "current_zone_id = @zone, current_zone_timestamp = @seen, ") & "last_seen_reader_id = @reader, last_seen_timestamp = @seen, updated_at = @now"
                    Dim iRows = ExecuteNonQuery("UPDATE user_occupancy SET " & sSet & " WHERE id = @id", lstParams, sErr, conn, trans)
                    If iRows = 0 Then iRows = ExecuteNonQuery("INSERT INTO user_occupancy (id, current_zone_id, current_zone_timestamp, last_seen_reader_id, last_seen_timestamp, created_at, updated_at) VALUES (@id, @zone, @seen, @reader, @seen, @now, @now)", lstParams, sErr, conn, trans)
                    If iRows < 0 Then Throw New Exception(sErr)
                Next
            End Sub)
    End Sub

    ''' <summary>A sync state into table datamanager_table_states and the data manager's settings.</summary>
    Private Sub OnTableStateChanged(dm As cBaseDataManager, sName As String, oValue As Object)
        Dim kv = m_lstDataManagers.FirstOrDefault(Function(x) x.Key Is dm)
        If kv.Value Is Nothing Then Return
        InTransaction("datamanager_table_states",
            Sub(conn, trans)
                Dim sErr As String = ""
                Dim sValue = If(TypeOf oValue Is DateTime, CDate(oValue).ToString("o"), modGeneral.NullToString(oValue))
                Dim lstParams As New List(Of DbParameter) From {Param("@name", sName), Param("@value", sValue), Param("@dm_guid", Guid.Parse(modGeneral.NullToString(kv.Value("dm_guid")))), Param("@now", UtcNowForDBInsert())}
                Dim iRows = ExecuteNonQuery("UPDATE datamanager_table_states SET value = @value, dm_guid = @dm_guid, updated_at = @now WHERE name = @name", lstParams, sErr, conn, trans)
                If iRows = 0 Then iRows = ExecuteNonQuery("INSERT INTO datamanager_table_states (name, value, dm_guid, created_at, updated_at) VALUES (@name, @value, @dm_guid, @now, @now)", lstParams, sErr, conn, trans)
                If iRows < 0 Then Throw New Exception(sErr)
            End Sub)
        SaveDataManagerSettings(kv.Value)
    End Sub
#End Region

End Module
