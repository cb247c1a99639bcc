' The designer part of the main window: creates the controls that the frmMain pieces declare or use, and wires
' the handlers that carry no Handles clause to their controls' events.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMain

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend WithEvents ilsFilteredAct As System.Windows.Forms.ImageList
    Friend WithEvents tmrCheckin As System.Windows.Forms.Timer
    Friend WithEvents tmrUpdateDisplay As System.Windows.Forms.Timer
    Friend WithEvents ContextMenuStripExitUser As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EditUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuTrvZones As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSendAllOutside As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsFilterOff As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents contextMenuItemClearFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextMenuItemFlipDirection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportDataAsCSVToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportDataAsCSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetVisibleColumnsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsMessages As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MarkAcknowledgedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkUnacknowledgedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemDeleteMessage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMenuIcons As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManualEnterExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddHandheldWizardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckHandheldDatabaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TestWiegandToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLogin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEntryExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMuster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTextMissingUsers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IndexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsReaderStatuses As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblActivityQueueCount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tabMessages As System.Windows.Forms.TabPage
    Friend WithEvents btnRefreshTreeView As System.Windows.Forms.Button
    Friend WithEvents grbFilteredSettings As System.Windows.Forms.GroupBox
    Friend WithEvents flpFilteredSettings As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cboFilteredTimeFilter As System.Windows.Forms.ComboBox
    Friend WithEvents txtFilteredMaxRecords As System.Windows.Forms.TextBox
    Friend WithEvents btnFilteredSettingsSave As System.Windows.Forms.Button
    Friend WithEvents btnFilteredSettingsCancel As System.Windows.Forms.Button
    Friend WithEvents dgvFilteredAct As System.Windows.Forms.DataGridView
    Friend WithEvents lsvFilteredAct As System.Windows.Forms.ListView
    Friend WithEvents flpFilteredBar As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents txtFilterText As System.Windows.Forms.TextBox
    Friend WithEvents btnFilterOn As System.Windows.Forms.Button
    Friend WithEvents btnFilterClear As System.Windows.Forms.Button
    Friend WithEvents lblFilterOn As System.Windows.Forms.Label
    Friend WithEvents btnFilteredSettings As System.Windows.Forms.Button
    Friend WithEvents btnRefreshEntryExit As System.Windows.Forms.Button
    Friend WithEvents btnPrintCurrentOccupancy As System.Windows.Forms.Button
    Friend WithEvents grbRecentSettings As System.Windows.Forms.GroupBox
    Friend WithEvents flpRecentSettings As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cboRecentFilterTime As System.Windows.Forms.ComboBox
    Friend WithEvents txtRecentMaxRecords As System.Windows.Forms.TextBox
    Friend WithEvents btnRecentFilterSave As System.Windows.Forms.Button
    Friend WithEvents btnRecentFilterCancel As System.Windows.Forms.Button
    Friend WithEvents flpRecentBar As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblRecentAct As System.Windows.Forms.Label
    Friend WithEvents chkShowImagesRecentAct As System.Windows.Forms.CheckBox
    Friend WithEvents btnRecentSettings As System.Windows.Forms.Button
    Friend WithEvents btnExitEntryActivityRefresh As System.Windows.Forms.Button
    Friend WithEvents cboAHMaxRecords As System.Windows.Forms.ComboBox
    Friend WithEvents btnHistorySearch As System.Windows.Forms.Button
    Friend WithEvents btnPrintActivity As System.Windows.Forms.Button
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents flpMessageDetails As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents txtMsgType As System.Windows.Forms.TextBox
    Friend WithEvents txtMsgDate As System.Windows.Forms.TextBox
    Friend WithEvents txtMsgName As System.Windows.Forms.TextBox
    Friend WithEvents txtMsgHandheld As System.Windows.Forms.TextBox
    Friend WithEvents txtMsgDoor As System.Windows.Forms.TextBox
    Friend WithEvents txtMsgContent As System.Windows.Forms.TextBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents flpSendMessage As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents flpMessageType As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnSendCanned As System.Windows.Forms.Button
    Friend WithEvents btnAddFile As System.Windows.Forms.Button
    Friend WithEvents DockPanelMuster As WeifenLuo.WinFormsUI.Docking.DockPanel
    Friend WithEvents DockPanelEvents As WeifenLuo.WinFormsUI.Docking.DockPanel
    Friend WithEvents DockPanelQuestionnaire As WeifenLuo.WinFormsUI.Docking.DockPanel
    Friend WithEvents DockPanelAlarms As WeifenLuo.WinFormsUI.Docking.DockPanel
    Friend WithEvents DockPanelAddEdit As WeifenLuo.WinFormsUI.Docking.DockPanel
    Friend WithEvents btnPrintLastMusterReport As System.Windows.Forms.Button
    Friend WithEvents flpServerLogBar As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnSearchGo As System.Windows.Forms.Button
    Friend WithEvents btnSearchClr As System.Windows.Forms.Button
    Friend WithEvents lblNewActivity As System.Windows.Forms.Label
    Friend WithEvents colRecentUser As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRecentImage As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents colRecentTimestamp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRecentStartZone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRecentEndZone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRecentDoor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRecentReader As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRecentUserID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFilteredUser As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFilteredImage As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents colFilteredBadge As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFilteredCompany As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFilteredZone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFilteredTimeEntered As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFilteredTimeInZone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFilteredHidden As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFilteredUserID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMessageType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMessageContent As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMessageUser As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMessageReader As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMessageDoor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMessageTimestamp As System.Windows.Forms.DataGridViewTextBoxColumn
    ' The tree's node tooltip, made when the form is filled.
    Private NodeToolTip As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ttToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ilsFilteredAct = New System.Windows.Forms.ImageList(Me.components)
        Me.tmrCheckin = New System.Windows.Forms.Timer(Me.components)
        Me.tmrUpdateDisplay = New System.Windows.Forms.Timer(Me.components)
        Me.ServerLogsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ContextMenuStripExitUser = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExitUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EntryExitEditUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuTrvZones = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSendAllOutside = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsFilterOff = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.contextMenuItemClearFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsEditActivity = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.contextMenuItemDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.contextMenuItemRestore = New System.Windows.Forms.ToolStripMenuItem()
        Me.contextMenuItemFlipDirection = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportDataAsCSVToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsExportData = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExportDataAsCSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetVisibleColumnsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsMessages = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MarkAcknowledgedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkUnacknowledgedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemDeleteMessage = New System.Windows.Forms.ToolStripMenuItem()
        Me.tcMainTabs = New System.Windows.Forms.TabControl()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.HideManwayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HideOccupancyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMenuIcons = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManualEnterExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddHandheldWizardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckHandheldDatabaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestWiegandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLogin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEntryExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMuster = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTextMissingUsers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.IndexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tscboLanguage = New System.Windows.Forms.ToolStripComboBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tsServiceStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsSeparator1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsLblFull = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsLblPartial = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsLblActivitySync = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsLblOccupancySync = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslblOccupancy = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslblMessages = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsReaderStatuses = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblActivityQueueCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsbtnShowError = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tabMain = New System.Windows.Forms.TabPage()
        Me.tabActivityHistory = New System.Windows.Forms.TabPage()
        Me.tabMessages = New System.Windows.Forms.TabPage()
        Me.tabMuster = New System.Windows.Forms.TabPage()
        Me.tabEvents = New System.Windows.Forms.TabPage()
        Me.tabQuestionnaire = New System.Windows.Forms.TabPage()
        Me.tabAlarms = New System.Windows.Forms.TabPage()
        Me.tabEdit = New System.Windows.Forms.TabPage()
        Me.tabServerActivity = New System.Windows.Forms.TabPage()
        Me.SplConMain = New System.Windows.Forms.SplitContainer()
        Me.trvZonesDoors = New System.Windows.Forms.TreeView()
        Me.btnRefreshTreeView = New System.Windows.Forms.Button()
        Me.SplConMainFilterAndActivity = New System.Windows.Forms.SplitContainer()
        Me.grbFilteredSettings = New System.Windows.Forms.GroupBox()
        Me.flpFilteredSettings = New System.Windows.Forms.FlowLayoutPanel()
        Me.cboFilteredTimeFilter = New System.Windows.Forms.ComboBox()
        Me.txtFilteredMaxRecords = New System.Windows.Forms.TextBox()
        Me.btnFilteredSettingsSave = New System.Windows.Forms.Button()
        Me.btnFilteredSettingsCancel = New System.Windows.Forms.Button()
        Me.dgvFilteredAct = New System.Windows.Forms.DataGridView()
        Me.lsvFilteredAct = New System.Windows.Forms.ListView()
        Me.flpFilteredBar = New System.Windows.Forms.FlowLayoutPanel()
        Me.cboFilterView = New System.Windows.Forms.ComboBox()
        Me.txtFilterText = New System.Windows.Forms.TextBox()
        Me.btnFilterOn = New System.Windows.Forms.Button()
        Me.btnFilterClear = New System.Windows.Forms.Button()
        Me.lblFilterOn = New System.Windows.Forms.Label()
        Me.chkShowImagesFilteredAct = New System.Windows.Forms.CheckBox()
        Me.btnFilteredSettings = New System.Windows.Forms.Button()
        Me.btnRefreshEntryExit = New System.Windows.Forms.Button()
        Me.btnPrintCurrentOccupancy = New System.Windows.Forms.Button()
        Me.grbRecentSettings = New System.Windows.Forms.GroupBox()
        Me.flpRecentSettings = New System.Windows.Forms.FlowLayoutPanel()
        Me.cboRecentFilterTime = New System.Windows.Forms.ComboBox()
        Me.txtRecentMaxRecords = New System.Windows.Forms.TextBox()
        Me.btnRecentFilterSave = New System.Windows.Forms.Button()
        Me.btnRecentFilterCancel = New System.Windows.Forms.Button()
        Me.dgvRecentAct = New System.Windows.Forms.DataGridView()
        Me.flpRecentBar = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblRecentAct = New System.Windows.Forms.Label()
        Me.chkShowImagesRecentAct = New System.Windows.Forms.CheckBox()
        Me.btnRecentSettings = New System.Windows.Forms.Button()
        Me.btnExitEntryActivityRefresh = New System.Windows.Forms.Button()
        Me.dgvActHistory = New System.Windows.Forms.DataGridView()
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.pnlAHFilterDate = New System.Windows.Forms.FlowLayoutPanel()
        Me.chkDate = New System.Windows.Forms.CheckBox()
        Me.dtpAHFrom = New System.Windows.Forms.DateTimePicker()
        Me.dtpAHTo = New System.Windows.Forms.DateTimePicker()
        Me.pnlAHFilterCompany = New System.Windows.Forms.FlowLayoutPanel()
        Me.chkCompany = New System.Windows.Forms.CheckBox()
        Me.cboAHCompanies = New System.Windows.Forms.ComboBox()
        Me.pnlAHFilterUser = New System.Windows.Forms.FlowLayoutPanel()
        Me.chkUser = New System.Windows.Forms.CheckBox()
        Me.cboAHUsers = New System.Windows.Forms.ComboBox()
        Me.pnlAHFilterBadge = New System.Windows.Forms.FlowLayoutPanel()
        Me.chkBadgeNo = New System.Windows.Forms.CheckBox()
        Me.txtAHBadge = New System.Windows.Forms.TextBox()
        Me.pnlAHFilterZones = New System.Windows.Forms.FlowLayoutPanel()
        Me.chkZones = New System.Windows.Forms.CheckBox()
        Me.lstAHZones = New System.Windows.Forms.ListBox()
        Me.pnlAHFilterDoor = New System.Windows.Forms.FlowLayoutPanel()
        Me.chkDoor = New System.Windows.Forms.CheckBox()
        Me.cboAHDoors = New System.Windows.Forms.ComboBox()
        Me.pnlAHFilterReader = New System.Windows.Forms.FlowLayoutPanel()
        Me.chkReader = New System.Windows.Forms.CheckBox()
        Me.cboAHReaders = New System.Windows.Forms.ComboBox()
        Me.pnlAHFilterBadgeTypes = New System.Windows.Forms.FlowLayoutPanel()
        Me.chkAHBadgeTypes = New System.Windows.Forms.CheckBox()
        Me.cboAHBadgeTypes = New System.Windows.Forms.ComboBox()
        Me.chkAHPairedActivities = New System.Windows.Forms.CheckBox()
        Me.chkAHShowDeleted = New System.Windows.Forms.CheckBox()
        Me.cboAHMaxRecords = New System.Windows.Forms.ComboBox()
        Me.btnHistorySearch = New System.Windows.Forms.Button()
        Me.btnPrintActivity = New System.Windows.Forms.Button()
        Me.lblAHRecordCount = New System.Windows.Forms.Label()
        Me.lblAHNewRecords = New System.Windows.Forms.Label()
        Me.lblLoading = New System.Windows.Forms.Label()
        Me.dgvMessages = New System.Windows.Forms.DataGridView()
        Me.flpMessageDetails = New System.Windows.Forms.FlowLayoutPanel()
        Me.txtMsgType = New System.Windows.Forms.TextBox()
        Me.txtMsgDate = New System.Windows.Forms.TextBox()
        Me.txtMsgName = New System.Windows.Forms.TextBox()
        Me.txtMsgHandheld = New System.Windows.Forms.TextBox()
        Me.txtMsgDoor = New System.Windows.Forms.TextBox()
        Me.txtMsgContent = New System.Windows.Forms.TextBox()
        Me.btnAcknowledgeAllMessages = New System.Windows.Forms.Button()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.flpSendMessage = New System.Windows.Forms.FlowLayoutPanel()
        Me.clbMessageReaders = New System.Windows.Forms.CheckedListBox()
        Me.flpMessageType = New System.Windows.Forms.FlowLayoutPanel()
        Me.cboMessageType = New System.Windows.Forms.ComboBox()
        Me.lblCustomMessageHeader = New System.Windows.Forms.Label()
        Me.btnSendCanned = New System.Windows.Forms.Button()
        Me.pnlCustomMessage = New System.Windows.Forms.Panel()
        Me.txtMessage = New System.Windows.Forms.TextBox()
        Me.pnlMessageFileInfo = New System.Windows.Forms.FlowLayoutPanel()
        Me.cboMessageFileName = New System.Windows.Forms.ComboBox()
        Me.btnAddFile = New System.Windows.Forms.Button()
        Me.txtAdditionArguments = New System.Windows.Forms.TextBox()
        Me.pnlMessageOther = New System.Windows.Forms.Panel()
        Me.txtMessageOtherInfo = New System.Windows.Forms.TextBox()
        Me.pnlResendActivity = New System.Windows.Forms.FlowLayoutPanel()
        Me.dtpActStartDate = New System.Windows.Forms.DateTimePicker()
        Me.dtpActEndDate = New System.Windows.Forms.DateTimePicker()
        Me.DockPanelMuster = New WeifenLuo.WinFormsUI.Docking.DockPanel()
        Me.DockPanelEvents = New WeifenLuo.WinFormsUI.Docking.DockPanel()
        Me.DockPanelQuestionnaire = New WeifenLuo.WinFormsUI.Docking.DockPanel()
        Me.DockPanelAlarms = New WeifenLuo.WinFormsUI.Docking.DockPanel()
        Me.DockPanelAddEdit = New WeifenLuo.WinFormsUI.Docking.DockPanel()
        Me.btnPrintLastMusterReport = New System.Windows.Forms.Button()
        Me.dgvServerLog = New System.Windows.Forms.DataGridView()
        Me.rtbServerLogData = New System.Windows.Forms.RichTextBox()
        Me.bnRecords = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
        Me.flpServerLogBar = New System.Windows.Forms.FlowLayoutPanel()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.btnSearchGo = New System.Windows.Forms.Button()
        Me.btnSearchClr = New System.Windows.Forms.Button()
        Me.chkLogStartDate = New System.Windows.Forms.CheckBox()
        Me.dtpLogDateStart = New System.Windows.Forms.DateTimePicker()
        Me.chkLogEndDate = New System.Windows.Forms.CheckBox()
        Me.dtpLogDateEnd = New System.Windows.Forms.DateTimePicker()
        Me.nudLogContext = New System.Windows.Forms.NumericUpDown()
        Me.lblNewActivity = New System.Windows.Forms.Label()
        Me.lblNoResults = New System.Windows.Forms.Label()
        Me.filterStatusLabel = New System.Windows.Forms.Label()
        Me.colRecentUser = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRecentImage = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colRecentTimestamp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRecentStartZone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRecentEndZone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRecentDoor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRecentReader = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Granted = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRecentUserID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFilteredUser = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFilteredImage = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colFilteredBadge = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFilteredCompany = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFilteredZone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFilteredTimeEntered = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFilteredTimeInZone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFilteredHidden = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFilteredUserID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMessageType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMessageContent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMessageUser = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMessageReader = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMessageDoor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMessageTimestamp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colServerLogTimestamp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colServerLogType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colServerLogSource = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tcMainTabs.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tabActivityHistory.SuspendLayout()
        Me.tabMessages.SuspendLayout()
        Me.tabMuster.SuspendLayout()
        Me.tabEvents.SuspendLayout()
        Me.tabQuestionnaire.SuspendLayout()
        Me.tabAlarms.SuspendLayout()
        Me.tabEdit.SuspendLayout()
        Me.tabServerActivity.SuspendLayout()
        Me.SplConMain.SuspendLayout()
        Me.SplConMainFilterAndActivity.SuspendLayout()
        Me.grbFilteredSettings.SuspendLayout()
        Me.flpFilteredSettings.SuspendLayout()
        Me.flpFilteredBar.SuspendLayout()
        Me.grbRecentSettings.SuspendLayout()
        Me.flpRecentSettings.SuspendLayout()
        Me.flpRecentBar.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.pnlAHFilterDate.SuspendLayout()
        Me.pnlAHFilterCompany.SuspendLayout()
        Me.pnlAHFilterUser.SuspendLayout()
        Me.pnlAHFilterBadge.SuspendLayout()
        Me.pnlAHFilterZones.SuspendLayout()
        Me.pnlAHFilterDoor.SuspendLayout()
        Me.pnlAHFilterReader.SuspendLayout()
        Me.pnlAHFilterBadgeTypes.SuspendLayout()
        Me.flpMessageDetails.SuspendLayout()
        Me.flpSendMessage.SuspendLayout()
        Me.flpMessageType.SuspendLayout()
        Me.pnlCustomMessage.SuspendLayout()
        Me.pnlMessageFileInfo.SuspendLayout()
        Me.pnlMessageOther.SuspendLayout()
        Me.pnlResendActivity.SuspendLayout()
        Me.bnRecords.SuspendLayout()
        Me.flpServerLogBar.SuspendLayout()
        Me.SuspendLayout()
        '
        ' ttToolTip
        '
        '
        ' ilsFilteredAct
        '
        Me.ilsFilteredAct.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ilsFilteredAct.ImageSize = New System.Drawing.Size(48, 48)
        '
        ' tmrCheckin
        '
        Me.tmrCheckin.Interval = 60000
        '
        ' tmrUpdateDisplay
        '
        Me.tmrUpdateDisplay.Interval = 1000
        '
        ' ServerLogsBindingSource
        '
        '
        ' ContextMenuStripExitUser
        '
        Me.ContextMenuStripExitUser.Name = "ContextMenuStripExitUser"
        '
        ' ExitUserToolStripMenuItem
        '
        Me.ExitUserToolStripMenuItem.Name = "ExitUserToolStripMenuItem"
        Me.ExitUserToolStripMenuItem.Text = "Exit User"
        Me.ContextMenuStripExitUser.Items.Add(Me.ExitUserToolStripMenuItem)
        '
        ' EntryExitEditUserToolStripMenuItem
        '
        Me.EntryExitEditUserToolStripMenuItem.Name = "EntryExitEditUserToolStripMenuItem"
        Me.EntryExitEditUserToolStripMenuItem.Text = "Edit User"
        Me.ContextMenuStripExitUser.Items.Add(Me.EntryExitEditUserToolStripMenuItem)
        '
        ' EditUserToolStripMenuItem
        '
        Me.EditUserToolStripMenuItem.Name = "EditUserToolStripMenuItem"
        Me.EditUserToolStripMenuItem.Text = "Edit User"
        Me.ContextMenuStripExitUser.Items.Add(Me.EditUserToolStripMenuItem)
        '
        ' cmnuTrvZones
        '
        Me.cmnuTrvZones.Name = "cmnuTrvZones"
        '
        ' mnuSendAllOutside
        '
        Me.mnuSendAllOutside.Name = "mnuSendAllOutside"
        Me.mnuSendAllOutside.Text = "Send All Outside"
        Me.cmnuTrvZones.Items.Add(Me.mnuSendAllOutside)
        '
        ' cmsFilterOff
        '
        Me.cmsFilterOff.Name = "cmsFilterOff"
        '
        ' contextMenuItemClearFilter
        '
        Me.contextMenuItemClearFilter.Name = "contextMenuItemClearFilter"
        Me.contextMenuItemClearFilter.Text = "Clear Filter"
        Me.cmsFilterOff.Items.Add(Me.contextMenuItemClearFilter)
        '
        ' cmsEditActivity
        '
        Me.cmsEditActivity.Name = "cmsEditActivity"
        '
        ' contextMenuItemDelete
        '
        Me.contextMenuItemDelete.Name = "contextMenuItemDelete"
        Me.contextMenuItemDelete.Text = "Delete"
        Me.cmsEditActivity.Items.Add(Me.contextMenuItemDelete)
        '
        ' contextMenuItemRestore
        '
        Me.contextMenuItemRestore.Name = "contextMenuItemRestore"
        Me.contextMenuItemRestore.Text = "Restore"
        Me.cmsEditActivity.Items.Add(Me.contextMenuItemRestore)
        '
        ' contextMenuItemFlipDirection
        '
        Me.contextMenuItemFlipDirection.Name = "contextMenuItemFlipDirection"
        Me.contextMenuItemFlipDirection.Text = "Flip Direction"
        Me.cmsEditActivity.Items.Add(Me.contextMenuItemFlipDirection)
        '
        ' ExportDataAsCSVToolStripMenuItem1
        '
        Me.ExportDataAsCSVToolStripMenuItem1.Name = "ExportDataAsCSVToolStripMenuItem1"
        Me.ExportDataAsCSVToolStripMenuItem1.Text = "Export Data as CSV"
        Me.cmsEditActivity.Items.Add(Me.ExportDataAsCSVToolStripMenuItem1)
        '
        ' cmsExportData
        '
        Me.cmsExportData.Name = "cmsExportData"
        '
        ' ExportDataAsCSVToolStripMenuItem
        '
        Me.ExportDataAsCSVToolStripMenuItem.Name = "ExportDataAsCSVToolStripMenuItem"
        Me.ExportDataAsCSVToolStripMenuItem.Text = "Export Data as CSV"
        Me.cmsExportData.Items.Add(Me.ExportDataAsCSVToolStripMenuItem)
        '
        ' SetVisibleColumnsToolStripMenuItem
        '
        Me.SetVisibleColumnsToolStripMenuItem.Name = "SetVisibleColumnsToolStripMenuItem"
        Me.SetVisibleColumnsToolStripMenuItem.Text = "Set Visible Columns"
        Me.cmsExportData.Items.Add(Me.SetVisibleColumnsToolStripMenuItem)
        '
        ' cmsMessages
        '
        Me.cmsMessages.Name = "cmsMessages"
        '
        ' MarkAcknowledgedToolStripMenuItem
        '
        Me.MarkAcknowledgedToolStripMenuItem.Name = "MarkAcknowledgedToolStripMenuItem"
        Me.MarkAcknowledgedToolStripMenuItem.Text = "Mark Acknowledged"
        Me.cmsMessages.Items.Add(Me.MarkAcknowledgedToolStripMenuItem)
        '
        ' MarkUnacknowledgedToolStripMenuItem
        '
        Me.MarkUnacknowledgedToolStripMenuItem.Name = "MarkUnacknowledgedToolStripMenuItem"
        Me.MarkUnacknowledgedToolStripMenuItem.Text = "Mark Unacknowledged"
        Me.cmsMessages.Items.Add(Me.MarkUnacknowledgedToolStripMenuItem)
        '
        ' ToolStripMenuItemDeleteMessage
        '
        Me.ToolStripMenuItemDeleteMessage.Name = "ToolStripMenuItemDeleteMessage"
        Me.ToolStripMenuItemDeleteMessage.Text = "Delete"
        Me.cmsMessages.Items.Add(Me.ToolStripMenuItemDeleteMessage)
        '
        ' tcMainTabs
        '
        Me.tcMainTabs.Name = "tcMainTabs"
        Me.tcMainTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Controls.Add(Me.tcMainTabs)
        '
        ' MenuStrip1
        '
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.Controls.Add(Me.MenuStrip1)
        '
        ' mnuFile
        '
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "File"
        Me.MenuStrip1.Items.Add(Me.mnuFile)
        '
        ' SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Text = "Settings"
        Me.mnuFile.DropDownItems.Add(Me.SettingsToolStripMenuItem)
        '
        ' ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Text = "Exit"
        Me.mnuFile.DropDownItems.Add(Me.ExitToolStripMenuItem)
        '
        ' mnuView
        '
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Text = "View"
        Me.MenuStrip1.Items.Add(Me.mnuView)
        '
        ' HideManwayToolStripMenuItem
        '
        Me.HideManwayToolStripMenuItem.Name = "HideManwayToolStripMenuItem"
        Me.HideManwayToolStripMenuItem.Text = "Hide Zones / Doors"
        Me.HideManwayToolStripMenuItem.CheckOnClick = True
        Me.mnuView.DropDownItems.Add(Me.HideManwayToolStripMenuItem)
        '
        ' HideOccupancyToolStripMenuItem
        '
        Me.HideOccupancyToolStripMenuItem.Name = "HideOccupancyToolStripMenuItem"
        Me.HideOccupancyToolStripMenuItem.Text = "Hide Occupancy"
        Me.HideOccupancyToolStripMenuItem.CheckOnClick = True
        Me.mnuView.DropDownItems.Add(Me.HideOccupancyToolStripMenuItem)
        '
        ' mnuMenuIcons
        '
        Me.mnuMenuIcons.Name = "mnuMenuIcons"
        Me.mnuMenuIcons.Text = "Menu Icons"
        Me.mnuView.DropDownItems.Add(Me.mnuMenuIcons)
        '
        ' mnuTools
        '
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Text = "Tools"
        Me.MenuStrip1.Items.Add(Me.mnuTools)
        '
        ' ManualEnterExitToolStripMenuItem
        '
        Me.ManualEnterExitToolStripMenuItem.Name = "ManualEnterExitToolStripMenuItem"
        Me.ManualEnterExitToolStripMenuItem.Text = "Manual Enter / Exit"
        Me.mnuTools.DropDownItems.Add(Me.ManualEnterExitToolStripMenuItem)
        '
        ' AddHandheldWizardToolStripMenuItem
        '
        Me.AddHandheldWizardToolStripMenuItem.Name = "AddHandheldWizardToolStripMenuItem"
        Me.AddHandheldWizardToolStripMenuItem.Text = "Add Handheld Wizard"
        Me.mnuTools.DropDownItems.Add(Me.AddHandheldWizardToolStripMenuItem)
        '
        ' CheckHandheldDatabaseToolStripMenuItem
        '
        Me.CheckHandheldDatabaseToolStripMenuItem.Name = "CheckHandheldDatabaseToolStripMenuItem"
        Me.CheckHandheldDatabaseToolStripMenuItem.Text = "Check Handheld Database"
        Me.mnuTools.DropDownItems.Add(Me.CheckHandheldDatabaseToolStripMenuItem)
        '
        ' TestWiegandToolStripMenuItem
        '
        Me.TestWiegandToolStripMenuItem.Name = "TestWiegandToolStripMenuItem"
        Me.TestWiegandToolStripMenuItem.Text = "Test Wiegand"
        Me.mnuTools.DropDownItems.Add(Me.TestWiegandToolStripMenuItem)
        '
        ' mnuLogin
        '
        Me.mnuLogin.Name = "mnuLogin"
        Me.mnuLogin.Text = "Login"
        Me.MenuStrip1.Items.Add(Me.mnuLogin)
        '
        ' mnuEntryExit
        '
        Me.mnuEntryExit.Name = "mnuEntryExit"
        Me.mnuEntryExit.Text = "Entry / Exit"
        Me.MenuStrip1.Items.Add(Me.mnuEntryExit)
        '
        ' mnuMuster
        '
        Me.mnuMuster.Name = "mnuMuster"
        Me.mnuMuster.Text = "Muster"
        Me.MenuStrip1.Items.Add(Me.mnuMuster)
        '
        ' mnuTextMissingUsers
        '
        Me.mnuTextMissingUsers.Name = "mnuTextMissingUsers"
        Me.mnuTextMissingUsers.Text = "Text Missing Users"
        Me.MenuStrip1.Items.Add(Me.mnuTextMissingUsers)
        '
        ' mnuHelp
        '
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Text = "Help"
        Me.MenuStrip1.Items.Add(Me.mnuHelp)
        '
        ' IndexToolStripMenuItem
        '
        Me.IndexToolStripMenuItem.Name = "IndexToolStripMenuItem"
        Me.IndexToolStripMenuItem.Text = "Index"
        Me.mnuHelp.DropDownItems.Add(Me.IndexToolStripMenuItem)
        '
        ' AboutToolStripMenuItem1
        '
        Me.AboutToolStripMenuItem1.Name = "AboutToolStripMenuItem1"
        Me.AboutToolStripMenuItem1.Text = "About"
        Me.mnuHelp.DropDownItems.Add(Me.AboutToolStripMenuItem1)
        '
        ' tscboLanguage
        '
        Me.tscboLanguage.Name = "tscboLanguage"
        Me.tscboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MenuStrip1.Items.Add(Me.tscboLanguage)
        '
        ' StatusStrip1
        '
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.Controls.Add(Me.StatusStrip1)
        '
        ' tsServiceStatus
        '
        Me.tsServiceStatus.Name = "tsServiceStatus"
        Me.tsServiceStatus.Text = "Service"
        Me.StatusStrip1.Items.Add(Me.tsServiceStatus)
        '
        ' tsSeparator1
        '
        Me.tsSeparator1.Name = "tsSeparator1"
        Me.tsSeparator1.Text = "|"
        Me.StatusStrip1.Items.Add(Me.tsSeparator1)
        '
        ' tsLblFull
        '
        Me.tsLblFull.Name = "tsLblFull"
        Me.tsLblFull.Text = "Full"
        Me.tsLblFull.DoubleClickEnabled = True
        Me.StatusStrip1.Items.Add(Me.tsLblFull)
        '
        ' tsLblPartial
        '
        Me.tsLblPartial.Name = "tsLblPartial"
        Me.tsLblPartial.Text = "Partial"
        Me.tsLblPartial.DoubleClickEnabled = True
        Me.StatusStrip1.Items.Add(Me.tsLblPartial)
        '
        ' tsLblActivitySync
        '
        Me.tsLblActivitySync.Name = "tsLblActivitySync"
        Me.tsLblActivitySync.Text = "Activity"
        Me.tsLblActivitySync.DoubleClickEnabled = True
        Me.StatusStrip1.Items.Add(Me.tsLblActivitySync)
        '
        ' tsLblOccupancySync
        '
        Me.tsLblOccupancySync.Name = "tsLblOccupancySync"
        Me.tsLblOccupancySync.Text = "Occupancy"
        Me.tsLblOccupancySync.DoubleClickEnabled = True
        Me.StatusStrip1.Items.Add(Me.tsLblOccupancySync)
        '
        ' tslblOccupancy
        '
        Me.tslblOccupancy.Name = "tslblOccupancy"
        Me.StatusStrip1.Items.Add(Me.tslblOccupancy)
        '
        ' tslblMessages
        '
        Me.tslblMessages.Name = "tslblMessages"
        Me.StatusStrip1.Items.Add(Me.tslblMessages)
        '
        ' tsReaderStatuses
        '
        Me.tsReaderStatuses.Name = "tsReaderStatuses"
        Me.tsReaderStatuses.Text = "Readers"
        Me.StatusStrip1.Items.Add(Me.tsReaderStatuses)
        '
        ' lblActivityQueueCount
        '
        Me.lblActivityQueueCount.Name = "lblActivityQueueCount"
        Me.lblActivityQueueCount.Text = "0"
        Me.StatusStrip1.Items.Add(Me.lblActivityQueueCount)
        '
        ' tsbtnShowError
        '
        Me.tsbtnShowError.Name = "tsbtnShowError"
        Me.tsbtnShowError.Text = "Error"
        Me.StatusStrip1.Items.Add(Me.tsbtnShowError)
        '
        ' tabMain
        '
        Me.tabMain.Name = "tabMain"
        Me.tabMain.Text = "Entry / Exit"
        Me.tcMainTabs.TabPages.Add(Me.tabMain)
        '
        ' tabActivityHistory
        '
        Me.tabActivityHistory.Name = "tabActivityHistory"
        Me.tabActivityHistory.Text = "Activity History"
        Me.tcMainTabs.TabPages.Add(Me.tabActivityHistory)
        '
        ' tabMessages
        '
        Me.tabMessages.Name = "tabMessages"
        Me.tabMessages.Text = "Messages"
        Me.tcMainTabs.TabPages.Add(Me.tabMessages)
        '
        ' tabMuster
        '
        Me.tabMuster.Name = "tabMuster"
        Me.tabMuster.Text = "Muster"
        Me.tcMainTabs.TabPages.Add(Me.tabMuster)
        '
        ' tabEvents
        '
        Me.tabEvents.Name = "tabEvents"
        Me.tabEvents.Text = "Events"
        Me.tcMainTabs.TabPages.Add(Me.tabEvents)
        '
        ' tabQuestionnaire
        '
        Me.tabQuestionnaire.Name = "tabQuestionnaire"
        Me.tabQuestionnaire.Text = "Questionnaire"
        Me.tcMainTabs.TabPages.Add(Me.tabQuestionnaire)
        '
        ' tabAlarms
        '
        Me.tabAlarms.Name = "tabAlarms"
        Me.tabAlarms.Text = "Alarms"
        Me.tcMainTabs.TabPages.Add(Me.tabAlarms)
        '
        ' tabEdit
        '
        Me.tabEdit.Name = "tabEdit"
        Me.tabEdit.Text = "Add / Edit"
        Me.tcMainTabs.TabPages.Add(Me.tabEdit)
        '
        ' tabServerActivity
        '
        Me.tabServerActivity.Name = "tabServerActivity"
        Me.tabServerActivity.Text = "Server Log"
        Me.tcMainTabs.TabPages.Add(Me.tabServerActivity)
        '
        ' SplConMain
        '
        Me.SplConMain.Name = "SplConMain"
        Me.SplConMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMain.Controls.Add(Me.SplConMain)
        '
        ' trvZonesDoors
        '
        Me.trvZonesDoors.Name = "trvZonesDoors"
        Me.trvZonesDoors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvZonesDoors.HideSelection = False
        Me.trvZonesDoors.ShowNodeToolTips = True
        Me.SplConMain.Panel1.Controls.Add(Me.trvZonesDoors)
        '
        ' btnRefreshTreeView
        '
        Me.btnRefreshTreeView.Name = "btnRefreshTreeView"
        Me.btnRefreshTreeView.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnRefreshTreeView.Text = "Refresh"
        Me.btnRefreshTreeView.Visible = False
        Me.SplConMain.Panel1.Controls.Add(Me.btnRefreshTreeView)
        '
        ' SplConMainFilterAndActivity
        '
        Me.SplConMainFilterAndActivity.Name = "SplConMainFilterAndActivity"
        Me.SplConMainFilterAndActivity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplConMainFilterAndActivity.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplConMain.Panel2.Controls.Add(Me.SplConMainFilterAndActivity)
        '
        ' grbFilteredSettings
        '
        Me.grbFilteredSettings.Name = "grbFilteredSettings"
        Me.grbFilteredSettings.Text = "Settings"
        Me.grbFilteredSettings.Location = New System.Drawing.Point(8, 36)
        Me.grbFilteredSettings.Size = New System.Drawing.Size(300, 90)
        Me.grbFilteredSettings.Visible = False
        Me.SplConMainFilterAndActivity.Panel1.Controls.Add(Me.grbFilteredSettings)
        '
        ' flpFilteredSettings
        '
        Me.flpFilteredSettings.Name = "flpFilteredSettings"
        Me.flpFilteredSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grbFilteredSettings.Controls.Add(Me.flpFilteredSettings)
        '
        ' cboFilteredTimeFilter
        '
        Me.cboFilteredTimeFilter.Name = "cboFilteredTimeFilter"
        Me.cboFilteredTimeFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFilteredTimeFilter.Items.AddRange(New Object() {"5 Minutes", "15 Minutes", "Hour", "4 Hours", "12 Hours", "Day", "7 Days"})
        Me.flpFilteredSettings.Controls.Add(Me.cboFilteredTimeFilter)
        '
        ' txtFilteredMaxRecords
        '
        Me.txtFilteredMaxRecords.Name = "txtFilteredMaxRecords"
        Me.flpFilteredSettings.Controls.Add(Me.txtFilteredMaxRecords)
        '
        ' btnFilteredSettingsSave
        '
        Me.btnFilteredSettingsSave.Name = "btnFilteredSettingsSave"
        Me.btnFilteredSettingsSave.Text = "Save"
        Me.flpFilteredSettings.Controls.Add(Me.btnFilteredSettingsSave)
        '
        ' btnFilteredSettingsCancel
        '
        Me.btnFilteredSettingsCancel.Name = "btnFilteredSettingsCancel"
        Me.btnFilteredSettingsCancel.Text = "Cancel"
        Me.flpFilteredSettings.Controls.Add(Me.btnFilteredSettingsCancel)
        '
        ' dgvFilteredAct
        '
        Me.dgvFilteredAct.Name = "dgvFilteredAct"
        Me.dgvFilteredAct.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFilteredAct.AllowUserToAddRows = False
        Me.dgvFilteredAct.ReadOnly = True
        Me.dgvFilteredAct.RowHeadersVisible = False
        Me.dgvFilteredAct.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SplConMainFilterAndActivity.Panel1.Controls.Add(Me.dgvFilteredAct)
        '
        ' lsvFilteredAct
        '
        Me.lsvFilteredAct.Name = "lsvFilteredAct"
        Me.lsvFilteredAct.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvFilteredAct.LargeImageList = Me.ilsFilteredAct
        Me.lsvFilteredAct.Visible = False
        Me.SplConMainFilterAndActivity.Panel1.Controls.Add(Me.lsvFilteredAct)
        '
        ' flpFilteredBar
        '
        Me.flpFilteredBar.Name = "flpFilteredBar"
        Me.flpFilteredBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.flpFilteredBar.AutoSize = True
        Me.SplConMainFilterAndActivity.Panel1.Controls.Add(Me.flpFilteredBar)
        '
        ' cboFilterView
        '
        Me.cboFilterView.Name = "cboFilterView"
        Me.cboFilterView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFilterView.Items.AddRange(New Object() {"Occupancy", "Activity"})
        Me.flpFilteredBar.Controls.Add(Me.cboFilterView)
        '
        ' txtFilterText
        '
        Me.txtFilterText.Name = "txtFilterText"
        Me.flpFilteredBar.Controls.Add(Me.txtFilterText)
        '
        ' btnFilterOn
        '
        Me.btnFilterOn.Name = "btnFilterOn"
        Me.btnFilterOn.Text = "Filter"
        Me.flpFilteredBar.Controls.Add(Me.btnFilterOn)
        '
        ' btnFilterClear
        '
        Me.btnFilterClear.Name = "btnFilterClear"
        Me.btnFilterClear.Text = "Clear"
        Me.flpFilteredBar.Controls.Add(Me.btnFilterClear)
        '
        ' lblFilterOn
        '
        Me.lblFilterOn.Name = "lblFilterOn"
        Me.lblFilterOn.AutoSize = True
        Me.lblFilterOn.Visible = False
        Me.flpFilteredBar.Controls.Add(Me.lblFilterOn)
        '
        ' chkShowImagesFilteredAct
        '
        Me.chkShowImagesFilteredAct.Name = "chkShowImagesFilteredAct"
        Me.chkShowImagesFilteredAct.Text = "Images"
        Me.chkShowImagesFilteredAct.AutoSize = True
        Me.flpFilteredBar.Controls.Add(Me.chkShowImagesFilteredAct)
        '
        ' btnFilteredSettings
        '
        Me.btnFilteredSettings.Name = "btnFilteredSettings"
        Me.btnFilteredSettings.Text = "Settings"
        Me.flpFilteredBar.Controls.Add(Me.btnFilteredSettings)
        '
        ' btnRefreshEntryExit
        '
        Me.btnRefreshEntryExit.Name = "btnRefreshEntryExit"
        Me.btnRefreshEntryExit.Text = "Refresh"
        Me.flpFilteredBar.Controls.Add(Me.btnRefreshEntryExit)
        '
        ' btnPrintCurrentOccupancy
        '
        Me.btnPrintCurrentOccupancy.Name = "btnPrintCurrentOccupancy"
        Me.btnPrintCurrentOccupancy.Text = "Print"
        Me.flpFilteredBar.Controls.Add(Me.btnPrintCurrentOccupancy)
        '
        ' grbRecentSettings
        '
        Me.grbRecentSettings.Name = "grbRecentSettings"
        Me.grbRecentSettings.Text = "Settings"
        Me.grbRecentSettings.Location = New System.Drawing.Point(8, 36)
        Me.grbRecentSettings.Size = New System.Drawing.Size(300, 90)
        Me.grbRecentSettings.Visible = False
        Me.SplConMainFilterAndActivity.Panel2.Controls.Add(Me.grbRecentSettings)
        '
        ' flpRecentSettings
        '
        Me.flpRecentSettings.Name = "flpRecentSettings"
        Me.flpRecentSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grbRecentSettings.Controls.Add(Me.flpRecentSettings)
        '
        ' cboRecentFilterTime
        '
        Me.cboRecentFilterTime.Name = "cboRecentFilterTime"
        Me.cboRecentFilterTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRecentFilterTime.Items.AddRange(New Object() {"5 Minutes", "15 Minutes", "Hour", "4 Hours", "12 Hours", "Day", "7 Days"})
        Me.flpRecentSettings.Controls.Add(Me.cboRecentFilterTime)
        '
        ' txtRecentMaxRecords
        '
        Me.txtRecentMaxRecords.Name = "txtRecentMaxRecords"
        Me.flpRecentSettings.Controls.Add(Me.txtRecentMaxRecords)
        '
        ' btnRecentFilterSave
        '
        Me.btnRecentFilterSave.Name = "btnRecentFilterSave"
        Me.btnRecentFilterSave.Text = "Save"
        Me.flpRecentSettings.Controls.Add(Me.btnRecentFilterSave)
        '
        ' btnRecentFilterCancel
        '
        Me.btnRecentFilterCancel.Name = "btnRecentFilterCancel"
        Me.btnRecentFilterCancel.Text = "Cancel"
        Me.flpRecentSettings.Controls.Add(Me.btnRecentFilterCancel)
        '
        ' dgvRecentAct
        '
        Me.dgvRecentAct.Name = "dgvRecentAct"
        Me.dgvRecentAct.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvRecentAct.AllowUserToAddRows = False
        Me.dgvRecentAct.ReadOnly = True
        Me.dgvRecentAct.RowHeadersVisible = False
        Me.dgvRecentAct.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SplConMainFilterAndActivity.Panel2.Controls.Add(Me.dgvRecentAct)
        '
        ' flpRecentBar
        '
        Me.flpRecentBar.Name = "flpRecentBar"
        Me.flpRecentBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.flpRecentBar.AutoSize = True
        Me.SplConMainFilterAndActivity.Panel2.Controls.Add(Me.flpRecentBar)
        '
        ' lblRecentAct
        '
        Me.lblRecentAct.Name = "lblRecentAct"
        Me.lblRecentAct.AutoSize = True
        Me.flpRecentBar.Controls.Add(Me.lblRecentAct)
        '
        ' chkShowImagesRecentAct
        '
        Me.chkShowImagesRecentAct.Name = "chkShowImagesRecentAct"
        Me.chkShowImagesRecentAct.Text = "Images"
        Me.chkShowImagesRecentAct.AutoSize = True
        Me.flpRecentBar.Controls.Add(Me.chkShowImagesRecentAct)
        '
        ' btnRecentSettings
        '
        Me.btnRecentSettings.Name = "btnRecentSettings"
        Me.btnRecentSettings.Text = "Settings"
        Me.flpRecentBar.Controls.Add(Me.btnRecentSettings)
        '
        ' btnExitEntryActivityRefresh
        '
        Me.btnExitEntryActivityRefresh.Name = "btnExitEntryActivityRefresh"
        Me.btnExitEntryActivityRefresh.Text = "Refresh"
        Me.flpRecentBar.Controls.Add(Me.btnExitEntryActivityRefresh)
        '
        ' dgvActHistory
        '
        Me.dgvActHistory.Name = "dgvActHistory"
        Me.dgvActHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvActHistory.AllowUserToAddRows = False
        Me.dgvActHistory.ReadOnly = True
        Me.dgvActHistory.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.tabActivityHistory.Controls.Add(Me.dgvActHistory)
        '
        ' FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.FlowLayoutPanel2.AutoSize = True
        Me.tabActivityHistory.Controls.Add(Me.FlowLayoutPanel2)
        '
        ' pnlAHFilterDate
        '
        Me.pnlAHFilterDate.Name = "pnlAHFilterDate"
        Me.pnlAHFilterDate.Size = New System.Drawing.Size(210, 100)
        Me.FlowLayoutPanel2.Controls.Add(Me.pnlAHFilterDate)
        '
        ' chkDate
        '
        Me.chkDate.Name = "chkDate"
        Me.chkDate.Text = "Date"
        Me.chkDate.AutoSize = True
        Me.pnlAHFilterDate.Controls.Add(Me.chkDate)
        '
        ' dtpAHFrom
        '
        Me.dtpAHFrom.Name = "dtpAHFrom"
        Me.dtpAHFrom.Width = 200
        Me.dtpAHFrom.Enabled = False
        Me.pnlAHFilterDate.Controls.Add(Me.dtpAHFrom)
        '
        ' dtpAHTo
        '
        Me.dtpAHTo.Name = "dtpAHTo"
        Me.dtpAHTo.Width = 200
        Me.dtpAHTo.Enabled = False
        Me.pnlAHFilterDate.Controls.Add(Me.dtpAHTo)
        '
        ' pnlAHFilterCompany
        '
        Me.pnlAHFilterCompany.Name = "pnlAHFilterCompany"
        Me.pnlAHFilterCompany.Size = New System.Drawing.Size(210, 60)
        Me.FlowLayoutPanel2.Controls.Add(Me.pnlAHFilterCompany)
        '
        ' chkCompany
        '
        Me.chkCompany.Name = "chkCompany"
        Me.chkCompany.Text = "Company"
        Me.chkCompany.AutoSize = True
        Me.pnlAHFilterCompany.Controls.Add(Me.chkCompany)
        '
        ' cboAHCompanies
        '
        Me.cboAHCompanies.Name = "cboAHCompanies"
        Me.cboAHCompanies.Width = 200
        Me.cboAHCompanies.Enabled = False
        Me.pnlAHFilterCompany.Controls.Add(Me.cboAHCompanies)
        '
        ' pnlAHFilterUser
        '
        Me.pnlAHFilterUser.Name = "pnlAHFilterUser"
        Me.pnlAHFilterUser.Size = New System.Drawing.Size(210, 60)
        Me.FlowLayoutPanel2.Controls.Add(Me.pnlAHFilterUser)
        '
        ' chkUser
        '
        Me.chkUser.Name = "chkUser"
        Me.chkUser.Text = "User"
        Me.chkUser.AutoSize = True
        Me.pnlAHFilterUser.Controls.Add(Me.chkUser)
        '
        ' cboAHUsers
        '
        Me.cboAHUsers.Name = "cboAHUsers"
        Me.cboAHUsers.Width = 200
        Me.cboAHUsers.Enabled = False
        Me.pnlAHFilterUser.Controls.Add(Me.cboAHUsers)
        '
        ' pnlAHFilterBadge
        '
        Me.pnlAHFilterBadge.Name = "pnlAHFilterBadge"
        Me.pnlAHFilterBadge.Size = New System.Drawing.Size(210, 60)
        Me.FlowLayoutPanel2.Controls.Add(Me.pnlAHFilterBadge)
        '
        ' chkBadgeNo
        '
        Me.chkBadgeNo.Name = "chkBadgeNo"
        Me.chkBadgeNo.Text = "Badge"
        Me.chkBadgeNo.AutoSize = True
        Me.pnlAHFilterBadge.Controls.Add(Me.chkBadgeNo)
        '
        ' txtAHBadge
        '
        Me.txtAHBadge.Name = "txtAHBadge"
        Me.txtAHBadge.Width = 200
        Me.txtAHBadge.Enabled = False
        Me.pnlAHFilterBadge.Controls.Add(Me.txtAHBadge)
        '
        ' pnlAHFilterZones
        '
        Me.pnlAHFilterZones.Name = "pnlAHFilterZones"
        Me.pnlAHFilterZones.Size = New System.Drawing.Size(210, 130)
        Me.FlowLayoutPanel2.Controls.Add(Me.pnlAHFilterZones)
        '
        ' chkZones
        '
        Me.chkZones.Name = "chkZones"
        Me.chkZones.Text = "Zones"
        Me.chkZones.AutoSize = True
        Me.pnlAHFilterZones.Controls.Add(Me.chkZones)
        '
        ' lstAHZones
        '
        Me.lstAHZones.Name = "lstAHZones"
        Me.lstAHZones.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstAHZones.Size = New System.Drawing.Size(200, 95)
        Me.lstAHZones.Enabled = False
        Me.pnlAHFilterZones.Controls.Add(Me.lstAHZones)
        '
        ' pnlAHFilterDoor
        '
        Me.pnlAHFilterDoor.Name = "pnlAHFilterDoor"
        Me.pnlAHFilterDoor.Size = New System.Drawing.Size(210, 60)
        Me.FlowLayoutPanel2.Controls.Add(Me.pnlAHFilterDoor)
        '
        ' chkDoor
        '
        Me.chkDoor.Name = "chkDoor"
        Me.chkDoor.Text = "Door"
        Me.chkDoor.AutoSize = True
        Me.pnlAHFilterDoor.Controls.Add(Me.chkDoor)
        '
        ' cboAHDoors
        '
        Me.cboAHDoors.Name = "cboAHDoors"
        Me.cboAHDoors.Width = 200
        Me.cboAHDoors.Enabled = False
        Me.pnlAHFilterDoor.Controls.Add(Me.cboAHDoors)
        '
        ' pnlAHFilterReader
        '
        Me.pnlAHFilterReader.Name = "pnlAHFilterReader"
        Me.pnlAHFilterReader.Size = New System.Drawing.Size(210, 60)
        Me.FlowLayoutPanel2.Controls.Add(Me.pnlAHFilterReader)
        '
        ' chkReader
        '
        Me.chkReader.Name = "chkReader"
        Me.chkReader.Text = "Reader"
        Me.chkReader.AutoSize = True
        Me.pnlAHFilterReader.Controls.Add(Me.chkReader)
        '
        ' cboAHReaders
        '
        Me.cboAHReaders.Name = "cboAHReaders"
        Me.cboAHReaders.Width = 200
        Me.cboAHReaders.Enabled = False
        Me.pnlAHFilterReader.Controls.Add(Me.cboAHReaders)
        '
        ' pnlAHFilterBadgeTypes
        '
        Me.pnlAHFilterBadgeTypes.Name = "pnlAHFilterBadgeTypes"
        Me.pnlAHFilterBadgeTypes.Size = New System.Drawing.Size(210, 60)
        Me.FlowLayoutPanel2.Controls.Add(Me.pnlAHFilterBadgeTypes)
        '
        ' chkAHBadgeTypes
        '
        Me.chkAHBadgeTypes.Name = "chkAHBadgeTypes"
        Me.chkAHBadgeTypes.Text = "Badge Types"
        Me.chkAHBadgeTypes.AutoSize = True
        Me.pnlAHFilterBadgeTypes.Controls.Add(Me.chkAHBadgeTypes)
        '
        ' cboAHBadgeTypes
        '
        Me.cboAHBadgeTypes.Name = "cboAHBadgeTypes"
        Me.cboAHBadgeTypes.Width = 200
        Me.cboAHBadgeTypes.Enabled = False
        Me.pnlAHFilterBadgeTypes.Controls.Add(Me.cboAHBadgeTypes)
        '
        ' chkAHPairedActivities
        '
        Me.chkAHPairedActivities.Name = "chkAHPairedActivities"
        Me.chkAHPairedActivities.Text = "Paired Activities"
        Me.chkAHPairedActivities.AutoSize = True
        Me.FlowLayoutPanel2.Controls.Add(Me.chkAHPairedActivities)
        '
        ' chkAHShowDeleted
        '
        Me.chkAHShowDeleted.Name = "chkAHShowDeleted"
        Me.chkAHShowDeleted.Text = "Show Deleted"
        Me.chkAHShowDeleted.AutoSize = True
        Me.FlowLayoutPanel2.Controls.Add(Me.chkAHShowDeleted)
        '
        ' cboAHMaxRecords
        '
        Me.cboAHMaxRecords.Name = "cboAHMaxRecords"
        Me.cboAHMaxRecords.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAHMaxRecords.Items.AddRange(New Object() {"100", "500", "1000", "All"})
        Me.FlowLayoutPanel2.Controls.Add(Me.cboAHMaxRecords)
        '
        ' btnHistorySearch
        '
        Me.btnHistorySearch.Name = "btnHistorySearch"
        Me.btnHistorySearch.Text = "Search"
        Me.FlowLayoutPanel2.Controls.Add(Me.btnHistorySearch)
        '
        ' btnPrintActivity
        '
        Me.btnPrintActivity.Name = "btnPrintActivity"
        Me.btnPrintActivity.Text = "Print"
        Me.FlowLayoutPanel2.Controls.Add(Me.btnPrintActivity)
        '
        ' lblAHRecordCount
        '
        Me.lblAHRecordCount.Name = "lblAHRecordCount"
        Me.lblAHRecordCount.AutoSize = True
        Me.FlowLayoutPanel2.Controls.Add(Me.lblAHRecordCount)
        '
        ' lblAHNewRecords
        '
        Me.lblAHNewRecords.Name = "lblAHNewRecords"
        Me.lblAHNewRecords.AutoSize = True
        Me.lblAHNewRecords.Text = "New records"
        Me.lblAHNewRecords.Visible = False
        Me.FlowLayoutPanel2.Controls.Add(Me.lblAHNewRecords)
        '
        ' lblLoading
        '
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.AutoSize = True
        Me.lblLoading.Text = "Loading..."
        Me.lblLoading.Visible = False
        Me.FlowLayoutPanel2.Controls.Add(Me.lblLoading)
        '
        ' dgvMessages
        '
        Me.dgvMessages.Name = "dgvMessages"
        Me.dgvMessages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvMessages.AllowUserToAddRows = False
        Me.dgvMessages.ReadOnly = True
        Me.dgvMessages.AutoGenerateColumns = False
        Me.dgvMessages.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.tabMessages.Controls.Add(Me.dgvMessages)
        '
        ' flpMessageDetails
        '
        Me.flpMessageDetails.Name = "flpMessageDetails"
        Me.flpMessageDetails.Dock = System.Windows.Forms.DockStyle.Right
        Me.flpMessageDetails.Width = 260
        Me.flpMessageDetails.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.tabMessages.Controls.Add(Me.flpMessageDetails)
        '
        ' txtMsgType
        '
        Me.txtMsgType.Name = "txtMsgType"
        Me.txtMsgType.ReadOnly = True
        Me.txtMsgType.Width = 240
        Me.flpMessageDetails.Controls.Add(Me.txtMsgType)
        '
        ' txtMsgDate
        '
        Me.txtMsgDate.Name = "txtMsgDate"
        Me.txtMsgDate.ReadOnly = True
        Me.txtMsgDate.Width = 240
        Me.flpMessageDetails.Controls.Add(Me.txtMsgDate)
        '
        ' txtMsgName
        '
        Me.txtMsgName.Name = "txtMsgName"
        Me.txtMsgName.ReadOnly = True
        Me.txtMsgName.Width = 240
        Me.flpMessageDetails.Controls.Add(Me.txtMsgName)
        '
        ' txtMsgHandheld
        '
        Me.txtMsgHandheld.Name = "txtMsgHandheld"
        Me.txtMsgHandheld.ReadOnly = True
        Me.txtMsgHandheld.Width = 240
        Me.flpMessageDetails.Controls.Add(Me.txtMsgHandheld)
        '
        ' txtMsgDoor
        '
        Me.txtMsgDoor.Name = "txtMsgDoor"
        Me.txtMsgDoor.ReadOnly = True
        Me.txtMsgDoor.Width = 240
        Me.flpMessageDetails.Controls.Add(Me.txtMsgDoor)
        '
        ' txtMsgContent
        '
        Me.txtMsgContent.Name = "txtMsgContent"
        Me.txtMsgContent.ReadOnly = True
        Me.txtMsgContent.Multiline = True
        Me.txtMsgContent.Size = New System.Drawing.Size(240, 80)
        Me.flpMessageDetails.Controls.Add(Me.txtMsgContent)
        '
        ' btnAcknowledgeAllMessages
        '
        Me.btnAcknowledgeAllMessages.Name = "btnAcknowledgeAllMessages"
        Me.btnAcknowledgeAllMessages.Text = "Acknowledge All"
        Me.btnAcknowledgeAllMessages.AutoSize = True
        Me.flpMessageDetails.Controls.Add(Me.btnAcknowledgeAllMessages)
        '
        ' btnSearch
        '
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Text = "Search"
        Me.flpMessageDetails.Controls.Add(Me.btnSearch)
        '
        ' flpSendMessage
        '
        Me.flpSendMessage.Name = "flpSendMessage"
        Me.flpSendMessage.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.flpSendMessage.Height = 160
        Me.tabMessages.Controls.Add(Me.flpSendMessage)
        '
        ' clbMessageReaders
        '
        Me.clbMessageReaders.Name = "clbMessageReaders"
        Me.clbMessageReaders.Size = New System.Drawing.Size(200, 140)
        Me.flpSendMessage.Controls.Add(Me.clbMessageReaders)
        '
        ' flpMessageType
        '
        Me.flpMessageType.Name = "flpMessageType"
        Me.flpMessageType.AutoSize = True
        Me.flpMessageType.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.flpSendMessage.Controls.Add(Me.flpMessageType)
        '
        ' cboMessageType
        '
        Me.cboMessageType.Name = "cboMessageType"
        Me.cboMessageType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMessageType.Width = 240
        Me.flpMessageType.Controls.Add(Me.cboMessageType)
        '
        ' lblCustomMessageHeader
        '
        Me.lblCustomMessageHeader.Name = "lblCustomMessageHeader"
        Me.lblCustomMessageHeader.AutoSize = True
        Me.flpMessageType.Controls.Add(Me.lblCustomMessageHeader)
        '
        ' btnSendCanned
        '
        Me.btnSendCanned.Name = "btnSendCanned"
        Me.btnSendCanned.Text = "Send"
        Me.flpMessageType.Controls.Add(Me.btnSendCanned)
        '
        ' pnlCustomMessage
        '
        Me.pnlCustomMessage.Name = "pnlCustomMessage"
        Me.pnlCustomMessage.Size = New System.Drawing.Size(250, 140)
        Me.pnlCustomMessage.Visible = False
        Me.flpSendMessage.Controls.Add(Me.pnlCustomMessage)
        '
        ' txtMessage
        '
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMessage.Multiline = True
        Me.pnlCustomMessage.Controls.Add(Me.txtMessage)
        '
        ' pnlMessageFileInfo
        '
        Me.pnlMessageFileInfo.Name = "pnlMessageFileInfo"
        Me.pnlMessageFileInfo.Size = New System.Drawing.Size(250, 140)
        Me.pnlMessageFileInfo.Visible = False
        Me.flpSendMessage.Controls.Add(Me.pnlMessageFileInfo)
        '
        ' cboMessageFileName
        '
        Me.cboMessageFileName.Name = "cboMessageFileName"
        Me.cboMessageFileName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMessageFileName.Width = 200
        Me.pnlMessageFileInfo.Controls.Add(Me.cboMessageFileName)
        '
        ' btnAddFile
        '
        Me.btnAddFile.Name = "btnAddFile"
        Me.btnAddFile.Text = "Add File"
        Me.pnlMessageFileInfo.Controls.Add(Me.btnAddFile)
        '
        ' txtAdditionArguments
        '
        Me.txtAdditionArguments.Name = "txtAdditionArguments"
        Me.txtAdditionArguments.Width = 200
        Me.pnlMessageFileInfo.Controls.Add(Me.txtAdditionArguments)
        '
        ' pnlMessageOther
        '
        Me.pnlMessageOther.Name = "pnlMessageOther"
        Me.pnlMessageOther.Size = New System.Drawing.Size(250, 40)
        Me.pnlMessageOther.Visible = False
        Me.flpSendMessage.Controls.Add(Me.pnlMessageOther)
        '
        ' txtMessageOtherInfo
        '
        Me.txtMessageOtherInfo.Name = "txtMessageOtherInfo"
        Me.txtMessageOtherInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMessageOther.Controls.Add(Me.txtMessageOtherInfo)
        '
        ' pnlResendActivity
        '
        Me.pnlResendActivity.Name = "pnlResendActivity"
        Me.pnlResendActivity.Size = New System.Drawing.Size(250, 70)
        Me.pnlResendActivity.Visible = False
        Me.flpSendMessage.Controls.Add(Me.pnlResendActivity)
        '
        ' dtpActStartDate
        '
        Me.dtpActStartDate.Name = "dtpActStartDate"
        Me.pnlResendActivity.Controls.Add(Me.dtpActStartDate)
        '
        ' dtpActEndDate
        '
        Me.dtpActEndDate.Name = "dtpActEndDate"
        Me.pnlResendActivity.Controls.Add(Me.dtpActEndDate)
        '
        ' DockPanelMuster
        '
        Me.DockPanelMuster.Name = "DockPanelMuster"
        Me.DockPanelMuster.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DockPanelMuster.DocumentStyle = WeifenLuo.WinFormsUI.Docking.DocumentStyle.DockingWindow
        Me.tabMuster.Controls.Add(Me.DockPanelMuster)
        '
        ' DockPanelEvents
        '
        Me.DockPanelEvents.Name = "DockPanelEvents"
        Me.DockPanelEvents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DockPanelEvents.DocumentStyle = WeifenLuo.WinFormsUI.Docking.DocumentStyle.DockingWindow
        Me.tabEvents.Controls.Add(Me.DockPanelEvents)
        '
        ' DockPanelQuestionnaire
        '
        Me.DockPanelQuestionnaire.Name = "DockPanelQuestionnaire"
        Me.DockPanelQuestionnaire.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DockPanelQuestionnaire.DocumentStyle = WeifenLuo.WinFormsUI.Docking.DocumentStyle.DockingWindow
        Me.tabQuestionnaire.Controls.Add(Me.DockPanelQuestionnaire)
        '
        ' DockPanelAlarms
        '
        Me.DockPanelAlarms.Name = "DockPanelAlarms"
        Me.DockPanelAlarms.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DockPanelAlarms.DocumentStyle = WeifenLuo.WinFormsUI.Docking.DocumentStyle.DockingWindow
        Me.tabAlarms.Controls.Add(Me.DockPanelAlarms)
        '
        ' DockPanelAddEdit
        '
        Me.DockPanelAddEdit.Name = "DockPanelAddEdit"
        Me.DockPanelAddEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DockPanelAddEdit.DocumentStyle = WeifenLuo.WinFormsUI.Docking.DocumentStyle.DockingWindow
        Me.tabEdit.Controls.Add(Me.DockPanelAddEdit)
        '
        ' btnPrintLastMusterReport
        '
        Me.btnPrintLastMusterReport.Name = "btnPrintLastMusterReport"
        Me.btnPrintLastMusterReport.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnPrintLastMusterReport.Text = "Print Last Muster Report"
        Me.tabMuster.Controls.Add(Me.btnPrintLastMusterReport)
        '
        ' dgvServerLog
        '
        Me.dgvServerLog.Name = "dgvServerLog"
        Me.dgvServerLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvServerLog.AllowUserToAddRows = False
        Me.dgvServerLog.ReadOnly = True
        Me.dgvServerLog.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.tabServerActivity.Controls.Add(Me.dgvServerLog)
        '
        ' rtbServerLogData
        '
        Me.rtbServerLogData.Name = "rtbServerLogData"
        Me.rtbServerLogData.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.rtbServerLogData.Height = 100
        Me.rtbServerLogData.ReadOnly = True
        Me.tabServerActivity.Controls.Add(Me.rtbServerLogData)
        '
        ' bnRecords
        '
        Me.bnRecords.Name = "bnRecords"
        Me.bnRecords.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.bnRecords.AddNewItem = Nothing
        Me.bnRecords.DeleteItem = Nothing
        Me.bnRecords.CountItem = Nothing
        Me.bnRecords.MoveFirstItem = Nothing
        Me.bnRecords.MoveLastItem = Nothing
        Me.bnRecords.MoveNextItem = Nothing
        Me.bnRecords.MovePreviousItem = Nothing
        Me.bnRecords.PositionItem = Nothing
        Me.tabServerActivity.Controls.Add(Me.bnRecords)
        '
        ' BindingNavigatorMoveFirstItem
        '
        Me.BindingNavigatorMoveFirstItem.Name = "BindingNavigatorMoveFirstItem"
        Me.BindingNavigatorMoveFirstItem.Text = "|<"
        Me.bnRecords.Items.Add(Me.BindingNavigatorMoveFirstItem)
        '
        ' BindingNavigatorMovePreviousItem
        '
        Me.BindingNavigatorMovePreviousItem.Name = "BindingNavigatorMovePreviousItem"
        Me.BindingNavigatorMovePreviousItem.Text = "<"
        Me.bnRecords.Items.Add(Me.BindingNavigatorMovePreviousItem)
        '
        ' BindingNavigatorPositionItem
        '
        Me.BindingNavigatorPositionItem.Name = "BindingNavigatorPositionItem"
        Me.bnRecords.Items.Add(Me.BindingNavigatorPositionItem)
        '
        ' BindingNavigatorCountItem
        '
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        Me.BindingNavigatorCountItem.Text = "of 0"
        Me.bnRecords.Items.Add(Me.BindingNavigatorCountItem)
        '
        ' BindingNavigatorMoveNextItem
        '
        Me.BindingNavigatorMoveNextItem.Name = "BindingNavigatorMoveNextItem"
        Me.BindingNavigatorMoveNextItem.Text = ">"
        Me.bnRecords.Items.Add(Me.BindingNavigatorMoveNextItem)
        '
        ' BindingNavigatorMoveLastItem
        '
        Me.BindingNavigatorMoveLastItem.Name = "BindingNavigatorMoveLastItem"
        Me.BindingNavigatorMoveLastItem.Text = ">|"
        Me.bnRecords.Items.Add(Me.BindingNavigatorMoveLastItem)
        '
        ' flpServerLogBar
        '
        Me.flpServerLogBar.Name = "flpServerLogBar"
        Me.flpServerLogBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.flpServerLogBar.AutoSize = True
        Me.tabServerActivity.Controls.Add(Me.flpServerLogBar)
        '
        ' txtSearch
        '
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Width = 200
        Me.flpServerLogBar.Controls.Add(Me.txtSearch)
        '
        ' btnSearchGo
        '
        Me.btnSearchGo.Name = "btnSearchGo"
        Me.btnSearchGo.Text = "Search"
        Me.flpServerLogBar.Controls.Add(Me.btnSearchGo)
        '
        ' btnSearchClr
        '
        Me.btnSearchClr.Name = "btnSearchClr"
        Me.btnSearchClr.Text = "Clear"
        Me.flpServerLogBar.Controls.Add(Me.btnSearchClr)
        '
        ' chkLogStartDate
        '
        Me.chkLogStartDate.Name = "chkLogStartDate"
        Me.chkLogStartDate.Text = "From"
        Me.chkLogStartDate.AutoSize = True
        Me.flpServerLogBar.Controls.Add(Me.chkLogStartDate)
        '
        ' dtpLogDateStart
        '
        Me.dtpLogDateStart.Name = "dtpLogDateStart"
        Me.dtpLogDateStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpLogDateStart.CustomFormat = "yyyy-MM-dd HH:mm:ss"
        Me.flpServerLogBar.Controls.Add(Me.dtpLogDateStart)
        '
        ' chkLogEndDate
        '
        Me.chkLogEndDate.Name = "chkLogEndDate"
        Me.chkLogEndDate.Text = "To"
        Me.chkLogEndDate.AutoSize = True
        Me.flpServerLogBar.Controls.Add(Me.chkLogEndDate)
        '
        ' dtpLogDateEnd
        '
        Me.dtpLogDateEnd.Name = "dtpLogDateEnd"
        Me.dtpLogDateEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpLogDateEnd.CustomFormat = "yyyy-MM-dd HH:mm:ss"
        Me.flpServerLogBar.Controls.Add(Me.dtpLogDateEnd)
        '
        ' nudLogContext
        '
        Me.nudLogContext.Name = "nudLogContext"
        Me.flpServerLogBar.Controls.Add(Me.nudLogContext)
        '
        ' lblNewActivity
        '
        Me.lblNewActivity.Name = "lblNewActivity"
        Me.lblNewActivity.AutoSize = True
        Me.lblNewActivity.Text = "New activity"
        Me.flpServerLogBar.Controls.Add(Me.lblNewActivity)
        '
        ' lblNoResults
        '
        Me.lblNoResults.Name = "lblNoResults"
        Me.lblNoResults.AutoSize = True
        Me.lblNoResults.Text = "No results"
        Me.lblNoResults.Visible = False
        Me.flpServerLogBar.Controls.Add(Me.lblNoResults)
        '
        ' filterStatusLabel
        '
        Me.filterStatusLabel.Name = "filterStatusLabel"
        Me.filterStatusLabel.AutoSize = True
        Me.filterStatusLabel.Visible = False
        Me.flpServerLogBar.Controls.Add(Me.filterStatusLabel)
        '
        ' colRecentUser
        '
        Me.colRecentUser.Name = "colRecentUser"
        Me.dgvRecentAct.Columns.Add(Me.colRecentUser)
        '
        ' colRecentImage
        '
        Me.colRecentImage.Name = "colRecentImage"
        Me.dgvRecentAct.Columns.Add(Me.colRecentImage)
        '
        ' colRecentTimestamp
        '
        Me.colRecentTimestamp.Name = "colRecentTimestamp"
        Me.dgvRecentAct.Columns.Add(Me.colRecentTimestamp)
        '
        ' colRecentStartZone
        '
        Me.colRecentStartZone.Name = "colRecentStartZone"
        Me.dgvRecentAct.Columns.Add(Me.colRecentStartZone)
        '
        ' colRecentEndZone
        '
        Me.colRecentEndZone.Name = "colRecentEndZone"
        Me.dgvRecentAct.Columns.Add(Me.colRecentEndZone)
        '
        ' colRecentDoor
        '
        Me.colRecentDoor.Name = "colRecentDoor"
        Me.dgvRecentAct.Columns.Add(Me.colRecentDoor)
        '
        ' colRecentReader
        '
        Me.colRecentReader.Name = "colRecentReader"
        Me.dgvRecentAct.Columns.Add(Me.colRecentReader)
        '
        ' Granted
        '
        Me.Granted.Name = "Granted"
        Me.dgvRecentAct.Columns.Add(Me.Granted)
        '
        ' colRecentUserID
        '
        Me.colRecentUserID.Name = "colRecentUserID"
        Me.dgvRecentAct.Columns.Add(Me.colRecentUserID)
        '
        ' colFilteredUser
        '
        Me.colFilteredUser.Name = "colFilteredUser"
        Me.dgvFilteredAct.Columns.Add(Me.colFilteredUser)
        '
        ' colFilteredImage
        '
        Me.colFilteredImage.Name = "colFilteredImage"
        Me.dgvFilteredAct.Columns.Add(Me.colFilteredImage)
        '
        ' colFilteredBadge
        '
        Me.colFilteredBadge.Name = "colFilteredBadge"
        Me.dgvFilteredAct.Columns.Add(Me.colFilteredBadge)
        '
        ' colFilteredCompany
        '
        Me.colFilteredCompany.Name = "colFilteredCompany"
        Me.dgvFilteredAct.Columns.Add(Me.colFilteredCompany)
        '
        ' colFilteredZone
        '
        Me.colFilteredZone.Name = "colFilteredZone"
        Me.dgvFilteredAct.Columns.Add(Me.colFilteredZone)
        '
        ' colFilteredTimeEntered
        '
        Me.colFilteredTimeEntered.Name = "colFilteredTimeEntered"
        Me.dgvFilteredAct.Columns.Add(Me.colFilteredTimeEntered)
        '
        ' colFilteredTimeInZone
        '
        Me.colFilteredTimeInZone.Name = "colFilteredTimeInZone"
        Me.dgvFilteredAct.Columns.Add(Me.colFilteredTimeInZone)
        '
        ' colFilteredHidden
        '
        Me.colFilteredHidden.Name = "colFilteredHidden"
        Me.dgvFilteredAct.Columns.Add(Me.colFilteredHidden)
        '
        ' colFilteredUserID
        '
        Me.colFilteredUserID.Name = "colFilteredUserID"
        Me.dgvFilteredAct.Columns.Add(Me.colFilteredUserID)
        '
        ' ID
        '
        Me.ID.Name = "ID"
        Me.ID.DataPropertyName = "id"
        Me.ID.Visible = False
        Me.dgvMessages.Columns.Add(Me.ID)
        '
        ' colMessageType
        '
        Me.colMessageType.Name = "colMessageType"
        Me.colMessageType.DataPropertyName = "message_type_name"
        Me.dgvMessages.Columns.Add(Me.colMessageType)
        '
        ' colMessageContent
        '
        Me.colMessageContent.Name = "colMessageContent"
        Me.colMessageContent.DataPropertyName = "content"
        Me.dgvMessages.Columns.Add(Me.colMessageContent)
        '
        ' colMessageUser
        '
        Me.colMessageUser.Name = "colMessageUser"
        Me.colMessageUser.DataPropertyName = "user_name"
        Me.dgvMessages.Columns.Add(Me.colMessageUser)
        '
        ' colMessageReader
        '
        Me.colMessageReader.Name = "colMessageReader"
        Me.colMessageReader.DataPropertyName = "reader"
        Me.dgvMessages.Columns.Add(Me.colMessageReader)
        '
        ' colMessageDoor
        '
        Me.colMessageDoor.Name = "colMessageDoor"
        Me.colMessageDoor.DataPropertyName = "door"
        Me.dgvMessages.Columns.Add(Me.colMessageDoor)
        '
        ' colMessageTimestamp
        '
        Me.colMessageTimestamp.Name = "colMessageTimestamp"
        Me.colMessageTimestamp.DataPropertyName = "timestamp"
        Me.dgvMessages.Columns.Add(Me.colMessageTimestamp)
        '
        ' colServerLogTimestamp
        '
        Me.colServerLogTimestamp.DataPropertyName = "Timestamp"
        Me.colServerLogTimestamp.HeaderText = "Timestamp"
        Me.colServerLogTimestamp.Name = "Timestamp"
        Me.dgvServerLog.Columns.Add(Me.colServerLogTimestamp)
        '
        ' colServerLogType
        '
        Me.colServerLogType.DataPropertyName = "Type"
        Me.colServerLogType.HeaderText = "Type"
        Me.colServerLogType.Name = "Type"
        Me.dgvServerLog.Columns.Add(Me.colServerLogType)
        '
        ' colServerLogSource
        '
        Me.colServerLogSource.DataPropertyName = "Source"
        Me.colServerLogSource.HeaderText = "Source"
        Me.colServerLogSource.Name = "Source"
        Me.dgvServerLog.Columns.Add(Me.colServerLogSource)
        '
        ' frmMain
        '
        Me.ClientSize = New System.Drawing.Size(1024, 768)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "XPressEntry"
        Me.flpServerLogBar.ResumeLayout(False)
        Me.bnRecords.ResumeLayout(False)
        Me.pnlResendActivity.ResumeLayout(False)
        Me.pnlMessageOther.ResumeLayout(False)
        Me.pnlMessageFileInfo.ResumeLayout(False)
        Me.pnlCustomMessage.ResumeLayout(False)
        Me.flpMessageType.ResumeLayout(False)
        Me.flpSendMessage.ResumeLayout(False)
        Me.flpMessageDetails.ResumeLayout(False)
        Me.pnlAHFilterBadgeTypes.ResumeLayout(False)
        Me.pnlAHFilterReader.ResumeLayout(False)
        Me.pnlAHFilterDoor.ResumeLayout(False)
        Me.pnlAHFilterZones.ResumeLayout(False)
        Me.pnlAHFilterBadge.ResumeLayout(False)
        Me.pnlAHFilterUser.ResumeLayout(False)
        Me.pnlAHFilterCompany.ResumeLayout(False)
        Me.pnlAHFilterDate.ResumeLayout(False)
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.flpRecentBar.ResumeLayout(False)
        Me.flpRecentSettings.ResumeLayout(False)
        Me.grbRecentSettings.ResumeLayout(False)
        Me.flpFilteredBar.ResumeLayout(False)
        Me.flpFilteredSettings.ResumeLayout(False)
        Me.grbFilteredSettings.ResumeLayout(False)
        Me.SplConMainFilterAndActivity.ResumeLayout(False)
        Me.SplConMain.ResumeLayout(False)
        Me.tabServerActivity.ResumeLayout(False)
        Me.tabEdit.ResumeLayout(False)
        Me.tabAlarms.ResumeLayout(False)
        Me.tabQuestionnaire.ResumeLayout(False)
        Me.tabEvents.ResumeLayout(False)
        Me.tabMuster.ResumeLayout(False)
        Me.tabMessages.ResumeLayout(False)
        Me.tabActivityHistory.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.tcMainTabs.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
        '
        ' Handlers of the frmMain pieces
        '
        AddHandler Me.contextMenuItemRestore.Click, AddressOf contextMenuItemRestore_Click
        AddHandler Me.ExitUserToolStripMenuItem.Click, AddressOf ExitUserToolStripMenuItem_Click
        AddHandler Me.contextMenuItemFlipDirection.Click, AddressOf contextMenuItemFlipDirection_Click
        AddHandler Me.ExportDataAsCSVToolStripMenuItem1.Click, AddressOf ExportDataAsCSVToolStripMenuItem1_Click
        AddHandler Me.ExportDataAsCSVToolStripMenuItem.Click, AddressOf ExportDataAsCSVToolStripMenuItem_Click
        AddHandler Me.SetVisibleColumnsToolStripMenuItem.Click, AddressOf SetVisibleColumnsToolStripMenuItem_Click
        AddHandler Me.chkAHShowDeleted.CheckedChanged, AddressOf chkShowDeleted_CheckedChanged
        AddHandler Me.cboAHUsers.KeyUp, AddressOf cboAHUsers_KeyUp
        AddHandler Me.dgvActHistory.DataBindingComplete, AddressOf dgvActHistory_DataBindingComplete
        AddHandler Me.FlowLayoutPanel2.Resize, AddressOf FlowLayoutPanel2_Resize
        AddHandler Me.dgvServerLog.SelectionChanged, AddressOf dgvActivities_SelectionChanged
        AddHandler Me.cboAHMaxRecords.SelectedIndexChanged, AddressOf cboAHMaxRecords_SelectedIndexChanged
        AddHandler Me.chkLogStartDate.CheckedChanged, AddressOf chkLogStartDate_CheckedChanged
        AddHandler Me.chkLogEndDate.CheckedChanged, AddressOf chkLogEndDate_CheckedChanged
        AddHandler Me.btnSearchGo.Click, AddressOf btnSearchGo_Click
        AddHandler Me.btnSearchClr.Click, AddressOf btnSearchClr_Click
        AddHandler Me.txtSearch.KeyDown, AddressOf txtSearch_KeyDown
        AddHandler Me.dtpLogDateStart.ValueChanged, AddressOf dtpLogDateStart_ValueChanged
        AddHandler Me.dtpLogDateEnd.ValueChanged, AddressOf dtpLogDateEnd_ValueChanged
        AddHandler Me.lblNewActivity.Click, AddressOf lblNewActivity_Click
        AddHandler Me.BindingNavigatorMovePreviousItem.Click, AddressOf BindingNavigatorMovePreviousItem_Click
        AddHandler Me.BindingNavigatorMoveFirstItem.Click, AddressOf BindingNavigatorMoveFirstItem_Click
        AddHandler Me.BindingNavigatorMoveNextItem.Click, AddressOf BindingNavigatorMoveNextItem_Click
        AddHandler Me.BindingNavigatorMoveLastItem.Click, AddressOf BindingNavigatorMoveLastItem_Click
        AddHandler Me.BindingNavigatorPositionItem.TextChanged, AddressOf BindingNavigatorPositionItem_TextChanged
        AddHandler Me.BindingNavigatorPositionItem.KeyPress, AddressOf BindingNavigatorPositionItem_KeyPress
        AddHandler Me.dgvServerLog.BindingContextChanged, AddressOf dgvServerLog_BindingContextChanged
        AddHandler Me.dgvServerLog.DataBindingComplete, AddressOf dgvServerLog_DataBindingComplete
        AddHandler Me.ServerLogsBindingSource.ListChanged, AddressOf ServerLogsBindingSource_ListChanged
        AddHandler Me.dgvRecentAct.DataError, AddressOf handleDatagridDataErrors
        AddHandler Me.dgvFilteredAct.DataError, AddressOf handleDatagridDataErrors
        AddHandler Me.dgvActHistory.DataError, AddressOf handleDatagridDataErrors
        AddHandler Me.dgvMessages.DataError, AddressOf handleDatagridDataErrors
        AddHandler Me.dgvServerLog.DataError, AddressOf handleDatagridDataErrors
        AddHandler Me.AboutToolStripMenuItem1.Click, AddressOf AboutToolStripMenuItem1_Click
        AddHandler Me.ExitToolStripMenuItem.Click, AddressOf ExitToolStripMenuItem_Click
        AddHandler Me.mnuLogin.Click, AddressOf LoginToolStripMenuItem_Click
        AddHandler Me.mnuMenuIcons.Click, AddressOf mnuMenuIcons_Click
        AddHandler Me.SettingsToolStripMenuItem.Click, AddressOf SettingsToolStripMenuItem_Click
        AddHandler Me.ManualEnterExitToolStripMenuItem.Click, AddressOf ManualEnterExitToolStripMenuItem_Click
        AddHandler Me.IndexToolStripMenuItem.Click, AddressOf IndexToolStripMenuItem_Click
        AddHandler Me.HideManwayToolStripMenuItem.Click, AddressOf ManwayToolStripMenuItem_Click
        AddHandler Me.HideOccupancyToolStripMenuItem.Click, AddressOf OccupancyToolStripMenuItem_Click
        AddHandler Me.AddHandheldWizardToolStripMenuItem.Click, AddressOf AddHandheldWizardToolStripMenuItem_Click
        AddHandler Me.tscboLanguage.SelectedIndexChanged, AddressOf tscboLanguage_SelectedIndexChanged
        AddHandler Me.tsReaderStatuses.Click, AddressOf tsReaderStatuses_Click
        AddHandler Me.mnuMuster.Click, AddressOf mnuMuster_Click
        AddHandler Me.mnuEntryExit.Click, AddressOf mnuEntryExit_Click
        AddHandler Me.CheckHandheldDatabaseToolStripMenuItem.Click, AddressOf CheckHandheldDatabaseToolStripMenuItem_Click
        AddHandler Me.TestWiegandToolStripMenuItem.Click, AddressOf TestWiegandToolStripMenuItem_Click_1
        AddHandler Me.tcMainTabs.Selecting, AddressOf tcMainTabs_Selecting
        AddHandler Me.tmrCheckin.Tick, AddressOf tmrCheckin_Tick
        AddHandler Me.tmrUpdateDisplay.Tick, AddressOf tmrUpdateDisplay_Tick
        AddHandler Me.dgvActHistory.CellClick, AddressOf dgvActHistory_CellClick
        AddHandler Me.dgvActHistory.MouseWheel, AddressOf dgvActHistory_MouseWheel
        AddHandler Me.dgvRecentAct.SortCompare, AddressOf dgvRecentAct_SortCompare
        AddHandler Me.dgvRecentAct.DataSourceChanged, AddressOf dgvRecentAct_DataSourceChanged
        AddHandler Me.dgvFilteredAct.MouseClick, AddressOf dgvFilteredAct_MouseClick
        AddHandler Me.lsvFilteredAct.MouseClick, AddressOf lsvFilteredAct_MouseClick
        AddHandler Me.cboFilterView.SelectedIndexChanged, AddressOf cboFilterView_SelectedIndexChanged
        AddHandler Me.trvZonesDoors.AfterSelect, AddressOf ShowFilteredResultsOfChosenNode
        AddHandler Me.trvZonesDoors.GotFocus, AddressOf trvZonesDoors_GotFocus
        AddHandler Me.trvZonesDoors.LostFocus, AddressOf trvZonesDoors_LostFocus
        AddHandler Me.trvZonesDoors.MouseClick, AddressOf trvZonesDoors_MouseClick
        AddHandler Me.mnuSendAllOutside.Click, AddressOf mnuSendAllOutside_Click
        AddHandler Me.btnFilteredSettings.Click, AddressOf btnFilteredSettings_Click
        AddHandler Me.btnFilteredSettingsSave.Click, AddressOf btnFilteredSettingsSave_Click
        AddHandler Me.btnFilteredSettingsCancel.Click, AddressOf btnFilteredSettingsCancel_Click
        AddHandler Me.btnRecentSettings.Click, AddressOf btnRecentSettings_Click
        AddHandler Me.btnRecentFilterSave.Click, AddressOf btnRecentFilterSave_Click
        AddHandler Me.btnRecentFilterCancel.Click, AddressOf btnRecentFilterCancel_Click
        AddHandler Me.btnRefreshTreeView.Click, AddressOf btnRefreshTreeView_Click
        AddHandler Me.btnFilterClear.Click, AddressOf btnFilterClear_Click
        AddHandler Me.btnFilterOn.Click, AddressOf btnFilterOn_Click
        AddHandler Me.btnRefreshEntryExit.Click, AddressOf btnRefreshEntryExit_Click
        AddHandler Me.btnExitEntryActivityRefresh.Click, AddressOf btnExitEntryActivityRefresh_Click
        AddHandler Me.btnPrintLastMusterReport.Click, AddressOf btnPrintLastMusterReport_Click
        AddHandler Me.btnPrintCurrentOccupancy.Click, AddressOf btnPrintCurrentOccupancy_Click
        AddHandler Me.btnAddFile.Click, AddressOf btnAddFile_Click
        AddHandler Me.btnSendCanned.Click, AddressOf btnSendCanned_Click
        AddHandler Me.btnAcknowledgeAllMessages.Click, AddressOf btnAcknowledgeAllMessages_Click
        AddHandler Me.btnSearch.Click, AddressOf btnSearch_Click
        AddHandler Me.btnHistorySearch.Click, AddressOf btnHistorySearch_Click
        AddHandler Me.btnPrintActivity.Click, AddressOf btnPrintActivity_Click
        AddHandler Me.contextMenuItemDelete.Click, AddressOf contextMenuItemDelete_Click
        AddHandler Me.contextMenuItemClearFilter.Click, AddressOf contextMenuItemClearFilter_Click
        AddHandler Me.EditUserToolStripMenuItem.Click, AddressOf EditUserToolStripMenuItem_Click
        AddHandler Me.EntryExitEditUserToolStripMenuItem.Click, AddressOf EntryExitEditUserToolStripMenuItem_Click
        AddHandler Me.tslblMessages.Click, AddressOf tslblMessages_Click
        AddHandler Me.MarkAcknowledgedToolStripMenuItem.Click, AddressOf MarkAcknowledgedToolStripMenuItem_Click
        AddHandler Me.MarkUnacknowledgedToolStripMenuItem.Click, AddressOf MarkUnacknowledgedToolStripMenuItem_Click
        AddHandler Me.ToolStripMenuItemDeleteMessage.Click, AddressOf ToolStripMenuItemDeleteMessage_Click
        AddHandler Me.tsServiceStatus.Click, AddressOf tsServiceStatus_Click
        AddHandler Me.txtFilteredMaxRecords.LostFocus, AddressOf txtFilteredMaxRecords_LostFocus
        AddHandler Me.txtRecentMaxRecords.LostFocus, AddressOf txtRecentMaxRecords_LostFocus
        AddHandler Me.txtFilterText.KeyPress, AddressOf txtFilterText_KeyPress
        AddHandler Me.lblFilterOn.MouseClick, AddressOf lblFilterOn_MouseClick
        AddHandler Me.chkShowImagesFilteredAct.CheckedChanged, AddressOf chkShowImagesFilteredAct_CheckedChanged
        AddHandler Me.chkShowImagesRecentAct.CheckedChanged, AddressOf chkShowImagesRecentAct_CheckedChanged
        AddHandler Me.ContextMenuStripExitUser.Opening, AddressOf ContextMenuStripExitUser_Opening
        AddHandler Me.dgvMessages.CellFormatting, AddressOf dgvMessages_CellFormatting
        AddHandler Me.dgvMessages.MouseUp, AddressOf dgvMessages_MouseUp
        AddHandler Me.dgvMessages.SelectionChanged, AddressOf dgvMessages_SelectedIndexChanged
        AddHandler Me.cboMessageFileName.SelectedIndexChanged, AddressOf cboMessageFileName_SelectedIndexChanged
        AddHandler Me.cboMessageType.SelectedIndexChanged, AddressOf cboMessageType_SelectedIndexChanged
        AddHandler Me.chkDate.CheckedChanged, AddressOf chkDate_CheckedChanged
        AddHandler Me.chkCompany.CheckedChanged, AddressOf chkCompany_CheckedChanged
        AddHandler Me.chkUser.CheckedChanged, AddressOf chkUser_CheckedChanged
        AddHandler Me.chkBadgeNo.CheckedChanged, AddressOf chkBadgeNo_CheckedChanged
        AddHandler Me.chkZones.CheckedChanged, AddressOf chkZones_CheckedChanged
        AddHandler Me.chkDoor.CheckedChanged, AddressOf chkDoor_CheckedChanged
        AddHandler Me.chkReader.CheckedChanged, AddressOf chkReader_CheckedChanged
        AddHandler Me.chkAHBadgeTypes.CheckedChanged, AddressOf chkAHBadgeTypes_CheckedChanged
        AddHandler Me.dgvActHistory.MouseClick, AddressOf dgvActHistory_MouseClick
        AddHandler Me.tsLblFull.DoubleClick, AddressOf tsLblFull_DoubleClick
        AddHandler Me.tsLblPartial.DoubleClick, AddressOf tsLblPartial_DoubleClick
        AddHandler Me.tsLblOccupancySync.DoubleClick, AddressOf tsLblOccupancySync_DoubleClick
        AddHandler Me.tsLblActivitySync.DoubleClick, AddressOf tsLblActivitySync_DoubleClick
    End Sub

End Class
