/*
 * Builds a window with five tree views on tabs in the left panel of a split container and a list
 * view in the right panel. Each tree is read from LinkNode.CreateTree only when its Load method
 * runs while its root-node field is null. A Reload method clears that field, refills the tree and
 * reselects the node remembered from the last selection. Selecting a tree node records its tag for
 * that tree, calls the virtual command hooks and relists the node's children; double-clicking a
 * list item selects the matching tree node. At Load the image lists and ASI come from the MDI
 * parent and the saved layout is restored, and on close the layout is saved under the state key.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Controls;
using TelmeVan.Common;
using TelmeVan.Common.Base;
using TelmeVan.Common.Security;
using TelmeVan.Common.Wpf;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The base of the client's hardware windows (the hardware configuration window): five trees
    /// of link nodes on tabs (hardware, assets, globals, plug-in devices, ENGAGE hardware), each
    /// read from the database when its tab is first shown, and a list of the selected node's
    /// children. The windows fill in what a node may do and how the list shows it.
    /// </summary>
    public class HardwareComponentTreeBase : IDWinform
    {
        /// <summary>
        /// The key of the layout in State; when empty, as with the designer constructor, the layout
        /// is neither restored nor saved.
        /// </summary>
        private readonly string _stateKey;
        /// <summary>
        /// Kept after filling so that SiteLinkNode and LoadAssetTreeView can search the hardware
        /// link nodes without reading them again.
        /// </summary>
        private List<LinkNode> _hardwareLinkNodes;
        private List<LinkNode> _ndeHardwareLinkNodes;
        private List<LinkNode> _deviceDriverLinkNodes;
        /// <summary>
        /// The assets use a flag rather than a null root, because a hardware tree with no cabinets
        /// leaves _assetRootNode null and would otherwise be rebuilt on every load.
        /// </summary>
        private bool _assetsLoaded;

        /// <summary>
        /// The ratio of the screen's DPI to 96; for example, 144 DPI gives 1.5.
        /// </summary>
        protected readonly float _scalingFactor;
        protected readonly SplitContainer _splitContainer = new SplitContainer();
        protected readonly HelpProvider _helpProvider = new HelpProvider();
        protected readonly TabControl _tabControlMain = new TabControl();
        protected readonly TabPage _tabPageHardware = new TabPage();
        protected readonly TabPage _tabPageAssets = new TabPage();
        protected readonly TabPage _tabPageGlobals = new TabPage();
        protected readonly TabPage _tabPageDevices = new TabPage();
        protected readonly TabPage _tabPageNdeHardware = new TabPage();
        protected readonly TreeView _treeViewHardware = new TreeView();
        protected readonly TreeView _treeViewAssets = new TreeView();
        protected readonly TreeView _treeViewGlobals = new TreeView();
        protected readonly TreeView _treeViewDevices = new TreeView();
        protected readonly TreeView _treeViewNdeHardware = new TreeView();
        protected readonly CustomizedListView _listViewItems = new CustomizedListView();
        protected readonly List<TreeNode> _stateMonitoredTreeNodes = new List<TreeNode>();

        /// <summary>
        /// Each root field also marks its tree as loaded: null means the next Load call reads the
        /// tree again.
        /// </summary>
        protected TreeNode _hardwareRootNode;
        protected TreeNode _assetRootNode;
        protected TreeNode _globalsRootNode;
        protected TreeNode _deviceDriverRootNode;
        protected TreeNode _ndeHardwareRootNode;
        /// <summary>
        /// The tag of the last selected node of each tree, set by TreeAfterSelect; the Reload
        /// methods use it to select the same object again.
        /// </summary>
        protected object _currentHardwareTag;
        protected object _currentAssetTag;
        protected object _currentGlobalsTag;
        protected object _currentDeviceDriverTag;
        protected object _currentNdeHardwareTag;
        /// <summary>
        /// Taken from the MDI parent at Load; CorrectImageIndexWithPluginLink appends device icons
        /// to it.
        /// </summary>
        protected ImageList _masterSmallImageList;
        protected IAsi _accessSystemInterface;
        protected List<LinkNode> _accessSettingLinkNode;

        /// <summary>
        /// Used by the designer.
        /// </summary>
        public HardwareComponentTreeBase()
            : this(string.Empty)
        {
        }

        /// <summary>
        /// The window's layout is kept in the user's state under <paramref name="stateKey"/>.
        /// </summary>
        public HardwareComponentTreeBase(string stateKey)
        {
            _stateKey = stateKey;
            using (Graphics graphics = CreateGraphics())
            {
                // DpiX is divided by 96 to get the ratio used for scaling.
                _scalingFactor = graphics.DpiX / 96f;
            }

            // The order of these calls sets the tab order, so Hardware is at index 0 and is the
            // tab shown first.
            AddTab(_tabPageHardware, _treeViewHardware, "Hardware");
            AddTab(_tabPageAssets, _treeViewAssets, "Assets");
            AddTab(_tabPageGlobals, _treeViewGlobals, "Globals");
            AddTab(_tabPageDevices, _treeViewDevices, "Devices");
            AddTab(_tabPageNdeHardware, _treeViewNdeHardware, "ENGAGE");
            _tabControlMain.Dock = DockStyle.Fill;
            _tabControlMain.SelectedIndexChanged += (sender, e) => HandleTabControlSelectedIndexChangedEvent(sender, e);

            _listViewItems.Dock = DockStyle.Fill;
            _listViewItems.ItemDoubleClicked += (sender, e) => HandleListViewItemDoubleClicked(sender, e);
            // The list uses the same right-click handler as the trees, so a context menu opens the
            // same way from either.
            _listViewItems.MouseUp += ChildMouseUp;

            _splitContainer.Dock = DockStyle.Fill;
            _splitContainer.Panel1.Controls.Add(_tabControlMain);
            _splitContainer.Panel2.Controls.Add(_listViewItems);
            Controls.Add(_splitContainer);

            // The image lists and ASI are read at Load rather than here because they come from
            // MdiParent.
            Load += (sender, e) => HandleLoadEvent();
            FormClosed += (sender, e) => HandleFormClosedEvent(sender, e);
        }

        /// <summary>
        /// The large images of the client's main window, which the dialogs opened here show.
        /// </summary>
        public ImageList MasterLargeImageList { get; protected set; }

        /// <summary>
        /// The globals tree's link nodes, null until the globals tab is loaded.
        /// </summary>
        public List<LinkNode> GlobalLinkNodes { get; protected set; }

        /// <summary>
        /// The link node of the global triggers (the collection the trigger, procedure, action
        /// group and action wizards share), from the globals tree; null until that is loaded.
        /// </summary>
        public LinkNode Triggers
        {
            get
            {
                // Flatten searches the whole globals tree, not just its roots, and the match is on
                // UiId equal to the collection type's full name; the null-conditional gives null
                // before the globals are loaded.
                return GlobalLinkNodes?.SelectMany(LinkNodeManager.Flatten)
                    .FirstOrDefault(node => node.UiId == typeof(Collections.Global.GlobalTriggerCollection).FullName);
            }
        }

        /// <summary>
        /// The hardware tree's site collection link node (the sites with all they hold), null
        /// until the hardware tab is loaded.
        /// </summary>
        public LinkNode SiteLinkNode
        {
            // Only the top-level hardware link nodes are searched here, unlike Triggers, which
            // flattens its tree.
            get { return _hardwareLinkNodes?.FirstOrDefault(node => node.UiId == typeof(SiteCollection).FullName); }
        }

        /// <summary>
        /// The same node as <see cref="SiteLinkNode"/>, under the name the property dialogs use.
        /// </summary>
        public LinkNode Sites
        {
            get { return SiteLinkNode; }
        }

        /// <summary>
        /// The plug-in devices linked to points, as last read.
        /// </summary>
        protected List<PluginPointDeviceLink> LinkedDevices { get; set; }

        /// <summary>Shows the list view's items as the view menu chose (icons, list or details).</summary>
        public void SetListViewViewState(View state)
        {
            _listViewItems.View = state;
        }

        #region What the windows fill in

        /// <summary>
        /// Lists the children of <paramref name="linkNode"/>.
        /// </summary>
        protected virtual void GetListView(LinkNode linkNode, CustomizedListView listView)
        {
            // Every child is listed, including those that CreateTreeNode leaves out of the tree
            // because they are not tree nodes or not licensed.
            foreach (LinkNode child in linkNode.Children)
            {
                listView.Items.Add(new ListViewItem(child.Name, child.IconId) { Tag = child });
            }
        }

        protected virtual bool CanAddChild(LinkNode linkNode)
        {
            // False for null, for any node that is not a collection, and when the user lacks the
            // Add permission.
            return linkNode != null && linkNode.IsCollection && linkNode.UserHasPermission(AccessPermissionType.Add);
        }

        /// <summary>
        /// By default this is the same as CanAddChild; a window can override it separately.
        /// </summary>
        protected virtual bool CanAddChildExt(LinkNode linkNode)
        {
            return CanAddChild(linkNode);
        }

        /// <summary>
        /// Called by TreeAfterSelect with the selected TreeNode itself, not its tag, and only when
        /// that tag is not null; it does nothing here.
        /// </summary>
        protected virtual void SetCommandOptions(object node)
        {
        }

        /// <summary>
        /// Called by TreeAfterSelect when the selected node has no tag.
        /// </summary>
        protected virtual void DisableAllCommands()
        {
        }

        protected virtual void CloseOppositeTaskForms()
        {
        }

        /// <summary>
        /// Receives the point already converted by ChildMouseUp into this form's client
        /// coordinates.
        /// </summary>
        protected virtual void ExposeContextMenuFromChild(Point formPoint)
        {
        }

        /// <summary>
        /// Selects the tree node of the list item that was double-clicked.
        /// </summary>
        protected virtual void HandleListViewItemDoubleClicked(object sender, EventArgs e)
        {
            // With no selected item, or with several, a double-click does nothing.
            if (_listViewItems.SelectedItems.Count == 1)
            {
                TreeView tree = SelectedTree;
                // The list item's tag (a child link node) is searched in the current tab's tree; a
                // child that is not shown in the tree gives null, and the selection stays as it
                // is.
                TreeNode treeNode = tree == null ? null : DoRecursion(tree.Nodes, _listViewItems.SelectedItems[0].Tag);
                if (treeNode != null)
                {
                    // Setting SelectedNode raises AfterSelect, which records the tag and relists
                    // the new node's children.
                    tree.SelectedNode = treeNode;
                }
            }
        }

        protected virtual void HandleFormClosedEvent(object sender, FormClosedEventArgs e)
        {
            SaveFormInfoToUsersState();
        }

        /// <summary>
        /// HandleLoadEvent also calls this once, so the window can load the tree of the tab that is
        /// shown first.
        /// </summary>
        protected virtual void HandleTabControlSelectedIndexChangedEvent(object sender, EventArgs e)
        {
        }

        #endregion

        #region Trees

        public void LoadHardwareTreeView(bool asSecurityAdministrator)
        {
            // If the tree is already loaded, nothing is read and the asSecurityAdministrator
            // argument is ignored.
            if (_hardwareRootNode == null)
            {
                _hardwareLinkNodes = LinkNode.CreateTree(TreeType.Hardware, asSecurityAdministrator);
                _hardwareRootNode = FillTree(_treeViewHardware, _hardwareLinkNodes);
            }
        }

        protected void ReloadHardwareTreeView(bool asSecurityAdministrator)
        {
            // The asset tree, which is built from _hardwareLinkNodes, is not rebuilt here;
            // ReloadAssetTreeView does that.
            _hardwareRootNode = null;
            LoadHardwareTreeView(asSecurityAdministrator);
            // This selects the previously selected object again, or the first root if that object
            // is gone, which refreshes the list through AfterSelect.
            SelectCorrectNode(_treeViewHardware, _currentHardwareTag);
        }

        /// <summary>
        /// The globals tree, with the access settings (alarm acknowledgement) beside it.
        /// </summary>
        public void LoadGlobalsTreeView(bool asSecurityAdministrator)
        {
            if (_globalsRootNode == null)
            {
                GlobalLinkNodes = LinkNode.CreateTree(TreeType.Global, asSecurityAdministrator);
                // The access settings are shown after the global nodes in the same tree, but
                // GlobalLinkNodes holds only the globals, so Triggers never searches the access
                // settings.
                _accessSettingLinkNode = LinkNode.CreateTree(TreeType.AccessSetting, asSecurityAdministrator);
                _globalsRootNode = FillTree(_treeViewGlobals, GlobalLinkNodes.Concat(_accessSettingLinkNode));
            }
        }

        protected void ReloadGlobalsTreeView(bool asSecurityAdministrator)
        {
            _globalsRootNode = null;
            LoadGlobalsTreeView(asSecurityAdministrator);
            SelectCorrectNode(_treeViewGlobals, _currentGlobalsTag);
        }

        protected void LoadNdeHardwareTreeView(bool asSecurityAdministrator)
        {
            if (_ndeHardwareRootNode == null)
            {
                _ndeHardwareLinkNodes = LinkNode.CreateTree(TreeType.NdeHardware, asSecurityAdministrator);
                _ndeHardwareRootNode = FillTree(_treeViewNdeHardware, _ndeHardwareLinkNodes);
            }
        }

        protected void ReloadNdeHardwareTreeView(bool asSecurityAdministrator)
        {
            _ndeHardwareRootNode = null;
            LoadNdeHardwareTreeView(asSecurityAdministrator);
            SelectCorrectNode(_treeViewNdeHardware, _currentNdeHardwareTag);
        }

        protected void LoadDeviceDriversTreeView()
        {
            if (_deviceDriverRootNode == null)
            {
                _deviceDriverLinkNodes = LinkNode.CreateTree(TreeType.DeviceDrivers);
                // The plug-in device links are read again whenever the device tree is read, so
                // CorrectImageIndexWithPluginLink sees links only as of the last device load.
                LinkedDevices = PluginPointDeviceLink.GetLinkedDevices(null, -1);
                _deviceDriverRootNode = FillTree(_treeViewDevices, _deviceDriverLinkNodes);
            }
        }

        protected void ReloadDeviceDriversTreeView()
        {
            _deviceDriverRootNode = null;
            LoadDeviceDriversTreeView();
            SelectCorrectNode(_treeViewDevices, _currentDeviceDriverTag);
        }

        /// <summary>
        /// The assets: the cabinets (racks) of the hardware tree, each with what it holds.
        /// </summary>
        protected void LoadAssetTreeView()
        {
            if (!_assetsLoaded)
            {
                // If the hardware tree is not loaded yet, it is read here with
                // asSecurityAdministrator false; if it is already loaded, the existing link nodes
                // are reused.
                LoadHardwareTreeView(false);
                // Cabinets found at any depth of the hardware tree become roots of the asset tree;
                // they are the same LinkNode objects, so a cabinet's tree node in each tree
                // carries the same tag.
                List<LinkNode> cabinets = _hardwareLinkNodes.SelectMany(LinkNodeManager.Flatten)
                    .Where(node => node.UiId == typeof(Objects.Cabinet).FullName)
                    .ToList();
                _assetRootNode = FillTree(_treeViewAssets, cabinets);
                _assetsLoaded = true;
            }
        }

        protected void ReloadAssetTreeView()
        {
            // Clearing the flag forces LoadAssetTreeView to rebuild from the current hardware link
            // nodes.
            _assetsLoaded = false;
            LoadAssetTreeView();
            SelectCorrectNode(_treeViewAssets, _currentAssetTag);
        }

        /// <summary>
        /// The tree node whose link node is <paramref name="tag"/> (or whose link node holds the
        /// object or collection <paramref name="tag"/>), searched through the whole tree.
        /// </summary>
        protected TreeNode DoRecursion(TreeNodeCollection nodes, object tag)
        {
            foreach (TreeNode treeNode in nodes)
            {
                var linkNode = treeNode.Tag as LinkNode;
                // A node matches if its Tag is the same reference as tag, or if its link node's
                // object or collection link is that reference; a null tag matches only a node
                // whose Tag is null. The search is depth-first in order, and the first match wins.
                if (treeNode.Tag == tag || (linkNode != null && tag != null && (linkNode.AccessObjectLink == tag || linkNode.AccessCollectionLink == tag)))
                {
                    return treeNode;
                }
                TreeNode found = DoRecursion(treeNode.Nodes, tag);
                if (found != null)
                {
                    return found;
                }
            }
            return null;
        }

        /// <summary>
        /// Selects the node of <paramref name="tag"/>, else the tree's first node.
        /// </summary>
        protected void SelectCorrectNode(TreeView tree, object tag)
        {
            // A null tag skips the search and goes straight to the first root; if the tree is
            // empty, nothing is selected.
            TreeNode treeNode = (tag == null ? null : DoRecursion(tree.Nodes, tag)) ?? (tree.Nodes.Count > 0 ? tree.Nodes[0] : null);
            if (treeNode != null)
            {
                tree.SelectedNode = treeNode;
            }
        }

        /// <summary>
        /// Lists the children of the tree's selected node.
        /// </summary>
        protected void RefreshListView(TreeView tree)
        {
            // EndUpdate is in a finally block so that an exception thrown by a GetListView
            // override does not leave the list frozen.
            _listViewItems.BeginUpdate();
            try
            {
                _listViewItems.Items.Clear();
                // When no node is selected, or its tag is not a LinkNode, the list is left empty.
                if (tree.SelectedNode?.Tag is LinkNode linkNode)
                {
                    GetListView(linkNode, _listViewItems);
                }
            }
            finally
            {
                _listViewItems.EndUpdate();
            }
        }

        protected void RefreshAssociatedTreeNodeName(object tag, string name)
        {
            // Only the current tab's tree is searched, so the same object shown in another tree
            // (such as a cabinet in both the hardware and asset trees) keeps its old text until
            // that tree is reloaded.
            TreeNode treeNode = SelectedTree == null ? null : DoRecursion(SelectedTree.Nodes, tag);
            if (treeNode != null)
            {
                treeNode.Text = name;
            }
        }

        protected void RefreshAssociatedTreeNodeIcon(object tag, int imageIndex)
        {
            TreeNode treeNode = SelectedTree == null ? null : DoRecursion(SelectedTree.Nodes, tag);
            if (treeNode != null)
            {
                // Both indexes are set so that the icon does not change when the node is selected.
                treeNode.ImageIndex = imageIndex;
                treeNode.SelectedImageIndex = imageIndex;
            }
        }

        /// <summary>
        /// A global node shows the icon of its link node.
        /// </summary>
        protected int SetGlobalImageIndex(LinkNode linkNode)
        {
            return linkNode.IconId;
        }

        /// <summary>
        /// A point with a linked plug-in device shows the device's icon.
        /// </summary>
        protected void CorrectImageIndexWithPluginLink(ListViewItem item)
        {
            // Nothing happens until the device links have been read (device tree loaded) and the
            // small image list has come from the MDI parent.
            if (item.Tag is LinkNode linkNode && LinkedDevices != null && _masterSmallImageList != null)
            {
                // A link matches only when both the namespace id and the node id equal the link
                // node's.
                PluginPointDeviceLink link = LinkedDevices.FirstOrDefault(d => d.Namespace_ID == linkNode.NamespaceId && d.Node_ID == linkNode.Id);
                Bitmap icon = link == null ? null : PluginManager.PluginManager.Instance.GetIcon(link.PluginDeviceNamespace_Id);
                if (icon != null)
                {
                    // Each call that finds an icon appends a new image, even for an icon that is
                    // already in the list; for example, with 40 images the icon goes to index 40,
                    // and the item uses 40.
                    _masterSmallImageList.Images.Add(icon);
                    item.ImageIndex = _masterSmallImageList.Images.Count - 1;
                }
            }
        }

        #endregion

        /// <summary>
        /// The click of every menu and tool strip item: runs the command in the item's Tag.
        /// </summary>
        protected void ToolStripItem_Click(object sender, EventArgs e)
        {
            // A sender that is not a ToolStripItem, or a Tag that is not a CommandWithParam, does
            // nothing; any exception the command throws is shown through HandleUIException.
            try
            {
                ((sender as ToolStripItem)?.Tag as CommandWithParam)?.Execute();
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
        }

        protected void HandleUIException(Exception ex)
        {
            // The exception is traced, passed to the application's handler, and then shown as an
            // error box titled with the form's text.
            ex.WriteToTrace();
            AppContext.One.ExHandler.Handle(ex);
            MessageBox.Show(this, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        protected void HandleMissingFeatureException(Exception ex)
        {
            ex.WriteToTrace();
            // Unlike HandleUIException, this does not call the application's handler and shows an
            // information icon instead of an error icon.
            MessageBox.Show(this, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        protected void SaveFormInfoToUsersState()
        {
            // The state is saved only when the window is Normal, so closing while maximized or
            // minimized keeps the previously saved bounds, and the saved WindowState is always
            // Normal.
            if (WindowState == FormWindowState.Normal && !string.IsNullOrEmpty(_stateKey))
            {
                State[_stateKey] = new IDFormInfo { Location = Location, Size = Size, WindowState = WindowState, FormMiscState = FormInfo.FormMiscState };
            }
        }

        private TreeView SelectedTree
        {
            // The first TreeView on the selected tab; null when no tab is selected.
            get { return _tabControlMain.SelectedTab?.Controls.OfType<TreeView>().FirstOrDefault(); }
        }

        private void AddTab(TabPage tabPage, TreeView tree, string text)
        {
            tabPage.Text = text;
            tree.Dock = DockStyle.Fill;
            // Keeps the selected node highlighted while the focus is in the list view.
            tree.HideSelection = false;
            tree.AfterSelect += TreeAfterSelect;
            tree.MouseUp += ChildMouseUp;
            tabPage.Controls.Add(tree);
            _tabControlMain.TabPages.Add(tabPage);
        }

        private void HandleLoadEvent()
        {
            // In the designer there is no MDI parent or saved state to read.
            if (DesignMode)
            {
                return;
            }
            // If the form is not an MDI child of such a parent, the image lists and ASI stay null,
            // and icons and plug-in icons are not shown.
            if (MdiParent is IMainFormAccessMethods methods)
            {
                MasterLargeImageList = methods.LargeImageList();
                _masterSmallImageList = methods.SmallImageList();
                _accessSystemInterface = methods.GetASI();
                foreach (TreeView tree in new[] { _treeViewHardware, _treeViewAssets, _treeViewGlobals, _treeViewDevices, _treeViewNdeHardware })
                {
                    tree.ImageList = _masterSmallImageList;
                }
                _listViewItems.SmallImageList = _masterSmallImageList;
                _listViewItems.LargeImageList = MasterLargeImageList;
            }
            // A key that was never saved leaves the form's layout unchanged.
            if (!string.IsNullOrEmpty(_stateKey) && State.Contains(_stateKey))
            {
                var saved = (IDFormInfo)State[_stateKey];
                FormInfo.Location = saved.Location;
                FormInfo.Size = saved.Size;
                FormInfo.WindowState = saved.WindowState;
                FormInfo.FormMiscState = saved.FormMiscState;
                SetFormInfo();
            }
            // SelectedIndexChanged does not fire for the tab that is shown first, so the handler
            // is called here for it.
            HandleTabControlSelectedIndexChangedEvent(_tabControlMain, EventArgs.Empty);
        }

        private void TreeAfterSelect(object sender, TreeViewEventArgs e)
        {
            var tree = (TreeView)sender;
            // e.Node can be null, and that is treated like a node without a tag.
            object tag = e.Node?.Tag;
            if (tree == _treeViewHardware) _currentHardwareTag = tag;
            else if (tree == _treeViewAssets) _currentAssetTag = tag;
            else if (tree == _treeViewGlobals) _currentGlobalsTag = tag;
            else if (tree == _treeViewDevices) _currentDeviceDriverTag = tag;
            else if (tree == _treeViewNdeHardware) _currentNdeHardwareTag = tag;
            // The commands are set before the list is refreshed, and a node without a tag disables
            // them all.
            if (tag == null)
            {
                DisableAllCommands();
            }
            else
            {
                SetCommandOptions(e.Node);
            }
            RefreshListView(tree);
        }

        private void ChildMouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                // The mouse position is taken from the sender's client coordinates to the screen
                // and then into this form's client coordinates; for example, (10, 20) in a tree
                // whose client origin is at screen (300, 200) becomes (310, 220), less the form's
                // client origin.
                ExposeContextMenuFromChild(PointToClient(((Control)sender).PointToScreen(e.Location)));
            }
        }

        /// <summary>
        /// Puts the link nodes in the tree (the children that are tree nodes below them) and
        /// gives back the first root.
        /// </summary>
        private static TreeNode FillTree(TreeView tree, IEnumerable<LinkNode> linkNodes)
        {
            tree.BeginUpdate();
            try
            {
                tree.Nodes.Clear();
                // Roots are filtered only by licence, not by IsTreeNode as their children are.
                foreach (LinkNode linkNode in linkNodes.Where(n => n.IsLicensedToBeShownInTree()))
                {
                    tree.Nodes.Add(CreateTreeNode(linkNode));
                }
            }
            finally
            {
                tree.EndUpdate();
            }
            // The returned first root is stored by the callers as the tree's loaded marker, so an
            // empty tree is read again on the next Load call.
            return tree.Nodes.Count > 0 ? tree.Nodes[0] : null;
        }

        private static TreeNode CreateTreeNode(LinkNode linkNode)
        {
            var treeNode = new TreeNode(linkNode.Name, linkNode.IconId, linkNode.IconId) { Tag = linkNode };
            // Only children that are tree nodes and licensed are added, recursively; the others
            // appear only in the list view.
            foreach (LinkNode child in linkNode.Children.Where(c => c.IsTreeNode && c.IsLicensedToBeShownInTree()))
            {
                treeNode.Nodes.Add(CreateTreeNode(child));
            }
            // Each node's expansion follows the link node's IsExpanded flag.
            if (linkNode.IsExpanded)
            {
                treeNode.Expand();
            }
            return treeNode;
        }
    }
}
