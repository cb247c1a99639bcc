-- The report designs of XPressEntry on SQL Server, read by the report engine (XPressReports/cXPressReports.vb).
-- Each report starts with a line "-- report: NAME", then one line "-- filter: NAME" for each of its filters,
-- then the SQL it runs. A filter's value reaches the SQL as a parameter of its name in lower case with "_"
-- for each space ("Muster ID": @muster_id), NULL when it is left empty. The PDF lists the columns of the
-- SQL in their order, one line a row. Times are stored in UTC; a design shows them in the server's local
-- time (at its present offset from UTC), as the report's "Printed" line.

-- report: Current Occupancy by Zone
SELECT zones.name AS "Zone", users.last_name + ', ' + users.first_name AS "Name", CONVERT(varchar(16), DATEADD(minute, DATEPART(tz, SYSDATETIMEOFFSET()), user_occupancy.current_zone_timestamp), 120) AS "In Zone Since"
FROM user_occupancy
INNER JOIN users ON users.id = user_occupancy.id
INNER JOIN zones ON zones.id = user_occupancy.current_zone_id
WHERE user_occupancy.deleted_at IS NULL AND users.deleted_at IS NULL AND zones.deleted_at IS NULL AND zones.zone_outside = 0
ORDER BY zones.name, users.last_name, users.first_name;

-- report: Past Muster
-- filter: Muster ID
SELECT musters.name AS "Muster", muster_activities.user_name AS "Name", zones.name AS "Muster Point", muster_activities.status AS "Status", CONVERT(varchar(16), DATEADD(minute, DATEPART(tz, SYSDATETIMEOFFSET()), muster_activities.timestamp), 120) AS "Time"
FROM muster_activities
INNER JOIN musters ON musters.id = muster_activities.muster_id
LEFT JOIN zones ON zones.id = muster_activities.zone_end_id
WHERE muster_activities.deleted_at IS NULL AND muster_activities.muster_id = @muster_id
ORDER BY muster_activities.timestamp;
