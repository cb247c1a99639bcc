' Pulls entities through the Genetec SDK, maps each one to a record, and passes the records to the
' base data manager's raise methods or to delegate callbacks in batches. On full updates it also
' reports stored rows that the current pass did not produce. UpdateGenericGenetecTable queries
' every entity of one type, opens a shared connection and transaction when a mapper needs the
' database, and hands the Guid list to UpdateGenericGenetecTableFromListOfEntityGuids, which uses
' one mapping delegate per call. GenetecUpdateUsersFromList is the cardholder path, which also
' gathers pictures, badges and access-rule links. Software-event calls return their results
' through ByRef lists, while other calls raise each batch as it fills.
Imports DataManagerBase
Imports Genetec.Sdk
Imports Genetec.Sdk.Entities
Imports Genetec.Sdk.Queries
Imports System.Drawing
Imports System.IO
Imports System.Security.Cryptography
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging
Imports System.Xml.Serialization


Partial Public Class GenetecDataManager
    Inherits DataManagerBase.cBaseDataManager

    ' Determines whether or not this plugin will return related data for users, carholders, previleges and areas.

#Region " -=- Update Data Base Functions -=- "

    ''' <summary>
    ''' Maps each cardholder Guid to a user record, with its picture, its badges (software events
    ''' only) and its group-user links, which it derives from access rules and from the groups_users
    ''' rows already stored. With bIsSoftwareEvent set, results are left in the ByRef lists for the
    ''' caller. Otherwise users and pictures are raised in batches, each cardholder's lookup runs in
    ''' its own transaction when none is passed in, and a full update also raises removals. Returns
    ''' False if any lookup or mapping step failed.
    ''' </summary>
    Private Function GenetecUpdateUsersFromList(ByVal lstGuids As List(Of Guid), ByVal cfs2 As CustomFields.ICustomFieldService, ByVal bIsFullUpdate As Boolean, Optional ByRef lstAllUsers As List(Of BaseData) = Nothing, Optional ByRef lstPictures As List(Of BaseData) = Nothing, Optional ByRef lstUsersLastZone As List(Of BaseData) = Nothing, Optional ByRef lstBadges As List(Of BaseData) = Nothing, Optional ByRef lstGroupsUsers As List(Of BaseData) = Nothing, Optional ByVal bIsSoftwareEvent As Boolean = False, Optional conn As System.Data.Common.DbConnection = Nothing, Optional ByVal trans As System.Data.Common.DbTransaction = Nothing) As Boolean

        Dim bSuccess As Boolean = True
        Dim bIsTransaction As Boolean = False
        Dim sError As String = ""
        Dim sUserExternalID As String

        ' Start and end log lines bracket the run, so its duration can be read from the verbose
        ' log.
        RaiseLoggedEvent("Start Update Users:  " & Now.ToLongTimeString, LOG_TYPE.VERBOSE)

        Try

            Dim lstUsers As List(Of BaseData) = New List(Of BaseData)

            Dim lstDeletedPictures As List(Of BaseData) = New List(Of BaseData)
            Dim lstGroupsUsers_Inner As List(Of BaseData) = New List(Of BaseData)
            Dim lstGroupsUsersRemoved As List(Of BaseData) = New List(Of BaseData)

            ' Holds the ids read from the stored groups_users rows for the current cardholder
            ' only. It is cleared at the end of each cardholder's iteration.
            Dim lstCurrentUsersAccessRules As List(Of String) = New List(Of String)


            ' The optional lists are ByRef, so creating them here lets the caller read what was
            ' collected. Badges and group users are only created for software events, because only
            ' that path fills them.
            If lstAllUsers Is Nothing Then
                lstAllUsers = New List(Of BaseData)
            End If
            If bIsSoftwareEvent AndAlso lstBadges Is Nothing Then
                lstBadges = New List(Of BaseData)
            End If
            If bIsSoftwareEvent AndAlso lstGroupsUsers Is Nothing Then
                lstGroupsUsers = New List(Of BaseData)
            End If

            If lstPictures Is Nothing Then
                lstPictures = New List(Of BaseData)
            End If

            ' Counts only cardholders that were actually loaded, because a skipped Guid continues
            ' the loop before the increment.
            Dim iCurrentCount As Integer = 0

            For Each Guid As Guid In lstGuids

                Dim oCardholder As Cardholder = Nothing
                Try
                    oCardholder = CType(_sdk.GetEntity(Guid), Cardholder)
                Catch ex As Exception
                    ' A failed GetEntity whose message is empty is logged and the cardholder
                    ' skipped. Any other exception is rethrown to the outer Catch, which ends the
                    ' whole update with False.
                    If ex.Message = "" Then
                        RaiseLoggedEvent("Found cardholder that Genetec User does not have access to. Skipping Guid- " & Guid.ToString, LOG_TYPE.VERBOSE)
                        Continue For
                    Else
                        Throw ex
                    End If
                End Try

                If oCardholder IsNot Nothing Then

                    Dim u As UserData = GenetecMapUser(oCardholder, cfs2)

                    If u IsNot Nothing Then

                        ' On a full update only the external_id is kept in lstAllUsers, because
                        ' the list is only handed to GetDeletedRecords at the end. Incremental
                        ' callers get the full UserData instead.
                        If bIsFullUpdate Then
                            Dim newUser As BaseData = New BaseData
                            newUser.external_id = u.external_id
                            lstAllUsers.Add(newUser)
                        Else
                            lstAllUsers.Add(u)
                        End If

                        lstUsers.Add(u)

                    End If

                    ' Badges are mapped only for software events. lstUsers is passed so the badge
                    ' mapper can see the users collected so far.
                    If bIsSoftwareEvent Then
                        If oCardholder.Credentials IsNot Nothing AndAlso oCardholder.Credentials.Count > 0 Then
                            For Each cred As Guid In oCardholder.Credentials
                                Try
                                    Dim oCredential As Genetec.Sdk.Entities.Credential = CType(_sdk.GetEntity(cred), Credential)

                                    Dim badge As BadgeData = GenetecMapBadge(oCredential, conn, trans, lstUsers)
                                    If badge IsNot Nothing Then
                                        lstBadges.Add(badge)
                                    End If
                                Catch ex As Exception
                                    ' A credential the SDK user may not read is skipped. Continue
                                    ' For here moves to the next credential, not the next
                                    ' cardholder.
                                    If ex.Message.Contains("sufficient privileges") Then
                                        RaiseLoggedEvent("Found credential that Genetec User does not have access to. Skipping Guid- " & cred.ToString, LOG_TYPE.VERBOSE)
                                        Continue For
                                    Else
                                        Throw ex
                                    End If
                                End Try

                            Next
                        End If
                    End If

                    ' The picture is encoded as JPEG and identified by the external-id prefix plus
                    ' the cardholder Guid. Any failure while encoding is caught and ignored, so
                    ' neither the picture nor its id is recorded for that cardholder.
                    If Not oCardholder.Picture Is Nothing Then

                        Try
                            Dim pic As PictureData = New PictureData
                            pic.external_id = GetExternalIDPrefix() & oCardholder.Guid.ToString

                            Using ms As New MemoryStream
                                oCardholder.Picture.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
                                ' MemoryStream.ToArray still returns the buffer after Close, so
                                ' closing first does not lose the bytes.
                                ms.Close()
                                pic.picture = ms.ToArray
                            End Using
                            lstPictures.Add(pic)
                            ' Collects the id of every picture seen in this pass. On a full update
                            ' this list goes to GetDeletedRecords for the pictures table.
                            lstDeletedPictures.Add(New BaseData() With {.external_id = pic.external_id})
                        Catch ex As Exception

                        End Try

                    End If

                    sUserExternalID = ""

                    ' For software events the inner lists are cleared for each cardholder and
                    ' their contents copied into lstGroupsUsers further down. Otherwise they keep
                    ' growing across the whole run, and iInnerStart marks where this cardholder's
                    ' entries begin.
                    If bIsSoftwareEvent Then
                        lstGroupsUsers_Inner.Clear()
                        lstGroupsUsersRemoved.Clear()
                    End If
                    Dim iInnerStart As Integer = lstGroupsUsers_Inner.Count
                    Dim bOwnTrans As Boolean = False

                    Try

                        ' Exit Try still runs the Finally. Because no transaction was opened yet,
                        ' bOwnTrans is False and nothing is disposed.
                        If u Is Nothing Then Exit Try

                        ' When not handling a software event and the caller passed no transaction,
                        ' a transaction is opened on conn for this one cardholder. It is committed
                        ' below and disposed in Finally, so the next cardholder starts a fresh
                        ' one.
                        If Not bIsSoftwareEvent Then
                            If trans Is Nothing Then
                                trans = conn.BeginTransaction
                                bOwnTrans = True
                            End If
                        End If

                        ' Finds the live groups_users rows whose external_data equals this user's
                        ' external_id. Single quotes are doubled so the id stays inside the SQL
                        ' string literal.
                        Dim sGroupUserExternalID As String = u.external_id.ToString
                        Dim sSQL_UserGroup As String = "SELECT external_id FROM groups_users " & _
                                                       "WHERE external_data = '" & sGroupUserExternalID.Replace("'", "''") & "'" & _
                                                       " AND deleted_at IS NULL"
                        Dim drRows As DataRowCollection = g_dbConn.GetDataRowsBySQL(sSQL_UserGroup, conn, trans, sError)

                        ' A Nothing result is treated as a failed lookup. An empty collection just
                        ' means the user has no stored links yet.
                        If drRows Is Nothing Then
                            bSuccess = False
                            RaiseLoggedEvent("DB Lookup Failed for existing groups_users for user with external_id " & sGroupUserExternalID, LOG_TYPE.ERROR)
                        Else
                            If drRows.Count = 0 Then
                                RaiseLoggedEvent("No existing groups_users found for user with external_id " & sGroupUserExternalID, LOG_TYPE.VERBOSE)
                            Else

                                For Each row As DataRow In drRows
                                    sUserExternalID = RemoveDMPrefix(NullToString(row.Item("external_id"), ""))
                                    ' Keeps the text before the first underscore. For example, a
                                    ' stored id of "R42_U7" becomes "R42", the access-rule part
                                    ' that is compared against the cardholder's current rules.
                                    sUserExternalID = sUserExternalID.Substring(0, sUserExternalID.IndexOf("_"))
                                    lstCurrentUsersAccessRules.Add(sUserExternalID)
                                Next

                            End If
                        End If

                        ' bSuccess is never reset inside the loop, so once a lookup fails, this
                        ' step is skipped for every remaining cardholder.
                        If bSuccess Then
                            ' Receives the rule ids already stored for this cardholder. The links
                            ' to add and the links to remove are read back from
                            ' lstGroupsUsers_Inner and lstGroupsUsersRemoved.
                            bSuccess = GetCardholdersAccessRules(lstGroupsUsers_Inner, lstGroupsUsersRemoved, oCardholder, _
                                                                                 lstCurrentUsersAccessRules, sError, conn, trans)
                        End If

                        If bIsSoftwareEvent Then
                            If bSuccess Then
                                If Not lstGroupsUsers_Inner Is Nothing AndAlso lstGroupsUsers_Inner.Count > 0 Then
                                    For Each gu As GroupUserData In lstGroupsUsers_Inner
                                        ' Each new link becomes a user_id dependency of the user
                                        ' record.
                                        u.lstDependencies.Add(New BaseDataDependency("user_id", gu, ""))
                                    Next
                                    lstGroupsUsers.AddRange(lstGroupsUsers_Inner)
                                End If

                                If Not lstGroupsUsersRemoved Is Nothing AndAlso lstGroupsUsersRemoved.Count > 0 Then
                                    For Each gu As GroupUserData In lstGroupsUsersRemoved
                                        ' Removed links are stamped with the current UTC time as
                                        ' their deletion time before being returned in
                                        ' lstGroupsUsers together with the added ones.
                                        gu.deleted_at = CStr(DateTime.UtcNow)
                                    Next
                                    lstGroupsUsers.AddRange(lstGroupsUsersRemoved)
                                End If
                            End If
                        End If

                        If bOwnTrans Then
                            trans.Commit()
                        End If

                    Catch ex As Exception
                        bSuccess = False
                        sError = GetExceptionText(ex, 25)
                        RaiseLoggedEvent("Error looking up groups_users in Update Users: " & sError, LOG_TYPE.ERROR)
                        If bOwnTrans Then
                            trans.Rollback()
                        End If
                    Finally
                        If bOwnTrans Then
                            trans.Dispose()
                            trans = Nothing
                        End If
                    End Try

                    ' In the non-software path the inner list spans all cardholders, so only the
                    ' entries added for this cardholder are attached as its dependencies. For
                    ' example, if iInnerStart is 12 and the count is now 15, entries 12 to 14 are
                    ' attached.
                    If Not bIsSoftwareEvent AndAlso u IsNot Nothing AndAlso lstGroupsUsers_Inner.Count > iInnerStart Then
                        For i As Integer = iInnerStart To lstGroupsUsers_Inner.Count - 1
                            Dim gu As GroupUserData = CType(lstGroupsUsers_Inner(i), GroupUserData)
                            u.lstDependencies.Add(New BaseDataDependency("user_id", gu, ""))
                        Next
                    End If

                    lstCurrentUsersAccessRules.Clear()

                    ' Logs progress every 100 cardholders.
                    If iCurrentCount Mod 100 = 0 Then
                        RaiseLoggedEvent("Retrieving Genetec Cardholder " & iCurrentCount & "/" & lstGuids.Count, LOG_TYPE.VERBOSE)
                    End If

                    ' The check runs before the increment, so the first flush happens while the
                    ' 1001st cardholder is processed (count 1000) and holds 1001 users. Later
                    ' flushes hold 1000 users each. Software events never flush here because they
                    ' return everything through the ByRef lists.
                    If Not bIsSoftwareEvent AndAlso iCurrentCount Mod 1000 = 0 And iCurrentCount <> 0 Then

                        If lstUsers.Count > 0 Then
                            RaiseUsersUpdated(lstUsers, Nothing)
                            lstUsers.Clear()
                        End If

                        If lstPictures.Count > 0 Then
                            RaisePicturesUpdated(lstPictures)
                            lstPictures.Clear()
                        End If

                        If bIsSoftwareEvent AndAlso lstGroupsUsers_Inner.Count > 0 Then
                            RaiseGroupsUsersUpdated(lstGroupsUsers_Inner)
                            lstGroupsUsers_Inner.Clear()
                        End If

                        If bIsSoftwareEvent AndAlso Not lstGroupsUsersRemoved Is Nothing AndAlso lstGroupsUsersRemoved.Count > 0 Then
                            RaiseGroupsUsersRemoved(lstGroupsUsersRemoved)
                            lstGroupsUsersRemoved.Clear()
                        End If
                    End If

                    iCurrentCount += 1

                End If

            Next

            ' Logs the final loaded count, which can be lower than the Guid count when cardholders
            ' were skipped.
            RaiseLoggedEvent("Retrieving Genetec Cardholder " & iCurrentCount & "/" & lstGuids.Count, LOG_TYPE.VERBOSE)

            ' Raises whatever is left after the last 1000-cardholder batch. The group-user lists
            ' are raised only here, once, for the whole run.
            If Not bIsSoftwareEvent Then
                If lstUsers.Count > 0 Then
                    RaiseUsersUpdated(lstUsers, Nothing)
                End If
                If lstPictures.Count > 0 Then
                    RaisePicturesUpdated(lstPictures)
                End If
                If lstGroupsUsers_Inner.Count > 0 Then
                    RaiseGroupsUsersUpdated(lstGroupsUsers_Inner)
                End If
                If Not lstGroupsUsersRemoved Is Nothing AndAlso lstGroupsUsersRemoved.Count > 0 Then
                    RaiseGroupsUsersRemoved(lstGroupsUsersRemoved)
                End If
            End If

            ' Deletion detection runs only on full updates, because only then does the pass see
            ' every cardholder, so a stored row missing from lstAllUsers or from the picture ids
            ' can be reported as removed.
            If bIsFullUpdate Then
                Dim lstDeletedUsers As List(Of BaseData) = GetDeletedRecords("users", lstAllUsers, True, Nothing)
                If Not lstDeletedUsers Is Nothing AndAlso lstDeletedUsers.Count > 0 Then
                    RaiseUsersRemoved(lstDeletedUsers)
                End If

                Dim lstDeletedPics As List(Of BaseData) = GetDeletedRecords("pictures", lstDeletedPictures, True, Nothing)
                If Not lstDeletedPics Is Nothing AndAlso lstDeletedPics.Count > 0 Then
                    RaisePicturesRemoved(lstDeletedPics)
                End If
            End If

            If bIsTransaction Then trans.Commit()

        Catch ex As Exception

            If bIsTransaction AndAlso trans IsNot Nothing Then
                trans.Rollback()
            End If

            bSuccess = False

            sError = GetExceptionText(ex, 25)
            RaiseLoggedEvent("Error in Update Users: " & sError, LOG_TYPE.ERROR)

        Finally

            If bIsTransaction Then
                If trans IsNot Nothing Then
                    trans.Dispose()
                    trans = Nothing
                End If
                If conn IsNot Nothing Then
                    If conn.State <> ConnectionState.Closed Then conn.Close()
                    conn.Dispose()
                    conn = Nothing
                End If
            End If

        End Try

        RaiseLoggedEvent("End Update Users:  " & Now.ToLongTimeString, LOG_TYPE.VERBOSE)

        Return bSuccess

    End Function

    ''' <summary>
    ''' Loads each Guid through the SDK and maps it with the first non-Nothing delegate, checked in
    ''' this order: related-data, dual-result, join-table, hashtable lookup, loop-list, and the
    ''' plain mapper as fallback. Mapped records go to updatedFunction in batches. On a full update,
    ''' stored rows whose ids were not produced go to deletedFunction. A connection and transaction
    ''' are opened here only when the caller supplied none and a database-using mapper is set;
    ''' otherwise those belonging to the caller are used and left open.
    ''' </summary>
    Private Function UpdateGenericGenetecTableFromListOfEntityGuids(ByVal tEntityType As Genetec.Sdk.EntityType, _
                                                                    ByVal lstGUIDs As List(Of System.Guid), _
                                                                    ByVal sXPETableName As String, _
                                                                    ByVal mapDataFunction As BaseDataDelegateMapData, _
                                                                    ByVal mapRelatedDataFunction As BaseDataLookupTableDelegateMapData, _
                                                                    ByVal mapDualDataFunction As BaseDataLookupTableTwoResultsDelegateMapData, _
                                                                    ByVal mapJoinTableFromSingleRecord As BaseDataJoinTableDelegateMapDataList, _
                                                                    ByVal mapWithHTLookup As BaseDataHTLookupTableDelegateMapData, _
                                                                    ByVal mapWithLoopList As BaseDataLoopDelegateMapData, _
                                                                    ByVal htLookup As Hashtable, _
                                                                    ByVal updatedFunction As DelegateRecordsUpdated, _
                                                                    ByVal deletedFunction As DelegateRecordDeleted, _
                                                                    Optional ByVal bFullUpdate As Boolean = True, _
                                                                    Optional ByVal bSoftwareEvent As Boolean = False, _
                                                                    Optional ByRef lstData As List(Of Ralvaria.Models.BaseData) = Nothing, _
                                                                    Optional conn As System.Data.Common.DbConnection = Nothing, _
                                                                    Optional trans As System.Data.Common.DbTransaction = Nothing _
                                                                    ) As Boolean

        Dim bSuccess As Boolean = True
        Dim bIsTransaction As Boolean = False
        Dim sError As String = ""

        RaiseLoggedEvent("Start Internal Update " & sXPETableName & ":  " & Now.ToLongTimeString, LOG_TYPE.VERBOSE)

        Try

            Dim bUpdateTable As Boolean = True

            ' A caller-supplied list turns off the 10000-record flushes, so every record stays in
            ' that list for the caller to read after the call.
            If lstData Is Nothing Then
                lstData = New List(Of BaseData)
            Else
                bUpdateTable = False
            End If

            ' Holds just the external_id of every record produced, main and secondary alike, for
            ' the deletion check at the end.
            Dim lstDeleted As List(Of BaseData) = New List(Of BaseData)
            ' Only the related-data, dual-result and join-table mappers need a database
            ' connection. bIsTransaction marks that this call owns what it opens and must commit,
            ' roll back and dispose it.
            If conn Is Nothing And (Not mapRelatedDataFunction Is Nothing OrElse Not mapDualDataFunction Is Nothing OrElse Not mapJoinTableFromSingleRecord Is Nothing) Then

                bIsTransaction = True

                conn = g_dbConn.CreateDbConnection(sError)
                conn.Open()

                trans = conn.BeginTransaction

            End If

            Dim iCurrentCount As Integer = 0

            For Each Guid As Guid In lstGUIDs

                Dim bdMapped As BaseData = Nothing

                Dim oEntity As Object
                Try
                    oEntity = _sdk.GetEntity(Guid)
                Catch ex As Exception
                    ' An entity the SDK user may not read is logged and skipped without advancing
                    ' iCurrentCount. Any other error aborts the loop and returns False.
                    If ex.Message.Contains("sufficient privileges") Then
                        RaiseLoggedEvent("Found " & tEntityType.ToString & " that Genetec User does not have access to. Skipping Guid- " & Guid.ToString, LOG_TYPE.VERBOSE)
                        Continue For
                    Else
                        Throw ex
                    End If
                End Try

                If Not mapRelatedDataFunction Is Nothing Then
                    bdMapped = mapRelatedDataFunction(oEntity, conn, trans)

                ElseIf Not mapDualDataFunction Is Nothing Then
                    Dim baseData2 As BaseData = Nothing
                    mapDualDataFunction(oEntity, conn, trans, bdMapped, baseData2)

                    ' The dual mapper can yield a second record. When present, it is stored and
                    ' tracked for deletion like the main one, which is handled after the branch
                    ' through bdMapped.
                    If Not baseData2 Is Nothing Then
                        lstData.Add(baseData2)

                        Dim dataIDToDelete = New BaseData()
                        dataIDToDelete.external_id = baseData2.external_id
                        lstDeleted.Add(dataIDToDelete)
                    End If

                ElseIf Not mapJoinTableFromSingleRecord Is Nothing Then

                    ' A join-table mapper can yield several rows from one entity. Each row is
                    ' stored, and its id is tracked for deletion.
                    Dim lstReturnedData As List(Of BaseData) = mapJoinTableFromSingleRecord(oEntity, conn, trans)

                    If Not lstReturnedData Is Nothing AndAlso lstReturnedData.Count > 0 Then

                        lstData.AddRange(lstReturnedData)
                        For Each bdItem As BaseData In lstReturnedData
                            Dim bd As New BaseData
                            bd.external_id = bdItem.external_id
                            lstDeleted.Add(bd)
                        Next

                    End If

                ElseIf Not mapWithHTLookup Is Nothing Then
                    bdMapped = mapWithHTLookup.Invoke(oEntity, htLookup)

                ElseIf Not mapWithLoopList Is Nothing Then
                    ' The loop-list mapper also receives the records gathered so far in lstData.
                    bdMapped = mapWithLoopList.Invoke(oEntity, conn, trans, lstData)
                Else
                    bdMapped = mapDataFunction(oEntity)
                End If

                If Not bdMapped Is Nothing Then
                    lstData.Add(bdMapped)

                    Dim myBaseData = New BaseData()
                    myBaseData.external_id = bdMapped.external_id
                    lstDeleted.Add(myBaseData)
                End If

                If iCurrentCount Mod 100 = 0 Then
                    RaiseLoggedEvent("Retrieving Genetec " & tEntityType.ToString() & " " & iCurrentCount & "/" & lstGUIDs.Count, LOG_TYPE.VERBOSE)
                End If

                ' With 25,000 entities, flushes happen at counts 10000 and 20000. The first flush
                ' holds 10001 records and the second 10000, and the last 4999 are sent after the
                ' loop. Flushes happen only when this call created lstData.
                If bUpdateTable AndAlso iCurrentCount > 0 AndAlso iCurrentCount Mod 10000 = 0 AndAlso Not updatedFunction Is Nothing Then
                    If lstData.Count > 0 Then
                        updatedFunction(lstData)
                    End If
                    lstData.Clear()
                End If

                iCurrentCount += 1

            Next


            RaiseLoggedEvent("Retrieving Genetec " & tEntityType.ToString() & " " & iCurrentCount & "/" & lstGUIDs.Count, LOG_TYPE.VERBOSE)

            If Not updatedFunction Is Nothing Then

                ' This reduces to bFullUpdate OrElse Not m_bEnableMSMQ. On an incremental update
                ' with MSMQ enabled, the final batch is not sent here and stays in the ByRef
                ' lstData.
                If bFullUpdate OrElse (Not m_bEnableMSMQ AndAlso Not bFullUpdate) Then
                    If lstData.Count > 0 Then

                        updatedFunction(lstData)
                    End If
                End If
            End If

            ' Deletions are computed only on full updates. GetDeletedRecords compares the table
            ' named by sXPETableName against the ids collected in lstDeleted.
            If Not deletedFunction Is Nothing And bFullUpdate Then

                Dim lstDeletedData As List(Of BaseData) = GetDeletedRecords(sXPETableName, lstDeleted, True, Nothing)

                If lstDeletedData.Count > 0 Then
                    deletedFunction(lstDeletedData)
                End If

            End If

            If bIsTransaction Then trans.Commit()

        Catch ex As Exception

            If bIsTransaction Then trans.Rollback()

            bSuccess = False

            RaiseLoggedEvent("Error : " & GetExceptionText(ex, 25), LOG_TYPE.ERROR)

        Finally

            ' Only a connection and transaction opened by this call are disposed. Ones supplied by
            ' the caller are left for the caller to close.
            If trans IsNot Nothing And bIsTransaction Then
                trans.Dispose()
                trans = Nothing
            End If

            If conn IsNot Nothing And bIsTransaction Then
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
                conn.Dispose()
                conn = Nothing
            End If

        End Try

        RaiseLoggedEvent("End Internal Update " & sXPETableName & ":  " & Now.ToLongTimeString, LOG_TYPE.VERBOSE)

        Return bSuccess

    End Function

    ''' <summary>
    ''' Runs a full update of one entity type. It asks the SDK's entity configuration report for
    ''' every entity of tEntityType and forwards the resulting Guids to
    ''' UpdateGenericGenetecTableFromListOfEntityGuids as a full, non-software-event update with its
    ''' own batching. When a database-using mapper is set, the connection and transaction are
    ''' created here and passed down, so the whole pass commits or rolls back as one unit.
    ''' </summary>
    Private Function UpdateGenericGenetecTable(ByVal tEntityType As Genetec.Sdk.EntityType, _
                                       ByVal sXPETableName As String, _
                                       ByVal mapDataFunction As BaseDataDelegateMapData, _
                                       ByVal mapRelatedDataFunction As BaseDataLookupTableDelegateMapData, _
                                       ByVal mapDualDataFunction As BaseDataLookupTableTwoResultsDelegateMapData, _
                                       ByVal mapJoinTableFromSingleRecord As BaseDataJoinTableDelegateMapDataList, _
                                       ByVal mapWithHTLookup As BaseDataHTLookupTableDelegateMapData, _
                                       ByVal mapWithLoop As BaseDataLoopDelegateMapData, _
                                       ByVal htLookup As Hashtable, _
                                       ByVal updatedFunction As DelegateRecordsUpdated, _
                                       ByVal deletedFunction As DelegateRecordDeleted _
                                       ) As Boolean

        Dim bSuccess As Boolean = True
        Dim sError As String = ""
        Dim conn As System.Data.Common.DbConnection = Nothing
        Dim trans As System.Data.Common.DbTransaction = Nothing

        RaiseLoggedEvent("Start Update " & sXPETableName & ":  " & Now.ToLongTimeString, LOG_TYPE.VERBOSE)

        Try

            Dim qry As EntityConfigurationQuery = CType(_sdk.ReportManager.CreateReportQuery(ReportType.EntityConfiguration), EntityConfigurationQuery)
            qry.EntityTypeFilter.Add(tEntityType)
            ' m_bDownloadRelatedData decides whether the query also downloads each entity's
            ' related data.
            qry.DownloadAllRelatedData = m_bDownloadRelatedData
            Dim result As QueryCompletedEventArgs = qry.Query()

            If result IsNot Nothing AndAlso result.Success Then

                ' The same mapper check as in the list function. Because conn is passed down
                ' already open, the list function does not open a second connection.
                If Not mapRelatedDataFunction Is Nothing OrElse Not mapDualDataFunction Is Nothing OrElse Not mapJoinTableFromSingleRecord Is Nothing Then

                    conn = g_dbConn.CreateDbConnection(sError)
                    conn.Open()

                    trans = conn.BeginTransaction

                End If

                Dim Rows As List(Of Guid) = New List(Of Guid)
                For Each row As DataRow In result.Data.Rows
                    ' The first column of each result row is taken as the entity Guid.
                    Rows.Add(CType(row(0), Guid))
                Next row

                ' The arguments True, False and Nothing request a full update with deletion
                ' detection, no software-event handling, and a new internal list with periodic
                ' flushing.
                bSuccess = UpdateGenericGenetecTableFromListOfEntityGuids(tEntityType, Rows, sXPETableName, _
                                                                          mapDataFunction, mapRelatedDataFunction, _
                                                                          mapDualDataFunction, mapJoinTableFromSingleRecord, _
                                                                          mapWithHTLookup, mapWithLoop, htLookup, _
                                                                          updatedFunction, deletedFunction, _
                                                                          True, False, Nothing, conn, trans)

            End If

            ' The transaction exists only if a database-using mapper was supplied, so this commit
            ' is skipped for plain mappers.
            If Not trans Is Nothing Then trans.Commit()

        Catch ex As Exception

            If Not trans Is Nothing Then
                trans.Rollback()
            End If

            bSuccess = False

            RaiseLoggedEvent("Error : " & GetExceptionText(ex, 25), LOG_TYPE.ERROR)

        Finally

            ' The connection and transaction created above are released here whether the update
            ' succeeded, failed or the query returned nothing.
            If Not trans Is Nothing Then
                trans.Dispose()
                trans = Nothing
            End If

            If Not conn Is Nothing Then

                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If

                conn.Dispose()

                conn = Nothing

            End If

        End Try

        RaiseLoggedEvent("End Update " & sXPETableName & ":  " & Now.ToLongTimeString, LOG_TYPE.VERBOSE)

        Return bSuccess

    End Function

#End Region

End Class
