' Copies one Genetec entity type into a local table, and creates test cardholders through the
' Genetec SDK. UpdateGenericTableAsync pages through an entity configuration query and maps each
' entity to BaseData with the first mapping that applies. Cardholders get their own mapping, plus
' picture and access-rule group rows. Mapped records go to the update callback in batches, while
' each external_id seen is kept in delete lists that go to GetDeletedRecords after the last page.
' A connection and transaction exist only when a database-aware delegate is supplied, and they are
' committed after the delete callbacks run.
Imports DataManagerBase
Imports RestSharp
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging
Imports System.IO

Imports System.Data.SqlClient
Imports Genetec.Sdk
Imports System.Drawing
Imports Genetec.Sdk.Entities
Imports Genetec.Sdk.Entities.CustomFields
Imports Genetec.Sdk.Queries
Imports System.Security.Cryptography
Imports Genetec.Sdk.Credentials
Imports System.Data.Common
Imports System.Drawing.Imaging
Imports XPressEntry

Partial Public Class GenetecDataManager
    Inherits cBaseDataManager

#Region "Generic Table Functions for Top Level Entities"

#Region "Helper Delegate Functions"

    'NOTE: Remember to use CType() conversion when using the DR structure!
    Public Delegate Function BaseDataDelegateMapData(dr As Object) As BaseData
    ''' <summary>
    ''' Mapping variant that gets the open connection and transaction and can append extra records
    ''' to loopList by reference.
    ''' </summary>
    Public Delegate Function BaseDataLoopDelegateMapData(dr As Object, conn As DbConnection, trans As DbTransaction, ByRef loopList As List(Of BaseData)) As BaseData
    ''' <summary>
    ''' Called with the connection and transaction opened once for the whole update, so its lookups
    ''' share one transaction.
    ''' </summary>
    Public Delegate Function BaseDataLookupTableDelegateMapData(dr As Object, conn As DbConnection, trans As DbTransaction) As BaseData
    ''' <summary>
    ''' Returns two records by reference. The update method queues the second one, when not Nothing,
    ''' for update and for the delete comparison.
    ''' </summary>
    Public Delegate Sub BaseDataLookupTableTwoResultsDelegateMapData(dr As Object, conn As DbConnection, trans As DbTransaction, ByRef d1 As BaseData, ByRef d2 As BaseData)
    ''' <summary>
    ''' Maps one entity to a list of join-table rows. Each row is queued for update and its
    ''' external_id for the delete comparison.
    ''' </summary>
    Public Delegate Function BaseDataJoinTableDelegateMapDataList(dr As Object, conn As DbConnection, trans As DbTransaction) As List(Of BaseData)

    ''' <summary>
    ''' Maps using the caller's Hashtable, so no connection is passed.
    ''' </summary>
    Public Delegate Function BaseDataHTLookupTableDelegateMapData(dr As Object, ht As Hashtable) As BaseData

    ''' <summary>
    ''' Receives the records GetDeletedRecords returns at the end of an update.
    ''' </summary>
    Public Delegate Sub DelegateRecordDeleted(lst As List(Of BaseData))
    Public Delegate Sub DelegateRecordsUpdated(lst As List(Of BaseData))

    ''' <summary>
    ''' Mapping is chosen in fixed order: the cardholder mapping, then mapRelatedDataFunction,
    ''' mapDualDataFunction, mapJoinTableFromSingleRecord, mapWithHTLookup, and finally
    ''' mapDataFunction, which must be non-null when the others are Nothing for a non-cardholder
    ''' type. Returns True only when a short last page was reached and no exception escaped. Batches
    ''' already passed to callbacks are not recalled on failure.
    ''' </summary>
    Private Async Function UpdateGenericTableAsync(tEntityType As EntityType, _
                                              sXPETableName As String, _
                                              mapDataFunction As BaseDataDelegateMapData, _
                                              mapRelatedDataFunction As BaseDataLookupTableDelegateMapData, _
                                              mapDualDataFunction As BaseDataLookupTableTwoResultsDelegateMapData, _
                                              mapJoinTableFromSingleRecord As BaseDataJoinTableDelegateMapDataList, _
                                              mapWithHTLookup As BaseDataHTLookupTableDelegateMapData, _
                                              htLookup As Hashtable, _
                                              updatedFunction As DelegateRecordsUpdated, _
                                              deletedFunction As DelegateRecordDeleted) As Task(Of Boolean)

        Dim bUpdateResult As Boolean = False

        RaiseLoggedEvent("Start Update " & sXPETableName & ":  " & Now.ToLongTimeString, LOG_TYPE.DEBUG)

        ' Set once a page returns fewer rows than the page size. It ends the GoTo loop.
        Dim _done As Boolean = False

        Dim lstPendingUpdate As New List(Of BaseData)
        Dim lstPendingDelete As New List(Of BaseData)

        Dim lstPendingPictures As New List(Of BaseData)
        Dim lstPendingPicturesDelete As New List(Of BaseData)

        Dim lstPendingAccessGroupsUsers As New List(Of BaseData)
        Dim lstPendingAccessGroupsUsersDelete As New List(Of BaseData)
        Dim lsGUIDS As New List(Of Guid)

        ' Only filled for cardholders, whose mapping reads custom fields.
        Dim systemConfiguration As SystemConfiguration = Nothing
        Dim customFieldService As ICustomFieldService = Nothing

        Dim conn As DbConnection = Nothing
        Dim trans As DbTransaction = Nothing

        Try
            ' Get the custom field service for cardholders
            If tEntityType = EntityType.Cardholder Then
                systemConfiguration = DirectCast(_sdk.GetEntity(SystemConfiguration.SystemConfigurationGuid), SystemConfiguration)
                customFieldService = systemConfiguration.CustomFieldService
            End If


            Dim query As EntityConfigurationQuery = _sdk.ReportManager.CreateReportQuery(ReportType.EntityConfiguration)
            ' Add some filters to the query
            query.EntityTypeFilter.Add(tEntityType)
            ' Related data is requested so GetEntity below can return populated entities for each
            ' Guid.
            query.DownloadAllRelatedData = True
            query.Page = 1 'First Page of results
            query.PageSize = m_iPageSize 'Number of results per page

            Dim iDownloaded As Integer = 0

            ' For cardholders, the connection only exists if one of these delegates is also
            ' supplied. Otherwise GetIDFromField below receives Nothing for both connection and
            ' transaction.
            If mapRelatedDataFunction IsNot Nothing OrElse mapDualDataFunction IsNot Nothing OrElse mapJoinTableFromSingleRecord IsNot Nothing Then
                conn = g_dbConn.CreateDbConnection("")
                conn.Open()
                trans = conn.BeginTransaction
            End If

' Each page re-enters here. The pending lists and counters keep their contents across pages.
Begin:
            ' Wraps the SDK's BeginQuery/EndQuery pair in a Task so the page can be awaited.
            Dim response = Await Task.Factory.FromAsync(Of QueryCompletedEventArgs)(query.BeginQuery(Nothing, Nothing), AddressOf query.EndQuery, TaskCreationOptions.None)

            If response.Success Then ' response was a success
                ' With a page size of 500 and 1200 entities, pages 1 and 2 return 500 rows each
                ' and advance the page. Page 3 returns 200 and ends the loop. With exactly 1000
                ' entities, a fourth query returns 0 rows and ends it.
                If response.Data.Rows.Count >= m_iPageSize Then
                    query.Page += 1
                Else
                    bUpdateResult = True
                    _done = True
                End If
                RaiseLoggedEvent("Downloading Next " & If(_done, response.Data.Rows.Count, m_iPageSize) & " Genetec " & tEntityType.ToString & " records.", LOG_TYPE.INFO)

                For Each dr As DataRow In response.Data.Rows
                    Dim ent As Entity = Nothing
                    Try
                        ' Column 0 holds the entity Guid. It is also used below to build the
                        ' picture external_id.
                        ent = _sdk.GetEntity(dr(0))
                    Catch ex As Exception
                        ' Privilege failures are recognised by message text. The row then goes
                        ' into neither the update list nor the delete list.
                        If ex.Message.Contains("sufficient privileges") Then
                            RaiseLoggedEvent("Found " & tEntityType.ToString & " that Genetec User does not have access to. Skipping Guid- " & dr(0).ToString, LOG_TYPE.DEBUG)
                            Continue For
                        Else
                            ' Any other failure aborts the whole update. The Catch below rolls
                            ' back and returns False.
                            Throw ex
                        End If
                    End Try

                    Dim bd As BaseData = Nothing

                    If tEntityType = EntityType.Cardholder Then

                        Dim ch As Cardholder = ent
                        ' The cardholder record is mapped before the picture and access-rule
                        ' checks, so it is queued even if those fail.
                        bd = GenetecMapUser(ch, customFieldService)

                        If ch IsNot Nothing Then
                            ' Errors while reading the picture or access rules are logged and skipped. The
                            ' cardholder record itself is still queued below.
                            Try
                                If ch.Picture IsNot Nothing Then
                                    Dim pic As New PictureData
                                    ' The picture shares the cardholder's external_id form, prefix
                                    ' plus entity Guid. Its delete entry below uses the same id.
                                    pic.external_id = GetExternalIDPrefix() & dr(0).ToString
                                    Using ms As New MemoryStream
                                        ch.Picture.Save(ms, ImageFormat.Jpeg)
                                        ms.Close()
                                        ' MemoryStream.ToArray still returns the buffer after
                                        ' Close, so the JPEG bytes survive the early close.
                                        pic.picture = ms.ToArray
                                    End Using

                                    ' Only cardholders that have a picture enter the picture
                                    ' lists, so the picture delete comparison covers just those.
                                    lstPendingPictures.Add(pic)

                                    '+build pics to delete
                                    lstPendingPicturesDelete.Add(New BaseData With {.external_id = pic.external_id})


                                End If

                                ' Analyze the AccessRules assigned to the cardholder
                                If ch.AccessRules IsNot Nothing AndAlso ch.AccessRules.Count > 0 Then

                                    'Add All GroupUsers
                                    For Each crGUID As Guid In ch.AccessRules
                                        ' The key joins the access rule Guid and the cardholder
                                        ' Guid with "_", e.g. prefix & "ruleGuid_cardholderGuid".
                                        ' It must be built the same way for the delete list below, so the delete
                                        ' comparison matches.
                                        Dim gu As New GroupUserData With {.external_id = GetExternalIDPrefix() & crGUID.ToString & "_" & ch.Guid.ToString}
                                        ' The group is found by its external_id in groups, read
                                        ' through the shared connection and transaction, so the
                                        ' group row must already exist there.
                                        gu.group_id = g_dbConn.GetIDFromField(GetExternalIDPrefix() & crGUID.ToString, "groups", "external_id", -1, False, conn, trans, False)

                                        ' Ties the group-user row to the cardholder record under
                                        ' the field name user_id.
                                        bd.lstDependencies.Add(New BaseDataDependency("user_id", gu, ""))
                                        lstPendingAccessGroupsUsers.Add(gu)

                                        'also build groups users to delete
                                        lstPendingAccessGroupsUsersDelete.Add(New GroupUserData With {.external_id = GetExternalIDPrefix() & crGUID.ToString & "_" & ch.Guid.ToString})
                                    Next


                                End If
                            Catch exDetail As Exception
                                RaiseLoggedEvent("Error reading picture or access rules for cardholder " & dr(0).ToString & ": " & GetExceptionText(exDetail, 25), LOG_TYPE.ERR)
                            End Try
                        End If

                    ElseIf mapRelatedDataFunction IsNot Nothing Then
                        bd = CType(mapRelatedDataFunction.Invoke(ent, conn, trans), BaseData)

                    ElseIf mapDualDataFunction IsNot Nothing Then
                        Dim d2 As BaseData = Nothing
                        ' The primary record comes back through bd by reference, and the extra one
                        ' through d2.
                        mapDualDataFunction.Invoke(ent, conn, trans, bd, d2)

                        If d2 IsNot Nothing Then
                            lstPendingUpdate.Add(d2)
                            Dim d2Delete As New BaseData
                            d2Delete.external_id = d2.external_id
                            lstPendingDelete.Add(d2Delete)
                        End If


                    ElseIf mapJoinTableFromSingleRecord IsNot Nothing Then
                        ' Join rows are queued directly and bd stays Nothing, so the per-record
                        ' add below is skipped for this branch.
                        Dim lstData As List(Of BaseData)
                        lstData = CType(mapJoinTableFromSingleRecord.Invoke(ent, conn, trans), List(Of BaseData))
                        If lstData IsNot Nothing AndAlso lstData.Count > 0 Then
                            lstPendingUpdate.AddRange(lstData)

                            For Each bdJoin As BaseData In lstData
                                Dim bdDelete As New BaseData
                                bdDelete.external_id = bdJoin.external_id
                                lstPendingDelete.Add(bdDelete)
                            Next
                        End If
                        ' Counts one entity per call, however many join rows it produced. Because
                        ' bd stays Nothing, the count is not repeated below.
                        iDownloaded += 1

                    ElseIf mapWithHTLookup IsNot Nothing Then

                        bd = CType(mapWithHTLookup.Invoke(ent, htLookup), BaseData)

                    Else
                        ' Fallback for types with no database or Hashtable mapping.
                        bd = CType(mapDataFunction.Invoke(ent), BaseData)
                    End If
                    ' Entities mapped to Nothing are not counted and get no delete entry.
                    If bd IsNot Nothing Then
                        iDownloaded += 1
                        lstPendingUpdate.Add(bd)

                        'Add DELETE Record to list in case it is Removed from Genetec
                        Dim bdDelete As New BaseData
                        ' A delete entry carries only external_id, which is all the delete
                        ' comparison is given.
                        bdDelete.external_id = bd.external_id
                        lstPendingDelete.Add(bdDelete)
                    End If


                    If iDownloaded Mod 100 = 0 Then
                        RaiseLoggedEvent("Total Genetec " & tEntityType.ToString & " Retrieved: " & iDownloaded, LOG_TYPE.DEBUG)
                    End If

                    'update in groups of 1000 records
                    If iDownloaded Mod 1000 = 0 And iDownloaded <> 0 Then
                        If lstPendingUpdate.Count > 0 Then
                            updatedFunction(lstPendingUpdate)
                            lstPendingUpdate.Clear()
                        End If
                        If lstPendingPictures.Count > 0 Then
                            RaisePicturesUpdated(lstPendingPictures)
                            lstPendingPictures.Clear()
                        End If

                        If lstPendingAccessGroupsUsers.Count > 0 Then
                            RaiseGroupsUsersUpdated(lstPendingAccessGroupsUsers)
                            lstPendingAccessGroupsUsers.Clear()
                        End If
                    End If
                Next

                ' Leftovers of each page are sent before the next page is queried.
                If lstPendingUpdate.Count > 0 Then
                    updatedFunction(lstPendingUpdate)
                    lstPendingUpdate.Clear()
                End If
                If lstPendingPictures.Count > 0 Then
                    RaisePicturesUpdated(lstPendingPictures)
                    lstPendingPictures.Clear()
                End If

                If lstPendingAccessGroupsUsers.Count > 0 Then
                    RaiseGroupsUsersUpdated(lstPendingAccessGroupsUsers)
                    lstPendingAccessGroupsUsers.Clear()
                End If


            Else
                ' A failed page throws, which rolls back and returns False rather than running the
                ' delete comparison on a partial list.
                Throw New Exception("Genetec " & tEntityType.ToString & " query for page " & query.Page & " was not successful.")
            End If
            ' Loops back for the next page until a short page has been seen.
            If _done = False Then
                GoTo Begin
            End If

            'Remove all pending records not in Genetec.
            If lstPendingDelete.Count > 0 Then
                ' Gets the table name and every external_id seen across all pages. Whatever it
                ' returns goes to the delete callback.
                Dim lstRemoved As List(Of BaseData) = GetDeletedRecords(sXPETableName, lstPendingDelete, True, Nothing)
                If lstRemoved.Count > 0 Then deletedFunction(lstRemoved)
                lstPendingDelete.Clear()
            End If


            'Remove all pending pictures not in Genetec.
            If lstPendingPicturesDelete.Count > 0 Then
                Dim lstRemovedPictures As List(Of BaseData) = GetDeletedRecords("pictures", lstPendingPicturesDelete, True, Nothing)
                If lstRemovedPictures.Count > 0 Then RaisePicturesRemoved(lstRemovedPictures)
                lstPendingPicturesDelete.Clear()
            End If


            If lstPendingAccessGroupsUsersDelete.Count > 0 Then
                ' Uses the same rule-and-cardholder key built above, so entries seen this run
                ' match.
                Dim lstRemovedGroupUsers As List(Of BaseData) = GetDeletedRecords("groups_users", lstPendingAccessGroupsUsersDelete, True, Nothing)
                If lstRemovedGroupUsers.Count > 0 Then RaiseGroupsUsersRemoved(lstRemovedGroupUsers)
                lstPendingAccessGroupsUsersDelete.Clear()
            End If

            ' The commit comes after all deletes are raised. Any exception before this point rolls
            ' back in the Catch below.
            If trans IsNot Nothing Then trans.Commit()


        Catch ex As Exception
            ' Only database work done through this transaction is undone. Callback invocations
            ' already made stay made.
            If trans IsNot Nothing Then trans.Rollback()
            bUpdateResult = False
            RaiseLoggedEvent("Error : " & GetExceptionText(ex, 25), LOG_TYPE.ERR)
        Finally
            'Close db
            If trans IsNot Nothing Then
                trans.Dispose()
                trans = Nothing
            End If
            If conn IsNot Nothing Then
                If conn.State = ConnectionState.Open Then conn.Close()
                conn.Dispose()
                conn = Nothing
            End If

        End Try

        RaiseLoggedEvent("End Update " & sXPETableName & ":  " & Now.ToLongTimeString, LOG_TYPE.DEBUG)

        Return bUpdateResult

    End Function

#End Region


#End Region


    ''' <summary>
    ''' Inside this class, DayOfWeek names this enum rather than System.DayOfWeek. The values run
    ''' from Sunday = 0 to Saturday = 6.
    ''' </summary>
    Private Enum DayOfWeek
        Sunday
        Monday
        Tuesday
        Wednesday
        Thursday
        Friday
        Saturday
    End Enum

    ''' <summary>
    ''' The Boolean result is discarded, so callers see progress and failures only through logged
    ''' events.
    ''' </summary>
    Public Async Sub GenerateJunkData(count As Integer)
        Await GenerateJunkCardholders(count)
    End Sub

    ''' <summary>
    ''' Creates count cardholders, rounded up to whole batches, each with one badge. Returns False
    ''' if 30 batches fail or an unexpected error escapes.
    ''' </summary>
    Private Async Function GenerateJunkCardholders(count As Integer) As Task(Of Boolean)

        Dim bSuccess As Boolean = True
        ' Will take the total count and break it into batches of 50 if necessary
        Dim batchSize As Integer = 50
        ' The count is divided by the batch size and rounded up. So 100 gives 2 batches, 120 gives
        ' 3 batches (150 cardholders), and 0 gives no batches.
        Dim pagecount As Integer = CInt(Math.Ceiling(count / batchSize))
        ' One Random instance serves every batch, so badge numbers keep varying across batches.
        Dim ran As New Random()
        Dim i As Integer = 0
        Dim picture As Bitmap
        Dim bHasImage As Boolean = False

        ' The bitmap is loaded once, and the same object is assigned to every created cardholder.
        ' If the file is missing, cardholders are created without pictures.
        Dim sPictureLocation As String = "C:\\Github\\XPressEntry-Desktop\\XPressEntryForms\\Resources\\blank_face.gif"
        picture = Nothing
        If File.Exists(sPictureLocation) Then
            bHasImage = True
            picture = New Bitmap(sPictureLocation)
        End If

        ' Counts failed batches over the whole run, not consecutive ones. A failed batch does not
        ' advance i, so it is retried until 30 failures stop the loop.
        Dim fails As Integer = 0

        Try
            ' Use the TransactionManager to create 1000s of entities faster. 
            Do While i < pagecount And fails < 30
                Try
                    ' Each batch of 50 cardholders and badges is created inside one SDK
                    ' transaction.
                    Await _sdk.TransactionManager.ExecuteTransactionAsync(Sub()
                                                                              For x As Integer = 1 To batchSize
                                                                                  ' Random.Next excludes its upper bound, so badge
                                                                                  ' numbers range from 1000 to Int32.MaxValue - 1.
                                                                                  ' Uniqueness is not checked.
                                                                                  Dim badgeSequenceEnd As Integer = ran.Next(1000, Int32.MaxValue)
                                                                                  ' Sequence number across all batches. For example,
                                                                                  ' batch i = 2 with x = 1 gives 1 + 50 * 2 = 101, so
                                                                                  ' names run from 1 to pagecount * 50.
                                                                                  Dim iCountForImage As Integer = x + batchSize * i

                                                                                  ' Create one Cardholder and one Badge
                                                                                  Dim clardholder As Cardholder = CType(_sdk.CreateEntity("Cardholder 2 " & iCountForImage, EntityType.Cardholder), Cardholder)
                                                                                  Dim badge As Credential = CType(_sdk.CreateEntity("Badge 2 " & iCountForImage, EntityType.Credential), Credential)

                                                                                  clardholder.FirstName = "Cardholder 2"
                                                                                  clardholder.LastName = "Last 2" & iCountForImage
                                                                                  badge.Format = New WiegandCsn32CredentialFormat(CLng(badgeSequenceEnd))

                                                                                  clardholder.Credentials.Add(badge)

                                                                                  ' Add a picture to the Cardholder
                                                                                  If bHasImage AndAlso picture IsNot Nothing Then clardholder.Picture = picture

                                                                              Next


                                                                          End Sub)
                    ' The batch number logged here is 0-based.
                    RaiseLoggedEvent("Junk data batch " & i & " of " & pagecount & " created", LOG_TYPE.DEBUG)
                    i += 1
                Catch ex As Exception
                    fails += 1
                    RaiseLoggedEvent("Junk data batch error #" & fails & " of 30: " & GetExceptionText(ex, 25), LOG_TYPE.DEBUG)
                End Try
            Loop

            ' Reaching 30 failures means some batches were never created.
            If fails >= 30 Then bSuccess = False


        Catch ex As Exception
            bSuccess = False
        Finally
            ' Disposed only after every batch has run, since all cardholders share this bitmap.
            If picture IsNot Nothing Then picture.Dispose()
        End Try


        Return bSuccess

    End Function


End Class
