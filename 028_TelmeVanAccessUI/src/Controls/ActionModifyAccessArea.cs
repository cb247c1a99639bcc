/*
 * An access-area command panel: the inherited lookup combo lists area commands, and only the
 * occupancy-setting commands, values 3 and 4, show an occupancy box, which is then checked as a
 * whole number from 0 to 2147483647. InitializeControl must fill the combo before
 * AccessAreaCommand is set, because the setter does nothing while the list is empty.
 */
using System;
using System.Windows.Forms;
using TelmeVan.LookupTables;
using TelmeVan.Common.MultiLang;

namespace TelmeVan.AccessUI.Controls
{
    public partial class ActionModifyAccessArea : ActionLookupControl
    {
        private const Int32 SET_OCCUPANCY = 3;
        private const Int32 SET_OCCUPANCY_SPECIAL = 4;

        /// <summary>
        /// Returns -1 when nothing is selected; otherwise the selected command's value converted to
        /// Int32.
        /// </summary>
        public Int32 AccessAreaCommand
        {
            get
            {
                if (this._ComboBoxLookup.SelectedValue != null)
                {
                    return Convert.ToInt32(this._ComboBoxLookup.SelectedValue);
                }
                return -1;
            }

            set
            {
                if (this._ComboBoxLookup.Items.Count > 0)
                {
                    this._ComboBoxLookup.SelectedValue = value;

                    // A value that no item carries leaves SelectedValue null, so the first command
                    // is chosen instead of leaving the combo without a selection.
                    if (this._ComboBoxLookup.SelectedValue == null)
                    {
                        this._ComboBoxLookup.SelectedIndex = 0;
                    }
                }
            }
        }

        public Int32 OccupancyCount
        {
            get
            {
                // Empty or non-numeric text makes Convert.ToInt32 throw, so read this only after
                // ValidateValues has returned true.
                return Convert.ToInt32(this._MaskedTextBoxOccupancyCount.Text);
            }

            set
            {
                this._MaskedTextBoxOccupancyCount.Text = value.ToString().Trim();
            }
        }

        public ActionModifyAccessArea()
        {
            this.InitializeComponent();
        }

        #region ActionControlBase Implementation
        public override void InitializeControl()
        {
            LookupTable.SetLookupTableToCombobox(this._ComboBoxLookup,
                                LookupTable.AreaSetCommand);
        }

        public override Boolean ValidateValues()
        {
            Boolean bRetVal = true;

            // A hidden box means the selected command takes no count, so neither validator runs
            // and the result stays true.
            if (this._MaskedTextBoxOccupancyCount.Visible)
            {
                this._RequiredFieldValidatorOccupancy.Validate();
                this._RangeValidatorOccupancy.Validate();
                bRetVal &=
                    this._RequiredFieldValidatorOccupancy.IsValid;
                bRetVal &=
                    this._RangeValidatorOccupancy.IsValid;
            }
            return bRetVal;
        }

        protected override void HandleSelectedIndexChanged()
        {
            // Convert.ToInt32 turns a null selection into 0, which matches neither occupancy
            // command and so hides the field.
            Int32 commandType = Convert.ToInt32(this._ComboBoxLookup.SelectedValue);

            if (commandType == ActionModifyAccessArea.SET_OCCUPANCY ||
                commandType == ActionModifyAccessArea.SET_OCCUPANCY_SPECIAL)
            {
                this._MaskedTextBoxOccupancyCount.Visible = true;
                this._LabelOccupancyCount.Visible = true;
            }
            else
            {
                this._MaskedTextBoxOccupancyCount.Visible = false;
                this._LabelOccupancyCount.Visible = false;
            }
        }
        #endregion
    }
}
