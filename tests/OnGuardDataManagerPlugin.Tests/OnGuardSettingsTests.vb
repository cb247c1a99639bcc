Imports System.Web.Script.Serialization
Imports System.Windows.Forms
Imports DataManagerBase
Imports DataManagerBase.modDataManagerEnums
Imports OnGuardOpenAccess
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports Xunit

''' <summary>
''' The OnGuard plug-in loaded from DataManagers\OnGuard Plugin\ and its settings dialog, opened
''' through ShowSettingsForm, on the OpenAccess stand-in and a SQLite database.
''' </summary>
Public Class OnGuardSettingsTests
    Implements IDisposable

    ''' <summary>
    ''' Its account and directory match the defaults in Settings. It is started for each test in the
    ''' constructor and disposed after it.
    ''' </summary>
    Private ReadOnly m_oa As New OpenAccessServer("xpe", "secret", "id-1", "Main Directory")
    ''' <summary>One database for the class: the database tool makes its tables once a process.</summary>
    Private Shared ReadOnly m_db As cDb = NewDatabase()
    ''' <summary>
    ''' ShowSettings fills it with the texts of the messages the dialog shows, in order, and tests
    ''' index into it.
    ''' </summary>
    Private m_lstMessages As List(Of String)

    Public Sub New()
        m_oa.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oa.Dispose()
    End Sub

    Private ReadOnly Property Url As String
        Get
            Return "http://" & m_oa.Address & "/api/access/onguard/openaccess/"
        End Get
    End Property

    ''' <summary>
    ''' Pairs become one JSON object. Put("Lnl_Segment", "ID", 2, "NAME", "North") sends a PUT of
    ''' {"ID":2,"NAME":"North"} to instances?type_name=Lnl_Segment; event_subscriptions is sent to
    ''' its own path instead.
    ''' </summary>
    Private Sub Put(sType As String, ParamArray fieldsAndValues As Object())
        Dim o As New Dictionary(Of String, Object)
        For i = 0 To fieldsAndValues.Length - 1 Step 2
            o(CStr(fieldsAndValues(i))) = fieldsAndValues(i + 1)
        Next
        Api(Url & If(sType = "event_subscriptions", sType, "instances?type_name=" & sType), "PUT", New JavaScriptSerializer().Serialize(o))
    End Sub

    ''' <summary>The property maps the stand-in holds for a path, read in a session of its own.</summary>
    Private Function Held(sPath As String) As List(Of Dictionary(Of String, Object))
        Dim js As New JavaScriptSerializer()
        ' Logs on with the same account and directory to get a session token, which the GET then
        ' carries in a Session-Token header.
        Dim sToken = CStr(js.Deserialize(Of Dictionary(Of String, Object))(Api(Url & "authentication", "POST", "{""user_name"":""xpe"",""password"":""secret"",""directory_id"":""id-1""}"))("session_token"))
        Dim reply = js.Deserialize(Of Dictionary(Of String, Object))(Api(Url & sPath, "GET", Nothing, "Session-Token", sToken))
        ' Each entry of item_list is reduced to its property_value_map.
        Return CType(reply("item_list"), ArrayList).Cast(Of Dictionary(Of String, Object))().Select(Function(x) CType(x("property_value_map"), Dictionary(Of String, Object))).ToList()
    End Function

    ''' <summary>
    ''' Extra pairs override the defaults; a Nothing value, as in the directory test, leaves the key
    ''' present but empty.
    ''' </summary>
    Private Function Settings(ParamArray extra As Object()) As Hashtable
        Dim ht As New Hashtable From {{"data_manager_type", CInt(DATAMANAGER_TYPE.ONGUARD)}, {"dm_guid", Guid.NewGuid()}, {"enable_data_manager", True},
            {"open_access_login", True}, {"remote_name", "http://127.0.0.1"}, {"open_access_port", m_oa.Port}, {"user", "xpe"}, {"password", "secret"},
            {"enable_data_protect", False}, {"open_access_directory_id", "id-1"}, {"open_access_directory_name", "Main Directory"}}
        For i = 0 To extra.Length - 1 Step 2
            ht(extra(i)) = extra(i + 1)
        Next
        Return ht
    End Function

    Private Shared Function StatusText(f As Form) As String
        Return Ctl(Of Label)(f, "lblStatus").Text
    End Function

    <Fact>
    Public Sub SettingsDialog_LoadsTheSettingsItIsHanded_AndOKSavesThemWithANewCardholderFieldMapping()
        ' The cardholder's field names are what the refresh later lists as source fields, in
        ' sorted order.
        Put("Lnl_Cardholder", "ID", 1, "FIRSTNAME", "Pat", "LASTNAME", "Lee", "SSNO", "123")
        ' custom_mappings is a flat comma list of source,destination pairs, so one pair shows as
        ' one ListView item and OK appends SSNO,employee_no.
        Dim ht = Settings("page_size", 50, "custom_mappings", "FIRSTNAME,first_name", "subscription_description", "Site XPressEntry sync", "delete_software_events_upon_processing", False)
        Dim dm = LoadPlugin(DATAMANAGER_TYPE.ONGUARD, ht, m_db)
        Dim sLoaded = "", lstSources As New List(Of String), bDaysEnabled As Boolean
        ' The callbacks run one after another against the open form, and the dialog writes back
        ' into the same ht that was handed to LoadPlugin.
        Dim rc = ShowSettings(dm, m_lstMessages,
            Sub(f)
                sLoaded = Ctl(Of TextBox)(f, "txtRemoteName").Text & "|" & Ctl(Of NumericUpDown)(f, "nudPageSize").Value & "|" & Ctl(Of ListView)(f, "lsvFieldMappingsCardHolder").Items.Count
                Ctl(Of CheckBox)(f, "chkDeleteSoftwareEventsUponProcessing").Checked = True
                ' Read after the delete box is checked; the days field is then expected to be
                ' disabled.
                bDaysEnabled = Ctl(Of NumericUpDown)(f, "nudDaysBeforeSoftwareEventRemoval").Enabled
            End Sub,
            Sub(f)
                Click(f, "btnRefreshMappings")
                lstSources.AddRange(Ctl(Of ComboBox)(f, "cboSourceFields").Items.Cast(Of String)())
                Ctl(Of ComboBox)(f, "cboSourceFields").Text = "SSNO"
                Ctl(Of ComboBox)(f, "cboDestinationFields").Text = "employee_no"
                Click(f, "btnAdd")
                Click(f, "btnOK")
            End Sub)

        Assert.Equal("http://127.0.0.1|50|1", sLoaded)
        Assert.False(bDaysEnabled)
        Assert.Equal({"FIRSTNAME", "ID", "LASTNAME", "SSNO"}, lstSources.ToArray())
        Assert.Equal(DialogResult.OK, rc)
        Assert.Equal("FIRSTNAME,first_name,SSNO,employee_no", ht("custom_mappings"))
        Assert.Equal("Site XPressEntry sync", ht("subscription_description"))
        Assert.Equal(CInt(DATAMANAGER_TYPE.ONGUARD), ht("data_manager_type"))
        Assert.True(CBool(ht("delete_software_events_upon_processing")))
    End Sub

    <Fact>
    Public Sub BadgeCustomMapping_ListsTheBadgesFields_AndOKSavesTheOnGuardFieldMappedToOne()
        Dim ht = Settings()
        Dim dm = LoadPlugin(DATAMANAGER_TYPE.ONGUARD, ht, m_db)
        Dim rc = ShowSettings(dm, m_lstMessages,
            Sub(f)
                Ctl(Of ComboBox)(f, "cboSource_badge_no").Text = "CARDNUM"
                Click(f, "btnOK")
            End Sub)
        Assert.Equal(DialogResult.OK, rc)
        ' The badge mapping is saved with the XPressEntry badge field as key and the OnGuard field
        ' as value.
        Assert.Equal("badge_no=CARDNUM", String.Join(",", CType(ht("customBadgeFields"), Hashtable).Cast(Of DictionaryEntry)().Select(Function(e) e.Key & "=" & e.Value)))
    End Sub

    <Fact>
    Public Sub TestConnect_ConnectsToOpenAccessInTheDirectoryPicked_AndAWrongPasswordIsRefused()
        ' With no directory set, the test has to pick one.
        Dim dm = LoadPlugin(DATAMANAGER_TYPE.ONGUARD, Settings("open_access_directory_id", Nothing, "open_access_directory_name", Nothing), m_db)
        Dim sGood = "", sBad = ""
        ShowSettings(dm, m_lstMessages,
            Sub(f)
                Dim cmb = Ctl(Of ComboBox)(f, "cmbDirectory")
                ' OnDropDown is protected, so it is invoked through reflection to raise the
                ' drop-down event that fills the list before the first entry is selected.
                GetType(ComboBox).GetMethod("OnDropDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cmb, {EventArgs.Empty})
                cmb.SelectedIndex = 0
                Click(f, "btnTestConnect")
                sGood = StatusText(f)
                Ctl(Of TextBox)(f, "txtPassword").Text = "wrong"
                Click(f, "btnTestConnect")
                sBad = StatusText(f)
            End Sub)
        Assert.EndsWith("OpenAccess Connection Success", sGood)
        Assert.Contains("OpenAccess Connection Failure", sBad)
        Assert.Contains("Invalid user name, password or directory", sBad)
    End Sub

    <Fact>
    Public Sub UpdateSegmentList_ListsTheSegments_AndKeepsThemInTheCacheTableThatTheNextOpeningReads()
        Put("Lnl_Segment", "ID", 2, "NAME", "North")
        Put("Lnl_Segment", "ID", 5, "NAME", "South")
        Put("Lnl_BadgeType", "ID", 3, "NAME", "Employee")
        ' "5" is the ID of South, the one segment expected to be checked after the list is
        ' updated.
        Dim dm = LoadPlugin(DATAMANAGER_TYPE.ONGUARD, Settings("occupancy_segments", "5"), m_db)
        Dim lstChecked As New List(Of String), iBefore = -1
        ShowSettings(dm, m_lstMessages,
            Sub(f)
                iBefore = Ctl(Of CheckedListBox)(f, "clbSelectedSegments").Items.Count
                Click(f, "btnUpdateSegmentList")
                lstChecked.AddRange(Ctl(Of CheckedListBox)(f, "clbSelectedSegments").CheckedItems.Cast(Of Object)().Select(Function(o) o.ToString()))
            End Sub)
        ' The list starts empty because the cache table holds no segments yet.
        Assert.Equal(0, iBefore)
        Assert.Equal({"South"}, lstChecked.ToArray())

        ' UpdateTables fills the cache. East is added only after that, so the next opening, which
        ' reads the cache, lists just North and South.
        Assert.True(dm.UpdateTables(Nothing))
        Put("Lnl_Segment", "ID", 7, "NAME", "East")
        Dim lstSegments As New List(Of String), lstBadgeTypes As New List(Of String)
        ShowSettings(dm, m_lstMessages,
            Sub(f)
                lstSegments.AddRange(Ctl(Of CheckedListBox)(f, "clbSelectedSegments").Items.Cast(Of Object)().Select(Function(o) o.ToString()))
                lstBadgeTypes.AddRange(Ctl(Of CheckedListBox)(f, "clbBadgeTypes").Items.Cast(Of Object)().Select(Function(o) o.ToString()))
            End Sub)
        Assert.Equal({"North", "South"}, lstSegments.ToArray())
        Assert.Equal({"Employee"}, lstBadgeTypes.ToArray())
    End Sub

    <Fact>
    Public Sub Subscriptions_OfXPressEntryAreListed_AndOneIsDeletedOnlyByADescriptionNamingXPressEntry()
        Put("event_subscriptions", "Description", "XPressEntry Watcher")
        Put("event_subscriptions", "Description", "Badge printer feed")
        Dim dm = LoadPlugin(DATAMANAGER_TYPE.ONGUARD, Settings(), m_db)
        ShowSettings(dm, m_lstMessages,
            Sub(f)
                Click(f, "btnCheckSubscriptions")
                Ctl(Of TextBox)(f, "txtSubName").Text = "Badge printer feed"
                Click(f, "btnDeleteSubscription")
                Ctl(Of TextBox)(f, "txtSubName").Text = "XPressEntry Watcher"
                Click(f, "btnDeleteSubscription")
            End Sub)
        ' The check lists only the subscription whose description names XPressEntry, together with
        ' its ID.
        Assert.Contains("XPressEntry Watcher (ID 1)", m_lstMessages(0))
        Assert.DoesNotContain("Badge printer feed", m_lstMessages(0))
        ' A delete is refused unless the description names XPressEntry, so only the second delete
        ' goes through.
        Assert.Equal("Subscription Description must contain XPressEntry", m_lstMessages(1))
        Assert.Equal("Subscription with Description XPressEntry Watcher Deleted", m_lstMessages(3))
        Assert.Equal({"Badge printer feed"}, Held("event_subscriptions").Select(Function(s) CStr(s("Description"))).ToArray())
    End Sub

    <Fact>
    Public Sub OK_WithASubscriptionDescriptionNotNamingXPressEntry_KeepsTheDialogOpenUntilItIsCorrected()
        ' OK with a description lacking XPressEntry shows one message and leaves the dialog open,
        ' which lets the second callback correct it.
        Dim ht = Settings("subscription_description", "Site XPressEntry sync")
        Dim dm = LoadPlugin(DATAMANAGER_TYPE.ONGUARD, ht, m_db)
        Dim rc = ShowSettings(dm, m_lstMessages,
            Sub(f)
                Ctl(Of TextBox)(f, "txtSubName").Text = "Site sync"
                Click(f, "btnOK")
            End Sub,
            Sub(f)
                Ctl(Of TextBox)(f, "txtSubName").Text = "North XPressEntry sync"
                Click(f, "btnOK")
            End Sub)
        Assert.Equal("Subscription Description must contain XPressEntry in name", m_lstMessages.Single())
        Assert.Equal(DialogResult.OK, rc)
        Assert.Equal("North XPressEntry sync", ht("subscription_description"))
    End Sub

    <Fact>
    Public Sub CreateLogicalSourceAndDevices_MakesTheSourceAndOneDevicePerReader_AndNoneTwice()
        For Each sName In {"Gate A", "Gate B"}
            ' Two readers in the shared database, each of which should get one logical device.
            m_db.ExecuteScalarQuery("INSERT INTO readers (name) VALUES ('" & sName & "')")
        Next
        Dim dm = LoadPlugin(DATAMANAGER_TYPE.ONGUARD, Settings("alarm_logical_source_name", "XPressEntry Alarms"), m_db)
        ShowSettings(dm, m_lstMessages,
            Sub(f)
                ' The first click is refused for want of a prefix. The next creates the source and
                ' two devices, and the third creates none because they already exist.
                Click(f, "btnAlarmCreateLogicalSourceAndDevice")
                Ctl(Of TextBox)(f, "txtAlarmLogicalDeviceReaderPrefix").Text = "XPE "
                Click(f, "btnAlarmCreateLogicalSourceAndDevice")
                Click(f, "btnAlarmCreateLogicalSourceAndDevice")
            End Sub)
        Assert.Equal("Please add Logical Device Reader Prefix", m_lstMessages(0))
        Assert.Equal("Success :Logical source XPressEntry Alarms, 2 logical devices created", m_lstMessages(2))
        Assert.Equal("Success :Logical source XPressEntry Alarms, 0 logical devices created", m_lstMessages(4))
        Dim sSourceID = CStr(Held("instances?type_name=Lnl_LogicalSource").Single(Function(s) CStr(s("NAME")) = "XPressEntry Alarms")("ID"))
        ' Devices are named by the prefix followed by the reader name and point at the source's
        ' ID.
        Assert.Equal({"XPE Gate A|" & sSourceID, "XPE Gate B|" & sSourceID}, Held("instances?type_name=Lnl_LogicalDevice").Select(Function(d) d("NAME") & "|" & d("SOURCEID")).ToArray())
    End Sub

    <Fact>
    Public Sub CheckPictures_RaisesTheOnGuardPhotoOfAUserWhoseLocalPictureDiffers()
        ' The local user is linked as person 7 through its external_id; its local picture differs
        ' from the OnGuard photo of PERSONID 7.
        m_db.ExecuteScalarQuery("INSERT INTO users (first_name, external_id) VALUES ('Pat', 'ONGUARD_7')")
        Put("Lnl_Multimediaobject", "ID", 40, "PERSONID", 7, "DATA", Convert.ToBase64String({1, 2, 3}))
        Dim dm = LoadPlugin(DATAMANAGER_TYPE.ONGUARD, Settings(), m_db)
        Dim lstRaised As New List(Of BaseData)
        AddHandler dm.RecordsUpdated, Sub(sender, sTable, lst) If sTable = "pictures" Then lstRaised.AddRange(lst)
        ShowSettings(dm, m_lstMessages, Sub(f) Click(f, "btnCheckPictures"))
        Dim pic = CType(lstRaised.Single(), PictureData)
        Assert.Equal({CByte(1), CByte(2), CByte(3)}, pic.picture)
        ' The raised picture takes its external_id from the multimedia object's ID, 40, not from
        ' the person's.
        Assert.Equal("ONGUARD_40", pic.external_id)
        Assert.Equal("Success " & vbCrLf & "1 pictures updated", m_lstMessages(1))
    End Sub

End Class
