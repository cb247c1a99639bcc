/*
 * Combo box cell that, while closed, draws a text box frame, its items' plugin icons and a
 * drop-down button instead of item text. It skips painting while the grid's editing control covers
 * it, and editing starts with no item selected.
 */
using System.Drawing;
using System.Windows.Forms;

namespace TelmeVan.AccessUI.DataGrid
{
    /// <summary>
    /// This is an overriden version of the DataGridViewComboBoxCell class
    /// </summary>
    public class DataGridViewPluginComboBoxCell : DataGridViewComboBoxCell
    {
        public bool InitializeComplete { get; set; }
        private const int BUTTON_WIDTH = 17;

        public DataGridViewPluginComboBoxCell()
            : base()
        {
           //NOp
        }

        public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle)
        {
            // InitializeComplete stays false until base initialization has run and the selection
            // has been cleared.
            InitializeComplete = false;
            base.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle);
            var ctl = (DataGridViewComboBoxEditingControl)DataGridView.EditingControl;

            // Setting -1 leaves the editing combo with no selected item, whatever the cell value
            // was.
            ctl.SelectedIndex = -1;
            InitializeComplete = true;
        }

        protected override void Paint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex, DataGridViewElementStates elementState, object value, object formattedValue, string errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
        {
            var repaint = false;
            // The current cell is not painted while an editing control exists, because that
            // control sits over it. Every other cell is drawn, and every cell is drawn when there
            // is no editing control.
            if (DataGridView.EditingControl == null)
                repaint = true;
            else
            {
                if ((DataGridView.CurrentCellAddress.X == ColumnIndex) &&
                    (DataGridView.CurrentCellAddress.Y == RowIndex))
                    repaint = false;
                else
                    repaint = true;
            }


            if (repaint)
            {
                if (ComboBoxRenderer.IsSupported)
                {
                    // The frame starts one pixel above the cell and is one pixel taller, so its
                    // bottom edge stays the same.
                    var newCellBounds = new Rectangle(cellBounds.Left, cellBounds.Top - 1, cellBounds.Width, cellBounds.Height + 1);
                    ComboBoxRenderer.DrawTextBox(graphics, newCellBounds, System.Windows.Forms.VisualStyles.ComboBoxState.Normal);                    
                }
                else
                {
                    base.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts);
                }
                
                PluginCellItem.DrawRollupIcons(graphics, cellBounds, Items);

                if (ComboBoxRenderer.IsSupported)
                {
                    // The button starts 18 pixels in from the right edge and is 17 wide. It is
                    // drawn after the icons, so it covers any icon that reaches that far.
                    var buttonBounds = new Rectangle(cellBounds.Left + cellBounds.Width - 18, cellBounds.Top, BUTTON_WIDTH, cellBounds.Height - 1);
                    ComboBoxRenderer.DrawDropDownButton(graphics, buttonBounds, System.Windows.Forms.VisualStyles.ComboBoxState.Normal);
                }
            }            
        }
    }
}
