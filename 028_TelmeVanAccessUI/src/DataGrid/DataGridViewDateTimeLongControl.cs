namespace TelmeVan.AccessUI.DataGrid
{
    using System;
    using System.Globalization;
    using System.Windows.Forms;

    /// <summary>
    /// Display tabular data on data grid view 
    /// </summary>
    public class DataGridViewDateTimeLongControl : DateTimePicker, IDataGridViewEditingControl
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
        /// Gets or sets the editing control value.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        public object EditingControlFormattedValue
        {
            get
            {
                // Renders with the same pattern the picker displays (set in the constructor),
                // using the current culture for day and month names, so the cell text matches what
                // the user saw while editing.
                return this.Value.ToString("ddd MMMM d   yyyy h:mm tt", DateTimeFormatInfo.CurrentInfo);
            }

            set
            {
                // Non-string values are ignored and leave the picker value unchanged; a string
                // that does not parse makes DateTime.Parse throw, and the grid surfaces that as a
                // data error.
                if (value is String)
                {
                    this.Value = DateTime.Parse((String)value, DateTimeFormatInfo.CurrentInfo);
                }
            }
        }

        /// <summary>
        /// Gets a value indicating whether repositioning the editing control on valuechanged.
        /// </summary>
        public bool RepositionEditingControlOnValueChange
        {
            // The picker keeps the same size and position when its value changes, so the grid does
            // not relayout the editor on every edit.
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
                // Uses the picker's own cursor so the editing panel looks the same as the hosted
                // control.
                return base.Cursor;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DataGridViewDateTimeLongControl" /> class.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        public DataGridViewDateTimeLongControl()
            : base()
        {
            this.Format = DateTimePickerFormat.Custom;
            // Must stay equal to the pattern used by EditingControlFormattedValue, otherwise the
            // displayed text and the committed cell text would differ.
            this.CustomFormat = "ddd MMMM d   yyyy h:mm tt";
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
            // Strips modifier bits so Shift+Left or Ctrl+Up are treated like the bare arrow keys.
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
                    // These keys move between date parts or change them inside the picker instead
                    // of moving the grid's current cell.
                    return true;
                default:
                    // Every other key, including Tab and Enter, goes back to the grid so cell
                    // navigation and commit still work.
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
            // The error context is ignored; the same text is returned for every kind of grid
            // request.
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
            // The flag must be set before notifying the grid, because the grid reads
            // EditingControlValueChanged when deciding whether to commit.
            this._valueChanged = true;
            // Marks the cell dirty so the new date is pushed to the cell value on commit; this
            // assumes the control is already hosted, since a null grid would throw here.
            this.EditingControlDataGridView.NotifyCurrentCellDirty(true);
            base.OnValueChanged(e);
        }
    }
}
