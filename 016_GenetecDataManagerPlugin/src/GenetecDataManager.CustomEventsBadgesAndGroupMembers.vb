' Turns Genetec SDK entities (credentials, cardholders, access rules, cardholder groups and custom
' events) into the data manager's records: badges, user last-zone records, group–reader links and
' group–user memberships. It also reads doors from the local database. Local row IDs are found
' with g_dbConn.GetIDFromField, keyed by GetExternalIDPrefix() followed by a Genetec Guid, and -1
' means no matching row. Cardholder groups are expanded by recursing into nested groups. Members
' the SDK user may not read are logged and skipped. RefreshCustomEvents fills the custom event IDs
' and the m_SendCustomEvent flag that other code reads.
Imports DataManagerBase
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Genetec.Sdk
Imports Genetec.Sdk.Credentials
Imports Genetec.Sdk.Entities
Imports Genetec.Sdk.Queries
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging
Imports Ralvaria.Models

Partial Public Class GenetecDataManager
    Inherits cBaseDataManager

#Region "Members"


    'Members


#End Region


    ''' <summary>
    ''' Each custom event in the system configuration is matched by name against the five configured
    ''' names, and its Id is stored. m_SendCustomEvent is only ever set True here, never reset, so a
    ''' True value from an earlier call survives. Because the tests form an ElseIf chain, if two
    ''' configured names are equal only the first matching field receives the Id. On any exception
    ''' the error is logged, and fields already set in this pass keep their new values.
    ''' </summary>
    Private Sub RefreshCustomEvents()
        Try
            Dim config As SystemConfiguration = CType(_sdk.GetEntity(SystemConfiguration.SystemConfigurationGuid), SystemConfiguration)

            ' If GetEntity yields Nothing, nothing is refreshed and every ID keeps its previous
            ' value.
            If Not config Is Nothing Then
                For Each e As Genetec.Sdk.Entities.CustomEvents.CustomEvent In config.CustomEventService.CustomEvents
                    If e.Name = m_sCardholderEvent Then
                        m_iCardholderEventID = e.Id
                        If Not m_iCardholderEventID = -1 Then m_SendCustomEvent = True
                    ElseIf e.Name = m_sCardholderEventDenied Then
                        m_iCardholderEventDeniedID = e.Id
                        If Not m_iCardholderEventDeniedID = -1 Then m_SendCustomEvent = True
                    ElseIf e.Name = m_sCredentialEvent Then
                        m_iCredentialEventID = e.Id
                        If Not m_iCredentialEventID = -1 Then m_SendCustomEvent = True
                    ElseIf e.Name = m_sCredentialEventDenied Then
                        m_iCredentialEventDeniedID = e.Id
                        If Not m_iCredentialEventDeniedID = -1 Then m_SendCustomEvent = True
                    ElseIf e.Name = m_sAreaEvent Then
                        m_iAreaEventID = e.Id
                        If Not m_iAreaEventID = -1 Then m_SendCustomEvent = True
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseLoggedEvent("Error Refreshing Custom Events: " & GetExceptionText(ex, 25), LOG_TYPE.ERR)
        End Try
    End Sub


    ''' <summary>
    ''' Returns Nothing both when the query fails (sErr then comes from GetDataRowsBySQL) and when
    ''' no rows match, so callers must read sErr to tell these apart.
    ''' </summary>
    Public Function GetXPEDoors(ByVal sFilter As String, ByRef sErr As String) As List(Of DoorData)
        Dim sSQL As String = "SELECT * from doors where external_id IS NOT NULL and deleted_at IS NULL"
        ' sFilter is appended as raw SQL after AND, so it must be a complete, valid condition on
        ' the doors table.
        If Not sFilter = "" Then
            sSQL &= " AND " & sFilter.TrimEnd("")
        End If
        sSQL &= " order by name asc"
        Dim dr As DataRowCollection = g_dbConn.GetDataRowsBySQL(sSQL, Nothing, Nothing, sErr)
        If dr Is Nothing Then
            Return Nothing
        End If

        If dr.Count = 0 Then
            Return Nothing
        End If
        ' On success sErr is overwritten with a count message, for example "12doors found." with
        ' no space.
        sErr = dr.Count & "doors found."
        Dim lstData As New List(Of DoorData)
        For Each drRow As DataRow In dr
            ' Rows whose name is null or empty are skipped, so the list may hold fewer items than
            ' the count reported in sErr.
            If Not NullToString(drRow("name"), "") = "" Then
                lstData.Add(New Ralvaria.Models.DoorData(drRow))
            End If
        Next
        Return lstData
    End Function

    ''' <summary>
    ''' Both timestamps take the same access point date. The zone is found by the access point's
    ''' plain Guid string, with no prefix, so htZonesLookup must be keyed that way. If the key is
    ''' absent, the zone id is -1. Returns Nothing when the cardholder or its last access point is
    ''' missing.
    ''' </summary>
    Private Function GenetecMapUsersLastZone(ByVal c As Cardholder, ByVal htZonesLookup As Hashtable) As BaseData
        If Not c Is Nothing AndAlso Not c.LastAccessPoint Is Nothing Then
            Dim uzd As New Ralvaria.Models.UserLastZoneData
            uzd.external_id = GetExternalIDPrefix() & c.Guid.ToString
            uzd.current_zone_timestamp = c.LastAccessPoint.AccessPointDate
            uzd.last_seen_timestamp = c.LastAccessPoint.AccessPointDate
            If htZonesLookup.ContainsKey(c.LastAccessPoint.AccessPointGuid.ToString) Then
                uzd.current_zone_id = htZonesLookup(c.LastAccessPoint.AccessPointGuid.ToString)
            Else
                uzd.current_zone_id = -1
            End If
            Return uzd
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Card number and facility code positions are counted from the right-hand (least significant)
    ''' end of the binary string. Example: with a 26-character binary string, a card-number start
    ''' bit of 1 and a length of 16, the substring starts at index 26-1-16 = 9 and takes 16
    ''' characters.
    ''' </summary>
    Private Sub ProcessCustomCardFormat(ByVal sRaw As String, ByVal iBitLength As Integer, ByRef o As BadgeData)
        Dim sConvertedBin As String = HexStringToBinStr(sRaw)

        Dim m_iBinaryCardnumbStartBit As Integer = sConvertedBin.Length - m_iCardNumStartBit - m_iCardNumBitLength
        Dim m_iBinaryFacCodeStartBit As Integer = sConvertedBin.Length - m_iFCStartBit - m_iFCBitLength

        ' If the computed start is negative or the length is zero, the field cannot be extracted.
        ' The badge number then falls back to the raw hex without leading zeros.
        If m_iBinaryCardnumbStartBit >= 0 AndAlso m_iCardNumBitLength > 0 Then
            ' Convert.ToInt64 with base 2 parses the bit string. More than 64 bits throws, and the
            ' exception reaches GenetecMapBadge's Catch, which discards the badge.
            Dim iCardNum As String = Convert.ToInt64(sConvertedBin.Substring(m_iBinaryCardnumbStartBit, m_iCardNumBitLength), 2)
            o.badge_no = iCardNum
        Else
            o.badge_no = sRaw.TrimStart("0")
        End If
        ' Without a usable facility code position, facility_code is cleared even if the caller had
        ' set it.
        If m_iBinaryFacCodeStartBit >= 0 AndAlso m_iFCBitLength > 0 Then
            Dim iFC As String = Convert.ToInt64(sConvertedBin.Substring(m_iBinaryFacCodeStartBit, m_iFCBitLength), 2)
            o.facility_code = iFC
        Else
            o.facility_code = Nothing
        End If
        ' The raw data is prefixed with the format's own (total) bit length, as GenetecMapBadge does.
        o.raw_badge_data = "0x" & iBitLength.ToString("X") & sRaw.TrimStart("0")
    End Sub

    ''' <summary>
    ''' Returns Nothing when the credential is Nothing, has no format or no raw data, or when
    ''' mapping throws. The implicit conversion of o2 to Credential happens before the Try, so a
    ''' non-credential object raises to the caller instead of being logged here.
    ''' </summary>
    Private Function GenetecMapBadge(ByVal o2 As Object, Optional ByVal conn As DbConnection = Nothing, Optional ByVal trans As DbTransaction = Nothing, Optional ByRef currentLoopList As List(Of BaseData) = Nothing) As BadgeData
        Dim dt As BadgeData = Nothing
        Dim c As Credential = o2
        Dim bitlength As Integer = -1
        Dim rawdata As String = ""
        Dim bLinked As Boolean = False
        Try
            If Not c Is Nothing Then
                dt = New BadgeData()
                ' external_data holds the cardholder's prefixed Guid, and it is the key used to
                ' find the owning user below.
                dt.external_id = GetExternalIDPrefix() + c.Guid.ToString()
                dt.external_data = GetExternalIDPrefix() + c.CardholderGuid.ToString

                'Process Card formats
                Dim format As CredentialFormat = c.Format
                If format Is Nothing Then
                    RaiseLoggedEvent("Credential format is null for credential " & c.Guid.ToString, LOG_TYPE.WAR)
                    Return Nothing
                End If
                rawdata = format.RawData
                If String.IsNullOrEmpty(rawdata) Then
                    RaiseLoggedEvent("Credential has no raw data for card " & c.Guid.ToString, LOG_TYPE.WAR)
                    Return Nothing
                End If

                bitlength = format.BitLength

                ' These are the defaults that the format branches may override. Example: bit
                ' length 26 gives "1A", and raw data "0002ABCD" gives badge_no "2ABCD" and
                ' raw_badge_data "0x1A2ABCD".
                dt.badge_no = rawdata.TrimStart("0")
                dt.raw_badge_data = "0x" & bitlength.ToString("X") & rawdata.TrimStart("0")

                ' Undecoded Wiegand data is reparsed only when m_bCustomCardFormat is on. Custom
                ' formats also need IsCustomFormat. Otherwise the defaults above stand.
                If TypeOf format Is WiegandUndecodedCredentialFormat Then
                    If m_bCustomCardFormat Then
                        ProcessCustomCardFormat(rawdata, bitlength, dt)
                    End If
                ElseIf TypeOf format Is CustomCredentialFormat Then
                    If m_bCustomCardFormat Then
                        If format.IsCustomFormat Then
                            ProcessCustomCardFormat(rawdata, bitlength, dt)
                        End If
                    End If
                ElseIf TypeOf format Is WiegandCredentialFormat Then
                    Dim f As WiegandCredentialFormat = DirectCast(format, WiegandCredentialFormat)
                    dt.badge_no = f.CardId
                    ' Facility is read through reflection, so Wiegand formats without a Facility
                    ' property leave facility_code untouched.
                    Dim facilityProp As System.Reflection.PropertyInfo = format.GetType().GetProperty("Facility")
                    If Not facilityProp Is Nothing Then
                        dt.facility_code = facilityProp.GetValue(format)
                    End If
                    Dim sTemp As String = f.RawData()
                    ' For CSN32 the badge number becomes the last 8 characters of the raw data.
                    ' Raw data shorter than 8 characters makes Substring throw, which drops the
                    ' badge in the Catch.
                    If TypeOf format Is WiegandStandardCredentialFormat OrElse TypeOf format Is WiegandCsn32CredentialFormat Then
                        sTemp = sTemp.Substring(sTemp.Length - 8, 8)
                        If TypeOf format Is WiegandCsn32CredentialFormat Then
                            dt.badge_no = sTemp
                        End If
                    End If
                ElseIf TypeOf format Is LicensePlateCredentialFormat Then
                    ' License plates keep the plain plate text in both fields, with no "0x"
                    ' bit-length prefix.
                    Dim l As LicensePlateCredentialFormat = DirectCast(format, LicensePlateCredentialFormat)
                    dt.badge_no = l.RawData
                    dt.raw_badge_data = l.RawData
                Else
                    ' An unrecognised format is only logged; the badge is still returned with the
                    ' default values.
                    RaiseLoggedEvent("Unrecognized credential format: " & format.GetType().ToString(), LOG_TYPE.WAR)
                End If

                'If we didn't have a current loop search the existing database else check in memory
                If Not currentLoopList Is Nothing AndAlso currentLoopList.Count > 0 Then
                    ' Only the first UserData in the current batch whose external_id matches the
                    ' badge's cardholder key is used. The badge is attached to it as a dependency
                    ' with field_to_map "user_id", instead of reading user_id from the database.
                    Dim u As UserData = currentLoopList.OfType(Of UserData).FirstOrDefault(Function(fd) fd.external_id = dt.external_data)
                    If Not u Is Nothing Then
                        bLinked = True
                        Dim d As New BaseDataDependency
                        d.data = dt
                        d.field_to_map = "user_id"
                        CType(u, BaseData).lstDependencies.Add(d)
                    End If
                End If
                ' Without an in-batch owner, user_id comes from the users table, or -1 when that
                ' cardholder has no row yet.
                If Not bLinked Then dt.user_id = g_dbConn.GetIDFromField(dt.external_data, "users", "external_id", -1, False, conn, trans, False)

                ' A badge counts as valid only when both the credential and its cardholder are
                ' Active.
                If Not c.Status Is Nothing AndAlso c.Status.State = CredentialState.Active AndAlso
                    Not c.Cardholder Is Nothing AndAlso c.Cardholder.Status.State = CardholderState.Active Then
                    dt.invalid = ""
                Else
                    ' An inactive cardholder takes precedence over the credential's own state,
                    ' giving for example "Cardholder " followed by the state name. A missing
                    ' credential status gives "Unknown Status", and otherwise the credential state
                    ' name is used.
                    If Not c.Cardholder Is Nothing AndAlso Not c.Cardholder.Status Is Nothing AndAlso Not c.Cardholder.Status.State = CardholderState.Active Then
                        dt.invalid = "Cardholder " & c.Cardholder.Status.State.ToString
                    ElseIf c.Status Is Nothing Then
                        dt.invalid = "Unknown Status"
                    Else
                        dt.invalid = c.Status.State.ToString
                    End If
                End If

                If Not c.Status Is Nothing Then
                    dt.activation_date = c.Status.ActivationDate
                    dt.expiration_date = c.Status.ExpirationDate
                    ' Expiry is checked only for badges still valid. A Nothing expiration date
                    ' makes the comparison Nothing, which If treats as False, so credentials with
                    ' no expiry stay valid.
                    If dt.invalid = "" Then
                        If c.Status.ExpirationDate < Now Then
                            dt.invalid = "expired"
                        Else
                            dt.invalid = ""
                        End If
                    End If
                    ' An expiration date equal to DateTime.MinValue skips this block. The inner
                    ' test repeats the comparison above, this time marking the badge "Expired".
                    If (c.Status.ExpirationDate IsNot Nothing AndAlso c.Status.ExpirationDate <> DateTime.MinValue) OrElse c.Status.ExpirationDate Is Nothing Then
                        If dt.invalid = "" AndAlso c.Status.ExpirationDate IsNot Nothing Then
                            dt.expiration_date = c.Status.ExpirationDate
                            If c.Status.ExpirationDate < Now Then
                                dt.invalid = "Expired"
                            Else
                                dt.invalid = ""
                            End If
                        End If
                    End If

                End If

            End If
        Catch ex As Exception
            ' The log uses the inner exception's full text when there is one, otherwise the
            ' message. The partly built badge is discarded.
            RaiseLoggedEvent("Error Mapping Badge: " & dt.badge_no & ": " & If(ex.InnerException IsNot Nothing, ex.InnerException.ToString(), ex.Message), LOG_TYPE.ERR)
            dt = Nothing
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Produces one GroupReaderData for each related access point that already exists as a reader
    ''' row. The external_id is the prefix followed by the rule Guid, "_" and the access point Guid.
    ''' The list is empty when the rule is Nothing or its group row is missing.
    ''' </summary>
    Private Function GenetecMapGroupReader(ByVal geneAccessRule As AccessRule, ByVal conn As DbConnection, ByVal trans As DbTransaction) As List(Of BaseData)
        Dim lstData As New List(Of BaseData)
        Dim iGroupID As Integer
        If Not geneAccessRule Is Nothing Then
            iGroupID = g_dbConn.GetIDFromField(GetExternalIDPrefix() & geneAccessRule.Guid.ToString, "groups", "external_id", -1, False, conn, trans, False)
            'Loop Access Points
            If Not iGroupID = -1 Then
                For Each apGuid As Guid In geneAccessRule.RelatedAccessPoints
                    Dim apType As EntityType = Nothing
                    Try
                        apType = _sdk.GetEntityType(apGuid)
                    Catch ex As Exception
                        ' An SDK exception with an empty message is treated as a missing read
                        ' privilege, and that access point is skipped. Any other exception is
                        ' rethrown and ends the whole mapping.
                        If ex.Message = "" Then
                            MyBase.RaiseLoggedEvent("Found Access Rule that Genetec User does not have access to. Skipping Guid- " & apGuid.ToString(), LOG_TYPE.WAR)
                            Continue For
                        Else
                            Throw ex
                        End If
                    End Try

                    ' Related entities that are not access points are ignored.
                    If apType = EntityType.AccessPoint Then
                        Dim iReaderID As Integer = g_dbConn.GetIDFromField(GetExternalIDPrefix() & apGuid.ToString, "readers", "external_id", -1, False, conn, trans, False)
                        If Not iReaderID = -1 Then
                            Dim grd As New GroupReaderData
                            grd.external_id = GetExternalIDPrefix() & geneAccessRule.Guid.ToString & "_" & apGuid.ToString
                            grd.group_id = iGroupID
                            grd.reader_id = iReaderID
                            lstData.Add(grd)
                            ' timezone_id comes from the rule's schedule, or -1 if that schedule
                            ' has no timezones row. The record is already in the list, so setting
                            ' this field afterwards still applies to it.
                            grd.timezone_id = g_dbConn.GetIDFromField(GetExternalIDPrefix() & geneAccessRule.ScheduleGuid.ToString, "timezones", "external_id", -1, False, conn, trans, False)
                        End If
                    End If
                Next
            End If
        End If
        Return lstData
    End Function

    ''' <summary>
    ''' Collects cardholder and visitor Guids into lstGuids, recursing into nested groups. No
    ''' duplicate check is made, so a person reached through two groups appears twice. ar and
    ''' iGroupID are only passed down to the recursive calls.
    ''' </summary>
    Private Sub GetAllUserGuidsFromCardholderGroup(ByVal group As Guid, ByVal ar As AccessRule, ByVal iGroupID As Integer, ByRef lstGuids As List(Of Guid), ByVal lstCardholders As List(Of Guid))
        Dim cg As CardholderGroup
        Try
            cg = _sdk.GetEntity(group)
        Catch ex As Exception
            ' Here a privilege failure is recognised by its message text. The group is logged and
            ' contributes nothing.
            If ex.Message.Contains("sufficient privileges") Then
                MyBase.RaiseLoggedEvent("Found Access Point that Genetec User does not have access to. Skipping Guid- " & group.ToString(), LOG_TYPE.WAR)
                Exit Sub
            Else
                Throw ex
            End If
        End Try
        ' A group named "All cardholders" adds every Guid in lstCardholders without reading its
        ' members.
        If cg.Name = "All cardholders" Then
            lstGuids.AddRange(CType(lstCardholders, IEnumerable(Of Guid)))
        Else
            Try
                For Each c As Guid In cg.Members
                    Dim et As EntityType
                    Try
                        Dim e As Entity = _sdk.GetEntity(c)
                        et = e.EntityType
                    Catch ex As Exception
                        If ex.Message = "" Then
                            MyBase.RaiseLoggedEvent("Found Cardholder or Group that Genetec User does not have access to. Skipping Guid- " & c.ToString(), LOG_TYPE.WAR)
                            Continue For
                        Else
                            Throw ex
                        End If
                    End Try
                    ' Other member types are ignored.
                    If et = EntityType.Cardholder Or et = EntityType.Visitor Then
                        lstGuids.Add(c)
                    ElseIf et = EntityType.CardholderGroup Then
                        GetAllUserGuidsFromCardholderGroup(c, ar, iGroupID, lstGuids, lstCardholders)
                    End If
                Next
            Catch ex As MissingMethodException
                MyBase.RaiseLoggedEvent("Please check your Genetec SDK version: " & ex.Message, LOG_TYPE.ERR)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Unlike GetAllUserGuidsFromCardholderGroup, this builds GroupUserData records directly into
    ''' lst, resolving users through the database as it goes.
    ''' </summary>
    Private Sub AddAllUsersFromCardholderGroup(ByVal group As Guid, ByVal ar As AccessRule, ByVal iGroupID As Integer, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByRef lst As List(Of BaseData))
        Dim cg As CardholderGroup
        Try
            cg = _sdk.GetEntity(group)
        Catch ex As Exception
            If ex.Message.Contains("sufficient privileges") Then
                MyBase.RaiseLoggedEvent("Found Access Point that Genetec User does not have access to. Skipping Guid- " & group.ToString(), LOG_TYPE.WAR)
                Exit Sub
            Else
                Throw ex
            End If
        End Try
        ' An empty group named "All cardholders" is expanded to every users row with this data
        ' manager's prefix that is not deleted. A non-empty group of that name falls through to
        ' the member loop.
        If cg.Name = "All cardholders" AndAlso cg.Members.Count = 0 Then
            MyBase.RaiseLoggedEvent("All Cardholders group found, adding all users to rule: " & ar.Name, LOG_TYPE.WAR)
            Dim sErr As String = ""
            ' Single quotes in the prefix are doubled so the LIKE literal stays well formed.
            Dim sSQl As String = "SELECT id, external_id FROM users WHERE external_id IS NOT NULL AND external_id LIKE '" & GetExternalIDPrefix().Replace("'", "''") & "%' and deleted_at is null"
            Dim dt As DataTable = g_dbConn.GetDataTableBySQL(sSQl, conn, trans, sErr)
            If Not dt Is Nothing Then
                For Each dr As DataRow In dt.Rows
                    Dim gcd As New GroupUserData
                    ' The stored external_id has its prefix removed with RemoveDMPrefix and is
                    ' then re-prefixed, so the membership key matches the pattern prefix + rule
                    ' Guid + "_" + cardholder id used elsewhere.
                    Dim sExtId As String = RemoveDMPrefix(NullToString(dr("external_id"), ""))
                    gcd.external_id = GetExternalIDPrefix() & ar.Guid.ToString & "_" & sExtId
                    gcd.group_id = iGroupID
                    gcd.external_data = GetExternalIDPrefix() & sExtId
                    gcd.user_id = NullToInteger(dr("id"), -1)
                    lst.Add(gcd)
                Next
            End If
            Exit Sub
        Else
            For Each c As Guid In cg.Members
                Dim et As EntityType
                Try
                    et = _sdk.GetEntityType(c)
                Catch ex As Exception
                    ' An SDK exception with an empty message is treated as a missing privilege,
                    ' and the member is skipped. Other exceptions are rethrown.
                    If ex.Message = "" Then
                        MyBase.RaiseLoggedEvent("Found Cardholder or Group that Genetec User does not have access to. Skipping Guid- " & c.ToString(), LOG_TYPE.WAR)
                        Continue For
                    Else
                        Throw ex
                    End If
                End Try
                If et = EntityType.Cardholder Or et = EntityType.Visitor Then
                    Dim iUserID As Integer = g_dbConn.GetIDFromField(GetExternalIDPrefix() & c.ToString, "users", "external_id", -1, False, conn, trans, False)
                    ' Cardholders without a users row are left out rather than linked to -1.
                    If Not iUserID = -1 Then
                        Dim gcd As New GroupUserData
                        gcd.external_id = GetExternalIDPrefix() & ar.Guid.ToString & "_" & c.ToString
                        gcd.group_id = iGroupID
                        gcd.user_id = iUserID
                        gcd.external_data = GetExternalIDPrefix() & c.ToString
                        lst.Add(gcd)
                    End If
                ElseIf et = EntityType.CardholderGroup Then
                    AddAllUsersFromCardholderGroup(c, ar, iGroupID, conn, trans, lst)
                End If
            Next

        End If
    End Sub


    ''' <summary>
    ''' Rebuilds a rule's membership as a difference from lstCardholders. Example: lstCardholders
    ''' {A, B, C}, with the rule listing A and a group holding B, gives lstGuids {A, B}. Then A and
    ''' B become additions and C becomes a removal. Nothing is emitted when the rule's group row is
    ''' missing.
    ''' </summary>
    Private Sub GenetecAddRemoveGroupUser(ByVal geneAccessRule As AccessRule, ByVal conn As DbConnection, ByVal trans As DbTransaction, ByVal lstCardholders As List(Of Guid), ByVal lstAddedUsers As List(Of BaseData), ByVal lstRemovedUsers As List(Of BaseData))

        Dim lstGuids As New List(Of Guid)
        Dim lstRemovedGuids As New List(Of Guid)
        Dim lstFinialGuids As New List(Of Guid)
        Dim iGroupID As Integer = g_dbConn.GetIDFromField(GetExternalIDPrefix() & geneAccessRule.Guid.ToString, "groups", "external_id", -1, False, conn, trans, False)
        For Each c As Guid In geneAccessRule.Cardholders
            ' This GetEntityType call has no privilege handling, so an unreadable direct member
            ' raises to the caller.
            If _sdk.GetEntityType(c) = EntityType.CardholderGroup Then
                Dim cg As CardholderGroup = _sdk.GetEntity(c)
                GetAllUserGuidsFromCardholderGroup(c, geneAccessRule, iGroupID, lstGuids, lstCardholders)
            Else
                ' Direct members that are not groups are taken as people without checking their
                ' entity type.
                lstGuids.Add(c)
            End If
        Next
        For Each c2 As Guid In lstCardholders
            ' Contains is a linear search, so this comparison grows with the product of both list
            ' sizes.
            If Not lstGuids.Contains(c2) Then lstRemovedGuids.Add(c2)
        Next

        If Not iGroupID = -1 Then
            For Each c3 As Guid In lstGuids
                Dim iUserID As Integer = g_dbConn.GetIDFromField(GetExternalIDPrefix() & c3.ToString, "users", "external_id", -1, False, conn, trans, False)
                If Not iUserID = -1 Then
                    Dim gcd As New GroupUserData
                    gcd.external_id = GetExternalIDPrefix() & geneAccessRule.Guid.ToString & "_" & c3.ToString
                    gcd.group_id = iGroupID
                    gcd.user_id = iUserID
                    gcd.external_data = GetExternalIDPrefix() & c3.ToString
                    lstAddedUsers.Add(gcd)
                End If
            Next
            ' A removal record carries only the membership external_id and a UTC deleted_at. It is
            ' emitted for every non-member in lstCardholders, whether or not that membership
            ' existed before.
            For Each rc As Guid In lstRemovedGuids
                Dim gcd As New GroupUserData
                gcd.external_id = GetExternalIDPrefix() & geneAccessRule.Guid.ToString & "_" & rc.ToString
                gcd.deleted_at = System.DateTime.UtcNow
                lstRemovedUsers.Add(gcd)
            Next

        End If

    End Sub

End Class
