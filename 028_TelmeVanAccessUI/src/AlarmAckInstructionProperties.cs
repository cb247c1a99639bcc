/*
 * Shows an alarm acknowledgement instruction in the properties dialog. LoadControls copies its
 * name, description and instruction text into the controls, and GetControls writes them back to
 * the same object.
 */
using System.Windows.Forms;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The properties of an alarm acknowledgement instruction: its name on the main tab and the
    /// instruction text shown to the operator who acknowledges the alarm.
    /// </summary>
    public class AlarmAckInstructionProperties : PropertiesBase
    {
        private readonly AlarmAckInstruction _instruction;
        /// <summary>
        /// Fills its whole tab and scrolls vertically, so long instructions remain readable.
        /// </summary>
        private readonly TextBox _textBoxInstruction = new TextBox
        {
            Name = "_textBoxInstruction", Multiline = true, ScrollBars = ScrollBars.Vertical, Dock = DockStyle.Fill
        };

        public AlarmAckInstructionProperties(AlarmAckInstruction instruction, bool isEditMode)
            : base(instruction)
        {
            _instruction = instruction;
            IsEditMode = isEditMode;

            var tabPageInstruction = new TabPage { Name = "_tabPageInstruction", Text = "Instruction" };
            tabPageInstruction.Controls.Add(_textBoxInstruction);
            _TabControlProperties.TabPages.Add(tabPageInstruction);
        }

        protected override void LoadControls()
        {
            _TextBoxName.Text = _instruction.Name;
            _TextBoxDescription.Text = _instruction.Description;
            _textBoxInstruction.Text = _instruction.InstructionText;
        }

        protected override void GetControls()
        {
            _instruction.Name = _TextBoxName.Text.Trim();
            _instruction.Description = _TextBoxDescription.Text.Trim();
            // Unlike the name and description, the instruction text is saved untrimmed, which
            // keeps leading indentation and trailing lines.
            _instruction.InstructionText = _textBoxInstruction.Text;
        }
    }
}
