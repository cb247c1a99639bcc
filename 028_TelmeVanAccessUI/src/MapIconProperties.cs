/*
 * Edits a map icon's name, description, label position and rotation on the PropertiesBase form,
 * adding an "Icon" tab with a label-position list and a rotation box to the inherited tab control.
 * LoadControls copies the values of the MapIcon held in _mapIcon into the controls. GetControls
 * writes the edited values back onto that same object.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The properties of a map icon: its name on the main tab and, on the icon tab, where its
    /// label is shown and its rotation.
    /// </summary>
    public class MapIconProperties : PropertiesBase
    {
        private readonly MapIcon _mapIcon;
        private readonly ComboBox _comboBoxLabelPosition = new ComboBox { Name = "_comboBoxLabelPosition", DropDownStyle = ComboBoxStyle.DropDownList };
        /// <summary>
        /// The range 0..359 means a whole turn of 360 cannot be entered, so LoadControls has to
        /// fold every stored angle into this range first.
        /// </summary>
        private readonly NumericUpDown _numericRotateAngle = new NumericUpDown { Name = "_numericRotateAngle", Minimum = 0, Maximum = 359 };

        public MapIconProperties(MapIcon mapIcon)
            : base(mapIcon)
        {
            _mapIcon = mapIcon;
            IsEditMode = true;

            // The list holds the boxed LabelPosition values, so SelectedItem can be set from the
            // enum in LoadControls and cast straight back to it in GetControls.
            foreach (LabelPosition position in Enum.GetValues(typeof(LabelPosition)))
            {
                _comboBoxLabelPosition.Items.Add(position);
            }
            var tabPageIcon = new TabPage { Name = "_tabPageIcon", Text = "Icon" };
            var panel = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, WrapContents = false };
            panel.Controls.AddRange(new Control[]
            {
                new Label { Text = "Label", AutoSize = true }, _comboBoxLabelPosition,
                new Label { Text = "Rotation (degrees)", AutoSize = true }, _numericRotateAngle
            });
            tabPageIcon.Controls.Add(panel);
            _TabControlProperties.TabPages.Add(tabPageIcon);
        }

        protected override void LoadControls()
        {
            _TextBoxName.Text = _mapIcon.Name;
            _TextBoxDescription.Text = _mapIcon.Description;
            _comboBoxLabelPosition.SelectedItem = _mapIcon.LabelPosition;
            // The double modulo turns negative angles positive, because % keeps the sign of the
            // dividend: -90 gives -90, then 270, then 270; 725 gives 5, then 365, then 5. Math.Min
            // keeps values such as 359.5 at 359, since a Value above Maximum throws.
            _numericRotateAngle.Value = (decimal)Math.Min(359f, ((_mapIcon.RotateAngle % 360) + 360) % 360);
        }

        protected override void GetControls()
        {
            _mapIcon.Name = _TextBoxName.Text.Trim();
            _mapIcon.Description = _TextBoxDescription.Text.Trim();
            // With nothing selected, the icon keeps its earlier label position.
            if (_comboBoxLabelPosition.SelectedItem != null)
            {
                _mapIcon.LabelPosition = (LabelPosition)_comboBoxLabelPosition.SelectedItem;
            }
            _mapIcon.RotateAngle = (float)_numericRotateAngle.Value;
        }
    }
}
