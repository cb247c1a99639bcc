' Provides a modal settings dialog that loads connection, database and download options from a
' Hashtable into its controls, rebuilds the table from those controls, and uses a data manager
' object to test connectivity and register a handheld reader as a device. On load, the stored
' options fill the controls, then CreateOrLoadTestConnect rebuilds m_htOptions from the controls
' and passes it to the data manager, which then fills the handheld, device type and device group
' lists. Selecting a handheld fills in its IP address and a derived device ID, and the create
' button posts these as JSON. ShowSampleDataSetup is the entry point and hands the rebuilt table
' back through its ByRef argument.
Option Explicit On

Imports Ralvaria.Utilities
Imports Ralvaria.Forms
Imports Ralvaria.Models
Imports Newtonsoft.Json

Public Class frmBioStarDataManager


    ''' <summary>
    ''' Settings keyed by lowercase strings such as "server" and "dbport". It is set by
    ''' ShowSampleDataSetup, replaced with a new table by every BuildOptionsHashTable call, and read
    ''' back by ShowSampleDataSetup once the dialog closes.
    ''' </summary>
    Private m_htOptions As Hashtable
    ''' <summary>
    ''' Database handle supplied by the caller of ShowSampleDataSetup and passed unchanged to the
    ''' data manager in SetSettings.
    ''' </summary>
    Private m_dbConn As cDb = Nothing
    Private m_bLoadingForm As Boolean = True
    ''' <summary>
    ''' Created once on the first CreateOrLoadTestConnect call and reused afterward. Each later call
    ''' only pushes fresh settings into it.
    ''' </summary>
    Private _biostarDM As BioStarDataManager = Nothing
    Private Const DEFAULT_SAMPLE_NAME As String = ""

    ''' <summary>
    ''' Used for the thread count when the options table has no "concurrent_threads" key.
    ''' </summary>
    Const DEFAULT_CONCURRENT_THREADS As Integer = 10
    Const DEFAULT_DEVICE_PREFIX As String = "XPressEntry"
    ''' <summary>
    ''' Shown in txtIDIndex on load. cboHandheld_SelectedIndexChanged adds a handheld's id to it to
    ''' suggest a device ID.
    ''' </summary>
    Const DEFAULT_DEVICE_ID_INDEX As Integer = 1000

    ''' <summary>
    ''' Cached result of GetHandheldList. cboHandheld only holds names and string IDs, so the
    ''' selection handler looks up the full record here.
    ''' </summary>
    Private lstHandheld As List(Of ReaderData) = Nothing

    '----------------------------------------------------------
    '----------------------------------------------------------
    Private Sub frmSampleDataManager_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        '----Add Template Types avaiable
        cboTemplateType.Items.Clear()
        ' The display text is paired with a numeric ID stored as a string. BuildOptionsHashTable
        ' saves that ID under "template_type", and the load code converts it back with CInt to
        ' reselect the entry.
        cboTemplateType.Items.Add(New ItemWithID("ANSI 378", CStr(2)))
        cboTemplateType.Items.Add(New ItemWithID("ISO 19794-2", CStr(3)))
        cboTemplateType.Items.Add(New ItemWithID("SUPREMA BIOENGINE", CStr(9)))

        '---------------------------------------------------------
        '---------------------------------------------------------
        If m_htOptions IsNot Nothing Then

            '----Server URL
            If m_htOptions.ContainsKey("server") Then
                txtServerURL.Text = CStr(m_htOptions("server"))
            Else
                txtServerURL.Text = "localhost"
            End If

            '----Server Port
            If m_htOptions.ContainsKey("port") Then
                txtServerPort.Text = CStr(m_htOptions("port"))
            Else
                txtServerPort.Text = ""
            End If

            '----Subdomain
            If m_htOptions.ContainsKey("subdomain") Then
                txtSubDomain.Text = CStr(m_htOptions("subdomain"))
            Else
                txtSubDomain.Text = ""
            End If

            '----UserID
            If m_htOptions.ContainsKey("userid") Then
                txtUserID.Text = CStr(m_htOptions("userid"))
            Else
                txtUserID.Text = ""
            End If

            '----Password
            If m_htOptions.ContainsKey("password") Then
                txtPassword.Text = CStr(m_htOptions("password"))
            Else
                txtPassword.Text = ""
            End If

            '----Database
            If m_htOptions.ContainsKey("dbserver") Then
                txtDatabaseServer.Text = CStr(m_htOptions("dbserver"))
            Else
                txtDatabaseServer.Text = ""
            End If

            '----DB Name
            If m_htOptions.ContainsKey("dbname") Then
                txtDBName.Text = CStr(m_htOptions("dbname"))
            Else
                txtDBName.Text = ""
            End If

            '----DB Port
            If m_htOptions.ContainsKey("dbport") Then
                txtdbPort.Text = CStr(m_htOptions("dbport"))
            Else
                txtdbPort.Text = ""
            End If

            '----DB UserID
            If m_htOptions.ContainsKey("dbuser") Then
                txtDbUser.Text = CStr(m_htOptions("dbuser"))
            Else
                txtDbUser.Text = "root"
            End If

            '----DB Password
            If m_htOptions.ContainsKey("dbpassword") Then
                txtDbPassword.Text = CStr(m_htOptions("dbpassword"))
            Else
                txtDbPassword.Text = "admin123"
            End If

            '----HTTPS Certificate Path
            If m_htOptions.ContainsKey("ssl_cert") Then
                txtCertPath.Text = CStr(m_htOptions("ssl_cert"))
            Else
                txtCertPath.Text = ""
            End If

            '----Use BioStar2 Cloud
            If m_htOptions.ContainsKey("use_cloud") Then
                chkBioStarCloud.Checked = CBool(m_htOptions("use_cloud"))
            Else
                chkBioStarCloud.Checked = False
            End If

            '----Template Type
            If m_htOptions.ContainsKey("template_type") Then
                Dim iTemplateType As Integer = CInt(m_htOptions("template_type"))
                Dim cbo As ComboBox = cboTemplateType
                ' The entry is selected by matching the integer ID against the combo items.
                ItemWithID.SetComboEntry(cbo, iTemplateType, False)
                cboTemplateType = cbo
            Else
                cboTemplateType.SelectedIndex = -1
            End If

            '----Concurrent Threads
            If m_htOptions.ContainsKey("concurrent_threads") Then
                nudConcurrentThreads.Value = CDec(m_htOptions("concurrent_threads"))
            Else
                nudConcurrentThreads.Value = DEFAULT_CONCURRENT_THREADS
            End If

            '----Download Images
            If m_htOptions.ContainsKey("download_pictures") Then
                chkDownloadPictures.Checked = CBool(m_htOptions("download_pictures"))
            Else
                chkDownloadPictures.Checked = True
            End If

            '----Download Fingerprints
            If m_htOptions.ContainsKey("download_fingerprints") Then
                chkDownloadFingerprints.Checked = CBool(m_htOptions("download_fingerprints"))
            Else
                chkDownloadFingerprints.Checked = False
            End If

            '----Verbose API Data
            If m_htOptions.ContainsKey("verbose_api_data") Then
                chkVerboseAPIData.Checked = CBool(m_htOptions("verbose_api_data"))
            Else
                chkVerboseAPIData.Checked = False
            End If

            '----Show Password
            chkShowPassword.Checked = False

            '----Test DB connection
            If m_htOptions.ContainsKey("test_db_connection") Then
                chkTestDBConn.Checked = CBool(m_htOptions("test_db_connection"))
            Else
                chkTestDBConn.Checked = False
            End If

        End If
        ' The saved device type is selected once the list is loaded below (CreateOrLoadTestConnect rebuilds m_htOptions from the controls).
        Dim oSavedDeviceType As Object = m_htOptions?("selected_devicetype")


        '------Device Prefix
        txtPrefix.Text = DEFAULT_DEVICE_PREFIX

        '-----Device ID Start Index
        txtIDIndex.Text = CStr(DEFAULT_DEVICE_ID_INDEX)

        m_bLoadingForm = False

        '--- Instantiate the data manager
        CreateOrLoadTestConnect()

        '----Add Handheld Devices
        LoadHandheldList()

        '---- Load device types
        LoadDeviceList()

        '----Device Type
        For Each isk As ItemWithID In cboDeviceType.Items
            ' Matched with Equals on the stored object, so the saved ID must have the same type as
            ' the combo item's ID. When oSavedDeviceType is Nothing, no item matches and nothing
            ' is selected.
            If isk.ID.Equals(oSavedDeviceType) Then cboDeviceType.SelectedItem = isk
        Next

        '----Load device group
        LoadDeviceGroup()


    End Sub

    '---------------------------------------------------------------
    Private Sub ReportStatus(ByVal sStatus As String)

        lblStatus.Text = Now.ToLongTimeString & " : " & sStatus
        ' The original back color is kept so it can be restored after the highlight. The font is
        ' reset to Regular rather than to its earlier style.
        Dim bc As Color = lblStatus.BackColor
        lblStatus.BackColor = Color.Cyan
        lblStatus.Font = New Font(lblStatus.Font.FontFamily, lblStatus.Font.Size, FontStyle.Bold)

        ' Update paints the highlighted style now; the sleep, on the UI thread, keeps it shown for
        ' 200 ms before the restore below.
        Update()
        Threading.Thread.Sleep(200)

        lblStatus.BackColor = bc
        lblStatus.Font = New Font(lblStatus.Font.FontFamily, lblStatus.Font.Size, FontStyle.Regular)

    End Sub

    '--------------------------------------------------------
    Private Sub CreateOrLoadTestConnect()

        '----- Instantiate the data manager
        If _biostarDM Is Nothing Then
            ' Later calls keep this instance and only refresh its settings.
            _biostarDM = New BioStarDataManager
        End If

        '----Build the Options HashTable
        BuildOptionsHashTable()

        ' Assign options to the data manager
        _biostarDM.SetSettings(m_htOptions, m_dbConn)

    End Sub

    '--------------------------------------------------------------
    Private Sub BuildOptionsHashTable()

        ' A new table is created instead of updating the old one, so keys that are written only
        ' conditionally are absent when their combo has no selection. The table that
        ' ShowSampleDataSetup received from its caller is no longer the one referenced here.
        m_htOptions = New Hashtable

        '----Server URL
        m_htOptions("server") = txtServerURL.Text.Trim

        '----Port
        m_htOptions("port") = txtServerPort.Text.Trim

        '----SubDomain
        m_htOptions("subdomain") = txtSubDomain.Text.Trim

        '----UserID
        m_htOptions("userid") = txtUserID.Text.Trim

        '----Password
        m_htOptions("password") = txtPassword.Text.Trim

        '----Database Server
        m_htOptions("dbserver") = txtDatabaseServer.Text.Trim

        '----DB Name
        m_htOptions("dbname") = txtDBName.Text.Trim

        '----DB Port
        m_htOptions("dbport") = txtdbPort.Text.Trim

        '----DB User
        m_htOptions("dbuser") = txtDbUser.Text.Trim

        '----DB Password
        m_htOptions("dbpassword") = txtDbPassword.Text.Trim

        '----Template Type
        If cboTemplateType.SelectedIndex <> -1 Then
            Dim isk As ItemWithID = CType(cboTemplateType.SelectedItem, ItemWithID)
            m_htOptions("template_type") = isk.ID
        End If

        '----Use BioStar2 Cloud
        m_htOptions("use_cloud") = chkBioStarCloud.Checked

        '----SSL Certificate Path
        m_htOptions("ssl_cert") = txtCertPath.Text.Trim

        '----Concurrent Threads
        m_htOptions("concurrent_threads") = nudConcurrentThreads.Value

        '----Download Pictures
        m_htOptions("download_pictures") = chkDownloadPictures.Checked

        '----Download Fingerprints
        m_htOptions("download_fingerprints") = chkDownloadFingerprints.Checked

        '----Verbose API Data
        m_htOptions("verbose_api_data") = chkVerboseAPIData.Checked

        '----Test DB Connection
        m_htOptions("test_db_connection") = chkTestDBConn.Checked

        '----Device Type
        If cboDeviceType.SelectedItem IsNot Nothing Then
            Dim ds As ItemWithID = CType(cboDeviceType.SelectedItem, ItemWithID)
            m_htOptions("selected_devicetype") = ds.ID
        End If

    End Sub

    '-----------------------------------------------------
    Private Sub btnTestConnect_Click(sender As Object, e As EventArgs) Handles btnTestConnect.Click

        '----- Instantiate the data manager
        CreateOrLoadTestConnect()

        '----Check the connection status
        Dim sRC As String = ""
        Dim connectSuccess As Boolean = False
        Dim databaseSuccess As Boolean = False


        ' sRC is passed to both status calls, so the text reported on failure comes from whichever
        ' call ran last.
        connectSuccess = _biostarDM.GetStatus(sRC)

        If connectSuccess Then
            ' check if db connection is valid. 
            ' Only check if test db connection is checked.
            If chkTestDBConn.Checked Then
                ' Only attempted after the server connection succeeds. Any non-Nothing result
                ' counts as success.
                databaseSuccess = _biostarDM.ConnectToBioStarDB(sRC) IsNot Nothing
            End If
        End If

        ' Report connectivity.
        If connectSuccess Then
            If chkTestDBConn.Checked Then
                ReportStatus("Connection Success! Database " & If(databaseSuccess, "Success!", "Failure! " & vbCrLf & sRC))
            Else
                ReportStatus("Connection Success!")
            End If
        Else
            If chkTestDBConn.Checked Then
                ' Here the database test never ran, so databaseSuccess is still False. The message
                ' always reports a database failure and shows sRC as set by GetStatus.
                ReportStatus("Connection Failure! Database " & If(databaseSuccess, "Success!", "Failure! " & vbCrLf & sRC))
            Else
                ReportStatus("Connection Failure!")
            End If
        End If


    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' The table is rebuilt before DialogResult is set. Setting DialogResult closes the modal
        ' dialog, and ShowSampleDataSetup then copies m_htOptions back to the caller.
        BuildOptionsHashTable()
        DialogResult = DialogResult.OK

    End Sub

    Private Sub btnDefaults_Click(sender As Object, e As EventArgs) Handles btnDefaults.Click
        ' The flag is raised around the edit so handlers that check it can tell a programmatic
        ' change from user input. Only the server URL is cleared.
        m_bLoadingForm = True
        txtServerURL.Text = ""
        m_bLoadingForm = False
    End Sub

    ''' <summary>
    ''' The load handler always replaces m_htOptions with a table built from the controls. So
    ''' htOptions comes back as that rebuilt table even when the dialog is cancelled, and callers
    ''' should check the returned DialogResult before using it.
    ''' </summary>
    Public Function ShowSampleDataSetup(ByRef htOptions As Hashtable, db As cDb) As DialogResult
        m_htOptions = htOptions
        m_dbConn = db
        Dim rc As DialogResult = ShowDialog()
        htOptions = m_htOptions

        Return rc
    End Function

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Using ofdSslCert As New OpenFileDialog
            With ofdSslCert
                .Multiselect = False
                .Filter = "Certificate files(*.cer;*.crt)|*.cer;*.crt"
            End With

            If ofdSslCert.ShowDialog = DialogResult.OK Then
                txtCertPath.Text = ofdSslCert.FileName
            End If
        End Using
    End Sub

    Private Sub chkShowPassword_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowPassword.CheckedChanged
        If chkShowPassword.Checked Then
            ' A null character turns off masking, so the password shows as plain text.
            txtPassword.PasswordChar = ChrW(0)
        Else
            txtPassword.PasswordChar = "*"c
        End If
    End Sub

    '--------------------------------------------------------
    Private Sub btnCreateDevice_Click(sender As Object, e As EventArgs) Handles btnCreateDevice.Click
        If _biostarDM IsNot Nothing Then

            'Get Device type
            Dim device_type_id As Integer = CInt(Ralvaria.Forms.ItemWithID.GetComboIDValue(cboDeviceType, Nothing))

            ' Get device group
            Dim group_index As Integer = CInt(Ralvaria.Forms.ItemWithID.GetComboIDValue(cboDeviceGroup, Nothing))

            ' Compute prefix
            Dim device_name As String = txtPrefix.Text & "_" & cboHandheld.Text
            ' Removes every leading and trailing underscore. For example, prefix "XPressEntry"
            ' with no handheld selected gives "XPressEntry_", which becomes "XPressEntry". An
            ' empty prefix with handheld "HH1" gives "_HH1", which becomes "HH1".
            device_name = device_name.Trim("_"c)

            '--- Create the Post Data
            Dim addDev As New AddDevicePostData
            With addDev

                .Device = New Device
                ' The ID is taken as typed in the text box. cboHandheld_SelectedIndexChanged
                ' normally fills this box with index plus handheld id.
                .Device.id = txtDeviceID.Text
                .Device.name = device_name
                .Device.device_type_id = New DeviceTypeId With {
                    .id = CStr(device_type_id)
                }
                .Device.lan = New Lan With {
                    .ip = txtIPAddress.Text,
                    .connection_mode = CStr(Ralvaria.Models.XPressEntry.LanConnectionMode.Direct)
                }
                .Device.system = New SystemInfo
                .Device.capacity = New Capacity With {
                    .support_alphanumeric = "true"
                }
                .Device.support_occupancy = "true"
                .Device.pktversion = "1.0"
                .Device.device_group_id = New DeviceGroupId With {
                    .id = group_index
                }

            End With


            Dim sData As String = JsonConvert.SerializeObject(addDev, Formatting.Indented)
            ' The compact form replaces the indented string, so the compact JSON is what gets
            ' posted.
            sData = JsonConvert.SerializeObject(addDev)

            '--- Perform the post to add the device
            If _biostarDM.PostAddBioStarDevice("/devices", sData) Then
                ReportStatus("Device created successfully : " & cboHandheld.Text)
            Else
                ReportStatus("Device creation failed : " & cboHandheld.Text)
            End If
        End If
    End Sub

    '----------------------------------------------------------
    Private Sub LoadHandheldList()


        If _biostarDM IsNot Nothing Then

            cboHandheld.Items.Clear()

            Dim sRC As String = ""
            ' Kept in lstHandheld so the selection handler can find the full record behind each
            ' combo entry.
            lstHandheld = _biostarDM.GetHandheldList(sRC)

            If lstHandheld IsNot Nothing AndAlso lstHandheld.Count > 0 Then

                For Each hh As ReaderData In lstHandheld
                    ' The numeric id is stored as a string. The selection handler converts it back
                    ' with CDbl to compare it with ReaderData.id.
                    cboHandheld.Items.Add(New Ralvaria.Forms.ItemWithID(hh.name, CStr(hh.id)))
                Next

            End If


        End If

    End Sub
    '----------------------------------------------------------
    Private Sub LoadDeviceList()

        If _biostarDM IsNot Nothing Then

            '------- Clear combo
            cboDeviceType.Items.Clear()

            '----- Retrieve all device type
            Dim sRC As String = ""
            ' Any error text in sRC is ignored here. An empty or Nothing result simply leaves the
            ' combo empty.
            Dim lstDevice As List(Of Ralvaria.Forms.ItemWithID) = _biostarDM.GetDeviceTypes(sRC)


            '----- Copy the references
            If lstDevice IsNot Nothing AndAlso lstDevice.Count > 0 Then

                '---- Add to the combo
                For Each device As Ralvaria.Forms.ItemWithID In lstDevice
                    cboDeviceType.Items.Add(device)
                Next


            End If


        End If

    End Sub

    '-------------------------------------------------------------
    Private Sub LoadDeviceGroup()

        If _biostarDM IsNot Nothing Then

            '------- Clear combo
            cboDeviceGroup.Items.Clear()

            '----- Retrieve all device group
            Dim sRC As String = ""
            ' Unlike the other two loaders, this one reports an empty or Nothing result through
            ' ReportStatus, showing the message left in sRC.
            Dim lstGroups As List(Of Ralvaria.Forms.ItemWithID) = _biostarDM.GetDeviceGroups(sRC)

            '----- Copy the references
            If lstGroups IsNot Nothing AndAlso lstGroups.Count > 0 Then

                '---- Add to the combo
                For Each group As Ralvaria.Forms.ItemWithID In lstGroups
                    cboDeviceGroup.Items.Add(group)
                Next

            Else
                ReportStatus("Cannot get device groups: " & sRC)
            End If


        End If


    End Sub

    '------------------------------------------------------
    '----Get the handheld device and auto-populate fields
    Private Sub cboHandheld_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboHandheld.SelectedIndexChanged

        ' Get handheld index
        Dim SelectedHandheld As Ralvaria.Forms.ItemWithID = CType(cboHandheld.SelectedItem, Ralvaria.Forms.ItemWithID)

        ' SelectedItem is Nothing while the combo is cleared or has no selection, so the handler
        ' returns without changing anything.
        If SelectedHandheld IsNot Nothing Then
            ' Find device
            Dim handheld As Ralvaria.Models.ReaderData = lstHandheld.Find(Function(ByVal rd As ReaderData) rd.id = CDbl(SelectedHandheld.ID))

            ' No matching record means the IP address and device ID fields keep their previous
            ' values.
            If handheld IsNot Nothing Then
                ' Get IP address
                txtIPAddress.Text = handheld.last_ip_address

                ' Compute ID
                txtDeviceID.Text = CStr(NullToInteger(txtIDIndex.Text, -1) + handheld.id)
            End If
        End If
    End Sub
End Class
