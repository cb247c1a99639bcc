' Refreshes the Genetec entity cache and the data manager's synced tables against the SDK, one
' awaited query at a time. The cache load pages through an entity configuration query while the
' EntitiesAdded handler is detached and m_bLoadingEntities is set. The partial sync fills groups,
' readers, zones, doors, timezones and then group-reader links. The full sync adds users and
' badges after the partial sync succeeds.
Option Strict On

Imports DataManagerBase
Imports Genetec.Sdk
Imports Genetec.Sdk.Queries
Imports Ralvaria.Utilities


Partial Public Class GenetecDataManager
    Inherits cBaseDataManager

    ''' <summary>
    ''' Async Sub, so callers cannot await it or see its errors; outcomes are reported only as
    ''' logged events.
    ''' </summary>
    Private Async Sub LoadEntitiesIntoCacheAsync(query As EntityConfigurationQuery)
        Dim bComplete As Boolean = False
        Dim bSuccess As Boolean = False
        Dim sMessage As String = "Failed to pull all entities into cache for events"
        RaiseLoggedEvent("Caching entity GUIDs for software events", Logging.LOG_TYPE.DEBUG)

        Try
            ' Reset the page and size.
            query.Page = 1
            query.PageSize = m_iPageSize

            m_bLoadingEntities = True
            ' EntitiesAdded stays unhooked for the whole load and the delay after it.
            RemoveHandler _sdk.EntitiesAdded, AddressOf EntitiesAddedEventHandler

            While (bComplete = False)
                ' FromAsync wraps the query's Begin/End pair, so each page is awaited before the
                ' next is requested.
                Dim resultsEntities = Await Task.Factory.FromAsync(CType(query, ReportQuery).BeginQuery(Nothing, Nothing), AddressOf query.EndQuery, TaskCreationOptions.None)

                If (resultsEntities.Success = True) Then
                    ' A full page means more may follow. With a page size of 500 and 1200
                    ' entities, pages 1 and 2 are full and page 3 returns 200, which ends the
                    ' loop; an exact multiple costs one extra empty page.
                    If (resultsEntities.Data.Rows.Count >= m_iPageSize) Then
                        ' Move to the next page of data.
                        query.Page += 1
                    Else
                        bComplete = True
                        bSuccess = True
                    End If
                Else
                    ' A failed page stops paging with bSuccess still False, yet the handler is
                    ' still re-added below.
                    bComplete = True
                End If
            End While

            m_bLoadingEntities = False

            ' Delay before raising the event for perf reasons
            Await Task.Delay(2500)

            ' Register to hear about added entities
            AddHandler _sdk.EntitiesAdded, AddressOf EntitiesAddedEventHandler
        Catch ex As Exception
            Dim sEx As String = modGeneral.GetExceptionText(ex, 25)
            bSuccess = False
            m_bLoadingEntities = False
            sMessage = "Exception in caching entities: " & sEx
            ' Removing before adding keeps a single subscription whether or not the handler was
            ' attached when the exception hit.
            RemoveHandler _sdk.EntitiesAdded, AddressOf EntitiesAddedEventHandler
            AddHandler _sdk.EntitiesAdded, AddressOf EntitiesAddedEventHandler
        End Try

        If (bSuccess = True) Then
            RaiseLoggedEvent("Finished caching entities for software events", Logging.LOG_TYPE.DEBUG)
        Else
            RaiseLoggedEvent(sMessage, Logging.LOG_TYPE.ERROR)
        End If
    End Sub

    Private Async Function RunPartialUpdateAsync(bFromFullUpdate As Boolean) As Task(Of Boolean)
        Dim bResult As Boolean
        Dim sError As String

        bResult = True
        sError = ""

        ' Each table runs only if every earlier step succeeded, so the first failure skips the
        ' rest.
        If (bResult = True) Then bResult = Await UpdateGenericTableAsync(EntityType.AccessRule, "groups", AddressOf MapGroupData, Nothing, Nothing, Nothing, Nothing, Nothing, AddressOf RaiseGroupsUpdated, AddressOf RaiseGroupsRemoved)

        If (bResult = True) Then bResult = Await UpdateGenericTableAsync(EntityType.AccessPoint, "readers", AddressOf MapReaderData, Nothing, Nothing, Nothing, Nothing, Nothing, AddressOf RaiseReadersUpdated, AddressOf RaiseReadersRemoved)
        If (bResult = True) Then bResult = Await UpdateGenericTableAsync(EntityType.Area, "zones", AddressOf MapZoneData, Nothing, Nothing, Nothing, Nothing, Nothing, AddressOf RaiseZonesUpdated, AddressOf RaiseZonesRemoved)
        If (bResult = True) Then bResult = Await UpdateGenericTableAsync(EntityType.Door, "doors", Nothing, AddressOf MapDoorData, Nothing, Nothing, Nothing, Nothing, AddressOf RaiseDoorsUpdated, AddressOf RaiseDoorsRemoved)

        ' Runs whether or not the earlier tables succeeded; its failure fails the sync.
        If Not UpdateTimezonesAndTimezoneIntervals(sError) Then bResult = False

        ' Group-reader links run after groups, readers and timezones, and are skipped if any of
        ' them failed.
        If (bResult = True) Then bResult = Await UpdateGenericTableAsync(EntityType.AccessRule, "groups_readers", Nothing, Nothing, Nothing, AddressOf MapGroupReaderData, Nothing, Nothing, AddressOf RaiseGroupsReadersUpdated, AddressOf RaiseGroupsReadersRemoved)
        ' sError is filled only by the timezone step, so failures elsewhere log an empty detail.
        If (bResult = False) Then RaiseLoggedEvent("Error in Partial tables Sync: " & sError, Logging.LOG_TYPE.ERROR)

        Return bResult
    End Function

    Private Async Function UpdateTablesAsync() As Task(Of Boolean)
        Dim bResult As Boolean = False

        ' A full sync is the partial sync followed by cardholders and credentials.
        bResult = Await RunPartialUpdateAsync(True)

        ' Cardholder.
        If (bResult = True) Then bResult = Await UpdateGenericTableAsync(EntityType.Cardholder, "users", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, AddressOf RaiseUsersUpdated, AddressOf RaiseUsersRemoved)
        ' Badges run only once users have synced.
        If (bResult = True) Then bResult = Await UpdateGenericTableAsync(EntityType.Credential, "badges", Nothing, AddressOf MapBadgeData, Nothing, Nothing, Nothing, Nothing, AddressOf RaiseBadgesUpdated, AddressOf RaiseBadgesRemoved)

        Return bResult
    End Function
End Class
