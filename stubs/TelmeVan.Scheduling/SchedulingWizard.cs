// Stand-in for the TelmeVan client's scheduling module (TelmeVan.Scheduling): a plain wizard of
// one step panel, which hands back its parameters and the values chosen on it.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace TelmeVan.Scheduling.UI.SchedulingWizard
{
    /// <summary>A named value handed to a wizard's step panel or chosen on it.</summary>
    public class WizardParameter
    {
        public WizardParameter(string key, object value, Type panelType)
        {
            Key = key;
            Value = value;
        }

        public string Key { get; private set; }
        public object Value { get; private set; }
    }

    /// <summary>A step of the wizard: the parameters it was handed and the values chosen on it.</summary>
    public class WizardPanel : UserControl
    {
        public WizardPanel(WizardPanel parent, WizardParameter[] parameters)
        {
            Parameters = parameters ?? new WizardParameter[0];
        }

        public WizardParameter[] Parameters { get; private set; }

        public virtual IEnumerable<WizardParameter> ChosenValues
        {
            get { return Enumerable.Empty<WizardParameter>(); }
        }
    }

    /// <summary>Shows a step panel with OK and Cancel; after OK, SelectedValues holds the panel's parameters and chosen values.</summary>
    public class WizardDialog : Form
    {
        private readonly WizardPanel _panel;

        public WizardDialog(WizardPanel panel)
        {
            _panel = panel;
            ClientSize = new Size(Math.Max(panel.Width, 300), panel.Height + 45);
            panel.Dock = DockStyle.Top;
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(ClientSize.Width - 170, panel.Height + 10), Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(ClientSize.Width - 87, panel.Height + 10), Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            Controls.AddRange(new Control[] { panel, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public List<WizardParameter> SelectedValues
        {
            get { return _panel.Parameters.Concat(_panel.ChosenValues).ToList(); }
        }
    }
}
