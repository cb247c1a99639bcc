/*
 * A DataGridView check-box cell that can be shown as disabled. Setting Enabled to false also makes
 * the cell read-only, and Paint then draws the background, border and a greyed check box itself
 * instead of using the base painter. Clone carries the flag over, which matters because
 * DataGridView clones the column's CellTemplate to create cells for new rows.
 */
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;

namespace TelmeVan.DataGrid
{
    public class DataGridViewDisabledCheckBoxCell : DataGridViewCheckBoxCell
    {
        #region Private Fields
        private bool _enabled;
        #endregion

        #region Constructor
        public DataGridViewDisabledCheckBoxCell()
        {
            _enabled = true;
        }
        #endregion

        #region Properties
        public bool Enabled
        {
            set
            {
                _enabled = value;
                // ReadOnly is what stops the user from toggling a disabled cell. The custom Paint
                // only changes its look.
                this.ReadOnly = !_enabled;
            }
            get
            {
                return _enabled;
            }
        }
        #endregion

        #region Methods

        public override object Clone()
        {
            // base.Clone copies the standard cell properties but not this field. Setting it
            // through the property also makes the copy read-only when disabled.
            DataGridViewDisabledCheckBoxCell cell = (DataGridViewDisabledCheckBoxCell)base.Clone();
            cell.Enabled = _enabled;
            return cell;
        }

        protected override void Paint(Graphics graphics,
            Rectangle clipBounds, Rectangle cellBounds, int rowIndex,
            DataGridViewElementStates elementState, object value,
            object formattedValue, string errorText,
            DataGridViewCellStyle cellStyle,
            DataGridViewAdvancedBorderStyle advancedBorderStyle,
            DataGridViewPaintParts paintParts)
        {
            if (!_enabled)
            {
                // Paint the Background or Selection Background
                if ((paintParts & DataGridViewPaintParts.Background)
                    == DataGridViewPaintParts.Background)
                {
                    // When both parts are requested, Background wins. SelectionBackColor is used
                    // only when Background is absent, so a selected disabled cell normally keeps
                    // its plain back colour.
                    SolidBrush cellBackground = new SolidBrush(cellStyle.BackColor);
                    graphics.FillRectangle(cellBackground, cellBounds);
                    cellBackground.Dispose();

                }
                else if ((paintParts & DataGridViewPaintParts.SelectionBackground)
                    == DataGridViewPaintParts.SelectionBackground)
                {
                    SolidBrush cellBackground = new SolidBrush(cellStyle.SelectionBackColor);
                    graphics.FillRectangle(cellBackground, cellBounds);
                    cellBackground.Dispose();
                }

                // Paint the Borders
                if ((paintParts & DataGridViewPaintParts.Border)
                    == DataGridViewPaintParts.Border)
                {
                    PaintBorder(graphics, clipBounds, cellBounds, cellStyle,
                        advancedBorderStyle);
                }

                // Paint the CheckBox
                CheckBoxState cbState = CheckBoxState.CheckedNormal;
                // _enabled is always false in this branch, so the state is CheckedDisabled when
                // Value is true and UncheckedDisabled otherwise. Value must hold a bool, or the
                // cast throws.
                if ((bool)Value && !_enabled)
                    cbState = CheckBoxState.CheckedDisabled;
                else
                    cbState = CheckBoxState.UncheckedDisabled;

                Size glyphSize = CheckBoxRenderer.GetGlyphSize(graphics, cbState);
                // Place the CheckBox in the middle of the Cell
                Point location = new Point(cellBounds.X, cellBounds.Y);
                // Centres the glyph with integer division. For example, a 100×20 cell and a 13×13
                // glyph give offsets 43 and 3.
                location.X += (cellBounds.Width - glyphSize.Width) / 2;
                location.Y += (cellBounds.Height - glyphSize.Height) / 2;
                CheckBoxRenderer.DrawCheckBox(graphics, location, cbState);

            }
            else
            {
                // Enabled cells keep the stock check-box painting.
                base.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState,
                    value, formattedValue, errorText, cellStyle,
                    advancedBorderStyle, paintParts);
            }
        }
        #endregion
    }
}
