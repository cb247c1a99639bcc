/*
 * Gives a grid column of DateTime cells that show and edit a card's activation or deactivation
 * date. Display text comes from the Card held in the row's Tag, not from the cell value, so each
 * row needs a Card before it is painted. When editing starts, the cell sets the range on the
 * grid's shared picker. This keeps an activation date from passing the card's deactivation date,
 * and a deactivation date from falling before its activation date.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using TelmeVan.AccessUI.Objects;

namespace TelmeVan.AccessUI.DataGrid
{
    public class DataGridViewDateTimePickerLongCell : DataGridViewTextBoxCell
    {
        /// <summary>
        /// These names are compared with the current column's Name to choose which Card date a cell
        /// shows and bounds. Any other column gets no text and no range setup.
        /// </summary>
        public const string CELL_DEACTIVATION_DATE_COLUMN = "Code_DeactivationDate";
        public const string CELL_ACTIVATION_DATE_COLUMN = "Code_ActivationDate";
        /// <summary>
        /// Fixed outer bounds for the picker, used on whichever side the card has no opposite date
        /// to narrow the range.
        /// </summary>
        protected readonly DateTime _minDate = new DateTime(2007, 5, 30, 12, 0, 0);
        protected readonly DateTime _maxDate = new DateTime(2035, 1, 1, 0, 0, 0);

        [Localizable(false)]
        public DataGridViewDateTimePickerLongCell()
        {
            Style.Format = "F";
        }

        public override Type EditType
        {
            get
            {
                return typeof(DataGridViewDateTimeLongControl);
            }
        }

        public override Type ValueType
        {
            get
            {
                return typeof(DateTime);
            }
        }

        public override object DefaultNewRowValue
        {
            get
            {
                // Read each time the grid asks for a new row's value, so a new row starts at the
                // current local time.
                return DateTime.Now as object;
            }
        }

        [Localizable(false)]
        protected override object GetFormattedValue(object value, int rowIndex, ref DataGridViewCellStyle cellStyle, System.ComponentModel.TypeConverter valueTypeConverter, System.ComponentModel.TypeConverter formattedValueTypeConverter, DataGridViewDataErrorContexts context)
        {
            // The incoming value is ignored and the text is built from the row's Card.
            // DateTime.MinValue on the Card means no date, so the cell gets null and shows blank,
            // as do columns other than the two named ones.
            object vals = null;
            if (DataGridView.Columns[ColumnIndex].Name == CELL_DEACTIVATION_DATE_COLUMN)
            {
                var credential = (Card)DataGridView.Rows[rowIndex].Tag;
                if (credential.DeactivationDate != DateTime.MinValue)
                {
                    vals = credential.DeactivationDate.ToString("ddd MMMM d   yyyy h:mm tt", System.Globalization.DateTimeFormatInfo.CurrentInfo);
                }
            }
            else if (DataGridView.Columns[ColumnIndex].Name == CELL_ACTIVATION_DATE_COLUMN)
            {
                var credential = (Card)DataGridView.Rows[rowIndex].Tag;
                if (credential.ActivationDate != DateTime.MinValue)
                {
                    vals = credential.ActivationDate.ToString("ddd MMMM d   yyyy h:mm tt", System.Globalization.DateTimeFormatInfo.CurrentInfo);
                }
            }
            return vals;
        }

        public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle)
        {
            base.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle);

            // An empty value skips all range setup, so the picker keeps whatever bounds and value
            // it had before.
            if (Value.ToString() != String.Empty)
            {
                // Each column narrows one side only. Deactivation raises the minimum to the
                // activation date, and activation lowers the maximum to the deactivation date; the
                // other side keeps its fixed bound.
                var minDate = _minDate;
                var maxDate = _maxDate;

                if (DataGridView.Columns[ColumnIndex].Name == CELL_DEACTIVATION_DATE_COLUMN)
                {
                    var credential = (Card)DataGridView.Rows[rowIndex].Tag;
                    if (credential.ActivationDate != DateTime.MinValue)
                    {
                        minDate = credential.ActivationDate;
                    }
                }
                else if (DataGridView.Columns[ColumnIndex].Name == CELL_ACTIVATION_DATE_COLUMN)
                {
                    var credential = (Card)DataGridView.Rows[rowIndex].Tag;
                    if (credential.DeactivationDate != DateTime.MinValue)
                    {
                        maxDate = credential.DeactivationDate;
                    }
                }

                var ctl = DataGridView.EditingControl as DataGridViewDateTimeLongControl;                
                if (DataGridView.Columns[ColumnIndex].Name == CELL_DEACTIVATION_DATE_COLUMN)
                {
                    // The grid reuses the picker, so the maximum is widened first: a minimum above
                    // another row's maximum would be refused.
                    ctl.MaxDate = maxDate;
                    ctl.MinDate = minDate;
                    // The value is reparsed from its string form with the current culture. A value
                    // below the new minimum is replaced by the minimum, so it is never assigned
                    // out of range.
                    var value = DateTime.Parse(Value.ToString(), System.Globalization.DateTimeFormatInfo.CurrentInfo);
                    if (value < ctl.MinDate)
                        ctl.Value = ctl.MinDate;
                    else
                        ctl.Value = value;
                }
                else if (DataGridView.Columns[ColumnIndex].Name == CELL_ACTIVATION_DATE_COLUMN)
                {
                    // Here the minimum is set before the maximum, the reverse of the deactivation
                    // order. A value above the maximum is pulled down to it.
                    ctl.MinDate = minDate;
                    ctl.MaxDate = maxDate;
                    var value = DateTime.Parse(Value.ToString(), System.Globalization.DateTimeFormatInfo.CurrentInfo);
                    if (value > ctl.MaxDate)
                        ctl.Value = ctl.MaxDate;
                    else
                        ctl.Value = value;
                }
            }
        }
    }
    public class DataGridViewDateTimePickerLongColumn : DataGridViewColumn
    {
        public override DataGridViewCell CellTemplate
        {
            get
            {
                return base.CellTemplate;
            }
            set
            {
                // A null template passes. Any other value fails with InvalidCastException when its
                // type's IsAssignableFrom check against the picker cell type is false, and the
                // base template is left unchanged.
                if (value != null &&
                    !value.GetType().IsAssignableFrom(typeof(DataGridViewDateTimePickerLongCell)))
                {
                    throw new InvalidCastException();
                }
                base.CellTemplate = value;
            }
        }
        public DataGridViewDateTimePickerLongColumn() : base(new DataGridViewDateTimePickerLongCell())
        {
        }
    }
}
