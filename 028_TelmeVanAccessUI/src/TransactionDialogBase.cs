/*
 * The base form of the transaction windows. The constructor builds the grid, context menu and
 * status line and sends their events to virtual hooks that derived windows override.
 * PopulateSettings fills the setting maps from the database, and BuildFilterSpec turns the
 * selected transaction types into a subscription filter. InitializeLocalASI should therefore run
 * after PopulateSettings. It subscribes this form, and closing the form unsubscribes it. Grid
 * binding refills the plug-in device cells, and the menu items run commands over every row or run
 * plug-in actions.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Security.Principal;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Linq;
using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.Services;
using TelmeVan.Access.Eventing.Transactions;
using TelmeVan.AccessUI.DataGrid;
using TelmeVan.Common.Base;
using TelmeVan.PluginManager;
using TelmeVan.PluginManager.Objects;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The base of the client's transaction windows (the alarm acknowledgement window): a grid
    /// of transactions with its context menu and status line, the user's filter and column
    /// choices (kept through <see cref="PopulateTransactionSettings"/>), and the subscription to
    /// the access event service, whose transactions are handed to <see cref="ReadTransaction"/>.
    /// </summary>
    [Localizable(false)]
    public class TransactionDialogBase : IDWinform, IAccessTransactionConsumer
    {
        /// <summary>
        /// Prefixed to a column name to make its persisted width key, for example
        /// "ColumnWidth.Date".
        /// </summary>
        private const string ColumnWidthKeyPrefix = "ColumnWidth.";

        /// <summary>
        /// Every load and save of the user's settings in this class goes through this object.
        /// </summary>
        private readonly IPopulateTransactionSettings _popTransSettings = new PopulateTransactionSettings();
        /// <summary>
        /// Maps a namespace id to its node type name. A null result is cached too, so the database
        /// is asked only once per namespace.
        /// </summary>
        private readonly Dictionary<short, string> _typeNameOfNamespace = new Dictionary<short, string>();
        private readonly ContextMenuStrip _contextMenu = new ContextMenuStrip();
        private readonly ToolStripMenuItem _toolStripMenuItemProperties = new ToolStripMenuItem();
        private readonly StatusStrip _statusStrip = new StatusStrip();
        private readonly ToolStripStatusLabel _statusLabel = new ToolStripStatusLabel();
        /// <summary>
        /// This class only stores the column flags, and derived windows apply them. Date, Point and
        /// Action start on, and Panel and GMT time start off.
        /// </summary>
        private bool _columnPanel;
        private bool _columnDate = true;
        private bool _columnGmtTime;
        private bool _columnPoint = true;
        private bool _columnAction = true;

        protected readonly DataGridView _dataGridViewTransactions = new DataGridView();
        protected readonly ToolStripMenuItem _toolStripMenuItemDisplayAll = new ToolStripMenuItem();
        protected readonly ToolStripMenuItem _toolStripMenuItemAcknowledgeAll = new ToolStripMenuItem();
        protected readonly ToolStripMenuItem _toolStripMenuItemClearAll = new ToolStripMenuItem();
        /// <summary>
        /// Captured from the thread that constructs the form.
        /// </summary>
        protected readonly IPrincipal _principal = Thread.CurrentPrincipal;
        protected readonly TransactionTypeCache _transTypeCache = new TransactionTypeCache();
        protected readonly TransactionCodeDescriptionCache _transDescriptionCache = new TransactionCodeDescriptionCache();

        protected Dictionary<int, SettingObject> _mapSourceTypeIdToSettings = new Dictionary<int, SettingObject>();
        protected Dictionary<int, SettingObject> _mapTransactionTypeIdToSettings = new Dictionary<int, SettingObject>();
        /// <summary>
        /// Each filtered/unfiltered pair feeds the three-argument LoadMemberSettings, which uses
        /// the filtered map unless it is empty.
        /// </summary>
        protected Dictionary<int, SettingObject> _mapSiteIdToSettingsFiltered = new Dictionary<int, SettingObject>();
        protected Dictionary<int, SettingObject> _mapSiteIdToSettingsUnfiltered = new Dictionary<int, SettingObject>();
        protected Dictionary<int, SettingObject> _mapEngageSiteIdToSettingsFiltered = new Dictionary<int, SettingObject>();
        protected Dictionary<int, SettingObject> _mapEngageSiteIdToSettingsUnfiltered = new Dictionary<int, SettingObject>();
        protected Dictionary<int, SettingObject> _mapChannelIdToSettingsFiltered = new Dictionary<int, SettingObject>();
        protected Dictionary<int, SettingObject> _mapChannelIdToSettingsUnfiltered = new Dictionary<int, SettingObject>();
        protected Dictionary<int, SettingObject> _mapControllerIdToSettingsFiltered = new Dictionary<int, SettingObject>();
        protected Dictionary<int, SettingObject> _mapControllerIdToSettingsUnfiltered = new Dictionary<int, SettingObject>();
        protected Dictionary<int, SettingObject> _mapGatewayIdToSettingsFiltered = new Dictionary<int, SettingObject>();
        protected Dictionary<int, SettingObject> _mapGatewayIdToSettingsUnfiltered = new Dictionary<int, SettingObject>();

        public TransactionDialogBase()
        {
            _dataGridViewTransactions.Dock = DockStyle.Fill;
            _dataGridViewTransactions.ReadOnly = true;
            _dataGridViewTransactions.AllowUserToAddRows = false;
            _dataGridViewTransactions.AllowUserToDeleteRows = false;
            _dataGridViewTransactions.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            _dataGridViewTransactions.MultiSelect = false;
            _dataGridViewTransactions.RowHeadersVisible = false;
            _dataGridViewTransactions.ContextMenuStrip = _contextMenu;
            // The lambdas call the virtual hooks, so the derived window's overrides run.
            _dataGridViewTransactions.DoubleClick += (sender, e) => FlexGridDoubleClickEvent(sender, e);
            _dataGridViewTransactions.KeyPress += (sender, e) => FlexGridKeyPressEvent(sender, e);
            // Plug-in device cells are rebuilt after every data binding.
            _dataGridViewTransactions.DataBindingComplete += (sender, e) => FillPluginCells();

            _toolStripMenuItemProperties.Text = TelmeVan.AccessUI.ResUI.Properties;
            _toolStripMenuItemProperties.Click += (sender, e) => CommandActionClickEvent(sender, e);
            _toolStripMenuItemAcknowledgeAll.Text = "Acknowledge All";
            // Whatever the item's Tag holds at click time is passed. Anything that is not a
            // CustomCommandBase does nothing.
            _toolStripMenuItemAcknowledgeAll.Click += (sender, e) => ExecuteOnAllRecords(_toolStripMenuItemAcknowledgeAll.Tag);
            _toolStripMenuItemClearAll.Text = "Clear All";
            _toolStripMenuItemClearAll.Click += (sender, e) => ExecuteOnAllRecords(_toolStripMenuItemClearAll.Tag);
            _toolStripMenuItemDisplayAll.Text = "Display All";
            // Display All stays hidden unless a derived window shows it.
            _toolStripMenuItemDisplayAll.Visible = false;
            _contextMenu.Items.AddRange(new ToolStripItem[] { _toolStripMenuItemDisplayAll, _toolStripMenuItemAcknowledgeAll, _toolStripMenuItemClearAll, new ToolStripSeparator(), _toolStripMenuItemProperties });
            // The menu is reconfigured each time it opens, so visibility reflects the current
            // state.
            _contextMenu.Opening += (sender, e) =>
            {
                ConfigureContextMenu();
                UpdateContextMenuForPluginDevices();
            };

            _statusStrip.Items.Add(_statusLabel);
            Controls.Add(_dataGridViewTransactions);
            Controls.Add(_statusStrip);
            // Closing the form unsubscribes it, so the event client stops handing transactions to
            // it.
            FormClosed += (sender, e) => UnsubscribeFromEvents();
        }

        /// <summary>
        /// The transactions grid.
        /// </summary>
        protected DataGridView FlexGrid
        {
            get { return _dataGridViewTransactions; }
        }

        /// <summary>
        /// The access system of this window, set by <see cref="InitializeLocalASI"/>.
        /// </summary>
        protected AccessSystemInterface ASIObject { get; private set; }

        /// <summary>
        /// In this class only SourceSettings and TypeSettings are assigned, by PopulateSettings.
        /// </summary>
        protected Dictionary<int, SettingObject> SourceSettings { get; set; }
        protected Dictionary<int, SettingObject> TypeSettings { get; set; }
        protected Dictionary<int, SettingObject> SiteSettings { get; set; }
        protected Dictionary<int, SettingObject> EngageSiteSettings { get; set; }
        protected Dictionary<int, SettingObject> ChannelSettings { get; set; }
        protected Dictionary<int, SettingObject> PanelSettings { get; set; }
        protected Dictionary<int, SettingObject> GatewaySettings { get; set; }

        public virtual bool ColumnPanel
        {
            get { return _columnPanel; }
            set { _columnPanel = value; }
        }

        public virtual bool ColumnDate
        {
            get { return _columnDate; }
            set { _columnDate = value; }
        }

        public virtual bool ColumnGMTTime
        {
            get { return _columnGmtTime; }
            set { _columnGmtTime = value; }
        }

        public virtual bool ColumnPoint
        {
            get { return _columnPoint; }
            set { _columnPoint = value; }
        }

        public virtual bool ColumnAction
        {
            get { return _columnAction; }
            set { _columnAction = value; }
        }

        /// <summary>
        /// Access events never leave out their special cases for this window.
        /// </summary>
        public bool IgnoreSpecialCases
        {
            get { return false; }
        }

        /// <summary>
        /// A transaction from the access event service.
        /// </summary>
        public void HandleTransaction(SCPReplyTransaction transaction)
        {
            // This is a direct call with no thread marshalling, so ReadTransaction runs on
            // whatever thread delivers the event.
            ReadTransaction(transaction);
        }

        #region What the windows fill in

        protected virtual void ReadTransaction(SCPReplyTransaction transaction)
        {
        }

        protected virtual void SubscribeAdditionalInterest()
        {
        }

        protected virtual void UnsubscribeAdditionalInterest()
        {
        }

        protected virtual void CommandActionClickEvent(object sender, EventArgs e)
        {
        }

        protected virtual void FlexGridDoubleClickEvent(object sender, EventArgs e)
        {
        }

        protected virtual void FlexGridKeyPressEvent(object sender, KeyPressEventArgs e)
        {
        }

        protected virtual void UpdateContextMenuForPluginDevices()
        {
        }

        /// <summary>
        /// The properties item is offered while the window is in the hands of a user.
        /// </summary>
        protected virtual void ConfigureContextMenu()
        {
            // DesignMode is true in the designer, so the item is hidden there.
            _toolStripMenuItemProperties.Visible = !DesignMode;
        }

        protected virtual PluginAction RetrievePluginAction(PluginPointDeviceLink device)
        {
            return null;
        }

        protected virtual XDocument GetPluginActionConfiguration(PluginAction action)
        {
            return null;
        }

        protected virtual PluginTransactionDetails RetrieveTransactionDetails(DataGridViewRow row)
        {
            return null;
        }

        #endregion

        #region Settings

        /// <summary>
        /// Fills the filter lists from the database; the window's settings start from them.
        /// </summary>
        protected void PopulateSettings()
        {
            // The argument order must match the interface. Engage-site comes before site in the
            // filtered group, but after site in the unfiltered group.
            _popTransSettings.PopulateSettingsArrays(
                _mapSourceTypeIdToSettings, _mapTransactionTypeIdToSettings,
                _mapEngageSiteIdToSettingsFiltered, _mapSiteIdToSettingsFiltered, _mapChannelIdToSettingsFiltered, _mapControllerIdToSettingsFiltered,
                _mapSiteIdToSettingsUnfiltered, _mapEngageSiteIdToSettingsUnfiltered,
                _mapChannelIdToSettingsUnfiltered, _mapControllerIdToSettingsUnfiltered,
                _mapGatewayIdToSettingsFiltered, _mapGatewayIdToSettingsUnfiltered);
            // The maps are shared by reference, so later changes to them show through these
            // properties.
            SourceSettings = _mapSourceTypeIdToSettings;
            TypeSettings = _mapTransactionTypeIdToSettings;
        }

        protected bool LoadMemberBool(object key, bool defaultValue)
        {
            return _popTransSettings.LoadMemberBool(key, defaultValue);
        }

        protected Dictionary<int, SettingObject> LoadMemberSettings(object key, Dictionary<int, SettingObject> mapIdToSettingsPopulated)
        {
            return _popTransSettings.LoadMemberSettings(key, mapIdToSettingsPopulated);
        }

        /// <summary>
        /// The user's saved choices over the filtered entries, or over all of them while the
        /// filtered list is empty.
        /// </summary>
        protected Dictionary<int, SettingObject> LoadMemberSettings(object key, Dictionary<int, SettingObject> filtered, Dictionary<int, SettingObject> unfiltered)
        {
            // For example, an empty filtered map makes the saved choices apply over the unfiltered
            // map.
            return _popTransSettings.LoadMemberSettings(key, filtered.Count > 0 ? filtered : unfiltered);
        }

        protected int LoadColumnWidthFromPersistedStore(string columnName, string headerText, int defaultWidth)
        {
            // The key is the prefix plus the column name. defaultWidth is returned when nothing is
            // stored.
            return _popTransSettings.LoadMemberInt(ColumnWidthKeyPrefix + columnName, defaultWidth);
        }

        /// <summary>
        /// Keeps the width of each named column (and of the device column under its key) and
        /// writes the user's settings.
        /// </summary>
        protected void SaveColumnWidthsToPersistedStore()
        {
            foreach (DataGridViewColumn column in FlexGrid.Columns)
            {
                // The plug-in combo column is saved under "AlarmAckDevice" whatever its own name
                // is. Columns with empty names are skipped.
                string name = column is DataGridViewPluginComboBoxColumn ? "AlarmAckDevice" : column.Name;
                if (!string.IsNullOrEmpty(name))
                {
                    _popTransSettings.SaveMemberInt(ColumnWidthKeyPrefix + name, column.Width);
                }
            }
            // All widths go into the settings first, and then the whole state is saved once.
            _popTransSettings.SaveCurrentStateToDB();
        }

        protected void SetColumnVisibility(string columnName, bool visible)
        {
            // An unknown column name is ignored.
            if (FlexGrid.Columns.Contains(columnName))
            {
                FlexGrid.Columns[columnName].Visible = visible;
            }
        }

        #endregion

        #region Events

        /// <summary>
        /// Opens this window's access system and subscribes to the transactions its filter lets
        /// through, and to what the window adds (<see cref="SubscribeAdditionalInterest"/>).
        /// </summary>
        protected void InitializeLocalASI()
        {
            ASIObject = new AccessSystemInterface();
            // If the event client is missing or unavailable, nothing is subscribed and no error is
            // raised, so the window receives no live transactions.
            if (ASIObject.EventClient != null && ASIObject.EventClient.IsAvailable)
            {
                // The filter reflects TypeSettings at this moment. Changing it later does not
                // resubscribe here.
                ASIObject.EventClient.SubscribeToTransactionEvents(BuildFilterSpec(), this);
                SubscribeAdditionalInterest();
            }
        }

        private void UnsubscribeFromEvents()
        {
            // Unsubscribing has the same availability checks, and it runs even if
            // InitializeLocalASI was never called.
            if (ASIObject != null && ASIObject.EventClient != null && ASIObject.EventClient.IsAvailable)
            {
                ASIObject.EventClient.UnsubscribeToTransactionEvents(this);
                UnsubscribeAdditionalInterest();
            }
        }

        /// <summary>
        /// The transaction types the user selected; with no type list every type passes.
        /// </summary>
        protected AccessTransactionSubscriptionFilterSpec BuildFilterSpec()
        {
            var spec = new AccessTransactionSubscriptionFilterSpec();
            if (TypeSettings != null)
            {
                // Only types whose Setting is true pass. For example, types 1, 2 and 3 with 1 and
                // 3 checked give the filter {1, 3}.
                spec.AddTransactionTypeID(TypeSettings.Values.Where(s => s.Setting).Select(s => (short)s.ID).ToArray());
            }
            return spec;
        }

        #endregion

        /// <summary>
        /// The type name under which the user's group security holds the source of a
        /// transaction: the class of the source's node, else the source type's name.
        /// </summary>
        protected string GetTypeNameFromSourceType(MercurySCPTransSrcType sourceType, short nameSpaceId)
        {
            // The lock serializes lookup and fill, so two callers do not query the same namespace
            // at the same time.
            lock (_typeNameOfNamespace)
            {
                if (!_typeNameOfNamespace.TryGetValue(nameSpaceId, out string typeName))
                {
                    using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                    {
                        // UI_ID of the first node in that namespace. A null result is cached as
                        // well.
                        typeName = db.Nodes.Where(n => n.NameSpace_ID == nameSpaceId).Select(n => n.UI_ID).FirstOrDefault();
                    }
                    _typeNameOfNamespace[nameSpaceId] = typeName;
                }
                // For example, a namespace with no node falls back to the enum name of the source
                // type.
                return typeName ?? sourceType.ToString();
            }
        }

        protected void SetCaptureStatusMessageText(string text)
        {
            _statusLabel.Text = text;
        }

        protected void DisplayMessageBox(string text)
        {
            MessageBox.Show(this, text, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>
        /// Runs a menu item's command (acknowledge all, clear all) on the alarms of every row.
        /// </summary>
        private void ExecuteOnAllRecords(object command)
        {
            // Both a command Tag and the AlarmAckTransaction_ID column are required. Without them
            // nothing happens.
            if (!(command is CustomCommand.CustomCommandBase customCommand) || !FlexGrid.Columns.Contains("AlarmAckTransaction_ID"))
            {
                return;
            }
            // One record per row. A DBNull id makes Convert.ToInt64 throw, and the exception goes
            // up to the click handler.
            List<AlarmAckTransactionRecord> records = FlexGrid.Rows.Cast<DataGridViewRow>()
                .Select(row => new AlarmAckTransactionRecord(Convert.ToInt64(row.Cells["AlarmAckTransaction_ID"].Value)))
                .ToList();
            customCommand.Execute(records);
        }

        /// <summary>
        /// Gives each row's device column the plug-in devices linked to the row's point.
        /// </summary>
        private void FillPluginCells()
        {
            // This runs only when the first column is the plug-in combo column and both key
            // columns exist.
            if (FlexGrid.Columns.Count == 0 || !(FlexGrid.Columns[0] is DataGridViewPluginComboBoxColumn)
                || !FlexGrid.Columns.Contains("NameSpace_ID") || !FlexGrid.Columns.Contains("Source_DB_ID"))
            {
                return;
            }
            // One data context serves all rows, with one query per row for its linked devices.
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                foreach (DataGridViewRow row in FlexGrid.Rows)
                {
                    var cell = (DataGridViewPluginComboBoxCell)row.Cells[0];
                    // The items are cleared first, so rebinding does not add duplicates.
                    cell.Items.Clear();
                    short namespaceId = Convert.ToInt16(row.Cells["NameSpace_ID"].Value);
                    short nodeId = Convert.ToInt16(row.Cells["Source_DB_ID"].Value);
                    foreach (PluginPointDeviceLink link in db.PluginPointDeviceLinks.Where(l => l.Namespace_ID == namespaceId && l.Node_ID == nodeId).ToList())
                    {
                        cell.Items.Add(new PluginCellItem
                        {
                            PtNamespaceId = namespaceId,
                            PtNodeId = nodeId,
                            NamespaceId = link.PluginDeviceNamespace_Id,
                            Id = link.PluginDeviceNode_Id,
                            Action = RetrievePluginAction(link)
                        });
                    }
                }
            }
        }

        /// <summary>
        /// Runs the plug-in action of each device of the chosen kind and shows what it returns.
        /// </summary>
        protected void menuItem_Click(object sender, EventArgs e)
        {
            // The item's Tag must be a List<PluginCellItem>. Anything else returns at once.
            var items = (sender as ToolStripItem)?.Tag as List<PluginCellItem>;
            if (items == null)
            {
                return;
            }
            foreach (PluginCellItem item in items.Where(i => i.Action != null))
            {
                // The call yields a WPF element keyed by a Guid, or null together with a message.
                KeyValuePair<Guid, System.Windows.FrameworkElement>? result = PluginManager.PluginManager.Instance.ExecuteActionClientSide(
                    (short)item.Action.ActionId, item.NamespaceId, item.DeviceConfiguration, GetPluginActionConfiguration(item.Action), out string message);
                if (result.HasValue)
                {
                    // The result is shown in a modeless WPF window sized to its content, titled
                    // with the device name.
                    new System.Windows.Window { Title = item.Name, Content = result.Value.Value, SizeToContent = System.Windows.SizeToContent.WidthAndHeight }.Show();
                }
                else if (!string.IsNullOrEmpty(message))
                {
                    DisplayMessageBox(message);
                }
            }
        }

        /// <summary>
        /// The descriptions of the transaction types, from the look-up tables (LookupTable caches
        /// them per culture).
        /// </summary>
        protected class TransactionTypeCache
        {
            public string GetType(MercurySCPTransType transactionType)
            {
                // The table is searched on each call. An unknown type gives the enum name, and a
                // missing description falls back to the name.
                var type = LookupTables.LookupTable.TransactionType.FirstOrDefault(t => t.TransactionTypeId == (short)transactionType);
                return type == null ? transactionType.ToString() : type.Description ?? type.Name;
            }
        }

        /// <summary>
        /// The descriptions of the transaction codes per source type and transaction type, from
        /// the transaction codes LookupData reads once.
        /// </summary>
        protected class TransactionCodeDescriptionCache
        {
            public string GetDescription(short sourceTypeId, short transactionTypeId, short tranCode)
            {
                // The list is searched linearly on each call. When no code matches all three keys,
                // the result is an empty string.
                var code = LookupData.TransactionCodes.FirstOrDefault(c => c.SourceType_ID == sourceTypeId && c.TransactionType_ID == transactionTypeId && c.Tran_Code == tranCode);
                return code == null ? string.Empty : code.Description;
            }
        }
    }
}
