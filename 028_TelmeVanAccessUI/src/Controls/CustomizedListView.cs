using System;
using System.Windows.Forms;

namespace TelmeVan.AccessUI.Controls
{
    /// <summary>
    /// The list view of the hardware window: it raises ItemDoubleClicked when an item, and not
    /// the empty area, is double-clicked.
    /// </summary>
    public class CustomizedListView : ListView
    {
        public event EventHandler ItemDoubleClicked;

        /// <summary>
        /// Whether the window shows plug-in devices in this list (the configuration window does not).
        /// </summary>
        public bool ShowPlugins { get; set; } = true;

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            if (GetItemAt(e.X, e.Y) != null)
                ItemDoubleClicked?.Invoke(this, EventArgs.Empty);
        }
    }
}
