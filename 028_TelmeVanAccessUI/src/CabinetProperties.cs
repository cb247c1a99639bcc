/*
 * Edits one rack (Cabinet) and the reader, latches, monitor-point inputs, card formats and control
 * flags that belong to it, and can add linked racks. The constructor reads the cabinet and picks
 * the reader whose settings the tabs edit: the front reader, or the back reader when there is no
 * front one. LoadControls fills every tab from the cabinet and from lookups. GetControls writes
 * the controls back to the cabinet and reader objects and, when both readers exist, copies the
 * edited settings to the back reader. HandleOkEvent validates and saves; if a link label was
 * clicked, it then writes the new rack's node, latch nodes, elevator floor rows and time zones
 * straight to the database.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.Properties;
using TelmeVan.AccessUI.Security;
using TelmeVan.AccessUI.UserControls.CardFormats;
using TelmeVan.Common.Security;
using TelmeVan.CustomValidation;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.LookupTables;
using TelmeVan.Premisys;
using System.Data.SqlClient;
using System.Collections;
using TelmeVan.DAL;
using Cabinet = TelmeVan.AccessUI.Objects.Cabinet;

namespace TelmeVan.AccessUI
{
    public class CabinetProperties : PropertiesBase
    {
        /// <summary>
        /// Relay ids found free for the front latch of new linked racks, filled by
        /// SaveAvailableRelaysForLinks. CreateAdditionalCabinet takes the lowest one each time it
        /// runs, so a second link gets the next relay.
        /// </summary>
        private readonly List<int> _frontRelays = new List<int>();
        /// <summary>
        /// Relay ids found free for the back latch of new linked racks. For a full rack,
        /// SaveAvailableRelaysForLinks trims this list and _frontRelays to the same length, so each
        /// link gets one front relay and one back relay.
        /// </summary>
        private readonly List<int> _backRelays = new List<int>();
        private Cabinet _cabinet;
        /// <summary>
        /// Set by the right link label's click handler; HandleOkEvent clears it and creates the
        /// right-hand rack only after the form's own changes are saved.
        /// </summary>
        private bool _createRightLink;
        /// <summary>
        /// Set by the left link label's click handler; HandleOkEvent clears it and then creates the
        /// left-hand rack.
        /// </summary>
        private bool _createLeftLink;
        /// <summary>
        /// Reader whose timing, modes, card formats and control flags the dialog edits. When it is
        /// null, the mode controls are disabled, the card format and control flag tabs are removed,
        /// and validation of card formats always passes.
        /// </summary>
        protected ACR _AccessControlReader;
        /// <summary>
        /// True only while HandleOkEvent runs _FormValidator.Validate; the max unlock time
        /// validator sets it back to false when the value is in range.
        /// </summary>
        protected bool _CodeValidation = false;
        /// <summary>
        /// Card data format flag of every ACR on the cabinet's panel, keyed by ACR_ID and rebuilt
        /// by LoadAcrData. Validation and unassignment use it to tell whether another reader still
        /// relies on a format.
        /// </summary>
        private Dictionary<int, int> _MapAcrIdToCardDataFormatFlag;
        /// <summary>
        /// Largest number of card formats the panel holds, read once from the "CFMT" max count; -1
        /// means it has not been read yet. It also sets the size of the mask arrays that
        /// ACR.LoadCardDataMasks fills.
        /// </summary>
        private int _MaxCardFormats = -1;
        /// <summary>
        /// Indexed by a format's MercuryIndex. Converted to int, each entry gives the bits that
        /// mark the format as enabled for cardholders in a reader's CardDataFormatFlag.
        /// _AssetAdditionIndices plays the same part for assets.
        /// </summary>
        private ACR.CardFormatMask[] _CardholderAdditionIndices;
        private ACR.CardFormatMask[] _AssetAdditionIndices;
        private ACR.CardFormatCancelMask[] _CardholderCancelIndices;
        private ACR.CardFormatCancelMask[] _AssetCancelIndices;
        protected TabPage _TabPageInputs;
        private CustomValidator _CustomValidatorAssetCardFormat;
        private CustomValidator _CustomValidatorCardholderCardFormat;
        private System.ComponentModel.IContainer components;
        private TabPage _TabPageControlFlags;
        private TabPage _TabPageCardDataFormat;
        protected Label _LabelColorDescription;
        private Label _LabelAssignedColor;
        protected ListView _ListViewCardholderCardFormats;
        private Label _LabelAssets;
        private Label _LabelCardholders;
        private ColumnHeader _ColumnHeaderCardholderCardFormats;
        protected ComboBox _ComboBoxFrontReaderPort;
        protected Label _LabelFrontReaderPort;
        private HelpProvider helpProvider1;
        private DataGridView _gridControlFlags;
        private DataGridViewCheckBoxColumn _colControlChecked;
        private DataGridViewTextBoxColumn _colControlName;
        private DataGridViewTextBoxColumn _colControlDescription;
        private DataGridViewTextBoxColumn _colControlMaskValue;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        protected Panel _pnlCardholderFormats;
        private Panel _panelAssetCardFormats;
        protected ListView _ListViewAssetCardFormats;
        private ColumnHeader _ColumnHeaderAssetCardFormats;
        private Panel _panelFormatLegend;
        protected GroupBox _GroupBackDoorConfig;
        protected GroupBox _GroupFrontDoorConfig;
        protected GroupBox _groupModes;
        protected ComboBox _ComboBoxLedMode;
        protected Label _LabelLedMode;
        protected Label _LabelDefaultMode;
        protected ComboBox _ComboBoxDefaultMode;
        protected ComboBox _ComboBoxOfflineMode;
        protected Label _LabelOfflineMode;
        private TelmeVan.Report.GenericReportBuilder.dsImageReport dsImageReport1;

        private GroupBox _GroupBoxCabinetLinks;
        private GroupBox _GroupBoxMonitorPoints;
        private Label _labelRightLink;
        private Label _labelLeftLink;
        private ComboBox _ComboBoxBackDPI;
        private ComboBox _ComboBoxFrontDPI;
        private ComboBox _ComboBoxLeftMonitorPoint;
        private ComboBox _ComboBoxRightMonitorPoint;
        private PictureBox _PictureBoxCabinet;
        private ComboBox _ComboBoxTopMonitorPoint;
        private Label _labelFrontDPI;
        private Label _labelBackDPI;
        private Label _labelTopAccess;
        private Label _labelLeftAccess;
        private Label _labelRightAccess;
        private TextBox _TextBoxFrontLatchName;
        private Label label2;
        private TextBox _TextBoxFrontReaderName;
        private TextBox _TextBoxBackLatchName;
        private TextBox _TextBoxBackReaderName;
        protected ComboBox _ComboBoxBackReaderPort;
        protected Label label5;
        private Label _LabelBackLatchRelay;
        private Label _LabelFrontLatchRelay;
        private GroupBox _GroupUnlockTime;
        private TextBox _TextBoxMaxUnlockTime;
        private Label _LabelMaxUnlockTime;
        private Label _LabelFrontReaderName;
        private Label _LabelBackLatchName;
        private Label _LabelBackReaderPort;
        private Label _LabelBackReaderName;
        private ComboBox _ComboBoxBackElecLock;
        private ComboBox _ComboBoxFrontMechLock;
        private ComboBox _ComboBoxFrontElecLock;
        private Label _labelFrontMech;
        private Label _labelFrontElec;
        private Label _labelBackMech;
        private Label _labelBackElec;
        private ComboBox _ComboBoxBackMechLock;
        private Label _labelRightCabinetLink;
        private Label _labelLeftCabinetLink;
        private CustomValidator _customValidatorMaxUnlockTime;
        private RequiredFieldValidator _requiredFieldValidatorFrontLatchName;
        private RequiredFieldValidator _requiredFieldValidatorBackLatchName;
        private CustomValidator _customValidatorFrontReaderName;
        private CustomValidator _customValidatorBackReaderName;
        private CustomValidator _customValidatorInputsTab;
        private CustomValidator _customValidatorReaderPort;
        private TelmeVan.Report.GenericReportBuilder.dsImageReport dsImageReport2;
        private CheckBox _checkBoxGenerateAlarmTransaction;
        protected Label _labelGenerateAlarmTransaction;
        private GroupBox _groupBoxOptions;
        protected Label _labelRecordVideo;
        private CheckBox _checkBoxRecordVideo;
        protected Label _LabelFrontLatch;

        /// <summary>
        /// Builds the controls only and leaves _cabinet null. The load, save and link methods all
        /// read _cabinet.
        /// </summary>
        [Localizable(false)]
        public CabinetProperties()
        {
            this.InitializeComponent();
            this.IsEditMode = true;
            this.Controls.Remove(this._checkSetDefault);
            // The help file path is the startup folder plus the current UI culture name, so a
            // culture of "en-US" looks for the help file in an "en-US" subfolder.
            this.helpProvider1.HelpNamespace = Application.StartupPath + "\\" +
             System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";
        }

        [Localizable(false)]
        public CabinetProperties(Cabinet cabinet)
        {
            this.InitializeComponent();
            this.IsEditMode = true;
            this.Controls.Remove(this._checkSetDefault);
            // Reads the cabinet and then its left and right links from the store. This runs before
            // any reader, latch or link property is used below.
            cabinet.Read();
            cabinet.ReadCabinetLinks();
            this._AccessObject = cabinet;
            this._cabinet = cabinet;

            // When both readers exist, the front reader is edited. ApplyChangesToBackReader later
            // copies its settings to the back reader.
            if (this._cabinet.FrontReader != null)
            {
                this._AccessControlReader = this._cabinet.FrontReader;
            }
            else if (this._cabinet.BackReader != null)
            {
                this._AccessControlReader = this._cabinet.BackReader;
            }

            // Each list view gets its own sorter on its single name column, with a string
            // comparer. The card format loader calls Sort after filling, so both lists end up in
            // the same name order. ValidateCardFormats and the assign/unassign methods pair the
            // lists by index and depend on that order.
            var ascendingColumnsSorter = new TelmeVan.Common.Sorting.ListView.ListViewSorter();
            ascendingColumnsSorter.Add(this._ColumnHeaderCardholderCardFormats.Index, new TelmeVan.Common.Sorting.ListView.StringListViewComparer());
            ascendingColumnsSorter.SortColumn = this._ColumnHeaderCardholderCardFormats.Index;
            var ascendingAssetFormatsSorter = new TelmeVan.Common.Sorting.ListView.ListViewSorter();
            ascendingAssetFormatsSorter.Add(this._ColumnHeaderAssetCardFormats.Index, new TelmeVan.Common.Sorting.ListView.StringListViewComparer());
            ascendingAssetFormatsSorter.SortColumn = this._ColumnHeaderAssetCardFormats.Index;
            this._ListViewCardholderCardFormats.ListViewItemSorter = ascendingColumnsSorter;
            this._ListViewAssetCardFormats.ListViewItemSorter = ascendingAssetFormatsSorter;

            this.helpProvider1.HelpNamespace = Application.StartupPath + "\\" +
             System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";
        }

        /// <summary>
        /// Wraps Lookup.GetAvailablePoints with point type 0 and all three exclusion flags false,
        /// and passes the currently assigned input id. Reader ports (type 2 in LoadControls) and
        /// relays (type 1 in SaveAvailableRelaysForLinks) are looked up with other type values.
        /// </summary>
        private static DataSet GetInputPoints(int scpId, int selectedInputId)
        {
            var filtersMoreThanMercury = false;
            var excludeCabinetInputs = false;
            var excludeElevatorInputs = false;
            return Lookup.GetAvailablePoints(scpId, 0, selectedInputId, filtersMoreThanMercury,
                excludeCabinetInputs, excludeElevatorInputs);
        }

        /// <summary>
        /// Binds one input combo box to the panel's input points, filtered by the user's object
        /// permissions, and selects selectedInputId. The code treats row 0 as the empty choice.
        /// With removeUsedRows, inputs chosen in the other eight boxes are removed first, and the
        /// box's own current selection replaces selectedInputId, so the user's pick survives the
        /// rebuild.
        /// </summary>
        private void PopulateInputControl(ComboBox inputComboBox, int selectedInputId = -1, bool removeUsedRows = false)
        {
            var inputPoints = GetInputPoints(this._cabinet.ScpId, selectedInputId);
            if (removeUsedRows)
            {
                inputPoints = RemoveUsedInputs(inputPoints, inputComboBox);

                //get selected input
                if (inputComboBox.SelectedIndex < 1)
                {
                    // SelectedIndex 0 (the empty row) and -1 (nothing selected) both become -1.
                    // This reads the old binding, before DataSource is replaced below.
                    selectedInputId = -1;
                }
                else
                {
                    var selectedItem = ((DataRowView)inputComboBox.SelectedItem);
                    selectedInputId = Convert.ToInt16(selectedItem["Input_ID"]);
                }
            }

            // Only rows the user has permission for remain in the view. An assigned input that is
            // filtered out cannot be matched by the loop below.
            var inputPointsFiltered = SecurityPermissionHelper.CreateFilteredView(
                inputPoints.Tables[0], "Input_ID", typeof(Input).ToString());
            inputComboBox.DisplayMember = "Name";
            inputComboBox.ValueMember = "Input_ID";
            inputComboBox.DataSource = inputPointsFiltered;

            // Selects the first bound row whose Input_ID equals the target. If no row matches, the
            // selection is left as data binding set it.
            foreach (DataRowView item in inputComboBox.Items.Cast<DataRowView>().Where(drv => Convert.ToInt16(drv["Input_ID"]) == selectedInputId))
            {
                inputComboBox.SelectedItem = item;
                break;
            }

            //if the id matches, but, the selected index is 0, then we are not allowed to select the input, show the error and close the dialog.
            if (selectedInputId == -1 || inputComboBox.SelectedIndex != 0)
            {
                return;
            }

            // Example: the cabinet's front DPI input is 12, but the filtered view lacks row 12.
            // The loop matches nothing, the box stays on row 0, and the dialog warns and closes.
            DisplayPermissionError();
        }

        /// <summary>
        /// Removes, in place, every row of the fresh data set that another input box currently has
        /// selected, and returns the same data set. A used row that is not found in the set is
        /// skipped.
        /// </summary>
        private DataSet RemoveUsedInputs(DataSet currentInputs, ComboBox currentComboBox)
        {
            var usedInputs = GetUsedInputs(currentComboBox);
            foreach (var usedInput in usedInputs)
            {
                var dataRow = GetDataRowFromDataSet(currentInputs, usedInput);
                if (dataRow != null)
                {
                    currentInputs.Tables[0].Rows.Remove(dataRow);
                }
            }

            return currentInputs;
        }

        /// <summary>
        /// Finds a row by comparing the first five item-array values cast to Int32, so those five
        /// columns must hold Int32 values. Returns null when no row matches.
        /// </summary>
        private static DataRow GetDataRowFromDataSet(DataSet dataSet, DataRow dataRow)
        {
            var dataRowInDataSet = dataSet.Tables[0].Rows.Cast<DataRow>().FirstOrDefault(s => (Int32)s.ItemArray[0] == (Int32)dataRow.ItemArray[0]
                                                                                              && (Int32)s.ItemArray[1] == (Int32)dataRow.ItemArray[1]
                                                                                              && (Int32)s.ItemArray[2] == (Int32)dataRow.ItemArray[2]
                                                                                              && (Int32)s.ItemArray[3] == (Int32)dataRow.ItemArray[3]
                                                                                              && (Int32)s.ItemArray[4] == (Int32)dataRow.ItemArray[4]);
            return dataRowInDataSet;
        }

        /// <summary>
        /// Collects the selected rows of all nine input boxes except the box being rebuilt, which
        /// is matched by control Name. Boxes sitting on row 0 or with nothing selected add nothing,
        /// so the empty choice is never removed from any list.
        /// </summary>
        private List<DataRow> GetUsedInputs(ComboBox currentComboBox)
        {
            var inputList = new List<DataRow>();
            AddInputToList(inputList, this._ComboBoxFrontDPI, currentComboBox);
            AddInputToList(inputList, this._ComboBoxFrontElecLock, currentComboBox);
            AddInputToList(inputList, this._ComboBoxFrontMechLock, currentComboBox);
            AddInputToList(inputList, this._ComboBoxBackDPI, currentComboBox);
            AddInputToList(inputList, this._ComboBoxBackElecLock, currentComboBox);
            AddInputToList(inputList, this._ComboBoxBackMechLock, currentComboBox);
            AddInputToList(inputList, this._ComboBoxTopMonitorPoint, currentComboBox);
            AddInputToList(inputList, this._ComboBoxRightMonitorPoint, currentComboBox);
            AddInputToList(inputList, this._ComboBoxLeftMonitorPoint, currentComboBox);
            return inputList;
        }

        private static void AddInputToList(List<DataRow> inputList, ComboBox comboBox, ComboBox currentComboBox)
        {
            if (comboBox.SelectedIndex <= 0 || comboBox.Name == currentComboBox.Name)
            {
                return;
            }

            inputList.Add(((DataRowView)comboBox.SelectedItem).Row);
        }

        /// <summary>
        /// Shows the permission warning and then closes the form. The callers in
        /// PopulateInputControl and LoadControls return straight after it.
        /// </summary>
        private void DisplayPermissionError()
        {
            MessageBox.Show(global::TelmeVan.Access.Common.ResUI.You_do_not_have_permission_to_view_one_or_more_points_on_this_rack_,
                global::TelmeVan.Access.Common.ResUI.Permission_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            Close();
        }

        /// <summary>
        /// Shows the names of existing links and disables the monitor-point box on each linked
        /// side. If either side still reads the literal text "None", the user has the AddHardware
        /// role, and the user holds Add permission on the cabinet node, it goes on to look for
        /// relays so new links can be offered.
        /// </summary>
        private void PopulateCabinetLinkControls()
        {
            if (this._cabinet.RightCabinetLink != null)
            {
                this._labelRightCabinetLink.Text = this._cabinet.RightCabinetLink.Name;
                this._ComboBoxRightMonitorPoint.Enabled = false;
            }

            if (this._cabinet.LeftCabinetLink != null)
            {
                this._labelLeftCabinetLink.Text = this._cabinet.LeftCabinetLink.Name;
                this._ComboBoxLeftMonitorPoint.Enabled = false;
            }

            if ((this._labelRightCabinetLink.Text == "None" ||
                 this._labelLeftCabinetLink.Text == "None") &&
                Thread.CurrentPrincipal.IsInRole(RoleName.AddHardware) &&
                GroupSecurity.UserHasObjectPermission(this._cabinet.Node_ID,
                    typeof (Cabinet).FullName, AccessPermissionType.Add))
            {
                SaveAvailableRelaysForLinks();
            }
        }

        /// <summary>
        /// Works out how many linked racks may still be added and finds relays for their latches.
        /// The allowed count is the licensed server cabinet total minus the current count, capped
        /// at two. The front and back ACRs give the first relay id to look for on each side.
        /// Matching relays are then collected in table order. If at least one front relay is found,
        /// the empty link labels turn red and offer a click to add a rack.
        /// </summary>
        private void SaveAvailableRelaysForLinks()
        {
            // Example: with 5 licences and 4 racks, one link is allowed. With 5 licences and 2
            // racks the result is 3, which is capped to 2 below.
            var raceWayArmEnabled = AppContext.One.TotalServerCabinetLicenseCount -
                Lookup.GetServerCabinetCount();
            if (raceWayArmEnabled < 1)
            {
                return;
            }

            //at most two linked racks
            if (raceWayArmEnabled > 2)
            {
                raceWayArmEnabled = 2;
            }

            int frontRelayId = -1;
            int backRelayId = -1;
            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var acrList = dataContext.AccessControlReaders.Where(
                    s => s.ACR_ID == this._cabinet.FrontAcrId || s.ACR_ID == this._cabinet.BackAcrId).ToList();
                if (acrList.Any())
                {
                    var acr = acrList.FirstOrDefault(s => s.ACR_ID == this._cabinet.FrontAcrId);
                    if (acr != null)
                    {
                        // An ACR in the no-latch walk-through mode offers no links at all.
                        if (acr.StrikeMode_ID == (int)StrikeMode.WalkThroughModeNoLatch)
                        {
                            return;
                        }
                        // Any of three cases limits the search to one link: half-rack mode with
                        // two links allowed and separate front and back ACRs; raceway mode on a
                        // shared ACR; or half-rack mode on a cabinet that IsHalfRack. The && binds
                        // tighter than ||, so the last pair is a separate alternative.
                        if ((raceWayArmEnabled == 2
                             && acr.StrikeMode_ID == (int)StrikeMode.WalkThroughModeNoLatchHalfRack
                             && this._cabinet.FrontAcrId != this._cabinet.BackAcrId) ||
                            (acr.StrikeMode_ID == (int)StrikeMode.WalkThroughModeNoLatchRaceway &&
                             this._cabinet.FrontAcrId == this._cabinet.BackAcrId) ||
                            acr.StrikeMode_ID == (int)StrikeMode.WalkThroughModeNoLatchHalfRack &&
                            this._cabinet.IsHalfRack())
                        {
                            raceWayArmEnabled = 1;
                        }

                        if (acr.Strike_Output_ID != null)
                        {
                            // The first front relay to look for is the strike output id plus the
                            // StrikeMode_ID value. Example: output 40 with a StrikeMode_ID of 2
                            // gives relay 42. UpdateAcrLatchTotal writes latch totals into that
                            // same column.
                            frontRelayId = (int)acr.Strike_Output_ID + (int)acr.StrikeMode_ID;
                            if (this._cabinet.FrontAcrId != this._cabinet.BackAcrId)
                            {
                                var acr2 = acrList.FirstOrDefault(s => s.ACR_ID == this._cabinet.BackAcrId);
                                if (acr2 != null)
                                {
                                    // With separate ACRs, the back latch search starts from the
                                    // back ACR's own output plus its own StrikeMode_ID.
                                    backRelayId = (int)acr2.Strike_Output_ID + (int)acr2.StrikeMode_ID;
                                }
                            }
                            else
                            {
                                // On a shared ACR, front and back relays alternate, so the first
                                // back relay is the one after the first front relay.
                                backRelayId = frontRelayId + 1;
                            }
                        }
                    }
                }
            }

            // Point type 1 is requested here, with no selected point and all exclusion flags off;
            // each row is one available relay.
            var availableInputs = Lookup.GetAvailablePoints(this._cabinet.ScpId, 1, -1, false, false, false);
            var relaysToSave = availableInputs.Tables[0].Rows;
            // A target id moves forward only after a match. Later relays are therefore found only
            // if they come after the earlier ones in table order.
            foreach (DataRow relay in relaysToSave)
            {
                // Column 2 of each relay row holds the id that is compared with the front and back
                // targets.
                var currentRelayMonitorPoint = Convert.ToInt32(relay.ItemArray[2]);
                //mark front relay
                if (currentRelayMonitorPoint == frontRelayId && this._frontRelays.Count < raceWayArmEnabled)
                {
                    this._frontRelays.Add(currentRelayMonitorPoint);
                    if (this._cabinet.FrontAcrId != this._cabinet.BackAcrId)
                    {
                        frontRelayId = frontRelayId + 1;
                    }
                    else
                    {
                        frontRelayId = frontRelayId + 2;
                    }
                }
                else if (currentRelayMonitorPoint == backRelayId && this._backRelays.Count < raceWayArmEnabled)
                {
                    this._backRelays.Add(currentRelayMonitorPoint);
                    if (this._cabinet.FrontAcrId != this._cabinet.BackAcrId)
                    {
                        backRelayId = backRelayId + 1;
                    }
                    else
                    {
                        backRelayId = backRelayId + 2;
                    }
                }
                // Stops scanning once both sides hold the allowed number of relays.
                if (this._frontRelays.Count == raceWayArmEnabled &&
                    this._backRelays.Count == raceWayArmEnabled)
                {
                    break;
                }
            }
            // A full-rack link uses one front relay and one back relay (see
            // CreateAdditionalCabinet), so the longer list loses its highest ids until both lists
            // have the same count. A half rack uses front relays only, so no trimming is done.
            // Example: front [42, 44] and back [43] become front [42].
            if (!this._cabinet.IsHalfRack())
            {
                while (this._frontRelays.Count != this._backRelays.Count)
                {
                    //if not equal keep trimming off the higher number
                    if (this._frontRelays.Count > this._backRelays.Count)
                    {
                        this._frontRelays.Remove(this._frontRelays.Max());
                    }
                    else
                    {
                        this._backRelays.Remove(this._backRelays.Max());
                    }
                }
            }

            //no available relays, return
            if (this._frontRelays.Count < 1)
            {
                return;
            }

            if (this._labelRightCabinetLink.Text == "None")
            {
                this._labelRightCabinetLink.ForeColor = Color.Red;
                this._labelRightCabinetLink.Text = global::TelmeVan.Access.Common.ResUI._Click_to_add_a_rack_on_the_right_;
            }

            // A half rack is offered only the right-hand link.
            if (this._labelLeftCabinetLink.Text == "None" && !this._cabinet.IsHalfRack())
            {
                this._labelLeftCabinetLink.ForeColor = Color.Red;
                this._labelLeftCabinetLink.Text = global::TelmeVan.Access.Common.ResUI._Click_to_add_a_rack_on_the_left_;
            }
        }

        /// <summary>
        /// The input handlers are attached only after all nine boxes are bound. Binding the boxes
        /// raises SelectedIndexChanged, and an earlier attachment would start rebuilds while some
        /// boxes are still empty.
        /// </summary>
        private void LoadInputTabControls()
        {
            PopulateCabinetLinkControls();
            PopulateInputControls();
            EnableInputEventHandler();
        }

        /// <summary>
        /// First binding: each box gets the full permitted list and the cabinet's stored input id,
        /// with no used inputs removed.
        /// </summary>
        private void PopulateInputControls()
        {
            PopulateInputControl(this._ComboBoxFrontDPI, this._cabinet.FrontDpiInputId);
            PopulateInputControl(this._ComboBoxFrontElecLock, this._cabinet.FrontElecLockInputId);
            PopulateInputControl(this._ComboBoxFrontMechLock, this._cabinet.FrontMechLockInputId);

            PopulateInputControl(this._ComboBoxBackDPI, this._cabinet.BackDpiInputId);
            PopulateInputControl(this._ComboBoxBackElecLock, this._cabinet.BackElecLockInputId);
            PopulateInputControl(this._ComboBoxBackMechLock, this._cabinet.BackMechLockInputId);

            PopulateInputControl(this._ComboBoxTopMonitorPoint, this._cabinet.TopMonitorPointInputId);
            PopulateInputControl(this._ComboBoxLeftMonitorPoint, this._cabinet.LeftMonitorPointInputId);
            PopulateInputControl(this._ComboBoxRightMonitorPoint, this._cabinet.RightMonitorPointInputId);
        }

        /// <summary>
        /// Rebuilds all nine boxes so that no box lists an input chosen in another. Each call
        /// replaces the stored id with the box's current selection. Boxes are rebuilt in this
        /// order, so each one sees the selections of the boxes already rebuilt.
        /// </summary>
        private void UpdateInputControls()
        {
            PopulateInputControl(this._ComboBoxFrontDPI, this._cabinet.FrontDpiInputId, true);
            PopulateInputControl(this._ComboBoxFrontElecLock, this._cabinet.FrontElecLockInputId, true);
            PopulateInputControl(this._ComboBoxFrontMechLock, this._cabinet.FrontMechLockInputId, true);

            PopulateInputControl(this._ComboBoxBackDPI, this._cabinet.BackDpiInputId, true);
            PopulateInputControl(this._ComboBoxBackElecLock, this._cabinet.BackElecLockInputId, true);
            PopulateInputControl(this._ComboBoxBackMechLock, this._cabinet.BackMechLockInputId, true);

            PopulateInputControl(this._ComboBoxTopMonitorPoint, this._cabinet.TopMonitorPointInputId, true);
            PopulateInputControl(this._ComboBoxLeftMonitorPoint, this._cabinet.LeftMonitorPointInputId, true);
            PopulateInputControl(this._ComboBoxRightMonitorPoint, this._cabinet.RightMonitorPointInputId, true);
        }

        /// <summary>
        /// Attaches the shared rebuild handler to all nine input boxes. It must be paired with
        /// DisableInputEventHandler; otherwise the handler is attached twice and runs twice.
        /// </summary>
        private void EnableInputEventHandler()
        {
            this._ComboBoxFrontDPI.SelectedIndexChanged += this._InputComboBox_SelectedIndexChanged;
            this._ComboBoxFrontElecLock.SelectedIndexChanged += this._InputComboBox_SelectedIndexChanged;
            this._ComboBoxFrontMechLock.SelectedIndexChanged += this._InputComboBox_SelectedIndexChanged;

            this._ComboBoxBackDPI.SelectedIndexChanged += this._InputComboBox_SelectedIndexChanged;
            this._ComboBoxBackElecLock.SelectedIndexChanged += this._InputComboBox_SelectedIndexChanged;
            this._ComboBoxBackMechLock.SelectedIndexChanged += this._InputComboBox_SelectedIndexChanged;

            this._ComboBoxTopMonitorPoint.SelectedIndexChanged += this._InputComboBox_SelectedIndexChanged;
            this._ComboBoxLeftMonitorPoint.SelectedIndexChanged += this._InputComboBox_SelectedIndexChanged;
            this._ComboBoxRightMonitorPoint.SelectedIndexChanged += this._InputComboBox_SelectedIndexChanged;
        }

        /// <summary>
        /// Detaches the shared handler from the same nine boxes that EnableInputEventHandler
        /// attached it to.
        /// </summary>
        private void DisableInputEventHandler()
        {
            this._ComboBoxFrontDPI.SelectedIndexChanged -= this._InputComboBox_SelectedIndexChanged;
            this._ComboBoxFrontElecLock.SelectedIndexChanged -= this._InputComboBox_SelectedIndexChanged;
            this._ComboBoxFrontMechLock.SelectedIndexChanged -= this._InputComboBox_SelectedIndexChanged;

            this._ComboBoxBackDPI.SelectedIndexChanged -= this._InputComboBox_SelectedIndexChanged;
            this._ComboBoxBackElecLock.SelectedIndexChanged -= this._InputComboBox_SelectedIndexChanged;
            this._ComboBoxBackMechLock.SelectedIndexChanged -= this._InputComboBox_SelectedIndexChanged;

            this._ComboBoxTopMonitorPoint.SelectedIndexChanged -= this._InputComboBox_SelectedIndexChanged;
            this._ComboBoxLeftMonitorPoint.SelectedIndexChanged -= this._InputComboBox_SelectedIndexChanged;
            this._ComboBoxRightMonitorPoint.SelectedIndexChanged -= this._InputComboBox_SelectedIndexChanged;
        }

        /// <summary>
        /// Fills name, description, max unlock time and the offline, default and LED mode lists
        /// from the edited reader. Without a reader these controls are disabled. If the cabinet
        /// still has an Acr record with all five values set, the controls are filled from that
        /// record for display only. The alarm and video checkboxes always show the cabinet's stored
        /// values.
        /// </summary>
        private void LoadACRTabControls()
        {
            // name
            this._TextBoxName.Text = this._cabinet.Name;
            // description
            this._TextBoxDescription.Text = this._cabinet.Description;

            if (this._AccessControlReader != null)
            {
                //max unlock time
                this._TextBoxMaxUnlockTime.Text =
                    this._AccessControlReader.StrikeMaximumTime.ToString(CultureInfo.InvariantCulture);

                // offline mode
                this.PopulateOfflineModeComboBox(this._AccessControlReader.OfflineModeId);

                // default mode
                this.PopulateDefaultModeComboBox(this._AccessControlReader.DefaultModeId);

                // led mode
                this.PopulateLedModeComboBox(this._AccessControlReader.LedModeId);
            }
            else
            {
                this._LabelMaxUnlockTime.Enabled = false;
                this._LabelOfflineMode.Enabled = false;
                this._LabelDefaultMode.Enabled = false;
                this._LabelLedMode.Enabled = false;
                this._TextBoxMaxUnlockTime.Enabled = false;
                this._ComboBoxOfflineMode.Enabled = false;
                this._ComboBoxDefaultMode.Enabled = false;
                this._ComboBoxLedMode.Enabled = false;

                //if a bo only exists, because the SCP config does not match the physical config, populate with old values
                if (this._cabinet.Acr != null)
                {
                    // All five nullable values must be present. If any one is missing, the
                    // disabled controls stay empty.
                    if (this._cabinet.Acr.Strike_Min_Time != null && this._cabinet.Acr.Strike_Max_Time != null &&
                        this._cabinet.Acr.Offline_Mode_ID != null && this._cabinet.Acr.Default_Mode_ID != null &&
                        this._cabinet.Acr.LEDMode_ID != null)
                    {
                        this._TextBoxMaxUnlockTime.Text = this._cabinet.Acr.Strike_Max_Time.ToString(); ;
                        this.PopulateOfflineModeComboBox((int)this._cabinet.Acr.Offline_Mode_ID);
                        this.PopulateDefaultModeComboBox((int)this._cabinet.Acr.Default_Mode_ID);
                        this.PopulateLedModeComboBox((int)this._cabinet.Acr.LEDMode_ID);
                    }
                }

                // With no reader, the alarm and video options are disabled as well. Their checked
                // state is still loaded below.
                this._checkBoxGenerateAlarmTransaction.Enabled = false;
                this._labelGenerateAlarmTransaction.Enabled = false;
                this._checkBoxRecordVideo.Enabled = false;
                this._labelRecordVideo.Enabled = false;
            }

            this._ToolTip.SetToolTip(this._labelGenerateAlarmTransaction,
                                               global::TelmeVan.Access.Common.ResUI.An_alarm_transaction_will_be_generated_in_two_scenarios_);
            this._checkBoxGenerateAlarmTransaction.Checked = this._cabinet.GenerateAlarmTransaction;
            this._checkBoxRecordVideo.Checked = this._cabinet.AutoRecordVideo;
        }

        /// <summary>
        /// Offers only four modes: Disabled, FacilityCodeOnly, Locked and Unlocked. The item whose
        /// ID equals the reader's offline mode is selected; otherwise the selection is left as
        /// binding set it.
        /// </summary>
        [Localizable(false)]
        private void PopulateOfflineModeComboBox(int currentOfflineMode)
        {
            List<IDNameDescriptionLookupTable> offlineModes = LookupTable.AcrModes.Where(
                m => m.ID == (int)AcrMode.Disabled || m.ID == (int)AcrMode.FacilityCodeOnly ||
                    m.ID == (int)AcrMode.Locked || m.ID == (int)AcrMode.Unlocked).ToList();

            this._ComboBoxOfflineMode.DisplayMember = "Name";
            this._ComboBoxOfflineMode.ValueMember = "AcrMode_ID";
            this._ComboBoxOfflineMode.DataSource = offlineModes;

            if (this._ComboBoxOfflineMode.Items.Count <= 0)
            {
                return;
            }

            foreach (IDNameDescriptionLookupTable item in this._ComboBoxOfflineMode.Items)
            {
                if (item.ID != currentOfflineMode)
                {
                    continue;
                }

                this._ComboBoxOfflineMode.SelectedItem = item;
                break;
            }
        }

        [Localizable(false)]
        private void PopulateDefaultModeComboBox(int currentDefaultMode)
        {
            // The default mode list keeps only lookup modes whose ID is below 16. The current mode
            // is then selected by ID in the same way as the offline mode.
            List<IDNameDescriptionLookupTable> noDynSecurity = LookupTable.AcrModes.Where(m => m.ID < 16).ToList();

            this._ComboBoxDefaultMode.DisplayMember = "Name";
            this._ComboBoxDefaultMode.ValueMember = "AcrMode_ID";
            this._ComboBoxDefaultMode.DataSource = noDynSecurity;

            if (this._ComboBoxDefaultMode.Items.Count <= 0)
            {
                return;
            }

            foreach (IDNameDescriptionLookupTable item in this._ComboBoxDefaultMode.Items)
            {
                if (item.ID != currentDefaultMode)
                {
                    continue;
                }

                this._ComboBoxDefaultMode.SelectedItem = item;
                break;
            }
        }

        [Localizable(false)]
        private void PopulateLedModeComboBox(int currentLedtMode)
        {
            // The LED mode list is bound through the shared lookup helper. An empty list returns
            // before any item is selected.
            LookupTable.SetLookupTableToCombobox(this._ComboBoxLedMode, LookupTable.LedModes);

            if (this._ComboBoxLedMode.Items.Count <= 0)
            {
                return;
            }

            LookupTable.SetComboboxItem(this._ComboBoxLedMode, currentLedtMode);
        }

        /// <summary>
        /// Lists every card format the user may see, once in each list. Formats already assigned to
        /// the panel (SCP_ID &gt; -1) are painted Goldenrod and marked Assigned. Then every painted
        /// format whose mask bits are all present in the reader's CardDataFormatFlag is checked.
        /// Without a reader, the whole tab is removed.
        /// </summary>
        [Localizable(false)]
        private void LoadCardDataFormatTabControls()
        {
            if (this._AccessControlReader != null)
            {
                this._ListViewCardholderCardFormats.Items.Clear();
                this._ListViewAssetCardFormats.Items.Clear();

                SCPCardFormat[] assignCardFormats = new SCPCardFormat[0];
                SCPCardFormat[] requiresMatchingCardFormats = new SCPCardFormat[0];

                DataSet scpCardFormatTable = Lookup.GetCardFormats(this._AccessControlReader.ScpId, 1);
                var cardFormatsFiltered = SecurityPermissionHelper.CreateFilteredView(scpCardFormatTable.Tables[0],
                    "DB_ID", typeof(CardFormat).ToString());
                if (scpCardFormatTable.Tables.Count > 0)
                {
                    foreach (DataRowView dataRowView in cardFormatsFiltered)
                    {
                        int scpId = SqlParamHelper.GetInt(dataRowView["SCP_ID"]);
                        int cardFormatId = SqlParamHelper.GetInt(dataRowView["DB_ID"]);
                        int mercuryIndex = SqlParamHelper.GetInt(dataRowView["Mercury_Index"]);
                        string cardFormatName = Convert.ToString(dataRowView["Name"]);
                        string cardFormatDescription = Convert.ToString(dataRowView["Description"]);

                        // Each list gets its own SCPCardFormat object, so check and assign status
                        // can differ between lists. AssignPanelCardFormats later writes the same
                        // ScpId and MercuryIndex to both objects.
                        var cardFormatForHolder = new SCPCardFormat(scpId, cardFormatId, mercuryIndex, cardFormatName, cardFormatDescription);
                        var cardFormatForAsset = new SCPCardFormat(scpId, cardFormatId, mercuryIndex, cardFormatName, cardFormatDescription);

                        var lvItem = new ListViewItem(cardFormatForHolder.Name);
                        lvItem.Tag = cardFormatForHolder;
                        this._ListViewCardholderCardFormats.Items.Add(lvItem);

                        //the same format is listed in both lists
                        var lvItem2 = new ListViewItem(cardFormatForAsset.Name);
                        lvItem2.Tag = cardFormatForAsset;
                        this._ListViewAssetCardFormats.Items.Add(lvItem2);
                    }

                    // Narrows the same view to rows with SCP_ID > -1. These are the formats
                    // already assigned to the panel, and they are matched to list items by DB_ID
                    // below.
                    cardFormatsFiltered.RowFilter = string.Format(@"{0} > -1", "SCP_ID");
                    //previously assigned card formats
                    foreach (DataRowView dataRow in cardFormatsFiltered)
                    {
                        int cardFormatId = SqlParamHelper.GetInt(dataRow["DB_ID"]);
                        //cardholder format
                        foreach (ListViewItem item in this._ListViewCardholderCardFormats.Items)
                        {
                            SCPCardFormat cardFormat = (SCPCardFormat)item.Tag;
                            if (cardFormat.CardFormatId != cardFormatId)
                            {
                                continue;
                            }

                            // Setting the first subitem's colour sets the item's own BackColor.
                            // The check pass below depends on this colour to tell which formats
                            // are assigned.
                            item.SubItems[0].BackColor = Color.Goldenrod;
                            cardFormat.AssignStatus = SCPCardFormat.AssignedStatus.Assigned;
                            break;
                        }

                        //asset format
                        foreach (ListViewItem item in this._ListViewAssetCardFormats.Items)
                        {
                            SCPCardFormat cardFormat = (SCPCardFormat)item.Tag;
                            if (cardFormat.CardFormatId != cardFormatId)
                            {
                                continue;
                            }

                            item.SubItems[0].BackColor = Color.Goldenrod;
                            cardFormat.AssignStatus = SCPCardFormat.AssignedStatus.Assigned;
                            break;
                        }
                    }

                    this._ListViewCardholderCardFormats.Refresh();
                    this._ListViewAssetCardFormats.Refresh();
                }

                //ok, we have the card formats assigned to the SCP, so stamp
                //on the card formats selected for this door/ACR (checkbox checked)
                if (this._AccessControlReader.CardDataFormatFlag > 0)
                {
                    // check all asset reader card formats
                    foreach (ListViewItem item in this._ListViewAssetCardFormats.Items)
                    {
                        // Only Goldenrod (assigned) formats can start checked, because an
                        // unassigned format has no panel slot to test.
                        if (item.BackColor != Color.Goldenrod)
                        {
                            continue;
                        }

                        SCPCardFormat requiredMatchingFormat = (SCPCardFormat)item.Tag;
                        // Example: the mask at the format's MercuryIndex is 0x0C and the flag is
                        // 0x0D; 0x0C & 0x0D = 0x0C, so the format is checked. With a flag of 0x05
                        // the result is 0x04, which differs from 0x0C, so it stays unchecked.
                        // MercuryIndex must lie within the mask array.
                        int typeMask = Convert.ToInt32(this._AssetAdditionIndices[requiredMatchingFormat.MercuryIndex]);
                        if ((typeMask & this._AccessControlReader.CardDataFormatFlag) != typeMask)
                        {
                            continue;
                        }

                        item.Checked = true;
                        requiredMatchingFormat.CheckStatus = SCPCardFormat.CheckedStatus.Checked;
                    }

                    // check all cardholder reader card formats
                    foreach (ListViewItem item in this._ListViewCardholderCardFormats.Items)
                    {
                        if (item.BackColor != Color.Goldenrod)
                        {
                            continue;
                        }

                        SCPCardFormat requiredMatchingFormat = (SCPCardFormat)item.Tag;
                        int typeMask = Convert.ToInt32(this._CardholderAdditionIndices[requiredMatchingFormat.MercuryIndex]);
                        if ((typeMask & this._AccessControlReader.CardDataFormatFlag) != typeMask)
                        {
                            continue;
                        }

                        item.Checked = true;
                        requiredMatchingFormat.CheckStatus = SCPCardFormat.CheckedStatus.Checked;
                    }
                }

                // Loads every ACR's flag on the panel after the lists are filled. Validation and
                // unassignment need the map; the list display does not.
                this.LoadAcrData();

                this._ListViewCardholderCardFormats.Sort();
                this._ListViewAssetCardFormats.Sort();
            }
            else
            {
                this._TabControlProperties.TabPages.Remove(this._TabPageCardDataFormat);
            }
        }

        /// <summary>
        /// Adds a grid row only for visible flags that are GrantAccessWhenModeChanged or
        /// CardholderLanguages. A row starts checked when any bit of its ID is set in the reader's
        /// AcrControlFlags. Each row's Tag keeps the lookup entry, and GetControlTabControls reads
        /// it back. Without a reader, the tab is removed.
        /// </summary>
        private void LoadControlTabControls()
        {
            if (this._AccessControlReader != null)
            {
                try
                {
                    foreach (AcrControlFlagLookUpTable row in LookupTable.AcrControlFlags)
                    {
                        // Evaluates as !IsVisible || (ID is neither of the two flags), because &&
                        // binds tighter than ||.
                        if (!row.IsVisible || row.ID != (int)AcrControlFlagIndex.GrantAccessWhenModeChanged &&
                            row.ID != (int)AcrControlFlagIndex.CardholderLanguages)
                        {
                            continue;
                        }
                        bool enabled = ((this._AccessControlReader.AcrControlFlags & row.ID) > 0);
                        int rowIndex = this._gridControlFlags.Rows.Add();
                        this._gridControlFlags.Rows[rowIndex].Cells[0].Value = enabled;
                        this._gridControlFlags.Rows[rowIndex].Cells[1].Value = row.Name;
                        this._gridControlFlags.Rows[rowIndex].Cells[2].Value = row.Description;
                        this._gridControlFlags.Rows[rowIndex].Cells[3].Value = row.ID;
                        this._gridControlFlags.Rows[rowIndex].Tag = row;
                        this._gridControlFlags.Rows[rowIndex].Cells[0].ToolTipText = row.Description;
                        this._gridControlFlags.Rows[rowIndex].Cells[1].ToolTipText = row.Description;
                    }
                }
                catch (Exception ex)
                {
                    Trace.WriteLine(Constant.LabelSource + ex.Source + ", " + Constant.LabelDescription + ex.Message);
                    MessageBox.Show(Constant.LabelDescription + ex.Message, Constant.LabelSource + ex.Source,
                       MessageBoxButtons.OK, MessageBoxIcon.Error);
                    // The error is traced and shown first. The exception is rethrown only when the
                    // application handler asks for it, so loading can continue past a failed grid
                    // fill.
                    bool rethrow = AppContext.One.ExHandler.Handle(ex);
                    if (rethrow)
                    {
                        throw;
                    }
                }
            }
            else
            {
                this._TabControlProperties.TabPages.Remove(this._TabPageControlFlags);
            }
        }

        /// <summary>
        /// Rebuilds the ACR_ID to format-flag map for every ACR on the cabinet's panel. The stored
        /// Int16 is converted through ACR.ConvertFromDatabaseInt16. Dictionary.Add throws if an
        /// ACR_ID appears twice. An empty result leaves the map empty.
        /// </summary>
        private void LoadAcrData()
        {
            if (this._MapAcrIdToCardDataFormatFlag == null)
            {
                this._MapAcrIdToCardDataFormatFlag = new Dictionary<int, int>();
            }
            else
            {
                this._MapAcrIdToCardDataFormatFlag.Clear();
            }

            DataSet acrTable = Lookup.GetPanelAcrs(this._cabinet.ScpId);
            if (acrTable.Tables.Count <= 0)
            {
                return;
            }

            foreach (DataRow row in acrTable.Tables[0].Rows)
            {
                int acrId = Convert.ToInt32(row["ACR_ID"]);
                var cardDataFormatFlag = ACR.ConvertFromDatabaseInt16(Convert.ToInt16(row["CDFormatFlag"]));
                this._MapAcrIdToCardDataFormatFlag.Add(acrId, cardDataFormatFlag);
            }
        }

        /// <summary>
        /// Copies the Input_ID of each box's selected row onto the cabinet; the empty row gives -1.
        /// This must run before GetACRTabControls, which reads these ids to decide
        /// GenerateAlarmTransaction.
        /// </summary>
        private void GetInputTabControls()
        {
            //monitor point id's
            var dataRowView = (DataRowView)this._ComboBoxFrontDPI.SelectedItem;
            this._cabinet.FrontDpiInputId = Convert.ToInt16(dataRowView["Input_ID"]);

            dataRowView = (DataRowView)this._ComboBoxFrontElecLock.SelectedItem;
            this._cabinet.FrontElecLockInputId = Convert.ToInt16(dataRowView["Input_ID"]);

            dataRowView = (DataRowView)this._ComboBoxFrontMechLock.SelectedItem;
            this._cabinet.FrontMechLockInputId = Convert.ToInt16(dataRowView["Input_ID"]);

            dataRowView = (DataRowView)this._ComboBoxBackDPI.SelectedItem;
            this._cabinet.BackDpiInputId = Convert.ToInt16(dataRowView["Input_ID"]);

            dataRowView = (DataRowView)this._ComboBoxBackElecLock.SelectedItem;
            this._cabinet.BackElecLockInputId = Convert.ToInt16(dataRowView["Input_ID"]);

            dataRowView = (DataRowView)this._ComboBoxBackMechLock.SelectedItem;
            this._cabinet.BackMechLockInputId = Convert.ToInt16(dataRowView["Input_ID"]);

            dataRowView = (DataRowView)this._ComboBoxTopMonitorPoint.SelectedItem;
            this._cabinet.TopMonitorPointInputId = Convert.ToInt16(dataRowView["Input_ID"]);

            dataRowView = (DataRowView)this._ComboBoxLeftMonitorPoint.SelectedItem;
            this._cabinet.LeftMonitorPointInputId = Convert.ToInt16(dataRowView["Input_ID"]);

            dataRowView = (DataRowView)this._ComboBoxRightMonitorPoint.SelectedItem;
            this._cabinet.RightMonitorPointInputId = Convert.ToInt16(dataRowView["Input_ID"]);
        }

        /// <summary>
        /// Writes name, description, latch names and, when a reader is edited, reader names, reader
        /// ports, timing, modes and options. The single unlock time value becomes the strike
        /// minimum, the strike maximum and the ADA strike time alike. Example: "10" sets all three
        /// to 10.
        /// </summary>
        private void GetACRTabControls()
        {
            this._cabinet.Name = this._TextBoxName.Text.Trim();
            this._cabinet.Description = this._TextBoxDescription.Text.Trim();

            if (this._cabinet.FrontLatch != null)
            {
                this._cabinet.FrontLatch.Name = this._TextBoxFrontLatchName.Text;
            }

            if (this._cabinet.BackLatch != null)
            {
                this._cabinet.BackLatch.Name = this._TextBoxBackLatchName.Text;
            }

            if (this._AccessControlReader != null)
            {
                if (this._cabinet.FrontReader != null)
                {
                    this._cabinet.FrontReader.Name = this._TextBoxFrontReaderName.Text.Trim();
                    var dataRowView = (DataRowView)this._ComboBoxFrontReaderPort.SelectedItem;
                    this._cabinet.FrontReader.ReaderId = Convert.ToInt16(dataRowView["Reader_ID"]);
                }

                if (this._cabinet.BackReader != null)
                {
                    this._cabinet.BackReader.Name = this._TextBoxBackReaderName.Text.Trim();
                    var dataRowView = (DataRowView)this._ComboBoxBackReaderPort.SelectedItem;
                    this._cabinet.BackReader.ReaderId = Convert.ToInt16(dataRowView["Reader_ID"]);
                }

                // max. unlock time
                this._AccessControlReader.StrikeMinimumTime = Convert.ToInt16(this._TextBoxMaxUnlockTime.Text);
                this._AccessControlReader.StrikeMaximumTime = this._AccessControlReader.StrikeMinimumTime;
                this._AccessControlReader.AdaDoorStrikeTime = this._AccessControlReader.StrikeMaximumTime;

                // offline mode
                var selectedOfflineMode = (IDNameDescriptionLookupTable)this._ComboBoxOfflineMode.SelectedItem;
                this._AccessControlReader.OfflineModeId = selectedOfflineMode.ID;

                // default mode
                var selectedDefaultMode = (IDNameDescriptionLookupTable)this._ComboBoxDefaultMode.SelectedItem;
                this._AccessControlReader.DefaultModeId = selectedDefaultMode.ID;

                //led mode
                var selectedLedMode = (IDNameDescriptionLookupTable)this._ComboBoxLedMode.SelectedItem;
                this._AccessControlReader.LedModeId = selectedLedMode.ID;

                // The flag stays set only when the box is checked and, for each door, the
                // mechanical lock input is set or the DPI or electronic lock input is unset.
                // Example: front mechanical lock -1, DPI 5, electronic lock 6 makes the front term
                // false, so the flag is saved as false.
                this._cabinet.GenerateAlarmTransaction =
                    this._checkBoxGenerateAlarmTransaction.Checked &&
                    (this._cabinet.FrontMechLockInputId != -1 || this._cabinet.FrontDpiInputId == -1 ||
                     this._cabinet.FrontElecLockInputId == -1) &&
                    (this._cabinet.BackMechLockInputId != -1 || this._cabinet.BackDpiInputId == -1 ||
                     this._cabinet.BackElecLockInputId == -1);

                this._cabinet.AutoRecordVideo = this._checkBoxRecordVideo.Checked;
            }
        }

        /// <summary>
        /// Unassigns formats that are no longer used, then assigns newly checked ones. Assigning
        /// can change MercuryIndex, so the masks are read only afterwards. The result ORs the mask
        /// of every checked item in both lists into a new CardDataFormatFlag for the reader.
        /// </summary>
        private void GetCardDataFormatTabControls()
        {
            if (this._AccessControlReader != null)
            {
                this.UnassignPanelCardFormats();
                this.AssignPanelCardFormats();

                int newReaderCardDataFormatFlags = 0;
                foreach (ListViewItem item in this._ListViewAssetCardFormats.Items)
                {
                    if (item.Checked == false)
                    {
                        continue;
                    }

                    SCPCardFormat cardFormat = (SCPCardFormat)item.Tag;
                    int cardFormatFlagToSave = Convert.ToInt32(this._AssetAdditionIndices[cardFormat.MercuryIndex]);
                    // Example: checked asset masks 0x01 and 0x04 plus a cardholder mask 0x10 give
                    // a flag of 0x15. Formats that are not checked contribute nothing, so they
                    // drop out of the reader's flag.
                    newReaderCardDataFormatFlags |= cardFormatFlagToSave;
                }
                foreach (ListViewItem item in this._ListViewCardholderCardFormats.Items)
                {
                    if (item.Checked == false)
                    {
                        continue;
                    }

                    SCPCardFormat cardFormat = (SCPCardFormat)item.Tag;
                    int cardFormatFlagToSave = Convert.ToInt32(this._CardholderAdditionIndices[cardFormat.MercuryIndex]);
                    newReaderCardDataFormatFlags |= cardFormatFlagToSave;
                }


                this._AccessControlReader.CardDataFormatFlag = newReaderCardDataFormatFlags;
            }
        }

        /// <summary>
        /// Rebuilds AcrControlFlags from the checked grid rows only, so bits not shown in the grid
        /// are not kept. GrantAccessWhenModeChanged also sets FactoryDefaultMode. Any checked row
        /// adds RequestsToExitTimedEvents. With no row checked, the result is 0.
        /// </summary>
        private void GetControlTabControls()
        {
            if (this._AccessControlReader != null)
            {
                var aclFlag = 0;
                foreach (System.Windows.Forms.DataGridViewRow row in this._gridControlFlags.Rows)
                {
                    // The checkbox cell holds the bool set during loading; the cast depends on
                    // that.
                    if (!(bool)row.Cells[0].Value)
                    {
                        continue;
                    }
                    var controlEntry = (AcrControlFlagLookUpTable)row.Tag;
                    aclFlag |= Convert.ToInt32(controlEntry.ID);
                    if (controlEntry.ID == (int)AcrControlFlagIndex.GrantAccessWhenModeChanged)
                    {
                        aclFlag |= (int)AcrControlFlagIndex.FactoryDefaultMode;
                    }
                    aclFlag |= (int)AcrControlFlagIndex.RequestsToExitTimedEvents;
                }
                this._AccessControlReader.AcrControlFlags = aclFlag;
            }
        }

        /// <summary>
        /// Checks that at least one format is checked for this reader, and that the formats the
        /// panel would hold do not exceed _MaxCardFormats. The total counts every format checked in
        /// either list, plus any format with status value 0 that another ACR on the panel still
        /// uses. Items are paired by index, so both lists must be in the same order.
        /// </summary>
        private bool ValidateCardFormats(out string errorMessage)
        {
            if (this._AccessControlReader == null)
            {
                errorMessage = "";
                return true;
            }

            int totalFormatsSpecified = 0, totalCardformatsChecked = 0;
            bool valid = true;
            for (int i = 0; i < this._ListViewCardholderCardFormats.Items.Count; i++)
            {
                ListViewItem cardHolderListViewItem = this._ListViewCardholderCardFormats.Items[i];
                ListViewItem assetListViewItem = this._ListViewAssetCardFormats.Items[i];
                SCPCardFormat cardHolderSCPCardFormat = (SCPCardFormat)cardHolderListViewItem.Tag;
                SCPCardFormat assetSCPCardFormat = (SCPCardFormat)assetListViewItem.Tag;

                //checked for this reader, count it
                if (cardHolderListViewItem.Checked || assetListViewItem.Checked)
                {
                    totalFormatsSpecified++;
                    totalCardformatsChecked++;
                }
                //not checked here, but another ACR on the panel may still use it, so count it then
                else if (cardHolderSCPCardFormat.AssignStatus == 0)
                {
                    foreach (var item in this._MapAcrIdToCardDataFormatFlag)
                    {
                        int acrId = item.Key;
                        int cardDataFormatFlag = item.Value;

                        // Entries with a flag of -1 and this reader's own entry are skipped; this
                        // reader's use is counted from the checkboxes above.
                        if (cardDataFormatFlag == -1 || acrId == this._AccessControlReader.AcrId)
                        {
                            continue;
                        }

                        int iMask = 0;

                        // A format counts once, for the first other ACR whose flag contains all
                        // bits of either its cardholder mask or its asset mask.
                        iMask = Convert.ToInt32(this._CardholderAdditionIndices[cardHolderSCPCardFormat.MercuryIndex]);
                        if ((iMask & cardDataFormatFlag) == iMask)
                        {
                            totalFormatsSpecified++;
                            break;
                        }

                        iMask = Convert.ToInt32(this._AssetAdditionIndices[cardHolderSCPCardFormat.MercuryIndex]);
                        if ((iMask & cardDataFormatFlag) == iMask)
                        {
                            totalFormatsSpecified++;
                            break;
                        }
                    }
                }
            }

            // Example with _MaxCardFormats 8: no format checked gives the too-few message; 3
            // checked plus 6 still used elsewhere gives 9, which exceeds 8, so the too-many
            // message is returned.
            if (totalCardformatsChecked == 0)
            {
                valid = false;
                errorMessage = ResConstants.ValidateAcrCardFormatsTooFew;
            }
            else if (totalFormatsSpecified > this._MaxCardFormats)
            {
                valid = false;
                errorMessage = ResConstants.ValidateAcrCardFormatsTooMany;
            }
            else
            {
                valid = true;
                errorMessage = string.Empty;
            }

            return valid;
        }

        /// <summary>
        /// For each format checked in either list and still Unassigned, sets the reader's panel
        /// ScpId on both list objects and has ACR.AssignCardFormatToScp place the format. The slot
        /// it returns becomes the MercuryIndex of both objects, so the masks read afterwards use
        /// the new slot.
        /// </summary>
        private void AssignPanelCardFormats()
        {
            for (int i = 0; i < this._ListViewCardholderCardFormats.Items.Count; i++)
            {
                ListViewItem cardHolderListViewItem = this._ListViewCardholderCardFormats.Items[i];
                ListViewItem assetListViewItem = this._ListViewAssetCardFormats.Items[i];

                SCPCardFormat cardHolderSCPCardFormat = (SCPCardFormat)cardHolderListViewItem.Tag;
                SCPCardFormat assetSCPCardFormat = (SCPCardFormat)assetListViewItem.Tag;

                if (!cardHolderListViewItem.Checked && !assetListViewItem.Checked)
                {
                    continue;
                }

                if (cardHolderSCPCardFormat.AssignStatus != SCPCardFormat.AssignedStatus.Unassigned)
                {
                    continue;
                }
                assetSCPCardFormat.ScpId = this._AccessControlReader.ScpId;
                cardHolderSCPCardFormat.ScpId = this._AccessControlReader.ScpId;
                int mercuryIndex = ACR.AssignCardFormatToScp(cardHolderSCPCardFormat);
                assetSCPCardFormat.MercuryIndex = mercuryIndex;
                cardHolderSCPCardFormat.MercuryIndex = mercuryIndex;
            }
        }

        //  UnassignPanelCardFormats
        //
        //  Unassign card data formats that are unchecked in both lists
        //  from this panel.  Card formats are not unassigned if another
        //  ACR on the panel still uses them.

        private void UnassignPanelCardFormats()
        {
            bool update = false;

            for (int i = 0; i < this._ListViewCardholderCardFormats.Items.Count; i++)
            {
                ListViewItem cardHolderListViewItem = this._ListViewCardholderCardFormats.Items[i];
                ListViewItem assetListViewItem = this._ListViewAssetCardFormats.Items[i];

                SCPCardFormat cardHolderSCPCardFormat = (SCPCardFormat)cardHolderListViewItem.Tag;
                SCPCardFormat assetSCPCardFormat = (SCPCardFormat)assetListViewItem.Tag;
                // still checked, keep going
                if (cardHolderListViewItem.Checked ||
                    assetListViewItem.Checked ||
                    cardHolderSCPCardFormat.AssignStatus != 0)
                {
                    continue;
                }

                bool usedByOtherAcr = false;
                foreach (var item in this._MapAcrIdToCardDataFormatFlag)
                {
                    int acrId = item.Key;
                    int cardDataFormatFlag = item.Value;
                    if (cardDataFormatFlag == -1 || acrId == this._AccessControlReader.AcrId)
                    {
                        continue;
                    }

                    int iMask = 0;

                    iMask = Convert.ToInt32(this._CardholderAdditionIndices[cardHolderSCPCardFormat.MercuryIndex]);
                    if ((iMask & cardDataFormatFlag) == iMask)
                    {
                        usedByOtherAcr = true;
                        break;
                    }

                    iMask = Convert.ToInt32(this._AssetAdditionIndices[cardHolderSCPCardFormat.MercuryIndex]);
                    if ((iMask & cardDataFormatFlag) == iMask)
                    {
                        usedByOtherAcr = true;
                        break;
                    }
                }
                if (usedByOtherAcr)
                {
                    continue;
                }
                // Takes the format off the panel. The loop goes on with the next index, so several
                // formats can be removed in one save.
                ACR.RemoveCardFormatFromScp(cardHolderSCPCardFormat);
                update = true;
            }
            // After any removal, ACR.UpdateCardFormat is called for every other ACR in the map
            // with that ACR's stored flag. This reader's new flag is set afterwards by
            // GetCardDataFormatTabControls.
            if (update)
            {
                foreach (var item in this._MapAcrIdToCardDataFormatFlag)
                {
                    int inAcrId = item.Key;
                    int inCardDataFormatFlag = item.Value;
                    if (inAcrId != this._AccessControlReader.AcrId)
                    {
                        ACR.UpdateCardFormat(this._AccessControlReader.ScpId, inAcrId, inCardDataFormatFlag);
                    }
                }
            }
        }

        /// <summary>
        /// Copies timing, modes, control flags and card format flags from the edited reader to the
        /// back reader, so both doors of the cabinet share them. GetControls calls it last and only
        /// when both readers exist, so the copy holds the final values.
        /// </summary>
        private void ApplyChangesToBackReader()
        {
            //apply changes to both readers
            this._cabinet.BackReader.StrikeMinimumTime = this._AccessControlReader.StrikeMinimumTime;
            this._cabinet.BackReader.StrikeMaximumTime = this._AccessControlReader.StrikeMaximumTime;
            this._cabinet.BackReader.AdaDoorStrikeTime = this._AccessControlReader.AdaDoorStrikeTime;
            this._cabinet.BackReader.OfflineModeId = this._AccessControlReader.OfflineModeId;
            this._cabinet.BackReader.DefaultModeId = this._AccessControlReader.DefaultModeId;
            this._cabinet.BackReader.LedModeId = this._AccessControlReader.LedModeId;
            this._cabinet.BackReader.AcrControlFlags = this._AccessControlReader.AcrControlFlags;
            this._cabinet.BackReader.CardDataFormatFlag = this._AccessControlReader.CardDataFormatFlag;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Reads the max format count and the mask arrays first, because the card format tab
        /// indexes those arrays. It then loads the tabs and the two reader port lists, and finally
        /// the latch names and relays. A reader port the user may not see shows the permission
        /// error and stops loading early. Data exceptions go to the application handler; any other
        /// exception is wrapped as a property-load failure.
        /// </summary>
        protected override void LoadControls()
        {
            try
            {
                if (this._MaxCardFormats == -1)
                {
                    // Read only once per dialog; later calls reuse the value.
                    this._MaxCardFormats = Lookup.ReadMaxCount(@"CFMT");
                }

                ACR.LoadCardDataMasks(out this._CardholderAdditionIndices, out this._AssetAdditionIndices,
                    out this._CardholderCancelIndices, out this._AssetCancelIndices, this._MaxCardFormats);
                this.LoadACRTabControls();
                this.LoadCardDataFormatTabControls();
                this.LoadControlTabControls();
                this.LoadInputTabControls();
                this.LoadAcrTypeSpecificControls();

                DataSet readerPorts;
                bool exitLoop = true;

                if (this._cabinet.FrontReader != null)
                {
                    // Point type 2 lists reader ports, and the reader's current ReaderId is passed
                    // with the query.
                    readerPorts = Lookup.GetAvailablePoints(this._cabinet.FrontReader.ScpId, 2,
                           this._cabinet.FrontReader.ReaderId, false, false, false);
                    //remove n/a
                    if (readerPorts.Tables[0].Rows.Count > 1)
                    {
                        // The first row is dropped only when at least one other row remains. A
                        // single-row result is kept as it is.
                        readerPorts.Tables[0].Rows.RemoveAt(0);
                    }
                    this._ComboBoxFrontReaderPort.DisplayMember = "Name";
                    this._ComboBoxFrontReaderPort.ValueMember = "Reader_ID";
                    this._ComboBoxFrontReaderPort.DataSource = SecurityPermissionHelper.CreateFilteredView(
                        readerPorts.Tables[0],
                        "Reader_ID", typeof(Reader).ToString());
                    if (this._ComboBoxFrontReaderPort.Items.Count > 0)
                    {
                        foreach (DataRowView item in this._ComboBoxFrontReaderPort.Items)
                        {
                            if (Convert.ToInt16(item["Reader_ID"]) != this._cabinet.FrontReader.ReaderId)
                            {
                                continue;
                            }

                            this._ComboBoxFrontReaderPort.SelectedItem = item;
                            exitLoop = false;
                            break;
                        }
                    }
                    // A reader with a port assigned (ReaderId not -1) whose port is missing from
                    // the permitted list means the user cannot view that port. The dialog then
                    // closes.
                    if (this._cabinet.FrontReader.ReaderId != -1 && exitLoop)
                    {
                        DisplayPermissionError();
                        return;
                    }
                    this._TextBoxFrontReaderName.Text = this._cabinet.FrontReader.Name;
                }
                else
                {
                    this._LabelFrontReaderPort.Enabled = false;
                    this._LabelFrontReaderName.Enabled = false;
                    this._TextBoxFrontReaderName.Enabled = false;
                    this._ComboBoxFrontReaderPort.Enabled = false;
                }

                if (this._cabinet.BackReader != null)
                {
                    exitLoop = true;
                    readerPorts = Lookup.GetAvailablePoints(this._cabinet.BackReader.ScpId, 2,
                            this._cabinet.BackReader.ReaderId, false, false, false);
                    //remove n/a
                    if (readerPorts.Tables[0].Rows.Count > 1)
                    {
                        readerPorts.Tables[0].Rows.RemoveAt(0);
                    }
                    this._ComboBoxBackReaderPort.DisplayMember = "Name";
                    this._ComboBoxBackReaderPort.ValueMember = "Reader_ID";
                    this._ComboBoxBackReaderPort.DataSource = SecurityPermissionHelper.CreateFilteredView(
                        readerPorts.Tables[0],
                        "Reader_ID", typeof(Reader).ToString());
                    if (this._ComboBoxBackReaderPort.Items.Count > 0)
                    {
                        foreach (DataRowView item in this._ComboBoxBackReaderPort.Items)
                        {
                            if (Convert.ToInt16(item["Reader_ID"]) != this._cabinet.BackReader.ReaderId)
                            {
                                continue;
                            }

                            this._ComboBoxBackReaderPort.SelectedItem = item;
                            exitLoop = false;
                            break;
                        }
                    }
                    if (this._cabinet.BackReader.ReaderId != -1 && exitLoop)
                    {
                        DisplayPermissionError();
                        return;
                    }
                    this._TextBoxBackReaderName.Text = this._cabinet.BackReader.Name;
                }
                else
                {
                    this._LabelBackReaderPort.Enabled = false;
                    this._LabelBackReaderName.Enabled = false;
                    this._TextBoxBackReaderName.Enabled = false;
                    this._ComboBoxBackReaderPort.Enabled = false;
                }

                if (this._cabinet.FrontLatch != null)
                {
                    this._TextBoxFrontLatchName.Text = this._cabinet.FrontLatch.Name;
                    // The relay label shows the output point name for the latch id, which is cast
                    // to short for the lookup.
                    this._LabelFrontLatchRelay.Text = Cabinet.ReadOutputPointName((short)this._cabinet.FrontLatchId);
                }

                if (this._cabinet.BackLatch != null)
                {
                    this._TextBoxBackLatchName.Text = this._cabinet.BackLatch.Name;
                    this._LabelBackLatchRelay.Text = Cabinet.ReadOutputPointName((short)this._cabinet.BackLatchId);
                }

                //half rack uses the second latch as an input
                if (this._cabinet.IsHalfRack())
                {
                    // The back latch name gets the N/A text, so its required-field validator does
                    // not see an empty box. The back door group and all back-door input boxes are
                    // then hidden.
                    this._TextBoxBackLatchName.Text = ResUI.CabinetProperties_LoadControls_N_A;
                    this._LabelBackLatchRelay.Text = string.Empty;
                    this._GroupBackDoorConfig.Visible = false;
                    this._labelBackDPI.Visible = false;
                    this._labelBackElec.Visible = false;
                    this._labelBackMech.Visible = false;
                    this._ComboBoxBackDPI.Visible = false;
                    this._ComboBoxBackElecLock.Visible = false;
                    this._ComboBoxBackMechLock.Visible = false;
                }

            }
            catch (IDDataException sqlEx)
            {
                // Data exceptions are handed to the application handler as they are and rethrown
                // only if it asks for that.
                if (AppContext.One.ExHandler.Handle(sqlEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var generalEx = new AccessUIException(
                    Constant.ExceptionFailAccessBoPropertyLoad, ex);
                if (AppContext.One.ExHandler.Handle(generalEx))
                {
                    throw generalEx;
                }
            }
        }

        /// <summary>
        /// The call order matters. Input ids are written first because GetACRTabControls reads
        /// them. Card formats are unassigned and assigned during GetCardDataFormatTabControls. The
        /// back reader copy runs last so it carries every final value. Failures are handled like
        /// those in LoadControls, but wrapped as a property-save failure.
        /// </summary>
        protected override void GetControls()
        {
            try
            {
                this.GetInputTabControls();
                this.GetACRTabControls();
                this.GetCardDataFormatTabControls();
                this.GetControlTabControls();
                this.GetAcrTypeSpecificControls();

                if (this._cabinet.FrontReader != null && this._cabinet.BackReader != null)
                {
                    this.ApplyChangesToBackReader();
                }
            }
            catch (IDDataException sqlEx)
            {
                if (AppContext.One.ExHandler.Handle(sqlEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var generalEx = new AccessUIException(
                    Constant.ExceptionFailAccessBoPropertySave, ex);
                if (AppContext.One.ExHandler.Handle(generalEx))
                {
                    throw generalEx;
                }
            }
        }

        /// <summary>
        /// The first failing group decides the tab: the name and all door, port and unlock time
        /// checks go to the main tab; duplicate inputs go to the inputs tab; card format errors go
        /// to the card format tab; anything else falls back to the base form.
        /// </summary>
        protected override void SelectTabInError()
        {
            if (!this._RequiredFieldValidatorName.IsValid)
            {
                this._TabControlProperties.SelectedTab = this._TabPageMain;
            }
            else if (!this._customValidatorReaderPort.IsValid ||
                     !this._customValidatorMaxUnlockTime.IsValid ||
                     !this._requiredFieldValidatorFrontLatchName.IsValid ||
                     !this._requiredFieldValidatorBackLatchName.IsValid ||
                     !this._customValidatorFrontReaderName.IsValid ||
                     !this._customValidatorBackReaderName.IsValid)
            {
                this._TabControlProperties.SelectedTab = this._TabPageMain;
            }
            else if (!this._customValidatorInputsTab.IsValid)
            {
                this._TabControlProperties.SelectedTab = this._TabPageInputs;
            }
            else if (!this._CustomValidatorCardholderCardFormat.IsValid || !this._CustomValidatorAssetCardFormat.IsValid)
            {
                this._TabControlProperties.SelectedTab = this._TabPageCardDataFormat;
            }
            else
            {
                base.SelectTabInError();
            }
        }

        /// <summary>
        /// With a reader, DataChangedDialog returning true sets DialogResult.Yes and returns
        /// without saving here. Otherwise the form is validated with _CodeValidation raised. On
        /// failure the tab in error is shown and DialogResult.None keeps the dialog open. Without a
        /// reader, the form is saved with no validation. Linked racks are created only after a
        /// successful save.
        /// </summary>
        protected override void HandleOkEvent()
        {
            if (this._AccessControlReader != null)
            {
                if (this._AccessControlReader.DataChangedDialog() == false)
                {
                    this._CodeValidation = true;
                    this._FormValidator.Validate();
                    this._CodeValidation = false;
                    if (this._FormValidator.IsValid)
                    {
                        this.SaveSecurity();
                        this.GetControls();
                    }
                    else
                    {
                        this.SelectTabInError();
                        this.DialogResult = DialogResult.None;
                        return;
                    }
                }
                else
                {
                    this.DialogResult = DialogResult.Yes;
                    return;
                }
            }
            else
            {
                this.SaveSecurity();
                this.GetControls();
            }

            if (this._createRightLink)
            {
                this._createRightLink = false;
                // A new node id is fetched before the rack is built. The link is then recorded
                // against the front latch id for a right link, or against the back latch id for a
                // left link.
                short rightCabinetNodeId = Cabinet.GetNextCabinetNodeId();
                this.CreateAdditionalCabinet(rightCabinetNodeId, true);
                Cabinet.UpdateCabinetLink(this._cabinet.FrontLatchId, rightCabinetNodeId);
            }

            if (this._createLeftLink)
            {
                this._createLeftLink = false;
                short leftCbinetNodeId = Cabinet.GetNextCabinetNodeId();
                this.CreateAdditionalCabinet(leftCbinetNodeId, false);
                Cabinet.UpdateCabinetLink(this._cabinet.BackLatchId, leftCbinetNodeId);
            }
        }

        /// <summary>
        /// Overridable hook that LoadControls calls after the four tabs are loaded; it does nothing
        /// here.
        /// </summary>
        protected virtual void LoadAcrTypeSpecificControls()
        {
        }

        /// <summary>
        /// Overridable hook that GetControls calls after the control flags are read, before the
        /// back reader copy; it does nothing here.
        /// </summary>
        protected virtual void GetAcrTypeSpecificControls()
        {
        }

        protected virtual void UpdateDialogForConfiguration(short configuration)
        {
        }

        /// <summary>
        /// Called by the default mode handler with the chosen mode id; it does nothing here.
        /// </summary>
        protected virtual void UpdateDialogForDefaultMode(short defaultMode)
        {
        }

        /// <summary>
        /// Called by the offline mode handler with the chosen mode id; it does nothing here.
        /// </summary>
        protected virtual void UpdateDialogForOfflineMode(short offlineMode)
        {
        }

        /// <summary>
        /// Both card format validators run the same check over both lists, so they pass or fail
        /// together and show the same message.
        /// </summary>
        private void _CustomValidatorCardholderCardFormat_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                string exception;
                e.Valid = this.ValidateCardFormats(out exception);
                if (!e.Valid)
                {
                    this._CustomValidatorCardholderCardFormat.ErrorMessage = exception;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                this.HandleValidationDialogError();
            }
        }

        private void _CustomValidatorAssetCardFormat_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                string exception;
                e.Valid = this.ValidateCardFormats(out exception);
                if (!e.Valid)
                {
                    this._CustomValidatorAssetCardFormat.ErrorMessage = exception;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                this.HandleValidationDialogError();
            }
        }

        /// <summary>
        /// Shows the chosen mode's description as the tooltip and passes its id, cast to short, to
        /// the overridable hook. While nothing is selected, nothing happens.
        /// </summary>
        private void _ComboBoxOfflineMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (this._ComboBoxOfflineMode.SelectedIndex != -1)
                {
                    var offlineMode = (IDNameDescriptionLookupTable)this._ComboBoxOfflineMode.SelectedItem;
                    this._ToolTip.SetToolTip(this._ComboBoxOfflineMode, offlineMode.Description);
                    this.UpdateDialogForOfflineMode((short)offlineMode.ID);
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                this.HandlePropertiesDialogError();
            }
        }

        private void _ComboBoxDefaultMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                short id = -1;
                if (this._ComboBoxDefaultMode.SelectedIndex != -1)
                {
                    var defaultMode = (IDNameDescriptionLookupTable)this._ComboBoxDefaultMode.SelectedItem;
                    id = (short)defaultMode.ID;
                    this._ToolTip.SetToolTip(this._ComboBoxDefaultMode, defaultMode.Description);
                    this.UpdateDialogForDefaultMode(id);
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                this.HandlePropertiesDialogError();
            }
        }

        private void _ComboBoxLedMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (this._ComboBoxLedMode.SelectedIndex != -1)
                {
                    var ledMode = (IDNameDescriptionLookupTable)this._ComboBoxLedMode.SelectedItem;
                    this._ToolTip.SetToolTip(this._ComboBoxLedMode, ledMode.Description);
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                this.HandlePropertiesDialogError();
            }
        }

        /// <summary>
        /// Sorts the cardholder list by the clicked column. Only this list has the handler, so
        /// sorting by a different column here can leave the two lists in different orders.
        /// </summary>
        private void _ListViewCardholderCardFormats_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            try
            {
                var sorter = (TelmeVan.Common.Sorting.ListView.ListViewSorter)this._ListViewCardholderCardFormats.ListViewItemSorter;
                sorter.SortColumn = e.Column;
                this._ListViewCardholderCardFormats.Sort();
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                this.HandlePropertiesDialogError();
            }
        }

        /// <summary>
        /// Creates every control, applies the localized layout and help settings from resources,
        /// and wires the validators and event handlers. The inputs, control flag and card format
        /// tab pages are always added here; the load methods remove the last two when there is no
        /// reader.
        /// </summary>
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(CabinetProperties));
            this._ComboBoxFrontReaderPort = new System.Windows.Forms.ComboBox();
            this._CustomValidatorCardholderCardFormat = new TelmeVan.CustomValidation.CustomValidator();
            this._ListViewCardholderCardFormats = new System.Windows.Forms.ListView();
            this._ColumnHeaderCardholderCardFormats = new System.Windows.Forms.ColumnHeader();
            this._CustomValidatorAssetCardFormat = new TelmeVan.CustomValidation.CustomValidator();
            this._TabPageInputs = new System.Windows.Forms.TabPage();
            this._GroupBoxCabinetLinks = new System.Windows.Forms.GroupBox();
            this._labelRightCabinetLink = new System.Windows.Forms.Label();
            this._labelLeftCabinetLink = new System.Windows.Forms.Label();
            this._labelRightLink = new System.Windows.Forms.Label();
            this._labelLeftLink = new System.Windows.Forms.Label();
            this._GroupBoxMonitorPoints = new System.Windows.Forms.GroupBox();
            this._labelFrontMech = new System.Windows.Forms.Label();
            this._labelFrontElec = new System.Windows.Forms.Label();
            this._labelBackMech = new System.Windows.Forms.Label();
            this._labelBackElec = new System.Windows.Forms.Label();
            this._ComboBoxBackMechLock = new System.Windows.Forms.ComboBox();
            this._ComboBoxBackElecLock = new System.Windows.Forms.ComboBox();
            this._ComboBoxFrontMechLock = new System.Windows.Forms.ComboBox();
            this._ComboBoxFrontElecLock = new System.Windows.Forms.ComboBox();
            this._labelTopAccess = new System.Windows.Forms.Label();
            this._labelLeftAccess = new System.Windows.Forms.Label();
            this._labelRightAccess = new System.Windows.Forms.Label();
            this._labelFrontDPI = new System.Windows.Forms.Label();
            this._labelBackDPI = new System.Windows.Forms.Label();
            this._ComboBoxTopMonitorPoint = new System.Windows.Forms.ComboBox();
            this._ComboBoxBackDPI = new System.Windows.Forms.ComboBox();
            this._ComboBoxFrontDPI = new System.Windows.Forms.ComboBox();
            this._ComboBoxLeftMonitorPoint = new System.Windows.Forms.ComboBox();
            this._ComboBoxRightMonitorPoint = new System.Windows.Forms.ComboBox();
            this._PictureBoxCabinet = new System.Windows.Forms.PictureBox();
            this._TabPageControlFlags = new System.Windows.Forms.TabPage();
            this._gridControlFlags = new System.Windows.Forms.DataGridView();
            this._colControlChecked = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this._colControlName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._colControlDescription = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._colControlMaskValue = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._TabPageCardDataFormat = new System.Windows.Forms.TabPage();
            this._pnlCardholderFormats = new System.Windows.Forms.Panel();
            this._LabelCardholders = new System.Windows.Forms.Label();
            this._panelFormatLegend = new System.Windows.Forms.Panel();
            this._LabelColorDescription = new System.Windows.Forms.Label();
            this._LabelAssignedColor = new System.Windows.Forms.Label();
            this._panelAssetCardFormats = new System.Windows.Forms.Panel();
            this._ListViewAssetCardFormats = new System.Windows.Forms.ListView();
            this._ColumnHeaderAssetCardFormats = new System.Windows.Forms.ColumnHeader();
            this._LabelAssets = new System.Windows.Forms.Label();
            this._LabelFrontReaderPort = new System.Windows.Forms.Label();
            this._LabelFrontLatch = new System.Windows.Forms.Label();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this._GroupFrontDoorConfig = new System.Windows.Forms.GroupBox();
            this._LabelFrontReaderName = new System.Windows.Forms.Label();
            this._LabelFrontLatchRelay = new System.Windows.Forms.Label();
            this._TextBoxFrontLatchName = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this._TextBoxFrontReaderName = new System.Windows.Forms.TextBox();
            this._GroupBackDoorConfig = new System.Windows.Forms.GroupBox();
            this._LabelBackLatchName = new System.Windows.Forms.Label();
            this._LabelBackReaderPort = new System.Windows.Forms.Label();
            this._LabelBackReaderName = new System.Windows.Forms.Label();
            this._LabelBackLatchRelay = new System.Windows.Forms.Label();
            this._TextBoxBackLatchName = new System.Windows.Forms.TextBox();
            this._TextBoxBackReaderName = new System.Windows.Forms.TextBox();
            this._ComboBoxBackReaderPort = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this._ComboBoxLedMode = new System.Windows.Forms.ComboBox();
            this._LabelLedMode = new System.Windows.Forms.Label();
            this._LabelDefaultMode = new System.Windows.Forms.Label();
            this._ComboBoxDefaultMode = new System.Windows.Forms.ComboBox();
            this._ComboBoxOfflineMode = new System.Windows.Forms.ComboBox();
            this._LabelOfflineMode = new System.Windows.Forms.Label();
            this._groupModes = new System.Windows.Forms.GroupBox();
            this._labelGenerateAlarmTransaction = new System.Windows.Forms.Label();
            this._GroupUnlockTime = new System.Windows.Forms.GroupBox();
            this._TextBoxMaxUnlockTime = new System.Windows.Forms.TextBox();
            this._LabelMaxUnlockTime = new System.Windows.Forms.Label();
            this._groupBoxOptions = new System.Windows.Forms.GroupBox();
            this._labelRecordVideo = new System.Windows.Forms.Label();
            this._checkBoxRecordVideo = new System.Windows.Forms.CheckBox();
            this._checkBoxGenerateAlarmTransaction = new System.Windows.Forms.CheckBox();
            this.dsImageReport1 = new TelmeVan.Report.GenericReportBuilder.dsImageReport();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._customValidatorMaxUnlockTime = new TelmeVan.CustomValidation.CustomValidator();
            this._requiredFieldValidatorFrontLatchName = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._requiredFieldValidatorBackLatchName = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._customValidatorFrontReaderName = new TelmeVan.CustomValidation.CustomValidator();
            this._customValidatorBackReaderName = new TelmeVan.CustomValidation.CustomValidator();
            this._customValidatorInputsTab = new TelmeVan.CustomValidation.CustomValidator();
            this._customValidatorReaderPort = new TelmeVan.CustomValidation.CustomValidator();
            this.dsImageReport2 = new TelmeVan.Report.GenericReportBuilder.dsImageReport();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorCardholderCardFormat)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorAssetCardFormat)).BeginInit();
            this._TabPageInputs.SuspendLayout();
            this._GroupBoxCabinetLinks.SuspendLayout();
            this._GroupBoxMonitorPoints.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._PictureBoxCabinet)).BeginInit();
            this._TabPageControlFlags.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._gridControlFlags)).BeginInit();
            this._TabPageCardDataFormat.SuspendLayout();
            this._pnlCardholderFormats.SuspendLayout();
            this._panelFormatLegend.SuspendLayout();
            this._panelAssetCardFormats.SuspendLayout();
            this._GroupFrontDoorConfig.SuspendLayout();
            this._GroupBackDoorConfig.SuspendLayout();
            this._groupModes.SuspendLayout();
            this._GroupUnlockTime.SuspendLayout();
            this._groupBoxOptions.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dsImageReport1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorMaxUnlockTime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorFrontLatchName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorBackLatchName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorFrontReaderName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorBackReaderName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorInputsTab)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorReaderPort)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dsImageReport2)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            resources.ApplyResources(this._TabControlProperties, "_TabControlProperties");
            this._TabControlProperties.Controls.Add(this._TabPageInputs);
            this._TabControlProperties.Controls.Add(this._TabPageControlFlags);
            this._TabControlProperties.Controls.Add(this._TabPageCardDataFormat);
            this.helpProvider1.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            this._TabControlProperties.Controls.SetChildIndex(this._TabPageCardDataFormat, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._TabPageControlFlags, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._TabPageInputs, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._tabPagePermissions, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._TabPageMain, 0);
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._groupBoxOptions);
            this._TabPageMain.Controls.Add(this._GroupUnlockTime);
            this._TabPageMain.Controls.Add(this._groupModes);
            this._TabPageMain.Controls.Add(this._GroupBackDoorConfig);
            this._TabPageMain.Controls.Add(this._GroupFrontDoorConfig);
            this.helpProvider1.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._GroupFrontDoorConfig, 0);
            this._TabPageMain.Controls.SetChildIndex(this._GroupBackDoorConfig, 0);
            this._TabPageMain.Controls.SetChildIndex(this._groupModes, 0);
            this._TabPageMain.Controls.SetChildIndex(this._GroupUnlockTime, 0);
            this._TabPageMain.Controls.SetChildIndex(this._groupBoxOptions, 0);
            // 
            // _TextBoxDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxDescription, "_TextBoxDescription");
            this.helpProvider1.SetShowHelp(this._TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxDescription, resources.GetString("_TextBoxDescription.ToolTip"));
            // 
            // _TextBoxName
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxName, "_TextBoxName");
            this.helpProvider1.SetShowHelp(this._TextBoxName, ((bool)(resources.GetObject("_TextBoxName.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxName, resources.GetString("_TextBoxName.ToolTip"));
            // 
            // _LabelImage
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            resources.ApplyResources(this._LabelImage, "_LabelImage");
            // 
            // _LabelInstructions
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            // 
            // _ButtonCancel
            // 
            resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
            this.helpProvider1.SetHelpKeyword(this._ButtonCancel, resources.GetString("_ButtonCancel.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            // 
            // _ButtonOK
            // 
            resources.ApplyResources(this._ButtonOK, "_ButtonOK");
            this.helpProvider1.SetHelpKeyword(this._ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
            // 
            // _LabelDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelDescription, resources.GetString("_LabelDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDescription.HelpNavigator"))));
            resources.ApplyResources(this._LabelDescription, "_LabelDescription");
            this.helpProvider1.SetShowHelp(this._LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
            // 
            // _LabelName
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelName, resources.GetString("_LabelName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
            resources.ApplyResources(this._LabelName, "_LabelName");
            this.helpProvider1.SetShowHelp(this._LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
            // 
            // _checkSetDefault
            // 
            resources.ApplyResources(this._checkSetDefault, "_checkSetDefault");
            this.helpProvider1.SetShowHelp(this._checkSetDefault, ((bool)(resources.GetObject("_checkSetDefault.ShowHelp"))));
            // 
            // _tabPagePermissions
            // 
            this.helpProvider1.SetShowHelp(this._tabPagePermissions, ((bool)(resources.GetObject("_tabPagePermissions.ShowHelp"))));
            resources.ApplyResources(this._tabPagePermissions, "_tabPagePermissions");
            // 
            // _RequiredFieldValidatorName
            // 
            resources.ApplyResources(this._RequiredFieldValidatorName, "_RequiredFieldValidatorName");
            // 
            // _ComboBoxFrontReaderPort
            // 
            this._ComboBoxFrontReaderPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxFrontReaderPort, resources.GetString("_ComboBoxFrontReaderPort.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxFrontReaderPort, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxFrontReaderPort.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxFrontReaderPort, "_ComboBoxFrontReaderPort");
            this._ComboBoxFrontReaderPort.Name = "_ComboBoxFrontReaderPort";
            this.helpProvider1.SetShowHelp(this._ComboBoxFrontReaderPort, ((bool)(resources.GetObject("_ComboBoxFrontReaderPort.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxFrontReaderPort, resources.GetString("_ComboBoxFrontReaderPort.ToolTip"));
            // 
            // _CustomValidatorCardholderCardFormat
            // 
            this._CustomValidatorCardholderCardFormat.ControlToValidate = this._ListViewCardholderCardFormats;
            resources.ApplyResources(this._CustomValidatorCardholderCardFormat, "_CustomValidatorCardholderCardFormat");
            this._CustomValidatorCardholderCardFormat.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._CustomValidatorCardholderCardFormat_Validating);
            // 
            // _ListViewCardholderCardFormats
            // 
            this._ListViewCardholderCardFormats.BackColor = System.Drawing.SystemColors.Window;
            this._ListViewCardholderCardFormats.CheckBoxes = true;
            this._ListViewCardholderCardFormats.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this._ColumnHeaderCardholderCardFormats});
            resources.ApplyResources(this._ListViewCardholderCardFormats, "_ListViewCardholderCardFormats");
            this._ListViewCardholderCardFormats.FullRowSelect = true;
            this.helpProvider1.SetHelpKeyword(this._ListViewCardholderCardFormats, resources.GetString("_ListViewCardholderCardFormats.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ListViewCardholderCardFormats, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ListViewCardholderCardFormats.HelpNavigator"))));
            this._ListViewCardholderCardFormats.HideSelection = false;
            this._ListViewCardholderCardFormats.Name = "_ListViewCardholderCardFormats";
            this._ListViewCardholderCardFormats.ShowGroups = false;
            this.helpProvider1.SetShowHelp(this._ListViewCardholderCardFormats, ((bool)(resources.GetObject("_ListViewCardholderCardFormats.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ListViewCardholderCardFormats, resources.GetString("_ListViewCardholderCardFormats.ToolTip"));
            this._ListViewCardholderCardFormats.UseCompatibleStateImageBehavior = false;
            this._ListViewCardholderCardFormats.View = System.Windows.Forms.View.Details;
            this._ListViewCardholderCardFormats.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this._ListViewCardholderCardFormats_ColumnClick);
            // 
            // _ColumnHeaderCardholderCardFormats
            // 
            resources.ApplyResources(this._ColumnHeaderCardholderCardFormats, "_ColumnHeaderCardholderCardFormats");
            // 
            // _CustomValidatorAssetCardFormat
            // 
            resources.ApplyResources(this._CustomValidatorAssetCardFormat, "_CustomValidatorAssetCardFormat");
            this._CustomValidatorAssetCardFormat.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._CustomValidatorAssetCardFormat_Validating);
            // 
            // _TabPageInputs
            // 
            this._TabPageInputs.BackColor = System.Drawing.Color.White;
            this._TabPageInputs.Controls.Add(this._GroupBoxCabinetLinks);
            this._TabPageInputs.Controls.Add(this._GroupBoxMonitorPoints);
            this.helpProvider1.SetHelpKeyword(this._TabPageInputs, resources.GetString("_TabPageInputs.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageInputs, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageInputs.HelpNavigator"))));
            resources.ApplyResources(this._TabPageInputs, "_TabPageInputs");
            this._TabPageInputs.Name = "_TabPageInputs";
            this.helpProvider1.SetShowHelp(this._TabPageInputs, ((bool)(resources.GetObject("_TabPageInputs.ShowHelp"))));
            // 
            // _GroupBoxCabinetLinks
            // 
            this._GroupBoxCabinetLinks.Controls.Add(this._labelRightCabinetLink);
            this._GroupBoxCabinetLinks.Controls.Add(this._labelLeftCabinetLink);
            this._GroupBoxCabinetLinks.Controls.Add(this._labelRightLink);
            this._GroupBoxCabinetLinks.Controls.Add(this._labelLeftLink);
            resources.ApplyResources(this._GroupBoxCabinetLinks, "_GroupBoxCabinetLinks");
            this._GroupBoxCabinetLinks.Name = "_GroupBoxCabinetLinks";
            this.helpProvider1.SetShowHelp(this._GroupBoxCabinetLinks, ((bool)(resources.GetObject("_GroupBoxCabinetLinks.ShowHelp"))));
            this._GroupBoxCabinetLinks.TabStop = false;
            // 
            // _labelRightCabinetLink
            // 
            resources.ApplyResources(this._labelRightCabinetLink, "_labelRightCabinetLink");
            this._labelRightCabinetLink.Name = "_labelRightCabinetLink";
            this._labelRightCabinetLink.Click += new System.EventHandler(this._labelRightCabinetLink_Click);
            // 
            // _labelLeftCabinetLink
            // 
            resources.ApplyResources(this._labelLeftCabinetLink, "_labelLeftCabinetLink");
            this._labelLeftCabinetLink.Name = "_labelLeftCabinetLink";
            this._labelLeftCabinetLink.Click += new System.EventHandler(this._labelLeftCabinetLink_Click);
            // 
            // _labelRightLink
            // 
            resources.ApplyResources(this._labelRightLink, "_labelRightLink");
            this._labelRightLink.Name = "_labelRightLink";
            this.helpProvider1.SetShowHelp(this._labelRightLink, ((bool)(resources.GetObject("_labelRightLink.ShowHelp"))));
            this._labelRightLink.Click += new System.EventHandler(this.label4_Click);
            // 
            // _labelLeftLink
            // 
            resources.ApplyResources(this._labelLeftLink, "_labelLeftLink");
            this._labelLeftLink.Name = "_labelLeftLink";
            this.helpProvider1.SetShowHelp(this._labelLeftLink, ((bool)(resources.GetObject("_labelLeftLink.ShowHelp"))));
            // 
            // _GroupBoxMonitorPoints
            // 
            this._GroupBoxMonitorPoints.Controls.Add(this._labelFrontMech);
            this._GroupBoxMonitorPoints.Controls.Add(this._labelFrontElec);
            this._GroupBoxMonitorPoints.Controls.Add(this._labelBackMech);
            this._GroupBoxMonitorPoints.Controls.Add(this._labelBackElec);
            this._GroupBoxMonitorPoints.Controls.Add(this._ComboBoxBackMechLock);
            this._GroupBoxMonitorPoints.Controls.Add(this._ComboBoxBackElecLock);
            this._GroupBoxMonitorPoints.Controls.Add(this._ComboBoxFrontMechLock);
            this._GroupBoxMonitorPoints.Controls.Add(this._ComboBoxFrontElecLock);
            this._GroupBoxMonitorPoints.Controls.Add(this._labelTopAccess);
            this._GroupBoxMonitorPoints.Controls.Add(this._labelLeftAccess);
            this._GroupBoxMonitorPoints.Controls.Add(this._labelRightAccess);
            this._GroupBoxMonitorPoints.Controls.Add(this._labelFrontDPI);
            this._GroupBoxMonitorPoints.Controls.Add(this._labelBackDPI);
            this._GroupBoxMonitorPoints.Controls.Add(this._ComboBoxTopMonitorPoint);
            this._GroupBoxMonitorPoints.Controls.Add(this._ComboBoxBackDPI);
            this._GroupBoxMonitorPoints.Controls.Add(this._ComboBoxFrontDPI);
            this._GroupBoxMonitorPoints.Controls.Add(this._ComboBoxLeftMonitorPoint);
            this._GroupBoxMonitorPoints.Controls.Add(this._ComboBoxRightMonitorPoint);
            this._GroupBoxMonitorPoints.Controls.Add(this._PictureBoxCabinet);
            resources.ApplyResources(this._GroupBoxMonitorPoints, "_GroupBoxMonitorPoints");
            this._GroupBoxMonitorPoints.Name = "_GroupBoxMonitorPoints";
            this.helpProvider1.SetShowHelp(this._GroupBoxMonitorPoints, ((bool)(resources.GetObject("_GroupBoxMonitorPoints.ShowHelp"))));
            this._GroupBoxMonitorPoints.TabStop = false;
            // 
            // _labelFrontMech
            // 
            resources.ApplyResources(this._labelFrontMech, "_labelFrontMech");
            this._labelFrontMech.Name = "_labelFrontMech";
            // 
            // _labelFrontElec
            // 
            resources.ApplyResources(this._labelFrontElec, "_labelFrontElec");
            this._labelFrontElec.Name = "_labelFrontElec";
            // 
            // _labelBackMech
            // 
            resources.ApplyResources(this._labelBackMech, "_labelBackMech");
            this._labelBackMech.Name = "_labelBackMech";
            // 
            // _labelBackElec
            // 
            resources.ApplyResources(this._labelBackElec, "_labelBackElec");
            this._labelBackElec.Name = "_labelBackElec";
            // 
            // _ComboBoxBackMechLock
            // 
            this._ComboBoxBackMechLock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._ComboBoxBackMechLock.FormattingEnabled = true;
            resources.ApplyResources(this._ComboBoxBackMechLock, "_ComboBoxBackMechLock");
            this._ComboBoxBackMechLock.Name = "_ComboBoxBackMechLock";
            this.helpProvider1.SetShowHelp(this._ComboBoxBackMechLock, ((bool)(resources.GetObject("_ComboBoxBackMechLock.ShowHelp"))));
            // 
            // _ComboBoxBackElecLock
            // 
            this._ComboBoxBackElecLock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._ComboBoxBackElecLock.FormattingEnabled = true;
            resources.ApplyResources(this._ComboBoxBackElecLock, "_ComboBoxBackElecLock");
            this._ComboBoxBackElecLock.Name = "_ComboBoxBackElecLock";
            this.helpProvider1.SetShowHelp(this._ComboBoxBackElecLock, ((bool)(resources.GetObject("_ComboBoxBackElecLock.ShowHelp"))));
            // 
            // _ComboBoxFrontMechLock
            // 
            this._ComboBoxFrontMechLock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._ComboBoxFrontMechLock.FormattingEnabled = true;
            resources.ApplyResources(this._ComboBoxFrontMechLock, "_ComboBoxFrontMechLock");
            this._ComboBoxFrontMechLock.Name = "_ComboBoxFrontMechLock";
            this.helpProvider1.SetShowHelp(this._ComboBoxFrontMechLock, ((bool)(resources.GetObject("_ComboBoxFrontMechLock.ShowHelp"))));
            // 
            // _ComboBoxFrontElecLock
            // 
            this._ComboBoxFrontElecLock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._ComboBoxFrontElecLock.FormattingEnabled = true;
            resources.ApplyResources(this._ComboBoxFrontElecLock, "_ComboBoxFrontElecLock");
            this._ComboBoxFrontElecLock.Name = "_ComboBoxFrontElecLock";
            this.helpProvider1.SetShowHelp(this._ComboBoxFrontElecLock, ((bool)(resources.GetObject("_ComboBoxFrontElecLock.ShowHelp"))));
            // 
            // _labelTopAccess
            // 
            resources.ApplyResources(this._labelTopAccess, "_labelTopAccess");
            this._labelTopAccess.Name = "_labelTopAccess";
            this.helpProvider1.SetShowHelp(this._labelTopAccess, ((bool)(resources.GetObject("_labelTopAccess.ShowHelp"))));
            // 
            // _labelLeftAccess
            // 
            resources.ApplyResources(this._labelLeftAccess, "_labelLeftAccess");
            this._labelLeftAccess.Name = "_labelLeftAccess";
            this.helpProvider1.SetShowHelp(this._labelLeftAccess, ((bool)(resources.GetObject("_labelLeftAccess.ShowHelp"))));
            // 
            // _labelRightAccess
            // 
            resources.ApplyResources(this._labelRightAccess, "_labelRightAccess");
            this._labelRightAccess.Name = "_labelRightAccess";
            this.helpProvider1.SetShowHelp(this._labelRightAccess, ((bool)(resources.GetObject("_labelRightAccess.ShowHelp"))));
            // 
            // _labelFrontDPI
            // 
            resources.ApplyResources(this._labelFrontDPI, "_labelFrontDPI");
            this._labelFrontDPI.Name = "_labelFrontDPI";
            this.helpProvider1.SetShowHelp(this._labelFrontDPI, ((bool)(resources.GetObject("_labelFrontDPI.ShowHelp"))));
            this._labelFrontDPI.Click += new System.EventHandler(this._labelFrontDPI_Click);
            // 
            // _labelBackDPI
            // 
            resources.ApplyResources(this._labelBackDPI, "_labelBackDPI");
            this._labelBackDPI.Name = "_labelBackDPI";
            this.helpProvider1.SetShowHelp(this._labelBackDPI, ((bool)(resources.GetObject("_labelBackDPI.ShowHelp"))));
            // 
            // _ComboBoxTopMonitorPoint
            // 
            this._ComboBoxTopMonitorPoint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._ComboBoxTopMonitorPoint.FormattingEnabled = true;
            resources.ApplyResources(this._ComboBoxTopMonitorPoint, "_ComboBoxTopMonitorPoint");
            this._ComboBoxTopMonitorPoint.Name = "_ComboBoxTopMonitorPoint";
            this.helpProvider1.SetShowHelp(this._ComboBoxTopMonitorPoint, ((bool)(resources.GetObject("_ComboBoxTopMonitorPoint.ShowHelp"))));
            // 
            // _ComboBoxBackDPI
            // 
            this._ComboBoxBackDPI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._ComboBoxBackDPI.FormattingEnabled = true;
            resources.ApplyResources(this._ComboBoxBackDPI, "_ComboBoxBackDPI");
            this._ComboBoxBackDPI.Name = "_ComboBoxBackDPI";
            this.helpProvider1.SetShowHelp(this._ComboBoxBackDPI, ((bool)(resources.GetObject("_ComboBoxBackDPI.ShowHelp"))));
            // 
            // _ComboBoxFrontDPI
            // 
            this._ComboBoxFrontDPI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._ComboBoxFrontDPI.FormattingEnabled = true;
            resources.ApplyResources(this._ComboBoxFrontDPI, "_ComboBoxFrontDPI");
            this._ComboBoxFrontDPI.Name = "_ComboBoxFrontDPI";
            this.helpProvider1.SetShowHelp(this._ComboBoxFrontDPI, ((bool)(resources.GetObject("_ComboBoxFrontDPI.ShowHelp"))));
            // 
            // _ComboBoxLeftMonitorPoint
            // 
            this._ComboBoxLeftMonitorPoint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._ComboBoxLeftMonitorPoint.FormattingEnabled = true;
            resources.ApplyResources(this._ComboBoxLeftMonitorPoint, "_ComboBoxLeftMonitorPoint");
            this._ComboBoxLeftMonitorPoint.Name = "_ComboBoxLeftMonitorPoint";
            this.helpProvider1.SetShowHelp(this._ComboBoxLeftMonitorPoint, ((bool)(resources.GetObject("_ComboBoxLeftMonitorPoint.ShowHelp"))));
            // 
            // _ComboBoxRightMonitorPoint
            // 
            this._ComboBoxRightMonitorPoint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._ComboBoxRightMonitorPoint.FormattingEnabled = true;
            resources.ApplyResources(this._ComboBoxRightMonitorPoint, "_ComboBoxRightMonitorPoint");
            this._ComboBoxRightMonitorPoint.Name = "_ComboBoxRightMonitorPoint";
            this.helpProvider1.SetShowHelp(this._ComboBoxRightMonitorPoint, ((bool)(resources.GetObject("_ComboBoxRightMonitorPoint.ShowHelp"))));
            // 
            // _PictureBoxCabinet
            // 
            this._PictureBoxCabinet.BackColor = System.Drawing.Color.Transparent;
            this._PictureBoxCabinet.Image = global::TelmeVan.AccessUI.Properties.Resources.Closed_Cabinet_Input_Dialog;
            resources.ApplyResources(this._PictureBoxCabinet, "_PictureBoxCabinet");
            this._PictureBoxCabinet.Name = "_PictureBoxCabinet";
            this.helpProvider1.SetShowHelp(this._PictureBoxCabinet, ((bool)(resources.GetObject("_PictureBoxCabinet.ShowHelp"))));
            this._PictureBoxCabinet.TabStop = false;
            // 
            // _TabPageControlFlags
            // 
            this._TabPageControlFlags.BackColor = System.Drawing.Color.White;
            this._TabPageControlFlags.Controls.Add(this._gridControlFlags);
            this.helpProvider1.SetHelpKeyword(this._TabPageControlFlags, resources.GetString("_TabPageControlFlags.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageControlFlags, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageControlFlags.HelpNavigator"))));
            resources.ApplyResources(this._TabPageControlFlags, "_TabPageControlFlags");
            this._TabPageControlFlags.Name = "_TabPageControlFlags";
            this.helpProvider1.SetShowHelp(this._TabPageControlFlags, ((bool)(resources.GetObject("_TabPageControlFlags.ShowHelp"))));
            // 
            // _gridControlFlags
            // 
            this._gridControlFlags.AllowUserToAddRows = false;
            this._gridControlFlags.AllowUserToDeleteRows = false;
            this._gridControlFlags.AllowUserToOrderColumns = true;
            this._gridControlFlags.AllowUserToResizeColumns = false;
            this._gridControlFlags.AllowUserToResizeRows = false;
            resources.ApplyResources(this._gridControlFlags, "_gridControlFlags");
            this._gridControlFlags.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this._gridControlFlags.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this._colControlChecked,
            this._colControlName,
            this._colControlDescription,
            this._colControlMaskValue});
            this._gridControlFlags.Name = "_gridControlFlags";
            this._gridControlFlags.RowHeadersVisible = false;
            this.helpProvider1.SetShowHelp(this._gridControlFlags, ((bool)(resources.GetObject("_gridControlFlags.ShowHelp"))));
            // 
            // _colControlChecked
            // 
            resources.ApplyResources(this._colControlChecked, "_colControlChecked");
            this._colControlChecked.Name = "_colControlChecked";
            // 
            // _colControlName
            // 
            this._colControlName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this._colControlName, "_colControlName");
            this._colControlName.Name = "_colControlName";
            this._colControlName.ReadOnly = true;
            this._colControlName.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this._colControlName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // _colControlDescription
            // 
            resources.ApplyResources(this._colControlDescription, "_colControlDescription");
            this._colControlDescription.Name = "_colControlDescription";
            this._colControlDescription.ReadOnly = true;
            // 
            // _colControlMaskValue
            // 
            resources.ApplyResources(this._colControlMaskValue, "_colControlMaskValue");
            this._colControlMaskValue.Name = "_colControlMaskValue";
            this._colControlMaskValue.ReadOnly = true;
            // 
            // _TabPageCardDataFormat
            // 
            this._TabPageCardDataFormat.BackColor = System.Drawing.Color.White;
            this._TabPageCardDataFormat.Controls.Add(this._pnlCardholderFormats);
            this._TabPageCardDataFormat.Controls.Add(this._panelFormatLegend);
            this._TabPageCardDataFormat.Controls.Add(this._panelAssetCardFormats);
            this.helpProvider1.SetHelpKeyword(this._TabPageCardDataFormat, resources.GetString("_TabPageCardDataFormat.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageCardDataFormat, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageCardDataFormat.HelpNavigator"))));
            resources.ApplyResources(this._TabPageCardDataFormat, "_TabPageCardDataFormat");
            this._TabPageCardDataFormat.Name = "_TabPageCardDataFormat";
            this.helpProvider1.SetShowHelp(this._TabPageCardDataFormat, ((bool)(resources.GetObject("_TabPageCardDataFormat.ShowHelp"))));
            // 
            // _pnlCardholderFormats
            // 
            this._pnlCardholderFormats.Controls.Add(this._ListViewCardholderCardFormats);
            this._pnlCardholderFormats.Controls.Add(this._LabelCardholders);
            resources.ApplyResources(this._pnlCardholderFormats, "_pnlCardholderFormats");
            this._pnlCardholderFormats.Name = "_pnlCardholderFormats";
            this.helpProvider1.SetShowHelp(this._pnlCardholderFormats, ((bool)(resources.GetObject("_pnlCardholderFormats.ShowHelp"))));
            // 
            // _LabelCardholders
            // 
            resources.ApplyResources(this._LabelCardholders, "_LabelCardholders");
            this.helpProvider1.SetHelpKeyword(this._LabelCardholders, resources.GetString("_LabelCardholders.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelCardholders, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelCardholders.HelpNavigator"))));
            this._LabelCardholders.Name = "_LabelCardholders";
            this.helpProvider1.SetShowHelp(this._LabelCardholders, ((bool)(resources.GetObject("_LabelCardholders.ShowHelp"))));
            // 
            // _panelFormatLegend
            // 
            this._panelFormatLegend.Controls.Add(this._LabelColorDescription);
            this._panelFormatLegend.Controls.Add(this._LabelAssignedColor);
            resources.ApplyResources(this._panelFormatLegend, "_panelFormatLegend");
            this._panelFormatLegend.Name = "_panelFormatLegend";
            this.helpProvider1.SetShowHelp(this._panelFormatLegend, ((bool)(resources.GetObject("_panelFormatLegend.ShowHelp"))));
            // 
            // _LabelColorDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelColorDescription, resources.GetString("_LabelColorDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelColorDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelColorDescription.HelpNavigator"))));
            resources.ApplyResources(this._LabelColorDescription, "_LabelColorDescription");
            this._LabelColorDescription.Name = "_LabelColorDescription";
            this.helpProvider1.SetShowHelp(this._LabelColorDescription, ((bool)(resources.GetObject("_LabelColorDescription.ShowHelp"))));
            // 
            // _LabelAssignedColor
            // 
            this._LabelAssignedColor.BackColor = System.Drawing.Color.Goldenrod;
            this.helpProvider1.SetHelpKeyword(this._LabelAssignedColor, resources.GetString("_LabelAssignedColor.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelAssignedColor, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelAssignedColor.HelpNavigator"))));
            resources.ApplyResources(this._LabelAssignedColor, "_LabelAssignedColor");
            this._LabelAssignedColor.Name = "_LabelAssignedColor";
            this.helpProvider1.SetShowHelp(this._LabelAssignedColor, ((bool)(resources.GetObject("_LabelAssignedColor.ShowHelp"))));
            // 
            // _panelAssetCardFormats
            // 
            this._panelAssetCardFormats.Controls.Add(this._ListViewAssetCardFormats);
            this._panelAssetCardFormats.Controls.Add(this._LabelAssets);
            resources.ApplyResources(this._panelAssetCardFormats, "_panelAssetCardFormats");
            this._panelAssetCardFormats.Name = "_panelAssetCardFormats";
            this.helpProvider1.SetShowHelp(this._panelAssetCardFormats, ((bool)(resources.GetObject("_panelAssetCardFormats.ShowHelp"))));
            // 
            // _ListViewAssetCardFormats
            // 
            resources.ApplyResources(this._ListViewAssetCardFormats, "_ListViewAssetCardFormats");
            this._ListViewAssetCardFormats.CheckBoxes = true;
            this._ListViewAssetCardFormats.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this._ColumnHeaderAssetCardFormats});
            this._ListViewAssetCardFormats.FullRowSelect = true;
            this.helpProvider1.SetHelpKeyword(this._ListViewAssetCardFormats, resources.GetString("_ListViewAssetCardFormats.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ListViewAssetCardFormats, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ListViewAssetCardFormats.HelpNavigator"))));
            this._ListViewAssetCardFormats.HideSelection = false;
            this._ListViewAssetCardFormats.Name = "_ListViewAssetCardFormats";
            this.helpProvider1.SetShowHelp(this._ListViewAssetCardFormats, ((bool)(resources.GetObject("_ListViewAssetCardFormats.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ListViewAssetCardFormats, resources.GetString("_ListViewAssetCardFormats.ToolTip"));
            this._ListViewAssetCardFormats.UseCompatibleStateImageBehavior = false;
            this._ListViewAssetCardFormats.View = System.Windows.Forms.View.Details;
            // 
            // _ColumnHeaderAssetCardFormats
            // 
            resources.ApplyResources(this._ColumnHeaderAssetCardFormats, "_ColumnHeaderAssetCardFormats");
            // 
            // _LabelAssets
            // 
            resources.ApplyResources(this._LabelAssets, "_LabelAssets");
            this.helpProvider1.SetHelpKeyword(this._LabelAssets, resources.GetString("_LabelAssets.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelAssets, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelAssets.HelpNavigator"))));
            this._LabelAssets.Name = "_LabelAssets";
            this.helpProvider1.SetShowHelp(this._LabelAssets, ((bool)(resources.GetObject("_LabelAssets.ShowHelp"))));
            // 
            // _LabelFrontReaderPort
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelFrontReaderPort, resources.GetString("_LabelFrontReaderPort.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelFrontReaderPort, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelFrontReaderPort.HelpNavigator"))));
            resources.ApplyResources(this._LabelFrontReaderPort, "_LabelFrontReaderPort");
            this._LabelFrontReaderPort.Name = "_LabelFrontReaderPort";
            this.helpProvider1.SetShowHelp(this._LabelFrontReaderPort, ((bool)(resources.GetObject("_LabelFrontReaderPort.ShowHelp"))));
            // 
            // _LabelFrontLatch
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelFrontLatch, resources.GetString("_LabelFrontLatch.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelFrontLatch, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelFrontLatch.HelpNavigator"))));
            resources.ApplyResources(this._LabelFrontLatch, "_LabelFrontLatch");
            this._LabelFrontLatch.Name = "_LabelFrontLatch";
            this.helpProvider1.SetShowHelp(this._LabelFrontLatch, ((bool)(resources.GetObject("_LabelFrontLatch.ShowHelp"))));
            // 
            // _GroupFrontDoorConfig
            // 
            this._GroupFrontDoorConfig.Controls.Add(this._LabelFrontReaderName);
            this._GroupFrontDoorConfig.Controls.Add(this._LabelFrontLatchRelay);
            this._GroupFrontDoorConfig.Controls.Add(this._TextBoxFrontLatchName);
            this._GroupFrontDoorConfig.Controls.Add(this.label2);
            this._GroupFrontDoorConfig.Controls.Add(this._TextBoxFrontReaderName);
            this._GroupFrontDoorConfig.Controls.Add(this._ComboBoxFrontReaderPort);
            this._GroupFrontDoorConfig.Controls.Add(this._LabelFrontLatch);
            this._GroupFrontDoorConfig.Controls.Add(this._LabelFrontReaderPort);
            resources.ApplyResources(this._GroupFrontDoorConfig, "_GroupFrontDoorConfig");
            this._GroupFrontDoorConfig.Name = "_GroupFrontDoorConfig";
            this.helpProvider1.SetShowHelp(this._GroupFrontDoorConfig, ((bool)(resources.GetObject("_GroupFrontDoorConfig.ShowHelp"))));
            this._GroupFrontDoorConfig.TabStop = false;
            // 
            // _LabelFrontReaderName
            // 
            resources.ApplyResources(this._LabelFrontReaderName, "_LabelFrontReaderName");
            this._LabelFrontReaderName.Name = "_LabelFrontReaderName";
            this.helpProvider1.SetShowHelp(this._LabelFrontReaderName, ((bool)(resources.GetObject("_LabelFrontReaderName.ShowHelp"))));
            // 
            // _LabelFrontLatchRelay
            // 
            resources.ApplyResources(this._LabelFrontLatchRelay, "_LabelFrontLatchRelay");
            this._LabelFrontLatchRelay.Name = "_LabelFrontLatchRelay";
            this.helpProvider1.SetShowHelp(this._LabelFrontLatchRelay, ((bool)(resources.GetObject("_LabelFrontLatchRelay.ShowHelp"))));
            // 
            // _TextBoxFrontLatchName
            // 
            resources.ApplyResources(this._TextBoxFrontLatchName, "_TextBoxFrontLatchName");
            this._TextBoxFrontLatchName.Name = "_TextBoxFrontLatchName";
            this.helpProvider1.SetShowHelp(this._TextBoxFrontLatchName, ((bool)(resources.GetObject("_TextBoxFrontLatchName.ShowHelp"))));
            this._TextBoxFrontLatchName.TextChanged += new System.EventHandler(this.textBox2_TextChanged);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            this.helpProvider1.SetShowHelp(this.label2, ((bool)(resources.GetObject("label2.ShowHelp"))));
            this.label2.Click += new System.EventHandler(this.label2_Click);
            // 
            // _TextBoxFrontReaderName
            // 
            resources.ApplyResources(this._TextBoxFrontReaderName, "_TextBoxFrontReaderName");
            this._TextBoxFrontReaderName.Name = "_TextBoxFrontReaderName";
            this.helpProvider1.SetShowHelp(this._TextBoxFrontReaderName, ((bool)(resources.GetObject("_TextBoxFrontReaderName.ShowHelp"))));
            // 
            // _GroupBackDoorConfig
            // 
            this._GroupBackDoorConfig.Controls.Add(this._LabelBackLatchName);
            this._GroupBackDoorConfig.Controls.Add(this._LabelBackReaderPort);
            this._GroupBackDoorConfig.Controls.Add(this._LabelBackReaderName);
            this._GroupBackDoorConfig.Controls.Add(this._LabelBackLatchRelay);
            this._GroupBackDoorConfig.Controls.Add(this._TextBoxBackLatchName);
            this._GroupBackDoorConfig.Controls.Add(this._TextBoxBackReaderName);
            this._GroupBackDoorConfig.Controls.Add(this._ComboBoxBackReaderPort);
            this._GroupBackDoorConfig.Controls.Add(this.label5);
            resources.ApplyResources(this._GroupBackDoorConfig, "_GroupBackDoorConfig");
            this._GroupBackDoorConfig.Name = "_GroupBackDoorConfig";
            this.helpProvider1.SetShowHelp(this._GroupBackDoorConfig, ((bool)(resources.GetObject("_GroupBackDoorConfig.ShowHelp"))));
            this._GroupBackDoorConfig.TabStop = false;
            // 
            // _LabelBackLatchName
            // 
            resources.ApplyResources(this._LabelBackLatchName, "_LabelBackLatchName");
            this._LabelBackLatchName.Name = "_LabelBackLatchName";
            this.helpProvider1.SetShowHelp(this._LabelBackLatchName, ((bool)(resources.GetObject("_LabelBackLatchName.ShowHelp"))));
            // 
            // _LabelBackReaderPort
            // 
            resources.ApplyResources(this._LabelBackReaderPort, "_LabelBackReaderPort");
            this._LabelBackReaderPort.Name = "_LabelBackReaderPort";
            this.helpProvider1.SetShowHelp(this._LabelBackReaderPort, ((bool)(resources.GetObject("_LabelBackReaderPort.ShowHelp"))));
            // 
            // _LabelBackReaderName
            // 
            resources.ApplyResources(this._LabelBackReaderName, "_LabelBackReaderName");
            this._LabelBackReaderName.Name = "_LabelBackReaderName";
            this.helpProvider1.SetShowHelp(this._LabelBackReaderName, ((bool)(resources.GetObject("_LabelBackReaderName.ShowHelp"))));
            // 
            // _LabelBackLatchRelay
            // 
            resources.ApplyResources(this._LabelBackLatchRelay, "_LabelBackLatchRelay");
            this._LabelBackLatchRelay.Name = "_LabelBackLatchRelay";
            this.helpProvider1.SetShowHelp(this._LabelBackLatchRelay, ((bool)(resources.GetObject("_LabelBackLatchRelay.ShowHelp"))));
            // 
            // _TextBoxBackLatchName
            // 
            resources.ApplyResources(this._TextBoxBackLatchName, "_TextBoxBackLatchName");
            this._TextBoxBackLatchName.Name = "_TextBoxBackLatchName";
            this.helpProvider1.SetShowHelp(this._TextBoxBackLatchName, ((bool)(resources.GetObject("_TextBoxBackLatchName.ShowHelp"))));
            // 
            // _TextBoxBackReaderName
            // 
            resources.ApplyResources(this._TextBoxBackReaderName, "_TextBoxBackReaderName");
            this._TextBoxBackReaderName.Name = "_TextBoxBackReaderName";
            this.helpProvider1.SetShowHelp(this._TextBoxBackReaderName, ((bool)(resources.GetObject("_TextBoxBackReaderName.ShowHelp"))));
            // 
            // _ComboBoxBackReaderPort
            // 
            this._ComboBoxBackReaderPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxBackReaderPort, resources.GetString("_ComboBoxBackReaderPort.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxBackReaderPort, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxBackReaderPort.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxBackReaderPort, "_ComboBoxBackReaderPort");
            this._ComboBoxBackReaderPort.Name = "_ComboBoxBackReaderPort";
            this.helpProvider1.SetShowHelp(this._ComboBoxBackReaderPort, ((bool)(resources.GetObject("_ComboBoxBackReaderPort.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxBackReaderPort, resources.GetString("_ComboBoxBackReaderPort.ToolTip"));
            // 
            // label5
            // 
            this.helpProvider1.SetHelpKeyword(this.label5, resources.GetString("label5.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this.label5, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("label5.HelpNavigator"))));
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            this.helpProvider1.SetShowHelp(this.label5, ((bool)(resources.GetObject("label5.ShowHelp"))));
            // 
            // _ComboBoxLedMode
            // 
            this._ComboBoxLedMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxLedMode, resources.GetString("_ComboBoxLedMode.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxLedMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxLedMode.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxLedMode, "_ComboBoxLedMode");
            this._ComboBoxLedMode.Name = "_ComboBoxLedMode";
            this.helpProvider1.SetShowHelp(this._ComboBoxLedMode, ((bool)(resources.GetObject("_ComboBoxLedMode.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxLedMode, resources.GetString("_ComboBoxLedMode.ToolTip"));
            this._ComboBoxLedMode.SelectedIndexChanged += new System.EventHandler(this._ComboBoxLedMode_SelectedIndexChanged);
            // 
            // _LabelLedMode
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelLedMode, resources.GetString("_LabelLedMode.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelLedMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelLedMode.HelpNavigator"))));
            resources.ApplyResources(this._LabelLedMode, "_LabelLedMode");
            this._LabelLedMode.Name = "_LabelLedMode";
            this.helpProvider1.SetShowHelp(this._LabelLedMode, ((bool)(resources.GetObject("_LabelLedMode.ShowHelp"))));
            // 
            // _LabelDefaultMode
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelDefaultMode, resources.GetString("_LabelDefaultMode.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelDefaultMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDefaultMode.HelpNavigator"))));
            resources.ApplyResources(this._LabelDefaultMode, "_LabelDefaultMode");
            this._LabelDefaultMode.Name = "_LabelDefaultMode";
            this.helpProvider1.SetShowHelp(this._LabelDefaultMode, ((bool)(resources.GetObject("_LabelDefaultMode.ShowHelp"))));
            // 
            // _ComboBoxDefaultMode
            // 
            this._ComboBoxDefaultMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxDefaultMode, resources.GetString("_ComboBoxDefaultMode.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxDefaultMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxDefaultMode.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxDefaultMode, "_ComboBoxDefaultMode");
            this._ComboBoxDefaultMode.Name = "_ComboBoxDefaultMode";
            this.helpProvider1.SetShowHelp(this._ComboBoxDefaultMode, ((bool)(resources.GetObject("_ComboBoxDefaultMode.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxDefaultMode, resources.GetString("_ComboBoxDefaultMode.ToolTip"));
            this._ComboBoxDefaultMode.SelectedIndexChanged += new System.EventHandler(this._ComboBoxDefaultMode_SelectedIndexChanged);
            // 
            // _ComboBoxOfflineMode
            // 
            this._ComboBoxOfflineMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxOfflineMode, resources.GetString("_ComboBoxOfflineMode.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxOfflineMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxOfflineMode.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxOfflineMode, "_ComboBoxOfflineMode");
            this._ComboBoxOfflineMode.Name = "_ComboBoxOfflineMode";
            this.helpProvider1.SetShowHelp(this._ComboBoxOfflineMode, ((bool)(resources.GetObject("_ComboBoxOfflineMode.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxOfflineMode, resources.GetString("_ComboBoxOfflineMode.ToolTip"));
            this._ComboBoxOfflineMode.SelectedIndexChanged += new System.EventHandler(this._ComboBoxOfflineMode_SelectedIndexChanged);
            // 
            // _LabelOfflineMode
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelOfflineMode, resources.GetString("_LabelOfflineMode.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelOfflineMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelOfflineMode.HelpNavigator"))));
            resources.ApplyResources(this._LabelOfflineMode, "_LabelOfflineMode");
            this._LabelOfflineMode.Name = "_LabelOfflineMode";
            this.helpProvider1.SetShowHelp(this._LabelOfflineMode, ((bool)(resources.GetObject("_LabelOfflineMode.ShowHelp"))));
            // 
            // _groupModes
            // 
            this._groupModes.Controls.Add(this._ComboBoxLedMode);
            this._groupModes.Controls.Add(this._LabelLedMode);
            this._groupModes.Controls.Add(this._LabelDefaultMode);
            this._groupModes.Controls.Add(this._ComboBoxDefaultMode);
            this._groupModes.Controls.Add(this._ComboBoxOfflineMode);
            this._groupModes.Controls.Add(this._LabelOfflineMode);
            resources.ApplyResources(this._groupModes, "_groupModes");
            this._groupModes.Name = "_groupModes";
            this.helpProvider1.SetShowHelp(this._groupModes, ((bool)(resources.GetObject("_groupModes.ShowHelp"))));
            this._groupModes.TabStop = false;
            // 
            // _labelGenerateAlarmTransaction
            // 
            this.helpProvider1.SetHelpKeyword(this._labelGenerateAlarmTransaction, resources.GetString("_labelGenerateAlarmTransaction.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelGenerateAlarmTransaction, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelGenerateAlarmTransaction.HelpNavigator"))));
            resources.ApplyResources(this._labelGenerateAlarmTransaction, "_labelGenerateAlarmTransaction");
            this._labelGenerateAlarmTransaction.Name = "_labelGenerateAlarmTransaction";
            this.helpProvider1.SetShowHelp(this._labelGenerateAlarmTransaction, ((bool)(resources.GetObject("_labelGenerateAlarmTransaction.ShowHelp"))));
            // 
            // _GroupUnlockTime
            // 
            this._GroupUnlockTime.Controls.Add(this._TextBoxMaxUnlockTime);
            this._GroupUnlockTime.Controls.Add(this._LabelMaxUnlockTime);
            resources.ApplyResources(this._GroupUnlockTime, "_GroupUnlockTime");
            this._GroupUnlockTime.Name = "_GroupUnlockTime";
            this.helpProvider1.SetShowHelp(this._GroupUnlockTime, ((bool)(resources.GetObject("_GroupUnlockTime.ShowHelp"))));
            this._GroupUnlockTime.TabStop = false;
            // 
            // _TextBoxMaxUnlockTime
            // 
            resources.ApplyResources(this._TextBoxMaxUnlockTime, "_TextBoxMaxUnlockTime");
            this._TextBoxMaxUnlockTime.Name = "_TextBoxMaxUnlockTime";
            this.helpProvider1.SetShowHelp(this._TextBoxMaxUnlockTime, ((bool)(resources.GetObject("_TextBoxMaxUnlockTime.ShowHelp"))));
            // 
            // _LabelMaxUnlockTime
            // 
            resources.ApplyResources(this._LabelMaxUnlockTime, "_LabelMaxUnlockTime");
            this._LabelMaxUnlockTime.Name = "_LabelMaxUnlockTime";
            this.helpProvider1.SetShowHelp(this._LabelMaxUnlockTime, ((bool)(resources.GetObject("_LabelMaxUnlockTime.ShowHelp"))));
            // 
            // _groupBoxOptions
            // 
            this._groupBoxOptions.Controls.Add(this._labelGenerateAlarmTransaction);
            this._groupBoxOptions.Controls.Add(this._labelRecordVideo);
            this._groupBoxOptions.Controls.Add(this._checkBoxRecordVideo);
            this._groupBoxOptions.Controls.Add(this._checkBoxGenerateAlarmTransaction);
            resources.ApplyResources(this._groupBoxOptions, "_groupBoxOptions");
            this._groupBoxOptions.Name = "_groupBoxOptions";
            this.helpProvider1.SetShowHelp(this._groupBoxOptions, ((bool)(resources.GetObject("_groupBoxOptions.ShowHelp"))));
            this._groupBoxOptions.TabStop = false;
            // 
            // _labelRecordVideo
            // 
            this.helpProvider1.SetHelpKeyword(this._labelRecordVideo, resources.GetString("_labelRecordVideo.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelRecordVideo, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelRecordVideo.HelpNavigator"))));
            resources.ApplyResources(this._labelRecordVideo, "_labelRecordVideo");
            this._labelRecordVideo.Name = "_labelRecordVideo";
            this.helpProvider1.SetShowHelp(this._labelRecordVideo, ((bool)(resources.GetObject("_labelRecordVideo.ShowHelp"))));
            this._ToolTip.SetToolTip(this._labelRecordVideo, resources.GetString("_labelRecordVideo.ToolTip"));
            // 
            // _checkBoxRecordVideo
            // 
            resources.ApplyResources(this._checkBoxRecordVideo, "_checkBoxRecordVideo");
            this._checkBoxRecordVideo.Name = "_checkBoxRecordVideo";
            this.helpProvider1.SetShowHelp(this._checkBoxRecordVideo, ((bool)(resources.GetObject("_checkBoxRecordVideo.ShowHelp"))));
            this._checkBoxRecordVideo.UseVisualStyleBackColor = true;
            // 
            // _checkBoxGenerateAlarmTransaction
            // 
            resources.ApplyResources(this._checkBoxGenerateAlarmTransaction, "_checkBoxGenerateAlarmTransaction");
            this._checkBoxGenerateAlarmTransaction.Name = "_checkBoxGenerateAlarmTransaction";
            this._checkBoxGenerateAlarmTransaction.UseVisualStyleBackColor = true;
            // 
            // dsImageReport1
            // 
            this.dsImageReport1.DataSetName = "dsImageReport";
            this.dsImageReport1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            this.dataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // dataGridViewTextBoxColumn2
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn3
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this.dataGridViewTextBoxColumn3.ReadOnly = true;
            // 
            // _customValidatorMaxUnlockTime
            // 
            this._customValidatorMaxUnlockTime.ControlToValidate = this._TextBoxMaxUnlockTime;
            resources.ApplyResources(this._customValidatorMaxUnlockTime, "_customValidatorMaxUnlockTime");
            this._customValidatorMaxUnlockTime.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorMaxUnlockTime_Validating);
            // 
            // _requiredFieldValidatorFrontLatchName
            // 
            this._requiredFieldValidatorFrontLatchName.ControlToValidate = this._TextBoxFrontLatchName;
            resources.ApplyResources(this._requiredFieldValidatorFrontLatchName, "_requiredFieldValidatorFrontLatchName");
            // 
            // _requiredFieldValidatorBackLatchName
            // 
            this._requiredFieldValidatorBackLatchName.ControlToValidate = this._TextBoxBackLatchName;
            resources.ApplyResources(this._requiredFieldValidatorBackLatchName, "_requiredFieldValidatorBackLatchName");
            // 
            // _customValidatorFrontReaderName
            // 
            this._customValidatorFrontReaderName.ControlToValidate = this._TextBoxFrontReaderName;
            resources.ApplyResources(this._customValidatorFrontReaderName, "_customValidatorFrontReaderName");
            this._customValidatorFrontReaderName.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorFrontReaderName_Validating);
            // 
            // _customValidatorBackReaderName
            // 
            this._customValidatorBackReaderName.ControlToValidate = this._TextBoxBackReaderName;
            resources.ApplyResources(this._customValidatorBackReaderName, "_customValidatorBackReaderName");
            this._customValidatorBackReaderName.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorBackReaderName_Validating);
            // 
            // _customValidatorInputsTab
            // 
            this._customValidatorInputsTab.ControlToValidate = this._ComboBoxFrontDPI;
            resources.ApplyResources(this._customValidatorInputsTab, "_customValidatorInputsTab");
            this._customValidatorInputsTab.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorInputsTab_Validating);
            // 
            // _customValidatorReaderPort
            // 
            this._customValidatorReaderPort.ControlToValidate = this._ComboBoxFrontReaderPort;
            resources.ApplyResources(this._customValidatorReaderPort, "_customValidatorReaderPort");
            this._customValidatorReaderPort.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorReaderPort_Validating);
            // 
            // dsImageReport2
            // 
            this.dsImageReport2.DataSetName = "dsImageReport";
            this.dsImageReport2.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // CabinetProperties
            // 
            resources.ApplyResources(this, "$this");
            this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "CabinetProperties";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorCardholderCardFormat)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorAssetCardFormat)).EndInit();
            this._TabPageInputs.ResumeLayout(false);
            this._GroupBoxCabinetLinks.ResumeLayout(false);
            this._GroupBoxCabinetLinks.PerformLayout();
            this._GroupBoxMonitorPoints.ResumeLayout(false);
            this._GroupBoxMonitorPoints.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._PictureBoxCabinet)).EndInit();
            this._TabPageControlFlags.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._gridControlFlags)).EndInit();
            this._TabPageCardDataFormat.ResumeLayout(false);
            this._pnlCardholderFormats.ResumeLayout(false);
            this._panelFormatLegend.ResumeLayout(false);
            this._panelAssetCardFormats.ResumeLayout(false);
            this._GroupFrontDoorConfig.ResumeLayout(false);
            this._GroupFrontDoorConfig.PerformLayout();
            this._GroupBackDoorConfig.ResumeLayout(false);
            this._GroupBackDoorConfig.PerformLayout();
            this._groupModes.ResumeLayout(false);
            this._GroupUnlockTime.ResumeLayout(false);
            this._GroupUnlockTime.PerformLayout();
            this._groupBoxOptions.ResumeLayout(false);
            this._groupBoxOptions.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dsImageReport1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorMaxUnlockTime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorFrontLatchName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorBackLatchName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorFrontReaderName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorBackReaderName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorInputsTab)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorReaderPort)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dsImageReport2)).EndInit();
            this.ResumeLayout(false);

        }

        private void label4_Click(object sender, EventArgs e)
        {

        }

        private void label2_Click(object sender, EventArgs e)
        {

        }

        private void textBox2_TextChanged(object sender, EventArgs e)
        {

        }

        private void _labelFrontDPI_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Acts only when relays were found and the label is red, meaning a link is on offer. It
        /// marks the left link for creation and names the label after the cabinet;
        /// CreateCabinetNode later uses that text as the new rack's name. With fewer than two front
        /// relays only one link is possible, so a still-offered right link is reset to "None".
        /// </summary>
        private void _labelLeftCabinetLink_Click(object sender, EventArgs e)
        {
            if (this._frontRelays.Count > 0 && this._labelLeftCabinetLink.ForeColor == Color.Red)
            {
                this._createLeftLink = true;
                this._labelLeftCabinetLink.ForeColor = Color.Black;
                this._labelLeftCabinetLink.Text = this._cabinet.Name + global::TelmeVan.Access.Common.ResUI.___Left_Link;
                if (this._frontRelays.Count < 2 && this._labelRightCabinetLink.ForeColor == Color.Red)
                {
                    this._labelRightCabinetLink.ForeColor = Color.Black;
                    this._labelRightCabinetLink.Text = "None";
                }
            }
        }

        /// <summary>
        /// Mirror of the left handler. It marks the right link for creation and names the label,
        /// and it withdraws the left offer when only one front relay is available.
        /// </summary>
        private void _labelRightCabinetLink_Click(object sender, EventArgs e)
        {
            if (this._frontRelays.Count > 0 && this._labelRightCabinetLink.ForeColor == Color.Red)
            {
                this._createRightLink = true;
                this._labelRightCabinetLink.ForeColor = Color.Black;
                this._labelRightCabinetLink.Text = this._cabinet.Name + global::TelmeVan.Access.Common.ResUI.___Right_Link;
                if (this._frontRelays.Count < 2 && this._labelLeftCabinetLink.ForeColor == Color.Red)
                {
                    this._labelLeftCabinetLink.ForeColor = Color.Black;
                    this._labelLeftCabinetLink.Text = "None";
                }
            }
        }

        /// <summary>
        /// Builds one linked rack. It creates the cabinet node and its permissions, reads the front
        /// ACR's latch count, raises the ACR latch totals and adds a time-zone row for each new
        /// latch, then creates the latch nodes on the lowest free relays and removes those relays
        /// from the lists. Example, shared ACR with 4 latches: the total becomes 6, time zones are
        /// added for relays 4 and 5, and the floors are numbered 5 and 6.
        /// </summary>
        private void CreateAdditionalCabinet(int cabinetNodeId, bool isRightLink)
        {
            this.CreateCabinetNode(cabinetNodeId, isRightLink);
            this._cabinet.CreateChildObjectPermissions(152, (short) cabinetNodeId);
            Int32 updatedLatchCount = Cabinet.ReadLatchCountOnAcr(this._cabinet.FrontAcrId);
            if (this._cabinet.IsHalfRack())
            {
                if (this._cabinet.FrontReader != null)
                {
                    // Keeps the in-memory reader's StrikeModeId in step with the total written to
                    // the database. This runs after GetControls has already saved the form.
                    this._cabinet.FrontReader.StrikeModeId = updatedLatchCount + 1;
                }
                UpdateAcrLatchTotal(this._cabinet.FrontAcrId, updatedLatchCount + 1);
                InsertTimeZoneForLatch(this._cabinet.FrontAcrId, updatedLatchCount);
                this.CreateLatchNodes(this._frontRelays.Min(), -1, cabinetNodeId, updatedLatchCount, isRightLink);
                this._frontRelays.Remove(this._frontRelays.Min());
            }
            else
            {
                if (this._cabinet.FrontAcrId != this._cabinet.BackAcrId)
                {
                    if (this._cabinet.FrontReader != null)
                    {
                        this._cabinet.FrontReader.StrikeModeId = updatedLatchCount + 1;
                    }
                    if (this._cabinet.BackReader != null)
                    {
                        this._cabinet.BackReader.StrikeModeId = updatedLatchCount + 1;
                    }
                    // With separate ACRs, each ACR gets one more latch. The back ACR's total and
                    // time zone come from the front ACR's latch count, not from its own.
                    UpdateAcrLatchTotal(this._cabinet.FrontAcrId, updatedLatchCount + 1);
                    InsertTimeZoneForLatch(this._cabinet.FrontAcrId, updatedLatchCount);
                    UpdateAcrLatchTotal(this._cabinet.BackAcrId, updatedLatchCount + 1);
                    InsertTimeZoneForLatch(this._cabinet.BackAcrId, updatedLatchCount);
                }
                else
                {
                    if (this._cabinet.FrontReader != null)
                    {
                        this._cabinet.FrontReader.StrikeModeId = updatedLatchCount + 2;
                    }
                    else if (this._cabinet.BackReader != null)
                    {
                        this._cabinet.BackReader.StrikeModeId = updatedLatchCount + 2;
                    }
                    UpdateAcrLatchTotal(this._cabinet.FrontAcrId, updatedLatchCount + 2);
                    InsertTimeZoneForLatch(this._cabinet.FrontAcrId, updatedLatchCount);
                    InsertTimeZoneForLatch(this._cabinet.FrontAcrId, (updatedLatchCount + 1));
                }
                this.CreateLatchNodes(this._frontRelays.Min(), this._backRelays.Min(), cabinetNodeId, updatedLatchCount, isRightLink);
                this._frontRelays.Remove(this._frontRelays.Min());
                this._backRelays.Remove(this._backRelays.Min());
            }
        }

        /// <summary>
        /// Writes the new latch total into the StrikeMode_ID column of one ACR row, using
        /// parameters and its own short-lived connection.
        /// </summary>
        private static void UpdateAcrLatchTotal(int acrId, int updatedLatchTotal)
        {
            using (var premConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                using (var latchQtyCmd = new SqlCommand(
                    "update AccessControlReader SET StrikeMode_ID = @latchQty " +
                    "where ACR_ID = @acrId", premConn))
                {
                    latchQtyCmd.Parameters.AddWithValue("@latchQty", updatedLatchTotal);
                    latchQtyCmd.Parameters.AddWithValue("@acrId", acrId);
                    premConn.Open();
                    latchQtyCmd.ExecuteNonQuery();
                }
                premConn.Close();
            }
        }

        /// <summary>
        /// Inserts a top-level cabinet node (parent node 0) named from the link label's current
        /// text. The click handler must have set that text before HandleOkEvent calls this. Errors
        /// are written to the console and rethrown.
        /// </summary>
        private void CreateCabinetNode(int nodeId, bool isRightLink)
        {
            //create new cabinet node linked to guest cabinet link
            try
            {
                using (var premConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    using (var nodeCmd = new SqlCommand(
                        @"INSERT INTO Node (UI_ID, Name, Parent_UI_ID, Description, Node_ID,
                                                    Parent_Node_ID, Expanded, NameSpace_ID, SubType_ID, IsSystemGenerated)
                                                VALUES
                                                    ('TelmeVan.AccessUI.Objects.Cabinet', @cabinetName, 'TelmeVan.AccessUI.Collections.Global.CabinetCollection',
                                                    'Description for Rack', @cabinetNodeId, 0, 1, 152, 0, 0)", premConn))
                    {
                        if (isRightLink)
                        {
                            nodeCmd.Parameters.AddWithValue("@cabinetName", this._labelRightCabinetLink.Text);
                        }
                        else
                        {
                            nodeCmd.Parameters.AddWithValue("@cabinetName", this._labelLeftCabinetLink.Text);
                        }
                        nodeCmd.Parameters.AddWithValue("@cabinetNodeId", nodeId);
                        premConn.Open();
                        nodeCmd.ExecuteNonQuery();
                    }
                    premConn.Close();
                }
            }
            catch (Exception e)
            {
                Console.WriteLine(e);
                throw;
            }
        }

        /// <summary>
        /// Creates the front latch floor and, for a full rack, the back latch floor under the new
        /// cabinet node. Floor numbers continue from the ACR's latch count. For a left link the
        /// front floor is linked to this cabinet's node; for a right link the back floor is; the
        /// other floor gets -1.
        /// </summary>
        private void CreateLatchNodes(int frontRelayId, int backRelayId, int parentNodeId, int currentFloorCount, bool isRightLink)

        {
            int linkedCabinetNodeId = -1;
            if (!isRightLink)
            {
                linkedCabinetNodeId = this._cabinet.Node_ID; //set linkedCabinet nodeId
            }


            currentFloorCount = currentFloorCount + 1;
            this.CreateElevatorFloorNodes(frontRelayId, true, isRightLink, linkedCabinetNodeId, parentNodeId, currentFloorCount);
            if (this._cabinet.IsHalfRack())
            {
                return;
            }
            if (!isRightLink)
            {
                linkedCabinetNodeId = -1;
            }
            else
            {
                linkedCabinetNodeId = this._cabinet.Node_ID; //set linkedCabinet nodeId
            }

            if (this._cabinet.FrontAcrId == this._cabinet.BackAcrId)
            {
                // Front and back floors on a shared ACR need separate numbers, so the back floor
                // takes the next one. With separate ACRs both floors use the same number on their
                // own ACR.
                currentFloorCount = currentFloorCount + 1;
            }
            this.CreateElevatorFloorNodes(backRelayId, false, isRightLink, linkedCabinetNodeId, parentNodeId, currentFloorCount);
        }

        /// <summary>
        /// Picks the namespace value, name suffix and ACR for the front or back latch. It gets a
        /// new node id, inserts the floor node under the new cabinet node, and then inserts the
        /// ElevatorFloors row on the same open connection.
        /// </summary>
        [Localizable(false)]
        private void CreateElevatorFloorNodes(int relayId, bool isFrontLatch, bool isRightLink, int linkedCabinetNodeId, int parentNodeId, int currentFloorCount)

        {
            int elevatorFloorNameSpace;
            string floorType;
            int acrId;
            if (isFrontLatch)
            {
                elevatorFloorNameSpace = 153;
                floorType = "Front Latch";
                acrId = this._cabinet.FrontAcrId;
            }
            else
            {
                elevatorFloorNameSpace = 154;
                floorType = "Back Latch";
                acrId = this._cabinet.BackAcrId;
            }

            int elevatorFloorNodeId = Cabinet.GetNextElevatorFloorNodeId();
            //create the latch node and its elevator floor under the new cabinet node
            try
            {
                using (var premConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    using (var nodeCmd = new SqlCommand(
                        @"INSERT INTO Node (UI_ID, Name, Parent_UI_ID, Description, Node_ID,
                                                    Parent_Node_ID, Expanded, NameSpace_ID, Parent_NameSpace_ID, SubType_ID, IsSystemGenerated)
                                                VALUES
                                                    ('TelmeVan.AccessUI.ElevatorFloor', @floorName, 'TelmeVan.AccessUI.ElevatorFloorCollection',
                                                    ' ', @floorNodeId, @parentCabinetNodeId, 1, 129, @parentNamespaceId, 0, 0)", premConn))
                    {
                        if (isRightLink)
                        {
                            // The floor name is the link label text plus " - Front Latch" or " -
                            // Back Latch", for example "Rack A - Right Link - Back Latch" if that
                            // is the label's text.
                            nodeCmd.Parameters.AddWithValue("@floorName", this._labelRightCabinetLink.Text + " - " + floorType);
                        }
                        else
                        {
                            nodeCmd.Parameters.AddWithValue("@floorName", this._labelLeftCabinetLink.Text + " - " + floorType);
                        }
                        nodeCmd.Parameters.AddWithValue("@floorNodeId", elevatorFloorNodeId);
                        nodeCmd.Parameters.AddWithValue("@parentNamespaceId", elevatorFloorNameSpace);
                        nodeCmd.Parameters.AddWithValue("@parentCabinetNodeId", parentNodeId);
                        premConn.Open();
                        nodeCmd.ExecuteNonQuery();
                    }

                    using (var boCmd = new SqlCommand(
                        @"INSERT INTO ElevatorFloors (ACR_ID, FloorNumber, Input_ID, Output_ID, Node_ID)
                                                     VALUES (@acrId, @floorNumber, @linkedCabinetNodeId, @relayId, @floorNodeId)", premConn))
                    {
                        boCmd.Parameters.AddWithValue("@acrId", acrId);
                        boCmd.Parameters.AddWithValue("@floorNumber", currentFloorCount);
                        // The ElevatorFloors Input_ID column receives the linked cabinet's node
                        // id, or -1, rather than an input point.
                        boCmd.Parameters.AddWithValue("@linkedCabinetNodeId", linkedCabinetNodeId);
                        boCmd.Parameters.AddWithValue("@relayId", relayId);
                        boCmd.Parameters.AddWithValue("@floorNodeId", elevatorFloorNodeId);
                        boCmd.ExecuteNonQuery();
                    }
                    premConn.Close();
                }
            }
            catch (Exception e)
            {
                Console.WriteLine(e);
                throw;
            }
        }

        /// <summary>
        /// Finds the ACR, then the first ElevAccessLevelTimeZone whose ElevAccessLevel_ID equals
        /// the ACR's Pair_ACR_ID. It copies that row's time zones into a new row for relayNumber
        /// and sets the level's NumberRelays to relayNumber + 1. Example: relay 4 gives
        /// NumberRelays 5. If either lookup finds nothing, it returns without writing.
        /// </summary>
        private static void InsertTimeZoneForLatch(int acrId, int relayNumber)
        {
            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var acr = dataContext.AccessControlReaders.FirstOrDefault(s => s.ACR_ID == acrId);
                if (acr == null)
                {
                    return;
                }

                var timeZoneToCopy = dataContext.ElevAccessLevelTimeZones.FirstOrDefault(s => s.ElevAccessLevel_ID == acr.Pair_ACR_ID);
                if (timeZoneToCopy == null)
                {
                    return;
                }

                using (var premConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    premConn.Open();
                    using (var ealtzCmd = new SqlCommand(
                        @"INSERT INTO ElevAccessLevelTimeZone (ElevAccessLevel_ID, RelayNumber, TimeZone_ID, OverRideTimeZone_ID) 
                                                                    VALUES (@accessLevelId, @relayNumber, @timeZoneId, @overRideTimeZoneId)", premConn))
                    {
                        ealtzCmd.Parameters.AddWithValue("@accessLevelId", timeZoneToCopy.ElevAccessLevel_ID);
                        ealtzCmd.Parameters.AddWithValue("@relayNumber", relayNumber);
                        ealtzCmd.Parameters.AddWithValue("@timeZoneId", timeZoneToCopy.TimeZone_ID);
                        ealtzCmd.Parameters.AddWithValue("@overRideTimeZoneId", timeZoneToCopy.OverRideTimeZone_ID);
                        ealtzCmd.ExecuteNonQuery();
                    }

                    using (var alvrCmd = new SqlCommand(
                        @"UPDATE ElevAccessLevel
                                               SET NumberRelays = @relayCount
                                             WHERE ElevAccessLevel_ID = @accessLevelId", premConn))
                    {
                        alvrCmd.Parameters.AddWithValue("@relayCount", relayNumber + 1);
                        alvrCmd.Parameters.AddWithValue("@accessLevelId", timeZoneToCopy.ElevAccessLevel_ID);
                        alvrCmd.ExecuteNonQuery();
                    }
                    premConn.Close();
                }
            }
        }

        /// <summary>
        /// Passes while the box is disabled, which is the no-reader case. Text that cannot be
        /// converted becomes int.MaxValue and fails. Otherwise 3 to 255 inclusive is valid.
        /// Examples: "2" fails, "255" passes, "abc" fails.
        /// </summary>
        private void _customValidatorMaxUnlockTime_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;

                if (!this._TextBoxMaxUnlockTime.Enabled)
                {
                    return;
                }

                int strikeOnTime;
                try
                {
                    strikeOnTime = Convert.ToInt32(this._TextBoxMaxUnlockTime.Text.Trim());
                }
                catch
                {
                    strikeOnTime = int.MaxValue;
                }

                if (Comparer.Default.Compare(3, strikeOnTime) <= 0 && Comparer.Default.Compare(strikeOnTime, 255) <= 0)
                {
                    this._CodeValidation = false;
                }
                else
                {
                    e.Valid = false;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                this.HandleValidationDialogError();
            }
        }

        /// <summary>
        /// Applies only when the cabinet has a front reader; a name that is blank after trimming
        /// fails.
        /// </summary>
        private void _customValidatorFrontReaderName_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;
                if (this._cabinet.FrontReader == null)
                {
                    return;
                }

                if (this._TextBoxFrontReaderName.Text.Trim() == string.Empty)
                {
                    e.Valid = false;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                this.HandleValidationDialogError();
            }
        }

        /// <summary>
        /// Applies only when the cabinet has a back reader; a name that is blank after trimming
        /// fails.
        /// </summary>
        private void _customValidatorBackReaderName_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;
                if (this._cabinet.BackReader == null)
                {
                    return;
                }

                if (this._TextBoxBackReaderName.Text.Trim() == string.Empty)
                {
                    e.Valid = false;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                this.HandleValidationDialogError();
            }
        }

        /// <summary>
        /// Each chosen input may appear only once across the nine boxes, while the empty choice
        /// (-1) may repeat. The result for back DPI is ignored because the set is empty at that
        /// point; adding it first lets every later box clash with it. Example: back DPI 7 and front
        /// DPI 7 make the front add fail, so validation fails.
        /// </summary>
        private void _customValidatorInputsTab_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = false;
                var selectedInputs = new HashSet<int>();

                AddSelectedInputToHashSet(selectedInputs, this._ComboBoxBackDPI);

                if (!AddSelectedInputToHashSet(selectedInputs, this._ComboBoxFrontDPI))
                {
                    return;
                }

                if (!AddSelectedInputToHashSet(selectedInputs, this._ComboBoxBackMechLock))
                {
                    return;
                }

                if (!AddSelectedInputToHashSet(selectedInputs, this._ComboBoxFrontMechLock))
                {
                    return;
                }

                if (!AddSelectedInputToHashSet(selectedInputs, this._ComboBoxBackElecLock))
                {
                    return;
                }

                if (!AddSelectedInputToHashSet(selectedInputs, this._ComboBoxFrontElecLock))
                {
                    return;
                }

                if (!AddSelectedInputToHashSet(selectedInputs, this._ComboBoxTopMonitorPoint))
                {
                    return;
                }

                if (!AddSelectedInputToHashSet(selectedInputs, this._ComboBoxRightMonitorPoint))
                {
                    return;
                }

                if (!AddSelectedInputToHashSet(selectedInputs, this._ComboBoxLeftMonitorPoint))
                {
                    return;
                }

                e.Valid = true;
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                this.HandleValidationDialogError();
            }
        }

        /// <summary>
        /// Returns true for the empty choice or for a new id, and false when the id is already in
        /// the set. The check reads the selected row's Input_ID, so the box must have a selected
        /// row.
        /// </summary>
        private static bool AddSelectedInputToHashSet(HashSet<int> hashSet, ComboBox comboBox)
        {
            var selectedItem = (DataRowView)comboBox.SelectedItem;
            short inputId = Convert.ToInt16(selectedItem["Input_ID"]);
            return inputId == -1 || hashSet.Add(Convert.ToInt16(selectedItem["Input_ID"]));
        }

        /// <summary>
        /// Checked only when both port boxes are enabled, that is, when the cabinet has both
        /// readers. Choosing the same Reader_ID for both fails.
        /// </summary>
        private void _customValidatorReaderPort_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;
                
                if (!this._ComboBoxFrontReaderPort.Enabled || !this._ComboBoxBackReaderPort.Enabled)
                {
                    return;
                }

                var selectedFrontReaderItem = (DataRowView)this._ComboBoxFrontReaderPort.SelectedItem;
                var selectedBackReaderItem = (DataRowView)this._ComboBoxBackReaderPort.SelectedItem;

                if (Convert.ToInt16(selectedFrontReaderItem["Reader_ID"]) == Convert.ToInt16(selectedBackReaderItem["Reader_ID"]))
                {
                    e.Valid = false;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                this.HandleValidationDialogError();
            }            
        }

        private void _InputComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Rebinding the boxes raises SelectedIndexChanged. The handler is detached during the
            // rebuild so it does not start again inside itself.
            this.DisableInputEventHandler();
            this.UpdateInputControls();
            this.EnableInputEventHandler();
        }
    }
}
