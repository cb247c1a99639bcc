/*
 * Edits a reader's name, description and OSDP settings in a properties dialog. The constructor
 * adds a "Reader" tab to the base dialog's tab control. LoadControls copies the reader's values
 * into the controls, and GetControls writes them back, trimming the name and description.
 */
using System.Windows.Forms;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The properties of a reader: its name on the main tab and its OSDP settings (address,
    /// secure channel and tracing).
    /// </summary>
    public class ReaderProperties : PropertiesBase
    {
        private readonly Reader _reader;
        /// <summary>
        /// The address range is 0 to 126, since NumericUpDown's Minimum defaults to 0, and
        /// DecimalPlaces also defaults to 0, so every value it holds is a whole number.
        /// </summary>
        private readonly NumericUpDown _numericOsdpAddress = new NumericUpDown { Name = "_numericOsdpAddress", Maximum = 126 };
        private readonly CheckBox _checkBoxOsdpSecureMode = new CheckBox { Name = "_checkBoxOsdpSecureMode", Text = "OSDP secure channel", AutoSize = true };
        private readonly CheckBox _checkBoxOsdpTracing = new CheckBox { Name = "_checkBoxOsdpTracing", Text = "OSDP tracing", AutoSize = true };

        public ReaderProperties(Reader reader, bool isEditMode)
            : base(reader)
        {
            _reader = reader;
            IsEditMode = isEditMode;

            var tabPageReader = new TabPage { Name = "_tabPageReader", Text = "Reader" };
            var panel = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, WrapContents = false };
            panel.Controls.AddRange(new Control[]
            {
                new Label { Text = "OSDP address", AutoSize = true }, _numericOsdpAddress, _checkBoxOsdpSecureMode, _checkBoxOsdpTracing
            });
            tabPageReader.Controls.Add(panel);
            _TabControlProperties.TabPages.Add(tabPageReader);
        }

        protected override void LoadControls()
        {
            _TextBoxName.Text = _reader.Name;
            _TextBoxDescription.Text = _reader.Description;
            // Setting Value outside Minimum..Maximum throws, so the stored address is clamped
            // first: 200 shows as 126 and -5 shows as 0, and an OK later saves that clamped
            // number.
            _numericOsdpAddress.Value = System.Math.Max(_numericOsdpAddress.Minimum, System.Math.Min(_numericOsdpAddress.Maximum, _reader.OsdpAddress));
            _checkBoxOsdpSecureMode.Checked = _reader.OsdpSecureMode;
            _checkBoxOsdpTracing.Checked = _reader.OsdpTracing;
        }

        protected override void GetControls()
        {
            _reader.Name = _TextBoxName.Text.Trim();
            _reader.Description = _TextBoxDescription.Text.Trim();
            // The decimal-to-int cast loses nothing, because the control only holds whole numbers
            // from 0 to 126.
            _reader.OsdpAddress = (int)_numericOsdpAddress.Value;
            _reader.OsdpSecureMode = _checkBoxOsdpSecureMode.Checked;
            _reader.OsdpTracing = _checkBoxOsdpTracing.Checked;
        }
    }
}
