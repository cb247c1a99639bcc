namespace TelmeVan.AccessUI.DataGrid
{
    using System;
    using System.Globalization;
    using System.Windows.Forms;

    /// <summary>
    /// Display tabular data on data grid view 
    /// </summary>
    public class DataGridViewDateTimeControl : DateTimePicker, IDataGridViewEditingControl
    {
        /// <summary>
        /// number of a grid view row
        /// </summary>
        protected int _rowIndex;

        /// <summary>
        /// True if data grid row is changed
        /// </summary>
        protected bool _valueChanged;

        /// <summary>
        /// Data grid view instance 
        /// </summary>
        protected DataGridView _dataGridView;

        /// <summary>
        /// Gets or sets the editing data grid row index
        /// </summary>
        public int EditingControlRowIndex
        {
            get
            {
                return this._rowIndex;
            }

            set
            {
                this._rowIndex = value;
            }
        }

        /// <summary>
        /// Gets or sets the editing control value formatted
        /// </summary>
        public object EditingControlFormattedValue
        {
            get
            {
                // Short date in the current culture, which matches the Short picker format set in
                // the constructor, so no time part reaches the cell.
                return this.Value.ToShortDateString();
            }

            set
            {
                // Non-string values are ignored; an unparseable string makes DateTime.Parse throw,
                // which the grid reports as a data error.
                if (value is String)
                {
                    // Any time part in the parsed string is kept in Value but is dropped again by
                    // the formatted getter.
                    this.Value = DateTime.Parse((String)value, DateTimeFormatInfo.CurrentInfo);
                }
            }
        }

        /// <summary>
        /// Gets a value indicating whether repositioning the editing control on valuechanged.
        /// </summary>
        public bool RepositionEditingControlOnValueChange
        {
            // The editor never asks the grid to reposition it after a value change.
            get { return false; }
        }

        /// <summary>
        /// Gets or sets the data grid view instance.
        /// </summary>
        public DataGridView EditingControlDataGridView
        {
            get
            {
                return this._dataGridView;
            }

            set
            {
                this._dataGridView = value;
            }
        }

        /// <summary>
        /// Gets or sets a value telling if there are changes in value control.
        /// </summary>
        public bool EditingControlValueChanged
        {
            get
            {
                return this._valueChanged;
            }

            set
            {
                this._valueChanged = value;
            }
        }

        /// <summary>
        /// Gets the editing panel cursor.
        /// </summary>
        public Cursor EditingPanelCursor
        {
            get
            {
                return base.Cursor;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DataGridViewDateTimeControl" /> class.
        /// </summary>
        public DataGridViewDateTimeControl()
            : base()
        {
            // Short format shows and edits only the date, and must agree with ToShortDateString in
            // the formatted value.
            this.Format = DateTimePickerFormat.Short;
        }

        /// <summary>
        /// Determine whether the editing control should process the arrow keys.
        /// </summary>
        /// <param name="key">Key value</param>
        /// <param name="dataGridViewWantsInputKey">State flag</param>
        /// <remarks>
        /// When true is returned for an arrow key, the key down event is handled in the hosted editing control.
        /// Otherwise, the key down event is handled by the DataGridView using the specified key.
        /// Note that this does not suppress the key press and key up events.
        /// </remarks>
        public bool EditingControlWantsInputKey(Keys key, bool dataGridViewWantsInputKey)
        {
            // Modifier bits are masked off so combinations with Shift or Ctrl route the same way
            // as the plain key.
            switch (key & Keys.KeyCode)
            {
                case Keys.Up:
                case Keys.Down:
                case Keys.Right:
                case Keys.Left:
                case Keys.Home:
                case Keys.End:
                case Keys.PageDown:
                case Keys.PageUp:
                    // Navigation keys stay with the picker for stepping through date fields.
                    return true;
                default:
                    // Remaining keys are left to the grid so Tab and Enter still leave and commit
                    // the cell.
                    return false;
            }
        }

        /// <summary>
        /// Apply cell style to editing control.
        /// </summary>
        /// <param name="dataGridViewCellStyle">DataGridView cell style instance</param>
        /// <remarks>This method is called before the editing control is shown.</remarks>
        public void ApplyCellStyleToEditingControl(DataGridViewCellStyle dataGridViewCellStyle)
        {
        }

        /// <summary>
        /// Get the formatted control value for error context.
        /// </summary>
        /// <param name="context">Data grid view error context</param>
        /// <returns>Value control instance</returns>
        public object GetEditingControlFormattedValue(DataGridViewDataErrorContexts context)
        {
            return this.EditingControlFormattedValue;
        }

        /// <summary>
        /// Prepare editing control Edit value 
        /// </summary>
        /// <param name="selectAll">Select all flag</param>
        public void PrepareEditingControlForEdit(bool selectAll)
        {
        }

        /// <summary>
        /// Event fired whenever the value of the editing control is changed.
        /// </summary>
        /// <param name="e">Event args</param>
        protected override void OnValueChanged(EventArgs e)
        {
            // Set before notifying the grid, which checks this flag when it commits.
            this._valueChanged = true;
            // Requires the control to be attached to a grid; the grid reference is null until the
            // grid assigns it.
            this.EditingControlDataGridView.NotifyCurrentCellDirty(true);
            base.OnValueChanged(e);
        }
    }
}
