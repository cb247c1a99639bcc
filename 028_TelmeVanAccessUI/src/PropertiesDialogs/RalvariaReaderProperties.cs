/*
 * Edits a Ralvaria reader and keeps an optional paired reader in step with it. The constructor
 * reads the primary reader and, for configurations 11 and 12, loads its paired reader.
 * LoadControls then fills the dialog from both readers. The configuration combo's
 * SelectedIndexChanged handler shows or hides the paired and area groups and can prefill a paired
 * name. On OK, HandleOkEvent validates and then calls GetControls, which writes the edits back.
 * Depending on the chosen mode, GetControls creates, updates or deletes the paired reader, with
 * each reader's In and To areas set as the mirror of the other's.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Common.Security;
using TelmeVan.Common;
using TelmeVan.CustomValidation;
using TelmeVan.AccessUI.Security;

namespace TelmeVan.AccessUI.PropertiesDialogs
{
    /// <summary>
    /// Ralvaria Reader Dialog
    /// </summary>
    public partial class RalvariaReaderProperties : PropertiesBase
    {
        /// <summary>
        /// Reader passed to the constructor; LoadControls reads it, and GetControls writes the
        /// edited name, description, configuration and areas back to it.
        /// </summary>
        RalvariaReader _primaryRalvariaReader;

        /// <summary>
        /// Stays null unless a paired reader was loaded in the constructor or GetControls, or
        /// created there through the parent collection's AddChild; GetControls only updates it when
        /// it is non-null.
        /// </summary>
        RalvariaReader _pairedRalvariaReader;

        /// <summary>
        /// Ralvaria Reader Dialog Constructor
        /// </summary>
        /// <param name="ralvariaReader">ralvariaReader</param>
        public RalvariaReaderProperties(RalvariaReader ralvariaReader)
            : base(ralvariaReader)
        {
            // Must run before the primary reader is read, because LoadControls and the event
            // handlers depend on the designer-built controls.
            InitializeComponent();

            this._primaryRalvariaReader = ralvariaReader;
            // Refreshes the reader so the configuration and paired ID checked next come from its
            // stored state.
            this._primaryRalvariaReader.Read();

            // Only configurations 11 and 12 have a partner; a PairedAcrId of -1 means no partner
            // is linked, so the field stays null.
            if (this._primaryRalvariaReader.ReaderConfigurationId == 11 || this._primaryRalvariaReader.ReaderConfigurationId == 12)
            {
                // Get the paired reader (it has a re-directing constructor on the child's read method)
                if (this._primaryRalvariaReader.PairedAcrId != -1)
                {
                    this._pairedRalvariaReader = new RalvariaReader(this._primaryRalvariaReader.PairedAcrId, _primaryRalvariaReader.Parent);
                }
            }
        }

        /// <summary>
        /// Ralvaria Reader Dialog constructor for use with editors
        /// </summary>
        /// <param name="ralvariaReader">ralvariaReader</param>
        /// <param name="isEditMode">isEditMode</param>
        public RalvariaReaderProperties(RalvariaReader ralvariaReader, bool isEditMode)
            : base(ralvariaReader)
        {
            // Same setup as the other constructor, but it also records the edit-mode flag the base
            // dialog receives.
            InitializeComponent();

            IsEditMode = isEditMode;

            this._primaryRalvariaReader = ralvariaReader;
            this._primaryRalvariaReader.Read();

            if (this._primaryRalvariaReader.ReaderConfigurationId == 11 || this._primaryRalvariaReader.ReaderConfigurationId == 12)
            {
                // Get the paired reader (it has a re-directing constructor on the child's read method)
                if (this._primaryRalvariaReader.PairedAcrId != -1)
                {
                    this._pairedRalvariaReader = new RalvariaReader(this._primaryRalvariaReader.PairedAcrId, _primaryRalvariaReader.Parent);
                }
            }
        }

        /// <summary>
        /// Load custom stuff into our controls
        /// </summary>
        protected override void LoadControls()
        {
            // Appends the node ID to the hidden label's design-time text, so each call adds the ID
            // again.
            this._labelMusterStationIndex.Text += _primaryRalvariaReader.Node_ID.ToString();

            // A paired reader was loaded only for configurations 11 and 12, so this block fills
            // the paired group just for those modes.
            if (this._pairedRalvariaReader != null)
            {
                // A user who cannot view the paired reader sees a message and the dialog closes,
                // and the early return skips area loading and mode selection.
                if (!GroupSecurity.UserHasObjectPermission(this._pairedRalvariaReader.Node_ID, typeof(RalvariaReader).FullName, AccessPermissionType.View))
                {
                    DisplayViewPermissionError();
                    return;
                }

                this._textBoxPairedReaderName.Text = _pairedRalvariaReader.Name;
                this._textBoxPairedReaderDesc.Text = _pairedRalvariaReader.Description;

                // The name of an existing paired reader can be read here but not edited.
                _textBoxPairedReaderName.Enabled = false;
            }

            // Each combo looks up the area list separately and preselects the reader's stored
            // area, where -1 means no stored area.
            PopulateAreaComboBox(_comboBoxAreaIn, _primaryRalvariaReader.AntiPassbackAreaInId);
            PopulateAreaComboBox(_comboBoxAreaTo, _primaryRalvariaReader.AntiPassbackAreaToId);

            // Maps stored configurations to combo indexes: 0 and 10 give index 0, 11 gives 1 and
            // 12 gives 2. For any other value the selection is left as it is.
            switch (_primaryRalvariaReader.ReaderConfigurationId)
            {
                case 0:
                case 10:
                    {
                        _groupBoxPairedReaderConfig.Visible = false;
                        _groupBoxAreas.Visible = false;
                        _comboBoxPrimaryReaderConfig.SelectedIndex = 0;

                        // When the parent collection already holds MaxIndex readers, the mode
                        // combo is locked, because a paired mode would add another child in
                        // GetControls.
                        if (this._primaryRalvariaReader.Parent != null && ((RalvariaReaderCollection)this._primaryRalvariaReader.Parent).ToList().Count == ((RalvariaReaderCollection)this._primaryRalvariaReader.Parent).MaxIndex)
                        {
                            _comboBoxPrimaryReaderConfig.Enabled = false;
                        }

                        break;
                    }
                case 11:
                    _comboBoxPrimaryReaderConfig.SelectedIndex = 1;
                    break;
                case 12:
                    _comboBoxPrimaryReaderConfig.SelectedIndex = 2;
                    break;
            }
        }

        /// <summary>
        /// Get custom stuff from our controls
        /// </summary>
        protected override void GetControls()
        {
            int originalReaderConfiguration;
            // Keeps the original values so the controls' text can be rolled back if the user
            // declines the confirmation or lacks delete permission.
            string originalName = this._primaryRalvariaReader.Name;
            string originalDescription = this._primaryRalvariaReader.Description;

            this._primaryRalvariaReader.Name = _TextBoxName.Text;
            this._primaryRalvariaReader.Description = _TextBoxDescription.Text;

            // Fetched once and shared by both GetNextAvailableReader calls below.
            DataSet allReaders = Lookup.GetAvailablePoints(this._primaryRalvariaReader.ScpId, 2, -1, false, false, false);

            // A ReaderId of -1 marks a reader without a port, so it takes the next free one.
            if (_primaryRalvariaReader.ReaderId == -1)
            {
                _primaryRalvariaReader.ReaderId = GetNextAvailableReader(allReaders);
            }

            switch (_comboBoxPrimaryReaderConfig.SelectedIndex)
            {
                // Display only config (Mustering - Reader 1)
                case 0:
                    // Saved before overwriting, so a rollback can restore the configuration along
                    // with the name and description.
                    originalReaderConfiguration = this._primaryRalvariaReader.ReaderConfigurationId;

                    this._primaryRalvariaReader.ReaderConfigurationId = 10;

                    // Switching back to the single-reader mode while a partner exists means the
                    // partner is deleted, so the user is asked to confirm first.
                    if (this._primaryRalvariaReader.PairedAcrId != -1)
                    {
                        var result = MessageBox.Show(ResUI.RalvariaReaderProperties_Delete_paired_warning, ResUI.Are_you_sure_, MessageBoxButtons.YesNo, MessageBoxIcon.Warning);

                        if (result == DialogResult.No)
                        {
                            this._primaryRalvariaReader.Name = originalName;
                            this._primaryRalvariaReader.Description = originalDescription;
                            this._primaryRalvariaReader.ReaderConfigurationId = originalReaderConfiguration;
                            return;
                        }

                        // The constructor loads the partner only for configurations 11 and 12, so
                        // it is fetched here if that did not happen.
                        if (this._pairedRalvariaReader == null)
                        {
                            this._pairedRalvariaReader = new RalvariaReader(this._primaryRalvariaReader.PairedAcrId, _primaryRalvariaReader.Parent);
                        }

                        // You must have delete permission on the paired reader
                        if (!GroupSecurity.UserHasObjectPermission(this._pairedRalvariaReader.Node_ID, typeof(RalvariaReader).FullName, AccessPermissionType.Delete))
                        {
                            this._primaryRalvariaReader.Name = originalName;
                            this._primaryRalvariaReader.Description = originalDescription;
                            this._primaryRalvariaReader.ReaderConfigurationId = originalReaderConfiguration;
                            DisplayDeletePermissionError();
                            return;
                        }

                        // Takes the partner out of the in-memory collection, matched by Node_ID,
                        // before deleting it from storage.
                        if (this._primaryRalvariaReader.Parent != null)
                        {
                            RalvariaReaderCollection parent = (RalvariaReaderCollection)this._primaryRalvariaReader.Parent;
                            parent.RemoveChild(parent.Cast<RalvariaReader>().FirstOrDefault(s => s.Node_ID == this._pairedRalvariaReader.Node_ID));
                        }

                        this._pairedRalvariaReader.Delete();

                        // Clears the link and both areas, because a single reader keeps no
                        // anti-passback areas.
                        this._primaryRalvariaReader.PairedAcrId = -1;
                        this._primaryRalvariaReader.AntiPassbackAreaInId = -1;
                        this._primaryRalvariaReader.AntiPassbackAreaToId = -1;
                    }

                    break;
                // Entry Reader + Muster and Verification (Reader 2)
                case 1:
                    this._primaryRalvariaReader.ReaderConfigurationId = 11;
                    break;
                // Exit Reader + Muster and Verification (Reader 3)
                case 2:
                    this._primaryRalvariaReader.ReaderConfigurationId = 12;
                    break;
            }

            // Applies to both paired modes, whether the mode was just chosen or kept unchanged.
            if (this._primaryRalvariaReader.ReaderConfigurationId == 11 || this._primaryRalvariaReader.ReaderConfigurationId == 12)
            {
                // SelectedValue holds the AccessArea_ID, because PopulateAreaComboBox binds that
                // column as ValueMember.
                this._primaryRalvariaReader.AntiPassbackAreaInId = (int)_comboBoxAreaIn.SelectedValue;
                this._primaryRalvariaReader.AntiPassbackAreaToId = (int)_comboBoxAreaTo.SelectedValue;

                // Save the secondary reader
                if (this._primaryRalvariaReader.PairedAcrId == -1 &&
                    this._primaryRalvariaReader.Parent != null)
                {
                    RalvariaReaderCollection parent = (RalvariaReaderCollection)this._primaryRalvariaReader.Parent;
                    this._pairedRalvariaReader = (RalvariaReader)parent.AddChild();
                    this._pairedRalvariaReader.Name = _textBoxPairedReaderName.Text;
                    this._pairedRalvariaReader.Description = _textBoxPairedReaderDesc.Text;
                    // Passes the primary's port so the partner gets a different one; see
                    // GetNextAvailableReader.
                    this._pairedRalvariaReader.ReaderId = GetNextAvailableReader(allReaders, this._primaryRalvariaReader.ReaderId);
                    // The partner's areas mirror the primary's: for example, a primary with In=3
                    // and To=7 gives a partner with In=7 and To=3.
                    this._pairedRalvariaReader.AntiPassbackAreaInId = this._primaryRalvariaReader.AntiPassbackAreaToId;
                    this._pairedRalvariaReader.AntiPassbackAreaToId = this._primaryRalvariaReader.AntiPassbackAreaInId;
                    this._pairedRalvariaReader.PairedAcrId = this._primaryRalvariaReader.Node_ID;

                    // The partner takes the opposite paired mode: 11 becomes 12 and 12 becomes 11.
                    switch (this._primaryRalvariaReader.ReaderConfigurationId)
                    {
                        case 11:
                            this._pairedRalvariaReader.ReaderConfigurationId = 12;
                            break;
                        case 12:
                            this._pairedRalvariaReader.ReaderConfigurationId = 11;
                            break;
                    }

                    this._pairedRalvariaReader.Update();
                    // PairedAcrId is read from the partner only after Update, which completes the
                    // link in both directions.
                    this._primaryRalvariaReader.PairedAcrId = this._pairedRalvariaReader.Node_ID;
                }
                else if (this._pairedRalvariaReader != null) // Update the secondary reader
                {
                    this._pairedRalvariaReader.Name = _textBoxPairedReaderName.Text;
                    this._pairedRalvariaReader.Description = _textBoxPairedReaderDesc.Text;
                    // Swaps the combos directly, which gives the same mirroring as the create
                    // branch.
                    this._pairedRalvariaReader.AntiPassbackAreaInId = (int)_comboBoxAreaTo.SelectedValue;
                    this._pairedRalvariaReader.AntiPassbackAreaToId = (int)_comboBoxAreaIn.SelectedValue;

                    switch (this._primaryRalvariaReader.ReaderConfigurationId)
                    {
                        case 11:
                            this._pairedRalvariaReader.ReaderConfigurationId = 12;
                            break;
                        case 12:
                            this._pairedRalvariaReader.ReaderConfigurationId = 11;
                            break;
                    }

                    this._pairedRalvariaReader.Update();
                }
            }
        }

        /// <summary>
        /// Main HandOkEvent entry point
        /// </summary>
        protected override void HandleOkEvent()
        {
            this.Cursor = Cursors.WaitCursor;
            try
            {
                // A true result skips validation and saving and sets the dialog result to Yes.
                bool emptySerialSpeedFound = _primaryRalvariaReader.DataChangedDialog();

                if (emptySerialSpeedFound == false)
                {
                    _FormValidator.Validate();

                    // SaveSecurity runs before GetControls, so the security information is saved
                    // before the reader edits are written back.
                    if (_FormValidator.IsValid)
                    {
                        // Save the security information for this object's properties transaction
                        SaveSecurity();

                        GetControls();
                    }
                    else
                    {
                        SelectTabInError();
                        // Setting DialogResult to None keeps the modal dialog open so the user can
                        // correct the reported tab.
                        DialogResult = DialogResult.None;
                    }
                }
                else
                {
                    DialogResult = DialogResult.Yes;
                }
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Get the next available ralvaria reader assuming that one or both
        /// ends of the ACU do not have a ralvaria reader on it.
        /// </summary>
        /// <param name="allReaders">All available readers on the ACU</param>
        /// <param name="primaryReaderPort">The base reader port number.</param>
        /// <returns>The next available ralvaria reader port</returns>
        private static int GetNextAvailableReader(DataSet allReaders, int primaryReaderPort = -1)
        {
            // The miniMX will typically have 2 ports, disregard loc 0
            if (allReaders.Tables[0].Rows.Count > 1)
            {
                // Removes the first row from the caller's table in place, so every call on the
                // same DataSet drops one more row. A table with one row or none returns -1 and is
                // left as it is.
                allReaders.Tables[0].Rows.RemoveAt(0);
            }
            else
            {
                // All readers have already been used
                return -1;
            }

            // The miniMx will typically have 2 ports, this is a special case. The primary reader has reader 1 so the paired reader will have reader 2.
            var nextAvailableReader = allReaders.Tables[0].Rows.Cast<DataRow>().FirstOrDefault(s => (int)s["Reader_ID"] != primaryReaderPort);

            if (nextAvailableReader != null)
            {
                return (int)nextAvailableReader["Reader_ID"];
            }

            // All readers have already been used
            return -1;
        }

        /// <summary>
        /// Populate the area combo box with areas that the user has view permission on
        /// </summary>
        /// <param name="comboBox">The combo box</param>
        /// <param name="selectedAreaId">The area in/area to door view model property</param>
        private static void PopulateAreaComboBox(ComboBox comboBox, int selectedAreaId)
        {
            // The area list is filtered by the user's permissions on the AccessArea type before it
            // is bound.
            DataSet dsAreas = Lookup.GetAccessAreas();

            DataView dv = SecurityPermissionHelper.CreateFilteredView(dsAreas.Tables[0], "AccessArea_ID", typeof(AccessArea).ToString());

            comboBox.DisplayMember = "Name";
            comboBox.ValueMember = "AccessArea_ID";
            // DisplayMember and ValueMember are set before DataSource so the binding uses them
            // from the start.
            comboBox.DataSource = dv;

            //Select the current area, if it exists
            if (comboBox.Items.Count > 0 && selectedAreaId != -1)
            {
                foreach (DataRowView drv in comboBox.Items)
                {
                    // Walks the bound rows for a matching ID. If nothing matches, the binding's
                    // default selection stays.
                    if (Convert.ToInt16(drv["AccessArea_ID"]) == selectedAreaId)
                    {
                        comboBox.SelectedItem = drv;
                        break;
                    }
                }
            }
        }

        private void DisplayViewPermissionError()
        {
            MessageBox.Show(ResUI.RalvariaReaderProperties_DisplayPermissionError_You_do_not_have_permission_to_view_one_or_more_points_on_this_Ralvaria_Reader, ResUI.Permission_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            // Closes the dialog after the message; callers still have to return, because Close
            // does not stop the code that follows.
            this.Close();
        }

        private void DisplayDeletePermissionError()
        {
            MessageBox.Show(ResUI.RalvariaReaderProperties_DisplayDeletePermissionError_You_do_not_have_permission_to_delete_the_paired_Ralvaria_Reader_associated_with_this_Ralvaria_Reader, ResUI.Permission_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            this.Close();
        }

        private void _comboBoxPrimaryReaderConfig_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Index 0 is the single-reader mode, so the paired and area groups are hidden, and the
            // validators skip them while hidden.
            if (_comboBoxPrimaryReaderConfig.SelectedIndex == 0)
            {
                _groupBoxPairedReaderConfig.Visible = false;
                _groupBoxAreas.Visible = false;
                return;
            }

            _groupBoxPairedReaderConfig.Visible = true;
            _groupBoxAreas.Visible = true;

            // Suggests a name only for a new partner whose name box is still empty, so typed text
            // and existing partners are left alone.
            if (this._pairedRalvariaReader == null &&
                this._textBoxPairedReaderName.Text == string.Empty &&
                this._primaryRalvariaReader.Parent != null)
            {
                var parent = ((RalvariaReaderCollection)this._primaryRalvariaReader.Parent);
                string parentName = parent.ChildName;
                int nextNodeId = AccessCommonLookup.FindNextSmallintDatabaseID("AccessControlReader", "ACR_ID");

                // Example: a ChildName of "Reader" and a next ID of 42 give "Reader(ID: 42)".
                this._textBoxPairedReaderName.Text = string.Format("{0}{1}{2}{3}", parentName, "(ID: ", nextNodeId, ")");
                this._textBoxPairedReaderDesc.Text = TelmeVan.Access.Common.ResUI.Description_for_ + parentName;
            }
        }

        private void _customValidatorAreas_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                // Starts as valid, so a hidden group or a case that passes the checks leaves the
                // form valid.
                e.Valid = true;

                // If the groupbox is not visible do not perform the validation
                if (!_groupBoxAreas.Visible)
                {
                    return;
                }

                // A combo with nothing selected counts as -1, so if neither combo has a selection
                // the two values match and validation fails.
                int areaInId = -1;
                int areaToId = -1;

                if (_comboBoxAreaIn.SelectedIndex != -1)
                {
                    DataRowView dataRowView = (DataRowView)_comboBoxAreaIn.SelectedItem;
                    areaInId = (int)dataRowView["AccessArea_ID"];
                }

                if (_comboBoxAreaTo.SelectedIndex != -1)
                {
                    DataRowView dataRowView = (DataRowView)_comboBoxAreaTo.SelectedItem;
                    areaToId = (int)dataRowView["AccessArea_ID"];
                }

                // Area In and Area To are the same
                if (areaInId == areaToId)
                {
                    e.Valid = false;
                    this._customValidatorAreas.ErrorMessage = ResConstants.ValidateDoorApbAreaSameSelection;
                }
            }
            catch (Exception ex)
            {
                // Any exception is passed to the application handler and the dialog's validation
                // error handling instead of reaching the caller.
                AppContext.One.ExHandler.Handle(ex);
                this.HandleValidationDialogError();
            }
        }

        private void _customPairedReaderName_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;

                // If the groupbox is not visible do not perform the validation
                if (!_groupBoxPairedReaderConfig.Visible)
                {
                    return;
                }

                // Only an empty string fails; a name made of spaces passes.
                if (this._textBoxPairedReaderName.Text == string.Empty)
                {
                    e.Valid = false;
                    this._customValidatorAreas.ErrorMessage = ResConstants.ValidateScpPollDelay;
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                this.HandleValidationDialogError();
            }
        }
    }
}
