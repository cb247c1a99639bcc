using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The properties of a door or elevator reader (ACR): its name on the main tab, and on the
    /// door tab the strike times, the held-open time and, for a door, the time zone that unlocks
    /// it and whether the first card of that time zone unlocks it.
    /// </summary>
    public class DoorProperties : PropertiesBase
    {
        private readonly ACR _acr;
        private readonly TabPage _tabPageDoor = new TabPage { Name = "_tabPageDoor", Text = "Door" };
        private readonly NumericUpDown _numericStrikeMinimumTime = new NumericUpDown { Name = "_numericStrikeMinimumTime", Maximum = 32767 };
        private readonly NumericUpDown _numericStrikeMaximumTime = new NumericUpDown { Name = "_numericStrikeMaximumTime", Maximum = 32767 };
        private readonly NumericUpDown _numericHeldOpenTime = new NumericUpDown { Name = "_numericHeldOpenTime", Maximum = 32767 };
        private readonly ComboBox _comboBoxTimeZone = new ComboBox { Name = "_comboBoxTimeZone", DropDownStyle = ComboBoxStyle.DropDownList, Width = 200 };
        private readonly CheckBox _checkBoxFirstCardUnlock = new CheckBox { Name = "_checkBoxFirstCardUnlock", Text = "First card unlock", AutoSize = true };

        public DoorProperties(ACR acr, bool isEditMode)
            : base(acr)
        {
            _acr = acr;
            IsEditMode = isEditMode;

            var panel = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, WrapContents = false, AutoScroll = true };
            panel.Controls.AddRange(new Control[]
            {
                new Label { Text = "Strike minimum time (s)", AutoSize = true }, _numericStrikeMinimumTime,
                new Label { Text = "Strike maximum time (s)", AutoSize = true }, _numericStrikeMaximumTime,
                new Label { Text = "Held open time (s)", AutoSize = true }, _numericHeldOpenTime
            });
            if (acr is Door)
            {
                panel.Controls.AddRange(new Control[]
                {
                    new Label { Text = "Unlock time zone", AutoSize = true }, _comboBoxTimeZone, _checkBoxFirstCardUnlock
                });
            }
            _tabPageDoor.Controls.Add(panel);
            _TabControlProperties.TabPages.Add(_tabPageDoor);
        }

        /// <summary>Shows the door tab.</summary>
        public void SelectDoorTab()
        {
            _TabControlProperties.SelectedTab = _tabPageDoor;
        }

        protected override void LoadControls()
        {
            try
            {
                _TextBoxName.Text = _acr.Name;
                _TextBoxDescription.Text = _acr.Description;
                _numericStrikeMinimumTime.Value = Clamp(_acr.StrikeMinimumTime, _numericStrikeMinimumTime);
                _numericStrikeMaximumTime.Value = Clamp(_acr.StrikeMaximumTime, _numericStrikeMaximumTime);
                _numericHeldOpenTime.Value = Clamp(_acr.DoorHoldOpenTime, _numericHeldOpenTime);

                if (_acr is Door door)
                {
                    var timeZones = new List<KeyValuePair<short, string>> { new KeyValuePair<short, string>(-1, "(None)") };
                    string timeZoneUiId = typeof(TimeZone).FullName;
                    using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                    {
                        timeZones.AddRange(dataContext.Nodes.Where(n => n.UI_ID == timeZoneUiId).OrderBy(n => n.Name).ToList()
                            .Select(n => new KeyValuePair<short, string>(n.Node_ID, n.Name)));
                    }
                    _comboBoxTimeZone.DisplayMember = "Value";
                    _comboBoxTimeZone.ValueMember = "Key";
                    _comboBoxTimeZone.DataSource = timeZones;
                    _comboBoxTimeZone.SelectedValue = door.AssociatedTimeZoneID ?? (short)-1;
                    _checkBoxFirstCardUnlock.Checked = door.IsFirstCardUnlock;
                }
            }
            catch (IDDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var wrapped = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);
                if (AppContext.One.ExHandler.Handle(wrapped))
                {
                    throw wrapped;
                }
            }
        }

        protected override void GetControls()
        {
            _acr.Name = _TextBoxName.Text.Trim();
            _acr.Description = _TextBoxDescription.Text.Trim();
            _acr.StrikeMinimumTime = (int)_numericStrikeMinimumTime.Value;
            _acr.StrikeMaximumTime = (int)_numericStrikeMaximumTime.Value;
            _acr.DoorHoldOpenTime = (int)_numericHeldOpenTime.Value;

            if (_acr is Door door)
            {
                short timeZoneId = _comboBoxTimeZone.SelectedValue == null ? (short)-1 : Convert.ToInt16(_comboBoxTimeZone.SelectedValue);
                door.AssociatedTimeZoneID = timeZoneId >= 0 ? (short?)timeZoneId : null;
                door.IsFirstCardUnlock = _checkBoxFirstCardUnlock.Checked;
            }
        }

        private static decimal Clamp(int value, NumericUpDown numeric)
        {
            return Math.Max(numeric.Minimum, Math.Min(numeric.Maximum, value));
        }
    }
}
