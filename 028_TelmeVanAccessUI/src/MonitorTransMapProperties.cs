/*
 * Lets the user pick a map from the map nodes in the system database. On Load, each node whose
 * UI_ID equals Map's full type name is listed in name order, and the node equal to the current
 * MapId is preselected. On closing with OK and a selection, MapId takes the chosen node's id;
 * otherwise MapId keeps its earlier value, -1 by default.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Chooses the map a monitoring map window shows: the maps are listed by name and
    /// <see cref="MapId"/> is the one selected when OK is pressed.
    /// </summary>
    public class MonitorTransMapProperties : Form
    {
        private readonly ListBox _listBoxMaps = new ListBox();

        public MonitorTransMapProperties(MonitorTransMap parent)
        {
            Name = "MonitorTransMapProperties";
            Text = "Map";
            StartPosition = FormStartPosition.CenterParent;
            // A popped-out map window becomes the owner, so the dialog stays in front of it; no
            // owner is set for an MDI child.
            if (parent != null && !parent.IsMdiChild)
            {
                Owner = parent;
            }

            var buttonOk = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            var buttonCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
            _listBoxMaps.Dock = DockStyle.Fill;
            _listBoxMaps.DisplayMember = "Name";
            // Setting DialogResult closes the modal dialog just as OK does. MapId still changes
            // only if a row is selected.
            _listBoxMaps.DoubleClick += (sender, e) => { DialogResult = DialogResult.OK; };
            Controls.Add(_listBoxMaps);
            Controls.Add(buttonOk);
            Controls.Add(buttonCancel);
            AcceptButton = buttonOk;
            CancelButton = buttonCancel;

            Load += (sender, e) => LoadMaps();
            FormClosing += (sender, e) =>
            {
                // The selection is read in FormClosing, while the list still holds its items.
                if (DialogResult == DialogResult.OK && _listBoxMaps.SelectedItem != null)
                {
                    MapId = ((MapItem)_listBoxMaps.SelectedItem).Id;
                }
            };
        }

        /// <summary>The chosen map; -1 for none.</summary>
        public int MapId { get; set; } = -1;

        private void LoadMaps()
        {
            string mapUiId = typeof(Map).FullName;
            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // ToList runs the sorted query while the data context is still open; the list box
                // is filled after that.
                foreach (var node in dataContext.Nodes.Where(n => n.UI_ID == mapUiId).OrderBy(n => n.Name).ToList())
                {
                    int index = _listBoxMaps.Items.Add(new MapItem { Id = node.Node_ID, Name = node.Name });
                    // A caller sets MapId before showing the dialog to preselect that map.
                    if (node.Node_ID == MapId)
                    {
                        _listBoxMaps.SelectedIndex = index;
                    }
                }
            }
        }

        /// <summary>
        /// DisplayMember "Name" makes the list box show this Name; Id is read back on OK.
        /// </summary>
        private class MapItem
        {
            public int Id { get; set; }
            public string Name { get; set; }
        }
    }
}
