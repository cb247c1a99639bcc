/*
 * Builds a trigger tab in code with six numeric fields, an instruction list, and a sound file box
 * with a browse button, then maps them to and from an AlarmAckTrigger. LoadControls copies the
 * trigger's values in and reads the instruction choices from the Nodes table. GetControls copies
 * each control back, trimming the text and storing -1 when no instruction is selected.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The properties of an alarm acknowledgement trigger: its name on the main tab and, on the
    /// trigger tab, the transaction it fires on (source type, source item, transaction type and
    /// code, time period), the priority, the instruction shown and the sound played.
    /// </summary>
    public class AlarmAckTriggerProperties : PropertiesBase
    {
        private readonly AlarmAckTrigger _trigger;
        /// <summary>
        /// All six numeric fields share NewNumeric's range of -1 to 32767, so -1 can stand for
        /// "any" or "always" where the labels say so.
        /// </summary>
        private readonly NumericUpDown _numericSourceType = NewNumeric("_numericSourceType");
        private readonly NumericUpDown _numericSourceItem = NewNumeric("_numericSourceItem");
        private readonly NumericUpDown _numericTransactionType = NewNumeric("_numericTransactionType");
        private readonly NumericUpDown _numericTransactionCode = NewNumeric("_numericTransactionCode");
        private readonly NumericUpDown _numericTimePeriod = NewNumeric("_numericTimePeriod");
        private readonly NumericUpDown _numericPriority = NewNumeric("_numericPriority");
        private readonly ComboBox _comboBoxInstruction = new ComboBox { Name = "_comboBoxInstruction", DropDownStyle = ComboBoxStyle.DropDownList, Width = 240 };
        private readonly TextBox _textBoxSoundFile = new TextBox { Name = "_textBoxSoundFile", Width = 240 };

        public AlarmAckTriggerProperties(AlarmAckTrigger trigger, bool isEditMode)
            : base(trigger)
        {
            _trigger = trigger;
            IsEditMode = isEditMode;

            var buttonBrowse = new Button { Name = "_buttonBrowse", Text = "Browse...", AutoSize = true };
            // The dialog starts at the current path, and only an OK result replaces the text, so
            // cancelling keeps what was typed.
            buttonBrowse.Click += (sender, e) =>
            {
                using (var dialog = new OpenFileDialog { Filter = "Sound files (*.wav)|*.wav|All files (*.*)|*.*", FileName = _textBoxSoundFile.Text })
                {
                    if (dialog.ShowDialog(this) == DialogResult.OK)
                    {
                        _textBoxSoundFile.Text = dialog.FileName;
                    }
                }
            };

            var tabPageTrigger = new TabPage { Name = "_tabPageTrigger", Text = "Trigger" };
            // A top-down flow without wrapping places each label above its control, and AutoScroll
            // adds a scrollbar when the tab is too short.
            var panel = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, WrapContents = false, AutoScroll = true };
            panel.Controls.AddRange(new Control[]
            {
                new Label { Text = "Source type", AutoSize = true }, _numericSourceType,
                new Label { Text = "Source item (-1 for any)", AutoSize = true }, _numericSourceItem,
                new Label { Text = "Transaction type", AutoSize = true }, _numericTransactionType,
                new Label { Text = "Transaction code", AutoSize = true }, _numericTransactionCode,
                new Label { Text = "Time period (-1 for always)", AutoSize = true }, _numericTimePeriod,
                new Label { Text = "Priority", AutoSize = true }, _numericPriority,
                new Label { Text = "Instruction", AutoSize = true }, _comboBoxInstruction,
                new Label { Text = "Sound file", AutoSize = true }, _textBoxSoundFile, buttonBrowse
            });
            tabPageTrigger.Controls.Add(panel);
            _TabControlProperties.TabPages.Add(tabPageTrigger);
        }

        private static NumericUpDown NewNumeric(string name)
        {
            return new NumericUpDown { Name = name, Minimum = -1, Maximum = 32767 };
        }

        protected override void LoadControls()
        {
            _TextBoxName.Text = _trigger.Name;
            _TextBoxDescription.Text = _trigger.Description;
            // NumericUpDown throws ArgumentOutOfRangeException when Value is set outside Minimum
            // and Maximum, so a stored value below -1 or above 32767 makes LoadControls throw.
            _numericSourceType.Value = _trigger.SourceType;
            _numericSourceItem.Value = _trigger.SourceItemDBID;
            _numericTransactionType.Value = _trigger.TransactionType;
            _numericTransactionCode.Value = _trigger.TransactionCode;
            _numericTimePeriod.Value = _trigger.TimePeriod;
            _numericPriority.Value = _trigger.PriorityLevelID;
            _textBoxSoundFile.Text = _trigger.SoundFilePath;

            // The "(None)" item with key -1 comes first, so a trigger stored with instruction id
            // -1 selects it.
            var instructions = new List<KeyValuePair<int, string>> { new KeyValuePair<int, string>(-1, "(None)") };
            // Instructions are the nodes whose UI_ID equals the AlarmAckInstruction type's full
            // name.
            string instructionUiId = typeof(AlarmAckInstruction).FullName;
            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // ToList runs the sorted query before the data context is disposed, and Select
                // then builds the pairs in memory.
                instructions.AddRange(dataContext.Nodes.Where(n => n.UI_ID == instructionUiId).OrderBy(n => n.Name).ToList()
                    .Select(n => new KeyValuePair<int, string>(n.Node_ID, n.Name)));
            }
            // DisplayMember and ValueMember are set before DataSource, so the binding shows Value
            // as the text and uses Key as the selected value.
            _comboBoxInstruction.DisplayMember = "Value";
            _comboBoxInstruction.ValueMember = "Key";
            _comboBoxInstruction.DataSource = instructions;
            // Selects the item whose Key equals the stored instruction id.
            _comboBoxInstruction.SelectedValue = _trigger.AlarmAckInstructionID;
        }

        protected override void GetControls()
        {
            _trigger.Name = _TextBoxName.Text.Trim();
            _trigger.Description = _TextBoxDescription.Text.Trim();
            // Value is a decimal, and the casts keep whole numbers within -1 to 32767.
            _trigger.SourceType = (int)_numericSourceType.Value;
            _trigger.SourceItemDBID = (int)_numericSourceItem.Value;
            _trigger.TransactionType = (int)_numericTransactionType.Value;
            _trigger.TransactionCode = (int)_numericTransactionCode.Value;
            _trigger.TimePeriod = (int)_numericTimePeriod.Value;
            _trigger.PriorityLevelID = (int)_numericPriority.Value;
            // A null SelectedValue, meaning nothing is selected, is saved as -1, the same value
            // the "(None)" item carries.
            _trigger.AlarmAckInstructionID = _comboBoxInstruction.SelectedValue == null ? -1 : Convert.ToInt32(_comboBoxInstruction.SelectedValue);
            _trigger.SoundFilePath = _textBoxSoundFile.Text.Trim();
        }
    }
}
