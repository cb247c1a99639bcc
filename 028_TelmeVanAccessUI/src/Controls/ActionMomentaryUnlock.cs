/*
 * A momentary-unlock command panel that collects a strike time, a held-open time, a pre-alarm time
 * and, for elevators, a floor. One of the InitializeControl overloads or
 * InitializeControlForElevatorGroup fills the floor combo, either from a lookup DataTable or from
 * a list of ElevatorGroupFloor objects, and hides the fields that don't apply. A use-defaults
 * check box writes 0 into every box, selects the first floor and disables them; while it is
 * checked, every getter returns 0 without reading the boxes. ValidateValues should pass before the
 * time getters are read, since they parse the box text directly.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using TelmeVan.Common.MultiLang;
using TelmeVan.Extensions;
using TelmeVan.Access.Common.Helper;
using TelmeVan.LookupTables;

namespace TelmeVan.AccessUI.Controls
{
    public partial class ActionMomentaryUnlock : ActionControlBase
    {
        /// <summary>
        /// Value returned by every getter, and written into every box, while use defaults is
        /// checked.
        /// </summary>
        public const Int32 DEFAULT_VALUE = 0;

        #region Properties
        /// <summary>
        /// Changing Checked raises CheckedChanged, so setting this also fills and disables or
        /// re-enables the fields.
        /// </summary>
        public Boolean UseDefaults
        {
            get
            {
                return this._CheckBoxUseDefaults.Checked;
            }

            set
            {
                this._CheckBoxUseDefaults.Checked = value;
            }
        }

        public Int16 StrikeTime
        {
            get
            {
                // Checked means the box is ignored and 0 is returned, so the read cannot fail on
                // the box's text.
                if (this._CheckBoxUseDefaults.Checked)
                {
                    return ActionMomentaryUnlock.DEFAULT_VALUE;
                }
                // A value within the validator's range of 0 to 255 fits Int16; empty text makes
                // Convert.ToInt16 throw.
                return Convert.ToInt16(this._MaskedTextBoxStrikeTime.Text);
            }

            set
            {
                // While checked, the passed value is dropped and 0 is written, so the box matches
                // what the getter returns.
                if (this._CheckBoxUseDefaults.Checked)
                {
                    this._MaskedTextBoxStrikeTime.Text =
                        ActionMomentaryUnlock.DEFAULT_VALUE.ToString().Trim();
                }
                else
                {
                    this._MaskedTextBoxStrikeTime.Text = value.ToString().Trim();
                }
            }
        }

        public Int16 HeldOpenTime
        {
            get
            {
                if (this._CheckBoxUseDefaults.Checked)
                {
                    return ActionMomentaryUnlock.DEFAULT_VALUE;
                }
                // The validator's upper limit of 32767 is Int16.MaxValue, so any value it accepts
                // converts without overflow.
                return Convert.ToInt16(this._MaskedTextBoxHeldOpen.Text);
            }

            set
            {
                if (this._CheckBoxUseDefaults.Checked)
                {
                    this._MaskedTextBoxHeldOpen.Text =
                        ActionMomentaryUnlock.DEFAULT_VALUE.ToString().Trim();
                }
                else
                {
                    this._MaskedTextBoxHeldOpen.Text = value.ToString().Trim();
                }
            }
        }

        public Int16 HeldOpenPreAlarmTime
        {
            get
            {
                if (this._CheckBoxUseDefaults.Checked)
                {
                    return ActionMomentaryUnlock.DEFAULT_VALUE;
                }
                return Convert.ToInt16(this._MaskedTextBoxPreAlarm.Text);
            }

            set
            {
                if (this._CheckBoxUseDefaults.Checked)
                {
                    this._MaskedTextBoxPreAlarm.Text =
                        ActionMomentaryUnlock.DEFAULT_VALUE.ToString().Trim();
                }
                else
                {
                    this._MaskedTextBoxPreAlarm.Text = value.ToString().Trim();
                }
            }
        }

        public Int16 FloorNumber
        {
            get
            {
                if (this._CheckBoxUseDefaults.Checked)
                {
                    // Defaults report floor 0, matching the first item that the check box selects.
                    return 0;
                }
                // Gives the item's position in the combo, not its bound value, and -1 when nothing
                // is selected.
                return Convert.ToInt16(this._ComboBoxFloors.SelectedIndex);
            }
            set
            {
                // With an empty combo, setting does nothing.
                if (this._ComboBoxFloors.Items.Count > 0)
                {
                    if (this._CheckBoxUseDefaults.Checked)
                    {
                        this._ComboBoxFloors.SelectedIndex = 0;
                    }
                    else
                    {
                        try
                        {
                            // An index past the end makes SelectedIndex throw, and the first floor
                            // is selected instead; e.g. 7 on a five-item list selects index 0.
                            this._ComboBoxFloors.SelectedIndex = value;
                        }
                        catch
                        {
                            this._ComboBoxFloors.SelectedIndex = 0;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// AssociatedOutput and SingleFloor selections give one entry. Any other floor type expands
        /// to every SingleFloor item. No selection gives an empty list. A selection that is not an
        /// ElevatorGroupFloor, such as a DataRowView, also gives an empty list.
        /// </summary>
        public List<ElevatorGroupFloor> ElevatorFloors
        {
            get
            {
                List<ElevatorGroupFloor> floors = new List<ElevatorGroupFloor>();
                if (this._ComboBoxFloors.SelectedItem is ElevatorGroupFloor)
                {
                    ElevatorGroupFloor elevatorOutput = (ElevatorGroupFloor)this._ComboBoxFloors.SelectedItem;
                    if (elevatorOutput.FloorCommand == ElevatorGroupFloor.FloorType.AssociatedOutput
                        || elevatorOutput.FloorCommand == ElevatorGroupFloor.FloorType.SingleFloor)
                    {
                        floors.Add(elevatorOutput);
                    }
                    else
                    {
                        //Grab all
                        foreach (var rowView in this._ComboBoxFloors.Items)
                        {
                            if (rowView is ElevatorGroupFloor)
                            {
                                if (((ElevatorGroupFloor)rowView).FloorCommand == ElevatorGroupFloor.FloorType.SingleFloor)
                                {
                                    floors.Add((ElevatorGroupFloor)rowView);
                                }
                            }
                        }
                    }

                }
                return floors;
            }
        }
        #endregion // Properties

        #region Constructor
        public ActionMomentaryUnlock()
        {
            this.InitializeComponent();
        }
        #endregion

        #region Public Interface
        [Localizable(false)]
        public void InitializeControl(Int32 nAccessControlReaderID)
        {
            try
            {
                Boolean floorsExist = false;

                DataTable dtFloors = Lookup.GetDataTableLookup("ID_ElevatorFloorsLookup",
                    "@ACR_ID", (Int16)nAccessControlReaderID);

                if (dtFloors != null)
                {
                    // Unbinding first means a table of one row or fewer leaves the combo empty
                    // rather than holding earlier floors; a null table skips this block, so any
                    // old binding stays, though the combo is hidden.
                    this._ComboBoxFloors.DataSource = null;
                    // A single row does not count as floors to choose from, so the floor field
                    // stays hidden; two or more rows show it.
                    if (dtFloors.Rows.Count > 1)
                    {
                        this._ComboBoxFloors.DisplayMember = "Name";
                        this._ComboBoxFloors.ValueMember = "Output_ID";
                        this._ComboBoxFloors.DataSource = dtFloors.DefaultView;

                        floorsExist = true;
                    }
                }

                this._LabelFloorNumber.Visible = floorsExist;
                this._ComboBoxFloors.Visible = floorsExist;
            }
            catch (Exception ex)
            {
                // On failure the error is only written to the trace, and the field visibility
                // stays as earlier calls left it.
                ex.WriteToTrace();
            }
        }

        //initializer for Elevator OBJs
        public void InitializeControl(Int32 acrId, Boolean isElevator)
        {

            //checking if 2.0 elevator or Centiq.
            if (isElevator)
            {
                // These boxes are hidden, but ValidateValues still checks them, so they must hold
                // text their validators accept.
                this._LabelPreAlarm.Visible = false;
                this._MaskedTextBoxPreAlarm.Visible = false;
                this._LabelHeldOpen.Visible = false;
                this._MaskedTextBoxHeldOpen.Visible = false;

                DataSet ds = Lookup.GetElevatorFloors(acrId);

                this._ComboBoxFloors.DisplayMember = "Name";
                this._ComboBoxFloors.ValueMember = "Output_ID";
                // Only the first table of the returned set is bound, so the items become
                // DataRowView objects, which the tooltip handler reads for a Description column.
                this._ComboBoxFloors.DataSource = ds.Tables[0].DefaultView;
            }
            else
            { // Centiq, hide elevator floor
                this._LabelFloorNumber.Visible = false;
                this._ComboBoxFloors.Visible = false;
            }
        }

        /// <summary>
        /// Lists an elevator group's floors, the first item standing for all of them, so that
        /// ElevatorFloors gives the floors to unlock. An elevator's unlock has no held-open times.
        /// </summary>
        [Localizable(false)]
        public void InitializeControlForElevatorGroup(List<ElevatorGroupFloor> floors)
        {
            this._LabelPreAlarm.Visible = false;
            this._MaskedTextBoxPreAlarm.Visible = false;
            this._LabelHeldOpen.Visible = false;
            this._MaskedTextBoxHeldOpen.Visible = false;

            // These are ElevatorGroupFloor property names, so the items stay ElevatorGroupFloor
            // objects that ElevatorFloors and the tooltip handler test for.
            this._ComboBoxFloors.DisplayMember = "OutputPointName";
            this._ComboBoxFloors.ValueMember = "OutputPointId";
            this._ComboBoxFloors.DataSource = floors;
        }

        public override Boolean ValidateValues()
        {
            Boolean bRetVal = true;

            // Every validator runs before any result is combined, so each is evaluated even after
            // an earlier one fails; all three boxes are checked, whether visible or not.
            this._RequiredFieldValidatorStrikeTime.Validate();
            this._RangeValidatorStrikeTime.Validate();
            this._RequiredFieldValidatorHeldOpen.Validate();
            this._RangeValidatorHeldOpen.Validate();
            this._RequiredFieldValidatorPreAlarm.Validate();
            this._RangeValidatorPreAlarm.Validate();
            bRetVal &= this._RequiredFieldValidatorStrikeTime.IsValid;
            bRetVal &= this._RangeValidatorStrikeTime.IsValid;
            bRetVal &= this._RequiredFieldValidatorHeldOpen.IsValid;
            bRetVal &= this._RangeValidatorHeldOpen.IsValid;
            bRetVal &= this._RequiredFieldValidatorPreAlarm.IsValid;
            bRetVal &= this._RangeValidatorPreAlarm.IsValid;
            return bRetVal;
        }
        #endregion // Public Interface

        #region Event Handlers

        private void _CheckBoxUseDefaults_CheckedChanged(object sender, EventArgs e)
        {
            if (this._CheckBoxUseDefaults.Checked)
            {
                // Zero is written before the boxes are disabled, so the locked boxes hold text
                // that meets the required and 0-based range rules.
                this._MaskedTextBoxHeldOpen.Text = ActionMomentaryUnlock.DEFAULT_VALUE.ToString();
                this._MaskedTextBoxPreAlarm.Text = ActionMomentaryUnlock.DEFAULT_VALUE.ToString();
                this._MaskedTextBoxStrikeTime.Text = ActionMomentaryUnlock.DEFAULT_VALUE.ToString();

                if (this._ComboBoxFloors.Items.Count > 0)
                {
                    this._ComboBoxFloors.SelectedIndex = 0;
                }

                this._MaskedTextBoxHeldOpen.Enabled = false;
                this._MaskedTextBoxPreAlarm.Enabled = false;
                this._MaskedTextBoxStrikeTime.Enabled = false;
                this._ComboBoxFloors.Enabled = false;
            }
            else
            {
                // Unchecking only re-enables the fields; they keep the zeros until they are
                // edited.
                this._MaskedTextBoxHeldOpen.Enabled = true;
                this._MaskedTextBoxPreAlarm.Enabled = true;
                this._MaskedTextBoxStrikeTime.Enabled = true;
                this._ComboBoxFloors.Enabled = true;
            }
        }

        private void _ComboBoxFloors_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                //handle case where floorname might be empty
                this._ToolTip.SetToolTip(this._ComboBoxFloors, string.Empty);
                // The tooltip was cleared first so that a floor without a description doesn't keep
                // the previous floor's text; -1 means no selection, so nothing more is set.
                if (_ComboBoxFloors.SelectedIndex != -1)
                {
                    if (_ComboBoxFloors.SelectedItem is ElevatorGroupFloor)
                    {
                        //add tooltip with controller INPUT description
                        ElevatorGroupFloor elevator = (ElevatorGroupFloor)_ComboBoxFloors.SelectedItem;
                        // Only AssociatedOutput floors get a tooltip; other ElevatorGroupFloor
                        // items keep the empty one.
                        if (elevator.FloorCommand == ElevatorGroupFloor.FloorType.AssociatedOutput)
                        {
                            this._ToolTip.SetToolTip(this._ComboBoxFloors, elevator.OutputPointDescription);
                        }
                    }
                    else
                    {
                        // can only be a dataRowView, elevator floor!!
                        DataRowView dr = (DataRowView)_ComboBoxFloors.SelectedItem;
                        // A bound table without a Description column makes this lookup throw, and
                        // the catch below passes the exception to ExHandler.
                        this._ToolTip.SetToolTip(this._ComboBoxFloors, dr["Description"].ToString());
                    }
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        #endregion

    }
}
