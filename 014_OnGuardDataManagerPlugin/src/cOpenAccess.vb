Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Ralvaria.Forms

''' <summary>
''' A client of the OnGuard OpenAccess REST service at https://server:port/api/access/onguard/openaccess/
''' (a server given with its scheme, e.g. "http://host", keeps it): directories, the session
''' (authentication), instances of the OnGuard types, their properties and the event subscriptions.
''' Every request carries the Application-Id and, after the login, the Session-Token.
''' </summary>
Public Class cOpenAccess
    Private Const API_PATH As String = "/api/access/onguard/openaccess/"
    Private ReadOnly m_sBaseUrl As String
    Private ReadOnly m_bTrace As Boolean
    Private ReadOnly m_iTimeoutMs As Integer
    Private ReadOnly m_sApplicationID As String
    Private m_sSessionToken As String = ""

    Public Sub New(sServer As String, sPort As String, bTrace As Boolean, iTimeoutSec As Integer, sApplicationID As String)
        Dim sHost = If(sServer, "").Trim().TrimEnd("/"c)
        If Not sHost.StartsWith("http://", StringComparison.OrdinalIgnoreCase) AndAlso Not sHost.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then sHost = "https://" & sHost
        m_sBaseUrl = sHost & If(String.IsNullOrEmpty(sPort), "", ":" & sPort) & API_PATH
        m_bTrace = bTrace
        m_iTimeoutMs = Math.Max(1, iTimeoutSec) * 1000
        m_sApplicationID = sApplicationID
    End Sub

    ''' <summary>The reply of a request as JSON; Nothing, with sStatus set to the service's message, when it fails.</summary>
    Private Function Send(sMethod As String, sPath As String, oBody As Object, ByRef sStatus As String) As JObject
        Try
            Dim req = CType(WebRequest.Create(m_sBaseUrl & sPath), HttpWebRequest)
            req.Method = sMethod
            req.Timeout = m_iTimeoutMs
            req.Headers("Application-Id") = m_sApplicationID
            If m_sSessionToken <> "" Then req.Headers("Session-Token") = m_sSessionToken
            Dim sBody = If(oBody Is Nothing, Nothing, JsonConvert.SerializeObject(oBody))
            If m_bTrace Then Trace.WriteLine("OpenAccess " & sMethod & " " & req.RequestUri.ToString() & " " & sBody)
            If sBody IsNot Nothing Then
                req.ContentType = "application/json"
                Dim arr = Encoding.UTF8.GetBytes(sBody)
                Using s = req.GetRequestStream()
                    s.Write(arr, 0, arr.Length)
                End Using
            End If
            Using resp = req.GetResponse(), sr As New StreamReader(resp.GetResponseStream())
                Dim sText = sr.ReadToEnd()
                If m_bTrace Then Trace.WriteLine("OpenAccess reply " & sText)
                Return If(sText.Trim() = "", New JObject, JObject.Parse(sText))
            End Using
        Catch ex As WebException When ex.Response IsNot Nothing
            Using sr As New StreamReader(ex.Response.GetResponseStream())
                Dim sText = sr.ReadToEnd()
                Try
                    sStatus = CStr(JObject.Parse(sText).SelectToken("error.message"))
                Catch
                End Try
                If String.IsNullOrEmpty(sStatus) Then sStatus = ex.Message & " " & sText
            End Using
        Catch ex As Exception
            sStatus = ex.Message
        End Try
        Return Nothing
    End Function

    ''' <summary>The property maps of a reply's item_list.</summary>
    Private Shared Function Items(jo As JObject) As List(Of JObject)
        Return jo("item_list").Select(Function(t) CType(t("property_value_map"), JObject)).ToList()
    End Function

    ''' <summary>The directories (Name, ID) a login can use.</summary>
    Public Function GetDirectories(ByRef sStatus As String) As List(Of ItemWithID)
        Dim jo = Send("GET", "directories?version=1.0", Nothing, sStatus)
        If jo Is Nothing Then Return Nothing
        Return Items(jo).Select(Function(p) New ItemWithID(CStr(p("Name")), CStr(p("ID")))).ToList()
    End Function

    ''' <summary>Opens a session for the user in the directory.</summary>
    Public Function Login(sUser As String, sPassword As String, sDirectoryID As String, ByRef sStatus As String) As Boolean
        m_sSessionToken = ""
        Dim jo = Send("POST", "authentication?version=1.0", New With {.user_name = sUser, .password = sPassword, .directory_id = sDirectoryID}, sStatus)
        If jo Is Nothing Then Return False
        m_sSessionToken = CStr(jo("session_token"))
        Return True
    End Function

    ''' <summary>All instances of an OnGuard type (page by page), optionally filtered ("PERSONID=5").</summary>
    Public Function GetInstances(sTypeName As String, sFilter As String, iPageSize As Integer, ByRef sStatus As String) As List(Of JObject)
        Dim lst As New List(Of JObject)
        Dim iPage = 1, iPages = 1
        Do
            Dim jo = Send("GET", "instances?version=1.0&type_name=" & Uri.EscapeDataString(sTypeName) & "&page_number=" & iPage & "&page_size=" & iPageSize &
                          If(String.IsNullOrEmpty(sFilter), "", "&filter=" & Uri.EscapeDataString(sFilter)), Nothing, sStatus)
            If jo Is Nothing Then Return Nothing
            lst.AddRange(Items(jo))
            iPages = CInt(jo("total_pages"))
            iPage += 1
        Loop While iPage <= iPages
        Return lst
    End Function

    ''' <summary>Creates an instance of an OnGuard type; its properties as stored (with its ID).</summary>
    Public Function AddInstance(sTypeName As String, dictProperties As Dictionary(Of String, Object), ByRef sStatus As String) As JObject
        Dim jo = Send("POST", "instances?version=1.0", New With {.type_name = sTypeName, .property_value_map = dictProperties}, sStatus)
        Return If(jo Is Nothing, Nothing, CType(jo("property_value_map"), JObject))
    End Function

    ''' <summary>The property names of an OnGuard type.</summary>
    Public Function GetTypeProperties(sTypeName As String, ByRef sStatus As String) As List(Of String)
        Dim jo = Send("GET", "type_properties?version=1.0&type_name=" & Uri.EscapeDataString(sTypeName), Nothing, sStatus)
        Return If(jo Is Nothing, Nothing, jo("properties").Select(Function(t) CStr(t("name"))).ToList())
    End Function

    ''' <summary>The business-event subscriptions (ID, Description).</summary>
    Public Function GetEventSubscriptions(ByRef sStatus As String) As List(Of JObject)
        Dim jo = Send("GET", "event_subscriptions?version=1.0", Nothing, sStatus)
        Return If(jo Is Nothing, Nothing, Items(jo))
    End Function

    Public Function DeleteEventSubscription(sID As String, ByRef sStatus As String) As Boolean
        Return Send("DELETE", "event_subscriptions?version=1.0&id=" & Uri.EscapeDataString(sID), Nothing, sStatus) IsNot Nothing
    End Function
End Class
