using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

// The maker's plug-in host support that the access layer uses: the dialog that asks the user for
// the values of the variables a plug-in action uses before the action runs.

namespace PluginHostSupport.PluginVariables
{
    /// <summary>Asks for a value of each variable: one labelled text box a variable, OK and Cancel.</summary>
    public class PluginVariablesEditorDialog : Form
    {
        private readonly Dictionary<string, TextBox> _boxes = new Dictionary<string, TextBox>();

        private PluginVariablesEditorDialog(List<string> variables)
        {
            Text = "Plugin Variables";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            var table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoSize = true };
            foreach (var name in variables)
            {
                var box = new TextBox { Name = name, Width = 200 };
                _boxes[name] = box;
                table.Controls.Add(new Label { Text = name, AutoSize = true, Anchor = AnchorStyles.Left });
                table.Controls.Add(box);
            }
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            table.Controls.Add(ok);
            table.Controls.Add(cancel);
            Controls.Add(table);
            AcceptButton = ok;
            CancelButton = cancel;
            ClientSize = new Size(320, 40 + 30 * (variables.Count + 1));
        }

        /// <summary>True with the values entered when the user confirms, false when the user cancels.</summary>
        public static bool? ShowDialog(List<string> variables, out Dictionary<string, string> values)
        {
            values = new Dictionary<string, string>();
            using (var dialog = new PluginVariablesEditorDialog(variables))
            {
                if (dialog.ShowDialog() != DialogResult.OK)
                    return false;
                foreach (var pair in dialog._boxes)
                    values[pair.Key] = pair.Value.Text;
                return true;
            }
        }
    }
}
