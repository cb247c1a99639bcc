Imports System.Data.Common
Imports System.IO
Imports System.Net
Imports System.Text
Imports DataManagerBase
Imports DataManagerBase.modDataManagerEnums
Imports MySqlConnector
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Ralvaria.Forms
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging

''' <summary>
''' The BioStar data manager: a session with the BioStar REST API at https://server:port/api (the
''' BioStar 2 cloud: https://subdomain.server/api; a server given with its scheme keeps it), its
''' device types and groups, the creation of an XPressEntry handheld as a BioStar device, and the
''' BioStar database (MariaDB) for what the API does not give.
''' </summary>
Public Class BioStarDataManager
    Inherits cBaseDataManager

    Private Const SESSION_HEADER As String = "bs-session-id"
    Private m_sSessionID As String = ""

    Public Overrides Function GetDataManagerType() As DATAMANAGER_TYPE
        Return DATAMANAGER_TYPE.BIOSTAR
    End Function

    Private Function Setting(sKey As String) As String
        Return modGeneral.NullToString(m_htSettings(sKey)).Trim()
    End Function

    Private Function BaseUrl() As String
        Dim sHost = Setting("server").TrimEnd("/"c)
        Dim sScheme = "https://"
        For Each s In {"http://", "https://"}
            If sHost.StartsWith(s, StringComparison.OrdinalIgnoreCase) Then
                sScheme = s
                sHost = sHost.Substring(s.Length)
            End If
        Next
        If modGeneral.NullToBoolean(m_htSettings("use_cloud")) AndAlso Setting("subdomain") <> "" Then sHost = Setting("subdomain") & "." & sHost
        Return sScheme & sHost & If(Setting("port") = "", "", ":" & Setting("port")) & "/api"
    End Function

    ''' <summary>A request to the API; the reply's JSON, or Nothing with sErr set to the API's message.</summary>
    Private Function Send(sMethod As String, sPath As String, sBody As String, ByRef sErr As String, Optional respHeaders As WebHeaderCollection = Nothing) As JObject
        Try
            Dim req = CType(WebRequest.Create(BaseUrl() & sPath), HttpWebRequest)
            req.Method = sMethod
            If m_sSessionID <> "" Then req.Headers(SESSION_HEADER) = m_sSessionID
            If modGeneral.NullToBoolean(m_htSettings("verbose_api_data")) Then RaiseLoggedEvent("BioStar " & sMethod & " " & sPath & " " & sBody, LOG_TYPE.DEBUG)
            If sBody IsNot Nothing Then
                req.ContentType = "application/json"
                Dim arr = Encoding.UTF8.GetBytes(sBody)
                Using s = req.GetRequestStream()
                    s.Write(arr, 0, arr.Length)
                End Using
            End If
            Using resp = req.GetResponse(), sr As New StreamReader(resp.GetResponseStream())
                respHeaders?.Add(resp.Headers)
                Dim sText = sr.ReadToEnd()
                Return If(sText.Trim() = "", New JObject, JObject.Parse(sText))
            End Using
        Catch ex As WebException When ex.Response IsNot Nothing
            Using sr As New StreamReader(ex.Response.GetResponseStream())
                Dim sText = sr.ReadToEnd()
                Try
                    sErr = CStr(JObject.Parse(sText).SelectToken("Response.message"))
                Catch
                End Try
                If String.IsNullOrEmpty(sErr) Then sErr = ex.Message & " " & sText
            End Using
        Catch ex As Exception
            sErr = ex.Message
        End Try
        Return Nothing
    End Function

    ''' <summary>Takes the settings; a session of the settings before is closed (the next call opens one).</summary>
    Public Overrides Sub SetSettings(ht As Hashtable, dbConn As cDb)
        MyBase.SetSettings(ht, dbConn)
        m_sSessionID = ""
    End Sub

    ''' <summary>Logs in with userid and password and keeps the session.</summary>
    Public Overrides Function GetStatus(ByRef sErr As String) As Boolean
        m_sSessionID = ""
        Dim hdrs As New WebHeaderCollection
        Dim sBody = JsonConvert.SerializeObject(New With {.User = New With {.login_id = Setting("userid"), .password = Setting("password")}})
        If Send("POST", "/login", sBody, sErr, hdrs) Is Nothing Then Return False
        m_sSessionID = hdrs(SESSION_HEADER)
        Return True
    End Function

    ''' <summary>Logs in unless a session is open.</summary>
    Private Function HasSession(ByRef sErr As String) As Boolean
        Return m_sSessionID <> "" OrElse GetStatus(sErr)
    End Function

    ''' <summary>Opens the settings dialog as the server does; on OK its options replace the entries of this data manager's settings.</summary>
    Public Overrides Function ShowSettingsForm() As DialogResult
        Dim htHost = m_htSettings
        Dim ht = htHost
        Dim rc As DialogResult
        Using frm As New frmBioStarDataManager()
            rc = frm.ShowSampleDataSetup(ht, g_dbConn)
        End Using
        If rc = DialogResult.OK AndAlso ht IsNot htHost Then
            For Each k In ht.Keys
                htHost(k) = ht(k)
            Next
        End If
        SetSettings(htHost, g_dbConn)
        Return rc
    End Function

    ''' <summary>An open connection to the BioStar database (MariaDB: dbserver, dbport, dbname, dbuser, dbpassword); Nothing with sErr when it fails.</summary>
    Public Function ConnectToBioStarDB(ByRef sErr As String) As DbConnection
        Dim csb As New MySqlConnectionStringBuilder With {.Server = Setting("dbserver"), .Database = Setting("dbname"), .UserID = Setting("dbuser"), .Password = Setting("dbpassword"), .ConnectionTimeout = 10}
        If Setting("dbport") <> "" Then csb.Port = CUInt(Setting("dbport"))
        Dim conn As New MySqlConnection(csb.ConnectionString)
        Try
            conn.Open()
            Return conn
        Catch ex As Exception
            conn.Dispose()
            sErr = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>The XPressEntry handhelds: the local readers that are neither server nor external readers.</summary>
    Public Function GetHandheldList(ByRef sErr As String) As List(Of ReaderData)
        Dim rows = g_dbConn.GetDataRowsBySQL("SELECT id, name, last_ip_address FROM readers WHERE deleted_at IS NULL AND server_reader = 0 AND external_reader = 0 ORDER BY name", Nothing, Nothing, sErr)
        Return rows?.Cast(Of DataRow)().Select(Function(dr) New ReaderData With {.id = modGeneral.NullToInteger(dr("id"), -1), .name = modGeneral.NullToString(dr("name")), .last_ip_address = modGeneral.NullToString(dr("last_ip_address"))}).ToList()
    End Function

    Private Shared Function RowsToItems(jo As JObject, sPath As String) As List(Of ItemWithID)
        Return If(jo Is Nothing, Nothing, jo.SelectToken(sPath).Select(Function(t) New ItemWithID(CStr(t("name")), CStr(t("id")))).ToList())
    End Function

    ''' <summary>The BioStar device types.</summary>
    Public Function GetDeviceTypes(ByRef sErr As String) As List(Of ItemWithID)
        If Not HasSession(sErr) Then Return Nothing
        Return RowsToItems(Send("GET", "/device_types", Nothing, sErr), "DeviceTypeCollection.rows")
    End Function

    ''' <summary>The BioStar device groups, searched page by page in the order of their ids.</summary>
    Public Function GetDeviceGroups(ByRef sErr As String) As List(Of ItemWithID)
        If Not HasSession(sErr) Then Return Nothing
        Dim lst As New List(Of ItemWithID)
        Const PAGE As Integer = 100
        Do
            Dim q As New QueryRequest With {.Query = New QueryData With {.limit = PAGE, .offset = lst.Count, .conditions = New List(Of Condition), .orders = New List(Of Order) From {New Order With {.column = "id", .descending = False}}}}
            Dim lstPage = RowsToItems(Send("POST", "/device_groups/search", JsonConvert.SerializeObject(q), sErr), "DeviceGroupCollection.rows")
            If lstPage Is Nothing Then Return Nothing
            lst.AddRange(lstPage)
            If lstPage.Count < PAGE Then Return lst
        Loop
    End Function

    ''' <summary>Posts JSON to an API path (e.g. /devices); False, logged, when BioStar refuses it.</summary>
    Public Function PostAddBioStarDevice(sPath As String, sJson As String) As Boolean
        Dim sErr As String = ""
        If HasSession(sErr) AndAlso Send("POST", sPath, sJson, sErr) IsNot Nothing Then Return True
        RaiseLoggedEvent("BioStar refused " & sPath & ": " & sErr, LOG_TYPE.ERR)
        Return False
    End Function
End Class
