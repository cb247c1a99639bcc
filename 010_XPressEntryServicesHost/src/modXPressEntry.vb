' Shared helpers and global settings for the XPressEntry services host: Win32 lookups for the temp
' and shell folders, a query-string reader, text hashing, a database-specific query for one door's
' recent badge activity, and two database reads. g_bReadOnly feeds ReadOnlyString, which
' LoadImageFromDB appends to g_sConn when it opens its own connection. LoadImageFromDB can instead
' use a caller's connection and transaction, and closes only a connection it opened itself.
' GenerateManwayActivitySQL checks modDatabase.g_iConnType and builds either MySQL or SQLite
' syntax for the same result columns.
Option Explicit On

Imports System.Data.Common
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.ServiceModel.Description
Imports System.Text
Imports System.Text.Encoding
Imports System.Web

Imports Ralvaria.Alerts.Alarms
Imports Ralvaria.DatabaseSync
Imports MailBee.Mime
Imports MailBee.SmtpMail
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports Ralvaria.Encryption
Imports Ralvaria.Forms
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports XPressEntry
Imports XPressBadge.Controls

Partial Public Module modXpressEntry

    Public sRoot As String
    Public sStart As String
    Public g_ENCCSVENCODING As Encoding = Encoding.UTF8
    Public g_xpr As XPressReports.IXPressReports = Nothing
    Public g_iCurrentEventID As Integer = -1
    Public g_bDebugHTTPServer As Boolean = False
    Public g_bDebugRFID As Boolean = False
    Public g_bDebugBadgePrinting As Boolean = False
    Public bUseAppPathForData As Boolean = False
    Public g_sFileDefaultSQLiteDB As String
    ''' <summary>
    ''' When True, ReadOnlyString adds a read-only keyword to connection strings built from it.
    ''' </summary>
    Public g_bReadOnly As Boolean = False
    Private g_SharedConnection As DbConnection = Nothing
    Public g_EquipmentTreeNode As TreeNode

#Region "API Calls"

    ''' <summary>
    ''' The ANSI API writes into the string passed by reference, so the caller must first pad that
    ''' string to at least nBufferLength characters.
    ''' </summary>
    Public Declare Function GetTempPath Lib "kernel32" Alias "GetTempPathA" (nBufferLength As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpBuffer As String) As Long

    Public Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef lpDest As IntPtr, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef lpSource As String, ByVal lBytes As Long)


    ''' <summary>
    ''' Uses the late-bound COM FileSystemObject and returns True only when it created the folder,
    ''' or False when the folder already existed; errors raised by CreateFolder are not caught here.
    ''' </summary>
    Public Function CreateNewFolder(sPath) As Object
        Dim ofs
        ofs = CreateObject("Scripting.FileSystemObject")
        If Not ofs.FolderExists(sPath) Then
            ofs.CreateFolder(sPath)
            CreateNewFolder = True
        Else
            CreateNewFolder = False
        End If
        ofs = Nothing
    End Function

    Public Declare Function SHGetSpecialFolderLocation Lib "Shell32.dll" (ByVal hwndOwner As Long, ByVal nFolder As Long, ByRef pidl As ItemIDList) As Long
    Public Declare Function SHGetPathFromIDList Lib "Shell32.dll" Alias "SHGetPathFromIDListA" (ByVal pidl As Long, ByVal pszPath As String) As Long

    ''' <summary>
    ''' Size of the fixed buffer that fGetSpecialFolder hands to SHGetPathFromIDList.
    ''' </summary>
    Public Const MAX_PATH As Integer = 260

#Region "SHGetSpecialFolder Constants"
    Public Const CSIDL_DESKTOP As Integer = 0
    Public Const CSIDL_PROGRAMS As Integer = 2
    Public Const CSIDL_CONTROLS As Integer = 3
    Public Const CSIDL_PRINTERS As Integer = 4
    Public Const CSIDL_DOCUMENTS As Integer = 5
    Public Const CSIDL_FAVORITES As Integer = 6
    Public Const CSIDL_STARTUP As Integer = 7
    Public Const CSIDL_RECENT As Integer = 8
    Public Const CSIDL_SENDTO As Integer = 9
    Public Const CSIDL_BITBUCKET As Integer = 10
    Public Const CSIDL_STARTMENU As Integer = 11
    Public Const CSIDL_DESKTOPFOLDER As Integer = 16
    Public Const CSIDL_DRIVES As Integer = 17
    Public Const CSIDL_NETWORK As Integer = 18
    Public Const CSIDL_NETHOOD As Integer = 19
    Public Const CSIDL_FONTS As Integer = 20
    Public Const CSIDL_SHELLNEW As Integer = 21
#End Region

    '-------------------------------------------------------------------------------------------------------
    '               FUNCTION: GetWindowsTempPath
    '       Description:    Returns the windows temp path as a string.
    '       Parameters:     None
    '-------------------------------------------------------------------------------------------------------
    Public Function GetWindowsTempPath() As String
        Dim tp As String

        ' The API needs a 255-space buffer to write into; the trim after the call keeps text up to
        ' and including the last backslash, so "C:\Temp\" followed by a null and padding becomes
        ' "C:\Temp\", and a result with no backslash becomes an empty string.
        tp = Space(255)
        GetTempPath(255, tp)
        'remove non data
        tp = Mid$(tp, 1, InStrRev(tp, "\"))

        GetWindowsTempPath = tp

    End Function


    '-------------------------------------------------------------------------------------------------------
    '               FUNCTION: fGetSpecialFolder
    '       Description:    Returns the path to the Special Folder based on the requested constant.
    '       Parameters:     CSIDL:  Constant to specify the special folder to be returned.
    '                       frm:    Form object that owns the function call.
    '-------------------------------------------------------------------------------------------------------
    Public Function fGetSpecialFolder(CSIDL As Long, frm As Form) As String

        Dim sPath As String = ""
        Dim ITEMIDL As ItemIDList
        Dim sPath2 As String

        ' A return of zero means the lookup succeeded; otherwise sPath stays empty and the
        ' function returns "".
        If SHGetSpecialFolderLocation(CLng(frm.Handle), CSIDL, ITEMIDL) = 0 Then
            sPath2 = Space(MAX_PATH)
            If CBool(SHGetPathFromIDList(ITEMIDL.mkid.cb, sPath2)) Then
                ' The API writes a null-terminated path into the padded buffer, so the text is cut
                ' at the first null character.
                sPath = Strings.Left(sPath2, InStr(sPath2, vbNullChar) - 1)
            End If
        End If

        fGetSpecialFolder = sPath

    End Function
#End Region

    ''' <summary>
    ''' Appends one line, prefixed with the current long time, to server_log.txt under the
    ''' application data path.
    ''' </summary>
    Public Sub WriteHttpDebugData(ByVal sData As String)
        Dim sPath As String = ""

        Try
            ' Adding a CRLF when missing keeps each call's entry on its own line in the appended
            ' file.
            If Not sData.EndsWith(vbCrLf) Then
                sData = sData & vbCrLf
            End If
            modFileFunctions.SaveTextToFile((Now.ToLongTimeString() & " : ") & sData, modGeneral.GetAndCreateAppDataPath(True) & "server_log.txt", sPath, True)
        Catch ex As Exception
            ' Failures are reported in a message box with the path value, not rethrown.
            MsgBox(sPath & " : " & ex.Message)
        End Try
    End Sub

    Public Function ReadOnlyString() As String
      If g_bReadOnly Then
         ReadOnlyString = "Read Only=True;"
      Else
         ReadOnlyString = ""
      End If
   End Function

    Public Function App_Path() As String

        App_Path = AppDomain.CurrentDomain.BaseDirectory

    End Function


    ''' <summary>
    ''' Returns the value of the first "name=" parameter, searching for the name after "&amp;", then
    ''' after "?", then after "/", all case-insensitive. For "/page?id=5&amp;name=Bob" and "name",
    ''' "&amp;name=" is found at 11, the start becomes 17, no later "&amp;" exists so the end is 20,
    ''' and "Bob" is returned. Returns "" when the name is absent, and the value is not URL-decoded.
    ''' </summary>
    Public Function ParseURL(sURL As String, sSection As String) As String

        Dim sTmp As String = ""
        Dim iStart As Integer
        Dim iEnd As Integer

        iStart = InStr(sURL, "&" & sSection & "=", CompareMethod.Text)
        If iStart <= 0 Then
            iStart = InStr(sURL, "?" & sSection & "=", CompareMethod.Text)
            If iStart <= 0 Then
                iStart = InStr(sURL, "/" & sSection & "=", CompareMethod.Text)
            End If
        End If

        If iStart > 0 Then
            ' Skips the separator, the name and the "=" so iStart points at the first character of
            ' the value.
            iStart = iStart + (Len(sSection) + 2)
            iEnd = InStr(iStart, sURL, "&", CompareMethod.Text)
            If iEnd <= 0 Then
                iEnd = Len(sURL) + 1
            End If

            sTmp = Mid(sURL, iStart, iEnd - iStart)
        End If

        ParseURL = sTmp

    End Function

#Region "Build SQL"

   ''' <summary>
   ''' Builds a query that pairs each badge event with the same user's next event, but only when the
   ''' first event's end zone equals the next event's start zone. It keeps pairs touching door iDoor
   ''' and newer than 14 hours ago, newest first, ordered by exit time or by entry time when there
   ''' is no exit. Any connection type other than MySQL or SQLite gets an empty string.
   ''' </summary>
   Public Function GenerateManwayActivitySQL(iDoor As Integer) As String
      GenerateManwayActivitySQL = ""

      ' Lower bound of the time window: 14 hours before the UTC value given by
      ' HelperFunctions.UtcNowForDBInsert.
      Dim dtyest As DateTime = XPressReports.HelperFunctions.UtcNowForDBInsert.AddHours(-14)

      If modDatabase.g_iConnType = DB_TYPES.MySQL_DB Then
         GenerateManwayActivitySQL = ("SELECT CONCAT(SUBSTRING(first_name, 1, 1),'.',last_name) AS 'Name',DATE_FORMAT(badge_in.timestamp, '%H:%i') AS 'In',DATE_FORMAT(badge_out.timestamp, '%H:%i') AS 'Out', TIME_FORMAT(TIMEDIFF(badge_out.timestamp, badge_in.timestamp),'%H:%i') AS 'Span' " &
             "FROM badge_activities AS badge_in " &
             "LEFT JOIN badge_activities AS badge_out " &
             "ON (badge_in.user_id = badge_out.user_id AND " &
             "badge_in.timestamp < badge_out.timestamp AND " &
             "badge_out.id = " &
             "(SELECT id FROM badge_activities AS badge_inner WHERE badge_inner.timestamp > badge_in.timestamp AND " &
             "badge_inner.user_id = badge_in.user_id ORDER BY badge_inner.timestamp LIMIT 1) AND " &
             "badge_in.zone_end_id = badge_out.zone_start_id) " &
             "LEFT JOIN users ON (users.id = badge_in.user_id) " &
             "LEFT JOIN doors As door_in ON (door_in.id = badge_in.door_id) " &
             "LEFT JOIN doors As door_out ON (door_out.id = badge_out.door_id) " &
             "WHERE badge_in.deleted_at IS NULL AND " &
             "badge_out.deleted_at IS NULL AND " &
             "(badge_out.door_id = " & iDoor & " OR " &
             "badge_in.door_id = " & iDoor & ") AND " &
             "((badge_out.timestamp >= str_to_date('" & dtyest.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','%Y-%m-%d %H:%i:%s')) OR " &
             "(badge_in.timestamp >= str_to_date('" & dtyest.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','%Y-%m-%d %H:%i:%s'))) ORDER BY if(badge_out.timestamp IS NULL,badge_in.timestamp,badge_out.timestamp) DESC")

      ElseIf modDatabase.g_iConnType = DB_TYPES.SQLite_DB Then

         ' SQLite shows In and Out in local time, and computes Span from the difference in seconds
         ' rendered as hours and minutes, so 5400 seconds gives "01:30".
         GenerateManwayActivitySQL = ("SELECT substr(first_name, 1, 1) || '.' || last_name AS 'Name',strftime('%H:%M', badge_in.timestamp,'localtime') AS 'In',strftime('%H:%M', badge_out.timestamp,'localtime') AS 'Out', strftime('%H:%M', (strftime('%s', badge_out.timestamp) - strftime('%s', badge_in.timestamp)), 'unixepoch') AS 'Span' " &
             "FROM badge_activities badge_in " &
             "LEFT JOIN badge_activities badge_out " &
             "ON        (badge_in.user_id = badge_out.user_id AND " &
             "        badge_in.timestamp < badge_out.timestamp AND " &
             "        badge_out.id = " &
             "        (SELECT id FROM badge_activities badge_inner WHERE badge_inner.timestamp > badge_in.timestamp AND " &
             "                     badge_inner.user_id = badge_in.user_id ORDER BY badge_inner.timestamp LIMIT 1) AND " &
             "        badge_in.zone_end_id = badge_out.zone_start_id) " &
             "LEFT JOIN users ON (users.id = badge_in.user_id) " &
             "LEFT JOIN doors As door_in ON (door_in.id = badge_in.door_id) " &
             "LEFT JOIN doors As door_out ON (door_out.id = badge_out.door_id) " &
             "WHERE badge_in.deleted_at IS NULL AND " &
             "                 badge_out.deleted_at IS NULL AND " &
             "                 (badge_out.door_id = " & iDoor & " OR " &
             "badge_in.door_id = " & iDoor & ") AND " &
             "((DATETIME(badge_out.timestamp) >= DATETIME('" & dtyest.ToString("yyyy-MM-dd HH:mm:ss") & "')) OR " &
             "(DATETIME(badge_in.timestamp) >= DATETIME('" & dtyest.ToString("yyyy-MM-dd HH:mm:ss") & "'))) " &
             "ORDER BY CASE WHEN badge_out.timestamp IS NULL THEN badge_in.timestamp ELSE badge_out.timestamp END DESC")
      End If

   End Function

#End Region

    ''' <summary>
    ''' Hashes the UTF-16 bytes of the text, not UTF-8 like GenerateSHA256Hash, so the two functions
    ''' hash different byte forms of the same string; the result is Base64 text.
    ''' </summary>
    Public Function GenerateHash(SourceText As String) As String
        'Create an encoding object to ensure the encoding standard for the source text
        Dim Ue As New UnicodeEncoding()
        'Retrieve a byte array based on the source text
        Dim ByteSourceText As Byte() = Ue.GetBytes(SourceText)
        'Compute the hash value from the source
        Dim ByteHash As Byte() = cMD5Crypt.RunMd5HashAsByteArray(ByteSourceText)
        'And convert it to String format for return
        Return System.Convert.ToBase64String(ByteHash)
    End Function

    ''' <summary>
    ''' A SHA-256 digest is 32 bytes, so the Base64 result is always 44 characters.
    ''' </summary>
    Public Function GenerateSHA256Hash(SourceText As String) As String
        'Create an encoding object to ensure the encoding standard for the source text
        Dim Ue As New UTF8Encoding()
        'Retrieve a byte array based on the source text
        Dim ByteSourceText As Byte() = Ue.GetBytes(SourceText)
        Dim Sha As New SHA256CryptoServiceProvider()
        'Compute the hash value from the source
        Dim ByteHash As Byte() = Sha.ComputeHash(ByteSourceText)
        'And convert it to String format for return
        Return System.Convert.ToBase64String(ByteHash)
    End Function

    ''' <summary>
    ''' Draws the user's stored picture into pic within rec and returns True if at least one picture
    ''' was drawn. Any exception is swallowed, so failure and "no picture" both return False.
    ''' </summary>
    Public Function LoadImageFromDB(iEmpID As Integer, pic As PictureBox, rec As Rectangle, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As Boolean
        ' True means the caller owns the connection, so the Finally block leaves it open; False
        ' means this function opens and later closes its own.
        Dim retVal = (conn IsNot Nothing)
        Dim rdr As DbDataReader = Nothing
        Dim cmd As DbCommand = Nothing
        Dim bFetched As Boolean = False

        Try
            Dim sSQL As String = "SELECT CAST(pictures.picture AS BLOB) as picture, pictures.id FROM users left join pictures on pictures.id = users.picture_id WHERE users.id=" & iEmpID & " AND picture IS NOT NULL"
            If conn Is Nothing Then
                conn = NewDBConnection(g_sConn & ReadOnlyString, DB_TYPES.Default_DB)
                conn.Open()
            Else
                retVal = True
            End If

            cmd = modDatabase.NewDbCommand(sSQL, conn)
                ' A caller's transaction must be attached so the command runs on the same
                ' connection as the caller's uncommitted work.
                If trans IsNot Nothing Then
                    cmd.Transaction = trans
                End If
                rdr = cmd.ExecuteReader()
                While rdr.Read()
                    Dim b As Byte() = CType(rdr("picture"), Byte())
                ' An empty blob ends the loop without drawing or marking the fetch as successful.
                If b.Length = 0 Then
                    Exit While
                End If
                    Dim stream As New MemoryStream(b)
                    modImageProcessing.setImageIntoPicRect(New Bitmap(stream), pic, rec)
                    bFetched = True
                End While
                rdr.Close()
        Catch exp As Exception

        Finally
            If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then
                rdr.Close()
            End If
            ' Only a connection opened by this function is closed, so a caller's shared connection
            ' remains usable.
            If retVal = False Then
                CloseCmdAndConn(cmd, conn)
            End If
        End Try
        Return bFetched
    End Function

   ''' <summary>
   ''' Returns True when the companies table has at least one row. On a database error it shows a
   ''' message box and returns False, the same result as an empty table.
   ''' </summary>
   Public Function DoAnyCompaniesExist() As Boolean
      Dim conn As DbConnection = Nothing
      Dim cmd As DbCommand = Nothing
      Dim CompanyCount = -1
      Dim CompanyExists As Boolean = False
      Dim strSql As String
      Dim rdr As DbDataReader
      Try

         strSql = "Select COUNT(id) as counter FROM companies"
         conn = modDatabase.NewDBConnection(g_sConn, DB_TYPES.Default_DB)
         conn.Open()
         cmd = modDatabase.NewDbCommand(strSql, conn)
         rdr = cmd.ExecuteReader
         rdr.Read()
         ' COUNT always yields exactly one row, so a single Read is enough before converting the
         ' value.
         CompanyCount = CInt(rdr("counter").ToString)

         If CompanyCount > 0 Then
            CompanyExists = True
         Else
            CompanyExists = False
         End If
         rdr.Close()


      Catch ex As Exception
         MsgBox("Error accessing database: " & ex.Message)
      Finally
         CloseCmdAndConn(cmd, conn)
      End Try

      Return CompanyExists

   End Function

    ''' <summary>
    ''' The condition holds only for users that have at least one row in badges, because the
    ''' subquery is non-null only when a badge exists.
    ''' </summary>
    Public Const USERS_WITHOUT_BADGES_WHERE_CLAUSE = "((SELECT badges.id from badges where badges.user_id = users.id LIMIT 1) IS NOT NULL)"

    Dim oRunPrintingLockObject = New Object
    ''' <summary>
    ''' SynchronizedCollection locks each of its own operations, so single adds, removes or reads
    ''' are safe across threads.
    ''' </summary>
    Dim lstBadgePrinters As New Collections.Generic.SynchronizedCollection(Of XPEBadgePrinter)

#Region "Constants for Employee List Data Tables"
    '----- For the Employee List Data Table
    Public Const ENTER_STRING As String = "1"
    ''' <summary>
    ''' Entry and exit are stored in the employee list table as the text "1" and "0", so comparisons
    ''' must use these strings rather than numbers or booleans.
    ''' </summary>
    Public Const EXIT_STRING As String = "0"

    '----- Sorting strings for the defined DateTables
    Public Const EMPLOYEE_LIST_DT_SORT As String = "last_name ASC"

    '----- Sorting strings for the defined DateTables
    Public Const NON_EMPLOYEE_LIST_DT_SORT As String = "name ASC"

#End Region


End Module
