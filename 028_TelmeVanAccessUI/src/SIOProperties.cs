/*
 * The properties dialog of one I/O board. The constructor adds a board tab that holds an enable
 * box and two numeric fields. LoadControls copies the board's values into the controls, and
 * GetControls writes them back, with the name and description trimmed.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The properties of an I/O board (SIO): its name on the main tab and, on the board tab,
    /// whether it is enabled, its physical address and its retry count.
    /// </summary>
    public class SIOProperties : PropertiesBase
    {
        private readonly SIO _sio;
        private readonly CheckBox _checkBoxEnable = new CheckBox { Name = "_checkBoxEnable", Text = "Enabled", AutoSize = true };
        /// <summary>
        /// The range is 0 to 255, since the Minimum of a NumericUpDown is 0 unless it is set.
        /// </summary>
        private readonly NumericUpDown _numericPhysicalAddress = new NumericUpDown { Name = "_numericPhysicalAddress", Maximum = 255 };
        private readonly NumericUpDown _numericRetryCount = new NumericUpDown { Name = "_numericRetryCount", Maximum = 255 };

        public SIOProperties(SIO sio, bool isEditMode)
            : base(sio)
        {
            _sio = sio;
            IsEditMode = isEditMode;

            var tabPageBoard = new TabPage { Name = "_tabPageBoard", Text = "I/O Board" };
            var panel = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, WrapContents = false };
            panel.Controls.AddRange(new Control[]
            {
                _checkBoxEnable,
                new Label { Text = "Physical address", AutoSize = true }, _numericPhysicalAddress,
                new Label { Text = "Retry count", AutoSize = true }, _numericRetryCount
            });
            tabPageBoard.Controls.Add(panel);
            _TabControlProperties.TabPages.Add(tabPageBoard);
        }

        protected override void LoadControls()
        {
            _TextBoxName.Text = _sio.Name;
            _TextBoxDescription.Text = _sio.Description;
            _checkBoxEnable.Checked = _sio.Enable;
            // Setting Value outside Minimum..Maximum throws ArgumentOutOfRangeException, so the
            // stored values are clamped first. For example, 300 shows as 255 and -1 shows as 0,
            // and saving then writes the clamped value.
            _numericPhysicalAddress.Value = Math.Max(0, Math.Min(255, _sio.PhysicalAddress));
            _numericRetryCount.Value = Math.Max(0, Math.Min(255, _sio.SioRetryCount));
        }

        protected override void GetControls()
        {
            _sio.Name = _TextBoxName.Text.Trim();
            _sio.Description = _TextBoxDescription.Text.Trim();
            _sio.Enable = _checkBoxEnable.Checked;
            // The decimal is cast back to int. It is a whole number because DecimalPlaces is left
            // at 0.
            _sio.PhysicalAddress = (int)_numericPhysicalAddress.Value;
            _sio.SioRetryCount = (int)_numericRetryCount.Value;
        }
    }
}
