/*
 * The properties dialog of a time zone. The constructor adds a Mode tab with a drop-down list of
 * the three modes. LoadControls copies the name, description and mode into the controls, and
 * GetControls writes them back, with the text trimmed.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The properties of a time zone: its name on the main tab and its mode (always off, always
    /// on, or active in its intervals, which are its children in the tree).
    /// </summary>
    public class TimeZoneProperties : PropertiesBase
    {
        private readonly TimeZone _timeZone;
        private readonly ComboBox _comboBoxMode = new ComboBox { Name = "_comboBoxMode", DropDownStyle = ComboBoxStyle.DropDownList, Width = 200 };

        public TimeZoneProperties(TimeZone timeZone, bool isEditMode)
            : base(timeZone)
        {
            _timeZone = timeZone;
            IsEditMode = isEditMode;

            // These three items are all the list can hold, because DropDownList allows no typed
            // entry.
            _comboBoxMode.Items.AddRange(new object[] { TimezoneModes.Off, TimezoneModes.On, TimezoneModes.ScanIntervals });
            var tabPageMode = new TabPage { Name = "_tabPageMode", Text = "Mode" };
            var panel = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, WrapContents = false };
            panel.Controls.AddRange(new Control[] { new Label { Text = "Mode", AutoSize = true }, _comboBoxMode });
            tabPageMode.Controls.Add(panel);
            _TabControlProperties.TabPages.Add(tabPageMode);
        }

        protected override void LoadControls()
        {
            _TextBoxName.Text = _timeZone.Name;
            _TextBoxDescription.Text = _timeZone.Description;
            // Mode is cast to short for Enum.IsDefined, which requires the enum's underlying type.
            // An unknown value, for example 9, is shown as ScanIntervals.
            _comboBoxMode.SelectedItem = Enum.IsDefined(typeof(TimezoneModes), (short)_timeZone.Mode)
                ? (object)(TimezoneModes)_timeZone.Mode
                : TimezoneModes.ScanIntervals;
        }

        protected override void GetControls()
        {
            _timeZone.Name = _TextBoxName.Text.Trim();
            _timeZone.Description = _TextBoxDescription.Text.Trim();
            // LoadControls has set SelectedItem, and the list holds only TimezoneModes values, so
            // the unboxing cast holds as long as LoadControls ran first.
            _timeZone.Mode = (int)(TimezoneModes)_comboBoxMode.SelectedItem;
        }
    }
}
