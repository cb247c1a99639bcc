' Applies numbered, one-off database upgrade steps. RunMigration maps a step number to its step
' function and, on success, writes that number back through iDataMigration so the caller can
' record how far the upgrade got. Numbers with no matching step count as successes and leave
' iDataMigration as it was. The steps below create tables, triggers and indexes through
' CreateTableIfNecessary and ExecuteNonQuery, then backfill existing rows, treating a negative
' ExecuteNonQuery result as a failed statement. Many of them only show that failure in a message
' box and carry on. The dispatcher hands every step a Nothing connection and transaction, and
' steps 5 and 11 open and close their own connection from g_sConn instead.
Imports System.Data.Common
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Utilities

Partial Module modDatabaseXPE
    ''' <summary>
    ''' Runs the single step named by iMigrationNumber and returns its result. sErr is passed
    ''' through to the step, so after a False result it holds whatever message that step left there,
    ''' and some steps leave it untouched.
    ''' </summary>
    Private Function RunMigration(ByVal iMigrationNumber As Integer, ByRef iDataMigration As Integer, ByRef sErr As String) As Boolean
        Dim fResult As Boolean = True
        Dim fFound As Boolean = True
        ' Neither conn nor trans is ever assigned in this function, so every step receives Nothing
        ' for both.
        Dim conn As DbConnection = Nothing
        Dim trans As DbTransaction = Nothing

        Select Case iMigrationNumber
            Case 1
                fResult = RunMigration01()
            Case 2
                fResult = RunMigration02(conn, trans, sErr)
            Case 3
                fResult = RunMigration03(conn, trans, sErr)
            Case 4
                fResult = RunMigration04(conn, trans, sErr)
            Case 5
                fResult = RunMigration05(conn, trans, sErr)
            Case 6
                fResult = RunMigration06(conn, trans, sErr)
            Case 10
                fResult = RunMigration10(conn, trans, sErr)
            Case 11
                fResult = RunMigration11(conn, trans, sErr)
            Case 12
                fResult = RunMigration12(conn, trans, sErr)
            Case 13
                fResult = RunMigration13(conn, trans, sErr)
            Case 16
                fResult = RunMigration16(conn, trans, sErr)
            Case 17
                fResult = RunMigration17(conn, trans, sErr)

            Case 18
                fResult = RunMigration18(conn, trans, sErr)
            Case 20
                fResult = RunMigration20(conn, trans, sErr)
            Case 23
                fResult = RunMigration23(conn, trans, sErr)
            Case 27
                fResult = RunMigration27(conn, trans, sErr)
            Case 28
                fResult = RunMigration28(conn, trans, sErr)
            Case 32
                fResult = RunMigration32(conn, trans, sErr)
            Case 35
                fResult = RunMigration35(conn, trans, sErr)
            Case 36
                fResult = RunMigration36(conn, trans, sErr)
            Case 38
                fResult = RunMigration38(conn, trans, sErr)
            Case 40
                fResult = RunMigration40(conn, trans, sErr)
            Case 41
                fResult = RunMigration41(conn, trans, sErr)
            Case 43
                fResult = RunMigration43(conn, trans, sErr)
            Case 44
                fResult = RunMigration44(conn, trans, sErr)
            Case 50
                fResult = RunMigration50(conn, trans, sErr)
            Case 54
                fResult = RunMigration54(conn, trans, sErr)
            Case 56
                fResult = RunMigration56(conn, trans, sErr)
            Case 58
                fResult = RunMigration58(conn, trans, sErr)
            Case 59
                fResult = RunMigration59(conn, trans, sErr)
            Case 66
                fResult = RunMigration66(conn, trans, sErr)
            Case 68
                fResult = RunMigration68(conn, trans, sErr)
            Case 78
                fResult = RunMigration78(conn, trans, sErr)
            Case 83
                fResult = RunMigration83(conn, trans, sErr)
            Case 86
                fResult = RunMigration86(conn, trans, sErr)
            Case 87
                fResult = RunMigration87(conn, trans, sErr)
            Case 98
                fResult = RunMigration98(conn, trans, sErr)
            Case 103
                fResult = RunMigration103(conn, trans, sErr)
            Case 108
                fResult = RunMigration108(conn, trans, sErr)
            Case 109
                fResult = RunMigration109(conn, trans, sErr)
            Case 115
                fResult = RunMigration115(conn, trans, sErr)
            Case 117
                fResult = RunMigration117(conn, trans, sErr)
            Case 121
                fResult = RunMigration121(conn, trans, sErr)
            Case 132
                fResult = RunMigration132(conn, trans, sErr)
            Case 135
                fResult = RunMigration135(conn, trans, sErr)
            Case 136
                fResult = RunMigration136(conn, trans, sErr)
            Case 152
                fResult = RunMigration152(conn, trans, sErr)
            Case 161
                fResult = RunMigration161(conn, trans, sErr)
            Case 164
                fResult = RunMigration164(conn, trans, sErr)
            Case 165
                fResult = RunMigration165(conn, trans, sErr)
            Case 169
                fResult = RunMigration169(conn, trans, sErr)
            Case 172
                fResult = RunMigration172(conn, trans, sErr)
            Case 175
                fResult = RunMigration175(conn, trans, sErr)
            Case 178
                fResult = RunMigration178(conn, trans, sErr)
            Case 188
                fResult = RunMigration188(conn, trans, sErr)
            Case 193
                fResult = RunMigration193(conn, trans, sErr)
            Case 195
                fResult = RunMigration195(conn, trans, sErr)
            Case 198
                fResult = RunMigration198(conn, trans, sErr)
            Case 205
                fResult = RunMigration205(conn, trans, sErr)
            Case 206
                fResult = RunMigration206(conn, trans, sErr)
            Case 207
                fResult = RunMigration207(conn, trans, sErr)
            Case 209
                fResult = RunMigration209(conn, trans, sErr)
            Case 210
                fResult = RunMigration210(conn, trans, sErr)
            Case 214
                fResult = RunMigration214(conn, trans, sErr)
            Case 220
                fResult = RunMigration220(conn, trans, sErr)
            Case 227
                fResult = RunMigration227(conn, trans, sErr)
            Case 230
                fResult = RunMigration230(conn, trans, sErr)
            Case 243
                fResult = RunMigration243(conn, trans, sErr)
            Case 260
                fResult = RunMigration260(conn, trans, sErr)
            Case 270
                fResult = RunMigration270(conn, trans, sErr)
            Case 278
                fResult = RunMigration278(conn, trans, sErr)
            Case 280
                fResult = RunMigration280(conn, trans, sErr)
            Case 282
                fResult = RunMigration282(conn, trans, sErr)
            Case 283
                fResult = RunMigration283(conn, trans, sErr)
            Case 285
                fResult = RunMigration285(conn, trans, sErr)
            Case 287
                fResult = RunMigration287(conn, trans, sErr)
            Case 289
                fResult = RunMigration289(conn, trans, sErr)
            Case 291
                fResult = RunMigration291(conn, trans, sErr)
            Case 301
                fResult = RunMigration301(conn, trans, sErr)
            Case 303
                fResult = RunMigration303(conn, trans, sErr)
            Case 305
                fResult = RunMigration305(conn, trans, sErr)
            Case 307
                fResult = RunMigration307(conn, trans, sErr)
            Case 313
                fResult = RunMigration313(conn, trans, sErr)
            Case 319
                fResult = RunMigration319(conn, trans, sErr)
            Case 323
                fResult = RunMigration323(conn, trans, sErr)
            Case 328
                fResult = RunMigration328(conn, trans, sErr)
            Case 330
                fResult = RunMigration330(conn, trans, sErr)
            Case 332
                fResult = RunMigration332(conn, trans, sErr)
            Case 334
                fResult = RunMigration334(conn, trans, sErr)
            Case 335
                fResult = RunMigration335(conn, trans, sErr)
            Case 337
                fResult = RunMigration337(conn, trans, sErr)
            ' Step numbers not listed, such as 7, 8 or 9, have no work to do. They report success
            ' but are not recorded as run.
            Case Else
                fFound = False
                fResult = True
        End Select

        ' A step's number is written back only when it exists and succeeded. For example, step 10
        ' returning True sets iDataMigration to 10, while step 10 returning False or a call for
        ' step 7 leaves the caller's value unchanged.
        If fFound Then
            If fResult Then
                iDataMigration = iMigrationNumber
            End If
        End If

        Return fResult
    End Function

    ''' <summary>
    ''' Step 1 does nothing and returns True, so the dispatcher records it as done.
    ''' </summary>
    Private Function RunMigration01() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Adds triggers that flag pictures as having thumbnails, then flags existing rows. The step
    ''' returns False only when an exception is thrown, because failed statements are just shown in
    ''' a message box.
    ''' </summary>
    Private Function RunMigration02(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 2")
        Dim fResult As Boolean = True
        Try


            ' The tables must exist before the triggers and updates below can refer to them.
            CreateTableIfNecessary("pictures", sErr, conn, trans, Nothing, Nothing)
            CreateTableIfNecessary("catalog_item_pictures", sErr, conn, trans, Nothing, Nothing)
            Dim strSQL As String

            ' The trigger is dropped first so that re-creating it does not fail when this step
            ' runs on a database that already has it.
            strSQL = "DROP TRIGGER IF EXISTS update_pictures_thumbnails_created"
            ExecuteNonQuery(strSQL, sErr, conn, trans, 0)
            ' After any update of the tiny column, the trigger sets thumbnails_created to 1
            ' wherever thumbnail or tiny is non-null. A row counts as having thumbnails when at
            ' least one of the two is set.
            strSQL = "CREATE TRIGGER [update_pictures_thumbnails_created] AFTER UPDATE OF [tiny] ON pictures BEGIN     UPDATE pictures SET thumbnails_created = 1 WHERE  NOT((thumbnail IS NULL) AND (tiny IS NULL)) " & _
                     " ; END"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                MsgBox(sErr)
            End If
            strSQL = "DROP TRIGGER IF EXISTS update_catalog_item_pictures_thumbnails_created"
            ' A literal is passed as the error text here, so any message from this drop does not
            ' reach sErr.
            ExecuteNonQuery(strSQL, "", conn, trans, 0)
            strSQL = "CREATE TRIGGER [update_catalog_item_pictures_thumbnails_created] AFTER UPDATE OF [tiny] ON catalog_item_pictures BEGIN     UPDATE catalog_item_pictures SET thumbnails_created = 1 WHERE NOT((thumbnail IS NULL) AND (tiny IS NULL)) ; END"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                MsgBox(sErr)
            End If

            ' The triggers only fire on later updates of tiny, so existing rows are flagged here.
            ' For example, a row with thumbnail set, tiny NULL and thumbnails_created 0 becomes 1,
            ' while a row with both columns NULL stays 0.
            strSQL = "UPDATE pictures SET thumbnails_created = 1 WHERE (thumbnails_created = 0) AND  NOT((thumbnail IS NULL) AND (tiny IS NULL))"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                MsgBox(sErr)
            End If
            CreateTableIfNecessary("catalog_item_pictures", sErr, conn, trans, Nothing, Nothing)
            strSQL = "UPDATE catalog_item_pictures SET thumbnails_created = 1 WHERE (thumbnails_created = 0) AND NOT((thumbnail IS NULL) AND (tiny IS NULL));"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                MsgBox(sErr)
            End If
        Catch ex As Exception
            ' Only this exception path changes the result. The exception text is stored in sErr
            ' for the caller.
            fResult = False
            sErr = GetExceptionText(ex, 25)
        End Try
        Return fResult
    End Function
    ''' <summary>
    ''' Copies each user's badge numbers into the badges table as separate rows linked by user_id.
    ''' </summary>
    Private Function RunMigration03(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 3")
        Dim strSQL As String
        Dim fResult As Boolean = True
        Try
            ' With no users table there is nothing to copy, so the step counts as done rather than
            ' failed.
            If GetTableSchema("users", conn) = "" Then
                Return True
            End If
            CreateTableIfNecessary("badges", sErr, conn, trans, Nothing, Nothing)
            ' Rows whose badge_no is NULL or empty are skipped. A user with id 7, badge_no 'A1'
            ' and alternate_badge_no 'B2' ends up with two badge rows, ('A1', 7) and ('B2', 7).
            ' Nothing checks for existing rows, so each run inserts the rows again.
            strSQL = "INSERT INTO BADGES (badge_no, user_id, created_at, updated_at) SELECT badge_no, id, NOW(), NOW() from USERS where users.badge_no IS NOT NULL and users.badge_no <> ''"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                ' A failure of the main badge copy fails the step, while a failure of the
                ' alternate copy below is only shown.
                Return (False)
            End If
            strSQL = "INSERT INTO BADGES (badge_no, user_id, created_at, updated_at) SELECT alternate_badge_no, id, NOW(), NOW() from USERS where users.alternate_badge_no IS NOT NULL and users.alternate_badge_no <> ''"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                MsgBox(sErr)
            End If
        Catch ex As Exception
            ' sErr is not set on an exception, so the caller sees whatever text it already held.
            fResult = False
        End Try
        Return fResult
    End Function


    ''' <summary>
    ''' Indexes the badge tables and links each badge activity to its user's current badge.
    ''' </summary>
    Private Function RunMigration04(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 4")
        Dim fResult As Boolean = True
        Dim strSQL As String
        Try
            CreateTableIfNecessary("badges", sErr, conn, trans, Nothing, Nothing)
            CreateTableIfNecessary("badge_activities", sErr, conn, trans, Nothing, Nothing)

            ' Index creation failures are only shown. Only the final update can fail the step,
            ' apart from an exception.
            strSQL = "CREATE INDEX IF NOT EXISTS badge_activities_user_id ON badge_activities(user_id)"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                MsgBox(sErr)
            End If

            ' The indexes are created before the update so they exist when its correlated lookup
            ' on badges by user_id and deleted_at runs.
            strSQL = "CREATE INDEX IF NOT EXISTS badges_deleted_at ON badges(deleted_at)"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                MsgBox(sErr)
            End If
            strSQL = "CREATE INDEX IF NOT EXISTS badges_user_id ON badges(user_id)"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                MsgBox(sErr)
            End If
            strSQL = "CREATE INDEX IF NOT EXISTS badges_deleted_at_user_id ON badges(deleted_at,user_id)"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                MsgBox(sErr)
            End If

            ' No WHERE clause is used, so every activity row is rewritten. A row whose user has no
            ' badge with a NULL deleted_at gets a NULL badge_id.
            strSQL = "UPDATE badge_activities SET badge_id=(select id from badges where badge_activities.user_id = badges.user_id AND badges.deleted_at IS NULL), updated_at=NOW()"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                fResult = False
            End If
        Catch ex As Exception
            fResult = False
        End Try

        Return fResult
    End Function

    ''' <summary>
    ''' Copies each user's single group_id into the groups_users link table.
    ''' </summary>
    Private Function RunMigration05(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 5")
        Try
            ' The Nothing connection passed in is replaced by a new one opened here, and the
            ' Finally block closes it.
            conn = NewDBConnection(g_sConn)
            conn.Open()

            ' A missing users or groups table fails the step. The early Return still passes
            ' through Finally, so the connection is closed.
            If GetTableSchema("users", conn) = "" Then
                Return False
            End If
            If GetTableSchema("groups", conn) = "" Then
                Return False
            End If
            CreateTableIfNecessary("groups_users", sErr, conn, trans, Nothing, Nothing)
            ' Users with a NULL group_id are skipped. A user with id 12 and group_id 4 gets the
            ' link row (4, 12).
            Dim strSQL As String = "INSERT INTO groups_users (group_id, user_id, created_at, updated_at) SELECT group_id, id, NOW(), NOW() from USERS where users.group_id IS NOT NULL"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                MsgBox(sErr)
            End If
        Catch ex As Exception
            ' trans is Nothing in this step, so the rollback is never reached; the exception is
            ' shown and the step fails.
            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open AndAlso Not trans Is Nothing Then
                trans.Rollback()
            End If
            MsgBox(ex.Message)
            Return False
        Finally
            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
        ' This line is reached after a shown insert error too, so the step is recorded even when
        ' the insert failed.
        Return True

    End Function

    ''' <summary>
    ''' Marks older badge activities as granted at the server reader. The step fails when either
    ''' table is missing or the update fails.
    ''' </summary>
    Private Function RunMigration06(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 6")
        Dim strSQL As String = ""
        Dim fResult As Boolean = True
        Try
            If GetTableSchema("readers", conn) = "" Then
                Return False
            End If
            If GetTableSchema("badge_activities", conn) = "" Then
                Return False
            End If
            ' The reader id comes from FindOrCreateServerReader and is joined into the SQL text.
            ' For example, id 3 gives "... entry_granted=1,reader_id = 3 WHERE entry_granted IS
            ' NULL".
            Dim iFindOrCreateServerReader As Integer = FindOrCreateServerReader(conn, trans, "")
            ' Only rows with a NULL entry_granted change, so rows that already have a value,
            ' including 0, keep both their flag and their reader.
            strSQL = "update badge_activities set entry_granted=1,reader_id = " & iFindOrCreateServerReader & " WHERE entry_granted IS NULL"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                fResult = False
            End If
        Catch ex As Exception
            fResult = False

        End Try
        Return fResult
    End Function

    ''' <summary>
    ''' Copies each activity's badge number from its linked badge row. The step fails if any of the
    ''' three tables is missing or the update fails.
    ''' </summary>
    Private Function RunMigration10(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 10")
        Dim fResult As Boolean = True
        Dim strSQL As String
        Try

            If GetTableSchema("users", conn) = "" Then
                Return False
            End If
            If GetTableSchema("badge_activities", conn) = "" Then
                Return False
            End If
            If GetTableSchema("badges", conn) = "" Then
                Return False
            End If
            CreateTableIfNecessary("badge_activities", sErr, conn, trans, Nothing, Nothing)
            ' Rows with a NULL badge_id or a badge_id of -1 are left alone. A badge_id that
            ' matches no badge sets badge_no to NULL. For example, badge_id 5 whose badge row
            ' holds 'A1' gets badge_no 'A1'.
            strSQL = "UPDATE badge_activities SET badge_no = (select badge_no from badges where badges.id = badge_activities.badge_id) WHERE (badge_id IS NOT NULL) AND (badge_id <> -1)"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                fResult = False
            End If
        Catch ex As Exception
            fResult = False
        End Try
        Return fResult
    End Function
    ''' <summary>
    ''' Fills empty reader profile defaults. Only empty strings match, so NULL values stay NULL.
    ''' Like step 5, it opens and closes its own connection and returns True even after a failed
    ''' update is shown, so the step is recorded.
    ''' </summary>
    Private Function RunMigration11(ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef sErr As String) As Boolean
        UpdateSplashStatus(GetLocalizedResource("modDatabaseXPE_2150_Running_Migration") & " 11")
        Dim fResult As Boolean = True
        Dim strSQL As String
        Try
            conn = NewDBConnection(g_sConn)
            conn.Open()

            ' A missing reader_profiles table fails the step, and Finally still closes the
            ' connection opened above.
            If GetTableSchema("reader_profiles", conn) = "" Then
                Return False
            End If
            ' The two updates are independent. A failure of the first is shown and the second
            ' still runs, and neither failure changes fResult.
            strSQL = "UPDATE reader_profiles SET default_wiegand_format = 'Wiegand26' WHERE default_wiegand_format=''"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                MsgBox(sErr)
            End If
            strSQL = "UPDATE reader_profiles SET default_facility_code = '1' WHERE default_facility_code=''"
            If ExecuteNonQuery(strSQL, sErr, conn, trans, 0) < 0 Then
                MsgBox(sErr)
            End If
        Catch ex As Exception
            ' trans is Nothing here, so no rollback runs; the message is shown and the step fails.
            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open AndAlso Not trans Is Nothing Then
                trans.Rollback()
            End If
            MsgBox(ex.Message)
            fResult = False
        Finally
            If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
        Return fResult

    End Function

End Module
