/*
 * Dialog that sets up a row of cabinets. The user picks a rack configuration, front and/or back
 * readers, a first relay for each side and a cabinet count, and on OK the choices are checked and
 * copied onto the CabinetRow passed to the constructor. Reader and relay comboboxes are bound to
 * permission-filtered DataViews. Their SelectedIndexChanged handlers cascade: picking a reader
 * fills that side's relay list, in rack configuration 0 it rebinds the opposite reader list
 * without that reader, and every handler ends by rebuilding the cabinet index lists. Index 0 of
 * every reader and relay list is treated as no selection. ValidateCabinetCount checks quantity
 * limits, licences, selections and, through GetRequiredOutputs and CheckRelayUsage, a free run of
 * relays.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.Security;
using TelmeVan.CustomValidation;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Summary description for CabinetRowProperties.
    /// </summary>    
    public class CabinetRowProperties : PropertiesBase
    {
        // Flag used to work around CustomValidator bug
        protected bool _CodeValidation = false;
        protected System.Windows.Forms.ComboBox _ComboBoxFrontCabinetIndex;
        /// <summary>
        /// Row being edited. LoadControls reads its Name, PopulateCabinetList reads its Node_ID,
        /// and SaveValuesToParentRow writes the dialog's choices into it once OK passes validation.
        /// </summary>
        private CabinetRow _parentRow = null;
        private CustomValidator _CustomValidatorAssetCardFormat;
        private CustomValidator _CustomValidatorCardholderCardFormat;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Validates the back reader combobox and fails only in rack configuration 0 when both
        /// readers share a Reader_ID. PopulateReaderCombobox detaches its handler and marks it
        /// invalid when no reader data comes back.
        /// </summary>
        private CustomValidator _CustomValidatorReader;
        protected System.Windows.Forms.ComboBox _ComboBoxFrontReader;
        protected System.Windows.Forms.Label _LabelFrontReader;
        private System.Windows.Forms.HelpProvider helpProvider1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        protected System.Windows.Forms.GroupBox _GroupBackReaderConfig;
        protected System.Windows.Forms.ComboBox _ComboBoxBackCabinetIndex;
        protected System.Windows.Forms.ComboBox _ComboBoxBackReader;
        protected System.Windows.Forms.Label _LabelBackReader;
        protected System.Windows.Forms.GroupBox _GroupFrontReaderConfig;
        private TelmeVan.Report.GenericReportBuilder.dsImageReport dsImageReport1;
        private System.Windows.Forms.Label _LabelFirstCabinetRelay;
        private System.Windows.Forms.Label _LabelNumberOfCabinets;
        private System.Windows.Forms.ComboBox _ComboBoxFrontFirstRelay;
        private System.Windows.Forms.NumericUpDown _NumericCabinetQty;
        private System.Windows.Forms.GroupBox _groupBoxCabinetConfig;
        private System.Windows.Forms.RadioButton _radioButtonOneReader;
        private System.Windows.Forms.RadioButton _radioButtonTwoReader;
        private System.Windows.Forms.ComboBox _ComboBoxBackFirstRelay;
        private System.Windows.Forms.Label label3;
        protected System.Windows.Forms.Label _labelBackCabinetSelect;
        private System.Windows.Forms.GroupBox _groupBoxCabinetQty;
        /// <summary>
        /// Targets the back first-relay combobox; its handler always reports valid.
        /// </summary>
        private TelmeVan.CustomValidation.CustomValidator _customValidatorRelays;
        /// <summary>
        /// Only the ControlToValidate of _customValidatorRelayCount; nothing in this class fills or
        /// reads it.
        /// </summary>
        private ComboBox _comboBoxDummy;
        /// <summary>
        /// Shows whichever message ValidateCabinetCount sets for the first failing check; its
        /// Validating handler returns that method's result.
        /// </summary>
        private CustomValidator _customValidatorRelayCount;
        private System.Windows.Forms.ComboBox _comboBoxRackConfig;
        protected System.Windows.Forms.Label _LabelFrontCabinetSelect;

        /// <summary>
        /// default constructor must be used for non-modal dialog box
        /// </summary>
        [Localizable(false)]
        public CabinetRowProperties()
        {
            // Designer setup runs first because it creates helpProvider1, used below. The help
            // path is built from the startup folder and the UI culture name, so culture en-US
            // gives the startup folder, then en-US, then IDentiHelp.chm.
            InitializeComponent();

            // Lockout Function has been deprcated starting in version 4.0.
            //Remove the Lockout checkbox frin the Properties Dialog.
            this.Controls.Remove(_checkSetDefault);

            // Hookup the Help File.
            helpProvider1.HelpNamespace =
                Application.StartupPath + "\\" +
                System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";
        }

        /// <summary>
        /// Constructor for editing a real row. parentCollection goes into the inherited
        /// _AccessObject and parentRow becomes the target of SaveValuesToParentRow. Unlike the
        /// default constructor, it also attaches ConfigRadioButton_CheckedChanged, so switching
        /// between one and two readers resets every selection.
        /// </summary>
        [Localizable(false)]
        public CabinetRowProperties(
            object parentCollection,
            CabinetRow parentRow)
        {
            InitializeComponent();

            // Removes the inherited set-default checkbox from the form, as the default constructor
            // does.
            this.Controls.Remove(_checkSetDefault);

            // Activate changes when radio button is pressed
            this._radioButtonOneReader.CheckedChanged += new EventHandler(this.ConfigRadioButton_CheckedChanged);
            // Both radio buttons sit in one group box, so a single toggle raises CheckedChanged on
            // each of them and the reset runs twice.
            this._radioButtonTwoReader.CheckedChanged += new EventHandler(this.ConfigRadioButton_CheckedChanged);

            _AccessObject = parentCollection;
            _parentRow = parentRow;

            // Hookup the Help File.
            helpProvider1.HelpNamespace =
                Application.StartupPath + "\\" +
                System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";
        }

        /// <summary>
        /// Populates the each reader combobox, if a reader has been selected, don't show it from the current
        /// combobox
        /// </summary>
        private void PopulateReaderCombobox(ComboBox comboBox, int scpId, DataRow usedReader = null)
        {
            // Rebinds comboBox to the readers of controller scpId, or of every site panel when
            // scpId is -1, optionally leaving out usedReader, and tries to keep the current
            // choice. Two reader rows count as equal only when their first five columns match as
            // ints. Example: if this combobox has row X selected and X is passed as usedReader, X
            // is removed before binding, the restore loop finds no match, and index 0 is selected.
            var allReaders = GetAllReadersOnController(scpId);
            if (allReaders != null)
            {
                // This combobox's own current choice, remembered so it can be reselected after the
                // new DataSource is bound.
                DataRow previousReader = null;
                if (usedReader != null)
                {
                    // Remove the reader from the list if it's selected (from the other cabinet)
                    var readerToRemove = allReaders.Tables[0].Rows.Cast<DataRow>().FirstOrDefault(
                        s => (int) s.ItemArray[0] == (int) usedReader.ItemArray[0]
                          && (int) s.ItemArray[1] == (int) usedReader.ItemArray[1]
                          && (int) s.ItemArray[2] == (int) usedReader.ItemArray[2]
                          && (int) s.ItemArray[3] == (int) usedReader.ItemArray[3]
                          && (int) s.ItemArray[4] == (int) usedReader.ItemArray[4]
                    );
                    if (readerToRemove != null)
                    {
                        allReaders.Tables[0].Rows.Remove(readerToRemove);
                    }
                }

                // A choice is remembered only when the index is above 0. The handler is picked by
                // the control's Name string and detached so that setting DataSource and
                // SelectedIndex below does not rerun the cascade into the other side.
                if (comboBox.DataSource != null && comboBox.SelectedIndex > 0)
                {
                    // Remove the index changed event so it doesn't populate the other combobox
                    if (comboBox.Name == "_ComboBoxFrontReader")
                    {
                        comboBox.SelectedIndexChanged -= new System.EventHandler(this._ComboBoxFrontReader_SelectedIndexChanged);
                    }
                    else
                    {
                        comboBox.SelectedIndexChanged -= new System.EventHandler(this._ComboBoxBackReader_SelectedIndexChanged);
                    }

                    var drv = (DataRowView) comboBox.SelectedItem;
                    previousReader = drv.Row;
                }


                comboBox.DisplayMember = "Name";
                comboBox.ValueMember = "Reader_ID";
                // Binds the view that SecurityPermissionHelper.CreateFilteredView returns for the
                // Reader_ID column, showing Name with Reader_ID as the value. The restore loop
                // below searches this view, not allReaders.
                comboBox.DataSource = SecurityPermissionHelper.CreateFilteredView(allReaders.Tables[0], "Reader_ID", typeof (Reader).ToString());

                // Select the previously selected option
                if (previousReader != null)
                {
                    // Stays 0, the no-selection entry, when the remembered reader is not in the
                    // new view.
                    int index = 0;
                    if (comboBox.DataSource == null)
                    {
                        return;
                    }

                    var table = (DataView) comboBox.DataSource;
                    if (table == null)
                    {
                        return;
                    }

                    // Linear search of the bound view for the row matching all five columns of the
                    // remembered reader.
                    for (int i = 0; i < table.Count; i++)
                    {
                        var item = table[i].Row.ItemArray;
                        if ((int) item[0] == (int) previousReader.ItemArray[0]
                            && (int) item[1] == (int) previousReader.ItemArray[1]
                            && (int) item[2] == (int) previousReader.ItemArray[2]
                            && (int) item[3] == (int) previousReader.ItemArray[3]
                            && (int) item[4] == (int) previousReader.ItemArray[4])
                        {
                            index = i;
                            break;
                        }
                    }

                    // The handler is still detached here, so this selection does not trigger the
                    // other side's refresh.
                    comboBox.SelectedIndex = index;

                    // Add back the index changed events
                    if (comboBox.Name == "_ComboBoxFrontReader")
                    {
                        comboBox.SelectedIndexChanged += new System.EventHandler(this._ComboBoxFrontReader_SelectedIndexChanged);
                    }
                    else
                    {
                        comboBox.SelectedIndexChanged += new System.EventHandler(this._ComboBoxBackReader_SelectedIndexChanged);
                    }
                }
            }
            else
            {
                // No reader data: the reader validator is marked invalid with its Validating
                // handler detached, so form validation reports the reader as invalid.
                _CustomValidatorReader.Validating -= _CustomValidatorReader_Validating;
                _CustomValidatorReader.IsValid = false;

                if (comboBox.Name == "_ComboBoxFrontReader")
                {
                    comboBox.SelectedIndexChanged -= new System.EventHandler(this._ComboBoxFrontReader_SelectedIndexChanged);
                }
                else
                {
                    comboBox.SelectedIndexChanged -= new System.EventHandler(this._ComboBoxBackReader_SelectedIndexChanged);
                }

                // The combobox is left with a single None entry at index 0, which every check here
                // reads as no selection.
                comboBox.Items.Clear();
                comboBox.Items.Add(ResUI.__None__);
                comboBox.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Populate the first relay combo box
        /// </summary>
        private void PopulateRelayCombobox(ComboBox currentComboBox, int scpId, ComboBox usedCombobox = null)
        {
            // Rebinds currentComboBox to the outputs of controller scpId. It leaves out the relay
            // chosen in usedCombobox, restores the previous choice and then enables the combobox.
            // Relays are matched on their first five columns as ints. When GetAllRelays returns
            // null nothing happens, so the combobox keeps its old items and enabled state.
            var allRelays = GetAllRelays(scpId);
            if (allRelays != null)
            {
                DataRow previousRelay = null;
                // The other side's relay is excluded only while that combobox is enabled with a
                // real choice; a disabled combobox's stale choice hides nothing.
                if (usedCombobox != null && usedCombobox.Enabled && usedCombobox.SelectedIndex > 0)
                {
                    // Remove the reader from the list if it's selected (from the other cabinet)
                    var usedComboboxSelectedRow = (DataRowView)usedCombobox.SelectedItem;
                    DataRow selectedRow = usedComboboxSelectedRow.Row;
                    var firstRelayToRemove = allRelays.Tables[0].Rows.Cast<DataRow>().FirstOrDefault(
                        s => (int)s.ItemArray[0] == (int)selectedRow.ItemArray[0]
                          && (int)s.ItemArray[1] == (int)selectedRow.ItemArray[1]
                          && (int)s.ItemArray[2] == (int)selectedRow.ItemArray[2]
                          && (int)s.ItemArray[3] == (int)selectedRow.ItemArray[3]
                          && (int)s.ItemArray[4] == (int)selectedRow.ItemArray[4]
                    );

                    if (firstRelayToRemove != null)
                    {
                        allRelays.Tables[0].Rows.Remove(firstRelayToRemove);
                    }
                }

                // Same as for readers: remember a real choice and detach the handler, picked by
                // Name, so the rebinding below does not refresh the other relay list.
                if (currentComboBox.DataSource != null && currentComboBox.SelectedIndex > 0)
                {
                    // Remove the index changed event so it doesn't populate the other combobox
                    if (currentComboBox.Name == "_ComboBoxFrontFirstRelay")
                    {
                        currentComboBox.SelectedIndexChanged -= new System.EventHandler(this._ComboBoxFrontFirstRelay_SelectedIndexChanged);
                    }
                    else
                    {
                        currentComboBox.SelectedIndexChanged -= new System.EventHandler(this._ComboBoxBackFirstRelay_SelectedIndexChanged);
                    }


                    var drv = (DataRowView) currentComboBox.SelectedItem;
                    previousRelay = drv.Row;
                }

                currentComboBox.DisplayMember = "Name";
                currentComboBox.ValueMember = "Output_ID";
                // Bound through the permission-filtered view on Output_ID; CheckRelayUsage later
                // searches these same items.
                currentComboBox.DataSource = SecurityPermissionHelper.CreateFilteredView(allRelays.Tables[0], "Output_ID", typeof(Output).ToString());


                // Select the previously selected option
                if (previousRelay != null)
                {
                    int index = 0;
                    if (currentComboBox.DataSource == null)
                    {
                        return;
                    }

                    var table = (DataView) currentComboBox.DataSource;
                    if (table == null)
                    {
                        return;
                    }

                    for (int i = 0; i < table.Count; i++)
                    {
                        var item = table[i].Row.ItemArray;
                        if ((int)item[0] == (int)previousRelay.ItemArray[0]
                            && (int)item[1] == (int)previousRelay.ItemArray[1]
                            && (int)item[2] == (int)previousRelay.ItemArray[2]
                            && (int)item[3] == (int)previousRelay.ItemArray[3]
                            && (int)item[4] == (int)previousRelay.ItemArray[4])
                        {
                            index = i;
                            break;
                        }
                    }

                    // If the previous relay is the one just excluded for the other side, index 0
                    // is selected instead.
                    currentComboBox.SelectedIndex = index;

                    // Add back the index changed events
                    if (currentComboBox.Name == "_ComboBoxFrontFirstRelay")
                    {
                        currentComboBox.SelectedIndexChanged += new System.EventHandler(this._ComboBoxFrontFirstRelay_SelectedIndexChanged);
                    }
                    else
                    {
                        currentComboBox.SelectedIndexChanged += new System.EventHandler(this._ComboBoxBackFirstRelay_SelectedIndexChanged);
                    }
                }

                // Enabled whether or not a previous choice existed, so a reader being picked is
                // what turns a relay list on.
                currentComboBox.Enabled = true;
            }
        }

        /// <summary>
        /// Builds one reader DataSet over all site panels from Lookup.GetSitePanels, taking each
        /// panel id from column 0. The first non-null set is kept whole. Each later set loses its
        /// row 0 before Merge, so only the first set's row 0, the entry the comboboxes treat as no
        /// selection, is carried into the result. Returns null when there are no panels or every
        /// lookup returns null.
        /// </summary>
        private static DataSet GetAllReaders()
        {
            // Populate available panels based on access
            DataSet allReaders = null;
            var sitePanels = Lookup.GetSitePanels();
            foreach (DataRow row in sitePanels.Tables[0].Rows)
            {
                if (allReaders != null)
                {
                    var readerOnScp = GetAllReadersOnController(Convert.ToInt32(row.ItemArray[0]));
                    if (readerOnScp != null)
                    {
                        readerOnScp.Tables[0].Rows.RemoveAt(0);
                        allReaders.Merge(readerOnScp);
                    }
                }
                else
                {
                    allReaders = GetAllReadersOnController(Convert.ToInt32(row.ItemArray[0]));
                }
            }

            return allReaders;
        }

        /// <summary>
        /// -1 means all panels; the reader handlers pass it when their own combobox has no
        /// selection. Any other value queries reader points on that controller through
        /// Lookup.GetAvailablePoints.
        /// </summary>
        private static DataSet GetAllReadersOnController(int scpId)
        {
            if (scpId == -1)
            {
                return GetAllReaders();
            }

            return Lookup.GetAvailablePoints(scpId, (int)PointType.Reader, -1, false, false, false);
        }

        /// <summary>
        /// Same lookup for output points, but with no all-panels case, so scpId has to be a real
        /// controller id.
        /// </summary>
        private static DataSet GetAllRelays(int scpId)
        {
            return Lookup.GetAvailablePoints(scpId, (int) PointType.Output, -1, false, false, false);
        }


        /// <summary>
        /// Rebuilds the front and back cabinet index lists from the name box and the quantity. Each
        /// entry is the name followed by an ID counting up from the row's Node_ID. Example: name
        /// Row A, Node_ID 10 and quantity 3 give Row A(ID:10), Row A(ID:11) and Row A(ID:12), with
        /// the first one selected. A side is filled and enabled only when its reader is enabled
        /// with a real choice; otherwise that side is disabled, and both lists are cleared on every
        /// call.
        /// </summary>
        private void PopulateCabinetList()
        {
            // Capped at 128, the highest quantity ValidateCabinetCount accepts in any
            // configuration, so huge spinner values do not produce thousands of entries.
            decimal tempCount = _NumericCabinetQty.Value;
            // Limit the amount of names we need to generate if they are no longer using it
            if (tempCount > 128)
            {
                tempCount = 128;
            }

            _ComboBoxFrontCabinetIndex.Items.Clear();
            _ComboBoxBackCabinetIndex.Items.Clear();

            if (_ComboBoxFrontReader.Enabled && _ComboBoxFrontReader.SelectedIndex > 0)
            {
                // Cabinet name area
                if (tempCount > 0)
                {
                    for (int i = 0; i < tempCount; i++)
                    {
                        _ComboBoxFrontCabinetIndex.Items.Add(_TextBoxName.Text + "(ID:" + (i+_parentRow.Node_ID) + ")");
                    }
                    _ComboBoxFrontCabinetIndex.SelectedIndex = 0;
                    _ComboBoxFrontCabinetIndex.Enabled = true;
                }
            }
            else
            {
                _ComboBoxFrontCabinetIndex.Enabled = false;
            }

            if (_ComboBoxBackReader.Enabled && _ComboBoxBackReader.SelectedIndex > 0)
            {
                // Cabinet name area
                if (tempCount > 0)
                {
                    for (int i = 0; i < tempCount; i++)
                    {
                        _ComboBoxBackCabinetIndex.Items.Add(_TextBoxName.Text + "(ID:" + (i + _parentRow.Node_ID) + ")");
                    }
                    _ComboBoxBackCabinetIndex.SelectedIndex = 0;
                    _ComboBoxBackCabinetIndex.Enabled = true;
                }
            }
            else
            {
                _ComboBoxBackCabinetIndex.Enabled = false;
            }
        }


        /// <summary>
        /// Runs its checks in a fixed order and stops at the first failure, setting the message and
        /// IsValid on _customValidatorRelayCount. So a quantity over the limit is reported before
        /// licence, selection or relay problems. Configuration 1 allows at most 64 cabinets and the
        /// other configurations at most 128.
        /// </summary>
        private bool ValidateCabinetCount()
        {
            decimal tempCount = _NumericCabinetQty.Value;
            if (_comboBoxRackConfig.SelectedIndex == 1 && tempCount > 64)
            {
                _customValidatorRelayCount.ErrorMessage = ResUI.The_quantity_selected_exceeds_system_limitations__For_the_current_configuration__please_select_a_value_less_than_or_equal_to_64;
                _customValidatorRelayCount.IsValid = false;                
                return false;
            }
            else if (_comboBoxRackConfig.SelectedIndex != 1 && tempCount > 128)
            {
                _customValidatorRelayCount.ErrorMessage = ResUI.The_quantity_selected_exceeds_system_limitations__For_the_current_configuration__please_select_a_value_less_than_or_equal_to_128;
                _customValidatorRelayCount.IsValid = false;
                return false;
            }
            else if (tempCount > (AppContext.One.TotalServerCabinetLicenseCount - Lookup.GetServerCabinetCount()))
            {
                _customValidatorRelayCount.ErrorMessage = ResUI.There_are_an_insufficient_amount_of_Rack_Armor_licenses_to_add_the_selected_number_of_racks;
                _customValidatorRelayCount.IsValid = false;
                return false;
            }

            // If all these combobox enabled and don't have a valid selection, then break.
            if ((_ComboBoxFrontReader.Enabled && _ComboBoxFrontReader.SelectedIndex < 1)
                || (_ComboBoxFrontFirstRelay.Enabled && _ComboBoxFrontFirstRelay.SelectedIndex < 1)
                || (_ComboBoxBackReader.Enabled && _ComboBoxBackReader.SelectedIndex < 1)
                || (_ComboBoxBackFirstRelay.Enabled && _ComboBoxBackFirstRelay.SelectedIndex < 1))
            {
                _customValidatorRelayCount.ErrorMessage = ResUI.One_or_more_reader_relay_selections_are_not_valid__;
                _customValidatorRelayCount.IsValid = false;
                return false;
            }

            // Check if there are enough consequtive relays to create the number of cabinets they have selected
            if (!CheckAvailableRelays())
            {
                _customValidatorRelayCount.ErrorMessage = ResUI.There_are_not_enough_consecutive_relays_to_create_the_number_of_racks_selected;
                _customValidatorRelayCount.IsValid = false;
                return false;
            }

            // Set explicitly because the validator keeps the IsValid value from an earlier failed
            // call.
            _customValidatorRelayCount.IsValid = true;
            return true;
        }

        /// <summary>
        /// Verify If the user has enough consecutive relays to make the configuration they want
        /// </summary>
        private bool CheckAvailableRelays()
        {
            // Works out how many relays the configuration needs and confirms that this many
            // outputs, starting at the chosen first relay, exist and all appear in the relay list.
            // Configuration 1 needs two relays per cabinet on one side, using the front when
            // chosen and otherwise the back; for example, 5 cabinets need 10 outputs.
            // Configuration 0 needs one relay per cabinet on both sides. Any other index needs one
            // per cabinet on the front only. Cases not covered fall through to return false.
            int relayCount = 0;
            if (_comboBoxRackConfig.SelectedIndex == 1)
            {
                relayCount = (int)(_NumericCabinetQty.Value * 2);

                // There are 2 reader positions for configuration 1.
                if (_ComboBoxFrontFirstRelay.Enabled && _ComboBoxFrontFirstRelay.SelectedIndex > 0)
                {
                    var outputs = CabinetRowProperties.GetRequiredOutputs((DataRowView)_ComboBoxFrontFirstRelay.SelectedItem, relayCount);
                    if (outputs.Count == relayCount
                        && CabinetRowProperties.CheckRelayUsage(outputs, _ComboBoxFrontFirstRelay))
                    {
                        return true;
                    }
                }
                else if (_ComboBoxBackFirstRelay.Enabled && _ComboBoxBackFirstRelay.SelectedIndex > 0)
                {
                    var outputs = CabinetRowProperties.GetRequiredOutputs((DataRowView)_ComboBoxBackFirstRelay.SelectedItem, relayCount);
                    if (outputs.Count == relayCount
                        && CabinetRowProperties.CheckRelayUsage(outputs, _ComboBoxBackFirstRelay))
                    {
                        return true;
                    }
                }
            }
            // The same amount of relays exist as the number of cabinets configured
            else if (_comboBoxRackConfig.SelectedIndex == 0)
            {
                // Configuration 0 needs both sides chosen; if either relay list is disabled or
                // unset, the method ends at the final return false.
                if (_ComboBoxFrontFirstRelay.Enabled && _ComboBoxFrontFirstRelay.SelectedIndex > 0
                    && _ComboBoxBackFirstRelay.Enabled && _ComboBoxBackFirstRelay.SelectedIndex > 0)
                {
                    relayCount = (int)(_NumericCabinetQty.Value);

                    var frontFirstRelay = (DataRowView) _ComboBoxFrontFirstRelay.SelectedItem;
                    var backFirstRelay = (DataRowView) _ComboBoxBackFirstRelay.SelectedItem;

                    var outputs = CabinetRowProperties.GetRequiredOutputs(frontFirstRelay, relayCount);
                    // Each side's run fails if it contains the other side's first relay; other
                    // overlaps are allowed, as the comment below explains.
                    if (outputs.Count != relayCount ||
                        !CabinetRowProperties.CheckRelayUsage(outputs, _ComboBoxFrontFirstRelay,   (int)backFirstRelay["Output_ID"]))
                    {
                        return false;
                    }

                    outputs = CabinetRowProperties.GetRequiredOutputs(backFirstRelay, relayCount);
                    // So long as the reader numbers are different, you can use the same relays again for
                    // the other set of relays because it's a different reader
                    if (outputs.Count != relayCount ||
                        !CabinetRowProperties.CheckRelayUsage(outputs, _ComboBoxBackFirstRelay, (int)frontFirstRelay["Output_ID"]))
                    {
                        return false;
                    }

                    return true;
                }
            }
            // Half rack with the same amount of relays as cabinets configured
            else
            {
                if (_ComboBoxFrontFirstRelay.Enabled && _ComboBoxFrontFirstRelay.SelectedIndex > 0)
                {
                    relayCount = (int)(_NumericCabinetQty.Value);
                    var frontFirstRelay = (DataRowView)_ComboBoxFrontFirstRelay.SelectedItem;
                    var outputs = CabinetRowProperties.GetRequiredOutputs(frontFirstRelay, relayCount);
                    if (outputs.Count != relayCount
                        || !CabinetRowProperties.CheckRelayUsage(outputs, _ComboBoxFrontFirstRelay))
                    {
                        return false;
                    }

                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Collects up to relayCount Output_IDs by walking a chain of SIOs. It starts at the first
        /// relay's SIO and follows NumOfSioNextOut to the next SIO on the same controller.
        /// usingSioId holds the row's SCP_ID and usingScpId its SIO_ID, and the filters below
        /// compare them that way. The list can come back shorter than relayCount when the chain
        /// runs out; callers treat that as failure.
        /// </summary>
        private static List<int> GetRequiredOutputs(DataRowView firstRelay, int relayCount)
        {
            var retVal = new List<int>();
            var usingSioId = (int)firstRelay["SCP_ID"];
            var usingScpId = (int)firstRelay["SIO_ID"];
            var usingOutputId = (int)firstRelay["Output_ID"];

            // Loads every output point and SIO into memory on each call and then filters in LINQ
            // to Objects. Consecutive means the order OutputPoints returns rows in; the context is
            // disposed at the end of the block.
            using (var dataContext = new PremisysDataContext((AppContext.One.Settings.SystemDBConnStr)))
            {
                var outputs = dataContext.OutputPoints.ToList();
                var sios = dataContext.SIOs.ToList();

                var currentSio = sios.FirstOrDefault(s => s.Id == usingScpId && s.SCP_ID == usingSioId);
                while (currentSio != null)
                {
                    var currentSioId = currentSio.Id;
                    var sioOutputs = outputs.Where(s => s.SIO_ID == currentSioId
                                                && s.SCP_ID == usingSioId).ToList();

                    // Iterate over each relay points in the sio to verify they are not used
                    // At most only go up to the max number allowed.
                    foreach (OutputPoint outputPoint in sioOutputs)
                    {
                        // On the starting SIO, outputs below the first relay are skipped. Example:
                        // first relay 6 on an SIO listing outputs 0 to 7, with relayCount 4, skips
                        // 0 to 5, takes 6 and 7, and then takes the first two outputs of the next
                        // SIO in the chain.
                        if (!(outputPoint.SIO_ID == usingScpId && outputPoint.Output_ID < usingOutputId))
                        {
                            if (retVal.Count < relayCount)
                            {
                                retVal.Add(outputPoint.Output_ID);

                                // Stop looping when we have all the ones we need.
                                if (retVal.Count == relayCount)
                                    break;
                            }
                        }                        
                    }

                    // Get next SIO if we need to so we can verify the next set of relays
                    if (retVal.Count != relayCount)
                    {
                        // Ends the walk when no SIO on this controller has the id held in
                        // NumOfSioNextOut.
                        currentSio = sios.FirstOrDefault(s => s.Id == currentSio.NumOfSioNextOut && s.SCP_ID == usingSioId);
                    }
                    else
                    {
                        currentSio = null;
                    }
                }
            }

            return retVal;
        }

        // Check whether the outputs given are currently in a combobox (if selected already by another reader)
        private static bool CheckRelayUsage(List<int> outputs, ComboBox relayCombobox, int otherSelectedRelay = -1)
        {
            // True only when every id is among the combobox's items and none equals
            // otherSelectedRelay. found starts false, so an empty list returns false.
            // PopulateRelayCombobox drops the other side's chosen relay from this list, so a run
            // reaching that output fails here as well.
            bool found = false;
            foreach (var outputId in outputs)
            {
                // Check if available in combobox
                found = relayCombobox.Items.Cast<DataRowView>().Any(drv => Convert.ToInt16(drv["Output_ID"]) == outputId);
                if (!found || outputId == otherSelectedRelay)
                {
                    return false;
                }
            }
            return found;
        }

        /// <summary>
        /// Sets the values in the parent row to save to database if successful
        /// </summary>
        private void SaveValuesToParentRow()
        {
            // Copies the dialog state into _parentRow; called from HandleOkEvent only after every
            // validator passes. Name, description, quantity and the half-rack flag (true only for
            // configuration 2) are always written. Each side's fields are written only when its
            // relay list is enabled with a real choice; otherwise the row keeps its earlier values
            // for that side.
            _parentRow.Name = _TextBoxName.Text;
            _parentRow.Description = _TextBoxDescription.Text;
            _parentRow.CabinetQty = (int)_NumericCabinetQty.Value;

            _parentRow.IsHalfRack = _comboBoxRackConfig.SelectedIndex == 2;

            if (_ComboBoxFrontFirstRelay.Enabled && _ComboBoxFrontFirstRelay.SelectedIndex > 0)
            {
                var front = (DataRowView) _ComboBoxFrontReader.SelectedItem;
                // Columns 0, 1 and 2 of the reader row become the site, panel and reader ids;
                // column 0 is the same value the handlers use as scpId.
                _parentRow.FrontSiteId = Convert.ToInt32(front.Row.ItemArray[0]);
                _parentRow.FrontPanelId = Convert.ToInt32(front.Row.ItemArray[1]);
                _parentRow.FrontReaderId = Convert.ToInt32(front.Row.ItemArray[2]);
                _parentRow.FrontFirstRelay = (int) _ComboBoxFrontFirstRelay.SelectedValue;
                // Stores the zero-based position in the cabinet index list, not the ID shown in
                // its text. Picking Row A(ID:11) with Node_ID 10 stores 1.
                _parentRow.FrontReaderIndex = _ComboBoxFrontCabinetIndex.SelectedIndex;
            }

            if (_ComboBoxBackFirstRelay.Enabled && _ComboBoxBackFirstRelay.SelectedIndex > 0)
            {
                var back = (DataRowView) _ComboBoxBackReader.SelectedItem;
                _parentRow.BackSiteId = Convert.ToInt32(back.Row.ItemArray[0]);
                _parentRow.BackPanelId = Convert.ToInt32(back.Row.ItemArray[1]);
                _parentRow.BackReaderId = Convert.ToInt32(back.Row.ItemArray[2]);
                _parentRow.BackFirstRelay = (int)_ComboBoxBackFirstRelay.SelectedValue;
                _parentRow.BackReaderIndex = _ComboBoxBackCabinetIndex.SelectedIndex;
            }
        }

        /// <summary>
        /// Disposes the designer components before the base form cleans up.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Implemented method for when you click the form's OK button
        /// </summary>
        protected override void HandleOkEvent()
        {
            // ValidateCabinetCount runs first, so a quantity, licence or relay problem switches to
            // the main tab and sets DialogResult None, which keeps the dialog open before the form
            // validators run.
            if (!ValidateCabinetCount())
            {
                SelectTabInError();
                DialogResult = DialogResult.None;
                return;
            }

            // _CodeValidation is true only while this Validate call runs, so a validator can tell
            // a pass started from code.
            _CodeValidation = true;
            _FormValidator.Validate();
            _CodeValidation = false;

            if (_FormValidator.IsValid)
            {
                // Security is saved before the row values, and both happen only when every
                // validator passes.
                SaveSecurity();

                SaveValuesToParentRow();

                DialogResult = DialogResult.OK;
            }
            else
            {
                SelectTabInError();
                DialogResult = DialogResult.None;
            }
        }

        /// <summary>
        /// Loads each controls to represent what is stored in the database.
        /// </summary>
        protected override void LoadControls()
        {
            try
            {
                // Setting the name fires _TextBoxName_TextChanged and so PopulateCabinetList. The
                // description defaults to a resource prefix plus the name, whatever the row held
                // before.
                _TextBoxName.Text = _parentRow.Name;
                _TextBoxDescription.Text = ResUI.Description_for_ + _parentRow.Name;

                // Both reader lists start with the readers of all panels, since -1 is passed and
                // nothing is excluded yet.
                PopulateReaderCombobox(_ComboBoxFrontReader, -1, null);
                PopulateReaderCombobox(_ComboBoxBackReader, -1, null);

                // Selecting configuration 0 runs _comboBoxRackConfig_SelectedIndexChanged when the
                // index changes, which resets readers, relays and quantity.
                if (_comboBoxRackConfig.Items.Count > 0)
                {
                    _comboBoxRackConfig.SelectedIndex = 0;
                }
            }
            catch (IDDataException ex)
            {
                // IDDataException goes to the shared handler unchanged and is rethrown only if the
                // handler returns true.
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }
            catch (Exception ex)
            {
                // Other errors are traced and wrapped with the property-load code before going to
                // the same handler.
                ex.WriteToTrace();
                AccessUIException acrEx = new AccessUIException(
                    Constant.ExceptionFailAccessBoPropertyLoad, ex);

                if (AppContext.One.ExHandler.Handle(acrEx))
                    throw acrEx;
            }
        }       

        /// <summary>
        /// Copies the data from the Natural controls to our underlying objects.
        /// </summary>
        protected override void GetControls()
        {
            try
            {
                // Overridable hook that does nothing in this class; errors are handled as in
                // LoadControls, but with the property-save code.
                GetAcrTypeSpecificControls();
            }
            catch (IDDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AccessUIException acrEx = new AccessUIException(
                    Constant.ExceptionFailAccessBoPropertySave, ex);

                if (AppContext.One.ExHandler.Handle(acrEx))
                    throw acrEx;
            }
        }

        /// <summary>
        /// Selects the tab that contains a control that is in error.
        /// </summary>
        protected override void SelectTabInError()
        {
            // Always switches to the main tab, which holds the name, reader, relay and quantity
            // controls.
            _TabControlProperties.SelectedTab = _TabPageMain;
        }

        /// <summary>
        /// Empty hook for derived dialogs.
        /// </summary>
        protected virtual void LoadAcrTypeSpecificControls()
        {
        }

        /// <summary>
        /// Empty hook for derived dialogs; GetControls calls it.
        /// </summary>
        protected virtual void GetAcrTypeSpecificControls()
        {
        }

        #region //Messy Loading  //

        /// <summary>
        /// Update DialogBox items in response to changing Reader Configuration combo box.
        /// </summary>
        protected virtual void UpdateDialogForConfiguration(
            short configuration)
        {
        }

        /// <summary>
        /// Update DialogBox items in response to changing Reader Default Mode combo box.
        /// </summary>
        protected virtual void UpdateDialogForDefaultMode(
            short defaultMode)
        {
        }

        /// <summary>
        /// Update DialogBox items in response to changing Reader Offline Mode combo box.
        /// </summary>
        protected virtual void UpdateDialogForOfflineMode(
            short offlineMode)
        {
        }

        #endregion // End Messy Loading //

        #region //////////////  Validation  /////////////////

        /// <summary>
        /// Passes unless rack configuration 0 is selected and both reader comboboxes hold the same
        /// Reader_ID. In other configurations it also sets IsValid to true directly. Any exception
        /// goes to the shared handler and HandleValidationDialogError, and e.Valid stays true.
        /// </summary>
        private void _CustomValidatorReader_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;

                if (_comboBoxRackConfig.SelectedIndex != 0)
                {
                    _CustomValidatorReader.IsValid = true;
                    return;
                }

                var frontReader = (DataRowView) _ComboBoxFrontReader.SelectedItem;
                var backReader = (DataRowView) _ComboBoxBackReader.SelectedItem;

                if (Convert.ToInt16(frontReader["Reader_ID"]) == Convert.ToInt16(backReader["Reader_ID"]))
                {
                    e.Valid = false;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
        }

        #endregion  //////////////  End Validation  /////////////////

        /// <summary>
        /// Wired to the front cabinet index combobox; does nothing.
        /// </summary>
        private void _ComboBoxConfiguration_SelectedIndexChanged(object sender, System.EventArgs e)
        {

        }

        /// <summary>
        /// Wired to the back cabinet index combobox; does nothing.
        /// </summary>
        private void _ComboBoxAltConfiguration_SelectedIndexChanged(object sender, System.EventArgs e)
        {

        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CabinetRowProperties));
            this._CustomValidatorReader = new TelmeVan.CustomValidation.CustomValidator();
            this._ComboBoxBackReader = new System.Windows.Forms.ComboBox();
            this._ComboBoxFrontReader = new System.Windows.Forms.ComboBox();
            this._CustomValidatorCardholderCardFormat = new TelmeVan.CustomValidation.CustomValidator();
            this._CustomValidatorAssetCardFormat = new TelmeVan.CustomValidation.CustomValidator();
            this._LabelFrontReader = new System.Windows.Forms.Label();
            this._ComboBoxFrontCabinetIndex = new System.Windows.Forms.ComboBox();
            this._LabelFrontCabinetSelect = new System.Windows.Forms.Label();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this._GroupFrontReaderConfig = new System.Windows.Forms.GroupBox();
            this._ComboBoxFrontFirstRelay = new System.Windows.Forms.ComboBox();
            this._LabelFirstCabinetRelay = new System.Windows.Forms.Label();
            this._GroupBackReaderConfig = new System.Windows.Forms.GroupBox();
            this._ComboBoxBackFirstRelay = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this._labelBackCabinetSelect = new System.Windows.Forms.Label();
            this._ComboBoxBackCabinetIndex = new System.Windows.Forms.ComboBox();
            this._LabelBackReader = new System.Windows.Forms.Label();
            this._NumericCabinetQty = new System.Windows.Forms.NumericUpDown();
            this._LabelNumberOfCabinets = new System.Windows.Forms.Label();
            this._groupBoxCabinetConfig = new System.Windows.Forms.GroupBox();
            this._comboBoxRackConfig = new System.Windows.Forms.ComboBox();
            this._radioButtonTwoReader = new System.Windows.Forms.RadioButton();
            this._radioButtonOneReader = new System.Windows.Forms.RadioButton();
            this._groupBoxCabinetQty = new System.Windows.Forms.GroupBox();
            this._comboBoxDummy = new System.Windows.Forms.ComboBox();
            this.dsImageReport1 = new TelmeVan.Report.GenericReportBuilder.dsImageReport();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._customValidatorRelays = new TelmeVan.CustomValidation.CustomValidator();
            this._customValidatorRelayCount = new TelmeVan.CustomValidation.CustomValidator();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorReader)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorCardholderCardFormat)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorAssetCardFormat)).BeginInit();
            this._GroupFrontReaderConfig.SuspendLayout();
            this._GroupBackReaderConfig.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._NumericCabinetQty)).BeginInit();
            this._groupBoxCabinetConfig.SuspendLayout();
            this._groupBoxCabinetQty.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dsImageReport1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorRelays)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorRelayCount)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            resources.ApplyResources(this._TabControlProperties, "_TabControlProperties");
            this.helpProvider1.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._groupBoxCabinetQty);
            this._TabPageMain.Controls.Add(this._groupBoxCabinetConfig);
            this._TabPageMain.Controls.Add(this._GroupBackReaderConfig);
            this._TabPageMain.Controls.Add(this._GroupFrontReaderConfig);
            this.helpProvider1.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._GroupFrontReaderConfig, 0);
            this._TabPageMain.Controls.SetChildIndex(this._GroupBackReaderConfig, 0);
            this._TabPageMain.Controls.SetChildIndex(this._groupBoxCabinetConfig, 0);
            this._TabPageMain.Controls.SetChildIndex(this._groupBoxCabinetQty, 0);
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
            this._TextBoxName.TextChanged += new System.EventHandler(this._TextBoxName_TextChanged);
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
            // _CustomValidatorReader
            // 
            this._CustomValidatorReader.ControlToValidate = this._ComboBoxBackReader;
            resources.ApplyResources(this._CustomValidatorReader, "_CustomValidatorReader");
            this._CustomValidatorReader.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._CustomValidatorReader_Validating);
            // 
            // _ComboBoxBackReader
            // 
            this._ComboBoxBackReader.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxBackReader, resources.GetString("_ComboBoxBackReader.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxBackReader, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxBackReader.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxBackReader, "_ComboBoxBackReader");
            this._ComboBoxBackReader.Name = "_ComboBoxBackReader";
            this.helpProvider1.SetShowHelp(this._ComboBoxBackReader, ((bool)(resources.GetObject("_ComboBoxBackReader.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxBackReader, resources.GetString("_ComboBoxBackReader.ToolTip"));
            this._ComboBoxBackReader.SelectedIndexChanged += new System.EventHandler(this._ComboBoxBackReader_SelectedIndexChanged);
            // 
            // _ComboBoxFrontReader
            // 
            this._ComboBoxFrontReader.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxFrontReader, resources.GetString("_ComboBoxFrontReader.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxFrontReader, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxFrontReader.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxFrontReader, "_ComboBoxFrontReader");
            this._ComboBoxFrontReader.Name = "_ComboBoxFrontReader";
            this.helpProvider1.SetShowHelp(this._ComboBoxFrontReader, ((bool)(resources.GetObject("_ComboBoxFrontReader.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxFrontReader, resources.GetString("_ComboBoxFrontReader.ToolTip"));
            this._ComboBoxFrontReader.SelectedIndexChanged += new System.EventHandler(this._ComboBoxFrontReader_SelectedIndexChanged);
            // 
            // _CustomValidatorCardholderCardFormat
            // 
            resources.ApplyResources(this._CustomValidatorCardholderCardFormat, "_CustomValidatorCardholderCardFormat");
            // 
            // _CustomValidatorAssetCardFormat
            // 
            resources.ApplyResources(this._CustomValidatorAssetCardFormat, "_CustomValidatorAssetCardFormat");
            // 
            // _LabelFrontReader
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelFrontReader, resources.GetString("_LabelFrontReader.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelFrontReader, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelFrontReader.HelpNavigator"))));
            resources.ApplyResources(this._LabelFrontReader, "_LabelFrontReader");
            this._LabelFrontReader.Name = "_LabelFrontReader";
            this.helpProvider1.SetShowHelp(this._LabelFrontReader, ((bool)(resources.GetObject("_LabelFrontReader.ShowHelp"))));
            // 
            // _ComboBoxFrontCabinetIndex
            // 
            this._ComboBoxFrontCabinetIndex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this._ComboBoxFrontCabinetIndex, "_ComboBoxFrontCabinetIndex");
            this.helpProvider1.SetHelpKeyword(this._ComboBoxFrontCabinetIndex, resources.GetString("_ComboBoxFrontCabinetIndex.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxFrontCabinetIndex, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxFrontCabinetIndex.HelpNavigator"))));
            this._ComboBoxFrontCabinetIndex.Name = "_ComboBoxFrontCabinetIndex";
            this.helpProvider1.SetShowHelp(this._ComboBoxFrontCabinetIndex, ((bool)(resources.GetObject("_ComboBoxFrontCabinetIndex.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxFrontCabinetIndex, resources.GetString("_ComboBoxFrontCabinetIndex.ToolTip"));
            this._ComboBoxFrontCabinetIndex.SelectedIndexChanged += new System.EventHandler(this._ComboBoxConfiguration_SelectedIndexChanged);
            // 
            // _LabelFrontCabinetSelect
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelFrontCabinetSelect, resources.GetString("_LabelFrontCabinetSelect.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelFrontCabinetSelect, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelFrontCabinetSelect.HelpNavigator"))));
            resources.ApplyResources(this._LabelFrontCabinetSelect, "_LabelFrontCabinetSelect");
            this._LabelFrontCabinetSelect.Name = "_LabelFrontCabinetSelect";
            this.helpProvider1.SetShowHelp(this._LabelFrontCabinetSelect, ((bool)(resources.GetObject("_LabelFrontCabinetSelect.ShowHelp"))));
            // 
            // _GroupFrontReaderConfig
            // 
            this._GroupFrontReaderConfig.Controls.Add(this._ComboBoxFrontReader);
            this._GroupFrontReaderConfig.Controls.Add(this._ComboBoxFrontFirstRelay);
            this._GroupFrontReaderConfig.Controls.Add(this._LabelFrontCabinetSelect);
            this._GroupFrontReaderConfig.Controls.Add(this._ComboBoxFrontCabinetIndex);
            this._GroupFrontReaderConfig.Controls.Add(this._LabelFirstCabinetRelay);
            this._GroupFrontReaderConfig.Controls.Add(this._LabelFrontReader);
            resources.ApplyResources(this._GroupFrontReaderConfig, "_GroupFrontReaderConfig");
            this._GroupFrontReaderConfig.Name = "_GroupFrontReaderConfig";
            this.helpProvider1.SetShowHelp(this._GroupFrontReaderConfig, ((bool)(resources.GetObject("_GroupFrontReaderConfig.ShowHelp"))));
            this._GroupFrontReaderConfig.TabStop = false;
            // 
            // _ComboBoxFrontFirstRelay
            // 
            this._ComboBoxFrontFirstRelay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this._ComboBoxFrontFirstRelay, "_ComboBoxFrontFirstRelay");
            this._ComboBoxFrontFirstRelay.FormattingEnabled = true;
            this._ComboBoxFrontFirstRelay.Name = "_ComboBoxFrontFirstRelay";
            this.helpProvider1.SetShowHelp(this._ComboBoxFrontFirstRelay, ((bool)(resources.GetObject("_ComboBoxFrontFirstRelay.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxFrontFirstRelay, resources.GetString("_ComboBoxFrontFirstRelay.ToolTip"));
            this._ComboBoxFrontFirstRelay.SelectedIndexChanged += new System.EventHandler(this._ComboBoxFrontFirstRelay_SelectedIndexChanged);
            // 
            // _LabelFirstCabinetRelay
            // 
            resources.ApplyResources(this._LabelFirstCabinetRelay, "_LabelFirstCabinetRelay");
            this._LabelFirstCabinetRelay.Name = "_LabelFirstCabinetRelay";
            this.helpProvider1.SetShowHelp(this._LabelFirstCabinetRelay, ((bool)(resources.GetObject("_LabelFirstCabinetRelay.ShowHelp"))));
            this._LabelFirstCabinetRelay.Click += new System.EventHandler(this.label1_Click);
            // 
            // _GroupBackReaderConfig
            // 
            this._GroupBackReaderConfig.Controls.Add(this._ComboBoxBackFirstRelay);
            this._GroupBackReaderConfig.Controls.Add(this.label3);
            this._GroupBackReaderConfig.Controls.Add(this._labelBackCabinetSelect);
            this._GroupBackReaderConfig.Controls.Add(this._ComboBoxBackCabinetIndex);
            this._GroupBackReaderConfig.Controls.Add(this._ComboBoxBackReader);
            this._GroupBackReaderConfig.Controls.Add(this._LabelBackReader);
            resources.ApplyResources(this._GroupBackReaderConfig, "_GroupBackReaderConfig");
            this._GroupBackReaderConfig.Name = "_GroupBackReaderConfig";
            this.helpProvider1.SetShowHelp(this._GroupBackReaderConfig, ((bool)(resources.GetObject("_GroupBackReaderConfig.ShowHelp"))));
            this._GroupBackReaderConfig.TabStop = false;
            // 
            // _ComboBoxBackFirstRelay
            // 
            this._ComboBoxBackFirstRelay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this._ComboBoxBackFirstRelay, "_ComboBoxBackFirstRelay");
            this._ComboBoxBackFirstRelay.FormattingEnabled = true;
            this._ComboBoxBackFirstRelay.Name = "_ComboBoxBackFirstRelay";
            this.helpProvider1.SetShowHelp(this._ComboBoxBackFirstRelay, ((bool)(resources.GetObject("_ComboBoxBackFirstRelay.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxBackFirstRelay, resources.GetString("_ComboBoxBackFirstRelay.ToolTip"));
            this._ComboBoxBackFirstRelay.SelectedIndexChanged += new System.EventHandler(this._ComboBoxBackFirstRelay_SelectedIndexChanged);
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            this.helpProvider1.SetShowHelp(this.label3, ((bool)(resources.GetObject("label3.ShowHelp"))));
            // 
            // _labelBackCabinetSelect
            // 
            this.helpProvider1.SetHelpKeyword(this._labelBackCabinetSelect, resources.GetString("_labelBackCabinetSelect.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelBackCabinetSelect, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelBackCabinetSelect.HelpNavigator"))));
            resources.ApplyResources(this._labelBackCabinetSelect, "_labelBackCabinetSelect");
            this._labelBackCabinetSelect.Name = "_labelBackCabinetSelect";
            this.helpProvider1.SetShowHelp(this._labelBackCabinetSelect, ((bool)(resources.GetObject("_labelBackCabinetSelect.ShowHelp"))));
            // 
            // _ComboBoxBackCabinetIndex
            // 
            this._ComboBoxBackCabinetIndex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this._ComboBoxBackCabinetIndex, "_ComboBoxBackCabinetIndex");
            this.helpProvider1.SetHelpKeyword(this._ComboBoxBackCabinetIndex, resources.GetString("_ComboBoxBackCabinetIndex.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxBackCabinetIndex, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxBackCabinetIndex.HelpNavigator"))));
            this._ComboBoxBackCabinetIndex.Name = "_ComboBoxBackCabinetIndex";
            this.helpProvider1.SetShowHelp(this._ComboBoxBackCabinetIndex, ((bool)(resources.GetObject("_ComboBoxBackCabinetIndex.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxBackCabinetIndex, resources.GetString("_ComboBoxBackCabinetIndex.ToolTip"));
            this._ComboBoxBackCabinetIndex.SelectedIndexChanged += new System.EventHandler(this._ComboBoxAltConfiguration_SelectedIndexChanged);
            // 
            // _LabelBackReader
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelBackReader, resources.GetString("_LabelBackReader.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelBackReader, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelBackReader.HelpNavigator"))));
            resources.ApplyResources(this._LabelBackReader, "_LabelBackReader");
            this._LabelBackReader.Name = "_LabelBackReader";
            this.helpProvider1.SetShowHelp(this._LabelBackReader, ((bool)(resources.GetObject("_LabelBackReader.ShowHelp"))));
            // 
            // _NumericCabinetQty
            // 
            resources.ApplyResources(this._NumericCabinetQty, "_NumericCabinetQty");
            this._NumericCabinetQty.Maximum = new decimal(new int[] {
            9999,
            0,
            0,
            0});
            this._NumericCabinetQty.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this._NumericCabinetQty.Name = "_NumericCabinetQty";
            this.helpProvider1.SetShowHelp(this._NumericCabinetQty, ((bool)(resources.GetObject("_NumericCabinetQty.ShowHelp"))));
            this._ToolTip.SetToolTip(this._NumericCabinetQty, resources.GetString("_NumericCabinetQty.ToolTip"));
            this._NumericCabinetQty.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this._NumericCabinetQty.ValueChanged += new System.EventHandler(this._NumericCabinetQty_ValueChanged);
            // 
            // _LabelNumberOfCabinets
            // 
            resources.ApplyResources(this._LabelNumberOfCabinets, "_LabelNumberOfCabinets");
            this._LabelNumberOfCabinets.Name = "_LabelNumberOfCabinets";
            this.helpProvider1.SetShowHelp(this._LabelNumberOfCabinets, ((bool)(resources.GetObject("_LabelNumberOfCabinets.ShowHelp"))));
            // 
            // _groupBoxCabinetConfig
            // 
            this._groupBoxCabinetConfig.Controls.Add(this._comboBoxRackConfig);
            this._groupBoxCabinetConfig.Controls.Add(this._radioButtonTwoReader);
            this._groupBoxCabinetConfig.Controls.Add(this._radioButtonOneReader);
            resources.ApplyResources(this._groupBoxCabinetConfig, "_groupBoxCabinetConfig");
            this._groupBoxCabinetConfig.Name = "_groupBoxCabinetConfig";
            this.helpProvider1.SetShowHelp(this._groupBoxCabinetConfig, ((bool)(resources.GetObject("_groupBoxCabinetConfig.ShowHelp"))));
            this._groupBoxCabinetConfig.TabStop = false;
            // 
            // _comboBoxRackConfig
            // 
            this._comboBoxRackConfig.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxRackConfig.FormattingEnabled = true;
            this._comboBoxRackConfig.Items.AddRange(new object[] {
            resources.GetString("_comboBoxRackConfig.Items"),
            resources.GetString("_comboBoxRackConfig.Items1"),
            resources.GetString("_comboBoxRackConfig.Items2")});
            resources.ApplyResources(this._comboBoxRackConfig, "_comboBoxRackConfig");
            this._comboBoxRackConfig.Name = "_comboBoxRackConfig";
            this._comboBoxRackConfig.SelectedIndexChanged += new System.EventHandler(this._comboBoxRackConfig_SelectedIndexChanged);
            // 
            // _radioButtonTwoReader
            // 
            resources.ApplyResources(this._radioButtonTwoReader, "_radioButtonTwoReader");
            this._radioButtonTwoReader.Checked = true;
            this._radioButtonTwoReader.Name = "_radioButtonTwoReader";
            this.helpProvider1.SetShowHelp(this._radioButtonTwoReader, ((bool)(resources.GetObject("_radioButtonTwoReader.ShowHelp"))));
            this._radioButtonTwoReader.TabStop = true;
            this._radioButtonTwoReader.UseVisualStyleBackColor = true;
            // 
            // _radioButtonOneReader
            // 
            resources.ApplyResources(this._radioButtonOneReader, "_radioButtonOneReader");
            this._radioButtonOneReader.Name = "_radioButtonOneReader";
            this.helpProvider1.SetShowHelp(this._radioButtonOneReader, ((bool)(resources.GetObject("_radioButtonOneReader.ShowHelp"))));
            this._radioButtonOneReader.UseVisualStyleBackColor = true;
            this._radioButtonOneReader.CheckedChanged += new System.EventHandler(this.radioButton2_CheckedChanged);
            // 
            // _groupBoxCabinetQty
            // 
            this._groupBoxCabinetQty.Controls.Add(this._comboBoxDummy);
            this._groupBoxCabinetQty.Controls.Add(this._NumericCabinetQty);
            this._groupBoxCabinetQty.Controls.Add(this._LabelNumberOfCabinets);
            resources.ApplyResources(this._groupBoxCabinetQty, "_groupBoxCabinetQty");
            this._groupBoxCabinetQty.Name = "_groupBoxCabinetQty";
            this.helpProvider1.SetShowHelp(this._groupBoxCabinetQty, ((bool)(resources.GetObject("_groupBoxCabinetQty.ShowHelp"))));
            this._groupBoxCabinetQty.TabStop = false;
            // 
            // _comboBoxDummy
            // 
            this._comboBoxDummy.FormattingEnabled = true;
            resources.ApplyResources(this._comboBoxDummy, "_comboBoxDummy");
            this._comboBoxDummy.Name = "_comboBoxDummy";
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
            // _customValidatorRelays
            // 
            this._customValidatorRelays.ControlToValidate = this._ComboBoxBackFirstRelay;
            resources.ApplyResources(this._customValidatorRelays, "_customValidatorRelays");
            this._customValidatorRelays.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorRelays_Validating);
            // 
            // _customValidatorRelayCount
            // 
            this._customValidatorRelayCount.ControlToValidate = this._comboBoxDummy;
            resources.ApplyResources(this._customValidatorRelayCount, "_customValidatorRelayCount");
            this._customValidatorRelayCount.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorRelayCount_Validating);
            // 
            // CabinetRowProperties
            // 
            resources.ApplyResources(this, "$this");
            this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "CabinetRowProperties";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorReader)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorCardholderCardFormat)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorAssetCardFormat)).EndInit();
            this._GroupFrontReaderConfig.ResumeLayout(false);
            this._GroupFrontReaderConfig.PerformLayout();
            this._GroupBackReaderConfig.ResumeLayout(false);
            this._GroupBackReaderConfig.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._NumericCabinetQty)).EndInit();
            this._groupBoxCabinetConfig.ResumeLayout(false);
            this._groupBoxCabinetConfig.PerformLayout();
            this._groupBoxCabinetQty.ResumeLayout(false);
            this._groupBoxCabinetQty.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dsImageReport1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorRelays)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorRelayCount)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Wired to the first-relay label's Click event; does nothing.
        /// </summary>
        private void label1_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Wired to the one-reader radio button; does nothing, as the reset is done by
        /// ConfigRadioButton_CheckedChanged.
        /// </summary>
        private void radioButton2_CheckedChanged(object sender, EventArgs e)
        {

        }

        private void _ComboBoxFrontReader_SelectedIndexChanged(object sender, EventArgs e)
        {
            // A real front choice fills the front relay list with its controller's outputs, minus
            // the back relay choice, and disables the back reader. Clearing the front choice
            // disables and unbinds the front relay list and re-enables the back reader. Errors go
            // to the shared handler and HandlePropertiesDialogError.
            try
            {
                // Stays -1, meaning all panels, when the front has no choice.
                int scpId = -1;
                DataRow usedReader = null;
                if (_ComboBoxFrontReader.SelectedIndex > 0)
                {
                    // Refresh the first relay combobox
                    var drv = (DataRowView)_ComboBoxFrontReader.SelectedItem;
                    usedReader = drv.Row;
                    scpId = Convert.ToInt32(drv.Row.ItemArray[0]);
                    PopulateRelayCombobox(_ComboBoxFrontFirstRelay, scpId, _ComboBoxBackFirstRelay);

                    // Disable back reader, if you select a value on the other reader
                    _ComboBoxBackReader.Enabled = false;
                }
                else
                {
                    // Clear the first relay combobox if nothing is selected
                    if (_ComboBoxFrontFirstRelay.Enabled)
                    {
                        _ComboBoxFrontFirstRelay.Enabled = false;
                        _ComboBoxFrontFirstRelay.DataSource = null;
                    }

                    _ComboBoxBackReader.Enabled = true;
                }
         
                // Change the other reader if single reader is set
                if (_comboBoxRackConfig.SelectedIndex == 0)
                {
                    // Configuration 0 overrides the disable above and rebinds the back list to
                    // readers on the front reader's controller, minus the front reader. For
                    // example, a front reader on scpId 3 leaves only scpId 3's other readers in
                    // the back list.
                    _ComboBoxBackReader.Enabled = true;
                    PopulateReaderCombobox(_ComboBoxBackReader, scpId, usedReader);
                }

                // Runs last because the cabinet lists depend on which reader comboboxes ended up
                // enabled and chosen.
                PopulateCabinetList();
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }

        private void _ComboBoxBackReader_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Mirror of the front reader handler with the sides swapped: -1 means all panels
                // when the back has no choice.
                int scpId = -1;
                DataRow usedReader = null;

                if (_ComboBoxBackReader.SelectedIndex > 0)
                {
                    // Refresh the first relay combobox
                    var drv = (DataRowView)_ComboBoxBackReader.SelectedItem;
                    usedReader = drv.Row;
                    scpId = Convert.ToInt32(drv.Row.ItemArray[0]);
                    // Fills the back relay list from the back reader's controller, minus the front
                    // relay choice, then locks the front reader.
                    PopulateRelayCombobox(_ComboBoxBackFirstRelay, scpId, _ComboBoxFrontFirstRelay);

                    _ComboBoxFrontReader.Enabled = false;
                }
                else
                {
                    // Clear the first relay combobox if nothing is selected
                    if (_ComboBoxBackFirstRelay.Enabled)
                    {
                        _ComboBoxBackFirstRelay.Enabled = false;
                        _ComboBoxBackFirstRelay.DataSource = null;
                    }

                    _ComboBoxFrontReader.Enabled = true;
                }

                // Change the other reader if single reader is set
                if (_comboBoxRackConfig.SelectedIndex == 0)
                {
                    // In configuration 0 the front list is re-enabled and rebound to the back
                    // reader's controller, minus the back reader.
                    _ComboBoxFrontReader.Enabled = true;
                    PopulateReaderCombobox(_ComboBoxFrontReader, scpId, usedReader);
                }

                PopulateCabinetList();
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }

        /// <summary>
        /// A new front relay changes what the back relay list must exclude, so when that list is
        /// enabled it is rebound from the back reader's selected row, which must therefore hold a
        /// DataRowView.
        /// </summary>
        private void _ComboBoxFrontFirstRelay_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Refresh the back reader list
            if (_ComboBoxBackFirstRelay.Enabled)
            {
                var drv = (DataRowView)_ComboBoxBackReader.SelectedItem;
                int scpId = Convert.ToInt32(drv.Row.ItemArray[0]);
                PopulateRelayCombobox(_ComboBoxBackFirstRelay, scpId, _ComboBoxFrontFirstRelay);
            }

            PopulateCabinetList();
        }

        /// <summary>
        /// Mirror of the front relay handler: when the front relay list is enabled, it is rebound
        /// from the front reader's row without the new back choice.
        /// </summary>
        private void _ComboBoxBackFirstRelay_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Refresh the back reader list
            if (_ComboBoxFrontFirstRelay.Enabled)
            {
                var drv = (DataRowView)_ComboBoxFrontReader.SelectedItem;
                int scpId = Convert.ToInt32(drv.Row.ItemArray[0]);
                PopulateRelayCombobox(_ComboBoxFrontFirstRelay, scpId, _ComboBoxBackFirstRelay);
            }

            PopulateCabinetList();
        }

        /// <summary>
        /// Entry text includes the name, so every edit rebuilds the cabinet lists.
        /// </summary>
        private void _TextBoxName_TextChanged(object sender, EventArgs e)
        {
            PopulateCabinetList();
        }

        /// <summary>
        /// The list length follows the quantity, capped at 128.
        /// </summary>
        private void _NumericCabinetQty_ValueChanged(object sender, EventArgs e)
        {
            PopulateCabinetList();
        }

        // Respond to changes in radio button selection
        // Reset all the points that were previously set in both the front and the back
        private void ConfigRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            // Resets everything when the reader count changes. Both reader lists go to index 0 and
            // are rebound to all panels, both relay lists are emptied and disabled, and the
            // quantity returns to 1. Setting SelectedIndex first fires the reader handlers when
            // the index actually changes, which can unbind the relay lists before they are cleared
            // here.
            _ComboBoxFrontReader.SelectedIndex = 0;
            _ComboBoxBackReader.SelectedIndex = 0;
            PopulateReaderCombobox(_ComboBoxFrontReader, -1);
            PopulateReaderCombobox(_ComboBoxBackReader, -1);
            _ComboBoxFrontFirstRelay.Items.Clear();
            _ComboBoxFrontFirstRelay.Enabled = false;
            _ComboBoxBackFirstRelay.Items.Clear();
            _ComboBoxBackFirstRelay.Enabled = false;
            // Fires _NumericCabinetQty_ValueChanged only when the value was not already 1, so the
            // cabinet lists may be rebuilt twice.
            _NumericCabinetQty.Value = 1;
            PopulateCabinetList();
        }

        /// <summary>
        /// Always passes, so this validator never blocks OK.
        /// </summary>
        private void _customValidatorRelays_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            e.Valid = true;
        }

        private void _customValidatorRelayCount_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            // Connects the relay-count check to form validation; HandleOkEvent also calls
            // ValidateCabinetCount directly before validating.
            e.Valid = ValidateCabinetCount();
        }

        private void _comboBoxRackConfig_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Same reset as the radio buttons. The back reader is disabled only after both lists
            // are rebound, because PopulateReaderCombobox does not change Enabled.
            _ComboBoxFrontReader.SelectedIndex = 0;
            _ComboBoxBackReader.SelectedIndex = 0;
            PopulateReaderCombobox(_ComboBoxFrontReader, -1);
            PopulateReaderCombobox(_ComboBoxBackReader, -1);

            // Configuration 2 leaves only the front side usable, which matches
            // CheckAvailableRelays and SaveValuesToParentRow using just the front relay for it.
            if (_comboBoxRackConfig.SelectedIndex == 2)
            {
                // Only load the front reader combobox
                _ComboBoxBackReader.Enabled = false;
            }

            _ComboBoxFrontFirstRelay.Items.Clear();
            _ComboBoxFrontFirstRelay.Enabled = false;
            _ComboBoxBackFirstRelay.Items.Clear();
            _ComboBoxBackFirstRelay.Enabled = false;
            _NumericCabinetQty.Value = 1;
            PopulateCabinetList();
        }
    }
}
