' Drains the software event queue table in small batches: each stored XML payload is turned back
' into a typed event object, handed to ProcessSoftwareEvent, and the outcome is written back to
' the same table. ProcessSoftwareEvent wraps ProcessLocalSoftwareEvent in its own connection and
' transaction for each event. The bookkeeping updates for a whole batch share a second transaction
' that is committed at the end. Writing XML uses XmlSerializer instances cached per runtime type
' in htSerializers, while reading picks the concrete event class from the row's type column.
' Successful rows are either deleted or marked processed with their mapped results, and failed
' rows get a higher retry count and their last error until the retry limit keeps them out of later
' queries.
Imports DataManagerBase
Imports System.Data.Common
Imports System.IO
Imports System.IO.Ports
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports Ralvaria.Utilities
Imports XPressEntryEventNS
Imports System.Messaging
Imports Genetec.Sdk.Entities.Cardholders
Imports Genetec.Sdk.Queries
Imports System.Collections.Generic
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Web.Script.Serialization
Imports Genetec.Sdk
Imports Genetec.Sdk.Enumerations
Imports Genetec.Sdk.Security
Imports Genetec.Sdk.Session
Imports Genetec.Sdk.Workflows

Partial Public Class GenetecDataManager
    Inherits DataManagerBase.cBaseDataManager

#Region "Variable Declarations"
#End Region

#Region "Public Subs /  Functions"
    ''' <summary>
    ''' Runs only when MSMQ is disabled; when it is enabled, this override does nothing and returns.
    ''' </summary>
    Public Overrides Sub ProcessSoftwareEvents()
        If m_bEnableMSMQ = False Then            'if we are not using MSMQ then get the Software events from the data table
            ' The Static flag persists across calls on this instance, so a call made while a batch
            ' is still running returns at once instead of processing the same rows twice.
            Static bInFunction As Boolean = False
            If bInFunction = False Then
                bInFunction = True
                If g_dbConn Is Nothing Then
                    ' The flag must be cleared before the early exit, or every later call would be
                    ' skipped.
                    bInFunction = False
                    Exit Sub
                End If

                Dim sErr As String = ""
                Dim conn As DbConnection = Nothing
                Dim trans As DbTransaction = Nothing
                Try
                    Dim htSuccessIDs As New Hashtable
                    Dim htFailedIDs As New Hashtable
                    ' Selects at most ten unprocessed rows, oldest id first, skipping rows whose
                    ' retry_count has reached the limit. For example, with a limit of 3, a row at
                    ' retry_count 3 is never selected again.
                    Dim sSql As String = String.Format("SELECT * FROM software_event_queue WHERE processed = 0 AND (retry_count IS NULL OR retry_count < {0}) ORDER BY id ASC LIMIT 10", m_iSoftwareRetryCount)
                    Dim dt As DataTable = g_dbConn.GetDataTableBySQL(sSql, Nothing, Nothing, "")
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            sErr = ""
                            Dim obj As Object = Nothing
                            ' Any exception from reading the columns or deserializing is caught
                            ' here, so one bad row cannot stop the rest of the batch. The message
                            ' is kept in sErr for the failure record.
                            Try
                                Dim iType As modDataManagerEnums.LISTS = NullToInteger(dr("type"), -1)
                                Dim sData As String = NullToString(dr("serialized_data"), "")
                                obj = DeserializeSoftwareEventObjectWithType(sData, iType)
                            Catch ex As Exception
                                sErr = ex.Message
                            End Try

                            ' The type is read a second time as a string, so a null or empty type
                            ' leaves lType at 0. The deserializer above received -1 for the same
                            ' row and fell back to the generic entity class.
                            Dim sType As String = NullToString(dr("type"), "")
                            Dim lType As modDataManagerEnums.LISTS
                            If sType <> "" Then
                                lType = CInt(sType)
                            End If
                            If obj IsNot Nothing Then
                                Dim lBaseData As New List(Of Ralvaria.Models.BaseData)
                                ' On success, the mapped BaseData list is stored under the row id
                                ' for the bookkeeping pass. Because the Hashtable is keyed by id,
                                ' a null id becomes -1 and would overwrite any other -1 entry.
                                If ProcessSoftwareEvent(obj, lType, lBaseData, NullToBoolean(dr("remove_event")), sErr) Then
                                    htSuccessIDs(NullToInteger(dr("id"), -1)) = lBaseData
                                    RaiseSoftwareEventRecords(lBaseData)
                                Else
                                    Dim iRetryCount As Integer = NullToInteger(dr("retry_count"), 0)
                                    ' The incremented count is kept in memory and written later. A
                                    ' null retry_count becomes 0, so the stored value is 1.
                                    Dim kvEvent = New KeyValuePair(Of Integer, String)(iRetryCount + 1, sErr)
                                    htFailedIDs(NullToInteger(dr("id"), -1)) = kvEvent
                                End If
                            Else
                                Dim iRetryCount As Integer = NullToInteger(dr("retry_count"), 0)
                                ' A row that could not be deserialized counts as a failed attempt
                                ' just like a processing failure, and the context is prefixed to
                                ' any captured message.
                                sErr = $"Failed to Deserialize ManagementBaseObject.{vbCrLf}{sErr}"
                                Dim kvEvent = New KeyValuePair(Of Integer, String)(iRetryCount + 1, sErr)
                                htFailedIDs(NullToInteger(dr("id"), -1)) = kvEvent

                            End If
                        Next
                        ' The bookkeeping connection opens only after every event in the batch has
                        ' been handled. Each event's own data changes were already committed in
                        ' ProcessSoftwareEvent, so rolling back here cannot undo them.
                        conn = g_dbConn.CreateDbConnection("")
                        conn.Open()
                        trans = conn.BeginTransaction
                        For Each entry As DictionaryEntry In htSuccessIDs
                            Dim lBaseData As List(Of Ralvaria.Models.BaseData) = entry.Value
                            Dim iID As Integer = entry.Key
                            ' m_bDeleteSoftwareEvents decides whether successful rows are removed
                            ' outright or kept and flagged as processed.
                            If m_bDeleteSoftwareEvents Then
                                Dim sSql2 As String = $"DELETE FROM software_event_queue WHERE id = {iID}"
                                Dim iNumRecordsAffected2 As Integer = g_dbConn.ExecuteNonQuery(sSql2, sErr, conn, trans)
                                ' A result of -1 signals a failed statement. It is logged, but the
                                ' loop continues and the shared transaction is still committed.
                                If iNumRecordsAffected2 = -1 Then
                                    RaiseLoggedEvent($"Failed to update software_event_queue id {iID} as processed.  {sErr}", Logging.LOG_TYPE.ERR)
                                End If
                            Else
                                Dim lColumns2 As New List(Of String)
                                Dim lValues2 As New List(Of Object)
                                Dim sSerializedData As String = ""
                                Try
                                    ' The mapped results are stored as indented DataContract XML
                                    ' in serialized_data_mapped, so the row records what the event
                                    ' produced.
                                    Dim serializer = New DataContractSerializer(GetType(List(Of Ralvaria.Models.BaseData)))
                                    Using sw As New StringWriter()
                                        Using xtw As XmlTextWriter = New XmlTextWriter(sw)
                                            xtw.Formatting = Formatting.Indented
                                            serializer.WriteObject(xtw, lBaseData)
                                            sSerializedData = sw.GetStringBuilder().ToString()
                                        End Using
                                    End Using
                                    lColumns2.Add("serialized_data_mapped")
                                    lValues2.Add(sSerializedData)
                                Catch ex As Exception
                                    ' A serialization failure only drops the mapped column; the
                                    ' row is still flagged processed with its timestamp.
                                    RaiseLoggedEvent($"Failed to serialize the processed data: {ex.Message}{vbCrLf}Software_event_queue id {iID} is being marked as processed.", Logging.LOG_TYPE.WARN)
                                End Try
                                lColumns2.Add("processed")
                                lValues2.Add(True)
                                lColumns2.Add("updated_at")
                                lValues2.Add(cDb.UtcNowForDBInsert)  'must use this for SQLite and a datetime
                                Dim iNumRecordsAffected2 As Integer = g_dbConn.UpdateRecord(lColumns2, lValues2,
                                                                                        "software_event_queue", g_dbConn.ConnectionString, $" WHERE id = {iID}", 0, conn, trans, sErr, False)
                                If iNumRecordsAffected2 = -1 Then
                                    RaiseLoggedEvent($"Failed to update software_event_queue id {iID} as processed.  {sErr}", Logging.LOG_TYPE.ERR)
                                End If
                            End If


                        Next

                        'increment retry count
                        For Each entry As DictionaryEntry In htFailedIDs
                            ' Each failed entry holds the new retry count as its key and the error
                            ' text as its value.
                            Dim iID As Integer = entry.Key
                            Dim kvEvent = CType(entry.Value, KeyValuePair(Of Integer, String))
                            Dim iRetryCount As Integer = kvEvent.Key
                            Dim sErrMsg As String = kvEvent.Value
                            Dim lColumns As New List(Of String)
                            Dim lValues As New List(Of Object)
                            lColumns.Add("retry_count")
                            lValues.Add(iRetryCount)
                            lColumns.Add("last_error")
                            lValues.Add(sErrMsg)
                            lColumns.Add("updated_at")
                            lValues.Add(cDb.UtcNowForDBInsert)    'must use this for SQLite and a datetime
                            Dim iNumRecordsAffected2 As Integer = g_dbConn.UpdateRecord(lColumns, lValues,
                                                                                        "software_event_queue", g_dbConn.ConnectionString, $" WHERE id = {iID}", 0, conn, trans, sErr, False)
                            If iNumRecordsAffected2 = -1 Then
                                RaiseLoggedEvent($"Failed to update software_event_queue id {iID} as processed.  {sErr}", Logging.LOG_TYPE.ERR)
                            ElseIf iRetryCount >= m_iSoftwareRetryCount Then
                                RaiseLoggedEvent($"Retry Count exceeded max retry count for id {iID}", Logging.LOG_TYPE.ERR)
                            End If
                        Next
                        ' One commit saves all deletes and updates for the batch. If an exception
                        ' occurs before this point, the transaction is disposed without a commit,
                        ' so nothing is recorded and the same rows are selected on the next run.
                        trans.Commit()

                    End If
                Catch ex As Exception
                    RaiseLoggedEvent("Error ProcessingSoftwareEvent: " & GetExceptionText(ex), Logging.LOG_TYPE.ERR)
                Finally
                    ' Both the transaction and the connection are released whether the batch
                    ' succeeded, failed, or found no rows.
                    If trans IsNot Nothing Then
                        trans.Dispose()
                        trans = Nothing
                    End If
                    If conn IsNot Nothing Then
                        If Not conn.State = ConnectionState.Closed Then
                            conn.Close()
                        End If
                        conn.Dispose()
                        conn = Nothing
                    End If
                End Try
                ' Cleared after the Try block, which catches all exceptions, so the next call can
                ' run.
                bInFunction = False
            End If
        End If


    End Sub

    ''' <summary>
    ''' Serializers are cached per runtime type because constructing an XmlSerializer with extra
    ''' types builds a new one each time. SerializableSWEvent is passed as an extra known type so
    ''' members declared as that type can be written. Both branches resolve to the object's runtime
    ''' type.
    ''' </summary>
    Public Overrides Function SerializeSoftwareEventObject(obj As Object) As String

        Static theTypes As Type() = New Type() {GetType(SerializableSWEvent)}

        Dim T As Type
        If TypeOf (obj) Is GenetecMSMQEvent Then
            T = (CType(obj, GenetecMSMQEvent)).GetType()
        Else
            T = obj.GetType()
        End If
        Dim sb As New StringBuilder()

        Using writer As New StringWriter
            ' Only the first object of each runtime type creates a serializer; later objects of
            ' that type reuse it.
            If Not htSerializers.Contains(T) Then
                htSerializers(T) = New XmlSerializer(T, theTypes)
            End If

            CType(htSerializers(T), XmlSerializer).Serialize(writer, obj)
            sb = writer.GetStringBuilder
        End Using
        ' Assigning Nothing affects only the local parameter; the caller's reference is unchanged.
        obj = Nothing
        Return sb.ToString
    End Function
    ''' <summary>
    ''' The list type selects the class: TRANSACTIONS maps to activity events, GROUPS maps to access
    ''' level events, and every other value, including -1, maps to entity events. Errors are logged
    ''' and Nothing is returned, which the batch loop records as a failed attempt.
    ''' </summary>
    Protected Function DeserializeSoftwareEventObjectWithType(obj As String, iType As modDataManagerEnums.LISTS) As Object
        Dim ret As Object = Nothing
        Dim deserializer As XmlSerializer = Nothing
        Try
            If iType = modDataManagerEnums.LISTS.TRANSACTIONS Then
                deserializer = New XmlSerializer(GetType(SerializableActivitySWEvent))
            ElseIf iType = modDataManagerEnums.LISTS.GROUPS Then
                deserializer = New XmlSerializer(GetType(SerializableAccessLevelEntitySWEvent))
            Else
                deserializer = New XmlSerializer(GetType(SerializableEntitySWEvent))
            End If
            Using reader As New StringReader(obj)
                ret = deserializer.Deserialize(reader)
            End Using
        Catch ex As Exception
            RaiseLoggedEvent("ERROR DESERIALIZING: " & GetExceptionText(ex), Logging.LOG_TYPE.ERR)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' The MSMQ payload is read with one serializer built on first use and reused afterwards, with
    ''' SerializableSWEvent as an extra known type. Malformed XML is logged and yields Nothing.
    ''' </summary>
    Protected Function DeserializeSoftwareEventMSMQ(obj As String) As GenetecMSMQEvent
        Static theTypes As Type() = New Type() {GetType(SerializableSWEvent)}
        Static deserializer As XmlSerializer = New XmlSerializer(GetType(GenetecMSMQEvent), theTypes)
        Dim ret As GenetecMSMQEvent = Nothing
        Try
            Using reader As New StringReader(obj)
                ret = CType(deserializer.Deserialize(reader), GenetecMSMQEvent)
            End Using
        Catch ex As Exception
            RaiseLoggedEvent("ERROR DESERIALIZING: " & GetExceptionText(ex), Logging.LOG_TYPE.ERR)
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' An empty string returns an empty result without deserializing. Otherwise the deserialized
    ''' object must be a SerializableSWEvent for the cast to succeed before its field values are
    ''' printed.
    ''' </summary>
    Protected Overrides Function GetDeserializedObjectEventText(sData As String) As String
        Dim sEvent As String = ""
        If sData <> "" Then
            Dim obj As Object = DeserializeSoftwareEventObject(sData)
            sEvent = CType(obj, SerializableSWEvent).PrintFieldValues()
        End If

        Return sEvent
    End Function

    ''' <summary>
    ''' Process a sotware event pulled off of the message queue
    ''' </summary>
    ''' <param name="obj">The sotware event object</param>
    ''' <param name="lType">
    ''' The type of object to change in the Ralvaria database (e.g. Person, Credential, etc)
    ''' </param>
    ''' <param name="bRemoveEvent">
    ''' For remove events, the software event doesn't contain the object's Ralvaria GUID.
    ''' When processing these events Ralvaria will only flag the record as removed if other factors
    ''' are met.
    ''' </param>
    ''' <param name="sErr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ProcessSoftwareEvent(obj As Object, lType As modDataManagerEnums.LISTS, ByRef lBaseData As List(Of Ralvaria.Models.BaseData), bRemoveEvent As Boolean, ByRef sErr As String) As Boolean
        Dim bRet As Boolean = False

        'here we can override how each type is processed.
        Dim conn As DbConnection = Nothing
        Dim trans As DbTransaction = Nothing
        ' Each event gets its own transaction, so the changes made by ProcessLocalSoftwareEvent
        ' become permanent only when it returns True. A False result rolls back any partial writes
        ' while sErr carries its reason.
        Try
            conn = g_dbConn.CreateDbConnection("")
            conn.Open()
            trans = conn.BeginTransaction
            bRet = ProcessLocalSoftwareEvent(obj, lType, lBaseData, bRemoveEvent, sErr, conn, trans)
            If bRet Then
                trans.Commit()
            Else
                trans.Rollback()
            End If
            ' Returning inside Try still runs the Finally block, so the transaction and connection
            ' are released on every path.
            Return bRet
        Catch ex As Exception
            RaiseLoggedEvent("Failed to process software event: " & ex.Message, Logging.LOG_TYPE.ERR)
            ' The caller receives the full exception text in sErr, which becomes the row's
            ' last_error, while the log line carries only the message.
            sErr = GetExceptionText(ex)
            If trans IsNot Nothing Then trans.Rollback()
            Return False
        Finally
            If trans IsNot Nothing Then
                trans.Dispose()
                trans = Nothing
            End If
            If conn IsNot Nothing Then
                If Not conn.State = ConnectionState.Closed Then
                    conn.Close()
                End If

                conn.Dispose()
                conn = Nothing
            End If
        End Try

    End Function


#End Region


End Class
