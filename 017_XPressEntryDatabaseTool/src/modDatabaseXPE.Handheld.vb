Imports Ralvaria.DatabaseSync

Partial Module modDatabaseXPE

    ''' <summary>
    ''' The tables that the handheld sync sends (GetUpdatedAtForAllTables), as "server table" or
    ''' "server table:handheld table" where the handheld names it otherwise; users and badges and
    ''' the vehicle tables are listed apart.
    ''' </summary>
    Private ReadOnly s_aHandheldTables As String() = {"readers", "reader_profiles", "user_profiles:roles", "doors", "companies", "fingerprints", "groups", "groups_zones",
        "users_zones", "zones", "user_occupancy:users_last_zone", "messages", "muster_activities", "musters", "muster_sites", "muster_sites_muster_to_zones",
        "muster_sites_monitored_zones", "groups_users", "timezones", "timezone_intervals", "timezones_users", "groups_readers", "badge_types", "events",
        "events_users", "events_groups", "events_companies", "events_zones", "event_activities", "holidays", "groups_holidays", "timezone_dates",
        "activity_form_fields", "watch_lists", "udfs", "users_udfs", "badge_layouts", "maps", "map_views", "map_view_objects", "map_view_summaries",
        "reader_locations", "logins_ntids", "user_access_count", "validation_messages"}
    Private ReadOnly s_aHandheldVehicleTables As String() = {"vehicles", "vehicle_types", "users_vehicle_types"}

    ''' <summary>The CREATE statements of a handheld's database by its table names, but for users and badges (GetCreateUsersBadgesStatements).</summary>
    Public Function GenerateXPEHandheldDatabaseTablesSQL() As Hashtable
        Dim lst As New List(Of String)(s_aHandheldTables)
        If g_Settings IsNot Nothing AndAlso g_Settings.EnableVehicles Then lst.AddRange(s_aHandheldVehicleTables)
        Return BuildHandheldCreateStatements(lst)
    End Function

    ''' <summary>The CREATE statements of a handheld's users and badges tables.</summary>
    Public Function GetCreateUsersBadgesStatements() As Hashtable
        Return BuildHandheldCreateStatements({"users", "badges"})
    End Function

    Private Function BuildHandheldCreateStatements(lstTables As IEnumerable(Of String)) As Hashtable
        If g_htTableCreateStatements.Count = 0 Then CreateTableStatementsSQLite()
        Dim ht As New Hashtable
        For Each s In lstTables
            Dim parts = s.Split(":"c)
            Dim sName = parts(parts.Length - 1)
            ht(sName) = "CREATE TABLE IF NOT EXISTS " & sName & " " & g_htTableCreateStatements(parts(0))
        Next
        Return ht
    End Function

End Module
