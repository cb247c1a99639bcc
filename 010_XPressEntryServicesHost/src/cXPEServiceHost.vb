Imports System.Data.Common
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports XPressEntry

''' <summary>
''' The service side of the server: it opens the program's database, loads its settings, runs
''' the RFID readers (cXPERFID) and saves the activities they report.
''' </summary>
Public Class cXPEServiceHost
    ''' <summary>
    ''' Made once in the constructor; the settings read from it, and Start hands it to the RFID
    ''' readers.
    ''' </summary>
    Private ReadOnly m_db As cDb
    Private m_rfid As cXPERFID

    Public Sub New(sConn As String, iConnType As DB_TYPES)
        ' These globals are set first because other code reads them: SaveEntryActivity passes
        ' g_sConn to InsertRecord, and modDataManagerHost opens its connections with them. Making
        ' a host replaces them for the whole process.
        g_sConn = sConn
        g_iConnType = iConnType
        m_db = New cDb(sConn, cDb.GetDbConnNameType(iConnType))
        ' The program settings are loaded again from this database, replacing g_Settings for every
        ' reader of it, such as the occupancy page's zone label.
        g_Settings = New cProgramSettings(m_db)
    End Sub

    Public ReadOnly Property RFID As cXPERFID
        Get
            ' Nothing until Start runs; Stop does not clear it.
            Return m_rfid
        End Get
    End Property

    ''' <summary>A data manager's sync begins (bRunning) or ends (bUpdate: with its records updated).</summary>
    Public Event SyncStatusChanged(gDataManager As Guid, eSyncType As modXPEModelDataTypes.SyncType, bRunning As Boolean, bUpdate As Boolean)
    ''' <summary>
    ''' RaiseEvent works only inside the declaring class, so modDataManagerHost raises the event
    ''' through this method; handlers run on the caller's thread.
    ''' </summary>
    Public Sub RaiseSyncStatusChanged(gDataManager As Guid, eSyncType As modXPEModelDataTypes.SyncType, bRunning As Boolean, bUpdate As Boolean)
        RaiseEvent SyncStatusChanged(gDataManager, eSyncType, bRunning, bUpdate)
    End Sub

    ''' <summary>Starts the report engine (g_xpr) and the RFID readers of table rfid_readers.</summary>
    Public Sub Start()
        ' The report engine is made before its initialization call; the readers come last and get
        ' Me, so the activities they report are saved through this host.
        g_xpr = New XPressReports.cXPressReports()
        InitializeXPressReportsForXPE(False)
        m_rfid = New cXPERFID(m_db, Me)
        m_rfid.UpdateOrCreateReaderThreadsFromDatabase()
    End Sub

    Public Sub [Stop]()
        ' Stop may run before Start: m_rfid is then Nothing and only the report servers are
        ' stopped.
        If m_rfid IsNot Nothing Then m_rfid.CloseReaderThreads()
        StopXPressReportsServers()
    End Sub

    ''' <summary>
    ''' Saves one entry or exit (table badge_activities). A granted one moves the user into
    ''' iZoneEndID (user_occupancy) and is paired with the entry it ends. The same user at the
    ''' same reader and time is saved once: a repeat returns True with sErr "Duplicate ...".
    ''' act gets the saved activity with its names.
    ''' </summary>
    Public Function SaveEntryActivity(iUserID As Integer, sUserName As String, iBadgeID As Integer, sBadgeNo As String, bGranted As Boolean, iReaderID As Integer,
                                      iDoorID As Integer, dtTimeStamp As DateTime, iZoneStartID As Integer, iZoneEndID As Integer, ByRef act As ActivityData,
                                      sNotes As String, iVehicleID As Integer, iActivityType As Integer, sReaderGPS As String, sReaderGPSNotes As String,
                                      conn As DbConnection, trans As DbTransaction, ByRef sErr As String, sCompany As String, sFullText As String,
                                      sExternalData As String, iPairedActivityID As Integer) As Boolean
        Dim lstCheck As New List(Of DbParameter) From {NewDbParameter("@timestamp", DbType.DateTime, dtTimeStamp),
            NewDbParameter("@user_id", DbType.Int32, iUserID), NewDbParameter("@reader_id", DbType.Int32, iReaderID)}
        ' The check runs on the caller's connection and transaction, so it also sees rows written
        ' earlier in the same transaction, such as an earlier item of one OnActivitiesAdded batch.
        If DoRecordsExist("SELECT id FROM badge_activities WHERE user_id = @user_id AND reader_id = @reader_id AND timestamp = @timestamp LIMIT 1", lstCheck, conn, trans, sErr) Then
            sErr = "Duplicate activity for user " & iUserID & " at reader " & iReaderID
            ' A repeat counts as success, so OnActivitiesAdded, which throws on False, does not
            ' roll back its batch. act is left as passed, and only sErr tells the two cases apart.
            Return True
        End If
        Dim dtNow = UtcNowForDBInsert()
        ' lstFields and lstValues are parallel: the value at index i goes into the field at index
        ' i, so a new column must be added at the same position in both.
        Dim lstFields As New List(Of String) From {"reader_id", "door_id", "user_id", "badge_id", "badge_no", "user_name", "entry_granted", "zone_start_id", "zone_end_id",
                                                   "timestamp", "notes", "reader_gps", "reader_gps_notes", "company", "full_text", "external_data", "created_at", "updated_at"}
        Dim lstValues As New List(Of Object) From {iReaderID, iDoorID, iUserID, iBadgeID, sBadgeNo, sUserName, bGranted, iZoneStartID, iZoneEndID,
                                                   dtTimeStamp, sNotes, sReaderGPS, sReaderGPSNotes, sCompany, sFullText, sExternalData, dtNow, dtNow}
        ' The vehicle and paired ids are added only when positive, so the -1 that ExitUser and
        ' OnActivitiesAdded pass leaves those columns out of the insert.
        If iVehicleID > 0 Then
            lstFields.Add("vehicle_id") : lstValues.Add(iVehicleID)
        End If
        If iPairedActivityID > 0 Then
            lstFields.Add("paired_activity_id") : lstValues.Add(iPairedActivityID)
        End If
        Dim iNewID As Integer = -1
        ' iNewID receives the new row's id, which the pairing call and act use below; a failed
        ' insert returns False with InsertRecord's message in sErr.
        If Not InsertRecord(lstFields, lstValues, "badge_activities", g_sConn, 0, conn, trans, sErr, True, iNewID) Then Return False
        ' Only a granted activity with a user and an end zone moves anyone; a denied one is
        ' recorded but changes no occupancy. Example: ExitUser passes True and the outside zone's
        ' id, so the user is moved outside.
        If bGranted AndAlso iUserID > 0 AndAlso iZoneEndID > 0 Then
            If Not SetUserZone(iUserID, iZoneEndID, iReaderID, dtTimeStamp, conn, trans, sErr) Then Return False
            ' Pairing finds no partner for a first entry; that is no failure of the save.
            Dim sPairErr As String = ""
            ' The pairing result is ignored and its message is dropped.
            ProcessBadgeActivityPairing(iNewID, iUserID, iZoneEndID, bGranted, conn, trans, sPairErr)
        End If
        ' The names are read on the same connection and transaction as the insert. act is only set
        ' on a new save, never on a duplicate.
        act = New BadgeActivityData With {.id = iNewID, .user_id = iUserID, .user_name = sUserName, .badge_no = sBadgeNo, .entry_granted = bGranted, .timestamp = dtTimeStamp,
            .notes = sNotes, .full_text = sFullText,
            .reader_name = NullToString(GetFieldFromID(iReaderID, "readers", "name", "", conn, trans)),
            .door_name = NullToString(GetFieldFromID(iDoorID, "doors", "name", "", conn, trans)),
            .zone_start_name = NullToString(GetFieldFromID(iZoneStartID, "zones", "name", "", conn, trans)),
            .zone_end_name = NullToString(GetFieldFromID(iZoneEndID, "zones", "name", "", conn, trans))}
        Return True
    End Function

    ''' <summary>Puts the user in a zone (table user_occupancy, one row per user id).</summary>
    Private Function SetUserZone(iUserID As Integer, iZoneID As Integer, iReaderID As Integer, dtTimeStamp As DateTime, conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        ' One parameter list serves both the UPDATE and the INSERT; @timestamp fills both the zone
        ' time and the last-seen time.
        Dim lstParams As New List(Of DbParameter) From {
            NewDbParameter("@id", DbType.Int32, iUserID), NewDbParameter("@zone", DbType.Int32, iZoneID), NewDbParameter("@reader", DbType.Int32, iReaderID),
            NewDbParameter("@timestamp", DbType.DateTime, dtTimeStamp), NewDbParameter("@now", DbType.DateTime, UtcNowForDBInsert())}
        ' The update also clears deleted_at, so a user's soft-deleted row is restored, not
        ' duplicated.
        Dim iChanged = ExecuteNonQuery("UPDATE user_occupancy SET current_zone_id = @zone, current_zone_timestamp = @timestamp, last_seen_reader_id = @reader, " &
                                       "last_seen_timestamp = @timestamp, updated_at = @now, deleted_at = NULL WHERE id = @id", lstParams, sErr, conn, trans)
        ' A nonzero count ends here: a positive one is success, and a negative one, an error as
        ' SaveRecords also treats it, is False. Zero means there is no row yet: a user's first
        ' entry updates 0 rows and falls through to the insert.
        If iChanged <> 0 Then Return iChanged > 0
        Return ExecuteNonQuery("INSERT INTO user_occupancy (id, current_zone_id, current_zone_timestamp, last_seen_reader_id, last_seen_timestamp, created_at, updated_at) " &
                               "VALUES (@id, @zone, @timestamp, @reader, @timestamp, @now, @now)", lstParams, sErr, conn, trans) > 0
    End Function

    ''' <summary>
    ''' Saves one muster check-in (table muster_activities) for the muster under way, the latest
    ''' of table musters without date_end; with none it is saved with muster_id NULL.
    ''' </summary>
    Public Function SaveMusterActivity(iReaderID As Integer, iBadgeID As Integer, sBadgeNo As String, dtTimeStamp As DateTime, iUserID As Integer, iDoorID As Integer,
                                       sUserName As String, iZoneStartID As Integer, iZoneEndID As Integer, iMusteringGroupID As Integer, ByRef act As ActivityData,
                                       sMessage As String, conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
        ' Only the latest-started open muster is used; other open musters are ignored.
        Dim rows = GetDataRowsBySQL("SELECT id, muster_site_id FROM musters WHERE date_end IS NULL ORDER BY date_start DESC LIMIT 1", conn, trans, sErr)
        ' iMusterID is an Object so that Nothing reaches the insert as NULL, while the site id
        ' stays -1 when no muster is found.
        Dim iMusterID As Object = Nothing, iMusterSiteID = -1
        If rows IsNot Nothing AndAlso rows.Count > 0 Then
            iMusterID = NullToInteger(rows(0)("id"), -1)
            iMusterSiteID = NullToInteger(rows(0)("muster_site_id"), -1)
        End If
        Dim dtNow = UtcNowForDBInsert()
        Dim iNewID As Integer = -1
        ' entry_granted is always True here, and sMessage is saved in the status column.
        If Not InsertRecord(New List(Of String) From {"muster_id", "muster_site_id", "reader_id", "zone_start_id", "zone_end_id", "entry_granted", "badge_no", "status", "user_id", "user_name", "timestamp", "created_at", "updated_at"},
                            New List(Of Object) From {iMusterID, iMusterSiteID, iReaderID, iZoneStartID, iZoneEndID, True, sBadgeNo, sMessage, iUserID, sUserName, dtTimeStamp, dtNow, dtNow},
                            "muster_activities", g_sConn, 0, conn, trans, sErr, True, iNewID) Then Return False
        ' Unlike SaveEntryActivity, act is a plain ActivityData with no zone names, and sMessage
        ' becomes its notes.
        act = New ActivityData With {.id = iNewID, .user_id = iUserID, .user_name = sUserName, .badge_no = sBadgeNo, .entry_granted = True, .timestamp = dtTimeStamp, .notes = sMessage,
            .reader_name = NullToString(GetFieldFromID(iReaderID, "readers", "name", "", conn, trans)),
            .door_name = NullToString(GetFieldFromID(iDoorID, "doors", "name", "", conn, trans))}
        Return True
    End Function
End Class
