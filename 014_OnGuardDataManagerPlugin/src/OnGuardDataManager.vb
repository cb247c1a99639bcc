Imports System.Data.Common
Imports System.Management
Imports DataManagerBase
Imports DataManagerBase.modDataManagerEnums
Imports Newtonsoft.Json.Linq
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Forms
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging

''' <summary>
''' The OnGuard data manager. It reaches OnGuard through OpenAccess (REST, open_access_login) or
''' DataConduIT (WMI, namespace): the session, the lookup lists it keeps in the cache tables
''' LNL_Segment and LNL_Badgetype for the settings dialog, the cardholder fields, the alarm logical
''' source and its devices, the OpenAccess event subscriptions and the cardholders' pictures.
''' </summary>
Public Class OnGuardDataManager
    Inherits cBaseDataManager

    Private Const APPLICATION_ID As String = "XPressEntry Watcher"
    Private m_openAccess As cOpenAccess
    Private m_wmiScope As ManagementScope

    Public Overrides Function GetDataManagerType() As DATAMANAGER_TYPE
        Return DATAMANAGER_TYPE.ONGUARD
    End Function

    Private ReadOnly Property UseOpenAccess As Boolean
        Get
            Return modGeneral.NullToBoolean(m_htSettings("open_access_login"))
        End Get
    End Property

    Private ReadOnly Property PageSize As Integer
        Get
            Return modGeneral.NullToInteger(m_htSettings("page_size"), 100)
        End Get
    End Property

    ''' <summary>Takes the settings; a session of the settings before is closed (the next call opens one).</summary>
    Public Overrides Sub SetSettings(ht As Hashtable, dbConn As cDb)
        MyBase.SetSettings(ht, dbConn)
        m_openAccess = Nothing
        m_wmiScope = Nothing
    End Sub

    ''' <summary>Opens the session: an OpenAccess login to the chosen directory, or a connection to the DataConduIT namespace.</summary>
    Public Overrides Function GetStatus(ByRef sErr As String) As Boolean
        Dim sPassword = LoadPasswordField(modGeneral.NullToBoolean(m_htSettings("enable_data_protect")), modGeneral.NullToString(m_htSettings("password")), Me)
        If UseOpenAccess Then
            m_openAccess = New cOpenAccess(modGeneral.NullToString(m_htSettings("remote_name")), modGeneral.NullToString(m_htSettings("open_access_port")),
                                           modGeneral.NullToBoolean(m_htSettings("trace_software_events_openaccess")), modGeneral.NullToInteger(m_htSettings("request_timeout"), 30), APPLICATION_ID)
            Dim sStatus As String = ""
            If m_openAccess.Login(modGeneral.NullToString(m_htSettings("user")), sPassword, modGeneral.NullToString(m_htSettings("open_access_directory_id")), sStatus) Then Return True
            sErr = sStatus
            m_openAccess = Nothing
            Return False
        End If
        Try
            Dim opts As New ConnectionOptions()
            If modGeneral.NullToBoolean(m_htSettings("use_login")) Then
                opts.Username = modGeneral.NullToString(m_htSettings("user"))
                opts.Password = sPassword
            End If
            m_wmiScope = New ManagementScope(modGeneral.NullToString(m_htSettings("namespace")), opts)
            m_wmiScope.Connect()
            Return True
        Catch ex As Exception
            sErr = ex.Message
            m_wmiScope = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens the settings dialog as the server does. On OK its options replace the entries of this
    ''' data manager's settings (which keep the server's own keys); either way the data manager goes on with them.
    ''' </summary>
    Public Overrides Function ShowSettingsForm() As DialogResult
        Dim htHost = m_htSettings
        Dim ht = htHost
        Dim rc As DialogResult
        Using frm As New frmOnGuardDataSetup()
            rc = frm.ShowOnGuardDataSetup(g_dbConn, Me, ht)
        End Using
        If rc = DialogResult.OK AndAlso ht IsNot htHost Then
            For Each k In ht.Keys
                htHost(k) = ht(k)
            Next
        End If
        SetSettings(htHost, g_dbConn)
        Return rc
    End Function

#Region "OnGuard instances"
    ''' <summary>Opens the session unless one is open.</summary>
    Private Function Connected(ByRef sErr As String) As Boolean
        If If(UseOpenAccess, m_openAccess IsNot Nothing, m_wmiScope IsNot Nothing) Then Return True
        Return GetStatus(sErr)
    End Function

    ''' <summary>The instances of an OnGuard type as property maps, filtered ("NAME=x"), through OpenAccess or DataConduIT.</summary>
    Private Function GetInstances(sTypeName As String, sFilter As String, ByRef sErr As String) As List(Of Dictionary(Of String, Object))
        If Not Connected(sErr) Then Return Nothing
        If UseOpenAccess Then
            Return m_openAccess.GetInstances(sTypeName, sFilter, PageSize, sErr)?.Select(Function(jo) jo.Properties().ToDictionary(Function(p) p.Name, Function(p) CType(p.Value, JValue).Value, StringComparer.OrdinalIgnoreCase)).ToList()
        End If
        Try
            Dim lst As New List(Of Dictionary(Of String, Object))
            Using searcher As New ManagementObjectSearcher(m_wmiScope, New ObjectQuery("SELECT * FROM " & sTypeName & If(String.IsNullOrEmpty(sFilter), "", " WHERE " & sFilter)))
                For Each mo As ManagementObject In searcher.Get()
                    lst.Add(mo.Properties.Cast(Of PropertyData)().ToDictionary(Function(p) p.Name, Function(p) p.Value, StringComparer.OrdinalIgnoreCase))
                Next
            End Using
            Return lst
        Catch ex As Exception
            sErr = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>Creates an instance of an OnGuard type; False with sErr when it fails.</summary>
    Private Function AddInstance(sTypeName As String, dict As Dictionary(Of String, Object), ByRef sErr As String) As Boolean
        If Not Connected(sErr) Then Return False
        If UseOpenAccess Then Return m_openAccess.AddInstance(sTypeName, dict, sErr) IsNot Nothing
        Try
            Using mc As New ManagementClass(m_wmiScope, New ManagementPath(sTypeName), Nothing), mo = mc.CreateInstance()
                For Each kv In dict
                    mo(kv.Key) = kv.Value
                Next
                mo.Put()
            End Using
            Return True
        Catch ex As Exception
            sErr = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>The ID and NAME of the instances of a type as list entries.</summary>
    Private Function GetItems(sTypeName As String, ByRef sErr As String) As List(Of ItemWithID)
        Return GetInstances(sTypeName, "", sErr)?.Select(Function(d) New ItemWithID(modGeneral.NullToString(d("NAME")), modGeneral.NullToString(d("ID")))).ToList()
    End Function

    ''' <summary>Replaces the rows of a cache table (ID, NAME) of the local database with lst; the table is made when missing.</summary>
    Private Function FillCacheTable(sTable As String, lst As List(Of ItemWithID), conn As DbConnection, ByRef sErr As String) As Boolean
        Dim bOwn = conn Is Nothing
        If bOwn Then
            conn = g_dbConn.CreateDbConnection()
            conn.Open()
        End If
        Try
            modDatabase.ExecuteNonQuery("CREATE TABLE IF NOT EXISTS " & sTable & " (ID INTEGER PRIMARY KEY, NAME VARCHAR(255))", Nothing, sErr, conn)
            If modDatabase.ExecuteNonQuery("DELETE FROM " & sTable, Nothing, sErr, conn) < 0 Then Return False
            For Each itm In lst
                Dim lstParams As New List(Of DbParameter) From {modDatabase.NewDbParameter("@id", DbType.Int32, CInt(itm.ID)), modDatabase.NewDbParameter("@name", DbType.String, itm.ToString())}
                If modDatabase.ExecuteNonQuery("INSERT INTO " & sTable & " (ID, NAME) VALUES (@id, @name)", lstParams, sErr, conn) < 0 Then Return False
            Next
            Return True
        Finally
            If bOwn Then conn.Dispose()
        End Try
    End Function
#End Region

#Region "Lists for the settings dialog"
    ''' <summary>The OnGuard segments (lstSegments), kept in the cache table LNL_Segment.</summary>
    Public Function GetAndUpdateSegmentsList(ByRef lstSegments As List(Of ItemWithID), conn As DbConnection, ByRef sStatus As String) As Boolean
        lstSegments = GetItems("Lnl_Segment", sStatus)
        Return lstSegments IsNot Nothing AndAlso FillCacheTable("LNL_Segment", lstSegments, conn, sStatus)
    End Function

    ''' <summary>The OnGuard badge types, kept in the cache table LNL_Badgetype.</summary>
    Public Function GetAndUpdateBadgeTypesList(ByRef lstBadgeTypes As List(Of ItemWithID), conn As DbConnection, ByRef sStatus As String) As Boolean
        lstBadgeTypes = GetItems("Lnl_BadgeType", sStatus)
        Return lstBadgeTypes IsNot Nothing AndAlso FillCacheTable("LNL_Badgetype", lstBadgeTypes, conn, sStatus)
    End Function

    ''' <summary>
    ''' The full sync refreshes the OnGuard lists that the settings dialog offers (segments, badge
    ''' types); the sync of the cardholders, badges and readers is not in the code base.
    ''' </summary>
    Public Overrides Function UpdateTables(sender As Object) As Boolean
        Dim sErr As String = ""
        Dim lst As List(Of ItemWithID) = Nothing
        If Not GetStatus(sErr) OrElse Not GetAndUpdateSegmentsList(lst, Nothing, sErr) OrElse Not GetAndUpdateBadgeTypesList(lst, Nothing, sErr) Then
            RaiseLoggedEvent("OnGuard full sync failed: " & sErr, LOG_TYPE.ERR)
            Return False
        End If
        Return True
    End Function

    ''' <summary>The fields of an OnGuard cardholder, the sources of the cardholder field mapping.</summary>
    Public Function GetCardholderFields() As List(Of String)
        Dim sErr As String = ""
        If Not Connected(sErr) Then
            RaiseLoggedEvent("Unable to read the cardholder fields: " & sErr, LOG_TYPE.ERR)
            Return Nothing
        End If
        If UseOpenAccess Then
            Dim lst = m_openAccess.GetTypeProperties("Lnl_Cardholder", sErr)
            If lst Is Nothing Then RaiseLoggedEvent("Unable to read the cardholder fields: " & sErr, LOG_TYPE.ERR)
            Return lst
        End If
        Using mc As New ManagementClass(m_wmiScope, New ManagementPath("Lnl_Cardholder"), Nothing)
            Return mc.Properties.Cast(Of PropertyData)().Select(Function(p) p.Name).ToList()
        End Using
    End Function
#End Region

#Region "Alarms"
    ''' <summary>
    ''' Creates the alarm logical source (alarm_logical_source_name) when OnGuard lacks it, and a
    ''' logical device of it for each local reader that has none, named with the reader prefix
    ''' (alarm_logical_device_reader_prefix) and the reader's name.
    ''' </summary>
    Public Function CreateLogicalSourceAndDevices(ByRef sMessage As String) As Boolean
        Dim sSource = modGeneral.NullToString(m_htSettings("alarm_logical_source_name"))
        Dim sPrefix = modGeneral.NullToString(m_htSettings("alarm_logical_device_reader_prefix"))
        If sSource = "" Then
            sMessage = "No logical source name"
            Return False
        End If
        Dim sErr As String = ""
        Dim lstSources = GetInstances("Lnl_LogicalSource", "NAME='" & sSource.Replace("'", "''") & "'", sErr)
        If lstSources Is Nothing Then
            sMessage = sErr
            Return False
        End If
        If lstSources.Count = 0 Then
            If Not AddInstance("Lnl_LogicalSource", New Dictionary(Of String, Object) From {{"NAME", sSource}}, sErr) Then
                sMessage = sErr
                Return False
            End If
            lstSources = GetInstances("Lnl_LogicalSource", "NAME='" & sSource.Replace("'", "''") & "'", sErr)
        End If
        Dim sSourceID = modGeneral.NullToString(lstSources.First()("ID"))
        Dim hsDevices As New HashSet(Of String)(GetInstances("Lnl_LogicalDevice", "SOURCEID=" & sSourceID, sErr).Select(Function(d) modGeneral.NullToString(d("NAME"))), StringComparer.OrdinalIgnoreCase)
        Dim iCreated = 0
        For Each dr As DataRow In g_dbConn.GetDataRowsBySQL("SELECT name FROM readers WHERE deleted_at IS NULL ORDER BY name")
            Dim sName = sPrefix & modGeneral.NullToString(dr("name"))
            If hsDevices.Contains(sName) Then Continue For
            If Not AddInstance("Lnl_LogicalDevice", New Dictionary(Of String, Object) From {{"NAME", sName}, {"SOURCEID", sSourceID}}, sErr) Then
                sMessage = sErr
                Return False
            End If
            iCreated += 1
        Next
        sMessage = "Logical source " & sSource & ", " & iCreated & " logical devices created"
        Return True
    End Function
#End Region

#Region "Event subscriptions"
    ''' <summary>The OpenAccess business-event subscriptions of XPressEntry (description holds "XPressEntry").</summary>
    Public Function getSubscription(ByRef sMessage As String) As List(Of String)
        If Not UseOpenAccess Then
            sMessage = "Subscriptions need an OpenAccess connection"
            Return Nothing
        End If
        If Not Connected(sMessage) Then Return Nothing
        Return m_openAccess.GetEventSubscriptions(sMessage)?.
            Where(Function(s) modGeneral.NullToString(s("Description")).IndexOf("xpressentry", StringComparison.OrdinalIgnoreCase) >= 0).
            Select(Function(s) CStr(s("Description")) & " (ID " & CStr(s("ID")) & ")").ToList()
    End Function

    ''' <summary>Deletes the OpenAccess subscriptions with the description sDescription; sMessage stays empty when it did.</summary>
    Public Sub deleteSubscription(ByRef sMessage As String, sDescription As String)
        If Not UseOpenAccess Then
            sMessage = "Subscriptions need an OpenAccess connection"
            Return
        End If
        Dim lst = m_openAccess.GetEventSubscriptions(sMessage)
        If lst Is Nothing Then Return
        Dim lstMatch = lst.Where(Function(s) String.Equals(CStr(s("Description")), sDescription, StringComparison.OrdinalIgnoreCase)).ToList()
        If lstMatch.Count = 0 Then
            sMessage = "No subscription with description " & sDescription
            Return
        End If
        For Each s In lstMatch
            If Not m_openAccess.DeleteEventSubscription(CStr(s("ID")), sMessage) Then Return
        Next
    End Sub
#End Region

#Region "Pictures"
    ''' <summary>The first field of the first row of a query on the local database with one value (@v); Nothing when none.</summary>
    Private Function QueryValue(sSQL As String, oValue As Object) As Object
        Return g_dbConn.ExecuteScalarQuery(sSQL, New List(Of DbParameter) From {modDatabase.NewDbParameter("@v", If(TypeOf oValue Is Integer, DbType.Int32, DbType.String), oValue)})
    End Function

    ''' <summary>The photo of an OnGuard multimedia object as the picture of the local user of its cardholder (PERSONID); Nothing while that user is not stored.</summary>
    Private Function MapPicture(d As Dictionary(Of String, Object)) As PictureData
        Dim iUser = modGeneral.NullToInteger(QueryValue("SELECT id FROM users WHERE external_id = @v AND deleted_at IS NULL", GetExternalIDPrefix() & modGeneral.NullToString(d("PERSONID"))), -1)
        If iUser = -1 OrElse modGeneral.NullToString(d("DATA")) = "" Then Return Nothing
        Return New PictureData With {.external_id = GetExternalIDPrefix() & modGeneral.NullToString(d("ID")), .user_id = iUser, .picture = Convert.FromBase64String(CStr(d("DATA"))), .file_type = "jpg"}
    End Function

    ''' <summary>Compares the pictures of the users (external ids) with their OnGuard photos and raises those that differ.</summary>
    Public Function CheckForUpdatedPicturesAndUpdate(lstExternalIDs As List(Of String), ByRef sStatus As String) As Boolean
        Dim lstUpdated As New List(Of BaseData)
        For Each sExt In lstExternalIDs.Where(Function(s) s.StartsWith(GetExternalIDPrefix(), StringComparison.OrdinalIgnoreCase))
            Dim sErr As String = ""
            Dim lst = GetInstances("Lnl_Multimediaobject", "PERSONID=" & RemoveDMPrefix(sExt), sErr)
            If lst Is Nothing Then
                sStatus = sErr
                Return False
            End If
            For Each pic In lst.Select(AddressOf MapPicture).Where(Function(p) p IsNot Nothing)
                Dim oLocal = QueryValue("SELECT picture FROM pictures WHERE user_id = @v AND deleted_at IS NULL", pic.user_id)
                If Not (TypeOf oLocal Is Byte() AndAlso CType(oLocal, Byte()).SequenceEqual(pic.picture)) Then lstUpdated.Add(pic)
            Next
        Next
        RaisePicturesUpdated(lstUpdated)
        sStatus = lstUpdated.Count & " pictures updated"
        Return True
    End Function

    ''' <summary>Reads every OnGuard photo and raises it as the picture of its user.</summary>
    Public Function UpdateAllPictures() As Boolean
        Dim sErr As String = ""
        Dim lst = GetInstances("Lnl_Multimediaobject", "", sErr)
        If lst Is Nothing Then
            RaiseLoggedEvent("Unable to read the OnGuard pictures: " & sErr, LOG_TYPE.ERR)
            Return False
        End If
        RaisePicturesUpdated(lst.Select(AddressOf MapPicture).Where(Function(p) p IsNot Nothing).Cast(Of BaseData)().ToList())
        Return True
    End Function
#End Region

End Class
