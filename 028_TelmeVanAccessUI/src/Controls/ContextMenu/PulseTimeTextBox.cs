using System.Windows.Forms;

namespace TelmeVan.AccessUI.Controls.ContextMenu
{
    /// <summary>
    /// The text box of the context menu's custom pulse item, where the pulse time is typed; the
    /// control leaves room on its right for the error icon.
    /// </summary>
    public class PulseTimeTextBox : UserControl
    {
        public PulseTimeTextBox()
        {
            TextBox = new TextBox { Dock = DockStyle.Left, Width = 60 };
            Controls.Add(TextBox);
            Size = new System.Drawing.Size(84, TextBox.PreferredHeight);
        }

        public TextBox TextBox { get; private set; }
    }
}
