/*
 * Edits an indicator icon's name, description and the points it covers, where each point is a door
 * or elevator reader or a cabinet with an optional map. LoadControls takes the maps from an open
 * ConfigHW form and enumerates the readers and cabinets. It then builds the grid columns and fills
 * one row per point, ticking the rows the icon already holds. Users tick rows, pick a map per row
 * or use Assign All / Clear All, and can open a point's own dialog through its name link. On OK,
 * GetControls rebuilds the icon's AllPoints from the ticked rows, turning map names back into map
 * IDs.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Utilities;
using TelmeVan.BusinessObject.POD;
using TelmeVan.Common;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Premisys;
using Cabinet = TelmeVan.AccessUI.Objects.Cabinet;

namespace TelmeVan.AccessUI.PropertiesDialogs.Global
{
    public partial class IndicatorIconProperties : PropertiesBase
    {
        /// <summary>
        /// Only its ValidationResult is read here, as the error text HandleOkEvent puts on the grid
        /// when _valid is false.
        /// </summary>
        private readonly GlobalAccessGroupValidator _accessGroupValidator = new GlobalAccessGroupValidator();

        /// <summary>
        /// Maps taken from the open ConfigHW form; if no such form is open this stays null, and the
        /// map combo then lists only Unassigned.
        /// </summary>
        private AssetCollection _assetCollection;

        /// <summary>
        /// Readers listed by RefreshAcrs; each one becomes a grid row only when a matching door or
        /// elevator node exists.
        /// </summary>
        private List<AccessControlReader> _allDoors = new List<AccessControlReader>();

        /// <summary>
        /// Row index of the last mouse-down on a cell, or -1 before any such click.
        /// </summary>
        private int _lastRow = -1;

        /// <summary>
        /// Cabinet nodes, each shown as a row with empty site, channel and controller columns.
        /// </summary>
        private List<Node> _allCabinets = new List<Node>();

        /// <summary>
        /// The object being edited; GetControls writes name, description and AllPoints back into
        /// it.
        /// </summary>
        private readonly IndicatorIcon _indicatorIcon;

        /// <summary>
        /// Grid columns, created by BuildDataGridView and added in declaration order; AddPointRow
        /// fills cells by position, so this order and its argument list must match.
        /// </summary>
        private DataGridViewCheckBoxColumn _dataGridViewCheckBoxColumnIsSelected;

        /// <summary>
        /// The hidden Id columns hold the keys that GetControls and OnCellContentClick read back,
        /// while the visible column beside each shows the matching name.
        /// </summary>
        private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnNamespaceId;

        private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnNamespace;

        private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnSiteId;

        private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnSite;

        private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnChannelId;

        private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnChannel;

        private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnControllerId;

        private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnController;

        private DataGridViewTextBoxColumn _dataGridViewTextBoxPointId;

        private DataGridViewLinkColumn _dataGridViewLinkColumnPoint;

        /// <summary>
        /// Map column: its items are Unassigned followed by each map name, and a cell holds a map
        /// name rather than an ID.
        /// </summary>
        private DataGridViewComboBoxColumn _dataGridViewComboBoxColum;

        private Dictionary<short, short> _mapDoorToTimeZone;

        /// <summary>
        /// When false, HandleOkEvent keeps the dialog open and shows the validator's result on the
        /// grid.
        /// </summary>
        private bool _valid = true;

        /// <summary>
        /// Combo text for a point with no map; this text, or any name that matches no map, is saved
        /// as map ID -1.
        /// </summary>
        public const string Unassigned = "<NONE ASSIGNED>";

        /// <summary>
        /// Right-click menu on the map column; OnCellMouseDown fills it with Assign All and Clear
        /// All when several rows are selected.
        /// </summary>
        private readonly ContextMenuStrip _contextMenuStripTimeZone = new ContextMenuStrip();

        private readonly ToolStripMenuItem _toolStripMenuItemEdit = new ToolStripMenuItem();

        private readonly ToolStripMenuItem _toolStripMenuItemCreate = new ToolStripMenuItem();

        private readonly ToolStripMenuItem _toolStripMenuItemAssignAll = new ToolStripMenuItem();

        private readonly ToolStripMenuItem _toolStripMenuItemClearAll = new ToolStripMenuItem();

        /// <summary>
        /// Menu item groups: Edit/Create for a single row and Assign All/Clear All for several.
        /// </summary>
        private readonly ToolStripMenuItem[] _toolStripMenuItemsSingleItem;

        private readonly ToolStripMenuItem[] _toolStripMenuItemsMultiItem;
        private System.ComponentModel.IContainer components;

        private HelpProvider _helpProvider;
        private ucFilterSearch _ucFilterSearch;
        protected DataGridView _dataGridViewPoints;
         
        /// <summary>
        /// The grid columns are not built here; LoadControls builds them and fills the rows, so the
        /// constructor only sets up controls, menus and handlers.
        /// </summary>
        public IndicatorIconProperties(IndicatorIcon indicatorIcon, bool isEditMode)
            : base(indicatorIcon)
        {
            // Must run first: it creates _ucFilterSearch, _dataGridViewPoints and _helpProvider,
            // which the lines below use.
            InitializeComponent();

            _indicatorIcon = indicatorIcon;
            _mapDoorToTimeZone = new Dictionary<short, short>();

            _ucFilterSearch.ForeColor = System.Drawing.Color.DarkGray;
            _ucFilterSearch.BackColor = System.Drawing.Color.White;
            _ucFilterSearch.FontStyle = System.Drawing.FontStyle.Italic;
            // Typing in the search box runs ApplyFilter, and leaving it makes every row visible
            // again.
            _ucFilterSearch.InitControl();
            _ucFilterSearch.CtrlTextChanged += UcFilterSearchCtrlTextChanged;
            _ucFilterSearch.CtrlLeave += UcFilterSearchCtrlLeave;

            _toolStripMenuItemCreate.Text = ResUI.Create;
            _toolStripMenuItemEdit.Text = Access.Common.ResUI.Edit;
            _toolStripMenuItemAssignAll.Text = ResUI.Assign_All;
            _toolStripMenuItemClearAll.Text = ResUI.Clear_All;
            _toolStripMenuItemsSingleItem = new[] { _toolStripMenuItemEdit, _toolStripMenuItemCreate };
            _toolStripMenuItemsMultiItem = new[] { _toolStripMenuItemAssignAll, _toolStripMenuItemClearAll };

            _toolStripMenuItemAssignAll.Click += ToolStripMenuItemAssignAllClick;
            _toolStripMenuItemClearAll.Click += ToolStripMenuItemClearAllClick;

            // Hooks the combo editor so that picking a map in a row ticks that row.
            _dataGridViewPoints.EditingControlShowing += _dataGridViewPoints_EditingControlShowing;

            // Help file path built from the startup folder and the current UI culture name, e.g.
            // for culture en-US it is the startup folder, then en-US, then the file.
            _helpProvider.HelpNamespace = string.Format("{0}\\{1}\\{2}", Application.StartupPath, System.Threading.Thread.CurrentThread.CurrentUICulture.Name,
                                                        "IDentiHelp.chm");

            // Users without Change permission can still view the dialog but cannot confirm it with
            // OK.
            if (!_indicatorIcon.UserHasComponentPermission(AccessPermissionType.Change))
            {
                _ButtonOK.Enabled = false;
            }

            IsEditMode = isEditMode;
        }

        #region Private methods

        /// <summary>
        /// Asks the first open ConfigHW form to refresh and takes its AssetCollection; with no such
        /// form open, _assetCollection keeps its previous value, which is null on first load.
        /// </summary>
        private void RefreshAssetCollection()
        {
            var configHW = Application.OpenForms.OfType<ConfigHW>().FirstOrDefault(f => f != null);
            if (configHW != null)
            {
                configHW.RefreshAssetCollection();
                _assetCollection = configHW.AssetCollection;
            }
        }

        /// <summary>
        /// Reloads readers and cabinets; called on load and again after a linked point's dialog
        /// returns OK, so the grid shows any changes.
        /// </summary>
        private void RefreshAcrs()
        {
            _allDoors = AccessControlReader.EnumerateDoorsElevatorsRalvaria();
            // Keeps only readers whose Reader_Cfg_ID is below 4; a reader with 4 or more gets no
            // row.
            _allDoors = new List<AccessControlReader>(_allDoors.Where(s => s.Reader_Cfg_ID < 4));
            _allCabinets = Node.Enumerate(new List<short> { (short)NamespaceIDs.Cabinet });
        }

        #endregion Private methods

        /// <summary>
        /// Order matters: BuildPointGrid reads the maps, _allDoors and _allCabinets and fills the
        /// columns, so both refreshes and BuildDataGridView must run before PopulateGroupControls.
        /// </summary>
        protected override void LoadControls()
        {
            try
            {
                RefreshAssetCollection();
                RefreshAcrs();

                BuildDataGridView();
                PopulateGroupControls();
            }
            catch (IDDataException ex)
            {
                // Data errors go to the shared handler and are rethrown with the original stack
                // only when it returns true.
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                // Any other failure is wrapped with the load-failure code before it is handled the
                // same way.
                AccessUIException ex1 = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);
                if (AppContext.One.ExHandler.Handle(ex1))
                {
                    throw ex1;
                }
            }
        }

        /// <summary>
        /// Replaces AllPoints wholesale with one entry per ticked row, so unticking a row removes
        /// that point from the icon.
        /// </summary>
        protected override void GetControls()
        {
            try
            {
                _indicatorIcon.Name = _TextBoxName.Text.Trim();
                _indicatorIcon.Description = _TextBoxDescription.Text.Trim();

                _indicatorIcon.AllPoints = new List<IndicatorIconPoint>();
                foreach (DataGridViewRow row in _dataGridViewPoints.Rows)
                {
                    // Tick cells hold true/false from AddPointRow or 1/0 from the menu and combo
                    // handlers; Convert.ToBoolean reads both, and a null cell reads as false.
                    bool selection = Convert.ToBoolean(row.Cells[_dataGridViewCheckBoxColumnIsSelected.Index].Value);
                    if (selection)
                    {
                        // update map record
                        short pointId = Convert.ToInt16(row.Cells[_dataGridViewTextBoxPointId.Index].Value);
                        short namespaceId = Convert.ToInt16(row.Cells[_dataGridViewTextBoxColumnNamespaceId.Index].Value);
                        short mapId = -1;

                        // AddPointRow always gives the map cell a value, either a map name or
                        // Unassigned.
                        string selectedMapName = row.Cells[_dataGridViewComboBoxColum.Index].Value.ToString();

                        // The map is found by name, and the first map with that name wins;
                        // Unassigned or an unknown name leaves mapId at -1.
                        var map = _assetCollection.Maps.Cast<Map>().FirstOrDefault(s => s.Name == selectedMapName);
                        if (map != null)
                        {
                            mapId = Convert.ToInt16(map.MapId);
                        }

                        _indicatorIcon.AllPoints.Add(new IndicatorIconPoint(pointId, namespaceId, mapId));
                    }
                }
            }
            catch (Exception ex)
            {
                AccessUIException ex1 = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, ex);
                if (AppContext.One.ExHandler.Handle(ex1))
                {
                    throw ex1;
                }
            }
        }

        /// <summary>
        /// Sets DialogResult to Yes when DataChangedDialog returns true, to None to keep the dialog
        /// open after a validation failure, and to OK otherwise.
        /// </summary>
        protected override void HandleOkEvent()
        {
            // Runs pending window messages before the wait cursor is shown for the save work.
            Application.DoEvents();
            Cursor = Cursors.WaitCursor;

            // A new provider is made on each OK click, and its errors are attached to the grid.
            ErrorProvider ep = new ErrorProvider();

            // A true result skips validation and saving entirely.
            bool warningDirty = _indicatorIcon.DataChangedDialog();
            if (!warningDirty)
            {
                _FormValidator.Validate();
                if (_FormValidator.IsValid)
                {
                    ep.Clear();

                    // Security is saved first, then the grid and text boxes are copied into the
                    // icon.
                    SaveSecurity();

                    GetControls();

                    if (!_valid)
                    {
                        // On failure the maps are reloaded, the failing tab is shown and the
                        // validator's text is set on the grid; DialogResult None keeps the form
                        // open.
                        RefreshAssetCollection();
                        SelectTabInError();
                        string error = _accessGroupValidator.ValidationResult;
                        ep.SetError(_dataGridViewPoints, error);
                        DialogResult = DialogResult.None;
                    }
                    else if (_valid)
                    {
                        DialogResult = DialogResult.OK;
                    }
                    else
                    {
                        DialogResult = DialogResult.Cancel;
                    }
                }
                else
                {
                    // Form validation failed, such as a required name; the generic error is shown
                    // on the grid.
                    ep.SetError(_dataGridViewPoints, ResUI.Error);
                    DialogResult = DialogResult.None;
                }
            }
            else
            {
                DialogResult = DialogResult.Yes;
            }

            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Creates twelve columns; cells are filled in this order: tick, namespace ID, point type,
        /// site ID, site, channel ID, channel, controller ID, controller, point ID, name, map.
        /// </summary>
        private void BuildDataGridView()
        {
            _dataGridViewCheckBoxColumnIsSelected = new DataGridViewCheckBoxColumn();
            _dataGridViewCheckBoxColumnIsSelected.Width = 20;
            _dataGridViewCheckBoxColumnIsSelected.Resizable = DataGridViewTriState.False;

            _dataGridViewTextBoxColumnNamespaceId = new DataGridViewTextBoxColumn
            {
                Visible = false
            };

            _dataGridViewTextBoxColumnNamespace = new DataGridViewTextBoxColumn
            {
                HeaderText = ResUI.Point_Type,
                ReadOnly = true,
                SortMode = DataGridViewColumnSortMode.Automatic,
                Width = 85
            };

            _dataGridViewTextBoxColumnSiteId = new DataGridViewTextBoxColumn
            {
                Visible = false
            };

            _dataGridViewTextBoxColumnSite = new DataGridViewTextBoxColumn
            {
                HeaderText = ResUI.MonitorTransPropColumnSite,
                ReadOnly = true,
                SortMode = DataGridViewColumnSortMode.Automatic,
                Width = 100
            };

            _dataGridViewTextBoxColumnChannelId = new DataGridViewTextBoxColumn
            {
                Visible = false
            };

            _dataGridViewTextBoxColumnChannel = new DataGridViewTextBoxColumn
            {
                HeaderText = ResUI.MonitorTransPropColumnChannel,
                ReadOnly = true,
                SortMode = DataGridViewColumnSortMode.Automatic,
                Width = 100
            };

            _dataGridViewTextBoxColumnControllerId = new DataGridViewTextBoxColumn
            {
                Visible = false
            };

            _dataGridViewTextBoxColumnController = new DataGridViewTextBoxColumn
            {
                HeaderText = ResUI.MonitorTransPropColumnPanel,
                ReadOnly = true,
                SortMode = DataGridViewColumnSortMode.Automatic,
                Width = 100
            };

            _dataGridViewTextBoxPointId = new DataGridViewTextBoxColumn
            {
                Visible = false
            };

            // Clicking a name opens that point's own dialog through OnCellContentClick;
            // TrackVisitedState false keeps the link colour unchanged after a click.
            _dataGridViewLinkColumnPoint = new DataGridViewLinkColumn
            {
                HeaderText = ResUI.Name,
                ReadOnly = true,
                SortMode = DataGridViewColumnSortMode.Automatic,
                Width = 150,
                TrackVisitedState = false
            };

            // The only editable column besides the tick; Fill gives it the remaining width, and
            // right-clicks on its cells show the map menu.
            _dataGridViewComboBoxColum = new DataGridViewComboBoxColumn
            {
                HeaderText = ResUI.Map,
                Width = 150,
                ContextMenuStrip = _contextMenuStripTimeZone,
                AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            };
            
            // The order of these Add calls sets each column's Index and must follow the positional
            // values in AddPointRow.
            _dataGridViewPoints.Columns.Add(_dataGridViewCheckBoxColumnIsSelected);
            _dataGridViewPoints.Columns.Add(_dataGridViewTextBoxColumnNamespaceId);
            _dataGridViewPoints.Columns.Add(_dataGridViewTextBoxColumnNamespace);
            _dataGridViewPoints.Columns.Add(_dataGridViewTextBoxColumnSiteId);
            _dataGridViewPoints.Columns.Add(_dataGridViewTextBoxColumnSite);
            _dataGridViewPoints.Columns.Add(_dataGridViewTextBoxColumnChannelId);
            _dataGridViewPoints.Columns.Add(_dataGridViewTextBoxColumnChannel);
            _dataGridViewPoints.Columns.Add(_dataGridViewTextBoxColumnControllerId);
            _dataGridViewPoints.Columns.Add(_dataGridViewTextBoxColumnController);
            _dataGridViewPoints.Columns.Add(_dataGridViewTextBoxPointId);
            _dataGridViewPoints.Columns.Add(_dataGridViewLinkColumnPoint);
            _dataGridViewPoints.Columns.Add(_dataGridViewComboBoxColum);
        }

        /// <summary>
        /// Filtering is delegated to CardProperties.ApplyFilter; any error goes to the handler and
        /// then to HandlePropertiesDialogError.
        /// </summary>
        private void ApplyFilter()
        {
            try
            {
                TelmeVan.AccessUI.PropertiesDialogs.CardProperties.ApplyFilter(_dataGridViewPoints, _ucFilterSearch);
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }

        /// <summary>
        /// Fills the name and description from the icon, replacing defaults where needed, and then
        /// rebuilds the rows.
        /// </summary>
        private void PopulateGroupControls()
        {
            _TextBoxName.Text = _indicatorIcon.Name;
            _TextBoxDescription.Text = _indicatorIcon.Description;
            // An empty name, or one starting with "(ID:", is replaced together with the
            // description; e.g. for Node_ID 12 the name becomes "Indicator Icon(ID: 12)".
            if (_TextBoxName.Text == string.Empty || _TextBoxName.Text.StartsWith("(ID:"))
            {
                _TextBoxName.Text = "Indicator Icon" + "(ID: " + _indicatorIcon.Node_ID + ")";
                _TextBoxDescription.Text = ResUI.Description_for_Indicator_Icon;
            }

            // Even when the name is kept, an empty description gets the default text.
            if (_TextBoxDescription.Text == string.Empty)
            {
                _TextBoxDescription.Text = ResUI.Description_for_Indicator_Icon;
            }

            BuildPointGrid();
        }

        /// <summary>
        /// Lists the doors, elevators and cabinets with their site, channel and controller, each
        /// ticked and given its map when the indicator icon already holds it.
        /// </summary>
        private void BuildPointGrid()
        {
            // The rows and combo items are cleared first so that a rebuild after a linked dialog
            // closes does not duplicate them.
            _dataGridViewPoints.Rows.Clear();
            _dataGridViewComboBoxColum.Items.Clear();
            // Unassigned is always the first item, followed by the map names in collection order.
            _dataGridViewComboBoxColum.Items.Add(Unassigned);
            List<Map> maps = _assetCollection == null ? new List<Map>() : _assetCollection.Maps.Cast<Map>().ToList();
            foreach (Map map in maps)
            {
                _dataGridViewComboBoxColum.Items.Add(map.Name);
            }

            var acrNamespaces = new List<short> { (short)Node.NamespaceID.eDoor, (short)Node.NamespaceID.eElevator };
            // The context is used only for the reader lookups and is disposed before the cabinet
            // rows are added, since those need no database data.
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Loads only the controllers that some reader points to, with duplicate IDs
                // removed.
                var scpIds = _allDoors.Where(acr => acr.SCP_ID.HasValue).Select(acr => acr.SCP_ID.Value).Distinct().ToList();
                var controllers = context.SCPs.Where(scp => scpIds.Contains(scp.SCP_ID)).ToList();
                // Door and elevator nodes are loaded once and matched in memory to readers by
                // ACR_ID.
                var pointNodes = context.Nodes.Where(n => acrNamespaces.Contains(n.NameSpace_ID)).ToList();
                var placeNodes = context.Nodes.Where(n => n.NameSpace_ID == (short)Node.NamespaceID.eScp
                    || n.NameSpace_ID == (short)Node.NamespaceID.eChannel || n.NameSpace_ID == (short)Node.NamespaceID.eSite).ToList();
                // Returns the name of the node with this namespace and ID, or an empty string if
                // there is none, so an ID of -1 shows as blank.
                Func<short, short, string> placeName = (namespaceId, id) =>
                    placeNodes.Where(n => n.NameSpace_ID == namespaceId && n.Node_ID == id).Select(n => n.Name).FirstOrDefault() ?? string.Empty;

                foreach (AccessControlReader acr in _allDoors)
                {
                    // A reader with no matching door or elevator node gets no row.
                    Node node = pointNodes.FirstOrDefault(n => n.Node_ID == acr.ACR_ID);
                    if (node == null)
                    {
                        continue;
                    }
                    var scp = controllers.FirstOrDefault(c => c.SCP_ID == acr.SCP_ID);
                    // If the controller record is missing, the site and channel become -1; a
                    // reader with no SCP_ID gets controller -1, and each -1 shows as an empty
                    // name.
                    short siteId = scp?.SITE_ID ?? -1;
                    short channelId = scp?.Channel_ID ?? -1;
                    short controllerId = acr.SCP_ID ?? -1;
                    AddPointRow(node, siteId, placeName((short)Node.NamespaceID.eSite, siteId), channelId,
                        placeName((short)Node.NamespaceID.eChannel, channelId), controllerId, placeName((short)Node.NamespaceID.eScp, controllerId), maps);
                }
            }

            // Cabinets are not tied to a site, channel or controller, so those columns get -1 and
            // empty names.
            foreach (Node cabinet in _allCabinets)
            {
                AddPointRow(cabinet, -1, string.Empty, -1, string.Empty, -1, string.Empty, maps);
            }
        }

        /// <summary>
        /// Adds one grid row, ticked and given its saved map when the icon already holds this node.
        /// </summary>
        private void AddPointRow(Node node, short siteId, string site, short channelId, string channel, short controllerId, string controller, List<Map> maps)
        {
            // A point matches on both node ID and namespace; the cast to nullable makes
            // FirstOrDefault return null rather than a default point, and a null AllPoints counts
            // as empty.
            IndicatorIconPoint? point = (_indicatorIcon.AllPoints ?? new List<IndicatorIconPoint>())
                .Where(p => p.NodeId == node.Node_ID && p.NamespaceId == node.NameSpace_ID).Cast<IndicatorIconPoint?>().FirstOrDefault();
            // Map name found by MapId; a point with no map, or whose map is gone, shows
            // Unassigned.
            string mapName = point.HasValue ? maps.Where(m => m.MapId == point.Value.MapId).Select(m => m.Name).FirstOrDefault() : null;
            // Point type is the text after the last '.' in UI_ID, e.g. "X.Y.Door" gives "Door";
            // with no '.', LastIndexOf returns -1, so the whole string is kept.
            string pointType = node.UI_ID == null ? string.Empty : node.UI_ID.Substring(node.UI_ID.LastIndexOf('.') + 1);
            _dataGridViewPoints.Rows.Add(point.HasValue, node.NameSpace_ID, pointType, siteId, site, channelId, channel,
                controllerId, controller, node.Node_ID, node.Name, mapName ?? Unassigned);
        }

        /// <summary>
        /// Cabinets open directly by ID; doors and monitor points are found by walking the ConfigHW
        /// site tree by site, channel and controller ID. On OK the grid is rebuilt.
        /// </summary>
        private void OpenItemPropertiesDialog(LinkNode sitesLinkNode, short siteId, short channelId, short controllerId, short pointId, short namespaceId)
        {
            DialogResult dialogResult = DialogResult.None;

            if (namespaceId == (int)NamespaceIDs.Cabinet)
            {
                Cabinet cabinet = new Cabinet(pointId, null);
                dialogResult = cabinet.PropertiesDialog(_MasterImageList, false);
            }
            else if (namespaceId == (int)NamespaceIDs.Door || namespaceId == (int)NamespaceIDs.MonitorPoint)
            {
                Door door = null;
                MonitorPoint monitorPoint = null;

                // The first child of a site holds its channels, and the first child of a channel
                // holds its controllers.
                foreach (var site in sitesLinkNode.Children.Where(currentSite => currentSite.Id == siteId).Select(currentSite => currentSite.Children[0]))
                {
                    foreach (var scp in site.Children.Where(currentChannel => currentChannel.Id == channelId).Select(currentChannel => currentChannel.Children[0]))
                    {
                        foreach (var controller in scp.Children.Where(currentController => currentController.Id == controllerId))
                        {
                            // The controller's access object is created when first needed and
                            // stored on the link node, where later clicks reuse it.
                            if (controller.AccessObjectLink == null)
                            {
                                controller.AccessObjectLink = LinkNodeManager.CreateAccessObject(controller);
                            }

                            var scpController = (SCP)controller.AccessObjectLink;
                            if (namespaceId == (int)NamespaceIDs.Door)
                            {
                                // A door is matched on AcrId, while a monitor point below is
                                // matched on Node_ID.
                                door = scpController.SCPDoors.Cast<Door>().FirstOrDefault(currentDoor => currentDoor.AcrId == pointId);
                                break;
                            }
                            else if (namespaceId == (int)NamespaceIDs.MonitorPoint)
                            {
                                var currentMonitorPointCollection = LinkNodeManager.GetCollectionFromChildren<MonitorPointCollection>(controller);
                                foreach (MonitorPoint currentMonitorPoint in currentMonitorPointCollection.Cast<MonitorPoint>().Where(currentGlobalObject => currentGlobalObject.Node_ID == pointId))
                                {
                                    monitorPoint = currentMonitorPoint;
                                    break;
                                }
                            }
                            // These breaks leave each loop after its first matching element, so
                            // only the first matching site, channel and controller are searched.
                            break;
                        }
                        break;
                    }
                    break;
                }

                if(door != null)
                {
                    // Without View permission a message is shown instead, and dialogResult stays
                    // None.
                    if (!door.UserHasComponentPermission(AccessPermissionType.View))
                    {
                        MessageBox.Show(ResUI.This_object_is_built_using_objects_you_do_not_have_permission_to_view___Please_notify_your_Security_Administrator_, ResUI.Permission_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                    else
                    {
                        dialogResult = door.PropertiesDialog(_MasterImageList, false);
                    }
                }
                else if (monitorPoint != null)
                {
                    if (!monitorPoint.UserHasComponentPermission(AccessPermissionType.View))
                    {
                        MessageBox.Show(ResUI.This_object_is_built_using_objects_you_do_not_have_permission_to_view___Please_notify_your_Security_Administrator_, ResUI.Permission_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                    else
                    {
                        dialogResult = monitorPoint.PropertiesDialog(_MasterImageList, false);
                    }
                }
            }

            // Any result other than OK, including no point found, leaves the grid untouched.
            if (dialogResult != DialogResult.OK)
            {
                return;
            }

            // GetControls first saves the current ticks, maps and text into the icon; the rebuild
            // then reads them back, so the user's unsaved edits survive.
            GetControls();
            RefreshAcrs();
            PopulateGroupControls();
        }

        /// <summary>
        /// Shows MapChooser; selected visible rows get the chosen map and a tick, and every other
        /// row's map name is checked again against the maps.
        /// </summary>
        private void ToolStripMenuItemAssignAllClick(object sender, EventArgs e)
        {
            MapCollection maps = _assetCollection.Maps;
            var mapChooser = new MapChooser(_assetCollection.Maps, false);
            DialogResult result = mapChooser.ShowDialog();

            // If no map is chosen, nothing changes; an OK result is also needed before selected
            // rows are changed.
            if (mapChooser.SelectedMap != null)
            {
                foreach (DataGridViewRow row in _dataGridViewPoints.Rows)
                {
                    var comboBoxCell = (DataGridViewComboBoxCell)row.Cells[_dataGridViewComboBoxColum.Index];
                    string currentValue = comboBoxCell.Value.ToString();
                    short currentMapId = -1;
                    var map = maps.Cast<Map>().FirstOrDefault(s => s.Name == currentValue);
                    if (map != null)
                    {
                        currentMapId = map.Node_ID;
                    }

                    // Rows hidden by the filter keep their value even when they are selected.
                    if (row.Selected && row.Visible && result == DialogResult.OK)
                    {
                        // A chosen map with an empty name leaves the cell as it was.
                        if (string.IsNullOrEmpty(mapChooser.SelectedMap.Name))
                        {
                            comboBoxCell.Value = currentValue;
                        }
                        else
                        {
                            comboBoxCell.Value = mapChooser.SelectedMap.Name;
                            // Written as 1; GetControls reads it as ticked through
                            // Convert.ToBoolean.
                            row.Cells[_dataGridViewCheckBoxColumnIsSelected.Index].Value = 1;
                        }
                    }
                    else if (currentValue == Unassigned)
                    {
                        comboBoxCell.Value = currentValue;
                    }
                    else
                    {
                        // Matched by Node_ID from the name lookup above; a name that matched no
                        // map leaves currentMapId at -1 for this lookup, and no match shows
                        // Unassigned.
                        var matchingMap = _assetCollection.Maps.ToList().FirstOrDefault(s => s.Node_ID == currentMapId);
                        if (matchingMap == null)
                        {
                            comboBoxCell.Value = Unassigned;
                        }
                        else
                        {
                            comboBoxCell.Value = matchingMap.Name;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Each selected row gets Unassigned and loses its tick, so GetControls leaves it out of
        /// AllPoints.
        /// </summary>
        private void ToolStripMenuItemClearAllClick(object sender, EventArgs e)
        {
            int timezoneIndex = _dataGridViewPoints.Columns.IndexOf(_dataGridViewComboBoxColum);

            foreach (DataGridViewRow row in _dataGridViewPoints.SelectedRows)
            {
                row.Cells[timezoneIndex].Value = Unassigned;
                row.Cells[_dataGridViewCheckBoxColumnIsSelected.Index].Value = 0;
            }
        }

        private void OnCellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
        }

        /// <summary>
        /// Header clicks (index -1) are ignored; only the name link opens a dialog, and the row's
        /// hidden ID cells supply the keys for the tree search.
        /// </summary>
        private void OnCellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                if (e.ColumnIndex != -1 && e.RowIndex != -1)
                {
                    var namespaceCell = (DataGridViewTextBoxCell)_dataGridViewPoints.Rows[e.RowIndex].Cells[_dataGridViewTextBoxColumnNamespaceId.Index];
                    var siteIdCell = (DataGridViewTextBoxCell)_dataGridViewPoints.Rows[e.RowIndex].Cells[_dataGridViewTextBoxColumnSiteId.Index];
                    var channelIdCell = (DataGridViewTextBoxCell)_dataGridViewPoints.Rows[e.RowIndex].Cells[_dataGridViewTextBoxColumnChannelId.Index];
                    var controllerIdCell = (DataGridViewTextBoxCell)_dataGridViewPoints.Rows[e.RowIndex].Cells[_dataGridViewTextBoxColumnControllerId.Index];
                    var pointIdCell = (DataGridViewTextBoxCell)_dataGridViewPoints.Rows[e.RowIndex].Cells[_dataGridViewTextBoxPointId.Index];
                    // Place IDs are -1 for cabinets and for readers without a controller;
                    // OpenItemPropertiesDialog does not use them for cabinets.
                    short namespaceId = Convert.ToInt16(namespaceCell.Value);
                    short siteId = Convert.ToInt16(siteIdCell.Value);
                    short channelId = Convert.ToInt16(channelIdCell.Value);
                    short controllerId = Convert.ToInt16(controllerIdCell.Value);
                    short pointId = Convert.ToInt16(pointIdCell.Value);
                    ConfigHW configHW = Application.OpenForms.OfType<ConfigHW>().FirstOrDefault(f => f != null);
                    LinkNode sitesLinkNode = configHW.Sites;
                    if (e.ColumnIndex == _dataGridViewLinkColumnPoint.Index)
                    {
                        OpenItemPropertiesDialog(sitesLinkNode, siteId, channelId, controllerId, pointId, namespaceId);
                    }
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }

        /// <summary>
        /// A right-click outside a multi-row selection moves the current cell to the clicked row,
        /// which with FullRowSelect selects that row; a right-click inside the selection keeps it
        /// so the menu acts on every selected row.
        /// </summary>
        private void OnCellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.ColumnIndex >= 0 && e.RowIndex >= 0)
            {
                if (e.Button == MouseButtons.Right)
                {
                    DataGridViewRow row = _dataGridViewPoints.Rows[e.RowIndex];
                    if (_dataGridViewPoints.SelectedRows.Count <= 1 || !_dataGridViewPoints.SelectedRows.Contains(row))
                    {
                        _dataGridViewPoints.CurrentCell = row.Cells[e.ColumnIndex];
                    }
                }

                _lastRow = e.RowIndex;

                if (_dataGridViewPoints.SelectedRows.Count > 1)
                {
                    // Clearing first keeps the same two items from being added again on each
                    // click.
                    _contextMenuStripTimeZone.Items.Clear();
                    _contextMenuStripTimeZone.Items.AddRange(_toolStripMenuItemsMultiItem);
                }
            }
        }

        /// <summary>
        /// Leaving the search box shows every row again, undoing the filter.
        /// </summary>
        private void UcFilterSearchCtrlLeave(object sender, EventArgs e)
        {
            try
            {
                foreach (DataGridViewRow row in _dataGridViewPoints.Rows)
                {
                    row.Visible = true;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }

        private void UcFilterSearchCtrlTextChanged(object sender, EventArgs e)
        {
            ApplyFilter();
        }

        /// <summary>
        /// Grid data errors, such as a combo value not in the item list, are silenced instead of
        /// raising the default error dialog.
        /// </summary>
        private void OnDataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            e.ThrowException = false;
        }

        /// <summary>
        /// Commits a tick or combo edit at once so the cell Value reflects it, rather than waiting
        /// for the cell to lose focus.
        /// </summary>
        private void OnCellDirtyStateChanged(object sender, EventArgs e)
        {
            _dataGridViewPoints.CommitEdit(DataGridViewDataErrorContexts.Commit);
        }

        /// <summary>
        /// With KeyPreview on, Ctrl+A selects every row even while a child control has focus.
        /// </summary>
        private void AccessGroupGlobalPropertiesKeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.A && e.Control)
            {
                _dataGridViewPoints.SelectAll();
            }
        }

        /// <summary>
        /// The grid reuses one editing control for many cells, so each handler is removed before
        /// being added to keep a single subscription.
        /// </summary>
        private void _dataGridViewPoints_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            if (_dataGridViewPoints.CurrentCell.ColumnIndex == _dataGridViewComboBoxColum.Index)
            {
                if (e.Control is ComboBox)
                {
                    var comboBox = e.Control as ComboBox;
                    if (comboBox != null)
                    {
                        comboBox.SelectedIndexChanged -= ComboBoxSelectionChanged;
                        comboBox.SelectedIndexChanged += ComboBoxSelectionChanged;
                        comboBox.DropDown -= ComboBoxDropDown;
                        comboBox.DropDown += ComboBoxDropDown;
                    }
                }
            }
        }

        /// <summary>
        /// Every row is scanned: a row whose edited value differs from its stored one, and is not
        /// Unassigned, is ticked and the new value is stored; picking Unassigned never removes a
        /// tick.
        /// </summary>
        private void ComboBoxSelectionChanged(object sender, EventArgs e)
        {
            // change checkbox highlight based on comboxbox change
            var comboBox = sender as ComboBox;
            if (comboBox == null)
            {
                return;
            }

            foreach (DataGridViewRow row in _dataGridViewPoints.Rows)
            {
                var comboBoxCell = (DataGridViewComboBoxCell)row.Cells[_dataGridViewComboBoxColum.Index];
                string value = comboBoxCell.EditedFormattedValue.ToString();
                if ((value != Unassigned) && (comboBoxCell.Value.ToString() != value))
                {
                    row.Cells[_dataGridViewCheckBoxColumnIsSelected.Index].Value = 1;
                    comboBoxCell.Value = value;
                }
            }
        }

        private static void ComboBoxDropDown(object sender, EventArgs e)
        {
            var comboBox = sender as ComboBox;
            if (comboBox == null)
            {
                return;
            }

            comboBox.BackColor = System.Drawing.Color.White;
        }
        #region Windows Form Designer generated code
        protected override void Dispose( bool disposing )
        {
            if( disposing && components != null )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }
        #region Windows Form Designer generated code
        /// <summary>
        /// Places the grid and the search box on the main tab, gives each control the same help
        /// topic and connects the grid and key events to the handlers above.
        /// </summary>
        private void InitializeComponent()
        {
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this._ucFilterSearch = new TelmeVan.Common.ucFilterSearch();
            this._dataGridViewPoints = new System.Windows.Forms.DataGridView();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewPoints)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            this._helpProvider.SetHelpKeyword(this._TabControlProperties, "HWConfig_UnderstandGlobalAG.htm ");
            this._helpProvider.SetHelpNavigator(this._TabControlProperties, System.Windows.Forms.HelpNavigator.Topic);
            this._TabControlProperties.Location = new System.Drawing.Point(7, 47);
            this._helpProvider.SetShowHelp(this._TabControlProperties, true);
            this._TabControlProperties.Size = new System.Drawing.Size(862, 518);
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._dataGridViewPoints);
            this._TabPageMain.Controls.Add(this._ucFilterSearch);
            this._helpProvider.SetHelpKeyword(this._TabPageMain, "HWConfig_UnderstandGlobalAG.htm ");
            this._helpProvider.SetHelpNavigator(this._TabPageMain, System.Windows.Forms.HelpNavigator.Topic);
            this._helpProvider.SetShowHelp(this._TabPageMain, true);
            this._TabPageMain.Size = new System.Drawing.Size(854, 492);
            this._TabPageMain.UseVisualStyleBackColor = true;
            this._TabPageMain.Controls.SetChildIndex(this._ucFilterSearch, 0);
            this._TabPageMain.Controls.SetChildIndex(this._dataGridViewPoints, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            // 
            // _TextBoxDescription
            // 
            this._helpProvider.SetHelpKeyword(this._TextBoxDescription, "HWConfig_UnderstandGlobalAG.htm ");
            this._helpProvider.SetHelpNavigator(this._TextBoxDescription, System.Windows.Forms.HelpNavigator.Topic);
            this._TextBoxDescription.Location = new System.Drawing.Point(96, 42);
            this._helpProvider.SetShowHelp(this._TextBoxDescription, true);
            this._TextBoxDescription.Size = new System.Drawing.Size(730, 40);
            // 
            // _TextBoxName
            // 
            this._helpProvider.SetHelpKeyword(this._TextBoxName, "HWConfig_UnderstandGlobalAG.htm ");
            this._helpProvider.SetHelpNavigator(this._TextBoxName, System.Windows.Forms.HelpNavigator.Topic);
            this._helpProvider.SetShowHelp(this._TextBoxName, true);
            // 
            // _LabelImage
            // 
            this._helpProvider.SetHelpKeyword(this._LabelImage, "HWConfig_UnderstandGlobalAG.htm ");
            this._helpProvider.SetHelpNavigator(this._LabelImage, System.Windows.Forms.HelpNavigator.Topic);
            this._helpProvider.SetShowHelp(this._LabelImage, true);
            // 
            // _LabelInstructions
            // 
            this._helpProvider.SetHelpKeyword(this._LabelInstructions, "HWConfig_UnderstandGlobalAG.htm ");
            this._helpProvider.SetHelpNavigator(this._LabelInstructions, System.Windows.Forms.HelpNavigator.Topic);
            this._helpProvider.SetShowHelp(this._LabelInstructions, true);
            this._LabelInstructions.Text = "Enter the information for this Indicator Icon";
            // 
            // _ButtonCancel
            // 
            this._helpProvider.SetHelpKeyword(this._ButtonCancel, "HWConfig_UnderstandGlobalAG.htm ");
            this._helpProvider.SetHelpNavigator(this._ButtonCancel, System.Windows.Forms.HelpNavigator.Topic);
            this._ButtonCancel.Location = new System.Drawing.Point(781, 585);
            this._helpProvider.SetShowHelp(this._ButtonCancel, true);
            // 
            // _ButtonOK
            // 
            this._helpProvider.SetHelpKeyword(this._ButtonOK, "HWConfig_UnderstandGlobalAG.htm ");
            this._helpProvider.SetHelpNavigator(this._ButtonOK, System.Windows.Forms.HelpNavigator.Topic);
            this._ButtonOK.Location = new System.Drawing.Point(677, 585);
            this._helpProvider.SetShowHelp(this._ButtonOK, true);
            // 
            // _LabelDescription
            // 
            this._helpProvider.SetHelpKeyword(this._LabelDescription, "HWConfig_UnderstandGlobalAG.htm ");
            this._helpProvider.SetHelpNavigator(this._LabelDescription, System.Windows.Forms.HelpNavigator.Topic);
            this._LabelDescription.Location = new System.Drawing.Point(8, 46);
            this._helpProvider.SetShowHelp(this._LabelDescription, true);
            // 
            // _LabelName
            // 
            this._helpProvider.SetHelpKeyword(this._LabelName, "HWConfig_UnderstandGlobalAG.htm ");
            this._helpProvider.SetHelpNavigator(this._LabelName, System.Windows.Forms.HelpNavigator.Topic);
            this._LabelName.Location = new System.Drawing.Point(8, 19);
            this._helpProvider.SetShowHelp(this._LabelName, true);
            // 
            // _checkSetDefault
            // 
            this._helpProvider.SetHelpKeyword(this._checkSetDefault, "HWConfig_UnderstandGlobalAG.htm ");
            this._helpProvider.SetHelpNavigator(this._checkSetDefault, System.Windows.Forms.HelpNavigator.Topic);
            this._checkSetDefault.Location = new System.Drawing.Point(10, 585);
            this._helpProvider.SetShowHelp(this._checkSetDefault, true);
            // 
            // _tabPagePermissions
            // 
            this._tabPagePermissions.Size = new System.Drawing.Size(854, 492);
            // 
            // _ucFilterSearch
            // 
            this._ucFilterSearch.DefaultText = ResUI.___Search;
            this._ucFilterSearch.FontStyle = System.Drawing.FontStyle.Regular;
            this._helpProvider.SetHelpKeyword(this._ucFilterSearch, "HWConfig_UnderstandGlobalAG.htm ");
            this._helpProvider.SetHelpNavigator(this._ucFilterSearch, System.Windows.Forms.HelpNavigator.Topic);
            this._ucFilterSearch.Location = new System.Drawing.Point(636, 92);
            this._ucFilterSearch.Name = "_ucFilterSearch";
            this._helpProvider.SetShowHelp(this._ucFilterSearch, true);
            this._ucFilterSearch.Size = new System.Drawing.Size(190, 20);
            this._ucFilterSearch.TabIndex = 24;
            // 
            // _dataGridViewPoints
            // 
            this._dataGridViewPoints.AllowUserToAddRows = false;
            this._dataGridViewPoints.AllowUserToDeleteRows = false;
            this._dataGridViewPoints.AllowUserToResizeRows = false;
            this._dataGridViewPoints.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this._dataGridViewPoints.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this._helpProvider.SetHelpKeyword(this._dataGridViewPoints, "HWConfig_UnderstandGlobalAG.htm ");
            this._helpProvider.SetHelpNavigator(this._dataGridViewPoints, System.Windows.Forms.HelpNavigator.Topic);
            this._dataGridViewPoints.Location = new System.Drawing.Point(11, 118);
            this._dataGridViewPoints.Name = "_dataGridViewPoints";
            this._dataGridViewPoints.RowHeadersVisible = false;
            this._dataGridViewPoints.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this._helpProvider.SetShowHelp(this._dataGridViewPoints, true);
            this._dataGridViewPoints.Size = new System.Drawing.Size(815, 361);
            this._dataGridViewPoints.TabIndex = 20;
            this._dataGridViewPoints.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.OnCellContentClick);
            this._dataGridViewPoints.CellMouseDown += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.OnCellMouseDown);
            this._dataGridViewPoints.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.OnCellValueChanged);
            this._dataGridViewPoints.CurrentCellDirtyStateChanged += new System.EventHandler(this.OnCellDirtyStateChanged);
            this._dataGridViewPoints.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.OnDataError);
            // 
            // IndicatorIconProperties
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(874, 614);
            this._helpProvider.SetHelpKeyword(this, "HWConfig_UnderstandGlobalAG.htm ");
            this._helpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.KeyPreview = true;
            this.Name = "IndicatorIconProperties";
            this._helpProvider.SetShowHelp(this, true);
            this.Text = "IndicatorIconProperties";
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.AccessGroupGlobalPropertiesKeyUp);
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewPoints)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion
        #endregion
    }
}
