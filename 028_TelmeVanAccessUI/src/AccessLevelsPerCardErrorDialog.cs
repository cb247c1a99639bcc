/*
 * Shows a dialog whose list view is filled with rows the caller builds for its four columns,
 * closed by OK.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    public partial class AccessLevelsPerCardErrorDialog : Form
    {
        public AccessLevelsPerCardErrorDialog(List<ListViewItem> items)
        {
            InitializeComponent();
            _ListViewCards.Items.AddRange(items.ToArray());
        }
    }
}
