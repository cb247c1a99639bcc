using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.CustomValidation;
using GlobalGroup = TelmeVan.AccessUI.Objects.Global.GlobalGroup;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.PropertiesDialogs.Global
{
    /// <summary>
    /// The properties dialog of a global group: name and description, and a grid of the points of
    /// the group's type, the checked ones being the group's members. Double-clicking a row opens
    /// the point's own dialog, which each group type finds in its own way.
    /// </summary>
    public abstract class GlobalGroupProperties : PropertiesBase
    {
        private const int ColumnSelected = 0;
        private const int ColumnName = 1;

        protected readonly GlobalGroup _globalGroup;
        protected DataGridView _dataGridViewPoints;
        protected CustomValidator _customValidatorSelection;

        protected GlobalGroupProperties(GlobalGroup globalGroup) : base(globalGroup)
        {
            _globalGroup = globalGroup;

            _dataGridViewPoints = new DataGridView
            {
                Dock = DockStyle.Bottom,
                Height = 200,
                AllowUserToAddRows = false,
                AllowUserToDeleteRows = false,
                RowHeadersVisible = false,
                AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
            };
            _dataGridViewPoints.Columns.Add(new DataGridViewCheckBoxColumn { Name = "Selected", FillWeight = 20 });
            _dataGridViewPoints.Columns.Add(new DataGridViewTextBoxColumn { Name = "Name", ReadOnly = true });
            _dataGridViewPoints.CellDoubleClick += DataGridViewPointsCellDoubleClick;

            _customValidatorSelection = new CustomValidator { ControlToValidate = _dataGridViewPoints };

            _TabPageMain.Controls.Add(_dataGridViewPoints);
        }

        /// <summary>
        /// Opens the properties dialog of the point in a row of the grid.
        /// </summary>
        protected abstract void OpenGlobalItemPropertiesDialog(LinkNode sitesLinkNode, short siteId, short channelId, short controllerId, short pointId, int rowIndex);

        protected override void LoadControls()
        {
            base.LoadControls();
            PopulateGroupControls();
        }

        /// <summary>
        /// Fills the grid with the points of the group's type, checking the group's members.
        /// </summary>
        protected void PopulateGroupControls()
        {
            var members = _globalGroup.Points ?? new List<short>();
            _dataGridViewPoints.Rows.Clear();
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var pointNamespaceId = context.GlobalGroups
                    .Where(g => g.GlobalGroup_ID == _globalGroup.Id && g.NameSpace_ID == _globalGroup.NameSpaceID)
                    .Select(g => g.PointNameSpace_ID).FirstOrDefault();
                foreach (var node in context.Nodes.Where(n => n.NameSpace_ID == pointNamespaceId).OrderBy(n => n.Name))
                {
                    int row = _dataGridViewPoints.Rows.Add(members.Contains(node.Node_ID), node.Name);
                    _dataGridViewPoints.Rows[row].Tag = node.Node_ID;
                }
            }
        }

        /// <summary>
        /// The checked rows become the group's points.
        /// </summary>
        protected override void GetControls()
        {
            base.GetControls();
            _globalGroup.Points = _dataGridViewPoints.Rows.Cast<DataGridViewRow>()
                .Where(r => r.Tag is short && Convert.ToBoolean(r.Cells[ColumnSelected].Value))
                .Select(r => (short)r.Tag).ToList();
        }

        private void DataGridViewPointsCellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0 || !(_dataGridViewPoints.Rows[e.RowIndex].Tag is short pointId))
                return;
            var sites = LinkNode.CreateTree(TreeType.Hardware).FirstOrDefault();
            OpenGlobalItemPropertiesDialog(sites, -1, -1, -1, pointId, e.RowIndex);
        }

        /// <summary>
        /// Finds the point among the children of the hardware tree below the sites node (any site,
        /// channel or controller where an id is -1), and opens its properties dialog when the user
        /// may see it; on OK the grid is read again.
        /// </summary>
        protected void OpenGlobalItemPropertiesDialog<TCollection, TItem>(LinkNode sitesLinkNode, short siteId, short channelId,
            short controllerId, short pointId, int rowIndex, Func<PremisysDataContext, int, bool> userHasPermission)
            where TCollection : AccessBOCollection
            where TItem : AccessBO
        {
            TItem item = null;
            if (sitesLinkNode != null)
            {
                var collections = new List<LinkNode>();
                CollectNodes(sitesLinkNode, typeof(TCollection).FullName, collections);
                var link = collections.SelectMany(c => c.Children).FirstOrDefault(l => l.Id == pointId);
                if (link != null)
                {
                    if (link.AccessObjectLink == null)
                        link.AccessObjectLink = LinkNodeManager.CreateAccessObject(link);
                    item = link.AccessObjectLink as TItem;
                }
            }

            bool permitted;
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                permitted = userHasPermission(context, pointId);
            }

            if (item != null && permitted)
            {
                if (item.PropertiesDialog(_MasterImageList, false) == DialogResult.OK)
                {
                    GetControls();
                    PopulateGroupControls();
                }
            }
            else
            {
                MessageBox.Show(ResUI.This_object_is_built_using_objects_you_do_not_have_permission_to_view___Please_notify_your_Security_Administrator_, ResUI.Permission_Error, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        private static void CollectNodes(LinkNode node, string uiId, List<LinkNode> found)
        {
            if (node.UiId == uiId)
                found.Add(node);
            if (node.Children == null || node.Children.Count == 0)
                node.Children = LinkNode.GetObjects(node);
            foreach (LinkNode child in node.Children)
                CollectNodes(child, uiId, found);
        }
    }
}
