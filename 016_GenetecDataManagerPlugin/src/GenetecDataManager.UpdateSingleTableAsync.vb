' Refreshes one named list from the Genetec SDK by passing UpdateGenericTableAsync an entity type,
' a table name, one mapper and a pair of updated/removed event raisers. The mapper's argument
' position differs by case, and the positions are not interchangeable. Timezones and their
' intervals go through a separate synchronous routine.
Option Explicit On

Imports DataManagerBase.modDataManagerEnums
Imports Ralvaria.Models
Imports RestSharp
Imports Genetec.Sdk
Imports Genetec.Sdk.Entities
Imports DataManagerBase.ModDataManager
Imports GenetecDataManagerPlugin.GenetecDataManager
Imports DataManagerBase

Partial Public Class GenetecDataManager
    Inherits cBaseDataManager

#Region "Update Single Table"

    Private Async Function UpdateSingleTableAsync(listName As DataManagerBase.modDataManagerEnums.LISTS, bPartial As Boolean) As Task(Of Boolean)
        ' Starts True, so any case that does not clear it reports success.
        Dim bCalled As Boolean = True
        Dim error_text As String = ""
        Select Case listName
            Case LISTS.GROUPS
                ' Groups, readers and zones put their mapper in the first mapper slot, while
                ' badges and doors use the second.
                If Not Await UpdateGenericTableAsync(EntityType.AccessRule, "groups", AddressOf MapGroupData, Nothing, Nothing, Nothing, Nothing, Nothing, AddressOf Me.RaiseGroupsUpdated, AddressOf Me.RaiseGroupsRemoved) Then bCalled = False

            Case LISTS.READERS
                If Not Await UpdateGenericTableAsync(EntityType.AccessPoint, "readers", AddressOf MapReaderData, Nothing, Nothing, Nothing, Nothing, Nothing, AddressOf Me.RaiseReadersUpdated, AddressOf Me.RaiseReadersRemoved) Then bCalled = False

            Case LISTS.USERS
                ' Users pass no mapper: the cardholder branch of UpdateGenericTableAsync maps them.
                If Not Await UpdateGenericTableAsync(EntityType.Cardholder, "users", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, AddressOf Me.RaiseUsersUpdated, AddressOf Me.RaiseUsersRemoved) Then bCalled = False

            Case LISTS.BADGES
                If Not Await UpdateGenericTableAsync(EntityType.Credential, "badges", Nothing, AddressOf MapBadgeData, Nothing, Nothing, Nothing, Nothing, AddressOf Me.RaiseBadgesUpdated, AddressOf Me.RaiseBadgesRemoved) Then bCalled = False

            Case LISTS.DOORS
                If Not Await UpdateGenericTableAsync(EntityType.Door, "doors", Nothing, AddressOf MapDoorData, Nothing, Nothing, Nothing, Nothing, AddressOf Me.RaiseDoorsUpdated, AddressOf Me.RaiseDoorsRemoved) Then bCalled = False

            Case LISTS.ZONES
                If Not Await UpdateGenericTableAsync(EntityType.Area, "zones", AddressOf MapZoneData, Nothing, Nothing, Nothing, Nothing, Nothing, AddressOf Me.RaiseZonesUpdated, AddressOf Me.RaiseZonesRemoved) Then bCalled = False

            Case LISTS.GROUPS_USERS
                ' Three cases query AccessRule entities; the table name and the slot of the mapper
                ' tell them apart. Group-user and group-reader links use the fourth slot.
                If Not Await UpdateGenericTableAsync(EntityType.AccessRule, "groups_users", Nothing, Nothing, Nothing, AddressOf MapGroupUserData, Nothing, Nothing, AddressOf Me.RaiseGroupsUsersUpdated, AddressOf Me.RaiseGroupsUsersRemoved) Then bCalled = False

            Case LISTS.GROUPS_READERS
                If Not Await UpdateGenericTableAsync(EntityType.AccessRule, "groups_readers", Nothing, Nothing, Nothing, AddressOf MapGroupReaderData, Nothing, Nothing, AddressOf Me.RaiseGroupsReadersUpdated, AddressOf Me.RaiseGroupsReadersRemoved) Then bCalled = False

            ' Either timezone list refreshes both tables together. The routine's outcome is not
            ' checked, so this case always returns True.
            Case LISTS.TIMEZONES, LISTS.TIMEZONE_INTERVALS
                UpdateTimezonesAndTimezoneIntervals(error_text)

            Case Else
                ' An unsupported list returns False, and the message names the enum member, e.g.
                ' "Single Table Update not supported for " followed by that member's name.
                bCalled = False
                error_text = "Single Table Update not supported for " & listName.ToString
        End Select

        ' False means either that a generic update reported failure or that the list is
        ' unsupported.
        Return bCalled

    End Function

#End Region

End Class
