/*
 * A window that shows a tree node's statistics in a read-only grid. When the form loads, it walks
 * from the node up through its parents and takes the nearest site, controller and ACR id. It then
 * binds the grid to the table that StatisticsHelper returns for those ids.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The statistics of a tree node (ID_Statistics through <see cref="StatisticsHelper"/>),
    /// narrowed to the site, controller and door the node is or lies under.
    /// </summary>
    public class Statistics : Form
    {
        private readonly DataGridView _dataGridViewStatistics = new DataGridView();
        private readonly LinkNode _linkNode;

        public Statistics(LinkNode linkNode)
        {
            _linkNode = linkNode;
            Name = "Statistics";
            Text = "Statistics - " + linkNode.Name;
            Width = 640;
            Height = 480;
            _dataGridViewStatistics.Dock = DockStyle.Fill;
            _dataGridViewStatistics.ReadOnly = true;
            _dataGridViewStatistics.AllowUserToAddRows = false;
            _dataGridViewStatistics.AllowUserToDeleteRows = false;
            _dataGridViewStatistics.RowHeadersVisible = false;
            _dataGridViewStatistics.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            var buttonClose = new Button { Text = "Close", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            Controls.Add(_dataGridViewStatistics);
            Controls.Add(buttonClose);
            AcceptButton = buttonClose;
            CancelButton = buttonClose;
            // The query runs on Load, when the form is shown, not when it is constructed.
            Load += (sender, e) => LoadStatistics();
        }

        private void LoadStatistics()
        {
            short? siteId = null, controllerId = null, acrId = null;
            // Each id is set only once (??), so the nearest ancestor of each kind wins. For
            // example, an ACR under controller 4 under site 2 gives acrId from the ACR node,
            // controllerId 4 and siteId 2.
            for (LinkNode node = _linkNode; node != null; node = node.Parent)
            {
                // UiId is read as a type name. Type.GetType returns null for a name it cannot
                // resolve, and such nodes are skipped, as are collection nodes whatever their
                // type.
                Type type = Type.GetType(node.UiId ?? string.Empty);
                if (type == null || node.IsCollection)
                {
                    continue;
                }
                if (typeof(Site).IsAssignableFrom(type))
                {
                    siteId = siteId ?? node.Id;
                }
                else if (typeof(SCP).IsAssignableFrom(type))
                {
                    controllerId = controllerId ?? node.Id;
                }
                else if (typeof(ACR).IsAssignableFrom(type))
                {
                    acrId = acrId ?? node.Id;
                }
            }

            try
            {
                // The third filter is always null here. Any kind not found on the path is also
                // passed as null.
                _dataGridViewStatistics.DataSource = new StatisticsHelper().GetDataTable(siteId, controllerId, null, acrId);
            }
            catch (Exception ex)
            {
                // If the handler does not ask for a rethrow, the error is swallowed and the grid
                // stays empty.
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
        }
    }
}
