Imports System.Data
Imports System.Data.Common
Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Serialization
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging
Imports DataManagerBase.modDataManagerEnums

Namespace DataManagerBase

    ''' <summary>
    ''' The base of every data manager plug-in. The server (modDataManagerHost) creates the plug-in,
    ''' hands it its settings and the local database, runs its syncs and saves into the local tables
    ''' what it raises: RecordsUpdated / RecordsRemoved carry the table's name and its records.
    ''' </summary>
    Public MustInherit Class cBaseDataManager
        Implements IDataManager

        Public Delegate Sub RaiseUpdated(lst As List(Of BaseData))
        Public Delegate Sub RaiseRemoved(lst As List(Of BaseData))

        ''' <summary>
        ''' Each event carries Me as sender so that a host serving several data managers can tell
        ''' them apart; RecordsUpdated and RecordsRemoved are raised only through RaiseTableUpdated
        ''' and RaiseTableRemoved, which skip empty lists.
        ''' </summary>
        Public Event LoggedEvent(sender As cBaseDataManager, sMsg As String, eType As LOG_TYPE)
        Public Event RecordsUpdated(sender As cBaseDataManager, sTable As String, lst As List(Of BaseData))
        Public Event RecordsRemoved(sender As cBaseDataManager, sTable As String, lst As List(Of BaseData))
        Public Event ActivitiesAdded(sender As cBaseDataManager, lst As List(Of BaseData))
        Public Event UsersLastZoneUpdated(sender As cBaseDataManager, lst As List(Of BaseData), bUpdateLastSeenOnly As Boolean)
        ''' <summary>
        ''' Raised by RaiseTableStateChangedFromDataManager after the new value has already been
        ''' written into m_htSettings.
        ''' </summary>
        Public Event TableStateChanged(sender As cBaseDataManager, sName As String, oValue As Object)

        ''' <summary>The local (XPressEntry) database.</summary>
        Protected g_dbConn As cDb
        ''' <summary>This data manager's entry of g_Settings.DataManagerSettingsList.</summary>
        Protected m_htSettings As Hashtable
        ''' <summary>
        ''' Flags set by SetSettings from the settings keys; when a key is absent, SetSettings
        ''' leaves the field at its current value (False unless set earlier).
        ''' </summary>
        Protected m_bActivitiesFromDM As Boolean
        Protected m_bEnableMSMQ As Boolean
        Protected m_bDeleteSoftwareEvents As Boolean
        Protected m_bDownloadPictures As Boolean
        ''' <summary>
        ''' Defaults used when the settings lack the key; ProcessSoftwareEvents stops selecting an
        ''' event once its retry_count reaches m_iSoftwareRetryCount.
        ''' </summary>
        Protected m_iSoftwareRetryCount As Integer = 3
        Protected m_iDaysBetweenSoftwareEventCleanup As Integer = 7

#Region "Settings and status"
        ''' <summary>Keeps the settings and the database; reads the settings every data manager shares.</summary>
        Public Overridable Sub SetSettings(ht As Hashtable, dbConn As cDb) Implements IDataManager.SetSettings
            ' The Hashtable is kept by reference, not copied, so
            ' RaiseTableStateChangedFromDataManager writes its states into the very settings entry
            ' the caller passed in.
            m_htSettings = ht
            g_dbConn = dbConn
            ' Every key is optional, and a missing key leaves the field as it was. An override
            ' must call MyBase.SetSettings, or g_dbConn stays Nothing and ProcessSoftwareEvents
            ' does nothing.
            If ht.ContainsKey("get_activities") Then m_bActivitiesFromDM = modGeneral.NullToBoolean(ht("get_activities"))
            If ht.ContainsKey("enable_msmq") Then m_bEnableMSMQ = modGeneral.NullToBoolean(ht("enable_msmq"))
            If ht.ContainsKey("delete_software_events_upon_processing") Then m_bDeleteSoftwareEvents = modGeneral.NullToBoolean(ht("delete_software_events_upon_processing"))
            If ht.ContainsKey("download_pictures") Then m_bDownloadPictures = modGeneral.NullToBoolean(ht("download_pictures"))
            ' The field's current value is passed as NullToInteger's second argument; e.g. with no
            ' "software_event_retry_count" key the count simply stays 3.
            If ht.ContainsKey("software_event_retry_count") Then m_iSoftwareRetryCount = modGeneral.NullToInteger(ht("software_event_retry_count"), m_iSoftwareRetryCount)
            If ht.ContainsKey("days_between_software_event_cleanup") Then m_iDaysBetweenSoftwareEventCleanup = modGeneral.NullToInteger(ht("days_between_software_event_cleanup"), m_iDaysBetweenSoftwareEventCleanup)
        End Sub

        ''' <summary>
        ''' GetStatus reports through its return value, with the reason in sErr.
        ''' </summary>
        Public MustOverride Function GetStatus(ByRef sErr As String) As Boolean Implements IDataManager.GetStatus
        ''' <summary>
        ''' Its ToString feeds every log text here, the external-id prefix and the message queue
        ''' path, so it has to stay stable for a given plug-in.
        ''' </summary>
        Public MustOverride Function GetDataManagerType() As DATAMANAGER_TYPE Implements IDataManager.GetDataManagerType

        ''' <summary>The fields of a list that the settings dialog can map; none unless the plug-in says.</summary>
        Public Overridable Function GetTableDataFields(iList As LISTS) As List(Of String) Implements IDataManager.GetTableDataFields
            ' A new empty list on each call, so callers may change it freely.
            Return New List(Of String)
        End Function

        Public Overridable Function ShowSettingsForm() As DialogResult Implements IDataManager.ShowSettingsForm
            ' DialogResult.None tells the caller that this plug-in has no settings form.
            Return DialogResult.None
        End Function
#End Region

#Region "Syncs"
        Public Overridable Function UpdateTables(sender As Object) As Boolean Implements IDataManager.UpdateTables
            ' A plug-in that lacks this sync logs at INFO and returns True, so the server counts
            ' the sync as succeeded rather than failed; the same holds for the next three syncs.
            RaiseLoggedEvent("Full sync not supported by " & GetDataManagerType().ToString(), LOG_TYPE.INFO)
            Return True
        End Function

        Public Overridable Function UpdatePartialTables(sender As Object) As Boolean Implements IDataManager.UpdatePartialTables
            RaiseLoggedEvent("Partial sync not supported by " & GetDataManagerType().ToString(), LOG_TYPE.INFO)
            Return True
        End Function

        Public Overridable Function UpdateActivities(sender As Object) As Boolean Implements IDataManager.UpdateActivities
            RaiseLoggedEvent("Activity sync not supported by " & GetDataManagerType().ToString(), LOG_TYPE.INFO)
            Return True
        End Function

        Public Overridable Function UpdateOccupancy(sender As Object) As Boolean Implements IDataManager.UpdateOccupancy
            RaiseLoggedEvent("Occupancy sync not supported by " & GetDataManagerType().ToString(), LOG_TYPE.INFO)
            Return True
        End Function

        Public Overridable Function UpdateSingleTable(sender As Object, listName As LISTS, bPartial As Boolean, ByRef sErr As String, Optional ByRef oPreviousSyncData As Object = Nothing) As Boolean Implements IDataManager.UpdateSingleTable
            ' Unlike the other syncs, the default fails: it returns False and the reason is in
            ' sErr.
            sErr = "Single table sync not supported by " & GetDataManagerType().ToString()
            Return False
        End Function

        ''' <summary>Hands one XPressEntry activity to the access-control system; nothing is sent unless the plug-in does.</summary>
        Public Overridable Function AddActivity(obj As ActivityData, sender As Object, ByRef sErr As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As ACTIVITY_RESULT Implements IDataManager.AddActivity
            ' ACTIVITY_NONE tells the caller that no access-control system took the activity.
            Return ACTIVITY_RESULT.ACTIVITY_NONE
        End Function

        Public Overridable Sub StartWatchingTables() Implements IDataManager.StartWatchingTables
            ' The default only logs at DEBUG; a plug-in that watches for changes overrides both
            ' Start and Stop.
            RaiseLoggedEvent("Watching tables of " & GetDataManagerType().ToString(), LOG_TYPE.DEBUG)
        End Sub

        Public Overridable Sub StopWatchingTables() Implements IDataManager.StopWatchingTables
            RaiseLoggedEvent("Stopped watching tables of " & GetDataManagerType().ToString(), LOG_TYPE.DEBUG)
        End Sub
#End Region

#Region "Raised to the server"
        ''' <summary>
        ''' Public so that the Shared password helpers and other code holding a data manager can log
        ''' through it.
        ''' </summary>
        Public Sub RaiseLoggedEvent(sMsg As String, Optional eType As LOG_TYPE = LOG_TYPE.INFO)
            RaiseEvent LoggedEvent(Me, sMsg, eType)
        End Sub

        Protected Sub RaiseTableUpdated(sTable As String, lst As List(Of BaseData))
            ' A list that is Nothing or empty raises nothing, so handlers never get empty batches;
            ' every Raise... method below relies on this guard.
            If lst IsNot Nothing AndAlso lst.Count > 0 Then RaiseEvent RecordsUpdated(Me, sTable, lst)
        End Sub

        Protected Sub RaiseTableRemoved(sTable As String, lst As List(Of BaseData))
            If lst IsNot Nothing AndAlso lst.Count > 0 Then RaiseEvent RecordsRemoved(Me, sTable, lst)
        End Sub

        Public Sub RaiseGroupsUpdated(lst As List(Of BaseData))
            ' The strings passed here are the local table names the host saves into;
            ' ProcessSoftwareEvents instead builds them from LISTS names, so the two have to
            ' agree.
            RaiseTableUpdated("groups", lst)
        End Sub
        Public Sub RaiseGroupsRemoved(lst As List(Of BaseData))
            RaiseTableRemoved("groups", lst)
        End Sub
        Public Sub RaiseReadersUpdated(lst As List(Of BaseData))
            RaiseTableUpdated("readers", lst)
        End Sub
        Public Sub RaiseReadersRemoved(lst As List(Of BaseData))
            RaiseTableRemoved("readers", lst)
        End Sub
        Public Sub RaiseZonesUpdated(lst As List(Of BaseData))
            RaiseTableUpdated("zones", lst)
        End Sub
        Public Sub RaiseZonesRemoved(lst As List(Of BaseData))
            RaiseTableRemoved("zones", lst)
        End Sub
        Public Sub RaiseDoorsUpdated(lst As List(Of BaseData))
            RaiseTableUpdated("doors", lst)
        End Sub
        Public Sub RaiseDoorsRemoved(lst As List(Of BaseData))
            RaiseTableRemoved("doors", lst)
        End Sub
        Public Sub RaiseBadgesUpdated(lst As List(Of BaseData))
            RaiseTableUpdated("badges", lst)
        End Sub
        Public Sub RaiseBadgesRemoved(lst As List(Of BaseData))
            RaiseTableRemoved("badges", lst)
        End Sub
        ''' <param name="oCustomFields">Not read: the users' custom fields travel in UserData.htCustomFields.</param>
        Public Sub RaiseUsersUpdated(lst As List(Of BaseData), Optional oCustomFields As Object = Nothing)
            RaiseTableUpdated("users", lst)
        End Sub
        Public Sub RaiseUsersRemoved(lst As List(Of BaseData))
            RaiseTableRemoved("users", lst)
        End Sub
        Public Sub RaisePicturesUpdated(lst As List(Of BaseData))
            RaiseTableUpdated("pictures", lst)
        End Sub
        Public Sub RaisePicturesRemoved(lst As List(Of BaseData))
            RaiseTableRemoved("pictures", lst)
        End Sub
        Public Sub RaiseGroupsUsersUpdated(lst As List(Of BaseData))
            RaiseTableUpdated("groups_users", lst)
        End Sub
        Public Sub RaiseGroupsUsersRemoved(lst As List(Of BaseData))
            RaiseTableRemoved("groups_users", lst)
        End Sub
        Public Sub RaiseGroupsReadersUpdated(lst As List(Of BaseData))
            RaiseTableUpdated("groups_readers", lst)
        End Sub
        Public Sub RaiseGroupsReadersRemoved(lst As List(Of BaseData))
            RaiseTableRemoved("groups_readers", lst)
        End Sub
        Public Sub RaiseGroupsZonesUpdated(lst As List(Of BaseData))
            RaiseTableUpdated("groups_zones", lst)
        End Sub
        Public Sub RaiseGroupsZonesRemoved(lst As List(Of BaseData))
            RaiseTableRemoved("groups_zones", lst)
        End Sub
        Public Sub RaiseTimezonesUpdated(lst As List(Of BaseData))
            RaiseTableUpdated("timezones", lst)
        End Sub
        Public Sub RaiseTimezonesRemoved(lst As List(Of BaseData))
            RaiseTableRemoved("timezones", lst)
        End Sub
        Public Sub RaiseTimezoneIntervalsUpdated(lst As List(Of BaseData))
            RaiseTableUpdated("timezone_intervals", lst)
        End Sub
        Public Sub RaiseTimezoneIntervalsRemoved(lst As List(Of BaseData))
            RaiseTableRemoved("timezone_intervals", lst)
        End Sub
        Public Sub RaiseCompaniesUpdated(lst As List(Of BaseData))
            RaiseTableUpdated("companies", lst)
        End Sub
        Public Sub RaiseCompaniesRemoved(lst As List(Of BaseData))
            RaiseTableRemoved("companies", lst)
        End Sub

        ''' <summary>Activities of the access-control system (BadgeActivityData), for table badge_activities.</summary>
        Public Sub RaiseActivitiesAdded(lst As List(Of BaseData))
            ' The same guard as RaiseTableUpdated: nothing is raised for Nothing or an empty list.
            If lst IsNot Nothing AndAlso lst.Count > 0 Then RaiseEvent ActivitiesAdded(Me, lst)
        End Sub

        ''' <summary>The zones users were last seen in (UserLastZoneData), for table user_occupancy.</summary>
        Public Sub RaiseUsersLastZoneUpdated(lst As List(Of BaseData), bUpdateLastSeenOnly As Boolean)
            ' bUpdateLastSeenOnly is passed through untouched for the handler to act on.
            If lst IsNot Nothing AndAlso lst.Count > 0 Then RaiseEvent UsersLastZoneUpdated(Me, lst, bUpdateLastSeenOnly)
        End Sub

        ''' <summary>A sync state (e.g. the last-modified mark of a table), kept in the settings and table datamanager_table_states.</summary>
        Public Sub RaiseTableStateChangedFromDataManager(sName As String, oValue As Object)
            ' The value is stored before the event is raised, so a handler that reads the settings
            ' already sees it; the step is skipped when SetSettings has not yet run.
            If m_htSettings IsNot Nothing Then m_htSettings(sName) = oValue
            RaiseEvent TableStateChanged(Me, sName, oValue)
        End Sub
#End Region

#Region "External ids"
        ''' <summary>The prefix of this data manager's external ids, e.g. "GENETEC_", so that records of several data managers do not mix.</summary>
        Public Function GetExternalIDPrefix() As String
            ' Built from the enum member's name, so external ids stored under one name no longer
            ' carry this prefix if that name changes.
            Return GetDataManagerType().ToString() & "_"
        End Function

        ''' <summary>An external id without this data manager's prefix.</summary>
        Public Function RemoveDMPrefix(sExternalID As String) As String
            Dim sPrefix = GetExternalIDPrefix()
            ' The match ignores case; e.g. with prefix "GENETEC_", "genetec_42" gives "42".
            ' Nothing, or an id without the prefix, comes back as it was passed.
            If sExternalID IsNot Nothing AndAlso sExternalID.StartsWith(sPrefix, StringComparison.OrdinalIgnoreCase) Then Return sExternalID.Substring(sPrefix.Length)
            Return sExternalID
        End Function

        ''' <summary>
        ''' The records of sTable that are not deleted and not in lstCurrent (by external_id): what
        ''' the access-control system no longer holds. With bOnlyThisDataManager only the records of
        ''' this data manager's prefix count.
        ''' </summary>
        Public Function GetDeletedRecords(sTable As String, lstCurrent As List(Of BaseData), bOnlyThisDataManager As Boolean, Optional conn As DbConnection = Nothing) As List(Of BaseData)
            Dim lstDeleted As New List(Of BaseData)
            ' Current external ids are compared without regard to case, duplicates collapse into
            ' one entry, and Nothing entries are skipped. A lstCurrent of Nothing makes every
            ' stored live record count as deleted.
            Dim hsCurrent As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            If lstCurrent IsNot Nothing Then
                For Each d In lstCurrent
                    If d IsNot Nothing Then hsCurrent.Add(d.external_id)
                Next
            End If
            ' The LIKE pattern is the prefix followed by "%" with bOnlyThisDataManager, e.g.
            ' "GENETEC_%". Otherwise it is just "%", which matches every non-null external_id.
            Dim lstParams As New List(Of DbParameter) From {modDatabase.NewDbParameter("@prefix", DbType.String, If(bOnlyThisDataManager, GetExternalIDPrefix(), "") & "%")}
            Dim sErr As String = ""
            ' sTable goes into the SQL text as it is, not as a parameter, so callers pass a fixed
            ' table name. Only live rows (deleted_at IS NULL) with a non-blank external_id are
            ' read.
            Dim rows = WithConnection(conn, Function(c) modDatabase.GetDataRowsBySQL("SELECT id, external_id FROM " & sTable & " WHERE deleted_at IS NULL AND external_id LIKE @prefix AND external_id <> ''", lstParams, c, Nothing, sErr))
            If rows Is Nothing Then
                RaiseLoggedEvent("Unable to read " & sTable & " for deleted records: " & sErr, LOG_TYPE.ERR)
                ' When the read fails, the error is logged and an empty list is returned, so the
                ' caller removes nothing rather than everything.
                Return lstDeleted
            End If
            For Each dr As DataRow In rows
                Dim sExt = modGeneral.NullToString(dr("external_id"))
                ' Only id and external_id are filled; -1 is NullToInteger's fallback for id.
                If Not hsCurrent.Contains(sExt) Then lstDeleted.Add(New BaseData() With {.id = modGeneral.NullToInteger(dr("id"), -1), .external_id = sExt})
            Next
            Return lstDeleted
        End Function

        ''' <summary>
        ''' A connection passed in is used as it is and is neither opened nor closed here. Otherwise
        ''' a new one is opened and disposed once fn returns, so fn's result must not need that
        ''' connection afterwards.
        ''' </summary>
        Private Function WithConnection(Of T)(conn As DbConnection, fn As Func(Of DbConnection, T)) As T
            If conn IsNot Nothing Then Return fn(conn)
            Using c = g_dbConn.CreateDbConnection()
                c.Open()
                Return fn(c)
            End Using
        End Function
#End Region

#Region "Custom fields"
        ''' <summary>The UDF number of a mapping text such as "Department (UDF3)": "3"; "" when it names none.</summary>
        Public Function ParseUDFText(sText As String) As String
            ' Only the first "(UDFn)" counts; IgnoreCase and \s* also accept e.g. "(udf 12)",
            ' which gives "12". A sText of Nothing is treated as "" and yields "".
            Dim m = Text.RegularExpressions.Regex.Match(If(sText, ""), "\(UDF\s*(\d+)\)", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Return If(m.Success, m.Groups(1).Value, "")
        End Function

        ''' <summary>Sets the public field or property sField of obj (of type t) to sValue, converted to its type.</summary>
        Public Sub SetUserCustomField(t As Type, obj As Object, sField As String, sValue As String)
            ' IgnoreCase lets a mapping name such as "FirstName" find a member "firstname"; a
            ' field of that name is tried before a property.
            Const flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase
            Try
                Dim fi = t.GetField(sField, flags)
                If fi IsNot Nothing Then
                    ' Convert.ChangeType converts the text to the member's type; e.g. "12" to an
                    ' Integer field gives 12, while "abc" throws and the Catch below logs a WARN
                    ' and leaves obj unchanged.
                    fi.SetValue(obj, Convert.ChangeType(sValue, fi.FieldType))
                    Return
                End If
                Dim pi = t.GetProperty(sField, flags)
                ' A property that is missing or read-only is logged as a WARN instead of throwing.
                If pi IsNot Nothing AndAlso pi.CanWrite Then pi.SetValue(obj, Convert.ChangeType(sValue, pi.PropertyType)) Else RaiseLoggedEvent("No field " & sField & " in " & t.Name, LOG_TYPE.WARN)
            Catch ex As Exception
                RaiseLoggedEvent("Unable to set " & sField & " of " & t.Name & " to " & sValue & ": " & ex.Message, LOG_TYPE.WARN)
            End Try
        End Sub
#End Region

#Region "Passwords"
        ''' <summary>A password as the settings store it: with bProtect, protected for this machine (DPAPI) in Base64; else as typed.</summary>
        Public Shared Function SavePasswordField(bProtect As Boolean, sPassword As String, dm As cBaseDataManager) As String
            ' Nothing or "" comes back unchanged even with bProtect, so an empty password stays
            ' empty.
            If Not bProtect OrElse String.IsNullOrEmpty(sPassword) Then Return sPassword
            Try
                ' LocalMachine scope ties the bytes to this machine: settings copied to another
                ' machine cannot be unprotected there, and LoadPasswordField returns "".
                Return Convert.ToBase64String(ProtectedData.Protect(Text.Encoding.UTF8.GetBytes(sPassword), Nothing, DataProtectionScope.LocalMachine))
            Catch ex As Exception
                dm?.RaiseLoggedEvent("Unable to protect the password: " & ex.Message, LOG_TYPE.ERR)
                ' On failure the stored value becomes "". dm may be Nothing, and then nothing is
                ' logged.
                Return ""
            End Try
        End Function

        ''' <summary>The password of a stored setting: with bProtect, unprotected; else as stored.</summary>
        Public Shared Function LoadPasswordField(bProtect As Boolean, sStored As String, dm As cBaseDataManager) As String
            If Not bProtect OrElse String.IsNullOrEmpty(sStored) Then Return sStored
            Try
                ' Reverses SavePasswordField: Base64, then DPAPI, then UTF-8. A value saved
                ' without protection but loaded with bProtect fails here and yields "".
                Return Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(sStored), Nothing, DataProtectionScope.LocalMachine))
            Catch ex As Exception
                dm?.RaiseLoggedEvent("Unable to read the protected password: " & ex.Message, LOG_TYPE.ERR)
                Return ""
            End Try
        End Function
#End Region

#Region "Software events"
        ''' <summary>The text of a software event as table software_event_queue or the message queue keeps it (XML).</summary>
        Public Overridable Function SerializeSoftwareEventObject(obj As Object) As String
            ' XmlSerializer works on obj's runtime type, so the XML root is named after that class
            ' unless attributes say otherwise; DeserializeSoftwareEventObject depends on this to
            ' find the class again.
            Using sw As New StringWriter()
                Dim xs As New XmlSerializer(obj.GetType())
                xs.Serialize(sw, obj)
                Return sw.ToString()
            End Using
        End Function

        ''' <summary>The object of a serialized software event: its class is found by the XML root's name in the plug-in or this library.</summary>
        Public Function DeserializeSoftwareEventObject(sData As String) As Object
            Try
                Dim doc As New XmlDocument()
                doc.LoadXml(sData)
                Dim sName = doc.DocumentElement.LocalName
                ' Searched in order: the plug-in's assembly, this library, then the models'
                ' assembly; the first type whose simple Name equals the root name wins, whatever
                ' its namespace.
                For Each asm In {Me.GetType().Assembly, GetType(cBaseDataManager).Assembly, GetType(BaseData).Assembly}
                    Dim t = asm.GetTypes().FirstOrDefault(Function(x) x.Name = sName)
                    If t IsNot Nothing Then
                        Using sr As New StringReader(sData)
                            Return New XmlSerializer(t).Deserialize(sr)
                        End Using
                    End If
                Next
                ' An unknown root name is logged and falls through to return Nothing.
                RaiseLoggedEvent("Unknown software event type " & sName, LOG_TYPE.ERR)
            Catch ex As Exception
                RaiseLoggedEvent("ERROR DESERIALIZING: " & modGeneral.GetExceptionText(ex), LOG_TYPE.ERR)
            End Try
            ' Nothing on any failure, including malformed XML or a type that cannot be loaded;
            ' ProcessSoftwareEvents then hands Nothing to ProcessSoftwareEvent.
            Return Nothing
        End Function

        ''' <summary>The readable text of a stored software event.</summary>
        Protected Overridable Function GetDeserializedObjectEventText(sData As String) As String
            ' Gives "" when the text cannot be deserialized, instead of throwing.
            Dim obj = DeserializeSoftwareEventObject(sData)
            Return If(obj Is Nothing, "", obj.ToString())
        End Function

        ''' <summary>Queues a software event in table software_event_queue: type = the list, external_id = sKey, processed later by ProcessSoftwareEvents.</summary>
        Public Function InsertSoftwareEventObjectIntoDatabase(obj As Object, lType As LISTS, bRemoveEvent As Boolean, ByRef sErr As String, sKey As String, bLogErrors As Boolean) As Boolean
            ' created_at and updated_at get the same timestamp.
            Dim dtNow = modDatabase.UtcNowForDBInsert()
            Dim lstFields As New List(Of String) From {"external_id", "type", "serialized_data", "processed", "retry_count", "remove_event", "created_at", "updated_at"}
            ' type is stored as the LISTS value's integer in text, which ProcessSoftwareEvents
            ' casts back to LISTS. processed = False and retry_count = 0 make the row eligible for
            ' the next ProcessSoftwareEvents pass.
            Dim lstValues As New List(Of Object) From {sKey, CInt(lType).ToString(), SerializeSoftwareEventObject(obj), False, 0, bRemoveEvent, dtNow, dtNow}
            Dim sLocalErr As String = ""
            ' Passing Nothing makes WithConnection open its own connection, so the insert is not
            ' part of any transaction the caller has open.
            Dim bRet = WithConnection(Nothing, Function(c) modDatabase.InsertRecord(lstFields, lstValues, "software_event_queue", "", 0, c, Nothing, sLocalErr))
            If Not bRet Then
                ' sErr is written only on failure; on success it keeps whatever the caller had in
                ' it.
                sErr = sLocalErr
                If bLogErrors Then RaiseLoggedEvent("Unable to queue software event: " & sErr, LOG_TYPE.ERR)
            End If
            Return bRet
        End Function

        ''' <summary>The message queue (MSMQ) of this data manager's software events.</summary>
        Protected Overridable Function GetMessageQueuePath() As String
            ' A private queue on the local machine, named after the data manager type in lower
            ' case.
            Return ".\private$\xpressentry_" & GetDataManagerType().ToString().ToLowerInvariant()
        End Function

        ''' <summary>Sends a software event to the message queue (when m_bEnableMSMQ); the text is SerializeSoftwareEventObject's.</summary>
        Public Function InsertSoftwareEventObjectIntoMessageQueue(obj As Object, ByRef sErr As String, bLogErrors As Boolean) As Boolean
            ' A single event goes through the list version, so both share the same queue creation
            ' and error handling.
            Return InsertSoftwareEventObjectsIntoMessageQueue(New List(Of Object) From {obj}, sErr, bLogErrors)
        End Function

        Public Function InsertSoftwareEventObjectsIntoMessageQueue(Of T)(lst As List(Of T), ByRef sErr As String, bLogErrors As Boolean) As Boolean
            Try
                Dim sPath = GetMessageQueuePath()
                ' The queue is created on first use; any failure here or while sending is caught
                ' below and returns False.
                If Not Messaging.MessageQueue.Exists(sPath) Then Messaging.MessageQueue.Create(sPath)
                Using mq As New Messaging.MessageQueue(sPath)
                    For Each obj In lst
                        ' Messages are sent one at a time, so a failure midway leaves the earlier
                        ' ones in the queue even though the method returns False.
                        mq.Send(SerializeSoftwareEventObject(obj))
                    Next
                End Using
                Return True
            Catch ex As Exception
                sErr = ex.Message
                If bLogErrors Then RaiseLoggedEvent("Unable to queue software event: " & sErr, LOG_TYPE.ERR)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Works off table software_event_queue: each unprocessed event below the retry count goes to
        ''' ProcessSoftwareEvent, and the records it returns are raised for the event's table. A
        ''' processed event is marked (or deleted with m_bDeleteSoftwareEvents); a failed one counts a retry.
        ''' </summary>
        Public Overridable Sub ProcessSoftwareEvents() Implements IDataManager.ProcessSoftwareEvents
            ' Returns quietly when SetSettings has not yet supplied the database.
            If g_dbConn Is Nothing Then Return
            Dim sErr As String = ""
            Using conn = g_dbConn.CreateDbConnection()
                conn.Open()
                ' ORDER BY id works off events in the order they were queued, and a NULL
                ' retry_count counts as untried. With a retry count of 3, an event that has failed
                ' 3 times is no longer selected but stays in the table.
                Dim dt = modDatabase.GetDataTableBySQL("SELECT id, type, serialized_data, remove_event FROM software_event_queue WHERE processed = 0 AND (retry_count IS NULL OR retry_count < @retry) ORDER BY id",
                                                       New List(Of DbParameter) From {modDatabase.NewDbParameter("@retry", DbType.Int32, m_iSoftwareRetryCount)}, conn, Nothing, sErr)
                If dt Is Nothing Then
                    RaiseLoggedEvent("Unable to read software events: " & sErr, LOG_TYPE.ERR)
                    Return
                End If
                For Each dr As DataRow In dt.Rows
                    ' A missing type is cast as -1, which lies outside the users..companies range
                    ' below, so nothing is raised for it.
                    Dim lType As LISTS = CType(modGeneral.NullToInteger(dr("type"), -1), LISTS)
                    Dim bRemove = modGeneral.NullToBoolean(dr("remove_event"))
                    Dim lst As New List(Of BaseData)
                    Dim sEventErr As String = ""
                    Dim bOK As Boolean
                    ' An exception thrown while processing counts as a failure: bOK stays False
                    ' and its text becomes the stored last_error.
                    Try
                        bOK = ProcessSoftwareEvent(DeserializeSoftwareEventObject(modGeneral.NullToString(dr("serialized_data"))), lType, lst, bRemove, sEventErr)
                    Catch ex As Exception
                        sEventErr = modGeneral.GetExceptionText(ex)
                    End Try
                    ' Relies on the LISTS members from users to companies being contiguous, and on
                    ' their names matching the local table names, e.g. LISTS.users gives "users".
                    If bOK AndAlso lType >= LISTS.users AndAlso lType <= LISTS.companies Then
                        ' remove_event chooses between the removed and updated events; an empty
                        ' lst raises neither.
                        If bRemove Then RaiseTableRemoved(lType.ToString(), lst) Else RaiseTableUpdated(lType.ToString(), lst)
                    End If
                    Dim lstParams As New List(Of DbParameter) From {modDatabase.NewDbParameter("@id", DbType.Int32, dr("id")),
                        modDatabase.NewDbParameter("@err", DbType.String, sEventErr), modDatabase.NewDbParameter("@now", DbType.DateTime, modDatabase.UtcNowForDBInsert())}
                    ' A failure adds one retry (COALESCE counts NULL as 0) and stores the error. A
                    ' success is deleted or marked processed, so it is never picked up again.
                    Dim sSQL = If(Not bOK, "UPDATE software_event_queue SET retry_count = COALESCE(retry_count, 0) + 1, last_error = @err, updated_at = @now WHERE id = @id",
                               If(m_bDeleteSoftwareEvents, "DELETE FROM software_event_queue WHERE id = @id", "UPDATE software_event_queue SET processed = 1, updated_at = @now WHERE id = @id"))
                    ' Each row's update runs on the same open connection; dt already holds the
                    ' selected rows, so changing the table does not disturb the loop.
                    modDatabase.ExecuteNonQuery(sSQL, lstParams, sErr, conn)
                    If Not bOK Then RaiseLoggedEvent("Software event " & CStr(dr("id")) & " failed: " & sEventErr, LOG_TYPE.WARN)
                Next
            End Using
        End Sub

        ''' <summary>Turns one software event into the records of lType (lBaseData); the plug-in knows how.</summary>
        Public Overridable Function ProcessSoftwareEvent(obj As Object, lType As LISTS, ByRef lBaseData As List(Of BaseData), bRemoveEvent As Boolean, ByRef sErr As String) As Boolean
            ' With this default every queued event fails, so its retry_count climbs by one each
            ' pass; with a retry count of 3 it is dropped from selection after three passes.
            sErr = "Software events not supported by " & GetDataManagerType().ToString()
            Return False
        End Function

        ''' <summary>Turns one event taken off the message queue into records (lst); the plug-in knows how.</summary>
        Public Overridable Function ProcessMessageQueueSoftwareEventList(obj As Object, ByRef lst As List(Of BaseData), conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean
            ' The same default as ProcessSoftwareEvent: False, with the reason in sErr.
            sErr = "Message queue events not supported by " & GetDataManagerType().ToString()
            Return False
        End Function
#End Region

    End Class

End Namespace
