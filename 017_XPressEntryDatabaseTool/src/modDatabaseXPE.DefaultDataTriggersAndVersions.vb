' Seeds the default rows a new database needs, builds and removes the SQLite triggers that copy
' external_users rows into users, pictures, companies and badges, and manages the trigger on
' pictures. It also walks the schema version numbers to decide which migrations to run.
' MigrateDatabaseIfNeeded, CheckDBVersion and GetMaxDBVersion share the module flag bJustChecking
' and g_Settings.DBVersion. GetMaxDBVersion sets the flag around the walk, so the same loop
' reports the highest version without migrating or writing settings. The default-data and trigger
' routines take the caller's connection and transaction, so their statements commit or roll back
' with the caller's work.
Imports System.Data.Common
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Models
Imports Ralvaria.RFID
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging
Imports Ralvaria.Utilities.modEncryption
Imports Ralvaria.Utilities.modJSON
Imports Ralvaria.Utilities.modSQLHelpers
Imports XPressEntryDatabaseTool.globals
Imports XPressEntryDatabaseTool.modDatabaseTool

Partial Module modDatabaseXPE

    ''' <summary>
    ''' Each block first counts matching rows and inserts only when the count is 0, so running this
    ''' again on a seeded database adds nothing. Blocks run in dependency order: zones exist before
    ''' the door and group links that look them up by subquery, and the Admin profile exists before
    ''' the administrator user that references it.
    ''' </summary>
    Public Sub CreateXPEDefaultData(conn As DbConnection, trans As DbTransaction)
        Dim sq As String
        Dim s2 As String
        Dim s3 As String

        ' The checks match on permission flags, not names, so any existing admin role, even one
        ' with a different name, stops the Admin insert.
        If ExecuteScalarQuery("SELECT COUNT(*) from roles where is_admin <> 0 ", g_sConn, conn, trans) = 0 Then
            sq = "INSERT INTO roles (name, is_admin, can_edit_records,can_view_records ,can_enter_exit_users, can_set_badge_status,can_print_badges, created_at, updated_at) VALUES ('Admin',1,1,1,1,1,1, NOW(), NOW())"
            ExecuteNonQuery(sq, s3, conn, trans)
        End If
        ' An "editor" here is any non-admin role with can_edit_records = 1. The viewer check below
        ' also excludes editors, so the three roles are told apart by flag combination.
        If ExecuteScalarQuery("SELECT COUNT(*) from roles where is_admin = 0 and can_edit_records = 1", g_sConn, conn, trans) = 0 Then
            s3 = "INSERT INTO roles (name, is_admin, can_edit_records,can_view_records ,can_enter_exit_users, can_set_badge_status,can_print_badges, created_at, updated_at) VALUES ('Editor',0,1,1,1,1,1, NOW(), NOW())"
            ExecuteNonQuery(s3, sq, conn, trans)
        End If
        If ExecuteScalarQuery("SELECT COUNT(*) from roles where is_admin = 0 and can_edit_records = 0 and can_view_records = 1", g_sConn, conn, trans) = 0 Then
            sq = "INSERT INTO roles (name, is_admin, can_edit_records,can_view_records ,can_enter_exit_users, can_set_badge_status,can_print_badges, created_at, updated_at) VALUES ('Viewer',0,0,1,1,1,1, NOW(), NOW())"
            ExecuteNonQuery(sq, s3, conn, trans)
        End If
        ' Profiles are told apart only by can_login_handheld. Entrant is seeded as the default
        ' profile, and Admin is not.
        If ExecuteScalarQuery("SELECT COUNT(*) from user_profiles where can_login_handheld <> 0 ", g_sConn, conn, trans) = 0 Then
            s3 = "INSERT INTO user_profiles (name, can_login_handheld, is_default, created_at, updated_at) VALUES ('Admin',1,0, NOW(), NOW())"
            ExecuteNonQuery(s3, sq, conn, trans)
        End If
        If ExecuteScalarQuery("SELECT COUNT(*) from user_profiles where can_login_handheld = 0 ", g_sConn, conn, trans) = 0 Then
            sq = "INSERT INTO user_profiles (name, can_login_handheld, is_default, created_at, updated_at) VALUES ('Entrant',0,1, NOW(), NOW())"
            ExecuteNonQuery(sq, s3, conn, trans)
        End If
        ' Finds the earliest built-in administrator: not linked to an external record and not
        ' soft-deleted. The query is reused below, unchanged, as a subquery in the login insert.
        Dim sCmd As String = "SELECT top 1 users.id from users WHERE last_name = 'Administrator' AND first_name = 'Company' and (external_id is null or external_id = '') and (deleted_at is null or deleted_at = '') order by id"
        ' The count is taken before the user insert. A missing login is then detected even when
        ' the administrator user already exists, and the reverse also holds.
        Dim bc As Integer = ExecuteScalarQuery("SELECT COUNT(*) from logins where role_id = 1 ", g_sConn, conn, trans)
        Dim iadmin As Integer = ExecuteScalarQuery(sCmd, "", conn, trans)
        ' The administrator user is created before its login, so the sCmd subquery in the login
        ' insert finds this row.
        If iadmin = 0 Then
            s3 = "INSERT INTO users (first_name, last_name, user_profile_id, created_at, updated_at) VALUES ('Company', 'Administrator', (SELECT id from user_profiles WHERE name = 'Admin'), NOW(), NOW())"
            ExecuteNonQuery(s3, s2, conn, trans)
        End If

        If bc = 0 Then
            ' A bcrypt salt is made here and then used to hash the default password. Both results
            ' are placed straight into the INSERT text, along with the salt and an
            ' encryption_method value of 1.
            Dim sSalt As String = CreateSalt(eXPEEncryptionMethod.bcrypt, "admin")
            Dim p As String = GetCryptedPassword(sSalt, "DEFAULT_ADMIN_PASSWORD", eXPEEncryptionMethod.bcrypt)
            ' The login's user_id comes from the sCmd subquery at insert time, so it binds to
            ' whichever administrator row that query picks first by id.
            s2 = "INSERT INTO logins (username,password,salt,encryption_method,role_id,approved_by,user_added,user_id,added_from,is_revoked,is_denied,pw_creation_date,created_at,updated_at)" & _
                 "VALUES ('admin', '" & p & "', '" & sSalt & "', 1, 1, -1, 1, (" & sCmd & "), 'Central User', 0,0, NOW(), NOW(), NOW())"
            ExecuteNonQuery(s2, s3, conn, trans)
        End If

        ' Both groups are inserted only when the table is completely empty. Below, only All Access
        ' is linked to a zone, which leaves No Access with no zones.
        If ExecuteScalarQuery("Select COUNT(*) from groups", "", conn, trans) = 0 Then
            s3 = "INSERT INTO groups (name, created_at, updated_at) VALUES ('All Access', NOW(), NOW())"
            ExecuteNonQuery(s3, s2, conn, trans)
            s2 = "INSERT INTO groups (name, created_at, updated_at) VALUES ('No Access', NOW(), NOW())"
            ExecuteNonQuery(s2, s3, conn, trans)
        End If
        ' Zones are told apart by zone_outside (0 is Building, 1 is Outside), and the door and
        ' group-zone inserts below select on that flag.
        If ExecuteScalarQuery("SELECT COUNT(*) from zones", "", conn, trans) = 0 Then
            s3 = "INSERT INTO zones (name,zone_outside,description, created_at, updated_at) VALUES ('Building',0, '', NOW(), NOW())"
            ExecuteNonQuery(s3, s2, conn, trans)
            s2 = "INSERT INTO zones (name,zone_outside,description, created_at, updated_at) VALUES ('Outside',1, '', NOW(), NOW())"
            ExecuteNonQuery(s2, s3, conn, trans)
        End If
        ' The test door's zone_1 is the outside zone and its zone_2 is the building zone, both
        ' found by zone_outside.
        If ExecuteScalarQuery("SELECT COUNT(*) from doors", "", conn, trans) = 0 Then
            s3 = "INSERT INTO doors (name,access_direction,zone_1_id,zone_2_id,created_at, updated_at) VALUES ('Test Door', 1, (SELECT zones.id from zones WHERE zone_outside <> 0), (SELECT zones.id from zones WHERE zone_outside=0),NOW(),NOW())"
            ExecuteNonQuery(s3, s2, conn, trans)
        End If
        If ExecuteScalarQuery("SELECT COUNT(*) from groups_zones", "", conn, trans) = 0 Then
            s2 = "INSERT INTO groups_zones (group_id,zone_id, created_at, updated_at) VALUES ((SELECT groups.id from groups WHERE name='All Access'), (SELECT zones.id from zones WHERE zones.zone_outside=0),NOW(),NOW())"
            ExecuteNonQuery(s2, s3, conn, trans)
        End If
        'reader_profiles
        If ExecuteScalarQuery("SELECT COUNT(*) from reader_profiles where name='Default'", "", conn, trans) = 0 Then
            ' A freshly constructed ReaderProfileData supplies the default settings. The JSON is
            ' sent as a parameter rather than concatenated, so quotes inside it need no escaping.
            Dim sJSON As String = New ReaderProfileData().SerializedJsonSettings()
            Dim lpbd As New List(Of DbParameter)

            lpbd.Add(NewDbParameter("json_settings", DbType.String, sJSON))
            s3 = "INSERT INTO reader_profiles (name,json_settings, created_at, updated_at) VALUES ('Default',@json_settings, NOW(), NOW())"
            ExecuteNonQuery(s3, lpbd, s2, conn, trans)
        End If
        ' Guarded by name, so a Generic type is added even when other badge types exist. All of
        ' its feature flags start at 0.
        If ExecuteScalarQuery("SELECT COUNT(*) FROM badge_types WHERE name='Generic'", "", conn, trans) = 0 Then
            s2 = "INSERT INTO badge_types (name, description,temporary,visitor,guest,badges_contain_battery,auto_exit_on_interval, is_uhf, created_at, updated_at) VALUES ('Generic', '', 0,0,0,0,0,0, NOW(), NOW())"
            ExecuteNonQuery(s2, s3, conn, trans)
        End If

    End Sub
    ''' <summary>
    ''' Builds the SQLite triggers that keep users, pictures, companies and badges in step with
    ''' external_users. A failed statement is logged and the next trigger is still attempted, with
    ''' sErr holding the latest error. Because of IF NOT EXISTS, an edited trigger body takes effect
    ''' only after ExternalUsersTriggersDrop has removed the old trigger.
    ''' </summary>
    Public Sub ExternalUsersTriggersCreate(conn As DbConnection, trans As DbTransaction, ByRef sErr As String)
        ' Other connection types get no triggers and no error.
        If TypeOf conn Is SQLite.SQLiteConnection Then

            Dim sQry As String = ""
            ' The statement order inside the insert trigger matters. Pictures and companies are
            ' written before the users row, so its picture_id and company_id subqueries find them.
            ' The users row is written before badges, so their user_id subquery finds it. Each
            ' UPDATE runs before its guarded INSERT, so it touches only rows that already existed.
            ' A company that matches only a soft-deleted row is revived rather than duplicated. A
            ' nonzero watch_list sets the badge's invalid text to 'on Watch List'; otherwise the
            ' text is empty.
            sQry =
            "CREATE TRIGGER IF NOT EXISTS external_users_create AFTER INSERT ON external_users " & _
            " BEGIN " & _
            " INSERT INTO pictures (external_id, picture, thumbnails_created, updated_at, created_at) " & _
            "SELECT NEW.id, NEW.picture, 0, NOW(),NOW() WHERE NEW.picture IS NOT NULL AND NOT EXISTS(SELECT id from pictures where pictures.external_id=NEW.id); " & _
            " UPDATE pictures SET external_id=NEW.id, picture=NEW.picture, thumbnails_created=0, updated_at=NOW(), created_at=NOW() WHERE NEW.picture IS NOT NULL AND pictures.external_id=NEW.id; " & _
            " INSERT INTO companies (name, updated_at, created_at) SELECT NEW.company_name, NOW(), NOW() WHERE NEW.company_name IS NOT NULL AND NEW.company_name <> ''  AND NOT EXISTS (select id from companies where name=NEW.company_name and deleted_at IS NULL); " & _
            " UPDATE companies SET name = NEW.company_name, deleted_at=NULL,updated_at=NOW(), created_at=NOW() WHERE NEW.company_name IS NOT NULL AND NEW.company_name <> ''  AND name=NEW.company_name and deleted_at IS NOT NULL; " & _
            " " & _
            " INSERT INTO users (external_id, first_name, last_name, mi, role_id, company_id, picture_id, updated_at, created_at) " & _
            "SELECT NEW.id, NEW.first_name, NEW.last_name, '',(select id from roles where roles.name=NEW.user_type LIMIT 1),(select id from companies where companies.name=NEW.company_name LIMIT 1), (select id from pictures where pictures.external_id=NEW.id LIMIT 1), NOW(),NOW() WHERE NOT EXISTS (select external_id from users where users.external_id=NEW.id); " & _
            " UPDATE users SET first_name=NEW.first_name, last_name=NEW.last_name, mi='',role_id = (select id from roles where roles.name=NEW.user_type LIMIT 1),company_id=(select id from companies where companies.name=NEW.company_name LIMIT 1), picture_id=(select id from pictures where pictures.external_id=NEW.id LIMIT 1), updated_at=NOW(),created_at=NOW(),deleted_at=NULL WHERE external_id=NEW.id; " & _
            " " & _
            " UPDATE BADGES SET badge_no=NEW.raw_card_scan,raw_badge_data=NEW.raw_card_scan, " & _
            "            invalid=(CASE WHEN NEW.watch_list <> 0 THEN 'on Watch List' ELSE '' END), " & _
            "           user_id=(select id from users where users.external_id=NEW.id LIMIT 1), " & _
            "            updated_at=NOW(), deleted_at=NULL,expiration_date=NEW.expiration_date " & _
            "      WHERE badges.external_id=NEW.raw_card_scan; " & _
            " " & _
            " INSERT INTO BADGES (external_id, badge_no,raw_badge_data, " & _
            "            invalid, " & _
            "            user_id, " & _
            "             updated_at, deleted_at,expiration_date) " & _
            "     SELECT " & _
            "          NEW.raw_card_scan,NEW.raw_card_scan,NEW.raw_card_scan, " & _
            "            (CASE WHEN NEW.watch_list <> 0 THEN 'on Watch List' ELSE '' END), " & _
            "            (select id from users where users.external_id=NEW.id LIMIT 1),   " & _
            "    NOW(),NULL,NEW.expiration_date  " & _
            "      WHERE NEW.raw_card_scan IS NOT NULL AND NOT EXISTS (select id from badges where badges.external_id=NEW.raw_card_scan); " & _
            " " & _
            " END;"

            ' A negative return from ExecuteNonQuery is treated as failure. The error text in sErr
            ' is logged, and creation continues.
            Dim iexists As Integer = ExecuteNonQuery(sQry, sErr, conn, trans)
            If iexists < 0 Then
                AddToAppSpecificDatabaseLog(sErr, LOG_TYPE.ERR)
            End If

            ' The first UPDATE skips a NULL new picture, so clearing the picture keeps the old row.
            ' A picture with no row yet is handled by the INSERT instead. users.picture_id is
            ' always re-pointed afterwards.
            sQry = "CREATE TRIGGER IF NOT EXISTS external_users_update_picture AFTER UPDATE of picture ON external_users " & _
            " BEGIN " & _
            " UPDATE pictures set picture=NEW.picture,thumbnails_created=0,thumbnail=NULL, tiny=NULL, picture_size=0 WHERE NEW.picture IS NOT NULL AND NEW.picture IS NOT OLD.picture and NEW.id = pictures.external_id; " & _
            " INSERT INTO pictures (external_id, picture, thumbnails_created, updated_at, created_at) " & _
            "         SELECT NEW.id, NEW.picture, 0, NOW(),NOW() " & _
            "  WHERE NEW.picture IS NOT NULL AND OLD.picture IS NULL AND NOT EXISTS(SELECT id from pictures where pictures.external_id=NEW.id); " & _
            " UPDATE users set updated_at=NOW(),picture_id=(select id from pictures where pictures.external_id=NEW.id) where users.external_id=NEW.id; " & _
            " END;"
            iexists = ExecuteNonQuery(sQry, sErr, conn, trans)
            If iexists < 0 Then
                AddToAppSpecificDatabaseLog(sErr, LOG_TYPE.ERR)
            End If


            ' A company row is added only when the name actually changed to a non-blank value with
            ' no live match. The users' company_id is then re-pointed on every update of that
            ' column, and becomes NULL when no company has the name.
            sQry =
                "CREATE TRIGGER IF NOT EXISTS external_users_update_company AFTER UPDATE of company_name ON external_users " & _
            " BEGIN " & _
            " INSERT INTO companies (name, updated_at, created_at) SELECT NEW.company_name, NOW(), NOW() WHERE NEW.company_name IS NOT NULL AND NEW.company_name <> '' AND NEW.company_name IS NOT OLD.company_name AND NOT EXISTS (select id from companies where name=NEW.company_name and deleted_at IS NULL); " & _
            " UPDATE users set updated_at=NOW(),company_id=(select id from companies where companies.name=NEW.company_name LIMIT 1) where users.external_id=NEW.id; " & _
            " END;"
            iexists = ExecuteNonQuery(sQry, sErr, conn, trans)
            If iexists < 0 Then
                AddToAppSpecificDatabaseLog(sErr, LOG_TYPE.ERR)
            End If


            ' IS NOT compares NULLs as values, so a change to or from NULL counts as a change. An
            ' unknown user_type sets role_id to NULL.
            sQry =
                "CREATE TRIGGER IF NOT EXISTS external_users_update_role AFTER UPDATE of user_type ON external_users " & _
            " BEGIN " & _
            " UPDATE users set updated_at=NOW(),role_id=(select id from roles where roles.name=NEW.user_type LIMIT 1) where users.external_id=NEW.id AND NEW.user_type IS NOT OLD.user_type; " & _
            " END;"
            iexists = ExecuteNonQuery(sQry, sErr, conn, trans)
            If iexists < 0 Then
                AddToAppSpecificDatabaseLog(sErr, LOG_TYPE.ERR)
            End If


            ' Besides copying the names, this also clears deleted_at, so renaming an external user
            ' revives a soft-deleted users row.
            sQry =
                "CREATE TRIGGER IF NOT EXISTS external_users_update_user_names AFTER UPDATE of first_name,last_name ON external_users " & _
            " BEGIN " & _
            " UPDATE users set updated_at=NOW(),deleted_at=NULL,first_name=NEW.first_name,last_name=NEW.last_name where users.external_id=NEW.id AND (NEW.first_name IS NOT OLD.first_name OR NEW.last_name IS NOT OLD.last_name ); " & _
            " END;"
            iexists = ExecuteNonQuery(sQry, sErr, conn, trans)
            If iexists < 0 Then
                AddToAppSpecificDatabaseLog(sErr, LOG_TYPE.ERR)
            End If

            'CREATE TRIGGER EXTERNAL USERS REPLICATOR INSERT 
            sQry = "CREATE TRIGGER IF NOT EXISTS external_users_update_badge AFTER UPDATE of raw_card_scan,watch_list ON external_users " & _
                " BEGIN " & _
                " UPDATE badges set updated_at=NOW(),deleted_at=NOW() where badges.external_id=OLD.raw_card_scan AND NEW.raw_card_scan IS NOT OLD.raw_card_scan; " & _
                " UPDATE badges set user_id=(select id from users where users.external_id=NEW.id LIMIT 1),updated_at=NOW(), deleted_at=NULL,invalid=(CASE WHEN NEW.watch_list <> 0 THEN 'on Watch List' ELSE '' END) WHERE badges.external_id=NEW.raw_card_scan AND ((NEW.raw_card_scan <> OLD.raw_card_scan) OR (NEW.watch_list <> OLD.watch_list)); " & _
                " " & _
                " INSERT INTO BADGES (external_id, badge_no, user_id,invalid, updated_at, deleted_at,raw_badge_data,expiration_date)  " & _
                "    SELECT   " & _
                "     NEW.raw_card_scan,NEW.raw_card_scan,(select id from users where users.external_id=NEW.id LIMIT 1),CASE WHEN NEW.watch_list <> 0 THEN 'on Watch List' ELSE '' END,NOW(),NULL, NEW.raw_card_scan, NEW.expiration_date      WHERE NEW.raw_card_scan IS NOT NULL AND NOT EXISTS (select id from badges where badges.external_id=NEW.raw_card_scan) AND (NEW.raw_card_scan <> OLD.raw_card_scan OR OLD.raw_card_scan IS NULL); " & _
                " END;"
            ' In the badge trigger just built, a card change from A to B soft-deletes badge A.
            ' Badge B is then re-pointed to the user, undeleted and given the watch-list text if
            ' it exists, or inserted if it does not. A watch_list change alone only rewrites the
            ' invalid text on the current badge.
            iexists = ExecuteNonQuery(sQry, sErr, conn, trans)
            If iexists < 0 Then
                AddToAppSpecificDatabaseLog(sErr, LOG_TYPE.ERR)
            End If

            'CREATE TRIGGER EXTERNAL USERS REPLICATOR DELETE 
            sQry = "CREATE TRIGGER IF NOT EXISTS external_users_delete BEFORE DELETE ON external_users " & _
                " BEGIN " & _
                " DELETE FROM pictures WHERE external_id=OLD.id; " & _
                " UPDATE BADGES SET updated_at=NOW(), deleted_at=NOW() WHERE badges.external_id=OLD.raw_card_scan; " & _
                " UPDATE users SET updated_at=NOW(), deleted_at=NOW() WHERE users.external_id=OLD.id ; " & _
                " END;"
            ' The delete trigger runs before the row is removed. It deletes the user's pictures
            ' outright but only soft-deletes the badge and users rows by setting deleted_at.
            iexists = ExecuteNonQuery(sQry, sErr, conn, trans)
            If iexists < 0 Then
                AddToAppSpecificDatabaseLog(sErr, LOG_TYPE.ERR)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Removes by name the seven triggers that ExternalUsersTriggersCreate makes, and, like that
    ''' routine, acts only on SQLite connections. IF EXISTS lets it run when some triggers are
    ''' absent.
    ''' </summary>
    Public Sub ExternalUsersTriggersDrop(conn As DbConnection, trans As DbTransaction, ByRef sErr As String)
        If TypeOf conn Is SQLite.SQLiteConnection Then
            Dim sQry As String

            sQry = "DROP TRIGGER IF EXISTS external_users_update_picture"
            ExecuteNonQuery(sQry, sErr, conn, trans)
            sQry = "DROP TRIGGER IF EXISTS external_users_update_company"
            ExecuteNonQuery(sQry, sErr, conn, trans)
            sQry = "DROP TRIGGER IF EXISTS external_users_update_role"
            ExecuteNonQuery(sQry, sErr, conn, trans)
            sQry = "DROP TRIGGER IF EXISTS external_users_update_user_names"
            ExecuteNonQuery(sQry, sErr, conn, trans)
            sQry = "DROP TRIGGER IF EXISTS external_users_update_badge"
            ExecuteNonQuery(sQry, sErr, conn, trans)
            sQry = "DROP TRIGGER IF EXISTS external_users_delete"
            ExecuteNonQuery(sQry, sErr, conn, trans)
            sQry = "DROP TRIGGER IF EXISTS external_users_create"
            ExecuteNonQuery(sQry, sErr, conn, trans)
        End If
    End Sub
    Public Sub CheckExternalUsersForThumbnailsAndBadgeNumberParsing()
    End Sub
    ''' <summary>
    ''' The choice here follows g_iConnType, while the external-users routines test the connection
    ''' object's type.
    ''' </summary>
    Public Sub PicturesTriggersDrop(conn As DbConnection, trans As DbTransaction, ByRef sErr As String)
        Dim sQry As String
        If g_iConnType = DB_TYPES.SQL_SERVER Then
            sQry = "IF OBJECT_ID ('pictures.update_users_on_pictures_update', 'TR') IS NOT NULL  DROP TRIGGER pictures.update_users_on_pictures_update;"
            ExecuteNonQuery(sQry, sErr, conn, trans)
        Else
            sQry = "DROP TRIGGER IF EXISTS update_users_on_pictures_update"
            ExecuteNonQuery(sQry, sErr, conn, trans)
        End If
    End Sub
    ''' <summary>
    ''' The SQL Server text is only assigned in this method; the statement is executed only in the
    ''' other branch.
    ''' </summary>
    Public Sub PicturesTriggersCreate(conn As DbConnection, trans As DbTransaction, ByRef sErr As String)
        Dim sQry As String = ""
        If g_iConnType = DB_TYPES.SQL_SERVER Then
            sQry = "CREATE TRIGGER [dbo].[update_users_on_pictures_update]
  ON [dbo].[pictures] 
  AFTER INSERT,UPDATE 
AS
BEGIN
  UPDATE pictures SET updated_at=GETUTCDATE(), thumbnails_created=0 
     FROM pictures INNER JOIN inserted NEW on new 
    WHERE picture IS NOT NULL AND id=NEW.id; 
 UPDATE users SET updated_at=GETUTCDATE() WHERE users.picture_id=NEW.id AND NEW.updated_at > users.updated_at;
END   "
        Else
            ' The trigger fires only on changes to the picture column, and its own UPDATE sets
            ' updated_at and thumbnails_created, so it does not fire itself again. NEW.updated_at
            ' in the second statement is the value from the triggering update, not the NOW() just
            ' written.
            sQry = "CREATE TRIGGER update_users_on_pictures_update AFTER UPDATE OF picture ON pictures " & _
              " BEGIN " & _
             " UPDATE pictures SET updated_at=NOW(), thumbnails_created=0  WHERE picture IS NOT NULL AND id=NEW.id; " & _
             " UPDATE users SET updated_at=NOW() " & _
             " WHERE users.picture_id=NEW.id AND NEW.updated_at > users.updated_at; " & _
            " END;"
            Dim iexists As Integer = ExecuteNonQuery(sQry, sErr, conn, trans)
            If iexists < 0 Then
                AddToAppSpecificDatabaseLog(sErr, LOG_TYPE.ERR)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False in every case; the version value is only read into a local.
    ''' </summary>
    Private Function OldMigrateDatabaseIfNeeded(conn As DbConnection, trans As DbTransaction, ByRef sErr As String) As Boolean

        'DO NOT CALL THIS FROM AN OLD DATABASE
        Dim bNeedsMigration As Boolean = False

        Dim iVersion As Decimal = g_Settings.DBVersion

        Return bNeedsMigration
    End Function

    ''' <summary>
    ''' Walks version numbers from 0 to CURRENTMAXDBVERSION and runs RunMigration for each version
    ''' above the stored g_Settings.DBVersion. Example: stored 3 and maximum 5 runs migrations 4 and
    ''' 5 and returns True. If migration 5 fails, iDBVersion is left at 4 and False is returned.
    ''' With a stored version of 0 or less, no migration runs, the stored version is set to the
    ''' maximum, and True is returned.
    ''' </summary>
    Private Function MigrateDatabaseIfNeeded(ByRef iDBVersion As Integer, ByRef iMaxDataMigrationVersion As Integer, ByRef sErr As String) As Boolean

        ' The flag is cleared at the start, so only a cancel raised after this call can stop the
        ' walk.
        g_bMigrationCancelled = False

        Dim bNeedsMigration As Boolean = False

        Dim bMigrationSucceeded As Boolean
        Dim bMigrationOccurred As Boolean = False
        Dim bDoAnyMigrations As Boolean = False

        iDBVersion = 0
        While iDBVersion <= CURRENTMAXDBVERSION
            If CheckDBVersion(iDBVersion) Then

                ' The cancel is checked before each pending migration. Stepping iDBVersion back by
                ' one leaves it at the last version that was reached.
                If g_bMigrationCancelled Then
                    iDBVersion = iDBVersion - 1
                    Return False
                End If

                bMigrationSucceeded = RunMigration(iDBVersion, iMaxDataMigrationVersion, sErr)
                If Not bMigrationSucceeded Then
                    iDBVersion = iDBVersion - 1
                    Return False
                End If
                ' Records that at least one migration ran. It only changes from False to True, on
                ' the first success.
                If Not bDoAnyMigrations Then
                    bDoAnyMigrations = bMigrationSucceeded
                End If
            End If

            ' The loop exits here rather than incrementing, so after a full walk iDBVersion equals
            ' CURRENTMAXDBVERSION instead of one past it.
            If iDBVersion = CURRENTMAXDBVERSION Then
                Exit While
            End If
            iDBVersion = iDBVersion + 1
        End While

        ' In check-only mode the stored version is never written, so GetMaxDBVersion leaves
        ' settings untouched.
        If Not bJustChecking Then
            If g_Settings.DBVersion <= 0 Then
                g_Settings.DBVersion = iDBVersion
                bDoAnyMigrations = True
            End If
        End If

        Return bDoAnyMigrations

    End Function
    ''' <summary>
    ''' A version needs migrating only when the stored version is positive and lower than iVer.
    ''' Check-only mode and unset or zero stored versions always answer False.
    ''' </summary>
    Private Function CheckDBVersion(ByVal iVer As Integer) As Boolean
        If bJustChecking Then
            Return False
        End If
        If g_Settings.DBVersion <= 0 Then
            Return False
        End If
        Return g_Settings.DBVersion < iVer
    End Function
    ''' <summary>
    ''' Setting bJustChecking makes every CheckDBVersion call return False, so the walk runs no
    ''' migrations and ends at CURRENTMAXDBVERSION, which is returned. The flag is cleared again
    ''' before returning.
    ''' </summary>
    Public Function GetMaxDBVersion() As Integer
        Dim iversion As Decimal = g_Settings.DBVersion
        bJustChecking = True
        Dim sErr As String = ""
        Dim imaxmigration = 0
        Dim iDBversion As Integer = 0
        Dim bMigrate As Boolean = MigrateDatabaseIfNeeded(iDBversion, imaxmigration, sErr)
        bJustChecking = False

        Return iDBversion
    End Function
    Public Function CheckDBNameContainsXPressEntry() As Boolean
        Dim sDBName As String = ""
        Dim s1 As String = g_sConn

        Dim sServerIpAddress As String = ""
        Dim sUserName As String = ""
        Dim sPw As String = ""
        Dim integratedSecurity As Boolean = False
        Dim sDBPath As String = ""
        Dim sAppName As String = ""


        ' g_sConn is parsed as a SQL Server connection string, and only the database name it
        ' yields is used.
        Ralvaria.Utilities.modSQLServerHelpers.ParseSQLServerConnectionString(s1, sServerIpAddress, sUserName, sPw, sDBName,
                                                                             integratedSecurity, sDBPath, sAppName)
        ' The test is a case-insensitive substring match, so a name such as XPressEntry_Main
        ' returns True.
        Return (sDBName.ToLower().Contains("xpressentry"))
    End Function
End Module
