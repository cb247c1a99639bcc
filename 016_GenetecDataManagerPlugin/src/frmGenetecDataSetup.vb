' Edits a data manager plugin's connection and sync settings in a modal dialog. ShowDataSetup
' hands in a settings Hashtable, and the Load handler copies each key into a control or falls back
' to a default. BuildOptionsHashTable then builds a fresh Hashtable from the controls, and
' ShowDataSetup returns it through its ByRef argument. The test, door-update and RIO buttons first
' call CreateOrLoadTestConnect, so the shared data manager in _testDM gets the current, unsaved
' control values before it contacts the server. The door checklist is filled from, and written
' back to, a comma-separated list of door IDs stored under "genetec_door_list".
Imports System.Net
Imports System.Text
Imports DataManagerBase
Imports Ralvaria.Forms
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports RestSharp

Public Class frmGenetecDataSetup

#Region "private constants"
	''' <summary>
	''' Defaults that Load uses when a key is absent and that btnDefaults_Click restores; the page
	''' size default is only applied by Load.
	''' </summary>
	Private Const DEFAULT_SERVER As String = "localhost"
	Private Const DEFAULT_USERNAME As String = "admin"
	Private Const DEFAULT_PASSWORD As String = ""
	Private Const DEFAULT_PAGE_SIZE As Integer = 10000
#End Region

#Region "private members"
	''' <summary>
	''' Holds the caller's settings on entry, but each BuildOptionsHashTable call replaces it with a
	''' new table, so the table returned by ShowDataSetup is not the object passed in.
	''' </summary>
	Private m_htOptions As Hashtable
	Private m_dbConn As cDb = Nothing
	Private m_bLoadingForm As Boolean = True
	''' <summary>
	''' Comma-separated door IDs read from the options; only loadDoorList reads it, to pre-check
	''' items, while saving reads the checklist itself.
	''' </summary>
	Private m_sDoorList As String = ""
	''' <summary>
	''' Mapping handed to ctlCustomFields1; it stays Nothing if the "customFields" entry exists but
	''' is not a Hashtable, and Load then skips loading the control.
	''' </summary>
	Private m_htCustomFields As Hashtable
	''' <summary>
	''' Either supplied by the caller through ShowDataSetup or created on demand by
	''' CreateOrLoadTestConnect, and shared by every button handler.
	''' </summary>
	Dim _testDM As GenetecDataManager = Nothing
#End Region

#Region "private functions"
	''' <summary>
	''' Joins the personnel UDF field names reported by the data manager with the rows of the local
	''' udfs table whose deleted_at is empty, then reloads the custom fields control with the
	''' current mapping. It needs both _testDM and m_dbConn to be set.
	''' </summary>
	Private Sub LoadUDFs()
		Dim fields As List(Of String) = _testDM.GetTableDataFields(modDataManagerEnums.LISTS.PERSONNEL_UDF)
		Dim udfs As New List(Of UDFData)
		Dim sSQL As String = "SELECT * FROM udfs WHERE deleted_at IS NULL"
		Dim DT As DataTable
		DT = m_dbConn.GetDataTableBySQL(sSQL)
		' If the query returns Nothing, the control is still reloaded, with an empty UDF list.
		If DT IsNot Nothing Then
			For Each DR As DataRow In DT.Rows
				udfs.add(New UDFData(DR))
			Next
		End If
		ctlCustomFields1.LoadDictionaryOfCustomFields(m_htCustomFields, fields, Nothing, udfs)
	End Sub

	''' <summary>
	''' Each option either fills its control or sets a default. Keys with no Else branch, such as
	''' the RIO server, the timeout and the bit fields, leave the designer value in place when
	''' absent.
	''' </summary>
	Private Sub frmGenetecDataSetup_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

		If m_htOptions IsNot Nothing Then

			If m_htOptions.ContainsKey("server_ip") Then
				txtServer.Text = m_htOptions("server_ip")
			Else
				txtServer.Text = DEFAULT_SERVER
			End If

			If m_htOptions.ContainsKey("login") Then
				txtUserName.Text = m_htOptions("login")
			Else
				txtUserName.Text = DEFAULT_USERNAME
			End If

			If m_htOptions.ContainsKey("password") Then
				txtPassword.Text = m_htOptions("password")
			Else
				txtPassword.Text = DEFAULT_PASSWORD
			End If

			If m_htOptions.ContainsKey("rio_server_ip") Then
				txtRIOServer.Text = m_htOptions("rio_server_ip")
			End If

			If m_htOptions.ContainsKey("rio_login") Then
				txtRIOUser.Text = m_htOptions("rio_login")
			Else
				txtRIOUser.Text = DEFAULT_USERNAME
			End If

			If m_htOptions.ContainsKey("rio_password") Then
				txtRIOPassword.Text = m_htOptions("rio_password")
			Else
				txtRIOPassword.Text = DEFAULT_PASSWORD
			End If

			If m_htOptions.ContainsKey("rio_enabled") Then
				chkEnableRIO.Checked = CType(m_htOptions("rio_enabled"), Boolean)
			Else
				chkEnableRIO.Checked = True
			End If

			If m_htOptions.ContainsKey("rio_accept_untrusted_cert") Then
				chkAcceptUntrustedCert.Checked = CType(m_htOptions("rio_accept_untrusted_cert"), Boolean)
			Else
				chkAcceptUntrustedCert.Checked = False
			End If

			If m_htOptions.ContainsKey("rio_reader_timeout") Then
				' NumericUpDown.Value throws ArgumentOutOfRangeException if the stored number lies
				' outside the control's Minimum..Maximum, and the same holds for the other numeric
				' keys.
				nudRioTimeout.Value = m_htOptions("rio_reader_timeout")
			End If

			If m_htOptions.ContainsKey("related_data") Then
				chkDownloadRelatedData.Checked = CType(m_htOptions("related_data"), Boolean)
			Else
				chkDownloadRelatedData.Checked = True
			End If

			If m_htOptions.ContainsKey("cardholder_event_name") Then
				txtCardholderEventName.Text = m_htOptions("cardholder_event_name")
			Else
				txtCardholderEventName.Text = ""
			End If

			If m_htOptions.ContainsKey("credential_event_name") Then
				txtCredentialEventName.Text = m_htOptions("credential_event_name")
			Else
				txtCredentialEventName.Text = ""
			End If

			If m_htOptions.ContainsKey("card_num_start_bit") Then
				nudCardNumStartBit.Value = m_htOptions("card_num_start_bit")
			End If

			If m_htOptions.ContainsKey("card_num_bit_length") Then
				nudCardNumBitLength.Value = m_htOptions("card_num_bit_length")
			End If

			If m_htOptions.ContainsKey("fc_start_bit") Then
				nudFCStartBit.Value = m_htOptions("fc_start_bit")
			End If

			If m_htOptions.ContainsKey("fc_bit_length") Then
				nudFCBitLength.Value = m_htOptions("fc_bit_length")
			End If

			If m_htOptions.ContainsKey("cardholder_event_name_denied") Then
				txtCardholderEventNameDenied.Text = m_htOptions("cardholder_event_name_denied")
			Else
				txtCardholderEventNameDenied.Text = ""
			End If

			If m_htOptions.ContainsKey("credential_event_name_denied") Then
				txtCredentialEventNameDenied.Text = m_htOptions("credential_event_name_denied")
			Else
				txtCredentialEventNameDenied.Text = ""
			End If

			If m_htOptions.ContainsKey("zone_event_name") Then
				txtAreaEventName.Text = m_htOptions("zone_event_name")
			Else
				txtAreaEventName.Text = ""
			End If

			If m_htOptions.ContainsKey("all_doors_online") Then
				chkShowAllDoorsOnline.Checked = CType(m_htOptions("all_doors_online"), Boolean)
			Else
				chkShowAllDoorsOnline.Checked = False
			End If

			If m_htOptions.ContainsKey("cardholder_events") Then
				chkCardholderSoftwareEvents.Checked = CType(m_htOptions("cardholder_events"), Boolean)
			Else
				chkCardholderSoftwareEvents.Checked = True
			End If

			If m_htOptions.ContainsKey("credential_events") Then
				chkCredentialSoftwareEvents.Checked = CType(m_htOptions("credential_events"), Boolean)
			Else
				chkCredentialSoftwareEvents.Checked = True
			End If

			If m_htOptions.ContainsKey("access_rule_events") Then
				chkAccessRuleSoftwareEvents.Checked = CType(m_htOptions("access_rule_events"), Boolean)
			Else
				chkAccessRuleSoftwareEvents.Checked = True
			End If

			If m_htOptions.ContainsKey("custom_card_format") Then
				chkCustomFormat.Checked = CType(m_htOptions("custom_card_format"), Boolean)
			Else
				chkCustomFormat.Checked = False
			End If

			If m_htOptions.ContainsKey("min_hours_of_activities_to_pull") Then
				nudMinHourOfActivitiesToPull.Value = CDec(m_htOptions("min_hours_of_activities_to_pull"))
			Else
				nudMinHourOfActivitiesToPull.Value = 4
			End If

			' A present but non-Hashtable value leaves m_htCustomFields unchanged, which is
			' Nothing on first load, so the block below skips the control.
			If m_htOptions.ContainsKey("customFields") Then
				If TypeOf m_htOptions("customFields") Is Hashtable Then
					m_htCustomFields = CType(m_htOptions("customFields"), Hashtable)
				End If
			Else
				m_htCustomFields = New Hashtable()
			End If

			If m_htCustomFields IsNot Nothing Then
				If _testDM IsNot Nothing Then
					ctlCustomFields1.LoadDictionaryOfCustomFields(m_htCustomFields, _testDM.GetTableDataFields(modDataManagerEnums.LISTS.PERSONNEL_UDF), Nothing, Nothing)
				Else
					ctlCustomFields1.LoadDictionaryOfCustomFields(m_htCustomFields, Nothing, Nothing, Nothing)
				End If
			End If

			If m_htOptions.ContainsKey("update_cardholder_occupancy") Then
				chkUpdateCardholderOccupancy.Checked = CType(m_htOptions("update_cardholder_occupancy"), Boolean)
			Else
				chkUpdateCardholderOccupancy.Checked = True
			End If

			If m_htOptions.ContainsKey("genetec_door_list") Then
				m_sDoorList = CType(m_htOptions("genetec_door_list"), String)
			End If

			If m_htOptions.ContainsKey("use_raw_data") Then
				chkUseRawData.Checked = CType(m_htOptions("use_raw_data"), Boolean)
			Else
				chkUseRawData.Checked = False
			End If

			If m_htOptions.ContainsKey("page_size") Then
				nudPageSize.Value = CDec(m_htOptions("page_size"))
			Else
				nudPageSize.Value = DEFAULT_PAGE_SIZE
			End If
		Else
			' With no options at all, only the fields btnDefaults_Click touches are reset; the
			' other controls keep their designer values.
			m_htCustomFields = New Hashtable()
			btnDefaults_Click(sender, e)
		End If

		' The door list is loaded only after m_sDoorList has been read, so saved doors can be
		' pre-checked. The options are then rebuilt at once from what the controls now show.
		m_bLoadingForm = False

		loadDoorList()
		buildOptionsHashTable()
	End Sub

	''' <summary>
	''' Fills the checklist from the data manager's door list and checks each door whose ID matches
	''' a whole entry of m_sDoorList. For example, "12,40" checks IDs 12 and 40 but not 4. It does
	''' nothing without _testDM. The RIO update button is enabled here whenever doors come back,
	''' whatever the RIO checkbox says.
	''' </summary>
	Private Sub loadDoorList()
		If _testDM IsNot Nothing Then
			Dim sWhere As String = ""
			Dim doors As List(Of DoorData) = _testDM.GetXPEDoors("", sWhere)
			' Clearing first keeps a reload after btnUpdateDoor_Click from adding every door
			' twice.
			If chkLstDoors.Items.Count > 0 Then
				chkLstDoors.Items.Clear()
			End If

			If doors IsNot Nothing AndAlso doors.Count > 0 Then
				btnUpdateRIOReaders.Enabled = True
				' Loop through the m_DoorList and check items in the checklistbox
				Dim listOfCheckedDoorIDs() As String = m_sDoorList.Split(New Char() {","c})
				For Each door As DoorData In doors
					Dim item As New ItemWithID(door.name, door.id)
					'Add Item to the listbox
					Dim idx As Integer = chkLstDoors.Items.Add(item)
					If listOfCheckedDoorIDs.Contains(item.ID) Then
						chkLstDoors.SetItemChecked(idx, True)
					End If
				Next
			End If
		End If
	End Sub

	''' <summary>
	''' Joins the IDs of checked items with commas and drops the trailing comma. For example,
	''' checked IDs 12 and 40 give "12,40", and no checked items give "".
	''' </summary>
	Private Function getDoorListString() As String
        Dim sDoorList As String = ""
        Dim sList As New StringBuilder
        If chkLstDoors.Items.Count > 0 Then
            For Each itm As ItemWithID In chkLstDoors.Items
                ' GetItemChecked needs an index, so IndexOf finds the first item equal to this
                ' one.
                If chkLstDoors.GetItemChecked(chkLstDoors.Items.IndexOf(itm)) Then
                    sList.Append(itm.ID)
                    sList.Append(",")
                End If
            Next
            If sList.ToString <> "" Then
                sDoorList = sList.ToString.Substring(0, sList.ToString.Length - 1)
            End If

        End If
        Return sDoorList
    End Function

	''' <summary>
	''' Shows a time-stamped message and flashes the label cyan and bold for 200 ms before restoring
	''' it. Me.Update forces the repaint, because Sleep blocks the UI thread; the text stays
	''' afterwards.
	''' </summary>
	Private Sub ReportStatus(ByVal sStatus As String)
		lblStatus.Text = Now.ToLongTimeString & " : " & sStatus
		Dim color As Color = lblStatus.BackColor
		lblStatus.BackColor = System.Drawing.Color.Cyan
		lblStatus.Font = New Font(lblStatus.Font.FontFamily, lblStatus.Font.Size, FontStyle.Bold)
		Me.Update()
		System.Threading.Thread.Sleep(200)
		lblStatus.BackColor = color
		lblStatus.Font = New Font(lblStatus.Font.FontFamily, lblStatus.Font.Size, FontStyle.Regular)
	End Sub

	''' <summary>
	''' The options are rebuilt before SetSettings, so a test uses the edited, unsaved values rather
	''' than those the dialog opened with.
	''' </summary>
	Private Sub CreateOrLoadTestConnect()
		If _testdm Is Nothing Then
			_testdm = New GenetecDataManager
		End If
		BuildOptionsHashTable()
		_testdm.SetSettings(m_htOptions, m_dbConn)
	End Sub

#End Region

#Region "settings update code"
	''' <summary>
	''' Builds a new table each call, and its keys must match those Load reads for settings to
	''' round-trip. Numeric entries are stored as Decimal from NumericUpDown.Value.
	''' </summary>
	Private Sub BuildOptionsHashTable()
		m_htOptions = New Hashtable
		m_htOptions("server_ip") = txtServer.Text
		m_htOptions("login") = txtUserName.Text
		m_htOptions("password") = txtPassword.Text
		m_htOptions("rio_server_ip") = txtRIOServer.Text
		m_htOptions("rio_login") = txtRIOUser.Text
		m_htOptions("rio_password") = txtRIOPassword.Text
		m_htOptions("rio_enabled") = chkEnableRIO.Checked
		m_htOptions("rio_accept_untrusted_cert") = chkAcceptUntrustedCert.Checked
		m_htOptions("rio_reader_timeout") = nudRioTimeout.Value
		m_htOptions("related_data") = chkDownloadRelatedData.Checked
		m_htOptions("customFields") = GetDictionaryOfCustomFields()
		m_htOptions("cardholder_event_name") = txtCardholderEventName.Text
		m_htOptions("credential_event_name") = txtCredentialEventName.Text
		m_htOptions("cardholder_event_name_denied") = txtCardholderEventNameDenied.Text
		m_htOptions("credential_event_name_denied") = txtCredentialEventNameDenied.Text
		m_htOptions("zone_event_name") = txtAreaEventName.Text
		m_htOptions("cardholder_events") = chkCardholderSoftwareEvents.Checked
		m_htOptions("credential_events") = chkCredentialSoftwareEvents.Checked
		m_htOptions("access_rule_events") = chkAccessRuleSoftwareEvents.Checked
		m_htOptions("custom_card_format") = chkCustomFormat.Checked
		m_htOptions("min_hours_of_activities_to_pull") = nudMinHourOfActivitiesToPull.Value
		m_htOptions("card_num_start_bit") = nudCardNumStartBit.Value
		m_htOptions("card_num_bit_length") = nudCardNumBitLength.Value
		m_htOptions("fc_start_bit") = nudFCStartBit.Value
		m_htOptions("fc_bit_length") = nudFCBitLength.Value
		m_htOptions("update_cardholder_occupancy") = chkUpdateCardholderOccupancy.Checked
		m_htOptions("all_doors_online") = chkShowAllDoorsOnline.Checked
		' When no data manager was available, loadDoorList left the checklist empty, so this
		' stores "" in place of any saved door list.
		m_htOptions("genetec_door_list") = getDoorListString
		m_htOptions("use_raw_data") = chkUseRawData.Checked
		m_htOptions("page_size") = nudPageSize.Value
	End Sub

	''' <summary>
	''' Binds a two-column table with one row per Hashtable key; Hashtable order is unspecified, so
	''' row order is too.
	''' </summary>
	Private Sub LoadDictionaryOfCustomFields(ByRef dgv As DataGridView, ByVal lr As Hashtable)
		Dim dt As New DataTable
		dt.Columns.Add(New DataColumn("genetecField", GetType(String)))
		dt.Columns.Add(New DataColumn("xpeField", GetType(String)))
		For Each sKey As String In lr.Keys
			Dim dr As DataRow = dt.NewRow
			dr("genetecField") = sKey
			dr("xpeField") = lr(sKey)
			dt.Rows.Add(dr)
		Next
		dgv.DataSource = dt
	End Sub

	Private Function GetDictionaryOfCustomFields() As Hashtable
		Return ctlCustomFields1.GetDictionaryOfCustomFields(Nothing)
	End Function

#End Region

#Region "UI events"
	''' <summary>
	''' Checks the SDK first and RIO only when it is enabled, reusing sErr for both, and reports
	''' both results in one status line.
	''' </summary>
	Private Sub btnTestConnect_Click(sender As System.Object, e As System.EventArgs) Handles btnTestConnect.Click
		CreateOrLoadTestConnect()
		Dim sErr As String = ""
		Dim bSDKConnect As Boolean = _testDM.GetStatus(sErr)
		Dim sStatus As String = ""

		If bSDKConnect Then
			sStatus = "SDK Connection Success"
		Else

			sStatus = "SDK Connection Failure " & vbCrLf & sErr

		End If

		If chkEnableRIO.Checked Then
			If _testDM.RIOGetAuth(sErr, True) Then
				sStatus = sStatus & " : RIO Connection Success"
			Else
				sStatus = sStatus & " : RIO Connection Failure " & vbCrLf & sErr
			End If
		End If

		ReportStatus(sStatus)

	End Sub

	''' <summary>
	''' Captures the settings, logs off any SDK session the data manager holds, and closes the modal
	''' dialog by setting DialogResult.
	''' </summary>
	Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
		BuildOptionsHashTable()
		If _testdm IsNot Nothing Then
			_testdm.sdkLogOff()
		End If
		DialogResult = DialogResult.OK
	End Sub

	''' <summary>
	''' Resets only the connection fields, event names and event checkboxes; the RIO, bit-field and
	''' page-size controls are untouched. The custom field control gets an empty mapping, but
	''' m_htCustomFields itself is not cleared.
	''' </summary>
	Private Sub btnDefaults_Click(sender As System.Object, e As System.EventArgs) Handles btnDefaults.Click
		m_bLoadingForm = True
		txtServer.Text = DEFAULT_SERVER
		txtUserName.Text = DEFAULT_USERNAME
		txtPassword.Text = DEFAULT_PASSWORD
		If _testDM IsNot Nothing Then
			ctlCustomFields1.LoadDictionaryOfCustomFields(New Hashtable, _testDM.GetTableDataFields(modDataManagerEnums.LISTS.PERSONNEL_UDF), Nothing, Nothing)
		Else
			ctlCustomFields1.LoadDictionaryOfCustomFields(New Hashtable, Nothing, Nothing, Nothing)
		End If
		txtCardholderEventName.Text = ""
		txtCredentialEventName.Text = ""
		txtCardholderEventNameDenied.Text = ""
		txtCredentialEventNameDenied.Text = ""
		txtAreaEventName.Text = ""
		chkCardholderSoftwareEvents.Checked = True
		chkCredentialSoftwareEvents.Checked = True
		chkAccessRuleSoftwareEvents.Checked = True
		chkCustomFormat.Checked = False
		chkUpdateCardholderOccupancy.Checked = True
		m_bLoadingForm = False
	End Sub

	''' <summary>
	''' The inputs are stored before ShowDialog so that Load sees them. Because the field is typed
	''' GenetecDataManager, localDM must be that type at run time.
	''' </summary>
	Public Function ShowDataSetup(localDM As IDataManager, db As cDb, ByRef htOptions As Hashtable) As DialogResult
		_testdm = localDM
		m_htOptions = htOptions
		m_dbConn = db
		Dim res As DialogResult = MyBase.ShowDialog()
		' The caller's variable is replaced on every result, Cancel included. Load, OK and each
		' CreateOrLoadTestConnect rebuild m_htOptions, so a cancelled dialog returns the values as
		' of the last rebuild.
		htOptions = m_htOptions
		Return res
	End Function
#End Region

#Region "RIO"

	''' <summary>
	''' After the user confirms, this needs both a live SDK connection and RIO authentication. It
	''' then sends the names of the checked doors to SetupRIOSettingsFromDoors and treats only HTTP
	''' 200 as success.
	''' </summary>
	Private Sub btnUpdateRIOReaders_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdateRIOReaders.Click
		Dim sStatus As String = ""
		Dim bDoUpdate As Boolean = False
		Dim bUpdateOK As Boolean = False
		Dim filterDoorNames As List(Of String) = New List(Of String)
		Dim wherePart As String = "AND ID in ("

		If MessageBox.Show(
				"You are about to update the RIO Channel and Interface. Click OK to update RIO with the selected " &
				"checked Doors. You may need to edit the doors in Genetec Area view after success.",
			    "Confirm Updating RIO Protocol",
				MessageBoxButtons.YesNo) = DialogResult.Yes Then
			bDoUpdate = True
		End If

		If bDoUpdate Then
			' CreateOrLoadTestConnect runs before this status check, so it uses the current settings.
			CreateOrLoadTestConnect()
			Dim bSDKConnect As Boolean = _testDM.GetStatus(sStatus)

			If bSDKConnect Then

				If chkEnableRIO.Checked Then
					If Not _testDM.RIOGetAuth(sStatus, True) Then
						ReportStatus("RIO Connection Failure " & vbCrLf & sStatus)
						Return
					End If
				Else
					ReportStatus("Please Enable the RIO Connection in the Settings")
					Return
				End If

				If chkLstDoors.Items.Count > 0 Then
					For Each itm As ItemWithID In chkLstDoors.Items
						If chkLstDoors.GetItemChecked(chkLstDoors.Items.IndexOf(itm)) Then
							filterDoorNames.Add(itm.Name)
							wherePart = wherePart & itm.ID & ","
						End If
					Next
				End If

				If filterDoorNames.Count > 0 Then
					Dim response As IRestResponse = _testDM.SetupRIOSettingsFromDoors(filterDoorNames)
					If response.StatusCode = HttpStatusCode.OK Then
						ReportStatus("RIO Setup Complete")
						bUpdateOK = True
					Else
						' The numeric status code is shown so the failing RIO response can be
						' identified.
						ReportStatus("RIO Setup Failed: HTTP Error " & response.StatusCode & ":Please Check RIO Server Settings")
					End If

				Else
					ReportStatus("RIO Setup Failed: No Doors Selected")
				End If
			Else
				ReportStatus("SDK Connection Failure " & vbCrLf & sStatus)
			End If
		End If
	End Sub

	''' <summary>
	''' Runs only with RIO enabled and a working SDK connection. On success it reloads the door list
	''' so new doors appear; a False result shows no status message.
	''' </summary>
	Private Sub btnUpdateDoor_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdateDoor.Click
		Dim status As String = ""
		'RunDoorAndReaderUpdate can only be run if the RIO is enabled
		If chkEnableRIO.Checked Then
			CreateOrLoadTestConnect()
			Dim bSDKConnect As Boolean = _testDM.GetStatus(status)
			If Not bSDKConnect Then
				ReportStatus("SDK Connection Failure " & vbCrLf & status)
				Return
			End If
		Else
			ReportStatus("Please Enable the RIO Connection in the Settings")
			Return
		End If
		If _testDM.RunDoorAndReaderUpdate Then
			loadDoorList()
			ReportStatus("Door Update Success")
		End If
	End Sub

	''' <summary>
	''' Keeps both RIO buttons in step with the checkbox, though a later loadDoorList call can
	''' enable the RIO update button again.
	''' </summary>
	Private Sub chkEnableRIO_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkEnableRIO.CheckedChanged
		btnUpdateDoor.Enabled = chkEnableRIO.Checked
		btnUpdateRIOReaders.Enabled = chkEnableRIO.Checked
	End Sub

#End Region

#Region "junk data"
	''' <summary>
	''' Acts only when a data manager already exists; it never creates one.
	''' </summary>
	Private Sub btnJunkData_Click(sender As System.Object, e As System.EventArgs) Handles btnCreateJunkData.Click
		If _testDM IsNot Nothing Then
			_testDM.GenerateJunkData(95000)
		End If
	End Sub
#End Region

	''' <summary>
	''' A manager is created from the current settings only when none exists, so an existing one
	''' keeps the settings it last received.
	''' </summary>
	Private Sub btnLoadUDFs_Click(sender As Object, e As EventArgs) Handles btnLoadUDFs.Click
		If _testDM Is Nothing Then CreateOrLoadTestConnect()
		LoadUDFs()
	End Sub
End Class
