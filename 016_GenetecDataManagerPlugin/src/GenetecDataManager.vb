' Connects this data manager to a Genetec Security Center engine and keeps its connection
' settings, which SetSettings copies from a hashtable before GetStatus uses them to log on.
' GetStatus is the shared entry point: GetTableDataFields and StartWatchingTables call it before
' using the engine, and it only rebuilds the engine and logs on when the current one is
' disconnected. StartWatchingTables builds an entity-configuration query from the event flags and
' hands it to the cache loader, while StopWatchingTables removes the SDK event handlers and logs
' off. Option Compare Text makes the string matching in ParseURL case-insensitive.
Option Compare Text

Imports DataManagerBase.modDataManagerEnums
Imports DataManagerBase.modDataManagerTypeHelper
Imports Genetec.Sdk
Imports Genetec.Sdk.Credentials
Imports Genetec.Sdk.Entities
Imports Genetec.Sdk.Entities.CustomFields
Imports Genetec.Sdk.Queries
Imports Genetec.Sdk.Administration.Reports
Imports Genetec.Sdk.Enums
Imports Genetec.Sdk.Jobs
Imports Genetec.Sdk.Media
Imports Genetec.Sdk.Tasks
Imports RestSharp
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Xml.Serialization
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports Ralvaria.Utilities.Logging
Imports XPressEntry

Partial Public Class GenetecDataManager
    Inherits DataManagerBase.cBaseDataManager

    ''' <summary>
    ''' Holds the customFields table from SetSettings, which only replaces it when that value is a
    ''' Hashtable, so otherwise it keeps its earlier value or stays Nothing.
    ''' </summary>
    Private customUserFields As Hashtable


    ''' <summary>
    ''' GetStatus replaces this with a new Engine whenever it is disconnected, and handlers attached
    ''' with AddHandler stay bound to the instance that was current when they were added.
    ''' </summary>
    Private WithEvents _sdk As Engine

    ''' <summary>
    ''' SetSettings only assigns this when rio_enabled is true, so it can stay Nothing while RIO is
    ''' off.
    ''' </summary>
    Private m_cXPEClient As IXPressEntryAPI

    Private m_AuthThread As Thread

    Private Function ParseURL(ByVal sURL As String, ByVal sSection As String) As String
        Dim sRet As String = ""
        Dim iPos As Integer = 0
        Dim iPos_End As Integer = 0

        iPos = InStr(sURL, "&" & sSection & "=")
        If (iPos <= 0) Then
            iPos = InStr(sURL, "?" & sSection & "=")
            If (iPos <= 0) Then
                iPos = InStr(sURL, "/" & sSection & "=")
            End If
        End If

        If (iPos > 0) Then
            ' Skips the delimiter, the name and the "=" so that iPos points at the first character
            ' of the value.
            iPos = iPos + Len(sSection) + 2
            iPos_End = InStr(iPos, sURL, "&")
            ' With no "&" after the value, the end is set just past the last character so that Mid
            ' keeps the value through the end of the string.
            If (iPos_End <= 0) Then
                iPos_End = Len(sURL) + 1
            End If
            sRet = Mid(sURL, iPos, iPos_End - iPos)
        End If
        Return sRet
    End Function


    ''' <summary>
    ''' Only CARDHOLDERS yields fields: the Cardholder type's fields from the helper, plus the names
    ''' of every Security Center custom field whose entity type is Cardholder. Every other list gets
    ''' an empty list.
    ''' </summary>
    Public Overrides Function GetTableDataFields(ByVal iList As DataManagerBase.modDataManagerEnums.LISTS) As System.Collections.Generic.List(Of String)
        Select Case iList
            Case LISTS.CARDHOLDERS

                Dim sFields As List(Of String) = DataManagerBase.modDataManagerTypeHelper.GetFieldsForDataType(GetType(Cardholder), True, True)
                Try

                    Dim sErr As String = ""
                    ' Logs on if the engine is disconnected, so this call may be slow or fail, and
                    ' then only the type's own fields are returned.
                    Dim bConnected As Boolean = GetStatus(sErr)
                    Dim Sdk As SystemConfiguration = Nothing
                    If (bConnected) Then
                        Sdk = _sdk.GetEntity(SystemConfiguration.SystemConfigurationGuid)
                    End If

                    If (bConnected AndAlso Not Sdk Is Nothing) Then
                        Dim custFieldSrv As ICustomFieldService = Sdk.CustomFieldService
                        With custFieldSrv
                            For Each cf As CustomField In .CustomFields
                                If (cf.EntityType = EntityType.Cardholder) Then
                                    sFields.Add(cf.Name)
                                End If
                            Next
                        End With
                        ' Sorting happens only after custom fields are merged in, so on a failed
                        ' connection the list keeps the helper's order.
                        sFields.Sort()
                    End If
                Catch ex As Exception

                End Try
                ' Any exception during the custom-field lookup is swallowed, so the caller gets
                ' whatever names were collected before it.
                Return sFields

            Case Else
                Return New List(Of String)
        End Select

    End Function


    Public Overrides Function GetDataManagerType() As DataManagerBase.modDataManagerEnums.DATAMANAGER_TYPE
        Return DataManagerBase.modDataManagerEnums.DATAMANAGER_TYPE.GENETEC
    End Function

    ''' <summary>
    ''' The lock serializes reconnect attempts. A connected engine returns True at once, leaving
    ''' sErr and the RIO authorization untouched. Otherwise a new engine logs on with the stored
    ''' server, login and password, and sErr receives m_sLogonError on failure.
    ''' </summary>
    Public Overrides Function GetStatus(ByRef sErr As String) As Boolean
        Dim bRet As Boolean = False
        SyncLock (m_getStatusLock)


            Dim bConnected As Boolean

            ' Returning inside SyncLock still releases the lock.
            If (_sdk.IsConnected = True) Then
                Return True
            End If

            _sdk.ConnectionRetry = 1
            bConnected = False
            ' The new engine carries none of the handlers that RegisterEventHandlers added to the
            ' old instance.
            _sdk = New Engine
            _sdk.ClientCertificate = "YOUR_CLIENT_CERTIFICATE" 'Only needed for v5.x.  Don't do this for v4.x

            Try
                ' Cleared before logon so that sErr and the log reflect only this attempt.
                m_sLogonError = ""

                _sdk.LogOn(m_sServerIP, m_sLogin, m_sPassword)
                bConnected = _sdk.IsConnected ' Forces call to perform logon'
                If (bConnected) Then
                    ' Custom events are refreshed only after a successful logon, because they need
                    ' a live engine.
                    RefreshCustomEvents()
                End If
                If Not bConnected Then
                    sErr = m_sLogonError
                    RaiseLoggedEvent("Error Logging On: " & m_sLogonError, LOG_TYPE.ERR)
                End If
            Catch ex As Exception
                ' On an exception sErr is left unchanged and bConnected stays False.
                RaiseLoggedEvent("Error Logging On: " & ex.Message & Now.ToLongTimeString, LOG_TYPE.ERR)

            End Try

            ' When RIO is enabled, authorization runs after every reconnect attempt, whether or
            ' not the Genetec logon succeeded.
            If (m_bRIOEnabled = True) Then
                Dim rioerr As String = ""
                RIOGetAuth(rioerr, True)
            End If
            bRet = bConnected
        End SyncLock

        Return bRet
    End Function

    ''' <summary>
    ''' Runs the base settings first, then copies each known key only when it is present, so keys
    ''' that are missing keep their earlier values. The values are converted implicitly from Object,
    ''' so a value that cannot be converted to the field's type throws.
    ''' </summary>
    Public Overrides Sub SetSettings(ByVal ht As System.Collections.Hashtable, ByVal dbConn As Ralvaria.Utilities.cDb)
        MyBase.SetSettings(ht, dbConn)

        If (ht.Contains("server_ip")) Then
            m_sServerIP = ht.Item("server_ip")
        End If

        If (ht.Contains("login")) Then
            m_sLogin = ht.Item("login")
        End If

        If (ht.Contains("password")) Then
            m_sPassword = ht.Item("password")
        End If

        If (ht.Contains("rio_server_ip")) Then
            m_sRIOServerIP = ht.Item("rio_server_ip")
        End If

        If (ht.Contains("rio_login")) Then
            m_sRIOLogin = ht.Item("rio_login")
        End If

        If (ht.Contains("rio_password")) Then
            m_sRIOPassword = ht.Item("rio_password")
        End If

        If (ht.Contains("rio_enabled")) Then
            m_bRIOEnabled = ht.Item("rio_enabled")
        End If

        If (ht.Contains("rio_accept_untrusted_cert")) Then
            m_bAcceptUntrustedCert = ht.Item("rio_accept_untrusted_cert")
        End If

        If (ht.Contains("enable_modify_people_count")) Then
            m_bModifyPeopleCount = ht.Item("enable_modify_people_count")
        End If

        If (ht.Contains("rio_reader_timeout")) Then
            m_iRIOReaderTimeout = ht.Item("rio_reader_timeout")
        End If

        If (ht.Contains("related_data")) Then
            m_bDownloadRelatedData = ht.Item("related_data")
        End If

        If (ht.Contains("customFields") AndAlso TypeOf ht.Item("customFields") Is Hashtable) Then
            Me.customUserFields = DirectCast(ht.Item("customFields"), Hashtable)
        End If

        If (ht.Contains("cardholder_event_name")) Then
            m_sCardholderEvent = ht.Item("cardholder_event_name")
        End If

        If (ht.Contains("credential_event_name")) Then
            m_sCredentialEvent = ht.Item("credential_event_name")
        End If

        If (ht.Contains("cardholder_event_name_denied")) Then
            m_sCardholderEventDenied = ht.Item("cardholder_event_name_denied")
        End If

        If (ht.Contains("credential_event_name_denied")) Then
            m_sCredentialEventDenied = ht.Item("credential_event_name_denied")
        End If


        If (ht.Contains("zone_event_name")) Then
            m_sAreaEvent = ht.Item("zone_event_name")
        End If

        If (ht.Contains("card_num_start_bit")) Then
            m_iCardNumStartBit = ht.Item("card_num_start_bit")
        End If

        If (ht.Contains("card_num_bit_length")) Then
            m_iCardNumBitLength = ht.Item("card_num_bit_length")
        End If

        If (ht.Contains("fc_start_bit")) Then
            m_iFCStartBit = ht.Item("fc_start_bit")
        End If

        If (ht.Contains("fc_bit_length")) Then
            m_iFCBitLength = ht.Item("fc_bit_length")
        End If

        If (ht.Contains("cardholder_events")) Then
            m_bCardholderEvents = ht.Item("cardholder_events")
        End If

        If (ht.Contains("credential_events")) Then
            m_bCredentialEvents = ht.Item("credential_events")
        End If

        If (ht.Contains("access_rule_events")) Then
            m_bAccessRuleEvents = ht.Item("access_rule_events")
        End If

        If (ht.Contains("custom_card_format")) Then
            m_bCustomCardFormat = ht.Item("custom_card_format")
        End If

        If (ht.Contains("update_cardholder_occupancy")) Then
            m_bUpdateCardholderOccupancy = ht.Item("update_cardholder_occupancy")
        End If

        If (ht.Contains("last_activity_sync")) Then
            m_dtLastActivitySync = ht.Item("last_activity_sync")
        End If

        If ht.Contains("min_hours_of_activities_to_pull") Then
            m_iMinNumHours = ht.Item("min_hours_of_activities_to_pull")
        End If

        If (ht.Contains("all_doors_online")) Then
            m_sAllDoorsOnline = ht.Item("all_doors_online")
        End If

        ' Depends on rio_enabled having been read above in this method or by an earlier call, so
        ' moving that block below this one would change which client gets stored.
        If (m_bRIOEnabled = True) Then
            If (ht.Contains("xpe_api_instance")) Then
                m_cXPEClient = ht.Item("xpe_api_instance")
            End If
        End If

        If (ht.Contains("genetec_door_list")) Then
            m_sGenetecDoorList = ht.Item("genetec_door_list")
        End If

        If (ht.Contains("use_raw_data")) Then
            m_bUseRawData = ht.Item("use_raw_data")
        End If

        If (ht.Contains("page_size")) Then
            m_iPageSize = ht.Item("page_size")
        End If

        If (ht.ContainsKey("dm_watch_tables")) Then
            m_bWatchingTables = ht.Item("dm_watch_tables")
        End If


        ' Runs last so the refresh sees the event names and flags set above.
        RefreshCustomEvents()


    End Sub


    ''' <summary>
    ''' Removes the handlers before adding them, so repeated calls do not subscribe the same handler
    ''' twice. Removing a handler that was never added does nothing.
    ''' </summary>
    Private Sub RegisterEventHandlers()

        UnregisterEventHandlers()
        AddHandler _sdk.EntitiesRemoved, AddressOf EntitiesRemovedEventHandler
        AddHandler _sdk.EntitiesAdded, AddressOf EntitiesAddedEventHandler
        AddHandler _sdk.EntitiesInvalidated, AddressOf EntitiesInvalidatedEventHandler
        AddHandler _sdk.EventReceived, AddressOf EventReceivedHandler

    End Sub

    Private Sub UnregisterEventHandlers()
        RemoveHandler _sdk.EntitiesRemoved, AddressOf EntitiesRemovedEventHandler
        RemoveHandler _sdk.EntitiesAdded, AddressOf EntitiesAddedEventHandler
        RemoveHandler _sdk.EntitiesInvalidated, AddressOf EntitiesInvalidatedEventHandler
        RemoveHandler _sdk.EventReceived, AddressOf EventReceivedHandler
    End Sub

    ''' <summary>
    ''' Handlers are removed before LogOff so that no SDK events reach this object once the listener
    ''' is stopped. The door-online thread is then stopped as well.
    ''' </summary>
    Public Sub StopEventListener()
        RaiseLoggedEvent("Disabling SDK Event handlers", LOG_TYPE.DEBUG)
        UnregisterEventHandlers()
        _sdk.LogOff()

        KillDoorOnlineThread()
    End Sub

    ''' <summary>
    ''' Ensures a connection but ignores the result, then asks the engine for entity configuration
    ''' restricted to the types whose event flags are on. The cardholder flag adds both Cardholder
    ''' and CardholderGroup.
    ''' </summary>
    Public Overrides Sub StartWatchingTables()

        Dim sErr As String = ""
        Dim bConnected As Boolean = GetStatus(sErr)
        MyBase.StartWatchingTables()

        Dim query As EntityConfigurationQuery = CType(_sdk.ReportManager.CreateReportQuery(ReportType.EntityConfiguration), EntityConfigurationQuery)

        If Not (query Is Nothing) Then
            query.DownloadAllRelatedData = True
            query.StrictResults = True



            If (m_bCardholderEvents = True) Then
                query.EntityTypeFilter.Add(EntityType.Cardholder)
            End If

            If (m_bCardholderEvents = True) Then
                query.EntityTypeFilter.Add(EntityType.CardholderGroup)
            End If

            If (m_bCredentialEvents = True) Then
                query.EntityTypeFilter.Add(EntityType.Credential)
            End If

            If (m_bAccessRuleEvents = True) Then
                query.EntityTypeFilter.Add(EntityType.AccessRule)
            End If

            ' With no types selected, or while a load is already in progress, no cache load is
            ' started, which prevents overlapping loads.
            If (query.EntityTypeFilter.Count > 0) Then
                If Not m_bLoadingEntities Then
                    LoadEntitiesIntoCacheAsync(query)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The manual-logoff flag is set before StopEventListener logs off, so it is already in place
    ''' when the engine disconnects.
    ''' </summary>
    Public Overrides Sub StopWatchingTables()
        m_bManualLogOff = True
        StopEventListener()

        MyBase.StopWatchingTables()
    End Sub

    ''' <summary>
    ''' Marks the logoff as manual and logs off only when the engine is connected, so calling it
    ''' while disconnected changes nothing.
    ''' </summary>
    Public Sub sdkLogOff()
        If _sdk.IsConnected Then
            m_bManualLogOff = True
            _sdk.LogOff()
        End If
    End Sub

    ''' <summary>
    ''' The form receives this manager, the database connection and the current settings table.
    ''' </summary>
    Public Overrides Function ShowSettingsForm() As System.Windows.Forms.DialogResult
        Dim frm As New frmGenetecDataSetup
        Return frm.ShowDataSetup(Me, g_dbConn, m_htSettings)
    End Function

End Class
