/*
 * A modal form that edits which time zone applies to each floor of one elevator controller,
 * identified by CurrentElevatorACR. The caller sets the public properties and then calls
 * BuildDataViewGrid, which adds the columns and fills one row per floor from the database and from
 * ElevatorFloorMappingsActual. Each combo edit is committed at once and written into
 * MapFloorToTimeZone under a zero-based floor key. OK rewrites that map from every row before
 * closing. Context-menu items, chosen per click and per selection size, create or edit time zones
 * or assign or clear many floors at once, and rows showing a changed name are then updated.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.Extensions;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;
using Constant = TelmeVan.Access.Common.Constant;
using TimeZone = TelmeVan.Premisys.TimeZone;

namespace TelmeVan.AccessUI.PropertiesDialogs.Global
{
    public class ElevatorFloorTimezoneAssignment : Form
    {
        #region CONSTANTS
        /// <summary>
        /// Sentinel text shown in a combo cell when a floor has no time zone. Several handlers
        /// compare cell text with it directly, so the combo lists always put it first.
        /// </summary>
        public const string UNASSIGNED = "<NONE ASSIGNED>";

        #endregion

        #region INTERNAL MEMBERS

        private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnForEAL = null;
        private DataGridViewTextBoxColumn _dataGridViewTextBoxColumnForName = null;
        private DataGridViewComboBoxColumn _dataGridViewComboBoxColumnForEAL = null;
        readonly ContextMenuStrip _contextMenuStripTimeZone = new ContextMenuStrip();
        readonly ToolStripMenuItem _toolStripMenuItemEdit = new ToolStripMenuItem();
        readonly ToolStripMenuItem _toolStripMenuItemCreate = new ToolStripMenuItem();
        readonly ToolStripMenuItem _toolStripMenuItemAssignAll = new ToolStripMenuItem();
        readonly ToolStripMenuItem _toolStripMenuItemClearAll = new ToolStripMenuItem();
        private readonly ToolStripMenuItem[] _toolStripMenuItems_SingleItem;
        private readonly ToolStripMenuItem[] _toolStripMenuItems_MultiItem;
        private readonly TimeZoneCollection _timeZoneCollection;
        /// <summary>
        /// Names of the time zones the current user may read, rebuilt by GetAllTimezones and used
        /// as the choices in the time zone combo cells.
        /// </summary>
        private List<string> _timeZones;
        #endregion

        #region ELEVATORFLOORTIMEZONEASSIGNMENT
        /// <summary>
        /// The time zone collection passed in backs OpenTimeZoneDialog, CreateTimeZone, the
        /// permission checks on the context menu and the chooser used by Assign All. The grid
        /// columns are not created here; the caller must still call BuildDataViewGrid.
        /// </summary>
        public ElevatorFloorTimezoneAssignment(TimeZoneCollection timeZoneCollection)
        {
            InitializeComponent();

            _contextMenuStripTimeZone.Items.AddRange(new ToolStripItem[] { _toolStripMenuItemEdit, _toolStripMenuItemCreate });

            _toolStripMenuItemCreate.Text = Access.Common.ResUI.Create;
            _toolStripMenuItemEdit.Text = Access.Common.ResUI.Edit;
            _toolStripMenuItemAssignAll.Text = Access.Common.ResUI.Assign_All;
            _toolStripMenuItemClearAll.Text = Access.Common.ResUI.Clear_All;

            // These two fixed sets are swapped into the one context menu: Edit and Create for a
            // single row, Assign All and Clear All for a multi-row selection.
            _toolStripMenuItems_SingleItem = new ToolStripMenuItem[] { _toolStripMenuItemEdit, _toolStripMenuItemCreate };
            _toolStripMenuItems_MultiItem = new ToolStripMenuItem[] { _toolStripMenuItemAssignAll, _toolStripMenuItemClearAll };

            _contextMenuStripTimeZone.Items.AddRange(_toolStripMenuItems_SingleItem);

            _toolStripMenuItemCreate.Click += _toolStripMenuItemCreate_Click;
            _toolStripMenuItemEdit.Click += _toolStripMenuItemEdit_Click;
            _toolStripMenuItemAssignAll.Click += _toolStripMenuItemAssignAll_Click;
            _toolStripMenuItemClearAll.Click += _toolStripMenuItemClearAll_Click;

            _timeZoneCollection = timeZoneCollection;
            // The help file is looked up in a subfolder named for the current UI culture, for
            // example StartupPath\en-US\ when the culture is en-US.
            _helpProvider.HelpNamespace = Application.StartupPath + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\EvroTec.chm";
            _timeZones = new List<string>();
        }

        protected DataGridViewTextBoxColumn DataGridViewTextBoxColumnForEAL
        {
            get { return _dataGridViewTextBoxColumnForEAL; }
            set { _dataGridViewTextBoxColumnForEAL = value; }
        }
        #endregion

        #region PROERTIES

        public short CurrentElevatorACR { get; set; }
        public short TotalNumberOfFloors { get; set; }
        /// <summary>
        /// Outer key is the controller id, and the inner map goes from a zero-based floor index to
        /// a time zone id. Floor 3 in the grid is stored under key 2. It must be non-null before
        /// any cell is edited or OK is pressed.
        /// </summary>
        public Dictionary<short, Dictionary<short, short>> MapFloorToTimeZone { get; set; }
        /// <summary>
        /// Source the grid reads when it is built, using the same key layout as MapFloorToTimeZone.
        /// After any call to SetFloorTimeZone it refers to the same dictionary object as
        /// MapFloorToTimeZone.
        /// </summary>
        public Dictionary<short, Dictionary<short, short>> ElevatorFloorMappingsActual { get; set; }
        public Objects.Global.AccessGroupGlobal MainAccessGroupGlobal { get; set; }
        public List<Premisys.TimeZone> WorkingTimeZones { get; set; }
        public ImageList BaseImageList { get; set; }

        #endregion

        #region HELPER METHODS

        /// <summary>
        /// Finds the time zone with the given id by a linear scan and shows its properties dialog.
        /// It returns that dialog's result, and returns the name only when the result is OK. If no
        /// time zone matches, no dialog appears, and the result is Cancel with an empty name.
        /// </summary>
        private DialogResult OpenTimeZoneDialog(short timezoneid, out string timeZoneName)
        {
            var dr = DialogResult.Cancel;
            var tzName = string.Empty;

            TimeZone timezone = null;

            foreach (TimeZone currentElement in _timeZoneCollection)
            {
                if (currentElement.TimeZone_ID != timezoneid)
                    continue;

                timezone = currentElement;
                break;
            }

            if (timezone != null)
            {
                dr = timezone.PropertiesDialog(BaseImageList,false);

                if (dr == DialogResult.OK)
                {
                    tzName = timezone.Name;
                }
            }

            timeZoneName = tzName;

            return dr;
        }

        /// <summary>
        /// Entry point for the caller. It must be called once, after CurrentElevatorACR,
        /// TotalNumberOfFloors and ElevatorFloorMappingsActual are set, because BuildGrid adds
        /// columns again on every call.
        /// </summary>
        public void BuildDataViewGrid()
        {
            BuildGrid();
            BuildElevatorAccessLevelGrid(CurrentElevatorACR);
        }

        /// <summary>
        /// Adds the read-only floor number and floor name columns and the editable time zone combo
        /// column, in that order. Later code locates cells by these columns' Index values, not by
        /// fixed positions. The combo column owns the shared context menu, so the menu opens only
        /// from its cells.
        /// </summary>
        protected void BuildGrid()
        {
            _dataGridViewTextBoxColumnForEAL = new DataGridViewTextBoxColumn();
            _dataGridViewTextBoxColumnForEAL.HeaderText = Access.Common.ResUI.Floor;
            _dataGridViewTextBoxColumnForEAL.ReadOnly = true;
            _dataGridViewTextBoxColumnForEAL.Width = 60;
            _dataGridViewTextBoxColumnForEAL.SortMode = DataGridViewColumnSortMode.Automatic;

            _dataGridViewTextBoxColumnForName = new DataGridViewTextBoxColumn();
            _dataGridViewTextBoxColumnForName.HeaderText = "Floor Name";
            _dataGridViewTextBoxColumnForName.ReadOnly = true;
            _dataGridViewTextBoxColumnForName.Width = 140;
            _dataGridViewTextBoxColumnForName.SortMode = DataGridViewColumnSortMode.Automatic;

            _dataGridViewComboBoxColumnForEAL = new DataGridViewComboBoxColumn();
            _dataGridViewComboBoxColumnForEAL.HeaderText = Access.Common.ResUI.Time_Zone__Right_Click_to_Create_or_Edit_;
            _dataGridViewComboBoxColumnForEAL.Width = 175;

            _dataGridViewComboBoxColumnForEAL.ContextMenuStrip = _contextMenuStripTimeZone;
             _dataGridViewComboBoxColumnForEAL.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;

            _dataGridViewElevatorAccessLevels.Columns.Add(_dataGridViewTextBoxColumnForEAL);
            _dataGridViewElevatorAccessLevels.Columns.Add(_dataGridViewTextBoxColumnForName);
            _dataGridViewElevatorAccessLevels.Columns.Add(_dataGridViewComboBoxColumnForEAL);
        }

        /// <summary>
        /// Records one floor's time zone as soon as a combo cell changes. Ids of -1 or below are
        /// ignored, so such a value never overwrites or removes an existing entry. For example, id
        /// 5 on row 2 of controller 7 makes MapFloorToTimeZone[7][2] = 5, creating the inner map if
        /// controller 7 has none yet.
        /// </summary>
        private void SetFloorTimeZone(int timeZoneId, short acrID, int floorNum)
        {
            if (timeZoneId <= -1)
                return;

            if (MapFloorToTimeZone.ContainsKey(acrID))
            {
                // The inner map is replaced with the result of Clone, which is updated and then
                // stored back under the same key, rather than being changed where it is.
                var floormap = MapFloorToTimeZone[acrID].Clone();

                if (floormap.ContainsKey((short)floorNum))
                    floormap[(short)floorNum] = (short)timeZoneId;
                else
                    floormap.Add((short)floorNum, (short)timeZoneId);

                MapFloorToTimeZone[acrID] = floormap;
            }
            else
            {
                var floorMap = new Dictionary<short, short>();
                floorMap.Add((short)floorNum, (short)timeZoneId);

                MapFloorToTimeZone.Add(acrID, floorMap);
            }

            // From this point both properties refer to one dictionary, so ElevatorTimeZoneIdx sees
            // later edits when the grid is rebuilt.
            ElevatorFloorMappingsActual = MapFloorToTimeZone;
        }

        /// <summary>
        /// Refreshes the permitted time zone names and then rebuilds every row for floors 1 through
        /// TotalNumberOfFloors. Each row holds the floor number, the floor name from the node
        /// linked to the ElevatorFloor record, and the name of the mapped time zone or UNASSIGNED.
        /// If TotalNumberOfFloors is zero or less, the grid is left empty. Failures go to the
        /// application exception handler, which decides whether to rethrow.
        /// </summary>
        protected void BuildElevatorAccessLevelGrid(short acrID,bool isCabinetElevator = false)
        {
            DataGridViewRowCollection dataGridViewRowsForAL;
            try
            {
                GetAllTimezones();
                _dataGridViewElevatorAccessLevels.Rows.Clear();
                dataGridViewRowsForAL = _dataGridViewElevatorAccessLevels.Rows;

                // Loop counters are one-based floor numbers, while map keys are zero-based, hence
                // floorIndex - 1 below.
                for (var floorIndex = 1; floorIndex <= TotalNumberOfFloors; floorIndex++)
                {
                    var floorDisplayRecords = new List<Object> { floorIndex };
                    bool isVisible = true;
                    // A new data context is opened and disposed for each floor, so each row costs
                    // its own database lookups.
                    using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                    {
                        var floor = db.ElevatorFloors.FirstOrDefault(s => s.ACR_ID == acrID
                                                                       && s.FloorNumber == floorIndex);

                        if (floor != null)
                        {
                            var nodeInfo = db.Nodes.FirstOrDefault(s => s.Node_ID == floor.Node_ID
                                                                     && s.NameSpace_ID == NameSpaceIdEnum.ElevatorFloor);
                            if(nodeInfo != null)
                            {
                                // Only when isCabinetElevator is true are floors the user cannot
                                // read hidden, and the row is still added. BuildDataViewGrid
                                // passes false, so through that path every row stays visible.
                                if(isCabinetElevator)
                                {
                                    if(!GroupSecurity.UserHasObjectPermission((int)nodeInfo.Node_ID, typeof(ElevatorFloor).FullName, AccessPermissionType.Read))
                                    {
                                        isVisible = false;
                                    }
                                }
                            }
                            // A floor record without a matching node still gets a null name cell.
                            // A floor with no record gets only the number cell, and the name cell
                            // stays empty.
                            floorDisplayRecords.Add(nodeInfo?.Name);
                        }
                    }

                    // Add returns the new row's index, which is used to set its visibility and its
                    // time zone cell.
                    var i = dataGridViewRowsForAL.Add(floorDisplayRecords.ToArray());
                    _dataGridViewElevatorAccessLevels.Rows[i].Visible = isVisible;
                    // The combo column's items are reset on every pass of the loop, to UNASSIGNED
                    // followed by the permitted names, before the cell value is set.
                    _dataGridViewComboBoxColumnForEAL.Items.Clear();
                    _dataGridViewComboBoxColumnForEAL.Items.Add(UNASSIGNED);
                    _dataGridViewComboBoxColumnForEAL.Items.AddRange(_timeZones.ToArray());

                    // All time zones are enumerated here, not only the permitted ones. A mapped id
                    // outside _timeZones still shows its name, and OnDataError keeps a value
                    // missing from the list from raising an exception.
                    var timeZones = Premisys.TimeZone.Enumerate();
                    // Returns -1 when the controller or floor has no entry, and no TimeZone_ID is
                    // then expected to match, so the cell shows UNASSIGNED.
                    var floorTimeZoneId = ElevatorTimeZoneIdx(acrID, (short)(floorIndex - 1));
                    var floorTimeZone = timeZones.FirstOrDefault(tz => tz.TimeZone_ID == floorTimeZoneId);

                    var floorTimeZoneName = UNASSIGNED;

                    if (floorTimeZone != null)
                    {
                        floorTimeZoneName = floorTimeZone.ToString();
                    }

                    _dataGridViewElevatorAccessLevels.Rows[i].
                        Cells[_dataGridViewComboBoxColumnForEAL.Index].Value = floorTimeZoneName;
                }
            }
            catch (Data.IDDataException dataException)
            {
                // Data-layer exceptions go to the handler as they are and are rethrown with their
                // own stack trace only if the handler returns true.
                if (AppContext.One.ExHandler.Handle(dataException))
                    throw;
            }
            catch (Exception exception)
            {
                // Any other failure is wrapped as a property-load failure before it is handed to
                // the handler.
                var ex = new Data.AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, exception);

                if (AppContext.One.ExHandler.Handle(ex))
                    throw ex;
            }
        }

        /// <summary>
        /// Looks up a floor's time zone id in ElevatorFloorMappingsActual and returns -1 when
        /// either the controller or the zero-based floor key is absent.
        /// </summary>
        private int ElevatorTimeZoneIdx(short acrID, short floorNumber)
        {
            var timeZoneIndex = -1;

            if (ElevatorFloorMappingsActual.ContainsKey(acrID))
            {
                var ALMap = ElevatorFloorMappingsActual[acrID];
                if (ALMap.ContainsKey(floorNumber))
                {
                    timeZoneIndex = ALMap[floorNumber];
                }
            }

            return timeZoneIndex;
        }

        /// <summary>
        /// Called on OK. It rewrites the current controller's map from every grid row, so the saved
        /// state matches the grid even for bulk changes made while CellValueChanged was unhooked.
        /// Unlike SetFloorTimeZone, it also writes -1 entries, and it changes the existing inner
        /// map in place.
        /// </summary>
        private void FloorToTimeZone()
        {
            try
            {
                foreach (DataGridViewRow row in _dataGridViewElevatorAccessLevels.Rows)
                {
                    var floorTextCell = (DataGridViewTextBoxCell)row.Cells[_dataGridViewTextBoxColumnForEAL.Index];
                    var cell = (DataGridViewComboBoxCell)row.Cells[_dataGridViewComboBoxColumnForEAL.Index];

                    // A null cell value is stored as -1. Any text is converted back to an id by
                    // TimeZone.TimeZoneIndex, including the UNASSIGNED sentinel.
                    var smcTimeZoneIndex = (short)-1;

                    if (cell.Value != null)
                    {
                        smcTimeZoneIndex = (short)Premisys.TimeZone.TimeZoneIndex(cell.Value.ToString());
                    }

                    // The key comes from the floor number shown in the row, not from the row
                    // position. Floor 3 becomes key 2 even if the rows have been sorted.
                    var dataGridellRowIndex = System.Convert.ToInt16(floorTextCell.Value);
                    dataGridellRowIndex--;

                    if (MapFloorToTimeZone.ContainsKey(CurrentElevatorACR))
                    {
                        var value = MapFloorToTimeZone[CurrentElevatorACR];
                        if (value.ContainsKey(dataGridellRowIndex))
                        {
                            value[dataGridellRowIndex] = smcTimeZoneIndex;
                        }
                        else
                        {
                            value.Add(dataGridellRowIndex, smcTimeZoneIndex);
                        }

                        // The inner map was changed in place above, so this store writes back the
                        // same object.
                        MapFloorToTimeZone[CurrentElevatorACR] = value;
                    }
                    else
                    {
                        var value = new Dictionary<short, short>();
                        value.Add(System.Convert.ToInt16(dataGridellRowIndex), smcTimeZoneIndex);
                        MapFloorToTimeZone.Add(CurrentElevatorACR, value);
                    }
                }
            }
            catch (Exception exception)
            {
                var ex = new Data.AccessUIException(Constant.ExceptionFailAccessBoPropertySave, exception);
                if (AppContext.One.ExHandler.Handle(ex))
                    throw ex;
            }

        }

        /// <summary>
        /// Adds a new child to the time zone collection and opens its properties dialog in creation
        /// mode. Cancel removes and deletes the new element and returns an empty string. Any other
        /// result keeps it, tells the user, and returns its name. An exception also returns an
        /// empty string unless the handler rethrows it.
        /// </summary>
        private string CreateTimeZone()
        {
            var newTimeZone = string.Empty;

            try
            {
                var element = (Access.Common.AccessBO)_timeZoneCollection.AddChild();

                if (element != null)
                {
                    var dr = element.PropertiesDialog(BaseImageList,true);

                    // Only Cancel counts as abandoning the new time zone; closing with any other
                    // dialog result keeps it.
                    if (dr == DialogResult.Cancel)
                    {
                        _timeZoneCollection.RemoveChild(element);
                        element.Delete();
                    }
                    else
                    {
                        newTimeZone = element.Name;
                        MessageBox.Show(ResUI.TimeZoneCreatedDownloadMsg, ResUI.TimeZoneCreation, MessageBoxButtons.OK);
                    }
                }
            }
            catch (Data.IDDataException dataException)
            {
                if (AppContext.One.ExHandler.Handle(dataException))
                    throw;
            }
            catch (Exception exception)
            {
                exception.WriteToTrace();
                var ex = new Data.AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, exception);
                if (AppContext.One.ExHandler.Handle(ex))
                    throw ex;
            }

            // Callers treat the empty string as "nothing created" and leave the cell unchanged.
            return newTimeZone;
        }

        /// <summary>
        /// Rebuilds _timeZones from a fresh enumeration and keeps only the time zones the user may
        /// read. It also replaces WorkingTimeZones with the full unfiltered list. Names are taken
        /// from each time zone's node.
        /// </summary>
        private void GetAllTimezones()
        {
            _timeZones.Clear();
            WorkingTimeZones = Premisys.TimeZone.Enumerate();

            foreach (var timeZone in WorkingTimeZones)
            {
                // Each time zone is cast to AccessUIBase to get its id and node, so every
                // enumerated element must be of that type or this throws.
                var hasPermission = GroupSecurity.UserHasObjectPermission((int)((AccessUIBase)timeZone).Id, typeof(TimeZone).FullName, AccessPermissionType.Read);

                if (hasPermission)
                {
                    _timeZones.Add(((AccessUIBase)timeZone).Node.Name);
                }
            }
        }

        /// <summary>
        /// Resets the combo column's choices to UNASSIGNED plus the permitted names without
        /// touching any cell values. OnCellBeginEdit calls it before every edit so that the list
        /// reflects time zones created or renamed meanwhile.
        /// </summary>
        void RefreshFloorsTimeZones()
        {
            GetAllTimezones();
            _dataGridViewComboBoxColumnForEAL.Items.Clear();
            _dataGridViewComboBoxColumnForEAL.Items.Add(UNASSIGNED);
            _dataGridViewComboBoxColumnForEAL.Items.AddRange(_timeZones.ToArray());
        }

        /// <summary>
        /// After a time zone edit, replaces each cell's own item list with the permitted names and
        /// changes every cell showing oldvalue to newvalue. Rows at UNASSIGNED are skipped
        /// entirely, so their item lists are left as they were.
        /// </summary>
        void RefreshFloorsTimeZones(string oldvalue, string newvalue)
        {
            GetAllTimezones();
            _dataGridViewElevatorAccessLevels.BeginEdit(false);
            foreach (DataGridViewRow row in _dataGridViewElevatorAccessLevels.Rows)
            {
                var cell = (DataGridViewComboBoxCell)row.Cells[_dataGridViewComboBoxColumnForEAL.Index];

                // A null cell value would throw here, so every row is expected to hold text, as
                // BuildElevatorAccessLevelGrid ensures.
                if (cell.Value.ToString() == UNASSIGNED)
                    continue;

                var updateCells = false;
                if (row.Cells[_dataGridViewComboBoxColumnForEAL.Index].Value.ToString() == oldvalue)
                {
                    updateCells = true;
                }

                ((DataGridViewComboBoxCell)row.Cells[_dataGridViewComboBoxColumnForEAL.Index]).Items.Clear();
                ((DataGridViewComboBoxCell)row.Cells[_dataGridViewComboBoxColumnForEAL.Index]).Items.AddRange(_timeZones.ToArray());

                // The value is set after the items are replaced, so the new name is already one of
                // the cell's choices.
                if (updateCells)
                {
                    row.Cells[_dataGridViewComboBoxColumnForEAL.Index].Value = newvalue;
                }
            }
            _dataGridViewElevatorAccessLevels.EndEdit();
        }

        /// <summary>
        /// Used by Assign All. Each row's current text is matched against the id-to-name map taken
        /// before the chooser opened, to recover the id that row referred to. When no name matches,
        /// FirstOrDefault yields 0, and 0 then selects an update only if a time zone with id 0
        /// exists.
        /// </summary>
        void RefreshFloorsTimeZones(Dictionary<int, string> previousTimeZoneMappings, DialogResult dialogResult, string selectedTimeZoneName)
        {
            foreach (DataGridViewRow musterManageFloorTimeZoneRow in _dataGridViewElevatorAccessLevels.Rows)
            {
                var currentCellTimeZoneValue = musterManageFloorTimeZoneRow.Cells[_dataGridViewComboBoxColumnForEAL.Index].Value.ToString();
                // If two ids shared a name, the first match in the map's enumeration order would
                // be used.
                var currentCellTimeZoneId = previousTimeZoneMappings.Where(d => d.Value == currentCellTimeZoneValue).Select(d => d.Key).FirstOrDefault();
                UpdateFloorTimeZone(musterManageFloorTimeZoneRow, dialogResult, selectedTimeZoneName, currentCellTimeZoneId);
            }
        }

        /// <summary>
        /// Applies the chooser result to one row. Selected rows take the chosen name when the
        /// chooser returned OK and a name was chosen. Other rows keep their time zone but are
        /// renamed if its current name differs.
        /// </summary>
        private void UpdateFloorTimeZone(DataGridViewRow row, DialogResult dialogResult, string selectedTimeZoneName, int currentCellTimeZoneId)
        {
            // The map is rebuilt for every row. Each call refreshes the hardware configuration's
            // asset collection, and the map is empty when that form is not open.
            var assignedTimeZoneIdToNames = CurrentAcrTimeZoneMappings();

            var cell = (DataGridViewComboBoxCell)row.Cells[_dataGridViewComboBoxColumnForEAL.Index];
            var currentCellTimeZoneName = cell.Value.ToString();

            // Selected rows always return here after an OK, even when nothing was chosen, so they
            // are never renamed.
            if (row.Selected && dialogResult == DialogResult.OK)
            {
                if (!string.IsNullOrEmpty(selectedTimeZoneName) && !currentCellTimeZoneName.Equals(selectedTimeZoneName))
                {
                    cell.Value = selectedTimeZoneName;
                }

                return;
            }

            //refresh cells whose timezone name has changed
            if (currentCellTimeZoneName != UNASSIGNED
                && assignedTimeZoneIdToNames.ContainsKey(currentCellTimeZoneId)
                && !currentCellTimeZoneName.Equals(assignedTimeZoneIdToNames[currentCellTimeZoneId]))
            {
                // For example, a cell showing "Day" whose id 4 is now named "Days" in the
                // refreshed map is changed to "Days".
                cell.Value = assignedTimeZoneIdToNames[currentCellTimeZoneId];
            }
        }

        #endregion

        #region EVENTS

        /// <summary>
        /// Keeps the context menu in step with the selection size. The Contains checks swap the
        /// menu only when it shows the wrong set, so repeated events in one mode do nothing.
        /// Selecting zero rows leaves the menu as it is.
        /// </summary>
        private void _dataGridViewElevatorAccessLevels_SelectionChanged(object sender, EventArgs e)
        {
            if ((_dataGridViewElevatorAccessLevels.SelectedRows.Count > 1) && !_contextMenuStripTimeZone.Items.Contains(_toolStripMenuItemAssignAll))
            {
                _contextMenuStripTimeZone.Items.Clear();
                _contextMenuStripTimeZone.Items.AddRange(_toolStripMenuItems_MultiItem);
            }
            else if ((_dataGridViewElevatorAccessLevels.SelectedRows.Count == 1) && !_contextMenuStripTimeZone.Items.Contains(_toolStripMenuItemCreate))
            {
                _contextMenuStripTimeZone.Items.Clear();
                _contextMenuStripTimeZone.Items.AddRange(_toolStripMenuItems_SingleItem);
            }
        }

        /// <summary>
        /// Opens a separate creation dialog for each selected row, and each row gets the time zone
        /// created for it.
        /// </summary>
        private void _toolStripMenuItemCreate_Click(object sender, EventArgs e)
        {
            foreach (DataGridViewRow row in this._dataGridViewElevatorAccessLevels.SelectedRows)
            {
                var cell = (DataGridViewComboBoxCell)row.Cells[this._dataGridViewComboBoxColumnForEAL.Index];
                var newTimeZone = CreateTimeZone();
                // Ends the grid's current edit before the combo list is refreshed and the new
                // value is assigned.
                this._dataGridViewElevatorAccessLevels.EndEdit();
                // Calls the begin-edit handler directly to rebuild the combo choices, so the newly
                // created name is in the list before the cell receives it.
                OnCellBeginEdit(null, null);

                // Setting the value fires CellValueChanged, which records the new id through
                // SetFloorTimeZone.
                if (newTimeZone != string.Empty)
                {
                    cell.Value = newTimeZone;
                }
            }
        }

        /// <summary>
        /// For each selected row that has a value, converts the shown name to an id and opens that
        /// time zone's properties. On OK, the row shows the returned name, and every other row
        /// still showing the old name is switched to it.
        /// </summary>
        private void _toolStripMenuItemEdit_Click(object sender, EventArgs e)
        {
            foreach (DataGridViewRow row in _dataGridViewElevatorAccessLevels.SelectedRows)
            {
                var cell = (DataGridViewComboBoxCell)row.Cells[_dataGridViewComboBoxColumnForEAL.Index];
                if (cell.Value != null)
                {
                    // Convert.ToInt16 throws if TimeZoneIndex returns a value outside the short
                    // range.
                    var smcTimeZoneIndex = System.Convert.ToInt16(Premisys.TimeZone.TimeZoneIndex(cell.Value.ToString()));
                    var newTimeZoneName = string.Empty;
                    var dr = OpenTimeZoneDialog(smcTimeZoneIndex, out newTimeZoneName);

                    if (dr == DialogResult.OK)
                    {
                        var oldvalue = string.Empty;
                        var newvalue = string.Empty;

                        // If OK came back with no name, oldvalue and newvalue both stay empty, so
                        // the refresh below only rebuilds item lists, because no row text equals
                        // the empty string.
                        if (newTimeZoneName != string.Empty)
                        {
                            _dataGridViewElevatorAccessLevels.BeginEdit(false);
                            oldvalue = cell.Value.ToString();
                            cell.Value = newTimeZoneName;
                            newvalue = cell.Value.ToString();
                            _dataGridViewElevatorAccessLevels.EndEdit();
                        }

                        // Other rows showing oldvalue are updated here while CellValueChanged is
                        // still attached, so each of those changes also reaches SetFloorTimeZone.
                        RefreshFloorsTimeZones(oldvalue, newvalue);
                    }
                }
            }
        }

        /// <summary>
        /// Lets the user pick one time zone for all selected rows, and the chooser may also rename
        /// existing time zones.
        /// </summary>
        private void _toolStripMenuItemAssignAll_Click(object sender, EventArgs e)
        {
            // The id-to-name snapshot is taken before the chooser opens, so names as they were can
            // still be matched to ids after a rename.
            var timeZoneMappings = CurrentAcrTimeZoneMappings();
            var timeZoneChooser = new TimeZoneChooser(_timeZoneCollection);
            var dialogResult = timeZoneChooser.ShowDialog();
            // Rebuilds the column's choices so that any name created or changed in the chooser can
            // be shown.
            RefreshFloorsTimeZones();
            // CellValueChanged is detached during the bulk update, so these cell changes do not
            // reach SetFloorTimeZone. They are saved only when OK runs FloorToTimeZone, and the
            // handler is attached again afterwards.
            _dataGridViewElevatorAccessLevels.CellValueChanged -= this.OnCellValueChanged;

            var selectedTimeZoneName = timeZoneChooser.SelectedTimeZone != null
                ? timeZoneChooser.SelectedTimeZone.Name
                : string.Empty;

            RefreshFloorsTimeZones(timeZoneMappings, dialogResult, selectedTimeZoneName);
            _dataGridViewElevatorAccessLevels.CellValueChanged += this.OnCellValueChanged;
        }

        /// <summary>
        /// Sets every selected row to UNASSIGNED. Each change fires CellValueChanged, but
        /// SetFloorTimeZone ignores it when TimeZoneIndex gives -1 or less for the sentinel. OK
        /// still records the final state through FloorToTimeZone.
        /// </summary>
        private void _toolStripMenuItemClearAll_Click(object sender, EventArgs e)
        {
            var dateGridViewTimeZoneColumnIndex = _dataGridViewElevatorAccessLevels.Columns.IndexOf(_dataGridViewComboBoxColumnForEAL);

            foreach (DataGridViewRow row in _dataGridViewElevatorAccessLevels.SelectedRows)
            {
                row.Cells[dateGridViewTimeZoneColumnIndex].Value = UNASSIGNED;
            }
        }

        /// <summary>
        /// The button's DialogResult is OK, so a modal caller sees OK once the map has been rebuilt
        /// from the grid.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            FloorToTimeZone();
            Close();
        }

        /// <summary>
        /// Closing does not undo anything. Changes already written by OnCellValueChanged remain in
        /// MapFloorToTimeZone, which is shared with the caller.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Commits a combo selection at once instead of when the cell loses focus, so
        /// CellValueChanged, and through it the map, updates as soon as a time zone is picked.
        /// </summary>
        private void OnCurrentCellDiryStateChanged(object sender, EventArgs e)
        {
            if (this._dataGridViewElevatorAccessLevels.CurrentCell is DataGridViewComboBoxCell)
            {
                this._dataGridViewElevatorAccessLevels.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
        }

        /// <summary>
        /// Turns a committed combo edit into a map update keyed by the row index. Exceptions are
        /// reported to the handler and never rethrown, which keeps a bad value from breaking the
        /// grid's event loop.
        /// </summary>
        private void OnCellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                // Header cells report -1 for the row or column, and those events are ignored.
                if ((e.ColumnIndex != -1) && (e.RowIndex != -1))
                {
                    var comboboxCell = (DataGridViewComboBoxCell)this._dataGridViewElevatorAccessLevels.Rows[e.RowIndex].Cells[this._dataGridViewComboBoxColumnForEAL.Index];

                    if (e.ColumnIndex == this._dataGridViewComboBoxColumnForEAL.Index)
                    {
                        int smcValue = Premisys.TimeZone.TimeZoneIndex(comboboxCell.Value.ToString());
                        // The row index is used as the zero-based floor key, so this matches
                        // FloorToTimeZone only while rows stay in floor order.
                        SetFloorTimeZone(smcValue, CurrentElevatorACR, e.RowIndex);
                    }
                }
            }

            catch (Exception exception)
            {
                AppContext.One.ExHandler.Handle(exception);
            }
        }

        /// <summary>
        /// Rebuilds the context menu for each mouse press on a data cell. A multi-row selection
        /// gets Assign All and Clear All. A single unassigned row gets Create only with update
        /// permission, and gets an empty menu without it. An assigned row gets Edit and Create with
        /// update permission, and Edit alone without it.
        /// </summary>
        private void OnCellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.ColumnIndex >= 0 && e.RowIndex >= 0)
            {
                // The selection count is read before any selection change made below, so it
                // reflects the state from before this click.
                if (_dataGridViewElevatorAccessLevels.SelectedRows.Count > 1)
                {
                    _contextMenuStripTimeZone.Items.Clear();
                    _contextMenuStripTimeZone.Items.AddRange(_toolStripMenuItems_MultiItem);
                }
                else
                {
                    var cell = (DataGridViewComboBoxCell)_dataGridViewElevatorAccessLevels.Rows[e.RowIndex].Cells[_dataGridViewComboBoxColumnForEAL.Index];

                    if (cell.Value.ToString() == UNASSIGNED)
                    {
                        _contextMenuStripTimeZone.Items.Clear();
                        if (_timeZoneCollection.UserHasPermission(AccessPermissionType.Update))
                        {
                            _contextMenuStripTimeZone.Items.Add(_toolStripMenuItemCreate);
                        }
                    }
                    else
                    {
                        _contextMenuStripTimeZone.Items.Clear();
                        if (_timeZoneCollection.UserHasPermission(AccessPermissionType.Update))
                        {
                            _contextMenuStripTimeZone.Items.AddRange(_toolStripMenuItems_SingleItem);
                        }
                        else
                        {
                            _contextMenuStripTimeZone.Items.Add(_toolStripMenuItemEdit);
                        }
                    }
                }

                // If the user selects a context menu on a cell thats not selected, change the selection
                if (e.Button == MouseButtons.Right)
                {
                    // With full-row selection, setting the current cell selects the clicked row. A
                    // right click therefore acts on that row unless it is already part of a
                    // multi-row selection.
                    var row = _dataGridViewElevatorAccessLevels.Rows[e.RowIndex];

                    if (_dataGridViewElevatorAccessLevels.SelectedRows.Count <= 1 ||
                        !_dataGridViewElevatorAccessLevels.SelectedRows.Contains(row))
                    {
                        _dataGridViewElevatorAccessLevels.CurrentCell = row.Cells[e.ColumnIndex];
                    }
                }
            }
        }

        /// <summary>
        /// Runs before any cell edit starts, including a direct call from the Create handler with
        /// null arguments, which the handler does not use.
        /// </summary>
        private void OnCellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            RefreshFloorsTimeZones();
        }

        /// <summary>
        /// Suppresses grid data errors, such as a cell value that is not among its combo choices,
        /// so they never surface as exceptions.
        /// </summary>
        private void OnDataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            e.ThrowException = false;
        }

        /// <summary>
        /// Builds a map from time zone id to current name using the hardware configuration form's
        /// asset collection. It returns an empty map when that form is not open. A duplicate id in
        /// the collection would make Add throw.
        /// </summary>
        private static Dictionary<int, string> CurrentAcrTimeZoneMappings()
        {
            var timeZoneIdToNames = new Dictionary<int, string>();
            // Only the first open instance of that form is used.
            var configHw = Application.OpenForms.OfType<ConfigHW>().FirstOrDefault();

            if (configHw != null)
            {
                configHw.RefreshAssetCollection();

                foreach (TimeZone timeZone in configHw.AssetCollection.TimeZones)
                {
                    // Add throws on a repeated id instead of overwriting the earlier entry.
                    timeZoneIdToNames.Add(timeZone.TimeZone_ID, timeZone.Name);
                }
            }

            return timeZoneIdToNames;
        }

        #endregion

        #region REQUIRED DESIGNER VARIABLES
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private IContainer components;

        /// <summary>
        /// Disposes the designer component container along with the form. The context menu and its
        /// items are created by field initializers and are not added to that container.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(ElevatorFloorTimezoneAssignment));
            this._dataGridViewElevatorAccessLevels = new System.Windows.Forms.DataGridView();
            this.btnOk = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewElevatorAccessLevels)).BeginInit();
            this.SuspendLayout();
            // 
            // _dataGridViewElevatorAccessLevels
            // 
            this._dataGridViewElevatorAccessLevels.AllowUserToAddRows = false;
            this._dataGridViewElevatorAccessLevels.AllowUserToDeleteRows = false;
            this._dataGridViewElevatorAccessLevels.AllowUserToResizeRows = false;
            this._dataGridViewElevatorAccessLevels.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this._helpProvider.SetHelpKeyword(this._dataGridViewElevatorAccessLevels, resources.GetString("_dataGridViewElevatorAccessLevels.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._dataGridViewElevatorAccessLevels, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_dataGridViewElevatorAccessLevels.HelpNavigator"))));
            resources.ApplyResources(this._dataGridViewElevatorAccessLevels, "_dataGridViewElevatorAccessLevels");
            this._dataGridViewElevatorAccessLevels.Name = "_dataGridViewElevatorAccessLevels";
            this._dataGridViewElevatorAccessLevels.RowHeadersVisible = false;
            this._dataGridViewElevatorAccessLevels.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this._helpProvider.SetShowHelp(this._dataGridViewElevatorAccessLevels, ((bool)(resources.GetObject("_dataGridViewElevatorAccessLevels.ShowHelp"))));
            this._dataGridViewElevatorAccessLevels.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.OnCellValueChanged);
            this._dataGridViewElevatorAccessLevels.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.OnCellBeginEdit);
            this._dataGridViewElevatorAccessLevels.CellMouseDown += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.OnCellMouseDown);
            this._dataGridViewElevatorAccessLevels.CurrentCellDirtyStateChanged += new System.EventHandler(this.OnCurrentCellDiryStateChanged);
            this._dataGridViewElevatorAccessLevels.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.OnDataError);
            this._dataGridViewElevatorAccessLevels.SelectionChanged += new System.EventHandler(this._dataGridViewElevatorAccessLevels_SelectionChanged);
            // 
            // btnOk
            // 
            this.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this._helpProvider.SetHelpKeyword(this.btnOk, resources.GetString("btnOk.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this.btnOk, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("btnOk.HelpNavigator"))));
            resources.ApplyResources(this.btnOk, "btnOk");
            this.btnOk.Name = "btnOk";
            this._helpProvider.SetShowHelp(this.btnOk, ((bool)(resources.GetObject("btnOk.ShowHelp"))));
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this._helpProvider.SetHelpKeyword(this.btnCancel, resources.GetString("btnCancel.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this.btnCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("btnCancel.HelpNavigator"))));
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this._helpProvider.SetShowHelp(this.btnCancel, ((bool)(resources.GetObject("btnCancel.ShowHelp"))));
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this._helpProvider.SetHelpKeyword(this.label1, resources.GetString("label1.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this.label1, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("label1.HelpNavigator"))));
            this.label1.Name = "label1";
            this._helpProvider.SetShowHelp(this.label1, ((bool)(resources.GetObject("label1.ShowHelp"))));
            // 
            // ElevatorFloorTimezoneAssignment
            // 
            this.AcceptButton = this.btnOk;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.label1);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this._dataGridViewElevatorAccessLevels);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this._helpProvider.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "ElevatorFloorTimezoneAssignment";
            this._helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewElevatorAccessLevels)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        /// <summary>
        /// Designer-created controls, assigned in InitializeComponent. The grid's event handlers
        /// are also attached there, before the constructor adds the column definitions.
        /// </summary>
        private DataGridView _dataGridViewElevatorAccessLevels;
        private Button btnOk;
        private Button btnCancel;
        private Label label1;
        private HelpProvider _helpProvider;

        #endregion
    }
}
