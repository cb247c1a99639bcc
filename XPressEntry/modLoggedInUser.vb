Imports System.Data
Imports Ralvaria.Utilities

Namespace XPressEntry

    ''' <summary>Who is logged in to the program and what the role lets them do.</summary>
    Public Module modLoggedInUser

        ''' <summary>The columns that a login query selects (logins joined with roles).</summary>
        Public Function SQL_USERS_LOGIN_FIELDS() As String
            ' Each name here is read by key in LoggedInUserRoleData.New, so a renamed column or
            ' alias (role_name) must change there too; the roles columns need the join to roles
            ' that the login queries make.
            Return "logins.id, logins.username, logins.first_name, logins.last_name, logins.password, logins.salt, logins.encryption_method, " &
                   "logins.role_id, logins.user_id, logins.pw_creation_date, roles.name AS role_name, roles.is_admin, roles.can_enter_exit_users, " &
                   "roles.can_login_workforce, roles.can_edit_records, roles.can_view_records"
        End Function

        ''' <summary>The login of the Windows account whose SID is parameter @sid (table logins_ntids).</summary>
        Public Function SQL_USERS_LOGIN_FROM_SID() As String
            ' Both joins are inner, so no row comes back for a login whose role row is missing or
            ' whose SID mapping is soft-deleted; deleted logins are filtered too. The caller binds
            ' @sid, and two live mappings of one SID would return two rows.
            Return "SELECT " & SQL_USERS_LOGIN_FIELDS() & " FROM logins INNER JOIN roles ON roles.id = logins.role_id " &
                   "INNER JOIN logins_ntids ON logins_ntids.login_id = logins.id AND logins_ntids.deleted_at IS NULL " &
                   "WHERE logins_ntids.sid = @sid AND logins.deleted_at IS NULL"
        End Function

        ''' <summary>One login with its role's rights, from a row of SQL_USERS_LOGIN_FIELDS.</summary>
        Public Class LoggedInUserRoleData
            Public LoginID As Integer
            Public UserName As String
            Public FirstName As String
            Public LastName As String
            Public UserID As Integer
            Public RoleName As String
            Public IsAdmin As Boolean
            Public CanEnterExit As Boolean
            Public CanLogin As Boolean
            Public CanEdit As Boolean
            Public CanView As Boolean
            Public IsPasswordExpired As Boolean

            ''' <param name="iPasswordExpirationDays">0 or less: passwords never expire.</param>
            Public Sub New(dr As DataRow, Optional iPasswordExpirationDays As Integer = 0)
                ' The row must hold every column read below, since DataRow's indexer throws
                ' ArgumentException for an unknown column name; -1 is the fallback handed to
                ' NullToInteger, the value LoggedInUser reports as nobody.
                LoginID = modGeneral.NullToInteger(dr("id"), -1)
                UserName = modGeneral.NullToString(dr("username"))
                FirstName = modGeneral.NullToString(dr("first_name"))
                LastName = modGeneral.NullToString(dr("last_name"))
                UserID = modGeneral.NullToInteger(dr("user_id"), -1)
                RoleName = modGeneral.NullToString(dr("role_name"))
                IsAdmin = modGeneral.NullToBoolean(dr("is_admin"))
                CanEnterExit = modGeneral.NullToBoolean(dr("can_enter_exit_users"))
                CanLogin = modGeneral.NullToBoolean(dr("can_login_workforce"))
                CanEdit = modGeneral.NullToBoolean(dr("can_edit_records"))
                CanView = modGeneral.NullToBoolean(dr("can_view_records"))
                ' Checked only for a positive day count and a non-null creation date; otherwise
                ' the flag stays False. For example, with 90 days a password created at day 0
                ' counts as expired once UtcNow passes day 90, so the stored date is compared as
                ' UTC.
                If iPasswordExpirationDays > 0 AndAlso Not IsDBNull(dr("pw_creation_date")) Then
                    IsPasswordExpired = modGeneral.NullToDate(dr("pw_creation_date")).AddDays(iPasswordExpirationDays) < DateTime.UtcNow
                End If
            End Sub
        End Class

        ''' <summary>The login of this program's session; UserID is -1 when nobody is logged in.</summary>
        Public Class LoggedInUser
            ''' <summary>
            ''' Shared, so the whole process has one session: SetLogin replaces it, ClearLogin
            ''' empties it, and every check below reads it and answers "no" while it is Nothing.
            ''' </summary>
            Private Shared s_data As LoggedInUserRoleData

            Public Shared Sub SetLogin(data As LoggedInUserRoleData)
                s_data = data
            End Sub

            Public Shared Sub ClearLogin()
                s_data = Nothing
            End Sub

            Public Shared ReadOnly Property UserID As Integer
                Get
                    ' Gives the login's own id (logins.id), not the user_id column the row also
                    ' carries.
                    Return If(s_data Is Nothing, -1, s_data.LoginID)
                End Get
            End Property

            Public Shared Function GetName() As String
                If s_data Is Nothing Then Return ""
                ' Trim drops the joining space when either name is empty; both empty gives "".
                Return (s_data.FirstName & " " & s_data.LastName).Trim()
            End Function

            Public Shared Function IsAdmin() As Boolean
                Return s_data IsNot Nothing AndAlso s_data.IsAdmin
            End Function

            ''' <summary>
            ''' An admin passes this and the other Can checks whatever the role's own flags say;
            ''' IsPasswordExpired has no such override.
            ''' </summary>
            Public Shared Function CanEdit() As Boolean
                Return s_data IsNot Nothing AndAlso (s_data.IsAdmin OrElse s_data.CanEdit)
            End Function

            Public Shared Function CanView() As Boolean
                Return s_data IsNot Nothing AndAlso (s_data.IsAdmin OrElse s_data.CanView)
            End Function

            Public Shared Function CanLogin() As Boolean
                Return s_data IsNot Nothing AndAlso (s_data.IsAdmin OrElse s_data.CanLogin)
            End Function

            Public Shared Function CanEnterExit() As Boolean
                Return s_data IsNot Nothing AndAlso (s_data.IsAdmin OrElse s_data.CanEnterExit)
            End Function

            Public Shared Function IsPasswordExpired() As Boolean
                Return s_data IsNot Nothing AndAlso s_data.IsPasswordExpired
            End Function
        End Class

    End Module

End Namespace
