/*
 * Shows one drop-down list that is filled either from a DataTable returned by
 * Lookup.GetDataTableLookup for a named stored procedure or from an array of
 * IDNameDescriptionLookupTable items. The InitializeControl overloads rebind the combo and can
 * preselect a default value. On each selection change, the handler sets the combo tooltip from the
 * tooltip column of a DataRowView, or from the Description of a lookup item. It then calls the
 * virtual HandleSelectedIndexChanged so subclasses can react. SelectedValue exposes the bound
 * value, and setting it to null clears the selection.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.LookupTables;

namespace TelmeVan.AccessUI.Controls
{
    public partial class ActionLookupControl : ActionControlBase
    {
        /// <summary>
        /// These binding settings are set by the string-based overloads and cleared by the
        /// parameterless one. The default-value loop reads _ValueMember, and the tooltip handler
        /// reads _ToolTipColumn; the array overload leaves them unchanged.
        /// </summary>
        private string _StoredProcedure;
        private string _DisplayMember;
        private string _ValueMember;
        private string _ToolTipColumn;

        #region Constructors
        public ActionLookupControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Value of the currently selected member of the lookup list.
        /// </summary>
        public object SelectedValue
        {
            get
            {
                return this._ComboBoxLookup.SelectedValue;
            }
            set
            {
                // Null is mapped to index -1, which clears the selection instead of assigning null
                // to SelectedValue.
                if (value == null)
                {
                    this._ComboBoxLookup.SelectedIndex = -1;
                    return;
                }

                this._ComboBoxLookup.SelectedValue = value;
            }
        }
        #endregion
        
        #region Public Methods
        /// <summary>
        /// Runs after the tooltip update on every selection change, including a change to -1. The
        /// base version does nothing.
        /// </summary>
        protected virtual void HandleSelectedIndexChanged()
        {
        }

        public override void InitializeControl()
        {
            // Clears every binding setting and unbinds the combo, leaving the list empty.
            _StoredProcedure = null;
            _DisplayMember = null;
            _ValueMember = null;
            _ToolTipColumn = null;
            _ComboBoxLookup.DataSource = null;
        }

        public void InitializeControl(string storedProcedure, 
            string displayMember, string valueMember, string toolTipColumn)
        {
            
            _StoredProcedure = storedProcedure;
            _DisplayMember = displayMember;
            _ValueMember = valueMember;
            _ToolTipColumn = toolTipColumn;
            // The old source is unbound before the new member names are set. The new view is bound
            // last, after DisplayMember and ValueMember are in place.
            _ComboBoxLookup.DataSource = null;
            _ComboBoxLookup.DisplayMember = displayMember;
            _ComboBoxLookup.ValueMember = valueMember;
            _ComboBoxLookup.DataSource = Lookup.GetDataTableLookup(storedProcedure).DefaultView;
        }

        public void InitializeControl(string storedProcedure,
            string displayMember, string valueMember, string toolTipColumn, 
            int defaultValue)
        {
            InitializeControl(storedProcedure, displayMember, valueMember, 
                toolTipColumn);
            // Checks every row and compares its value column, as a short, with defaultValue; the
            // loop does not stop at a match. With defaultValue 3, the row whose value is 3 ends up
            // selected. If two rows match, the last one wins. If none matches, the selection the
            // binding produced stays.
            if (_ComboBoxLookup.Items.Count > 0)
            {
                foreach (DataRowView row in _ComboBoxLookup.Items)
                {
                    if (Convert.ToInt16(row[_ValueMember]) == defaultValue)
                    {
                        _ComboBoxLookup.SelectedItem = row;
                    }
                }
            }
        }
        #endregion

        #region Helper Methods
        public void InitializeControl(IDNameDescriptionLookupTable[] modes, [Localizable(false)]string displayMember, [Localizable(false)]string valueMember, [Localizable(false)]string toolTipColumn, int? defaultValue)
        {
            // Unbinds first, so a null or empty array leaves the combo empty.
            this._ComboBoxLookup.DataSource = null;
            if ((modes != null) && (modes.Length > 0))
            {
                LookupTable.SetLookupTableToCombobox(this._ComboBoxLookup, modes);
                if ((defaultValue != null) && (this._ComboBoxLookup.Items.Count > 0))
                {
                    // Selects the first item whose ID equals defaultValue and stops. The lambda's
                    // HasValue test is already guaranteed by the null check above. If no ID
                    // matches, the selection left by SetLookupTableToCombobox stays.
                    foreach (IDNameDescriptionLookupTable m in this._ComboBoxLookup.Items.Cast<IDNameDescriptionLookupTable>().Where<IDNameDescriptionLookupTable>((Func<IDNameDescriptionLookupTable, bool>)(mode =>
                    {
                        int id = mode.ID;
                        int? nullable = defaultValue;
                        return (id == nullable.GetValueOrDefault()) && nullable.HasValue;
                    })))
                    {
                        this._ComboBoxLookup.SelectedItem = m;
                        break;
                    }
                }
            }
        }

        #endregion

        #region Event Handlers
        private void _ComboBoxLookup_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (_ComboBoxLookup.SelectedIndex != -1)
                {
                    // The item type shows which overload filled the list. Items of any other type
                    // leave the tooltip unchanged.
                    if (_ComboBoxLookup.SelectedItem is DataRowView)
                    {
                        _ToolTip.SetToolTip(this._ComboBoxLookup, 
                            ((System.Data.DataRowView)(_ComboBoxLookup.SelectedItem))[_ToolTipColumn].ToString());
                    }
                    else if (_ComboBoxLookup.SelectedItem is IDNameDescriptionLookupTable)
                    {
                        _ToolTip.SetToolTip(this._ComboBoxLookup,
                            ((IDNameDescriptionLookupTable)(_ComboBoxLookup.SelectedItem)).Description);
                    }
                }

                HandleSelectedIndexChanged();
            }
            catch (Exception exp)
            {
                // Exceptions from the tooltip lookup or from a subclass hook are passed to the
                // application's handler.
                AppContext.One.ExHandler.Handle(exp);
            }
        }

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
} // End of ActionLookupControl class.
} // End of TelmeVan.AccessUI.Controls namespace.
