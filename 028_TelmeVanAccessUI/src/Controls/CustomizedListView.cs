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

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            if (GetItemAt(e.X, e.Y) != null)
                ItemDoubleClicked?.Invoke(this, EventArgs.Empty);
        }
    }
}
