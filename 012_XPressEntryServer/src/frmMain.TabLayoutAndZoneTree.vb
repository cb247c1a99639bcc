' Manages the main window's tab layout, its status-bar counts and the tree of zones, doors and
' readers. SetMainFormView orders the Muster, Entry / Exit, Events, Questionnaire and Alarms tabs
' to match where those names appear in the main-function setting. It then refreshes either the
' alarm count or the message count, and reloads the activity tree. The equipment tree rooted at
' g_EquipmentTreeNode is walked recursively to label zones with occupancy totals from the API
' service client, to build WHERE clauses for filtered activity, and to find nodes by text, by type
' and tag, or by highlight colour. While tabs are rebuilt, the shared m_bLoadingForm flag is
' raised so that checkbox handlers skip their refreshes.
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports System.Collections.Generic
Imports Ralvaria.DatabaseSync
Imports XPressEntry
Imports System.IO
Imports Ralvaria.RFID
Imports System.Windows.Forms
Imports Ralvaria.Alerts
Imports Suprema.BioStar.TimeAttendance
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Data.OleDb
Imports XPressBadge
Imports XPressEntryAPIServiceInterface
Imports System.ServiceModel
Imports System.Security.Cryptography
Imports Ralvaria.Utilities.Geocoding


Partial Public Class frmMain
    Inherits Ralvaria.Forms.frmRTLBase

    Friend WithEvents tabEdit As System.Windows.Forms.TabPage
    Public WithEvents trvZonesDoors As System.Windows.Forms.TreeView
    Friend WithEvents ExitUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tabMuster As System.Windows.Forms.TabPage
    Friend WithEvents ttToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents EntryExitEditUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tslblMessages As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnAcknowledgeAllMessages As System.Windows.Forms.Button
    Friend WithEvents tabEvents As System.Windows.Forms.TabPage
    Friend WithEvents tabQuestionnaire As System.Windows.Forms.TabPage
    Friend WithEvents tabAlarms As System.Windows.Forms.TabPage

    ''' <summary>
    ''' Last unread-message count written to the status label. UpdateMessagesAlert sets it and uses
    ''' it to enable the acknowledge-all button.
    ''' </summary>
    Private m_NumMessages As Integer
    ''' <summary>
    ''' Last alarm count taken from the API service client, shown in the same status label when the
    ''' Alarms tab is on.
    ''' </summary>
    Private m_NumAlarms As Integer

    ''' <summary>
    ''' Builds the current-occupancy report from its default filter values as PDF bytes. It writes
    ''' them to a file in the temp folder and opens that file with the shell's default viewer. Every
    ''' failure path only writes a fatal entry to the application log and returns, so the user sees
    ''' no message.
    ''' </summary>
    Private Sub btnPrintCurrentOccupancy_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim sError As String = ""

        Try
            ' Nothing is returned when no report definition with this name exists. In that case
            ' there is nothing to generate.
            Dim ridCurrentOccBreakdown As XPressReports.ReportInformation = g_xpr.LoadReportByName("Current Occupancy by Zone", "")
            If ridCurrentOccBreakdown Is Nothing Then
                AddToAppSpecificDatabaseLog("Error Generating Occupancy Report", Ralvaria.Utilities.Logging.LOG_TYPE.FATAL_ERROR)
                Exit Sub
            End If
            Dim rvCurrentOccBreakdown As XPressReports.XPRReportValues = ridCurrentOccBreakdown.BuildDefaultReportValues()
            For Each filter As XPressReports.XPRFilter In rvCurrentOccBreakdown.lstFilterDatas
                Dim sLowerFLTName As String = filter.name.ToLower()
                If sLowerFLTName.Contains("muster") Then
                End If
            Next

            Dim sReportName As String = g_xpr.BuildDefaultReportName("Current Occupany")
            ' The file name comes from the report's default name. Any earlier file with the same
            ' name is deleted before the new bytes are written.
            Dim sFilename As String = System.IO.Path.GetTempPath() & sReportName & ".pdf"

            Dim data() As Byte = Nothing
            If g_xpr.GenerateReport(ridCurrentOccBreakdown, rvCurrentOccBreakdown, XPressReports.modXPressReportsEnums.GenerationModes.ToPDF, data, "", False, sError) Then
                If System.IO.File.Exists(sFilename) Then System.IO.File.Delete(sFilename)
                modByteFunctions.ByteArrayToFile(sFilename, data)
                ' Process.Start on a .pdf path opens it with whatever application is registered
                ' for that file type.
                System.Diagnostics.Process.Start(sFilename)
            Else
                AddToAppSpecificDatabaseLog("Error Generating Current Occupany Report: " & sError, Ralvaria.Utilities.Logging.LOG_TYPE.FATAL_ERROR)
                Exit Sub
            End If

        Catch ex As Exception
            AddToAppSpecificDatabaseLog("Error Generating Current Occupany Report: " & GetExceptionText(ex, 25), Ralvaria.Utilities.Logging.LOG_TYPE.FATAL_ERROR)
            Exit Sub
        End Try

    End Sub


    ''' <summary>
    ''' The tooltip describes what the next click will do. A checked box offers to hide images, and
    ''' an unchecked box offers to display them.
    ''' </summary>
    Private Sub SetCheckboxTooltip(ByVal sender As Object)
        Dim chk As CheckBox
        chk = DirectCast(sender, CheckBox)
        If chk.Checked Then
            ttToolTip.SetToolTip(chk, GetLocalizedResource("frmMain_12259_Hide_Images"))
        Else
            ttToolTip.SetToolTip(chk, GetLocalizedResource("frmMain_12261_Display_Images"))
        End If
    End Sub

    Private Sub chkShowImagesFilteredAct_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetCheckboxTooltip(sender)
        ' The refresh is skipped while m_bLoadingForm is set. This keeps a reload from firing when
        ' the box is changed during form setup, such as in SetMainFormView.
        If m_bLoadingForm = False Then Call grbFilteredActivityLostFocus(True, True)

    End Sub

    Private Sub chkShowImagesRecentAct_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetCheckboxTooltip(sender)
        If m_bLoadingForm = False Then Call grbRecentFilterLostFocus(True)

    End Sub

    ''' <summary>
    ''' Runs just before the context menu shows. It relabels the edit item as "Edit First Last" for
    ''' the user in m_iSelectedUserID, whose names are read from the users table by ID.
    ''' </summary>
    Private Sub ContextMenuStripExitUser_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ExitUserToolStripMenuItem.Visible = Not m_bHideExitUser
        'Update Edit User Menu Item
        Dim sFirstName As String = GetFieldFromID(m_iSelectedUserID, "users", "first_name")
        Dim sLastName As String = GetFieldFromID(m_iSelectedUserID, "users", "last_name")
        EntryExitEditUserToolStripMenuItem.Text = GetLocalizedResource("frmMain_12343_Edit_") & sFirstName & " " & sLastName

    End Sub

#Region "Edit User From DataGrid ListView"
    ''' <summary>
    ''' Opens the Edit tab filtered to one badge of the given user. A value of -1 means no user is
    ''' selected, and then nothing happens. The user is found through a badge number because the
    ''' add/edit form filters its list by that text.
    ''' </summary>
    Private Sub EditSelectedUserFromListViewOrDataGrid(ByVal iUserID As Object)
        If iUserID <> -1 Then
            ' Returns at most one badge that is not deleted, belonging to a user who is not
            ' deleted. SQL Server needs TOP 1 after SELECT, while other connection types get LIMIT
            ' 1 at the end. If a user has several badges, the database decides which row comes
            ' back.
            Dim sQuery As String = "SELECT " & If(g_iConnType = DB_TYPES.SQLServer, "TOP 1 ", "") & "badge_no FROM badges " &
                " LEFT JOIN users ON (users.id = badges.user_id) " &
                " WHERE (users.deleted_at IS NULL) AND (badges.deleted_at IS NULL) " &
                " AND (users.id = " & iUserID & ")" & If(g_iConnType = DB_TYPES.SQLServer, "", " LIMIT 1")

            Dim dtBadge As New DataTable

            Dim sError As String = ""
            If DBQueryToDataTable(sQuery, dtBadge, g_sConn, , sError) Then
                ' No row means the user has no live badge, so there is nothing to filter the edit
                ' list by.
                If dtBadge.Rows.Count = 1 Then
                    tcMainTabs.SelectedTab = tabEdit
                    g_frmAddEditInfo.SetFilterText(dtBadge.Rows(0).Item("badge_no").ToString)
                    g_frmAddEditInfo.FilterRecordsList(dtBadge.Rows(0).Item("badge_no").ToString, True)
                Else
                    MsgBox(GetLocalizedResource("frmMain_10764_No_User_found_with_this_badge_number"))
                End If
            Else
                MsgBox(sError)
            End If
        End If

    End Sub
    Private Sub EditUserToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        EditSelectedUserFromListViewOrDataGrid(m_iSelectedUserID)
    End Sub

    Private Sub EntryExitEditUserToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        EditSelectedUserFromListViewOrDataGrid(m_iSelectedUserID)
    End Sub

#End Region


#Region "SetMainFormView( )"

    Delegate Sub PrintReportDelegate()
    ''' <summary>
    ''' Rebuilds the tab order only when it does not already match the setting. Example:
    ''' MainAppFunction "Entry / Exit, Muster" gives Entry / Exit at position 1 and Muster at
    ''' position 16, so Entry / Exit must be tab 0 and Muster tab 1.
    ''' </summary>
    Public Sub SetMainFormView()
        ' Uses Invoke, which is synchronous, so a caller on another thread waits until the tabs
        ' are rebuilt.
        If Me.InvokeRequired Then
            Dim ent As New PrintReportDelegate(AddressOf SetMainFormView)
            Me.Invoke(ent)
            Exit Sub
        End If

        ShowImportStatus()

        ' InStr returns the 1-based position of the name, or 0 when it is absent. Only names with
        ' a position above 0 are added to the list, and the sort by position defines the wanted
        ' tab order.
        Dim iMusterIndex As Integer = InStr(g_Settings.MainAppFunction, "Muster")
        Dim iEntryExitIndex As Integer = InStr(g_Settings.MainAppFunction, "Entry / Exit")
        Dim iEventsIndex As Integer = InStr(g_Settings.MainAppFunction, "Events")
        Dim iQuestionnaireIndex As Integer = InStr(g_Settings.MainAppFunction, "Questionnaire")
        Dim iAlarmsIndex = InStr(g_Settings.MainAppFunction, "Alarms")

        Dim bLoadingFormPrevValue = m_bLoadingForm
        ' Raised for the whole rebuild so that handlers fired by tab or checkbox changes do not
        ' reload data midway. The earlier value is restored afterwards instead of clearing it, so
        ' an outer load stays flagged.
        m_bLoadingForm = True

        Dim lst As New List(Of System.Collections.Generic.KeyValuePair(Of String, Integer))
        If iMusterIndex > 0 Then lst.Add(New KeyValuePair(Of String, Integer)("Muster", iMusterIndex))
        If iEntryExitIndex > 0 Then lst.Add(New KeyValuePair(Of String, Integer)("Entry / Exit", iEntryExitIndex))
        If iEventsIndex > 0 Then lst.Add(New KeyValuePair(Of String, Integer)("Events", iEventsIndex))
        If iQuestionnaireIndex > 0 Then lst.Add(New KeyValuePair(Of String, Integer)("Questionnaire", iQuestionnaireIndex))
        If iAlarmsIndex > 0 Then lst.Add(New KeyValuePair(Of String, Integer)("Alarms", iAlarmsIndex))

        lst.Sort(Function(x, y) x.Value.CompareTo(y.Value))

        Dim bReInsert As Boolean
        ' First pass: each of the five managed tabs must sit at the index its name holds in the
        ' sorted list. Any other page, such as tabEdit, keeps bValid True and never forces a
        ' rebuild.
        For i = 0 To tcMainTabs.TabPages.Count - 1
            Dim tb As TabPage = tcMainTabs.TabPages(i)
            Dim bValid As Boolean = True
            If tb Is tabMuster Then
                If i < lst.Count Then
                    If lst(i).Key = "Muster" Then
                        bValid = True
                    Else
                        bValid = False
                    End If
                Else
                    bValid = False
                End If
            End If
            If tb Is tabMain Then
                If i < lst.Count Then
                    If lst(i).Key = "Entry / Exit" Then
                        bValid = True
                    Else
                        bValid = False
                    End If
                Else
                    bValid = False
                End If
            End If
            If tb Is tabEvents Then
                If i < lst.Count Then
                    If lst(i).Key = "Events" Then
                        bValid = True
                    Else
                        bValid = False
                    End If
                Else
                    bValid = False
                End If
            End If
            If tb Is tabQuestionnaire Then
                If i < lst.Count Then
                    If lst(i).Key = "Questionnaire" Then
                        bValid = True
                    Else
                        bValid = False
                    End If
                Else
                    bValid = False
                End If
            End If
            If tb Is tabAlarms Then
                ' Set whenever the Alarms page is still in the control, even when it is out of
                ' place. A rebuild then clears it or sets it again.
                m_bAlarmsTabOn = True
                If i < lst.Count Then
                    If lst(i).Key = "Alarms" Then
                        bValid = True
                    Else
                        bValid = False
                    End If
                Else
                    bValid = False
                End If
            End If

            If Not bValid Then
                bReInsert = True
                Exit For
            End If
        Next

        ' Second pass: the first pass cannot see a function that is in the setting but has no tab
        ' yet. Each listed name is therefore checked against the page at its own index.
        If Not bReInsert Then
            'APPEARS SOMETHING HAS BEEN ADDED!
            For i = 0 To lst.Count - 1
                Dim kv = lst(i)
                Dim tb As TabPage = tcMainTabs.TabPages(i)
                If kv.Key = "Entry / Exit" AndAlso Not tb Is tabMain Then
                    bReInsert = True
                    Exit For
                End If
                If kv.Key = "Muster" AndAlso Not tb Is tabMuster Then
                    bReInsert = True
                    Exit For
                End If
                If kv.Key = "Events" AndAlso Not tb Is tabEvents Then
                    bReInsert = True
                    Exit For
                End If
                If kv.Key = "Questionnaire" AndAlso Not tb Is tabQuestionnaire Then
                    bReInsert = True
                    Exit For
                End If
                If kv.Key = "Alarms" AndAlso Not tb Is tabAlarms Then
                    bReInsert = True
                    Exit For
                End If
            Next

        End If

        If bReInsert Then
            ' Sorting by descending position, then inserting each page at index 0, leaves the
            ' smallest position first. Example: [Muster 16, Entry / Exit 1] inserts Muster, then
            ' Entry / Exit in front of it.
            lst.Sort(Function(x, y) y.Value.CompareTo(x.Value)) 'First Reinsert at 0 so it starts reversed
            tcMainTabs.SuspendLayout()

            ' All five managed pages are removed before reinsertion so none appears twice. Only
            ' listed names are put back, which hides tabs for functions left out of the setting.
            If tcMainTabs.TabPages.Contains(tabMuster) Then tcMainTabs.TabPages.Remove(tabMuster)
            If tcMainTabs.TabPages.Contains(tabMain) Then tcMainTabs.TabPages.Remove(tabMain)
            If tcMainTabs.TabPages.Contains(tabEvents) Then tcMainTabs.TabPages.Remove(tabEvents)
            If tcMainTabs.TabPages.Contains(tabQuestionnaire) Then tcMainTabs.TabPages.Remove(tabQuestionnaire)
            If tcMainTabs.TabPages.Contains(tabAlarms) Then
                tcMainTabs.TabPages.Remove(tabAlarms)
                m_bAlarmsTabOn = False
            End If

            tcMainTabs.ResumeLayout()
            For Each kv In lst
                If kv.Value > 0 Then
                    If kv.Key = "Entry / Exit" Then
                        tcMainTabs.TabPages.Insert(0, tabMain)
                    Else

                        If kv.Key = "Muster" Then
                            tcMainTabs.TabPages.Insert(0, tabMuster)
                        Else
                            If kv.Key = "Events" Then
                                tcMainTabs.TabPages.Insert(0, tabEvents)
                            Else
                                If kv.Key = "Questionnaire" Then
                                    tcMainTabs.TabPages.Insert(0, tabQuestionnaire)
                                Else
                                    If kv.Key = "Alarms" Then
                                        tcMainTabs.TabPages.Insert(0, tabAlarms)
                                        m_bAlarmsTabOn = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' After a rebuild, the first tab in the new order is selected.
            SetTabPage(0)
        End If

        m_bLoadingForm = bLoadingFormPrevValue


        ' Either the alarm count or the message count goes into the shared status label, depending
        ' on whether the Alarms tab is on.
        Call UpdateAlarmsCount()


        '-- load
        LoadActivityTreeView()
    End Sub

    Delegate Sub SetTabPageDelegate(ByVal iTab As Integer)
    ''' <summary>
    ''' Uses BeginInvoke, which is asynchronous. When called from another thread, the selection
    ''' happens later on the UI thread and this call returns at once.
    ''' </summary>
    Private Sub SetTabPage(ByVal iTab As Integer)
        If Me.InvokeRequired Then
            Dim ent As New SetTabPageDelegate(AddressOf SetTabPage)
            Me.BeginInvoke(ent, New Object() {iTab})
            Exit Sub
        Else
            tcMainTabs.SelectedTab = tcMainTabs.TabPages(iTab)
        End If

    End Sub


    Private Sub UpdateColorOfReaderNodes(Optional conn As DbConnection = Nothing)
    End Sub
#End Region

    ''' <summary>
    ''' Skipped while the Alarms tab is on, because the status label then shows alarm counts. The
    ''' saved message search filter's WhereClause narrows the count.
    ''' </summary>
    Private Sub UpdateMessagesAlert()
        If m_bAlarmsTabOn Then Return

        Dim sWhereClause As String = ""
        If Not m_dicMessageSearchFilterParameters Is Nothing AndAlso m_dicMessageSearchFilterParameters.ContainsKey("WhereClause") Then sWhereClause = m_dicMessageSearchFilterParameters("WhereClause")

        m_NumMessages = GetNewMsgsCount(sWhereClause)
        ' The label has the count, then a singular or plural phrase, then a note that messages are
        ' filtered when a WhereClause is active.
        tslblMessages.Text = m_NumMessages & IIf(m_NumMessages = 1, GetLocalizedResource("frmMain_2602__Unread_Message"), GetLocalizedResource("frmMain_2602_1__Unread_Messages")) & IIf(sWhereClause = "", "", GetLocalizedResource("frmMain_2603__Messages_are_Filtered"))

        ' Green only when there are no unread messages and no filter is active. A filter turns the
        ' label red even when the count is 0, since some messages may be hidden.
        tslblMessages.ForeColor = IIf(m_NumMessages = 0 And sWhereClause = "", Color.DarkGreen, Color.Red)

        btnAcknowledgeAllMessages.Enabled = (m_NumMessages > 0)

    End Sub


    Private Sub UpdateAlarmsCount()
        ' Without the services (not started or out of reach) there is no alarm count to ask for.
        If Not m_bAlarmsTabOn OrElse g_cXPEAPIServiceClient Is Nothing Then
            Call UpdateMessagesAlert()
            Exit Sub
        End If

        ' Alarm counts take no message filter. Green means zero alarms, and red means any alarm.
        m_NumAlarms = g_cXPEAPIServiceClient.GetAlarmsCount()
        tslblMessages.Text = m_NumAlarms & IIf(m_NumAlarms = 1, GetLocalizedResource("frmMain_Unread_Alarm"), GetLocalizedResource("frmMain_Unread_Alarms"))
        tslblMessages.ForeColor = IIf(m_NumAlarms = 0, Color.DarkGreen, Color.Red)
    End Sub

    ''' <summary>
    ''' For a zone node, the label becomes its name plus the summed occupancy of the zone and every
    ''' zone below it. Example: zone 5 with sub-zones 7 and 9 holding 3, 2 and 4 people is labelled
    ''' "Name (9)".
    ''' </summary>
    Private Sub RecurseUpdateZoneOccupancies(ByVal lstZones As List(Of ZoneData), ByRef tn As TreeNode)
        If tn.ImageIndex = modXpressEntry.TREEVIEW_NODE.Zone Then
            Dim lst As New List(Of Integer)
            GetListOfSubZones(tn, lst)
            Dim i As Integer = 0
            Dim sZoneName As String = ""

            For Each zd As ZoneData In lstZones
                If lst.Contains(zd.id) Then i += zd.zone_occupancy
                ' A node's Tag holds the zone ID. The name is taken from the ZoneData whose id
                ' matches it.
                If zd.id = tn.Tag Then sZoneName = zd.name
            Next

            ' Tag -1 marks the root node. Its sub-zone list covers every zone in the tree, so the
            ' sum is the total occupancy.
            If tn.Tag = -1 Then sZoneName = "All Zones"
            tn.Text = sZoneName & " (" & i & ")"
        End If

        ' The method descends into every child, not only zone children, so zones nested under
        ' other node types are labelled too.
        For Each t As TreeNode In tn.Nodes
            RecurseUpdateZoneOccupancies(lstZones, t)
        Next
    End Sub

    ''' <summary>
    ''' Only acts while the Entry / Exit tab is selected and both the equipment tree and the API
    ''' service client exist.
    ''' </summary>
    Private Sub UpdateZoneOccupancies(Optional conn As DbConnection = Nothing)
        If tcMainTabs.SelectedTab Is tabMuster Then
        ElseIf tcMainTabs.SelectedTab Is tabMain Then
            If g_EquipmentTreeNode Is Nothing Then Exit Sub

            Dim sError As String = ""

            Dim lstZones As List(Of ZoneData) = Nothing
            If Not g_EquipmentTreeNode Is Nothing AndAlso Not g_cXPEAPIServiceClient Is Nothing Then
                ' BeginUpdate stops redraws while many node labels change. EndUpdate sits outside
                ' the Try, so the tree is redrawn even when GetZones throws, and the error itself
                ' is ignored.
                trvZonesDoors.BeginUpdate()
                Try
                    lstZones = g_cXPEAPIServiceClient.GetZones(sError)
                    If Not lstZones Is Nothing Then
                        RecurseUpdateZoneOccupancies(lstZones, g_EquipmentTreeNode)
                    End If
                Catch ex As Exception
                End Try

                trvZonesDoors.EndUpdate()

                ' Total occupancy and the active zone count come from modXpressEntry, not from the
                ' lstZones just fetched. The singular or plural zone noun comes from the settings.
                Dim ioccAll As Integer = modXpressEntry.GetZoneOccupancy(-1)
                Dim iActiveZoneCount As Integer = modXpressEntry.GetActiveZoneCount()

                tslblOccupancy.Text = GetLocalizedResource("frmMain_2655_Total_Occupancy_") & ioccAll & GetLocalizedResource("frmMain_2655_1__Inside_") & iActiveZoneCount & " " & IIf(iActiveZoneCount = 1, g_Settings.NCZone, g_Settings.NCPluralZone)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the same background and text colour on the node and on its whole subtree.
    ''' </summary>
    Private Sub ChangeNodesColor(ByVal tn As TreeNode, ByVal cBackColor As Color, ByVal ctext As Color)
        tn.BackColor = cBackColor
        tn.ForeColor = ctext

        For Each t As TreeNode In tn.Nodes
            ChangeNodesColor(t, cBackColor, ctext)
        Next

    End Sub

#Region "Recent/Filtered Activity"


    ''' <summary>
    ''' Adds the node's own Tag when it is a zone, then does the same for its descendants in
    ''' depth-first order. It passes through non-zone nodes, so zones below doors or readers are
    ''' still collected.
    ''' </summary>
    Private Sub GetListOfSubZones(ByVal tn As TreeNode, ByRef lst As List(Of Integer))

        If tn.ImageIndex = TREEVIEW_NODE.Zone Then lst.Add(tn.Tag)

        For Each ntn As TreeNode In tn.Nodes
            GetListOfSubZones(ntn, lst)
        Next

    End Sub

    ''' <summary>
    ''' Returns an empty string when no node is selected, or when the root zone (Tag -1) is chosen
    ''' and there is no filter text. Otherwise it returns a clause that starts with WHERE.
    ''' </summary>
    Private Function CreateWhereSQLForFilteredAct(ByVal SelectedNode As TreeNode, Optional ByVal sFilterText As String = "") As String

        If SelectedNode Is Nothing Then Return ""
        Dim sWhere As String = ""
        Dim iNodeID As Integer = SelectedNode.Tag
        Select Case SelectedNode.ImageIndex
            Case modXpressEntry.TREEVIEW_NODE.Zone
                ' The root zone, with Tag -1, adds no zone condition, so activity for all zones is
                ' included.
                If iNodeID <> -1 Then
                    Dim sIDs As String = ""
                    Dim lstZones As New List(Of Integer)
                    GetListOfSubZones(SelectedNode, lstZones)

                    For Each i As Integer In lstZones
                        sIDs += i & ","
                    Next
                    sIDs = sIDs.TrimEnd(","c)
                    ' An activity row matches if either end_zone or z1 is the selected zone or one
                    ' of its sub-zones. Example: tags 5, 7 and 9 give "end_zone.id IN (5,7,9) OR
                    ' z1.id IN (5,7,9)".
                    sWhere = " WHERE (end_zone.id IN (" & sIDs & ") OR z1.id IN (" & sIDs & ")) "
                End If
            Case modXpressEntry.TREEVIEW_NODE.Door
                sWhere = " WHERE door.id=" & iNodeID & " "
            Case modXpressEntry.TREEVIEW_NODE.Reader
                sWhere = "WHERE reader.id=" & iNodeID & " "
        End Select
        If sFilterText <> "" Then
            Dim sfilter As String = GetActivitySQLFilterText(sFilterText)
            ' The check trims leading spaces first, because the reader clause has none while the
            ' zone and door clauses begin with a space.
            If Not sWhere.TrimStart(" "c).StartsWith("WHERE") Then
                sWhere = " WHERE " & sfilter
            Else
                sWhere = sWhere & " AND " & sfilter
            End If
        End If

        Return sWhere

    End Function


    ''' <summary>
    ''' Depth-first search for the first node whose Text equals SearchVal. When nothing matches, it
    ''' returns g_EquipmentTreeNode rather than Nothing, so callers get a node in every case.
    ''' </summary>
    Public Function FindNode(ByVal ParentNode As TreeNode, ByVal SearchVal As String) As TreeNode
        'This function will recurse over the children of ParentNode
        Dim ChildNode As TreeNode
        Dim SearchedNode As TreeNode = g_EquipmentTreeNode
        If ParentNode.Text = SearchVal Then
            SearchedNode = ParentNode
        Else
            'This node is not the searched node
            'Search children to find any data
            For Each ChildNode In ParentNode.Nodes
                SearchedNode = (FindNode(ChildNode, SearchVal))
                ' A result whose text differs from the root's text counts as a hit. The search
                ' stops there, which returns the first match in depth-first order.
                If SearchedNode.Text <> g_EquipmentTreeNode.Text Then
                    Exit For
                End If
            Next
        End If
        Return SearchedNode
    End Function

    ''' <summary>
    ''' Same search as FindNode, except a node matches only when both its Tag and its ImageIndex
    ''' node type agree. When nothing matches, it also returns g_EquipmentTreeNode.
    ''' </summary>
    Public Function FindNodeByTypeAndTag(ByVal ParentNode As TreeNode, ByVal NodeType As TREEVIEW_NODE, ByVal SearchVal As String) As TreeNode
        'This function will recurse over the children of ParentNode
        Dim ChildNode As TreeNode
        Dim SearchedNode As TreeNode = g_EquipmentTreeNode
        If ParentNode.Tag = SearchVal AndAlso ParentNode.ImageIndex = NodeType Then
            SearchedNode = ParentNode
        Else
            'This node is not the searched node
            'Search children to find any data
            For Each ChildNode In ParentNode.Nodes
                SearchedNode = (FindNodeByTypeAndTag(ChildNode, NodeType, SearchVal))
                If SearchedNode.Text <> g_EquipmentTreeNode.Text Then
                    Exit For
                End If
            Next
        End If
        Return SearchedNode
    End Function

    Public Function FindHighlightedMainNode() As TreeNode
        'This function will be used to find a selected reader
        'The selected reader will be the only reader that has a background color of Highlight
        Try
            ' rootRecurseTN must be set before the recursion, because the helper returns it to
            ' mean "not found" and compares results with it. Any exception gives Nothing.
            rootRecurseTN = g_EquipmentTreeNode
            Return FindHighlightedNodeRecurse(g_EquipmentTreeNode)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the first node in depth-first order whose BackColor is MenuHighlight. When no node
    ''' in this subtree has it, the method returns rootRecurseTN, which must already be set.
    ''' </summary>
    Public Function FindHighlightedNodeRecurse(ByVal ParentNode As TreeNode) As TreeNode
        'This function will recurse over the children of ParentNode
        Dim ChildNode As TreeNode
        Dim SearchedReaderNode As TreeNode = Nothing
        If ParentNode.BackColor = System.Drawing.Color.FromKnownColor(KnownColor.MenuHighlight) Then
            SearchedReaderNode = ParentNode
        Else
            'This node is not the searched node
            'Search children to find any data
            For Each ChildNode In ParentNode.Nodes
                SearchedReaderNode = (FindHighlightedNodeRecurse(ChildNode))
                If SearchedReaderNode.Text <> rootRecurseTN.Text Then
                    Return SearchedReaderNode
                End If
            Next

            SearchedReaderNode = rootRecurseTN
        End If
        Return SearchedReaderNode
    End Function


    ''' <summary>
    ''' Returns the sibling index of the first node whose Text matches. This is its position among
    ''' its parent's children, not a position in the whole tree. It returns -1 when no node matches.
    ''' </summary>
    Public Function FindNodeIndex(ByVal ParentNode As TreeNode, ByVal SearchVal As String) As Integer
        'This function will recurse over the children of ParentNode
        Dim ChildNode As TreeNode
        Dim SearchedIndex As Integer = -1
        If ParentNode.Text = SearchVal Then
            SearchedIndex = ParentNode.Index
        Else
            'This node is not the searched node
            'Search children to find any data
            For Each ChildNode In ParentNode.Nodes
                SearchedIndex = (FindNodeIndex(ChildNode, SearchVal))
                If SearchedIndex <> -1 Then
                    Exit For
                End If
            Next
        End If
        Return SearchedIndex
    End Function


    Delegate Sub ReloadActivityTreeViewDelegate()
    ''' <summary>
    ''' Uses BeginInvoke, so a caller on another thread queues the reload and returns without
    ''' waiting for the tree to load.
    ''' </summary>
    Public Sub ReloadActivityTreeView()
        If Me.InvokeRequired Then
            Dim ent As New ReloadActivityTreeViewDelegate(AddressOf ReloadActivityTreeView)
            Me.BeginInvoke(ent)
            Exit Sub
        End If

        LoadActivityTreeView()
    End Sub

#End Region

End Class
