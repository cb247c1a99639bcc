/*
 * Shows a form whose tab pages each hold a tree of tree nodes tagged with LinkNode objects, with a
 * list view of the selected node's children filtered by permission, license and SCP type. Menu,
 * tool strip and context items carry CommandWithParam tags from ConfigureToolStrip, and
 * SetCommandOptions sets their text, visibility and enabled state from the node's menu mask and
 * the user's roles. The Perform* entry points check through ExamineLinkNode that the object still
 * exists, check group security, open a dialog, wizard or plugin window, then patch or reload the
 * selected tab's tree. Edits and deletes gather SCP ids and may end in PromptForDownload.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Exceptions;
using TelmeVan.Access.Common.Services;
using TelmeVan.Access.Eventing.PluginDeviceStateUpdate;
using TelmeVan.AccessUI.Collections;
using TelmeVan.AccessUI.Collections.Global;
using TelmeVan.AccessUI.Commands;
using TelmeVan.AccessUI.Controls;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.Objects.Exceptions;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.ObjectWrappers;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Properties;
using TelmeVan.AccessUI.Reports;
using TelmeVan.AccessUI.Security;
using TelmeVan.AccessUI.StatusBar;
using TelmeVan.AccessUI.Utilities;
using TelmeVan.AccessUI.Wizards;
using TelmeVan.AccessUI.Wpf;
using TelmeVan.AccessUI.Wpf.PluginRefresh;
using TelmeVan.AccessUI.Wpf.SCPSelectDialog;
using TelmeVan.Common.Security;
using TelmeVan.Common.Windows.Forms;
using TelmeVan.Common.Wpf;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Licensing;
using TelmeVan.Premisys;
using TelmeVan.PluginManager;
using TelmeVan.PluginManager.Services;
using DownloadStatus = TelmeVan.Access.Common.DownloadStatus;
using SIOType = TelmeVan.Access.Common.SIOType;
using Cabinet = TelmeVan.AccessUI.Objects.Cabinet;
using Building = TelmeVan.AccessUI.Objects.Global.Building;
using TelmeVan.AccessUI.Objects.SystemGenerated;

namespace TelmeVan.AccessUI
{
    using Resources = TelmeVan.AccessUI.Properties.Resources;
    /// <summary>
    /// Summary description for ConfigHW.
    /// </summary>
    /// <seealso cref="TelmeVan.AccessUI.HardwareComponentTreeBase" />
    /// <seealso cref="TelmeVan.Common.Windows.Forms.IToolStripAble" />
    /// <seealso cref="TelmeVan.Common.Windows.Forms.IMenuStripAble" />
    public class ConfigHW : HardwareComponentTreeBase, IToolStripAble, IMenuStripAble
    {
        /// <summary>
        /// The state key dialog type
        /// </summary>
        private const string StatekeyHardwareConfig = "ConfigureHardware";
        /// <summary>
        /// The list view column sorter
        /// </summary>
        private readonly ListViewColumnSorter _listViewColumnSorter;
        /// <summary>
        /// The transaction handling client
        /// </summary>
        private readonly TelmeVan.Access.Common.Clients.TransactionHandlingClient _transactionHandlingClient;
        /// <summary>
        /// The user identity
        /// </summary>
        private readonly IDIdentity _userIdentity;

        /// <summary>
        /// Backing field for the Commands property; it stays null until that property is first
        /// read, which ConfigureToolStrip and SetCommandOptions do when they build item tags.
        /// </summary>
        private ConfigHWCommands _commands;

        /// <summary>
        /// Designer container that owns the image list and context menu; Dispose releases it when
        /// disposing is true.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ImageList _imageList;
        private System.Windows.Forms.ColumnHeader _colHeaderName;
        private System.Windows.Forms.ContextMenuStrip _contextMenuStrip;
        private System.Windows.Forms.ToolStripMenuItem _contextMenuAdd;
        private System.Windows.Forms.ToolStripMenuItem _contextMenuEdit;
        private System.Windows.Forms.ToolStripMenuItem _contextMenuDelete;
        private System.Windows.Forms.ToolStripMenuItem _contextMenuRemoveDoorFromGroup;
        private System.Windows.Forms.ToolStripMenuItem _contextMenuStatistics;
        private System.Windows.Forms.ToolStripMenuItem _contextMenuRefresh;
        private System.Windows.Forms.ToolStripMenuItem _contextMenuDownload;
        private System.Windows.Forms.ToolStrip toolStrip;
        private System.Windows.Forms.ToolStripButton toolStripButtonAdd;
        private System.Windows.Forms.ToolStripButton toolStripButtonEdit;
        private System.Windows.Forms.ToolStripButton toolStripButtonDelete;
        private System.Windows.Forms.ToolStripButton toolStripButtonDownload;
        private System.Windows.Forms.ToolStripButton toolStripButtonFirmware;
        private System.Windows.Forms.ToolStripButton toolStripButtonDeleteDoorElevator;
        private System.Windows.Forms.ToolStripButton toolStripButtonRefresh;
        private System.Windows.Forms.MenuStrip menuStrip1;
        private System.Windows.Forms.ToolStripMenuItem configureToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem addToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem editToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem deleteToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem downloadToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem refreshToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem firmwareToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem settingsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem viewToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem iconMappingsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem iconsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem listToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem detailsToolStripMenuItem;
        /// <summary>
        /// Polling context item; the designer makes it check on click and starts it checked, and
        /// SubscribeStrips routes its click to the shared handler like the others.
        /// </summary>
        private System.Windows.Forms.ToolStripMenuItem _contextMenuPollingToolStripMenuItem;
        /// <summary>
        /// Parent context item for lock collection firmware updates; its two drop-down items carry
        /// the offline and online commands, while this item itself gets no click subscription and
        /// no tag.
        /// </summary>
        private System.Windows.Forms.ToolStripMenuItem _contextMenuFirmwareUpdateLockCollection;
        private System.Windows.Forms.ToolStripMenuItem _contextMenuLink;
        /// <summary>
        /// Menu strip twin of _contextMenuLink; SetCommandOptions shows both for a Door whose
        /// reader maps to the Gateway SIO type.
        /// </summary>
        private System.Windows.Forms.ToolStripMenuItem _toolStripMenuItemLink;
        private System.Windows.Forms.ToolStripMenuItem _contextMenuUnlinkOnlineDoors;
        /// <summary>
        /// Menu strip twin of _contextMenuUnlinkOnlineDoors; both are shown for an
        /// OfflineLockCollection node and share one enabled state.
        /// </summary>
        private System.Windows.Forms.ToolStripMenuItem _toolStripMenuItemLinkUnlinkDoors;
        private System.Windows.Forms.ToolStripMenuItem _contextMenuDiagnostics;
        private System.Windows.Forms.ToolStripMenuItem _contextMenuFirmwareUpdateOfflineLockCollection;
        private System.Windows.Forms.ToolStripMenuItem _contextMenuFirmwareUpdateOnlineLockCollection;
        private System.Windows.Forms.ToolStripMenuItem _contextMenuFirmwareUpdateSingleLock;
        private System.Windows.Forms.ToolStripMenuItem _contextMenuFirmwareUpdateSingleGateway;

        internal ConfigHWCommands Commands
        {
            // Lazily builds the command set bound to this form, so the first ConfigureToolStrip or
            // SetCommandOptions call creates it and later calls reuse the same instance and its
            // command objects.
            get { return _commands ?? (_commands = new ConfigHWCommands(this)); }
        }

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ConfigHW"/> class.
        /// </summary>
        public ConfigHW()
            : base(StatekeyHardwareConfig)
        {
            // This call is required by the Windows Form Designer.
            InitializeComponent();

            // Scales the context menu image size by the base form's _scalingFactor; the cast
            // truncates, so a 16 pixel width with factor 1.3 gives 20.8 and becomes 20, while
            // factor 1.5 gives 24.
            var width = (int)(_contextMenuStrip.ImageScalingSize.Width * _scalingFactor);
            var height = (int)(_contextMenuStrip.ImageScalingSize.Height * _scalingFactor);
            _contextMenuStrip.ImageScalingSize = new Size(width, height);

            // Runs after InitializeComponent, so it replaces the Details view the designer set;
            // the View menu items later switch it through CommandListViewState tags.
            _listViewItems.View = View.LargeIcon;
            _listViewItems.ShowPlugins = false;
            _listViewColumnSorter = new ListViewColumnSorter();
            // The sorter is attached once here; _listViewItems_ColumnClick then changes its column
            // and order and calls Sort, so the list re-sorts without a new comparer.
            _listViewItems.ListViewItemSorter = _listViewColumnSorter;

            // Users without the plugin management role lose the devices tab; with the tab removed
            // it cannot become SelectedTab, so the _tabPageDevices branches elsewhere do not run
            // for them.
            if (!System.Threading.Thread.CurrentPrincipal.IsInRole(RoleName.PluginManagement))
            {
                _tabControlMain.TabPages.Remove(_tabPageDevices);
            }

            // Must follow InitializeComponent because the strip items are created there; calling
            // SubscribeStrips a second time would add a second handler to every item.
            SubscribeStrips();
            // Reads the ShowSettingsMenu setting with "False" as its default; Convert.ToBoolean
            // accepts "True" or "False" in any case, and other text throws a FormatException out
            // of the constructor.
            settingsToolStripMenuItem.Visible = Convert.ToBoolean(TelmeVan.Premisys.ConfigValue.ReadValue("ShowSettingsMenu", "False"));

            _transactionHandlingClient = new TelmeVan.Access.Common.Clients.TransactionHandlingClient();
            // Connects without blocking on the flag passed as false, and only when the client
            // reports that a connection is required; Dispose disconnects it again.
            if (_transactionHandlingClient.IsConnectRequired)
            {
                _transactionHandlingClient.Connect(false);
            }
            // The current principal's identity is cast to IDIdentity, so a principal carrying
            // another identity type throws InvalidCastException here; the stored identity is later
            // passed into polling user action transactions.
            _userIdentity = (IDIdentity)System.Threading.Thread.CurrentPrincipal.Identity;
        }

        #endregion

        #region Class Properties

        #region ImageList

        /// <summary>
        /// Gets the image list.
        /// </summary>
        /// <value>
        /// The image list.
        /// </value>
        public ImageList ImageList { get { return _imageList; } }

        #endregion ImageList

        #endregion Class Properties

        #region Helper Functions Needed

        /// <summary>
        /// Processes the items for edit.
        /// </summary>
        /// <param name="tag">The tag.</param>
        /// <param name="node">The node.</param>
        private void ProcessItemsForEdit(object tag, object node)
        {
            // Edit entry for one tag: the cast to LinkNode and the existence check come first,
            // then collections and single objects go to separate handlers; database exceptions
            // escape wrapped as FatalDataException while other exceptions are reported through
            // HandleUIException.
            try
            {
                LinkNode linkNode = (LinkNode)tag;
                // Asks the link node manager whether the object behind the node was deleted
                // meanwhile, so no dialog opens for stale data.
                var resultItem = LinkNodeManager.Instance.ExamineLinkNode(linkNode);
                if (resultItem.ResultType != LinkNodeResultType.Deleted)
                {
                    if (linkNode.IsCollection)
                    {
                        ProcessCollectionItemForEdit(linkNode, node);
                    }
                    else
                    {
                        ProcessObjectItemForEdit(linkNode, node);
                    }
                }
                else
                {
                    // A deleted object gets a notice and the selected tab's tree is rebuilt so the
                    // stale node disappears.
                    MessageBox.Show(Constant.DataDeleted, Constant.DataChangeTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    ReloadTree();
                }
            }
            catch (IDDataException dbex)
            {
                // Wraps the database exception, keeping it as inner exception, and rethrows so it
                // is not swallowed by the general handler below.
                var fde = new FatalDataException(dbex.Message, dbex);
                throw fde;
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
        }

        /// <summary>
        /// Processes the collection item for edit.
        /// </summary>
        /// <param name="linkNode">The link node.</param>
        /// <param name="node">The node.</param>
        private void ProcessCollectionItemForEdit(LinkNode linkNode, object node)
        {
            // Edits a collection: security is read before the permission test so
            // MapGroupIdToSecurity is current, then the properties dialog runs and its result
            // decides whether to rename, reload or only refresh the commands.
            var collection = linkNode.AccessCollectionLink;

            // Loads the collection's security data; the View check on the next line reads the
            // group mapping that this call fills.
            collection.ReadSecurity();
            if (GroupSecurity.UserHasObjectPermission(collection.MapGroupIdToSecurity, AccessPermissionType.View))
            {
                var beforeName = collection.Name;
                // OK means the collection was saved, Yes asks for a tree reload, and other results
                // leave the view as it is apart from refreshing command options.
                var dr = collection.PropertiesDialog(MasterLargeImageList);
                if (dr == DialogResult.OK)
                {
                    // A tree node edit renames the tree's selected node and copies name,
                    // description and timestamp into the link node, so the list view rebuilt next
                    // shows the new values.
                    if (node is TreeNode)
                    {
                        var tree = ((TreeNode)node).TreeView;
                        tree.SelectedNode.Text = collection.Name;
                        linkNode.Name = collection.Name;
                        linkNode.Description = collection.Description;
                        linkNode.ModifiedDateTime = collection.Modified_TimeStamp;
                        RefreshListView(tree);
                    }
                    else if (node is ListViewItem)
                    {
                        // For a list item, the first selected item takes the new name, and the
                        // matching tree node is then found through the tree of the selected tab.
                        _listViewItems.SelectedItems[0].Text = collection.Name;
                        linkNode.Name = collection.Name;
                        linkNode.Description = collection.Description;
                        linkNode.ModifiedDateTime = collection.Modified_TimeStamp;
                        TreeView tree = null;
                        // Picks the tree by the selected tab; the five tab pages map one to one
                        // onto the five tree views.
                        if (_tabControlMain.SelectedTab == _tabPageAssets)
                        {
                            tree = _treeViewAssets;
                        }
                        else if (_tabControlMain.SelectedTab == _tabPageHardware)
                        {
                            tree = _treeViewHardware;
                        }
                        else if (_tabControlMain.SelectedTab == _tabPageGlobals) 
                        {
                            tree = _treeViewGlobals;
                        }
                        else if (_tabControlMain.SelectedTab == _tabPageDevices) 
                        {
                            tree = _treeViewDevices;
                        }
                        else if (_tabControlMain.SelectedTab == _tabPageNdeHardware)
                        {
                            tree = _treeViewNdeHardware;
                        }
                        // A collection missing from the selected tab's tree only skips the
                        // rename.
                        var currentNode = DoRecursion(tree.Nodes, linkNode);
                        if (currentNode != null)
                        {
                            currentNode.Text = collection.Name;
                        }
                        RefreshListView(tree);
                    }
                }
                else if (dr == DialogResult.Yes)
                {
                    // Yes from the dialog rebuilds the selected tab's tree rather than patching
                    // single nodes.
                    ReloadTree();
                }
                // Runs after OK, Yes and other results alike, so menu labels reflect the
                // collection's state after the dialog.
                SetCommandOptions(node);
            }
            else
            {
                MessageBox.Show
                (
                    TelmeVan.Access.Common.ResUI.View_access_is_denied_,
                    TelmeVan.Access.Common.ResUI.Access_Is_Denied,
                    MessageBoxButtons.OK, MessageBoxIcon.Hand
                );
            }
        }

        /// <summary>
        /// Processes the object item for edit.
        /// </summary>
        /// <param name="linkNode">The link node.</param>
        /// <param name="node">The node.</param>
        private void ProcessObjectItemForEdit(LinkNode linkNode, object node)
        {
            // Edits one object: it is re-read, its DownloadRequired flag is cleared so only
            // changes made in this edit raise it, then a map window, properties dialog, plugin
            // window or wizard opens, and the result drives tree updates and a possible download
            // prompt.
            var scpIdsForDownload = new List<int>();
            var refreshPlugin = false;
            var single = linkNode.AccessObjectLink;

            // Reloads the object so the dialog starts from stored data, not from values cached in
            // the link node.
            single.Read();
            // Cleared before the dialog; the dialog or wizard sets it again when a saved change
            // needs a download, and the checks at the end of this method read it.
            single.DownloadRequired = false;

            if (GroupSecurity.UserHasObjectPermission(single.MapGroupIdToSecurity, AccessPermissionType.View))
            {
                if (single is Map)
                {
                    // Maps open in a map window instead of a dialog, and this branch skips the
                    // result handling and download prompt that follow in the else branch.
                    HandleMapEdit((Map)single, MonitorTransMap.DisplayMode.Config);
                } 
                else if (single.UserHasComponentPermission(AccessPermissionType.View))
                {
                    var dialogResult = DialogResult.Abort;
                    if (single.IsWinform)
                    {
                        string message;
                        // Input and output points under an SIO type matched by IsSchlageComponent
                        // get an information message instead of a dialog, leaving dialogResult at
                        // Abort so no tree update follows.
                        if (IsSchlageComponent(linkNode, out message))
                        {
                            DisplaySchlageNotConfigurableMessage(message);
                        }
                        else
                        {
                            // An EngageLock dialog needs both NDE holiday and time zone nodes;
                            // either property is null when FindTreeLinkNode finds no such node in
                            // the NDE tree, and then a permission message replaces the dialog.
                            if (single is EngageLock &&
                                (NdeHolidayCollection == null || NdeTimeZoneCollection == null))
                            {
                                MessageBox.Show(TelmeVan.Access.Common.ResUI.This_object_is_built_using_objects_you_do_not_have_permission_to_view___Please_notify_your_Security_Administrator_, TelmeVan.Access.Common.ResUI.Permission_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                            }
                            else
                            {
                                dialogResult = single.PropertiesDialog(MasterLargeImageList, false);
                            }
                        }
                    }
                    else if (single is Plugin)
                    {
                        // The plugin window also reports through refreshPlugin whether the device
                        // must be refreshed after an OK result.
                        dialogResult = RunPluginConfigurationWindow((Plugin)single, out refreshPlugin);
                    }
                    else
                    {
                        // Objects that are neither WinForms nor plugins go through the trigger
                        // wizards; the wizard saves changes itself, so its download change result
                        // is posted to the status bar right away.
                        dialogResult = RunWizard(single);
                        UpdateDownloadStatus(single.ChangeResult);
                    }
                    // OK means the object was saved: names, icons and trees are brought in line
                    // and dependent trees are reloaded by object type.
                    if (dialogResult == DialogResult.OK)
                    {
                        if (node is TreeNode)
                        {
                            var tree = ((TreeNode)node).TreeView;
                            // A tree node edit assumes the edited node is the tree's selected node
                            // and renames that one.
                            tree.SelectedNode.Text = single.Name;
                        }
                        else if (node is ListViewItem)
                        {
                            var lvi = ((ListViewItem)node);
                            lvi.Text = single.Name;
                            // The list item's icon is recomputed because an edit can change what
                            // SetGlobalImageIndex derives from the link node.
                            lvi.ImageIndex = SetGlobalImageIndex(linkNode);
                            TreeView tree = null;
                            if (_tabControlMain.SelectedTab == _tabPageAssets)
                            {
                                tree = _treeViewAssets;
                            }
                            else if (_tabControlMain.SelectedTab == _tabPageHardware)
                            {
                                tree = _treeViewHardware;
                            }
                            else if (_tabControlMain.SelectedTab == _tabPageGlobals)
                            {
                                tree = _treeViewGlobals;
                            }
                            else if (_tabControlMain.SelectedTab == _tabPageDevices)
                            {
                                tree = _treeViewDevices;
                            }
                            else if (_tabControlMain.SelectedTab == _tabPageNdeHardware)
                            {
                                tree = _treeViewNdeHardware;
                            }
                            // The tree node with the same link node is located so the tree shows
                            // the new name as well; a node absent from that tree is simply not
                            // renamed.
                            var currentNode = DoRecursion(tree.Nodes, linkNode);
                            if (currentNode != null)
                            {
                                currentNode.Text = single.Name;
                            }
                            RefreshListView(tree);
                        }

                        // A RalvariaReader edit can leave the link children out of step with the
                        // collection. More link children than collection items forces a hardware
                        // tree reload.
                        if (single is RalvariaReader && single.Parent != null && linkNode.Parent != null && linkNode.Parent.Children.Count > ((RalvariaReaderCollection)single.Parent).ToList().Count)
                        {
                            ReloadHardwareTreeView(false);
                        }

                        // Copies the saved values back into the link node, which is what the tree
                        // and list view read when they are rebuilt.
                        linkNode.Name = single.Name;
                        linkNode.Description = single.Description;
                        linkNode.ModifiedDateTime = single.Modified_TimeStamp;

                        // Runs RefreshPluginDevice when the plugin window asked for it, which
                        // re-reads the device and its child links.
                        if (refreshPlugin)
                        {
                            RefreshPluginDevice(node);
                        }
                        SetCommandOptions(node);

                        // A saved SCP reloads the hardware tree and then sends polling actions if
                        // its polling setting changed in the dialog.
                        var scp = single as SCP;
                        if (scp != null)
                        {
                            ReloadHardwareTreeView(false);
                            TogglePollingSendUserAction(scp);
                        }

                        // Cabinets are shown in the globals tree, so that view is rebuilt and its
                        // cabinet node selected.
                        if (single is Cabinet)
                        {
                            RefreshTreeForCabinets();
                        }

                        // EngageLock and Gateway objects appear in the NDE hardware tree, which is
                        // rebuilt to show the change.
                        if (single is EngageLock || single is Gateway)
                        {
                            ReloadNdeHardwareTreeView(false);
                        }

                    }
                    else if (dialogResult == DialogResult.Cancel)
                    {
                        // A cancelled edit of a Gateway with IsFdred set drops its current linked
                        // devices and reloads the tree, discarding links made in the cancelled
                        // dialog.
                        var gate = single as Gateway;
                        if (gate != null && gate.IsFdred)
                        {
                            gate.CurrentLinkedDevices.Clear();
                            ReloadTree();
                        }
                    }
                    else if (dialogResult == DialogResult.Yes)
                    {
                        // Yes from a dialog or wizard asks for a rebuild of the selected tab's
                        // tree.
                        ReloadTree();
                    }


                    if (single is TimeZone)
                    {
                        // Finds the SCPs that hold this time zone; for example a time zone stored
                        // on SCPs 3 and 5 gives [3, 5], and a time zone stored on none gives an
                        // empty list, which clears the download need.
                        scpIdsForDownload = GetDownloadScpIdsByTimeZone(new List<int>{(int)single.Node_ID});
                        if (!scpIdsForDownload.Any())
                        {
                            single.DownloadRequired = false;
                        }
                    }

                    var access = single as AccessGroupGlobal;
                    if (access != null)
                    {
                        // An access group takes its SCP ids from its affected controllers; its
                        // DownloadRequired flag is left as the dialog set it.
                        scpIdsForDownload = access.AffectedControllers.Select(scp => scp.SCP_ID).ToList();
                    }

                    var building = single as Building;
                    if (building != null)
                    {
                        // A building's SCP ids come from the lockdown module; with none, the
                        // download need is cleared as for time zones.
                        scpIdsForDownload = LockdownModule.GetScpidsForBuilding(building.BuildingId).Select(x => (int)x).ToList();
                        if (!scpIdsForDownload.Any())
                        {
                            single.DownloadRequired = false;
                        }
                    }
                    var trigger = single as Trigger;
                    if (trigger != null && !trigger.IsCrossController)
                    {
                        // A trigger bound to one controller adds that controller id to the list,
                        // while a cross-controller trigger adds none.
                        scpIdsForDownload.Add(trigger.ControllerId);
                    }

                    // The prompt runs with the gathered ids; an empty list makes PromptForDownload
                    // fall back to the dialog for this link node.
                    if (single.DownloadRequired)
                    {
                        PromptForDownload(single, linkNode, scpIdsForDownload);
                    }
                }
                else
                {
                    // Shown when the user may view the object's group but lacks component
                    // permission on something the object is built from.
                    MessageBox.Show
                    (
                        TelmeVan.Access.Common.ResUI.This_object_is_built_using_objects_you_do_not_have_permission_to_view___Please_notify_your_Security_Administrator_,
                        TelmeVan.Access.Common.ResUI.Permission_Error,
                        MessageBoxButtons.OK, MessageBoxIcon.Hand
                    );
                }
            }
            else
            {
                MessageBox.Show
                (
                    TelmeVan.Access.Common.ResUI.View_access_is_denied_,
                    TelmeVan.Access.Common.ResUI.Access_Is_Denied,
                    MessageBoxButtons.OK, MessageBoxIcon.Hand
                );
            }
        }

        /// <summary>
        /// Determines whether [is schlage component] [the specified link node].
        /// </summary>
        /// <param name="linkNode">The link node.</param>
        /// <param name="message">The message.</param>
        /// <returns></returns>
        private static bool IsSchlageComponent(LinkNode linkNode, out string message)
        {
            // Only Input, Output and Reader nodes are tested; their grandparent link node is taken
            // as the SIO that owns the point collection they sit in.
            var isSchlageComponent = false;
            LinkNode siocLinkNode = null;
            message = string.Empty;

            if (linkNode.AccessObjectLink is Input ||
                linkNode.AccessObjectLink is Output ||
                linkNode.AccessObjectLink is Reader)
            {
                if (linkNode.Parent != null)
                {
                    siocLinkNode = linkNode.Parent.Parent;
                }
            }

            SIO sio = null;
            if (siocLinkNode != null && siocLinkNode.AccessObjectLink != null)
            {
                sio = (SIO)siocLinkNode.AccessObjectLink;
                // Ace20, Nsc and Gateway SIO types count for this check.
                isSchlageComponent = sio.SIOType_ID == (int)SIOType.Ace20 ||
                                     sio.SIOType_ID == (int)SIOType.Nsc ||
                                     sio.SIOType_ID == (int)SIOType.Gateway;
            }

            if (isSchlageComponent)
            {
                // Builds the message even for readers; inputs and outputs get their own
                // placeholder text, readers an empty one.
                var dependancies = string.Empty;
                if (linkNode.AccessObjectLink is Input)
                {
                    dependancies = ResUI.SchlageInputsPlaceholder;
                }
                if (linkNode.AccessObjectLink is Output)
                {
                    dependancies = ResUI.SchlageOutputsPlaceholder;
                }
                // Gateway SIOs get the gateway wording, the other two types the shared points
                // wording, both formatted with the placeholder.
                message = sio.SIOType_ID == (int)SIOType.Gateway ? 
                    string.Format(ResUI.GatewayPointsNotConfigurableMessage, dependancies)
                    : string.Format(ResUI.SchlagePointsNotConfigurableMessage, dependancies);
            }

            // Readers are excluded from the result, so a reader under an Nsc SIO gets a message
            // built but returns false and still opens its properties dialog.
            return isSchlageComponent && !(linkNode.AccessObjectLink is Reader);
        }

        /// <summary>
        /// Displays the schlage not configurable message.
        /// </summary>
        /// <param name="message">The message.</param>
        private static void DisplaySchlageNotConfigurableMessage(string message)
        {
            // Shows the message built by IsSchlageComponent as information, with no choice but OK.
            MessageBox.Show(message, ResUI.SchlagePointsNotConfigurableHeader, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        /// Runs the wizard.
        /// </summary>
        /// <param name="single">The single.</param>
        internal DialogResult RunWizard(AccessBO single)
        {
            // The Triggers node belongs to the globals tree, so that tree is loaded first when
            // GlobalLinkNodes is still null.
            if (GlobalLinkNodes == null)
            {
                LoadGlobalsTreeView(false);
            }

            var result = DialogResult.Abort;

            var node = Triggers;
            // The global trigger collection is created on first use and cached on the node, since
            // every wizard below needs it.
            if (node.AccessCollectionLink == null)
            {
                node.AccessCollectionLink = LinkNodeManager.CreateAccessCollection(node);
            }
            var collection = (GlobalTriggerCollection)node.AccessCollectionLink;

            // The type tests run in this order, so an object matching several types goes to the
            // first matching wizard; the out value returned by each wizard is not used further
            // here.
            if (single is TriggerAction)
            {
                var ta = (TriggerAction)single;
                result = RunWizard(new ActionWizardPageFunction(collection, ta, MasterLargeImageList, false), out ta);
            }
            else if (single is TriggerActionGroup)
            {
                var tag = (TriggerActionGroup)single;
                result = RunWizard(new ActionGroupWizardPageFunction(collection, tag, MasterLargeImageList, false), out tag);
            }
            else if (single is TriggerProcedure)
            {
                var tp = (TriggerProcedure)single;
                result = RunWizard(new ProcedureWizardPageFunction(collection, tp, MasterLargeImageList, false), out tp);
            }
            else if (single is Trigger)
            {
                var t = (Trigger)single;
                result = RunWizard(new TriggerWizardPageFunction(collection, t, MasterLargeImageList, false), out t);
            }
            else
            {
                // Objects matched by none of the four wizard types raise an exception rather than
                // returning Abort.
                throw new TelmeVanException(TelmeVan.AccessUI.Properties.Resources.UnableToDetermineDialogType);
            }
            return result;
        }

        /// <summary>
        /// Processes the items for delete.
        /// </summary>
        /// <param name="tag">The tag.</param>
        /// <param name="node">The node.</param>
        private void ProcessItemsForDelete(object tag, object node)
        {
            // Delete entry for one tag: download SCP ids are gathered first, then permission,
            // ignore rules and child permissions are checked before the delete dialog, and after a
            // confirmed delete the tree, list view, status bar and plugin monitoring are updated
            // before a possible download prompt.
            bool downloadRequired = false;
            var scpIdsForDownload = new List<int>();
            try
            {
                LinkNode linkNode = (LinkNode)tag;
                var resultItem = LinkNodeManager.Instance.ExamineLinkNode(linkNode);
                if (resultItem.ResultType != LinkNodeResultType.Deleted)
                {
                    if (!linkNode.IsCollection)
                    {
                        AccessBO single = linkNode.AccessObjectLink;
                        // Only the security data is read here, enough for the Delete permission
                        // test and the dialog.
                        single.ReadSecurity();

                        if (single is TimeZone)
                        {
                            // Ids are gathered before deletion; a time zone used by no SCP makes
                            // DownloadRequired false so no prompt follows.
                            scpIdsForDownload = GetDownloadScpIdsByTimeZone(new List<int>{(int)single.Node_ID});
                            single.DownloadRequired = scpIdsForDownload.Any();
                        }

                        var access = single as AccessGroupGlobal;
                        if (access != null)
                        {
                            // An access group needs a download exactly when it has affected
                            // controllers.
                            scpIdsForDownload = access.AffectedControllers.Select(scp => scp.SCP_ID).ToList();
                            access.DownloadRequired = scpIdsForDownload.Any();
                        }

                        var building = single as Building;
                        if (building != null)
                        {
                            // A building needs a download exactly when the lockdown module returns
                            // SCPs for it.
                            scpIdsForDownload = LockdownModule.GetScpidsForBuilding(building.BuildingId).Select(x => (int)x).ToList();
                            building.DownloadRequired = scpIdsForDownload.Any();
                        }
                        var trigger = single as Trigger;
                        if (trigger != null && !trigger.IsCrossController)
                        {
                            // A single-controller trigger always asks for a download of its own
                            // controller.
                            scpIdsForDownload.Add(trigger.ControllerId);
                            trigger.DownloadRequired = true;
                        }

                        if (GroupSecurity.UserHasObjectPermission(
                            single.MapGroupIdToSecurity, AccessPermissionType.Delete))
                        {
							// Strike, Camera, Intercom and Relay SIOs and system-generated objects
							// are skipped without a dialog or message.
							if (!IgnoreDeletion(single))
							{
								var parent = linkNode.Parent;

								// Need to grab parent node AccessCollectionLink, if not available
								if (parent.AccessCollectionLink == null)
                                {
									// The parent's collection is created when the parent link node
									// has none, because RemoveChild is called on it after the
									// dialog.
									parent.AccessCollectionLink =
										LinkNodeManager.CreateAccessCollection(parent);
								}
								var parentNode = linkNode.Parent.AccessCollectionLink;

								// Deletion is refused when a child object denies the user; a
								// cabinet replaces this test with a recursive check of its cabinet
								// links for Delete permission.
								var doObjectsHavePermissionDenied =
									LinkNode.DoChildObjectsHavePermissionDenied(linkNode);
								var cabinetObject = single as Cabinet;
								if (cabinetObject != null)
								{
									doObjectsHavePermissionDenied =
										cabinetObject.ReadCabinetLinksRecursive(AccessPermissionType.Delete);
								}

                                if (!doObjectsHavePermissionDenied)
                                {
	                                // The dialog returns both the result and the list of items it
	                                // deleted, which RemoveDeletedRelatedItems uses.
	                                var dialogResult = single.DeleteDialog();
	                                if (dialogResult.Result == System.Windows.Forms.DialogResult.OK)
	                                {
		                                // Removes the object from the parent collection in memory
		                                // after the dialog confirmed the delete.
		                                parentNode.RemoveChild(single);
		                                // The linked device list is reloaded only if the deleted
		                                // object matched one of its entries by namespace and node
		                                // id.
		                                if (LinkedDevices.Any(s => s.Namespace_ID == single.NameSpaceID && s.Node_ID == single.Node_ID))
		                                {
			                                LinkedDevices = PluginPointDeviceLink.LinkedDevices;
		                                }

		                                TreeView tree = null;
		                                TreeNode rootNode = null;
		                                TreeNode currentNode = null;
		                                TreeNode nodeToSelect = null;

		                                // Each tab gives its tree, root, the deleted node and the
		                                // parent's node; on the hardware and globals tabs the
		                                // globals tree is also reloaded.
		                                if (_tabControlMain.SelectedTab == _tabPageAssets)
		                                {
			                                tree = _treeViewAssets;
			                                rootNode = _assetRootNode;
			                                currentNode = DoRecursion(_treeViewAssets.Nodes, linkNode);
			                                nodeToSelect = DoRecursion(_treeViewAssets.Nodes, parent);
		                                }
		                                else if (_tabControlMain.SelectedTab == _tabPageHardware)
		                                {
			                                tree = _treeViewHardware;
			                                rootNode = _hardwareRootNode;
			                                currentNode = DoRecursion(_treeViewHardware.Nodes, linkNode);
			                                nodeToSelect = DoRecursion(_treeViewHardware.Nodes, parent);
			                                ReloadGlobalsTreeView(false);
		                                }
		                                else if (_tabControlMain.SelectedTab == _tabPageGlobals)
		                                {
			                                tree = _treeViewGlobals;
			                                rootNode = _globalsRootNode;
			                                currentNode = DoRecursion(_treeViewGlobals.Nodes, linkNode);
			                                nodeToSelect = DoRecursion(_treeViewGlobals.Nodes, parent);
			                                ReloadGlobalsTreeView(false);
		                                }
		                                else if (_tabControlMain.SelectedTab == _tabPageDevices)
		                                {
			                                tree = _treeViewDevices;
			                                rootNode = _deviceDriverRootNode;
			                                currentNode = DoRecursion(_treeViewDevices.Nodes, linkNode);
			                                nodeToSelect = DoRecursion(_treeViewDevices.Nodes, parent);
		                                }
		                                else if (_tabControlMain.SelectedTab == _tabPageNdeHardware)
		                                {
			                                tree = _treeViewNdeHardware;
			                                rootNode = _ndeHardwareRootNode;
			                                currentNode = DoRecursion(_treeViewNdeHardware.Nodes, linkNode);
			                                nodeToSelect = DoRecursion(_treeViewNdeHardware.Nodes, parent);
		                                }

		                                // Removes the deleted tree node and drops it from the
		                                // state-monitored list so no state updates target it.
		                                if (currentNode != null)
		                                {
			                                tree.Nodes.Remove(currentNode);
                                            _stateMonitoredTreeNodes.Remove(currentNode);
		                                }

		                                // Removes the deleted items from the globals or alarm
		                                // acknowledge link lists too, so those lists do not keep
		                                // nodes for deleted objects.
		                                RemoveDeletedRelatedItems(parentNode, dialogResult);

		                                // The parent's node becomes the selection; if it was not
		                                // found, SetCommandOptions receives null and falls back to
		                                // the current tab's stored tag.
		                                tree.SelectedNode = nodeToSelect;
		                                tree.Focus();
		                                tree.Select();
		                                SetCommandOptions(nodeToSelect);

		                                RefreshListView(tree);
		                                // Posts the delete's download change to the status bar.
		                                UpdateDownloadStatus(single.ChangeResult);

		                                var plugin = single as Plugin;
		                                if (plugin != null)
		                                {
		                                    // Deleted plugins are announced to clients and, when
		                                    // state monitored, unregistered from the plugin
		                                    // manager.
		                                    PluginDeviceStateManager.Instance.NotifyAllClientsAboutPluginDeviceStateUpdate(
		                                        new PluginDeviceStateUpdateEvent(plugin.NameSpaceID, plugin.Node_ID, null,
		                                            PluginDeviceStateUpdateAction.Deleted));

		                                    if (plugin.IsStateMonitored)
		                                    {
		                                        PluginManager.PluginManager.Instance.UnRegisterStateMonitoring(plugin.NameSpaceID, plugin.Configuration);
		                                    }
		                                }
		                            }
		                            else if (dialogResult.Result == System.Windows.Forms.DialogResult.OK &&
		                                     single is Map)
		                            {
		                                var mapId = ((Map)single).MapId;
		                                var mapControl = MonitorTransMap.FindAlreadyOpenMap(mapId, null, MdiParent);
		                                if (mapControl != null)
		                                {
		                                    mapControl.Close();
		                                }
		                            }
		                            else if (single is Cabinet)
		                            {
		                                RefreshTreeForCabinets();
		                            }
		                            else if (single is EngageLock || single is NdeSite)
		                            {
		                                ReloadNdeHardwareTreeView(false);
		                            }
		                            // Without a confirmed delete no download is needed, whatever
		                            // the gathering above decided.
		                            if (dialogResult.Result != System.Windows.Forms.DialogResult.OK)
		                            {
		                                single.DownloadRequired = false;
		                            }
		                            // Same capture-then-clear pattern as for collections. downloadRequired
		                            // carries the need for a download past the reset, so
		                            // PromptForDownload runs after the tree work is done.
		                            downloadRequired = single.DownloadRequired;
		                            single.DownloadRequired = false;
	                            } else
	                            {
		                            MessageBox.Show(
			                            TelmeVan.Access.Common.ResUI.
				                            Delete_all_access_is_denied__Insufficient_permission_to_view_or_delete_one_or_more_child_items,
			                            TelmeVan.Access.Common.ResUI.Access_Is_Denied,
			                            MessageBoxButtons.OK, MessageBoxIcon.Hand);
                                }
							}
						}
                        else
                        {
	                        MessageBox.Show(
		                        TelmeVan.Access.Common.ResUI.Delete_access_is_denied_,
		                        TelmeVan.Access.Common.ResUI.Access_Is_Denied,
		                        MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        }
                    }
                    else
                    {	
                        // Collection delete: security is read, then Delete permission on the
                        // collection and on its children is checked before anything is removed.
                        var collection = linkNode.AccessCollectionLink;
                        collection.ReadSecurity();
                        
                        if (GroupSecurity.UserHasObjectPermission(
                            collection.MapGroupIdToSecurity, AccessPermissionType.Delete))
                        {    
							var containsChildObjectWithPermissionDenied = false;
							if (linkNode.AccessCollectionLink != null)
							{
								// Each child gets its object created when missing and its security
								// read; the loop stops at the first child the user may not delete.
								foreach (var childLinkNode in linkNode.Children)
								{
									if (childLinkNode.AccessObjectLink == null)
									{
										childLinkNode.AccessObjectLink = LinkNodeManager.CreateAccessObject(childLinkNode);
									}
									var childObject = childLinkNode.AccessObjectLink;
									childObject.ReadSecurity();
									if (!GroupSecurity.UserHasObjectPermission(
										childObject.MapGroupIdToSecurity, AccessPermissionType.Delete))
									{
										containsChildObjectWithPermissionDenied = true;
										break;
									}
								}
							}
							else
							{

								// With no collection object on the link node, the shared LinkNode
								// helper does the child permission test.
								containsChildObjectWithPermissionDenied =
									LinkNode.DoChildObjectsHavePermissionDenied(linkNode);
							}

                            if (!containsChildObjectWithPermissionDenied)
                            {
                                // Strike, Camera, Intercom and Relay SIOs are taken out of the
                                // collection and its link before the dialog, so the delete does
                                // not touch them; they are added back on every path below that
                                // follows the dialog.
                                var itemsToKeep = RemoveItemsInCollectionToKeep(collection);

                                if (collection is TimeZoneCollection)
                                {
                                    // The time zone ids are read and looked up before DeleteDialog
                                    // runs, so the SCP list reflects the time zones being deleted.
                                    var timezones = new List<int>();
                                    foreach (TimeZone timeZone in collection)
                                    {
                                        timezones.Add(timeZone.TimeZone_ID);
                                    }
                                    scpIdsForDownload = GetDownloadScpIdsByTimeZone(timezones);
                                }

                                // Shows the collection's delete dialog; only an OK result removes
                                // tree nodes.
                                var dialogResult = collection.DeleteDialog();

                                if (dialogResult.Result == System.Windows.Forms.DialogResult.OK)
                                {
                                    TreeView tree = null;
                                    TreeNode rootNode = null;
                                    var plugins = new List<Plugin>();

                                    // Picks tree and root for the selected tab, used for the list
                                    // view refresh after the tree work.
                                    if (_tabControlMain.SelectedTab == _tabPageAssets)
                                    {
                                        tree = _treeViewAssets;
                                        rootNode = _assetRootNode;
                                    }
                                    else if (_tabControlMain.SelectedTab == _tabPageHardware)
                                    {
                                        tree = _treeViewHardware;
                                        rootNode = _hardwareRootNode;
                                    }
                                    else if (_tabControlMain.SelectedTab == _tabPageGlobals) 
                                    {
                                        tree = _treeViewGlobals;
                                        rootNode = _globalsRootNode;
                                    }
                                    else if (_tabControlMain.SelectedTab == _tabPageDevices) 
                                    {
                                        tree = _treeViewDevices;
                                        rootNode = _deviceDriverRootNode;
                                    }
                                    else if (_tabControlMain.SelectedTab == _tabPageNdeHardware)
                                    {
                                        tree = _treeViewNdeHardware;
                                        rootNode = _ndeHardwareRootNode;
                                    }
                                    if (node is TreeNode)
                                    {
                                        var tn = (TreeNode)node;
                                        // With items kept, only the other child tree nodes are
                                        // removed, and the kept objects are put back into the
                                        // collection and its link children.
                                        if (itemsToKeep.Count > 0)
                                        {
                                            var itemsToDelete = new List<TreeNode>();
                                            foreach (TreeNode treeNode in tn.Nodes)
                                            {
                                                if (!itemsToKeep.Contains(((LinkNode)treeNode.Tag).AccessObjectLink))
                                                {
                                                    itemsToDelete.Add(treeNode);
                                                }
                                            }

                                            itemsToDelete.ForEach(nodeCurrent => tn.Nodes.Remove(nodeCurrent));
                                            itemsToKeep.ForEach(single =>
                                            {
                                                collection.Add(single);
                                                collection.Link.Children.Add(single.Link);
                                            });
                                        }
                                        else
                                        {
                                            // Without kept items, state-monitored plugins under
                                            // the node are collected for unregistering and their
                                            // tree nodes leave the monitored list before the
                                            // node's children are cleared.
                                            foreach (TreeNode childNode in tn.Nodes)
                                            {
                                                var plugin = ((LinkNode)childNode.Tag).AccessObjectLink as Plugin;
                                                if (plugin != null && plugin.IsStateMonitored)
                                                {
                                                    plugins.Add(plugin);
                                                    _stateMonitoredTreeNodes.Remove(childNode);
                                                }
                                            }

                                            tn.Nodes.Clear();
                                        }

                                        if (collection is TimeZoneCollection)
                                        {
                                            // If system-generated time zones remain among the link
                                            // children, the whole tree is rebuilt so they
                                            // reappear.
                                            if (collection.Link.Children.Any(timeZone => timeZone.IsSystemGenerated))
                                            {
                                                ReloadTree();
                                            }
                                        }

                                        ReloadGlobalsTreeView(false);
                                        RefreshListView(tree);
                                        SetCommandOptions(node);
                                    }
                                    else if (node is ListViewItem)
                                    {
                                        var lvi = (ListViewItem)node;
                                        // Remembers the list position because RefreshListView
                                        // rebuilds the items, so the old item object is no longer
                                        // in the list afterwards.
                                        var currentIndex = _listViewItems.Items.IndexOf(lvi);
                                        // Finds the tree node that shows this collection in the
                                        // selected tab's tree.
                                        var currentNode = DoRecursion(tree.Nodes, collection);
                                        if (itemsToKeep.Count > 0)
                                        {
                                            var itemsToDelete = new List<TreeNode>();

                                            foreach (TreeNode treeNode in currentNode.Nodes)
                                            {
                                                if (!itemsToKeep.Contains(((LinkNode)treeNode.Tag).AccessObjectLink))
                                                { 
                                                    itemsToDelete.Add(treeNode);
                                                }
                                            }

                                            itemsToDelete.ForEach(nodeCurrent => currentNode.Nodes.Remove(nodeCurrent));
                                            itemsToKeep.ForEach(single =>
                                            {
                                                collection.Add(single);
                                                collection.Link.Children.Add(single.Link);
                                            });
                                        }
                                        else
                                        {                                         
                                            if (currentNode != null)
                                            {
                                                foreach (TreeNode childNode in currentNode.Nodes)
                                                {
                                                    var plugin = ((LinkNode)childNode.Tag).AccessObjectLink as Plugin;
                                                    if (plugin != null && plugin.IsStateMonitored)
                                                    {
                                                        plugins.Add(plugin);
                                                    }
                                                }

                                                currentNode.Nodes.Clear();
                                            }
                                        }

                                        UpdateDownloadStatus(collection.ChangeResult);
                                        ReloadGlobalsTreeView(false);
                                        RefreshListView(tree);
                                        // Takes the item now at the same position; for example an
                                        // item at index 2 is replaced by whatever item the rebuilt
                                        // list holds at index 2.
                                        lvi = _listViewItems.Items[currentIndex];
                                        SetCommandOptions(lvi);
                                    }

                                    // Plugins are unregistered after the tree work, using the
                                    // configuration each plugin held.
                                    foreach (var plugin in plugins)
                                    {
                                        PluginManager.PluginManager.Instance.UnRegisterStateMonitoring(plugin.NameSpaceID, plugin.Configuration);
                                    }

                                    // The flag is captured and then cleared, so the prompt below
                                    // runs once after the tree work and the collection does not
                                    // keep the flag.
                                    downloadRequired = collection.DownloadRequired;
                                    collection.DownloadRequired = false;
                                }
                                else if (itemsToKeep != null && itemsToKeep.Count > 0)
                                {
                                    // After a cancelled dialog the SIOs taken out before it are
                                    // restored to the collection and its link children.
                                    itemsToKeep.ForEach(single =>
                                    {
                                        collection.Add(single);
                                        collection.Link.Children.Add(single.Link);
                                    });
                                }
                            }
                            else
							{
								MessageBox.Show(
									TelmeVan.Access.Common.ResUI.
										Delete_all_access_is_denied__Insufficient_permission_to_view_or_delete_one_or_more_child_items,
									TelmeVan.Access.Common.ResUI.Access_Is_Denied,
									MessageBoxButtons.OK, MessageBoxIcon.Hand);
                            }
                        }
                        else
                        {
                            MessageBox.Show(
                                TelmeVan.Access.Common.ResUI.Delete_all_access_is_denied_,
                                TelmeVan.Access.Common.ResUI.Access_Is_Denied,
                                MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        }
                    }

                    if (downloadRequired)
                    {
                        // For a collection node AccessObjectLink can be null; PromptForDownload
                        // accepts that and falls back to the link node's own download dialog when
                        // no SCP ids were gathered.
                        PromptForDownload(linkNode.AccessObjectLink, linkNode, scpIdsForDownload);
                    }
                }
                else
                {
                    // The object was deleted elsewhere, so the user is told and the selected tab's
                    // tree is rebuilt.
                    MessageBox.Show(Constant.DataDeleted, Constant.DataChangeTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    ReloadTree();
                }
            }
            catch (IDDataException dbex)
            {
                var fde = new FatalDataException(dbex.Message, dbex);
                throw fde;
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
        }

        /// <summary>
        /// Gets the download scp ids by time zone.
        /// </summary>
        /// <param name="timezones">The timezones.</param>
        /// <returns></returns>
        private static List<int> GetDownloadScpIdsByTimeZone(List<int> timezones)
        {
            // A null or empty id list returns an empty list without opening a database connection.
            var scpIdsForDownload = new List<int>();

            if (timezones != null && timezones.Count > 0)
            {
                using (PremisysDataContext dataContext =
                    new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Returns distinct SCP ids of SCPTimeZones rows whose SCP_ID is set and whose
                    // time zone is in the list; rows (3, 7), (3, 8), (5, 7) and a row for time
                    // zone 7 with no SCP give [3, 5] for the list [7, 8].
                    scpIdsForDownload = dataContext.SCPTimeZones.Where(st => st.SCP_ID != null &&
                        timezones.Contains((int)st.TimeZone_ID)).Select(st2 => (int)st2.SCP_ID).Distinct().ToList();
                }
            }

            return scpIdsForDownload;
        }

        /// <summary>
        /// Runs the wizard.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="wizardPageFunction">The wizard page function.</param>
        /// <param name="wizardItem">The wizard item.</param>
        /// <returns></returns>
        private DialogResult RunWizard<T>(System.Windows.Navigation.PageFunction<T> wizardPageFunction, out T wizardItem) 
            where T : AccessBO
        {
            // Shows a WPF wizard modally over this WinForms form and turns its nullable result
            // into a DialogResult, also handing back the wizard's item.
            var result = DialogResult.Abort;
            var dialog = new MainWizardWindow<T>(wizardPageFunction) {ShowInTaskbar = false};
            dialog.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterScreen;
            dialog.BringIntoView();
            dialog.ShowInTaskbar = true;
            // The interop helper sets the WPF window's owner to this form's handle, so the wizard
            // stays in front of this form while modal.
            var windowInteropHelper = new System.Windows.Interop.WindowInteropHelper(dialog) {Owner = Handle};
            var dialogResult = dialog.ShowDialog();
            wizardItem = dialog.WizardItem;
            // 1. WPF navigation test. We cannot use ?: because compiler cannot 
            // unify bool? and bool values
            if (dialogResult.HasValue && !dialogResult.Value)
            {
                result = DialogResult.Cancel;
            }
            else if (dialogResult.HasValue && dialogResult.Value)
            {
                result = DialogResult.OK;
            }
            // 2. Special case
            else
            {
                result = DialogResult.Yes;
            }
            return result;
        }

        /// <summary>
        /// Runs the plugin configuration window.
        /// </summary>
        /// <param name="plugin">The plugin object to configure</param>
        /// <returns></returns>
        private DialogResult RunPluginConfigurationWindow(Plugin plugin)
        {
            // Overload for callers that do not act on the refresh flag; it is discarded.
            bool refreshNeed;
            return RunPluginConfigurationWindow(plugin, out refreshNeed);
        }

        /// <summary>
        /// Generates the mapping.
        /// </summary>
        /// <param name="plugin">The plugin.</param>
        /// <returns></returns>
        private static Dictionary<short, XDocument> GenerateMapping(Plugin plugin)
        {
            // Walks up from the plugin's parent and maps the namespace id of every non-collection
            // ancestor to its plugin configuration, creating missing objects on the way.
            var pluginMapping = new Dictionary<short, XDocument>();
            var node = plugin.Link.Parent;
            while (node != null)
            {
                if (!node.IsCollection)
                {
                    if (node.AccessObjectLink == null)
                    {
                        node.AccessObjectLink = LinkNodeManager.CreateAccessObject(node);
                    }
                    // Ancestors are cast to Plugin, and Dictionary.Add throws ArgumentException
                    // when two ancestors share a namespace id.
                    pluginMapping.Add(node.NamespaceId, ((Plugin)node.AccessObjectLink).Configuration);
                }
                node = node.Parent;
            }
            return pluginMapping;
        }

        /// <summary>
        /// Runs the plugin configuration window.
        /// </summary>
        /// <param name="plugin">The plugin.</param>
        /// <param name="refreshNeed">if set to <c>true</c> [refresh need].</param>
        /// <returns></returns>
        private DialogResult RunPluginConfigurationWindow(Plugin plugin, out bool refreshNeed)
        {
            refreshNeed = false;
            var result = DialogResult.Abort;

            var pluginMapping = GenerateMapping(plugin);
            // Plugins without a stored configuration ask for a blank control; otherwise the
            // current configuration is handed over together with the ancestor mapping.
            var control = plugin.Configuration == null
                ? PluginManager.PluginManager.Instance.GetDeviceConfigurationControl(plugin.Link.UiId, pluginMapping)
                : PluginManager.PluginManager.Instance.GetDeviceConfigurationControl(plugin.Link.UiId,
                    plugin.Configuration, pluginMapping);
            if (control != null)
            {
                var configWindow = new PluginWindow(plugin, pluginMapping, control);

                // The plugin's icon in the small image list is copied as PNG into a memory stream
                // and decoded into a WPF frame; a negative index leaves the window icon unset.
                var imageIndex = UIHelper.GetPluginImageIndex(PluginManager.PluginManager.Instance, MasterLargeImageList,
                    _masterSmallImageList, plugin.NameSpaceID, (short)plugin.DefaultIcon, PluginManager.Enumerations.PluginDeviceStates.Unknown);

                if (imageIndex >= 0)
                {
                    var memoryStream = new System.IO.MemoryStream();
                    _masterSmallImageList.Images[imageIndex].Save(memoryStream, System.Drawing.Imaging.ImageFormat.Png);
                    memoryStream.Seek(0, System.IO.SeekOrigin.Begin);
                    configWindow.Icon = System.Windows.Media.Imaging.BitmapFrame.Create(memoryStream);
                }

                var windowInteropHelper = new System.Windows.Interop.WindowInteropHelper(configWindow) { Owner = Handle };
                var dialogResult = configWindow.ShowDialog();

                // A reload request wins over the dialog result and gives Yes, so callers rebuild
                // the tree.
                if (configWindow.ReloadNeed)
                {
                    result = DialogResult.Yes;
                }
                // 1. WPF navigation test. We cannot use ?: because compiler cannot 
                // unify bool? and bool values
                else if (dialogResult.HasValue && !dialogResult.Value)
                {
                    result = DialogResult.Cancel;
                }
                else if (dialogResult.HasValue && dialogResult.Value)
                {
                    result = DialogResult.OK;
                    // After OK the linked device list is reloaded, and the window's refresh
                    // request is passed back to the caller.
                    LinkedDevices = PluginPointDeviceLink.LinkedDevices;
                    refreshNeed = configWindow.RefreshNeed;
                }
                // 2. Special case
                else
                {
                    result = DialogResult.Yes;
                }
            }
            else
            {
                // With no configuration control the user is told the device is unavailable, yet
                // the method returns OK, so callers take their success path.
                MessageBox.Show(TelmeVan.Access.Common.ResUI.Plugin_Device_is_unavailable, TelmeVan.Access.Common.ResUI.Error, MessageBoxButtons.OK);
                result = DialogResult.OK;
            }
            return result;
        }

        /// <summary>
        /// Removes the deleted related items.
        /// </summary>
        /// <param name="collection">The collection.</param>
        /// <param name="result">The result.</param>
        private void RemoveDeletedRelatedItems(AccessBOCollection collection, DeleteDialogResult result)
        {
            // Works on the globals link list when it is loaded, otherwise on the alarm acknowledge
            // list under the access setting node; the collection parameter is not read.
            if (GlobalLinkNodes != null)
            {
                // Uses the fixed positions GlobalLinkNodes[1].Children[0] as the node whose
                // children are searched.
                var globals = GlobalLinkNodes[1].Children[0];
                foreach (var item in result.DeletedItems)
                {
                    LinkNode found = null;
                    foreach (var child in globals.Children)
                    {
                        // A child matches when its UiId equals the deleted item's full type name
                        // and its id equals the item's node id; the first match ends the inner
                        // search.
                        if (child.UiId == item.GetType().FullName && child.Id == item.Node_ID)
                        {
                            found = child;
                            break;
                        }
                    }
                    if (found != null)
                    {
                        // The matched node is detached from its parent, removed from the child
                        // list and, when both objects exist, from the parent collection.
                        found.Parent = null;
                        globals.Children.Remove(found);
                        if (globals.AccessCollectionLink != null && found.AccessObjectLink != null)
                        {
                            globals.AccessCollectionLink.Remove(found.AccessObjectLink);
                        }
                    }
                }
            }
            else if (_accessSettingLinkNode != null)
            {
                // Finds the child whose UiId is the AlarmAckTriggerCollection type; its children
                // are matched as in the globals branch.
                var alarmAcknowledge = _accessSettingLinkNode[0].Children.Find(linkNodeFind =>
                    linkNodeFind.UiId == typeof(AlarmAckTriggerCollection).FullName);
                foreach (var item in result.DeletedItems)
                {
                    LinkNode found = null;
                    foreach (var child in alarmAcknowledge.Children)
                    {
                        if (child.UiId == item.GetType().FullName && child.Id == item.Node_ID)
                        {
                            found = child;
                            break;
                        }
                    }
                    if (found != null)
                    {
                        found.Parent = null;
                        alarmAcknowledge.Children.Remove(found);
                        if (alarmAcknowledge.AccessCollectionLink != null && found.AccessObjectLink != null)
                        {
                            alarmAcknowledge.AccessCollectionLink.Remove(found.AccessObjectLink);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Determines whether [is delete ignored] [the specified single].
        /// </summary>
        /// <param name="single">The single.</param>
        /// <returns></returns>
        private static bool IgnoreDeletion(AccessBO single)
        {
            // Returns true for SIOs of type Strike, Camera, Intercom or Relay and for
            // system-generated objects; null gives false.
            bool isDeleteIgnored = false;

            if (single is SIO)
            {
                var sio = (SIO)single;
                var siotype = (SIOType)(short)sio.SIOType_ID;
                if (siotype == SIOType.Strike ||
                    siotype == SIOType.Camera ||
                    siotype == SIOType.Intercom ||
                    siotype == SIOType.Relay)
                {
                    isDeleteIgnored = true;
                }
            }

            if (single != null && single.IsSystemGenerated)
            {
                isDeleteIgnored = true;
            }

            return isDeleteIgnored;
        }

        /// <summary>
        /// Removes the items in collection to keep.
        /// </summary>
        /// <param name="collection">The collection.</param>
        /// <returns></returns>
        private static List<AccessBO> RemoveItemsInCollectionToKeep(AccessBOCollection collection)
        {
            // Only SIO collections keep items: their Strike, Camera, Intercom and Relay SIOs are
            // returned, and other collections get an empty list.
            var items = new List<AccessBO>();
            if (collection is SIOCollection)
            {
                foreach (SIO sio in collection)
                {
                    var siotype = (SIOType)(short)sio.SIOType_ID;
                    if (siotype == SIOType.Strike ||
                        siotype == SIOType.Camera ||
                        siotype == SIOType.Intercom ||
                        siotype == SIOType.Relay)
                    {
                        items.Add(sio);
                        // Every matching SIO is pulled out.
                    }
                }
            }

            // Removal waits until the foreach has ended, because removing from the collection
            // while it is enumerated would invalidate the enumerator.
            items.ForEach(single =>
            {
                collection.Remove(single);
                collection.Link.Children.Remove(single.Link);
            });

            return items;
        }

        /// <summary>
        /// Handles the map edit.
        /// </summary>
        /// <param name="currentMap">The current map.</param>
        /// <param name="displayMode">The display mode.</param>
        private void HandleMapEdit(Map currentMap, MonitorTransMap.DisplayMode displayMode)
        {
            // An already open map window for this map is focused; otherwise a new configuration
            // window is created as MDI child and shown only if the memory check passes.
            bool mapFound = MonitorTransMap.FindAlreadyOpenMapAndFocus(currentMap.MapId, null, MdiParent);
            if (!mapFound)
            {
                var errorMsg = string.Empty;
                var monitorTransMap = new MonitorTransMap(currentMap, displayMode, false);
                monitorTransMap.InitializeNewForm(true);
                monitorTransMap.MdiParent = MdiParent;
                monitorTransMap.SetMainForm(MdiParent);
                var checkMemory = monitorTransMap.InitializeMemoryWithAvailabilityCheck(out errorMsg);

                // Compares against minimum memory check
                if (checkMemory)
                {
                    monitorTransMap.Show();
                }
                else
                {
                    MessageBox.Show(
                        errorMsg,
                        TelmeVan.Common.CommonRes.MemoryInsufficientHeader,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error);

                    // The window is closed when memory is short, after the error message built by
                    // the memory check was shown.
                    monitorTransMap.Close();
                }

            }

        }

        /// <summary>
        /// Adds the nodes recursively.
        /// </summary>
        /// <param name="node">The node.</param>
        private void AddNodesRecursively(TreeNode node)
        {
            var linkNode = (LinkNode)node.Tag;
            // Iterates over a copy because CanAddTreeNode can remove the child from this same
            // Children list.
            foreach (var current in linkNode.Children.ToList())
            {
                if (current.IsTreeNode && CanAddTreeNode(current))
                {
                    var childNode = new TreeNode(current.Name, current.IconId, current.IconId);
                    childNode.Tag = current;
                    // Nodes with a namespace id of 1024 or more take their icon from
                    // SetGlobalImageIndex instead of the link node's icon id.
                    if (current.NamespaceId >= 1024)
                    {
                        childNode.ImageIndex = SetGlobalImageIndex(current);
                        childNode.SelectedImageIndex = childNode.ImageIndex;
                    }
                    node.Nodes.Add(childNode);
                    // Recurses into the new node, so the whole subtree of link children that pass
                    // the checks is mirrored.
                    AddNodesRecursively(childNode);
                }
            }
        }

        /// <summary>
        /// Reload tree.
        /// </summary>
        private void ReloadTree()
        {
            // Rebuilds only the tree of the selected tab; the other tabs keep their current nodes.
            if (_tabControlMain.SelectedTab == _tabPageAssets)
            {
                ReloadAssetTreeView();
            }
            else if (_tabControlMain.SelectedTab == _tabPageHardware)
            {
                ReloadHardwareTreeView(false);
            }
            else if (_tabControlMain.SelectedTab == _tabPageGlobals) 
            {
                ReloadGlobalsTreeView(false);
            }
            else if (_tabControlMain.SelectedTab == _tabPageDevices) 
            {
                ReloadDeviceDriversTreeView();
            }
            else if (_tabControlMain.SelectedTab == _tabPageNdeHardware)
            {
                ReloadNdeHardwareTreeView(false);
            }
        }

        /// <summary>
        /// Updates the download status.
        /// </summary>
        /// <param name="downloadChangeResult">The download change result.</param>
        private void UpdateDownloadStatus(TelmeVan.Access.Common.DownloadStatus.DownloadChangeResult downloadChangeResult)
        {
            // Does nothing when the change type is None or no controller is affected.
            if (downloadChangeResult.ChangeType != TelmeVan.Access.Common.DownloadStatus.DownloadChangeType.None &&
                downloadChangeResult.ControllersAffected.Count > 0)
            {
                // Clear out old item and pull in its information
                var items = StatusBarManager.Instance.GetItemsOfType<DownloadStatusLinkItem>();
                // Existing download status items are cleared and their change results merged into
                // the new one, so one item remains on the status bar.
                foreach (var item in items)
                {
                    StatusBarManager.Instance.ClearItem(item);
                    downloadChangeResult.MergeChangeResult(item.ChangeResult);
                }

                StatusBarManager.Instance.EnqueueItem(
                    StatusBarManager.PanelItem.LabelRight,
                    new DownloadStatusLinkItem(downloadChangeResult, ((IMainFormAccessMethods)MdiParent).IsInDemo(),
                        MasterLargeImageList,
                        TelmeVan.Access.Common.ResUI.Download_Required, TelmeVan.Access.Common.ResUI.Changes_have_been_made_requiring_a_download_of_specific_controllers_));
            }
        }

        /// <summary>
        /// Determines whether this instance [can add tree node] the specified child link node.
        /// </summary>
        /// <param name="childLinkNode">The child link node.</param>
        /// <returns></returns>
        private static bool CanAddTreeNode(LinkNode childLinkNode)
        {
            // Decides whether a child link node becomes a tree node; it can also remove the node
            // from its parent's children as a side effect.
            var addTreeNode = true;

            if (childLinkNode.Parent.NamespaceId == Constant.ScpNamespaceId)
            {
                var scp = (SCP)childLinkNode.Parent.AccessObjectLink;
                // Under an SCP whose type is not Constant.amazonSCP, a Siocs2 child is removed
                // from the link list and not shown.
                if (scp.SCPType != Constant.amazonSCP && childLinkNode.NamespaceId == (int)NamespaceId.Siocs2)
                {
                    // RalvariaControlUnit only works with Amazon panels
                    childLinkNode.Parent.Children.Remove(childLinkNode);
                    return false;
                }
            }

            // Input, output and reader collections appear only when they have children.
            if (childLinkNode.UiId == typeof(InputCollection).FullName ||
                childLinkNode.UiId == typeof(OutputCollection).FullName ||
                childLinkNode.UiId == typeof(ReaderCollection).FullName)
            {
                addTreeNode = childLinkNode.Children.Count > 0;
            }

            return addTreeNode;
        }

        /// <summary>
        /// Method that updates the ListView display.
        /// </summary>
        /// <param name="linkNode">linkNode to be displayed</param>
        /// <param name="listView">listView</param>
        protected override void GetListView(LinkNode linkNode, CustomizedListView listView)
        {
            // BeginUpdate with EndUpdate in finally keeps the list from repainting per item, even
            // when an exception is reported.
            listView.BeginUpdate();
            try
            {
                var childItemRange = new List<ListViewItem>();
                Cursor = Cursors.WaitCursor;
                listView.Items.Clear();

                // Children of a GlobalHWCollection skip the per-child View permission check.
                var checkPermission = !(linkNode.IsCollection && linkNode.AccessCollectionLink is GlobalHWCollection);
                foreach (var childLinkNode in linkNode.Children)
                {
                    var hasPermission = !checkPermission ||
                        GroupSecurity.UserHasObjectPermission(
                            (int)childLinkNode.Id, childLinkNode.UiId,
                            AccessPermissionType.View);
                    bool showTreeNode = childLinkNode.IsLicensedToBeShownInTree();
                    // A child is listed when permitted and licensed, and if system generated only
                    // when the setting shows such nodes or the child is a TimeZone.
                    if (hasPermission && showTreeNode &&
                        (!childLinkNode.IsSystemGenerated ||
                         (childLinkNode.IsSystemGenerated &&
                          (AppContext.One.Settings.ShowSystemGeneratedNodes ||
                           childLinkNode.AccessObjectLink is TimeZone))))
                    {
                        var listViewItem = new ListViewItem(childLinkNode.Name);
                        listViewItem.ImageIndex = SetGlobalImageIndex(childLinkNode);

                        listViewItem.Tag = childLinkNode;
                        listViewItem.Text = childLinkNode.Name;

                        // With a null link description the collection or object is created to read
                        // its description; an empty description adds no subitem.
                        if (childLinkNode.Description == null)
                        {
                            if (childLinkNode.IsCollection)
                            {
                                if (childLinkNode.AccessCollectionLink == null)
                                {
                                    childLinkNode.AccessCollectionLink = LinkNodeManager.CreateAccessCollection(childLinkNode);
                                }

                                if (!string.IsNullOrEmpty(childLinkNode.AccessCollectionLink.Description))
                                {
                                    listViewItem.SubItems.Add(childLinkNode.AccessCollectionLink.Description);
                                }
                            }
                            else
                            {
                                if (childLinkNode.AccessObjectLink == null)
                                {
                                    childLinkNode.AccessObjectLink = LinkNodeManager.CreateAccessObject(childLinkNode);
                                }

                                if (!string.IsNullOrEmpty(childLinkNode.AccessObjectLink.Description))
                                {
                                    listViewItem.SubItems.Add(childLinkNode.AccessObjectLink.Description);
                                }
                            }
                        }
                        else if (!string.IsNullOrEmpty(childLinkNode.Description))
                        {
                            listViewItem.SubItems.Add(childLinkNode.Description);
                        }

                        // Under an SCP of type Constant.RackArmorSCP, door and lock collections
                        // are left out; for example an InputCollection there passes while a
                        // DoorCollection is skipped.
                        if (childLinkNode.Parent.NamespaceId != Constant.ScpNamespaceId ||
                            ((SCP)childLinkNode.Parent.AccessObjectLink).SCPType !=
                            Constant.RackArmorSCP ||
                            (childLinkNode.NamespaceId != (int)NamespaceId.DoorCollection &&
                             childLinkNode.NamespaceId != (int)NamespaceId.LockCollection))
                        {
                            if (childLinkNode.NamespaceId == (int)NamespaceId.CardFormat)
                            {
                                // Card formats add a status column that reads active or stays
                                // empty.
                                listViewItem.SubItems.Add(((CardFormat)childLinkNode.AccessObjectLink).Active ? TelmeVan.Access.Common.ResUI.StatusActive : String.Empty);
                            }

                            // Under an SCP of type Constant.amazonSCP the SIO, ACR, elevator, door
                            // and lock collections are left out of the list.
                            if (childLinkNode.Parent.NamespaceId != Constant.ScpNamespaceId ||
                                ((SCP)childLinkNode.Parent.AccessObjectLink).SCPType !=
                                Constant.amazonSCP ||
                                (childLinkNode.NamespaceId != (int)NamespaceId.SioCollection &&
                                 childLinkNode.NamespaceId != (int)NamespaceId.AcrCollection &&
                                 childLinkNode.NamespaceId != (int)NamespaceId.ElevatorCollection &&
                                 childLinkNode.NamespaceId != (int)NamespaceId.DoorCollection &&
                                 childLinkNode.NamespaceId != (int)NamespaceId.LockCollection))
                            {
                                childItemRange.Add(listViewItem);
                            }
                        }
                    }
                }
                
                if (childItemRange.Count > 0)
                {
                    // Items are added in one range call after filtering, instead of one at a time.
                    listView.Items.AddRange(childItemRange.ToArray());
                }
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
            finally
            {
                // Restores the cursor and ends the update whether or not the loop failed.
                Cursor = Cursors.Default;
                listView.EndUpdate();
            }
        }

        /// <summary>
        /// Returns a boolean whether a link node can have child items
        /// </summary>
        /// <param name="linkNode"></param>
        /// <returns></returns>
        protected override bool CanAddChild(LinkNode linkNode)
        {
            // Starts from the license check; the branches below can only turn the result to false.
            bool retValue = linkNode.IsLicensedToBeShownInTree();

            // Check to see if this node is "Access Admin" default and if so, don't allow for add
            if (linkNode.UiId == typeof(UserLevel).FullName && linkNode.Id == 0)
            {
                retValue = false;
            }
            // Check to see if ensure we are not allowing add-ons for any plugin item below devices folder
            else if (linkNode.UiId == typeof(TelmeVan.AccessUI.Objects.Global.MonitorPointGlobal).FullName ||
                     linkNode.UiId == typeof(TelmeVan.AccessUI.Objects.Global.AccessGroupGlobal).FullName ||
                     linkNode.UiId == typeof(TelmeVan.AccessUI.Objects.Global.ControlPointGlobal).FullName ||
                     linkNode.UiId == typeof(TelmeVan.AccessUI.Objects.Global.ElevatorGroup).FullName ||
                     linkNode.UiId == typeof(TelmeVan.AccessUI.Objects.Global.DoorGroup).FullName ||
                     linkNode.UiId == typeof(TelmeVan.AccessUI.Objects.Global.Trigger).FullName ||
                     linkNode.UiId == typeof(TelmeVan.AccessUI.Objects.Global.TriggerAction).FullName ||
                     linkNode.UiId == typeof(TelmeVan.AccessUI.Objects.Global.TriggerActionGroup).FullName ||
                     linkNode.UiId == typeof(TelmeVan.AccessUI.Objects.Global.AlarmPointGroup).FullName ||
                     linkNode.UiId == typeof(TelmeVan.AccessUI.Objects.Global.TriggerProcedure).FullName)
            {
                retValue = false;
            }
            else if (linkNode.NamespaceId >= (int)NamespaceId.PluginDevice &&
                     linkNode.Parent != null &&
                     linkNode.Parent.UiId != typeof(DeviceDriverCollection).FullName &&
                     !linkNode.IsTreeNode)
            {
                // Plugin devices can only have devices or sub-devices
                retValue = false;
            }

            return retValue;
        }

        /// <summary>
        /// We specifically do not allow these node types to process additional add-ons
        /// </summary>
        /// <param name="linkNode"></param>
        /// <returns></returns>
        protected override bool CanAddChildExt(LinkNode linkNode)
        {
            // Treat Triggers, Actions, ActionGroups, Procedures as children of Trigger/Action Groups, but not of Global Container
            bool retValue = !(linkNode.UiId == typeof(TelmeVan.AccessUI.Collections.Global.TriggerCollection).FullName ||
                              linkNode.UiId == typeof(TelmeVan.AccessUI.Collections.Global.TriggerActionCollection).FullName ||
                              linkNode.UiId == typeof(TelmeVan.AccessUI.Collections.Global.TriggerActionGroupCollection).FullName ||
                              linkNode.UiId == typeof(TelmeVan.AccessUI.Collections.Global.TriggerProcedureCollection).FullName ||
                              linkNode.UiId == typeof(TelmeVan.AccessUI.Collections.Global.AccessGroupGlobalCollection).FullName ||
                              linkNode.UiId == typeof(TelmeVan.AccessUI.Collections.Global.MonitorPointGlobalCollection).FullName ||
                              linkNode.UiId == typeof(TelmeVan.AccessUI.Collections.Global.AlarmPointGroupCollection).FullName ||
                              linkNode.UiId == typeof(TelmeVan.AccessUI.Collections.Global.ControlPointGlobalCollection).FullName ||
                              linkNode.UiId == typeof(TelmeVan.AccessUI.Collections.Global.DoorGroupCollection).FullName ||
                              linkNode.UiId == typeof(TelmeVan.AccessUI.Collections.Global.ElevatorGroupCollection).FullName ||
                              linkNode.UiId == typeof(TelmeVan.AccessUI.Collections.Global.BuildingCollection).FullName);
            return retValue;
        }

        /// <summary>
        /// Sets the command options.
        /// </summary>
        /// <param name="node">The node.</param>
        protected override void SetCommandOptions(object node)
        {
            // Recomputes every strip item from the node: defaults are reset, the menu mask and
            // label parts are taken from the node or the tab's stored tag, then each action is set
            // from its mask bit, roles and SCP or SIO type.
            try
            {
                var menuMask = 0;
                var deviceName = string.Empty;
                var deviceType = string.Empty;
                LinkNode linkNode = null;
                if (node is TreeNode)
                {
                    linkNode = ((TreeNode)node).Tag as LinkNode;
                }
                else if (node is ListViewItem)
                {
                    linkNode = ((ListViewItem)node).Tag as LinkNode;
                }

                // Defaults are reset on every call so states set for a previous selection do not
                // carry over.
                _contextMenuEdit.Visible = true;
                _contextMenuDelete.Visible = true;
                _contextMenuDownload.Visible = true;
                _contextMenuStatistics.Visible = true;
                _contextMenuStatistics.Enabled = true;
                _contextMenuRemoveDoorFromGroup.Visible = true;
                _contextMenuFirmwareUpdateLockCollection.Visible = false;
                _contextMenuFirmwareUpdateSingleGateway.Visible = false;
                _contextMenuFirmwareUpdateSingleLock.Visible = false;
                _contextMenuLink.Visible = false;
                _contextMenuUnlinkOnlineDoors.Visible = false;
                _contextMenuDiagnostics.Visible = false;
                toolStripButtonAdd.Visible = true;
                toolStripButtonDelete.Visible = true;
                toolStripButtonDeleteDoorElevator.Visible = true;
                toolStripButtonDownload.Visible = true;
                toolStripButtonEdit.Visible = true;
                toolStripButtonFirmware.Visible = true;
                toolStripButtonRefresh.Visible = true;
                _toolStripMenuItemLink.Visible = false;
                _toolStripMenuItemLinkUnlinkDoors.Visible = false;

                addToolStripMenuItem.Visible = true;
                deleteToolStripMenuItem.Visible = true;
                downloadToolStripMenuItem.Visible = true;
                editToolStripMenuItem.Visible = true;
                firmwareToolStripMenuItem.Visible = true;
                refreshToolStripMenuItem.Visible = true;

                // Without a node, the stored tag of the selected tab drives the Add command; the
                // later else branch hides most other items.
                if (node == null)
                {
                    LinkNode currentTag = null;
                    if (_tabControlMain.SelectedTab == _tabPageHardware)
                    {
                        currentTag = (LinkNode)_currentHardwareTag;
                    }
                    else if (_tabControlMain.SelectedTab == _tabPageGlobals) 
                    {
                        currentTag = (LinkNode)_currentGlobalsTag;
                    }
                    else if (_tabControlMain.SelectedTab == _tabPageAssets) 
                    {
                        currentTag = (LinkNode)_currentAssetTag;
                    }
                    else if (_tabControlMain.SelectedTab == _tabPageDevices) 
                    {
                        currentTag = (LinkNode)_currentDeviceDriverTag;
                    }
                    else if (_tabControlMain.SelectedTab == _tabPageNdeHardware)
                    {
                        currentTag = (LinkNode)_currentNdeHardwareTag;
                    }

                    // The menu mask is a bit set; each action below tests its own bit with a
                    // bitwise and.
                    menuMask = LinkNodeManager.ReturnMenuMask(currentTag);

                    addToolStripMenuItem.Tag = new CommandWithParam(Commands.CommandAdd, currentTag);
                    toolStripButtonAdd.Tag = new CommandWithParam(Commands.CommandAdd, currentTag);
                    _contextMenuAdd.Tag = new CommandWithParam(Commands.CommandAdd, currentTag);

                    // For a collection the Add label names the kind of child it creates.
                    if (currentTag.IsCollection)
                    {
                        deviceType = currentTag.AccessCollectionLink.ChildName;
                    }
                }
                else
                {
                    // Rebinds every item's command tag to this node before the labels are set.
                    ConfigureToolStrip(node);

                    object tag = null;
                    if (node is TreeNode)
                    {
                        tag = ((TreeNode)node).Tag;
                    }
                    else if (node is ListViewItem)
                    {
                        tag = ((ListViewItem)node).Tag;
                    }

                    if (tag is LinkNode)
                    {
                        LinkNode thisLinkNode = (LinkNode)tag;

                        menuMask = LinkNodeManager.ReturnMenuMask(thisLinkNode);

                        deviceName = thisLinkNode.Name;
                        if (thisLinkNode.IsCollection)
                        {
                            // For the root global container, child collections are created up
                            // front so their ChildName values can be read.
                            if (thisLinkNode.Parent == null &&
                                thisLinkNode.UiId == typeof(TelmeVan.AccessUI.Collections.Global.GlobalContainerCollection).FullName)
                            {
                                foreach (var child in thisLinkNode.Children)
                                {
                                    if (child.AccessCollectionLink == null)
                                    {
                                        child.AccessCollectionLink = LinkNodeManager.CreateAccessCollection(child);
                                    }
                                }
                            }

                            // On the globals tab, collections directly under the global container
                            // add groups, so the group label is used.
                            if (_tabControlMain.SelectedTab == _tabPageGlobals && thisLinkNode.Parent != null &&
                                    thisLinkNode.Parent.UiId == typeof(TelmeVan.AccessUI.Collections.Global.GlobalContainerCollection).FullName)
                            {
                                deviceType = Constant.MenuAddGroupLabel;
                            }
                            else
                            {
                                deviceType = thisLinkNode.AccessCollectionLink.ChildName;   
                            }
                        }
                    }
                }

                // Set up add menu item
                string menuText = string.Empty;
                // With the Add bit set the label names the child type; the items are enabled only
                // for users in the AddHardware role.
                if ((menuMask & (int)LinkNode.MenuItem.Add) != 0)
                {
                    menuText = Constant.MenuAddLabel + " " + deviceType;
                    if (System.Threading.Thread.CurrentPrincipal.IsInRole(RoleName.AddHardware))
                    {
                        // An SIO collection under an SCP of type Constant.amazonSCP disables Add;
                        // for example such a collection with the Add bit and the role still shows
                        // the label disabled.
                        if ((linkNode == null || linkNode.NamespaceId != (int)NamespaceId.SioCollection ||
                             linkNode.Parent == null || ((SCP)linkNode.Parent.AccessObjectLink).SCPType != Constant.amazonSCP))
                        {
                            addToolStripMenuItem.Enabled = true;
                            _contextMenuAdd.Enabled = true;
                            toolStripButtonAdd.Enabled = true;
                        }
                        else
                        {
                            _contextMenuAdd.Enabled = false;
                            toolStripButtonAdd.Enabled = false;
                            addToolStripMenuItem.Enabled = false;
                        }
                    }
                    else
                    {
                        _contextMenuAdd.Enabled = false;
                        toolStripButtonAdd.Enabled = false;
                        addToolStripMenuItem.Enabled = false;
                    }
                }
                else
                {
                    menuText = Constant.MenuAddLabel;
                    addToolStripMenuItem.Enabled = false;
                    _contextMenuAdd.Enabled = false;
                    toolStripButtonAdd.Enabled = false;
                }
                _contextMenuAdd.Text = menuText;
                toolStripButtonAdd.Text = menuText;
                toolStripButtonAdd.ToolTipText = menuText;
                addToolStripMenuItem.Text = menuText;

                if (node != null)
                {
                    // Set up refresh menu item
                    if (((menuMask & (int)LinkNode.MenuItem.Refresh) != 0) &&
                        (node is TreeNode))
                    {
                        // Refresh settings common to all trees
                        _contextMenuRefresh.Enabled = true;
                        _contextMenuRefresh.Visible = true;
                        _contextMenuRefresh.Text = Constant.MenuRefreshLabel + " " + deviceName;
                        toolStripButtonRefresh.Enabled = true;
                        toolStripButtonRefresh.Visible = true;
                        toolStripButtonRefresh.Text = Constant.MenuRefreshLabel + " " + deviceName;
                        toolStripButtonRefresh.ToolTipText = Constant.MenuRefreshLabel + " " + deviceName;
                        refreshToolStripMenuItem.Enabled = true;
                        refreshToolStripMenuItem.Visible = true;
                        refreshToolStripMenuItem.Text = Constant.MenuRefreshLabel + " " + deviceName;
                        refreshToolStripMenuItem.ToolTipText = Constant.MenuRefreshLabel + " " + deviceName;
                    }
                    else
                    {
                        _contextMenuRefresh.Visible = false;
                        toolStripButtonRefresh.Visible = false;
                        refreshToolStripMenuItem.Visible = false;
                    }

                    // Set up edit menu item
                    string editText = string.Empty;
                    // Edit needs its mask bit and the EditHardware role; a list view selection of
                    // more than one item disables it again.
                    if ((menuMask & (int)LinkNode.MenuItem.Edit) != 0)
                    {
                        editText = Constant.MenuEditLabel + " " + deviceName;

                        if (System.Threading.Thread.CurrentPrincipal.IsInRole(RoleName.EditHardware))
                        {
                            editToolStripMenuItem.Enabled = true;
                            _contextMenuEdit.Enabled = true;
                            toolStripButtonEdit.Enabled = true;
                            if (node is ListViewItem)
                            {
                                if (((ListViewItem)node).ListView?.SelectedItems.Count > 1)
                                {
                                    editToolStripMenuItem.Enabled = false;
                                    _contextMenuEdit.Enabled = false;
                                    toolStripButtonEdit.Enabled = false;
                                }
                            }
                        }
                        else
                        {
                            _contextMenuEdit.Enabled = false;
                            toolStripButtonEdit.Enabled = false;
                            editToolStripMenuItem.Enabled = false;
                        }
                    }
                    else
                    {
                        editText = Constant.MenuEditLabel;
                        editToolStripMenuItem.Enabled = false;
                        _contextMenuEdit.Enabled = false;
                        toolStripButtonEdit.Enabled = false;
                    }
                    editToolStripMenuItem.Text = editText;
                    _contextMenuEdit.Text = editText;
                    toolStripButtonEdit.Text = editText;
                    toolStripButtonEdit.ToolTipText = editText;

                    // Set up delete menu item
                    string deleteText = string.Empty;
                    // Delete needs its mask bit and the DeleteHardware role; without the bit the
                    // plain label is shown disabled.
                    if ((menuMask & (int)LinkNode.MenuItem.Delete) != 0)
                    {
                        deleteText = Constant.MenuDeleteLabel + " " + deviceName;

                        if (System.Threading.Thread.CurrentPrincipal.IsInRole(RoleName.DeleteHardware))
                        {
                            deleteToolStripMenuItem.Enabled = true;
                            _contextMenuDelete.Enabled = true;
                            toolStripButtonDelete.Enabled = true;
                        }
                        else
                        {
                            _contextMenuDelete.Enabled = false;
                            toolStripButtonDelete.Enabled = false;
                            deleteToolStripMenuItem.Enabled = false;
                        }
                    }
                    else
                    {
                        deleteText = Constant.MenuDeleteLabel;
                        deleteToolStripMenuItem.Enabled = false;
                        _contextMenuDelete.Enabled = false;
                        toolStripButtonDelete.Enabled = false;
                    }
                    deleteToolStripMenuItem.Text = deleteText;
                    _contextMenuDelete.Text = deleteText;
                    toolStripButtonDelete.Text = deleteText;
                    toolStripButtonDelete.ToolTipText = deleteText;

                    // Set up download menu item

                    string downloadText = string.Empty;
                    // Download needs its mask bit and, when the node has an object, polling
                    // enabled for it; the check passes Int32.MinValue as second argument.
                    if ((menuMask & (int)LinkNode.MenuItem.Download) != 0 &&
                        (linkNode == null || linkNode.AccessObjectLink == null ||
                        MonitorHW.IsPollingEnabledForAccessBo(linkNode.AccessObjectLink, Int32.MinValue)))
                    {
                        // Excludes Constant.amazonSCP SCPs, ACRs and relays whose first descendant
                        // SCP has that type, collections under such an SCP, Pc2Site SIOs and input
                        // collections under a Pc2Site SIO.
                        if (linkNode == null ||
                            ((linkNode.NamespaceId != Constant.ScpNamespaceId || linkNode.AccessObjectLink == null ||
                              ((SCP)linkNode.AccessObjectLink).SCPType != Constant.amazonSCP) &&
                             (linkNode.NamespaceId != (int)NamespaceId.AccessControlReader ||
                              !linkNode.Children.Any() ||
                              ((SCP)linkNode.Children.First().AccessObjectLink).SCPType != Constant.amazonSCP) &&
                             (linkNode.NamespaceId != (int)NamespaceId.Relay ||
                              !linkNode.Children.Any() ||
                              !linkNode.Children.First().Children.Any() ||
                              linkNode.Children.First().Children.First().AccessObjectLink == null ||
                              ((SCP)linkNode.Children.First().Children.First().AccessObjectLink).SCPType != Constant.amazonSCP) &&
                             ((linkNode.NamespaceId != (int)NamespaceId.SioCollection &&
                               linkNode.NamespaceId != (int)NamespaceId.AcrCollection &&
                               linkNode.NamespaceId != (int)NamespaceId.ElevatorCollection &&
                               linkNode.NamespaceId != (int)NamespaceId.DoorCollection &&
                               linkNode.NamespaceId != (int)NamespaceId.LockCollection) ||
                              linkNode.Parent == null || linkNode.Parent.AccessObjectLink == null ||
                              ((SCP)linkNode.Parent.AccessObjectLink).SCPType != Constant.amazonSCP) &&
                             (linkNode.NamespaceId != (int)NamespaceId.Sio ||
                              linkNode.AccessObjectLink == null ||
                              ((SIO)linkNode.AccessObjectLink).SIOType_ID != (short)SIOType.Pc2Site) &&
                             (linkNode.NamespaceId != (int)NamespaceId.InputCollection ||
                              linkNode.Parent == null || linkNode.Parent.AccessObjectLink == null || 
                              ((SIO)linkNode.Parent.AccessObjectLink).SIOType_ID != (short)SIOType.Pc2Site)))
                        {
                            downloadText = Constant.MenuDownLabel + " " + deviceName;
                            downloadToolStripMenuItem.Enabled = true;
                            toolStripButtonDownload.Enabled = true;

                            // With the DownloadControllers role, point and collection nodes get
                            // the controller label and lose the context item, while the menu item
                            // and button stay enabled.
                            if (System.Threading.Thread.CurrentPrincipal.IsInRole(RoleName.DownloadControllers))
                            {
                                if (linkNode.NamespaceId == (int)NamespaceId.SioCollection ||
                                   linkNode.NamespaceId == (int)NamespaceId.ReaderCollection ||
                                   linkNode.NamespaceId == (int)NamespaceId.OutputCollection ||
                                   linkNode.NamespaceId == (int)NamespaceId.InputCollection ||
                                   linkNode.NamespaceId == (int)NamespaceId.AcrCollection ||
                                   linkNode.NamespaceId == (int)NamespaceId.ElevatorCollection ||
                                   linkNode.NamespaceId == (int)NamespaceId.DoorCollection ||
                                   linkNode.NamespaceId == (int)NamespaceId.LockCollection ||
                                   linkNode.NamespaceId == (int)NamespaceId.Sio ||
                                   linkNode.NamespaceId == (int)NamespaceId.Reader ||
                                   linkNode.NamespaceId == (int)NamespaceId.Output ||
                                   linkNode.NamespaceId == (int)NamespaceId.Input ||
                                   linkNode.NamespaceId == (int)NamespaceId.Elevator ||
                                   linkNode.NamespaceId == (int)NamespaceId.Door ||
                                   linkNode.NamespaceId == (int)NamespaceId.Lock ||
                                   linkNode.NamespaceId == (int)NamespaceId.TimeZone ||
                                   linkNode.NamespaceId == (int)NamespaceId.Holiday)
                                {
                                    downloadText = TelmeVan.Access.Common.ResUI.Download_Controller;
                                    _contextMenuDownload.Enabled = false;
                                    _contextMenuDownload.Visible = false;
                                }
                                else
                                {
                                    _contextMenuDownload.Enabled = true;
                                    _contextMenuDownload.Visible = true;
                                }
                            }
                            else
                            {
                                // Without the role the download label stays but the three items
                                // are disabled.
                                _contextMenuDownload.Enabled = false;
                                toolStripButtonDownload.Enabled = false;
                                downloadToolStripMenuItem.Enabled = false;
                            }
                        }
                        else
                        {
                            downloadText = Constant.MenuDownLabel;
                            downloadToolStripMenuItem.Enabled = false;
                            _contextMenuDownload.Enabled = false;
                            _contextMenuDownload.Visible = false;
                            toolStripButtonDownload.Enabled = false;
                            toolStripButtonDownload.Visible = false;
                        }
                    }
                    else
                    {
                        downloadText = Constant.MenuDownLabel;
                        downloadToolStripMenuItem.Enabled = false;
                        _contextMenuDownload.Enabled = false;
                        _contextMenuDownload.Visible = false;
                        toolStripButtonDownload.Enabled = false;
                        toolStripButtonDownload.Visible = false;
                    }
                    downloadToolStripMenuItem.Text = downloadText;
                    _contextMenuDownload.Text = downloadText;
                    toolStripButtonDownload.Text = downloadText;
                    toolStripButtonDownload.ToolTipText = downloadText;


                    // Set up firmware update menu item
                    if ((menuMask & (int) LinkNode.MenuItem.Firmware) != 0)
                    {
                        // Firmware needs its mask bit, excludes Constant.amazonSCP SCPs and
                        // Pc2Site SIOs, and needs polling enabled when the node has an object.
                        if ((linkNode == null ||
                             ((linkNode.NamespaceId != Constant.ScpNamespaceId || linkNode.AccessObjectLink == null ||
                               ((SCP)linkNode.AccessObjectLink).SCPType != Constant.amazonSCP) &&
                              (linkNode.NamespaceId != (int)NamespaceId.Sio || linkNode.AccessObjectLink == null ||
                               ((SIO)linkNode.AccessObjectLink).SIOType_ID != (short)SIOType.Pc2Site))) &&
                            (linkNode?.AccessObjectLink == null ||
                                   MonitorHW.IsPollingEnabledForAccessBo(linkNode.AccessObjectLink, Int32.MinValue)))                      
                        {
                            firmwareToolStripMenuItem.Enabled = true;
                            toolStripButtonFirmware.Enabled = true;
                        }
                        else
                        {
                            firmwareToolStripMenuItem.Enabled = false;
                            toolStripButtonFirmware.Enabled = false;
                        }
                    }
                    else
                    {
                        firmwareToolStripMenuItem.Enabled = false;
                        toolStripButtonFirmware.Enabled = false;
                    }
                    firmwareToolStripMenuItem.Text = Constant.MenuFirmLabel;
                    toolStripButtonFirmware.Text = Constant.MenuFirmLabel;

                    // Door/Elevator remove all statistics menu item
                    var doorRemoveText = string.Empty;
                    // With the mask bit and the RemoveDoorElevator role, the remove-from-groups
                    // items are shown and enabled with their full label.
                    if ((menuMask & (int)LinkNode.MenuItem.DoorElevatorRemove) != 0)
                    {
                        if (System.Threading.Thread.CurrentPrincipal.IsInRole(RoleName.RemoveDoorElevator))
                        {
                            doorRemoveText = Constant.MenuFirmLabel + " " + deviceName;
                            _contextMenuRemoveDoorFromGroup.Text = TelmeVan.Access.Common.ResUI.Remove_Door_s__Elevator_s__From_All_Groups;
                            _contextMenuRemoveDoorFromGroup.Visible = true;
                            _contextMenuRemoveDoorFromGroup.Enabled = true;
                            toolStripButtonDeleteDoorElevator.Enabled = true;
                            toolStripButtonDeleteDoorElevator.Visible = true;
                            toolStripButtonDeleteDoorElevator.Text = TelmeVan.Access.Common.ResUI.Remove_Door_s__Elevator_s__From_All_Groups;
                            toolStripButtonDeleteDoorElevator.ToolTipText = TelmeVan.Access.Common.ResUI.Remove_Door_s__Elevator_s__From_All_Groups;
                        }
                    }
                    else
                    {
                        doorRemoveText = Constant.MenuFirmLabel;
                        _contextMenuRemoveDoorFromGroup.Text = TelmeVan.Access.Common.ResUI.Remove;
                        _contextMenuRemoveDoorFromGroup.Visible = false;
                        _contextMenuRemoveDoorFromGroup.Enabled = false;
                        toolStripButtonDeleteDoorElevator.Enabled = false;
                        toolStripButtonDeleteDoorElevator.Visible = false;
                    }

                    // Statistics stays visible only when its mask bit is set.
                    if ((menuMask & (int)LinkNode.MenuItem.Statistics) == 0)
                    {
                        _contextMenuStatistics.Visible = false;
                    }

                    // Security administrators see the single gateway, single lock and lock
                    // collection firmware items for the matching namespace ids.
                    if (System.Threading.Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator))
                    {
                        _contextMenuFirmwareUpdateSingleGateway.Visible = linkNode != null && linkNode.NamespaceId == (int)NamespaceId.Gateway;
                        _contextMenuFirmwareUpdateSingleLock.Visible = linkNode != null && (linkNode.NamespaceId == (int)NamespaceId.EngageLock || linkNode.NamespaceId == (int)NamespaceId.BleLock);
                        _contextMenuFirmwareUpdateLockCollection.Visible = linkNode != null && (linkNode.NamespaceId == (int)NamespaceId.EngageLockCollection || linkNode.NamespaceId == (int)NamespaceId.GatewayCollection);
                    }

                    if ((menuMask & (int)LinkNode.MenuItem.Diagnostics) > 0)
                    {
                        _contextMenuDiagnostics.Visible = true;
                    }

                    // Offline lock collections show the unlink items; they are disabled when the
                    // collection's node id is not -1 and the user lacks gateway Edit permission
                    // for it.
                    if (linkNode != null &&
                        linkNode.NamespaceId == (int)NamespaceId.OfflineLockCollection)
                    {
                        _contextMenuUnlinkOnlineDoors.Visible = true;
                        _toolStripMenuItemLinkUnlinkDoors.Visible = true;
                        if (linkNode.AccessCollectionLink != null && linkNode.AccessCollectionLink.Node_ID != -1 
                            && !SecurityPermissionHelper.UserHasComponentPermissionForGateway(linkNode.AccessCollectionLink.Node_ID, AccessPermissionType.Edit))
                        {
                            _contextMenuUnlinkOnlineDoors.Enabled = false;
                            _toolStripMenuItemLinkUnlinkDoors.Enabled = false;
                        }
                        else
                        {
                            _contextMenuUnlinkOnlineDoors.Enabled = true;
                            _toolStripMenuItemLinkUnlinkDoors.Enabled = true;
                        }
                    }

                    if (linkNode != null && linkNode.NamespaceId == (int)NamespaceId.Door && linkNode.AccessObjectLink != null)
                    {
                        // A door whose reader maps to the Gateway SIO type gets the link items.
                        if (Premisys.AccessControlReader.AcrToSioType((short)((Door)linkNode.AccessObjectLink).ReaderId) == (int)SIOType.Gateway)
                        {
                            _toolStripMenuItemLink.Visible = true;
                            _contextMenuLink.Visible = true;
                        }
                    }
                }
                else
                {
                    // Handle calls without actual selections being found
                    _contextMenuEdit.Visible = false;
                    _contextMenuDelete.Visible = false;
                    _contextMenuDownload.Visible = false;
                    _contextMenuRemoveDoorFromGroup.Visible = false;
                    _contextMenuRemoveDoorFromGroup.Enabled = false;
                    _contextMenuStatistics.Visible = false;
                    _contextMenuStatistics.Enabled = false;
                    _contextMenuRefresh.Visible = false;
                    _contextMenuRefresh.Enabled = false;
                    _contextMenuLink.Visible = false;
                    _contextMenuDiagnostics.Visible = false;
                    toolStripButtonDelete.Visible = false;
                    toolStripButtonDeleteDoorElevator.Visible = false;
                    toolStripButtonDownload.Visible = false;
                    toolStripButtonEdit.Visible = false;
                    toolStripButtonFirmware.Visible = false;
                    toolStripButtonRefresh.Visible = false;

                    editToolStripMenuItem.Visible = false;
                    deleteToolStripMenuItem.Visible = false;
                    downloadToolStripMenuItem.Visible = false;
                    firmwareToolStripMenuItem.Visible = false;
                    refreshToolStripMenuItem.Visible = false;
                    _toolStripMenuItemLink.Visible = false;
                }
            }
            catch (IDDataException dbex)
            {
                // Database errors escape wrapped; other errors are reported and leave the items as
                // far as they were set.
                var fde = new FatalDataException(dbex.Message, dbex);
                throw fde;
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
        }

        /// <summary>
        /// Removes the NDE tab when its license is missing and closes map, monitor and alarm
        /// acknowledge windows, including popped-out maps, plus plugin action windows.
        /// </summary>
        protected override void CloseOppositeTaskForms()
        {
            if (!((IApplicationLicenseInfo)AppContext.One.Settings).EngageIsLicensed)
            {
                _tabControlMain.TabPages.Remove(_tabPageNdeHardware);
            }

            // Union merges MDI children with open popout maps and drops duplicates, so no window
            // is closed twice.
            var allChildren = MdiParent.MdiChildren.Union(MonitorTransMap.GetOpenPopoutMaps());
            foreach (Form form in allChildren)
            {
                if (form is MonitorTransMap)
                {
                    var mapWindow = form as MonitorTransMap;
                    if (mapWindow != null)
                    {
                        mapWindow.Close();
                    }
                }
                else if (form is MonitorHW)
                {
                    form.Close();
                }
                else if (form is MonitorTrans)
                {
                    form.Close();
                }
                else if (form is AlarmAckTrans)
                {
                    form.Close();
                }
            }

            PluginWindowManager.Instance.CloseAllActionWindows();
        }

        /// <summary>
        /// Displays the menu form originating from the clicking of the right mouse button from a child control.
        /// </summary>
        /// <param name="formPoint">The form location of where the right mouse button was clicked.</param>
        protected override void ExposeContextMenuFromChild(Point formPoint)
        {
            // Opens the context menu at the given point relative to this form.
            _contextMenuStrip.Show(this, formPoint);
        }

        /// <summary>
        /// When overridden in a derived class, captures events sent by the
        /// <see cref="E:TelmeVan.AccessUI.Controls.CustomizedListView.ItemDoubleClicked"/> event.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        protected override void HandleListViewItemDoubleClicked(object sender, EventArgs e)
        {
            // Double click opens the single selected item for editing, much like
            // ProcessObjectItemForEdit, but renames only when the name changed and works on the
            // link node returned by ExamineLinkNode.
            try
            {
                var scpIdsForDownload = new List<int>();

                // Nothing happens when zero or several items are selected.
                if (_listViewItems.SelectedItems.Count == 1)
                {
                    ListViewItem item = _listViewItems.SelectedItems[0];
                    if (item.Tag is LinkNode)
                    {
                        var resultItem = LinkNodeManager.Instance.ExamineLinkNode((LinkNode)item.Tag);
                        if (resultItem.ResultType != LinkNodeResultType.Deleted)
                        {
                            LinkNode linkNode = resultItem.ResultLinkNode;

                            if (linkNode.IsCollection)
                            {
                                AccessBOCollection collection = linkNode.AccessCollectionLink;
                                
                                collection.ReadSecurity();
                                if (GroupSecurity.UserHasObjectPermission(
                                    collection.MapGroupIdToSecurity, AccessPermissionType.View))
                                {
                                    // The name before the dialog is kept so the list item and tree
                                    // node are renamed only when it changed.
                                    var beforeName = collection.Name;
                                    DialogResult dr = collection.PropertiesDialog(MasterLargeImageList);
                                    if (dr == DialogResult.OK)
                                    {
                                        if (beforeName != collection.Name)
                                        {
                                            item.Text = collection.Name;
                                            RefreshAssociatedTreeNodeName(item.Tag, collection.Name);
                                        }
                                    }
                                    else if (dr == DialogResult.Yes)
                                    {
                                        ReloadTree();
                                    }
                                }
                                else
                                {
                                    MessageBox.Show(
                                    TelmeVan.Access.Common.ResUI.View_access_is_denied_,
                                    TelmeVan.Access.Common.ResUI.Access_Is_Denied,
                                    MessageBoxButtons.OK, MessageBoxIcon.Hand);
                                }
                            }
                            else
                            {
                                var single = linkNode.AccessObjectLink;
                                single.Read();
                                single.DownloadRequired = false;

                                if (GroupSecurity.UserHasObjectPermission(
                                    single.MapGroupIdToSecurity, AccessPermissionType.View))
                                {
                                    if (single is Map)
                                    {
                                        HandleMapEdit((Map)single, MonitorTransMap.DisplayMode.Config);
                                    }
                                    else if (single.UserHasComponentPermission(AccessPermissionType.View))
                                    {
                                        var result = DialogResult.Abort;
                                        // The display name before the dialog decides below whether
                                        // item text and tree node need renaming.
                                        var displayName = single.Name;
                                        if (single.IsWinform)
                                        {
                                            string message;
                                            if (IsSchlageComponent(linkNode, out message))
                                            {
                                                DisplaySchlageNotConfigurableMessage(message);
                                            }
                                            else
                                            {
                                                result = single.PropertiesDialog(MasterLargeImageList, false);
                                            
                                                // Saved SCPs send polling actions right after their
                                                // properties dialog.
                                                if (result == DialogResult.OK && single is SCP)
                                                {
                                                    TogglePollingSendUserAction((SCP)single);
                                                }
                                            }
                                        }
                                        else if (single is Plugin)
                                        {
                                            result = RunPluginConfigurationWindow((Plugin) single);
                                        }
                                        else
                                        {
                                            // Wizards are utilized for some 
                                            // new types rewritten for the SIP
                                            var node = Triggers;
                                            if (node.AccessCollectionLink == null)
                                            {
                                                node.AccessCollectionLink = LinkNodeManager.CreateAccessCollection(node);
                                            }
                                            var collection = (GlobalTriggerCollection)node.AccessCollectionLink;

                                            if (single is TriggerAction)
                                            {
                                                var ta = (TriggerAction)single;
                                                result = RunWizard(new ActionWizardPageFunction(collection, ta, _imageList,
                                                    false), out ta);
                                            }
                                            else if (single is TriggerActionGroup)
                                            {
                                                var tag = (TriggerActionGroup)single;
                                                result = RunWizard(new ActionGroupWizardPageFunction(collection, tag, MasterLargeImageList,
                                                    false), out tag);
                                            }
                                            else if (single is TriggerProcedure)
                                            {
                                                var tp = (TriggerProcedure)single;
                                                result = RunWizard(new ProcedureWizardPageFunction(collection, tp, MasterLargeImageList,
                                                    false), out tp);
                                            }
                                            else if (single is Trigger)
                                            {
                                                var t = (Trigger)single;
                                                result = RunWizard(new TriggerWizardPageFunction(collection, t, MasterLargeImageList,
                                                    false), out t);
                                            }
                                            else
                                            {
                                                throw new TelmeVanException(
                                                    Resources.UnableToDetermineDialogType);
                                            }
                                            
                                            // Wizards save directly, so their download change
                                            // result is posted to the status bar.
                                            UpdateDownloadStatus(single.ChangeResult);
                                        }

                                        if (result == DialogResult.OK)
                                        {
                                            // Sets the icon again because the edit may change what
                                            // SetGlobalImageIndex returns for this link node.
                                            item.ImageIndex = SetGlobalImageIndex(linkNode);
                                            if (displayName != single.Name)
                                            {
                                                item.Text = single.Name;
                                                RefreshAssociatedTreeNodeName(item.Tag, single.Name);
                                            }
                                            
                                            if(_tabControlMain.SelectedTab == _tabPageHardware)
                                            {
                                                // On the hardware tab the icon is adjusted for a
                                                // plugin link on the item.
                                                CorrectImageIndexWithPluginLink(item);
                                            }

                                            if (single is Plugin)
                                            {
                                                // A plugin's new icon is copied to its tree node
                                                // too.
                                                RefreshAssociatedTreeNodeIcon(item.Tag, item.ImageIndex);
                                            }

                                            if (single is RalvariaReader && single.Parent != null && linkNode.Parent != null && linkNode.Parent.Children.Count > ((RalvariaReaderCollection)single.Parent).ToList().Count)
                                            {
                                                ReloadHardwareTreeView(false);
                                            }

                                            TreeView tree = null;
                                            if (_tabControlMain.SelectedTab == _tabPageAssets)
                                            {
                                                tree = _treeViewAssets;
                                            }
                                            else if (_tabControlMain.SelectedTab == _tabPageHardware)
                                            {
                                                tree = _treeViewHardware;
                                            }
                                            else if (_tabControlMain.SelectedTab == _tabPageGlobals) 
                                            {
                                                tree = _treeViewGlobals;
                                            }
                                            else if (_tabControlMain.SelectedTab == _tabPageDevices) 
                                            {
                                                tree = _treeViewDevices;
                                            }
                                            else if (_tabControlMain.SelectedTab == _tabPageNdeHardware)
                                            {
                                                tree = _treeViewNdeHardware;
                                            }
                                            // Cabinets rebuild and select the cabinet view; other
                                            // objects rebuild only the list view of the selected
                                            // tab's tree.
                                            if (single is Cabinet)
                                            {
                                                RefreshTreeForCabinets();
                                            }
                                            else
                                            {
                                                RefreshListView(tree);
                                            }
                                        }
                                        else if (result == DialogResult.Yes)
                                        {
                                            ReloadTree();
                                        }

                                        // The same download gathering as in
                                        // ProcessObjectItemForEdit follows: time zones, access
                                        // groups and buildings set the SCP list, single-controller
                                        // triggers add theirs.
                                        if (single is TimeZone)
                                        {
                                            scpIdsForDownload = GetDownloadScpIdsByTimeZone(new List<int>{(int)single.Node_ID});
                                            if (!scpIdsForDownload.Any())
                                            {
                                                single.DownloadRequired = false;
                                            }
                                        }

                                        var access = single as AccessGroupGlobal;
                                        if (access != null)
                                        {
                                            scpIdsForDownload = access.AffectedControllers.Select(scp => scp.SCP_ID).ToList();
                                        }

                                        var building = single as Building;
                                        if (building != null)
                                        {
                                            scpIdsForDownload = LockdownModule.GetScpidsForBuilding(building.BuildingId).Select(x => (int)x).ToList();
                                            if (!scpIdsForDownload.Any())
                                            {
                                                single.DownloadRequired = false;
                                            }
                                        }
                                        var trigger = single as Trigger;
                                        if (trigger != null && !trigger.IsCrossController)
                                        {
                                            scpIdsForDownload.Add(trigger.ControllerId);
                                        }

                                        if (single.DownloadRequired)
                                        {
                                            PromptForDownload(single, linkNode, scpIdsForDownload);
                                        }
                                    }
                                    else
                                    {
                                        MessageBox.Show
                                        (
                                            TelmeVan.Access.Common.ResUI.This_object_is_built_using_objects_you_do_not_have_permission_to_view___Please_notify_your_Security_Administrator_,
                                            TelmeVan.Access.Common.ResUI.Permission_Error,
                                            MessageBoxButtons.OK, MessageBoxIcon.Hand
                                        );
                                    }
                                }
                                else
                                {
                                    MessageBox.Show
                                    (
                                        TelmeVan.Access.Common.ResUI.View_access_is_denied_,
                                        TelmeVan.Access.Common.ResUI.Access_Is_Denied,
                                        MessageBoxButtons.OK, MessageBoxIcon.Hand
                                    );
                                }
                            }
                        }
                        else
                        {
                            MessageBox.Show(Constant.DataDeleted, Constant.DataChangeTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            ReloadTree();
                        }
                    }
                }
            }
            catch (IDDataException dbex)
            {
                var fde = new FatalDataException(dbex.Message, dbex);
                throw fde;
            }
            catch (MissingFeatureException mfe)
            {
                // A missing feature exception gets its own handler instead of the generic UI error
                // report.
                HandleMissingFeatureException(mfe);
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
        }

        /// <summary>
        /// Saves the form's state for the user when the form closes; failures go to the application
        /// exception handler and do not reach the caller.
        /// </summary>
        protected override void HandleFormClosedEvent(object sender, FormClosedEventArgs e)
        {
            try
            {
                SaveFormInfoToUsersState();
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
            }
        }


        /// <summary>
        /// When overridden in a derived class, captures events sent by the
        /// <see cref="E:TelmeVan.AccessUI.Controls.CustomizedTreeView.TabControlSelectedIndexChanged" /> event.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        protected override void HandleTabControlSelectedIndexChangedEvent(object sender, EventArgs e)
        {
            // Loads the newly selected tab's tree and reselects the node stored for that tab; the
            // wait cursor is reset in finally.
            try
            {
                Cursor = Cursors.WaitCursor;
                if (_tabControlMain.SelectedTab == _tabPageHardware)
                {
                    LoadHardwareTreeView(false);
                    SelectCorrectNode(_treeViewHardware, _currentHardwareTag);
                }
                else if (_tabControlMain.SelectedTab == _tabPageGlobals) 
                {
                    LoadGlobalsTreeView(false);
                    SelectCorrectNode(_treeViewGlobals, _currentGlobalsTag);
                }
                else if (_tabControlMain.SelectedTab == _tabPageAssets) 
                {
                    LoadAssetTreeView();
                    SelectCorrectNode(_treeViewAssets, _currentAssetTag);
                }
                else if (_tabControlMain.SelectedTab == _tabPageDevices) 
                {
                    LoadDeviceDriversTreeView();
                    SelectCorrectNode(_treeViewDevices, _currentDeviceDriverTag);
                }
                else if (_tabControlMain.SelectedTab == _tabPageNdeHardware)
                {
                    LoadNdeHardwareTreeView(false);
                    SelectCorrectNode(_treeViewNdeHardware, _currentNdeHardwareTag);
                }
            }
            catch (IDDataException dbex)
            {
                var fde = new FatalDataException(dbex.Message, dbex);
                throw fde;
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
            finally
            {
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// When overridden in a derived class, disables all commands (such as context menu commands, tool
        /// strip buttons, and menu strip items).
        /// </summary>
        protected override void DisableAllCommands()
        {
            // Disables the add, edit, delete, download and remove-from-group items on all three
            // strips without hiding them.
            _contextMenuAdd.Enabled = false;
            _contextMenuEdit.Enabled = false;
            _contextMenuDelete.Enabled = false;
            _contextMenuDownload.Enabled = false;
            _contextMenuRemoveDoorFromGroup.Enabled = false;

            addToolStripMenuItem.Enabled = false;
            editToolStripMenuItem.Enabled = false;
            deleteToolStripMenuItem.Enabled = false;
            downloadToolStripMenuItem.Enabled = false;

            toolStripButtonAdd.Enabled = false;
            toolStripButtonEdit.Enabled = false;
            toolStripButtonDelete.Enabled = false;
            toolStripButtonDeleteDoorElevator.Enabled = false;
            toolStripButtonDownload.Enabled = false;
        }

        /// <summary>
        /// Toggles the polling send user action.
        /// </summary>
        /// <param name="scp">The SCP.</param>
        private void TogglePollingSendUserAction(SCP scp)
        {
            // Acts only when the SCP's polling setting changed: enabling attaches the panel if
            // detached, disabling detaches it, and a polling user action transaction is recorded
            // either way.
            if (scp.EnablePollingHasChanged)
            {
                var asi = ((IMainFormAccessMethods) MdiParent).GetASI();
                string serviceComputer;
                asi.GetPanelServiceComputer(scp.SCP_ID, out serviceComputer);
                if (scp.EnablePolling)
                {
                    // A TimeoutException while initializing is ignored, so the transaction below
                    // is still sent.
                    if (asi.ASMClient.IsPanelAttached(scp.SCP_ID, serviceComputer) == AttachStatus.Detached)
                    {
                        try
                        {
                            bool connectResult;
                            asi.InitializePanel(scp.SCP_ID, false, out connectResult);
                        }
                        catch (TimeoutException)
                        {
                            // Cannot reach attach status, ignore
                        }
                    }
                }
                else
                {
                    // ChannelId and SCP_ID are cast to short for the detach call.
                    asi.DetachPanelIfAttached((short) scp.ChannelId, (short) scp.SCP_ID, serviceComputer);
                }

                // The SCP id is sent both as source and as target, with an event code for enabled
                // or disabled polling.
                AccessBO.SendUserActionTransaction(scp.SCP_ID, scp.SCP_ID,
                    scp.EnablePolling ? (short) TransEventAscii.PollingEnabled : (short) TransEventAscii.PollingDisabled,
                    MercurySCPTransSrcType.NA,
                    _userIdentity, "");
            }
        }

        internal void RefreshPluginDevice(object node)
        {
            // DoEvents lets the wait cursor paint before the refresh blocks the UI thread.
            Cursor = Cursors.WaitCursor;
            System.Windows.Forms.Application.DoEvents();
            try
            {
                var linkNode = ConfigHWCommands.GetLinkNodeFromObject(node);
                if (linkNode != null)
                {
                    if (linkNode.AccessObjectLink == null)
                    {
                        linkNode.AccessObjectLink = LinkNodeManager.CreateAccessObject(linkNode);
                    }
                    var device = linkNode.AccessObjectLink as Plugin;
                    if (device != null)
                    {
                        try
                        {
                            // Monitoring stops before the refresh and is registered again
                            // afterwards with the re-read configuration.
                            PluginManager.PluginManager.Instance.UnRegisterStateMonitoring(device.NameSpaceID, device.Configuration);
                            // Refresh returns the objects that the plugin no longer reports;
                            // CheckIfUsedByAction lets the user keep those still used by actions
                            // before they are deleted.
                            var deleteList = device.Refresh();
                            deleteList = CheckIfUsedByAction(deleteList);
                            foreach (var deleteObj in deleteList)
                            {
                                deleteObj.Delete();
                            }
                            Plugin.ReloadLink(device);
                            // The device's node is looked up in the devices tree, whichever tab is
                            // selected.
                            var currentNode = DoRecursion(_treeViewDevices.Nodes, linkNode);
                            if (currentNode.Nodes.Count > 0 && device.Link.Children.Count > 0)
                            {
                                // The first child tree node is pointed at the reloaded first child
                                // link, so it no longer refers to the replaced link.
                                currentNode.Nodes[0].Tag = device.Link.Children[0];
                            }
                            _stateMonitoredTreeNodes.Add(currentNode);
                            device.Read();
                            PluginManager.PluginManager.Instance.RegisterStateMonitoring(device.NameSpaceID, device.Configuration);
                        }
                        catch (PluginRefreshException prex)
                        {
                            // A refresh failure reported by the plugin is shown as a warning
                            // instead of going to the exception handler.
                            MessageBox.Show(prex.Message, TelmeVan.Access.Common.ResUI.WARNING_, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                MessageBox.Show(TelmeVan.Access.Common.ResUI.Unexpected_exception_occurred_during_refreshing_);
            }
            finally
            {
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Checks if used by action.
        /// </summary>
        /// <param name="devicesForDelete"></param>
        /// <returns></returns>
        private List<AccessBO> CheckIfUsedByAction(List<AccessBO> devicesForDelete)
        {
            // Splits the objects into those no global action references, by namespace id and
            // Argument2, and those that one does; the second group is narrowed by the user in the
            // refresh result window.
            var devicesForStay = new List<AccessBO>();
            var actionLockedDevices = new List<AccessBO>();
            var globalActionList = GlobalAction.Enumerate();
            foreach (var item in devicesForDelete)
            {
                if (globalActionList.Any(a => a.Namespace_ID == item.NameSpaceID && a.Argument2 == item.Node_ID))
                {
                    actionLockedDevices.Add(item);
                }
                else
                {
                    devicesForStay.Add(item);
                }
            }

            if (actionLockedDevices.Count > 0)
            {
                actionLockedDevices = RunPluginRefreshResultWindow(actionLockedDevices);
            }

            // For example with [A, B, C] and B referenced, selecting B in the window gives [A, C,
            // B], and cancelling the window gives [A, C].
            devicesForStay.AddRange(actionLockedDevices);

            return devicesForStay;
        }


        /// <summary>
        /// Runs the plugin refresh result window.
        /// </summary>
        /// <param name="devicesForDelete">The devices for delete.</param>
        /// <returns></returns>
        private List<AccessBO> RunPluginRefreshResultWindow(List<AccessBO> devicesForDelete)
        {
            // Loads globals and the trigger collection, then shows the refresh result window with
            // RunWizard and ProcessItemsForDelete as callbacks.
            var itemsToDelete = new List<AccessBO>();
            if (GlobalLinkNodes == null)
            {
                LoadGlobalsTreeView(false);
            }

            var node = Triggers;
            if (node.AccessCollectionLink == null)
            {
                node.AccessCollectionLink = LinkNodeManager.CreateAccessCollection(node);
            }
            var collection = (GlobalTriggerCollection)node.AccessCollectionLink;

            var dialog = new PluginRefreshResultWindow(devicesForDelete, collection, Handle, RunWizard, ProcessItemsForDelete);

            var windowInteropHelper = new System.Windows.Interop.WindowInteropHelper(dialog) {Owner = Handle};
            dialog.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterScreen;
            dialog.BringIntoView();
            dialog.ShowInTaskbar = true;
            // Only a true result returns the window's selected items; false or null returns an
            // empty list.
            if (dialog.ShowDialog() == true)
            {
                itemsToDelete = dialog.SelectedItems;
            }

            return itemsToDelete;
        }


        /// <summary>
        /// Performs the statistics click.
        /// </summary>
        /// <param name="node">The node.</param>
        internal void PerformStatisticsClick(object node)
        {
            object tag = null;
            if (node is TreeNode)
            {
                tag = ((TreeNode)node).Tag;
            }
            else if (node is ListViewItem)
            {
                tag = ((ListViewItem)node).Tag;
            }

            if (tag is LinkNode)
            {
                // Shows statistics modally over this form and disposes the form afterwards.
                using (Statistics frmstats = new Statistics((LinkNode)tag))
                {
                    frmstats.StartPosition = FormStartPosition.CenterParent;
                    frmstats.ShowDialog(this);
                }
            }
        }

        /// <summary>
        /// Performs the delete click.
        /// </summary>
        /// <param name="node">The node.</param>
        internal void PerformDeleteClick(object node)
        {
            // A tree node deletes its own tag; a list item deletes every selected list item one
            // after the other.
            try
            {
                object tag = null;
                if (node is TreeNode)
                {
                    tag = ((TreeNode)node).Tag;
                    ProcessItemsForDelete(tag, node);

                }
                else if (node is ListViewItem)
                {
                    foreach (ListViewItem lvi in _listViewItems.SelectedItems)
                    {
                        tag = lvi.Tag;
                        ProcessItemsForDelete(tag, lvi);
                    }
                }
            }
            catch (IDDataException dbex)
            {
                var fde = new FatalDataException(dbex.Message, dbex);
                throw fde;
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
        }

        /// <summary>
        /// Performs the download click.
        /// </summary>
        /// <param name="node">The node.</param>
        internal void PerformDownloadClick(object node)
        {
            // Opens the SCP download dialog for the node after confirming it still exists;
            // otherwise notifies and reloads.
            try
            {
                var linkNode = ConfigHWCommands.GetLinkNodeFromObject(node);
                if (linkNode != null)
                {
                    var result = LinkNodeManager.Instance.ExamineLinkNode(linkNode);
                    if (result.ResultType != LinkNodeResultType.Deleted)
                    {
                        ShowSCPDownloadDialog(linkNode);
                    }
                    else
                    {
                        MessageBox.Show(
                            Constant.DataDeleted,
                            Constant.DataChangeTitle,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation);
                        ReloadTree();
                    }
                }
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
        }

        /// <summary>
        /// Removes all "Online" Door type SIOCOE:DOOR associations from the passed in device.
        /// </summary>
        /// <param name="node">The node.</param>
        internal void PerformUnlinkOnlineDoorsClick(object node)
        {
            // After the user confirms, a Gateway is built from the collection's node id and all
            // its current devices are unlinked; a node id of -1 skips the unlink.
            var linkNode = ConfigHWCommands.GetLinkNodeFromObject(node);
            if (linkNode != null)
            {
                var dialogResult = MessageBox.Show(Resources.ConfigHW_PerformUnlinkOnlineDoorsClick_Unlink_all__Online__Door_items_, Resources.ConfigHW_PerformUnlinkOnlineDoorsClick_Unlink_Door_s_,
                    MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);
                if (dialogResult == DialogResult.OK)
                {
                    if (linkNode.AccessCollectionLink != null && linkNode.AccessCollectionLink.Node_ID != -1)
                    {
                        var gateway = new Gateway((int)linkNode.AccessCollectionLink.Node_ID);
                        gateway.UnlinkAllCurrentDevices(true);
                        // The NDE tree is reloaded so it shows the removed links.
                        ReloadNdeHardwareTreeView(false);
                    }
                }
            }
        }

        /// <summary>
        /// Shows the SCP download dialog.
        /// </summary>
        /// <param name="linkNode">The link node.</param>
        private void ShowSCPDownloadDialog(LinkNode linkNode)
        {
            // The dialog is shown only if it reports it can show, and is disposed either way.
            using (var dialog = new ScpSelectWindow(linkNode, ((IMainFormAccessMethods)MdiParent).IsInDemo()))
            {
                dialog.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterScreen;
                dialog.BringIntoView();
                if (dialog.CanShowDownloadDialog())
                {
                    dialog.ShowDialog();
                }
            }
        }

        /// <summary>
        /// Shows the SCP download dialog
        /// </summary>
        /// <param name="scpids">Which SCP's to download</param>
        private void ShowSCPDownloadDialog(List<int> scpids)
        {
            // Same as the link node overload, but for an explicit list of SCP ids.
            using (var dialog = new ScpSelectWindow(scpids, ((IMainFormAccessMethods)MdiParent).IsInDemo()))
            {
                dialog.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterScreen;
                dialog.BringIntoView();
                if (dialog.CanShowDownloadDialog())
                {
                    dialog.ShowDialog();
                }
            }
        }
        
        /// <summary>
        /// Edit_Clicks the specified node.
        /// </summary>
        /// <param name="node">The node.</param>
        internal void PerformEditClick(object node)
        {
            // A tree node edits its tag; a list item edits every selected item in turn.
            try
            {
                object tag;
                if (node is TreeNode)
                {
                    tag = ((TreeNode)node).Tag;
                    ProcessItemsForEdit(tag, node);
                }
                else if (node is ListViewItem)
                {
                    foreach (ListViewItem lvi in _listViewItems.SelectedItems)
                    {
                        tag = lvi.Tag;
                        ProcessItemsForEdit(tag, lvi);
                    }
                }
            }
            catch (IDDataException dbex)
            {
                var fde = new FatalDataException(dbex.Message, dbex);
                throw fde;
            }
            catch (MissingFeatureException mfe)
            {
                HandleMissingFeatureException(mfe);
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
        }

        /// <summary>
        /// Performs the link click.
        /// </summary>
        /// <param name="node">The node.</param>
        internal void PerformLinkClick(object node)
        {
            // Only Door nodes are linked; the link dialog gets the door's SCP id and index as
            // short values and may ask for a download dialog afterwards.
            try
            {
                object tag = null;
                if (node is TreeNode)
                {
                    tag = ((TreeNode)node).Tag;
                }
                else if (node is ListViewItem)
                {
                    tag = ((ListViewItem)node).Tag;
                }

                if (tag is LinkNode)
                {
                    var linkNode = (LinkNode)tag;
                    if (linkNode.UiId == typeof(Door).FullName)
                    {
                        var result = LinkNodeManager.Instance.ExamineLinkNode(linkNode);

                        if (result.ResultType != LinkNodeResultType.Deleted && linkNode.AccessObjectLink != null)
                        {
                            var door = (Door)linkNode.AccessObjectLink;
                            var dialog = new GatewayLinkDialog((short)door.ScpId, (short)door.MercuryIndex, _accessSystemInterface);
                            dialog.ShowDialog();
                            if (dialog.ShowDownloadDialog)
                            {
                                ShowSCPDownloadDialog(linkNode);
                            }
                        }
                        else
                        {
                            MessageBox.Show(Constant.DataDeleted, Constant.DataChangeTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            ReloadTree();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
        }

        /// <summary>
        /// Only SCP and SIO nodes open the firmware dialog; other node types are ignored.
        /// </summary>
        internal void PerformFirmware_Click(object node)
        {
            try
            {
                object tag = null;
                if (node is TreeNode)
                {
                    tag = ((TreeNode)node).Tag;

                }
                else if (node is ListViewItem)
                {
                    tag = ((ListViewItem)node).Tag;
                }

                if (tag != null && tag is LinkNode)
                {
                    var linkNode = (LinkNode)tag;
                    if (linkNode.UiId == typeof(SCP).FullName ||
                        linkNode.UiId == typeof(SIO).FullName)
                    {
                        var result = LinkNodeManager.Instance.ExamineLinkNode(linkNode);
                        if (result.ResultType != LinkNodeResultType.Deleted)
                        {
                            var single = linkNode.AccessObjectLink;
                            using (var dialog = new FirmwareDialog(_accessSystemInterface, single, MasterLargeImageList))
                            {
                                dialog.ShowDialog();
                            }
                        }
                        else
                        {
                            MessageBox.Show(Constant.DataDeleted, Constant.DataChangeTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            ReloadTree();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
        }

        /// <summary>
        /// Diagnostics opens without blocking, owned by this form; a node without a link node does
        /// nothing.
        /// </summary>
        internal void PerformDiagnostics_Click(object node)
        {
            try
            {
                var linkNode = ConfigHWCommands.GetLinkNodeFromObject(node);
                if (linkNode == null)
                {
                    return;
                }

                var dialog = new Diagnostics(linkNode)
                                 {
                                     Owner = this,
                                     StartPosition = FormStartPosition.CenterParent
                                 };
                dialog.Show();
            }
            catch (Exception ex)
            {
                this.HandleUIException(ex);
            }
        }

        /// <summary>
        /// Rebuilds the selected tab's tree, then selects the globals tree node at the fixed
        /// position Nodes[2].Nodes[0]; that indexer throws when the globals tree holds fewer nodes.
        /// </summary>
        private void RefreshTreeForCabinets()
        {
            ReloadTree();
            var collapsibleNode = _treeViewGlobals.Nodes[2].Nodes[0];
            _treeViewGlobals.SelectedNode = collapsibleNode;
            _treeViewGlobals.Focus();
            _treeViewGlobals.Select();
            SetCommandOptions(collapsibleNode);
            RefreshListView(_treeViewGlobals);
        }

        /// <summary>
        /// Raised when the label text for a tree node is in the process of being edited.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">A <see cref="T:System.Windows.Forms.NodeLabelEditEventArgs"></see> that contains the event data.</param>
        private void _treeView_BeforeLabelEdit(object sender, System.Windows.Forms.NodeLabelEditEventArgs e)
        {
            // The edit starts cancelled and is allowed only when the selected node's link node
            // grants Edit; without a selection it stays cancelled and the message is shown.
            try
            {
                e.CancelEdit = true;

                // With assignment of label edit to a popup menu item, we have to check permissions for editing fact of access "here", but not the "Label Edit" of the node
                var tree = (TreeView)sender;
                if (tree.SelectedNode != null && tree.SelectedNode.Tag != null)
                {
                    var linkNode = (LinkNode)tree.SelectedNode.Tag;
                    var hasPermission = linkNode.UserHasPermission(AccessPermissionType.Edit);
                    if (hasPermission)
                    {
                        e.CancelEdit = false;
                    }
                    else
                    {
                        e.CancelEdit = true;
                    }
                }

                if (e.CancelEdit)
                {
                    MessageBox.Show
                    (
                        TelmeVan.Access.Common.ResUI.Edit_access_is_denied_,
                        TelmeVan.Access.Common.ResUI.Access_Is_Denied,
                        MessageBoxButtons.OK, MessageBoxIcon.Hand
                    );
                }
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
        }

        /// <summary>
        /// Raised when the label text for a tree node is complete.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">A <see cref="T:System.Windows.Forms.NodeLabelEditEventArgs"></see> that contains the event data.</param>
        private void _treeView_AfterLabelEdit(object sender, System.Windows.Forms.NodeLabelEditEventArgs e)
        {
            // WinForms leaves Label null when the text was not changed, so the node's current text
            // is saved instead.
            try
            {
                var tree = (TreeView)sender;
                if (tree.SelectedNode != null && tree.SelectedNode.Tag != null)
                {
                    string name = string.Empty;
                    if (e.Label == null)
                    {
                        name = e.Node.Text;
                    }
                    else
                    {
                        name = e.Label;
                    }

                    var linkNode = (LinkNode)tree.SelectedNode.Tag;
                    // UpdateName saves the name through the link node.
                    linkNode.UpdateName(name);
                }
            }
            catch(FatalDataException)
            {
                // Avoid to rollback by IDDataException throwing  
                throw;
            }
            catch (IDDataException dbex)
            {
                var fde = new FatalDataException(dbex.Message, dbex);
                throw fde;
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
        }

        /// <summary>
        /// Item the drag.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="ItemDragEventArgs"/> instance containing the event data.</param>
        private void _listViewItems_ItemDrag(object sender, ItemDragEventArgs e)
        {
            // Drags single objects still present that allow drag and drop, excluding
            // Constant.amazonSCP SCPs and Pc2Site SIOs, with the Link effect.
            try
            {
                ListViewItem item = (ListViewItem)e.Item;
                if (item.Tag is LinkNode)
                {
                    LinkNode linkNode = (LinkNode)item.Tag;
                    if (!linkNode.IsCollection)
                    {
                        var result = LinkNodeManager.Instance.ExamineLinkNode(linkNode);
                        if (result.ResultType != LinkNodeResultType.Deleted)
                        {
                            AccessBO accessObject = linkNode.AccessObjectLink;

                            if (accessObject.CanDragDrop &&
                                (!(accessObject is SCP) ||
                                 ((SCP) accessObject).SCPType != Constant.amazonSCP) && 
                                 (!(accessObject is SIO) || 
                                 ((SIO) accessObject).SIOType_ID != (int) SIOType.Pc2Site))
                            {
                                DoDragDrop(accessObject, DragDropEffects.Link);
                            }
                        }
                        else
                        {
                            MessageBox.Show(Constant.DataDeleted, Constant.DataChangeTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            ReloadTree();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                HandleUIException(ex);
            }
        }

        /// <summary>
        /// Item the drag over.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="DragEventArgs"/> instance containing the event data.</param>
        private void _listViewItems_DragOver(object sender, DragEventArgs e)
        {
            // Accepts any dragged data over the list with the Link effect.
            e.Effect = DragDropEffects.Link;
        }

        /// <summary>
        /// Performs the add click.
        /// </summary>
        /// <param name="nodeObject">The node object.</param>
        internal void PerformAddClick(object nodeObject)
        {
            // Adds a child to the node's collection: license and permission checks, a refresh
            // check, AddChild, then a properties dialog, plugin window or wizard, and on OK the
            // new tree node and dependent views.
            try
            {
                LinkNode linkNode = null;
                AccessBOCollection collection = null;
                if (nodeObject is TreeNode)
                {
                    linkNode = (LinkNode)(((TreeNode)nodeObject).Tag);
                }
                else if (nodeObject is ListViewItem)
                {
                    linkNode = (LinkNode)(((ListViewItem)nodeObject).Tag);
                }
                else if (nodeObject is LinkNode)
                {
                    linkNode = (LinkNode)nodeObject;
                }

                // The target is the node's collection; cabinet collections first pass a license
                // check.
                collection = linkNode.AccessCollectionLink;

                // Rack Armor license special treatment
                if (collection.NameSpaceID == (int) NamespaceId.AmazonCabinet)
                {
                    // Only denies add of row if there are not enough licenses
                    if (AppContext.One.TotalServerCabinetLicenseCount < 1 || 
                        (AppContext.One.TotalServerCabinetLicenseCount - Lookup.GetServerCabinetCount() < 1))
                    {
                        MessageBox.Show(TelmeVan.Access.Common.ResUI.All_of_your_rack_licenses_have_been_used__Please_contact_your_authorized_TelmeVan_reseller_to_add_additional_licenses_, TelmeVan.Access.Common.ResUI.License_Error);
                        collection = null;
                    }
                    else if (AppContext.One.IsPremiSysIDAccessEntree || AppContext.One.IsPremiSysIDAccess || AppContext.One.IsPremiSysIDAccessNoBadging)
                    {
                        MessageBox.Show(TelmeVan.Access.Common.ResUI.Current_license_version_does_not_support_Rack_Armor, TelmeVan.Access.Common.ResUI.License_Warning);
                        collection = null;
                    }
                }

                if (collection != null)
                {
                    if (GroupSecurity.UserHasObjectPermission(
                        collection.MapGroupIdToSecurity, AccessPermissionType.Edit))
                    {
                        // When the collection reports it must be refreshed first, the user is told
                        // and the tree reloaded instead of adding.
                        var isRefreshNeeded = collection.IsRefreshNeededForAddChild();
                        if (!isRefreshNeeded)
                        {
                            try
                            {
                                // AddChild creates the new object; null means nothing was added.
                                var single = (AccessBO)collection.AddChild();
                                if (single != null)
                                {
                                    var result = DialogResult.Abort;
                                    if (single.IsWinform)
                                    {
                                        try
                                        {
                                            // The properties dialog runs in new-object mode; a
                                            // missing feature undoes the add before the exception
                                            // is rethrown.
                                            result = single.PropertiesDialog(MasterLargeImageList, true);
                                        }
                                        catch (MissingFeatureException)
                                        {
                                            collection.RemoveChild(single);
                                            single.Delete();
                                            GetListView(linkNode, _listViewItems);
                                            throw;
                                        }
                                    }
                                    else
                                    {
                                        // Plugin collections use the plugin window; other
                                        // non-WinForms children go to the wizard matching the
                                        // collection type.
                                        if (collection is PluginCollection)
                                        {
                                            result = RunPluginConfigurationWindow((Plugin)single);
                                        }
                                        else
                                        {
                                            // Wizards are utilized for some 
                                            // new types rewritten for the SIP
                                            var node = Triggers;
                                            if (node.AccessCollectionLink == null)
                                            {
                                                node.AccessCollectionLink = LinkNodeManager.CreateAccessCollection(node);
                                            }
                                            var globalCollection = (GlobalTriggerCollection)node.AccessCollectionLink;

                                            if (collection is TriggerActionCollection)
                                            {
                                                var ta = (TriggerAction)single;
                                                result = RunWizard(new ActionWizardPageFunction(globalCollection, ta, MasterLargeImageList,
                                                    true), out ta);
                                            }
                                            else if (collection is TriggerActionGroupCollection)
                                            {
                                                var tag = (TriggerActionGroup)single;
                                                result = RunWizard(new ActionGroupWizardPageFunction(globalCollection, tag, MasterLargeImageList,
                                                    true), out tag);
                                            }
                                            else if (collection is TriggerProcedureCollection)
                                            {
                                                var tp = (TriggerProcedure)single;
                                                result = RunWizard(new ProcedureWizardPageFunction(globalCollection, tp, MasterLargeImageList,
                                                    true), out tp);
                                            }
                                            else if (collection is TriggerCollection)
                                            {
                                                var t = (Trigger)single;
                                                result = RunWizard(new TriggerWizardPageFunction(globalCollection, t, MasterLargeImageList,
                                                    true), out t);
                                            }
                                            else
                                            {
                                                throw new TelmeVanException(
                                                    Resources.UnableToDetermineDialogType);
                                            }
                                            
                                            UpdateDownloadStatus(single.ChangeResult);
                                        }
                                    }

                                    // Cancel removes the new object from the collection and
                                    // deletes it.
                                    if (result == DialogResult.Cancel)
                                    {
                                        collection.RemoveChild(single);
                                        single.Delete();
                                    }
                                    else if (result == DialogResult.OK)
                                    {
                                        if (single is SCP)
                                        {
                                            (single as SCP)?.RecalculateSIOMaxIndex();
                                        }

                                        TreeView tree = null;
                                        TreeNode rootNode = null;
                                        if (_tabControlMain.SelectedTab == _tabPageAssets)
                                        {
                                            tree = _treeViewAssets;
                                        }
                                        else if (_tabControlMain.SelectedTab == _tabPageHardware)
                                        {
                                            tree = _treeViewHardware;
                                        }
                                        else if (_tabControlMain.SelectedTab == _tabPageGlobals)
                                        {
                                            tree = _treeViewGlobals;
                                        }
                                        else if (_tabControlMain.SelectedTab == _tabPageDevices)
                                        {
                                            tree = _treeViewDevices;
                                        }
                                        else if (_tabControlMain.SelectedTab == _tabPageNdeHardware)
                                        {
                                            tree = _treeViewNdeHardware;
                                        }
                                        var currentNode = DoRecursion(tree.Nodes, linkNode);
                                        // Objects whose link is a tree node get a new tree node
                                        // with subtree under the collection's node, which is
                                        // expanded and selected afterwards.
                                        if (single.Link != null && single.Link.IsTreeNode)
                                        {
                                            var tn = new TreeNode(single.Link.Name, single.Link.IconId, single.Link.IconId);
                                            tn.Tag = single.Link;
                                            if (single.NameSpaceID >= 1024)
                                            {
                                                tn.ImageIndex = SetGlobalImageIndex(single.Link);
                                                tn.SelectedImageIndex = tn.ImageIndex;

                                                var plugin = single as Plugin;
                                                if (plugin != null)
                                                {
                                                    // New plugins are announced to clients and, when
                                                    // state monitored, added to the monitored list and
                                                    // registered.
                                                    PluginDeviceStateManager.Instance.NotifyAllClientsAboutPluginDeviceStateUpdate(
                                                        new PluginDeviceStateUpdateEvent(plugin.NameSpaceID, plugin.Node_ID, null,
                                                            PluginDeviceStateUpdateAction.Added));
                                                    if (plugin.IsStateMonitored)
                                                    {
                                                        _stateMonitoredTreeNodes.Add(tn);
                                                        PluginManager.PluginManager.Instance.RegisterStateMonitoring(plugin.NameSpaceID, plugin.Configuration);
                                                    }
                                                }
                                            }
                                            currentNode.Nodes.Add(tn);
                                            AddNodesRecursively(tn);
                                            currentNode.Expand();
                                            tn.Expand();

                                            var panel = single as SCP;
                                            if (panel != null)
                                            {
                                                // New SCPs of types Constant.amazonSCP or
                                                // Constant.RackArmorSCP rebuild the hardware tree;
                                                // RackArmor SCPs set to generate a full or half rack
                                                // also rebuild the globals tree.
                                                if (panel.SCPType == Constant.amazonSCP ||
                                                    panel.SCPType == Constant.RackArmorSCP)
                                                {
                                                    ReloadHardwareTreeView(false);
                                                }
                                            }
                                            if (panel != null)
                                            {
                                                if (panel.SCPType == Constant.RackArmorSCP)
                                                {
                                                    if (panel.GenerateFullRack || panel.GenerateHalfRack)
                                                    {
                                                        ReloadGlobalsTreeView(false);
                                                    }
                                                }
                                            }
                                            if (single is EngageLock)
                                            {
                                                ReloadNdeHardwareTreeView(false);
                                            }
                                            SelectCorrectNode(tree, tn.Tag);
                                        }
                                        RefreshListView(tree);
                                        // Command options follow the collection's node, not the
                                        // new child.
                                        SetCommandOptions(currentNode);
                                    }
                                    else if (result == DialogResult.Yes)
                                    {
                                        ReloadTree();
                                    }

                                    // New icons refresh the parent's image lists, and this form
                                    // takes the new large and small lists.
                                    if (result == DialogResult.OK && single is Icon)
                                    {
                                        IMainFormAccessMethods parent = (IMainFormAccessMethods) MdiParent;
                                        parent.RefreshImageLists();
                                        MasterLargeImageList = parent.LargeImageList();
                                        _masterSmallImageList = parent.SmallImageList();
                                    }
                                    // New maps open their configuration window; failing the memory
                                    // check removes and deletes the map again.
                                    if (result == DialogResult.OK && single is Map)
                                    {
                                        var checkMemory = string.Empty;
                                        var monitorTransMap = new MonitorTransMap((Map)single,
                                            MonitorTransMap.DisplayMode.Config, false);
                                        monitorTransMap.InitializeNewForm(true);
                                        monitorTransMap.MdiParent = MdiParent;
                                        var checkIfCanInitializeMonitorForm = monitorTransMap.InitializeMemoryWithAvailabilityCheck(out checkMemory);

                                        // Compares against minimum memory check
                                        if (checkIfCanInitializeMonitorForm)
                                        {
                                            monitorTransMap.Show();
                                        }
                                        else
                                        {
                                            collection.RemoveChild(single);
                                            single.Delete();
                                            GetListView(linkNode, _listViewItems);
                                            MessageBox.Show(
                                                checkMemory,
                                                TelmeVan.Common.CommonRes.MemoryInsufficientHeader,
                                                MessageBoxButtons.OK,
                                                MessageBoxIcon.Error);

                                            monitorTransMap.Close();
                                        }
                                    }

                                    if (result == DialogResult.OK)
                                    {
                                        if (single is Cabinet || single is CabinetRow)
                                        {
                                            RefreshTreeForCabinets();
                                        }
                                    }

                                    // EngageLock, NdeSite and Gateway objects rebuild the NDE tree
                                    // whatever the result.
                                    if (single is EngageLock || single is NdeSite || single is Gateway)
                                    {
                                        ReloadNdeHardwareTreeView(false);
                                    }
                                }
                                else if (!(collection is NdeLockCollection) && !(collection is DoorCollection) &&
                                         !(collection is BleLockCollection) && !(collection is GatewayCollection))
                                {
                                    // A null child shows the add failure message except for NDE
                                    // lock, door, BLE lock and gateway collections.
                                    MessageBox.Show(Constant.AddFail);
                                }
                            }
                            catch (AddChildLimitExceededException acle)
                            {
                                // Hitting the child limit shows the exception's message.
                                MessageBox.Show(acle.Message, Resources.LimitExceeded, MessageBoxButtons.OK, MessageBoxIcon.Error);
                            }
                        }
                        else
                        {
                            MessageBox.Show(Constant.DataRefreshBeforeAdd, Constant.DataChangeTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            ReloadTree();
                        }
                    }
                    else
                    {
                        MessageBox.Show(
                            TelmeVan.Access.Common.ResUI.Add_access_is_denied_,
                            TelmeVan.Access.Common.ResUI.Access_Is_Denied,
                            MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            catch (AccessAddChildException adex)
            {
                // Add and database failures escape wrapped as FatalDataException.
                var fde = new FatalDataException(adex.Message, adex);
                throw fde;
            }
            catch (IDDataException dbex)
            {
                var fde = new FatalDataException(dbex.Message, dbex);
                throw fde;
            }
            catch (MissingFeatureException mfe)
            {
                HandleMissingFeatureException(mfe);
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
        }

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Forms.ListView.ColumnClick"></see> event.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">A <see cref="T:System.Windows.Forms.ColumnClickEventArgs"></see> that contains the event data.</param>
        private void _listViewItems_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            // Determine if clicked column is already the column that is being sorted.
            if (e.Column == _listViewColumnSorter.SortColumn)
            {
                // Reverse the current sort direction for this column.
                if (_listViewColumnSorter.Order == SortOrder.Ascending)
                {
                    // For example clicking column 0 twice sorts it ascending and then descending.
                    _listViewColumnSorter.Order = SortOrder.Descending;
                }
                else
                {
                    _listViewColumnSorter.Order = SortOrder.Ascending;
                }
            }
            else
            {
                // Set the column number that is to be sorted; default to ascending.
                _listViewColumnSorter.SortColumn = e.Column;
                _listViewColumnSorter.Order = SortOrder.Ascending;
            }

            // Perform the sort with these new sort options.
            _listViewItems.Sort();
        }

        #endregion

        #region IToolStripAble Members
        /// <summary>
        /// Gets the tool strip object
        /// </summary>
        public ToolStrip ToolStrip
        {
            get
            {
                // Exposes the tool strip; the designer sets its layout and items.
                return toolStrip;
            }
        }
        #endregion

        #region IMenuStripAble Members
        /// <summary>
        /// Gets the menu strip object
        /// </summary>
        public MenuStrip MenuStrip
        {
            get
            {
                // Exposes the menu strip, whose top items the designer sets to insert merge at
                // indexes 2, 3 and 4.
                return menuStrip1;
            }
        }

        /// <summary>
        /// Subscribes menu strip and tool strip clicks 
        /// to generalized click handler, <see cref="ToolStripItem_Click"/>
        /// </summary>
        public void SubscribeStrips()
        {
            //Subscription
            addToolStripMenuItem.Click += this.ToolStripItem_Click;
            // Every item goes to one handler; the command in the item's tag decides what runs.
            toolStripButtonAdd.Click += this.ToolStripItem_Click;
            _contextMenuAdd.Click += this.ToolStripItem_Click;

            editToolStripMenuItem.Click += this.ToolStripItem_Click;
            toolStripButtonEdit.Click += this.ToolStripItem_Click;
            _contextMenuEdit.Click += this.ToolStripItem_Click;

            deleteToolStripMenuItem.Click += this.ToolStripItem_Click;
            toolStripButtonDelete.Click += this.ToolStripItem_Click;
            _contextMenuDelete.Click += this.ToolStripItem_Click;

            downloadToolStripMenuItem.Click += this.ToolStripItem_Click;
            toolStripButtonDownload.Click += this.ToolStripItem_Click;
            _contextMenuDownload.Click += this.ToolStripItem_Click;

            refreshToolStripMenuItem.Click += this.ToolStripItem_Click;
            toolStripButtonRefresh.Click += this.ToolStripItem_Click;
            _contextMenuRefresh.Click += this.ToolStripItem_Click;

            firmwareToolStripMenuItem.Click += this.ToolStripItem_Click;
            toolStripButtonFirmware.Click += this.ToolStripItem_Click;

            iconMappingsToolStripMenuItem.Click += this.ToolStripItem_Click;

            iconsToolStripMenuItem.Click += this.ToolStripItem_Click;
            listToolStripMenuItem.Click += this.ToolStripItem_Click;
            detailsToolStripMenuItem.Click += this.ToolStripItem_Click;

            toolStripButtonDeleteDoorElevator.Click += this.ToolStripItem_Click;
            _contextMenuRemoveDoorFromGroup.Click += this.ToolStripItem_Click;

            _contextMenuStatistics.Click += this.ToolStripItem_Click;

            _contextMenuPollingToolStripMenuItem.Click += this.ToolStripItem_Click;

            _contextMenuFirmwareUpdateOfflineLockCollection.Click += this.ToolStripItem_Click;
            _contextMenuFirmwareUpdateOnlineLockCollection.Click += this.ToolStripItem_Click;
            
            _contextMenuFirmwareUpdateSingleLock.Click += this.ToolStripItem_Click;
            _contextMenuFirmwareUpdateSingleGateway.Click += this.ToolStripItem_Click;

            _toolStripMenuItemLinkUnlinkDoors.Click += this.ToolStripItem_Click;
            _contextMenuUnlinkOnlineDoors.Click += this.ToolStripItem_Click;

            _contextMenuLink.Click += this.ToolStripItem_Click;
            _toolStripMenuItemLink.Click += this.ToolStripItem_Click;

            _contextMenuDiagnostics.Click += this.ToolStripItem_Click;
        }

        public void ConfigureToolStrip(object node)
        {
            // Tags each item with its command bound to the node, so a click runs it on this node.
            addToolStripMenuItem.Tag = new CommandWithParam(Commands.CommandAdd, node);
            toolStripButtonAdd.Tag = new CommandWithParam(Commands.CommandAdd, node);
            _contextMenuAdd.Tag = new CommandWithParam(Commands.CommandAdd, node);

            editToolStripMenuItem.Tag = new CommandWithParam(Commands.CommandEdit, node);
            toolStripButtonEdit.Tag = new CommandWithParam(Commands.CommandEdit, node);
            _contextMenuEdit.Tag = new CommandWithParam(Commands.CommandEdit, node);

            deleteToolStripMenuItem.Tag = new CommandWithParam(Commands.CommandDelete, node);
            toolStripButtonDelete.Tag = new CommandWithParam(Commands.CommandDelete, node);
            _contextMenuDelete.Tag = new CommandWithParam(Commands.CommandDelete, node);

            downloadToolStripMenuItem.Tag = new CommandWithParam(Commands.CommandDownload, node);
            toolStripButtonDownload.Tag = new CommandWithParam(Commands.CommandDownload, node);
            _contextMenuDownload.Tag = new CommandWithParam(Commands.CommandDownload, node);

            refreshToolStripMenuItem.Tag = new CommandWithParam(Commands.CommandRefresh, node);
            toolStripButtonRefresh.Tag = new CommandWithParam(Commands.CommandRefresh, node);
            _contextMenuRefresh.Tag = new CommandWithParam(Commands.CommandRefresh, node);

            firmwareToolStripMenuItem.Tag = new CommandWithParam(Commands.CommandFirmware, node);
            toolStripButtonFirmware.Tag = new CommandWithParam(Commands.CommandFirmware, node);

            // Icon mappings carry the command itself, since it does not depend on the node.
            iconMappingsToolStripMenuItem.Tag = Commands.CommandIconMappings;

            // View items carry the list view mode they switch to.
            iconsToolStripMenuItem.Tag = new CommandWithParam(Commands.CommandListViewState, View.LargeIcon);
            listToolStripMenuItem.Tag = new CommandWithParam(Commands.CommandListViewState, View.List);
            detailsToolStripMenuItem.Tag = new CommandWithParam(Commands.CommandListViewState, View.Details);

            toolStripButtonDeleteDoorElevator.Tag = new CommandWithParam(Commands.CommandDeleteDoorElevator, node);
            _contextMenuRemoveDoorFromGroup.Tag = new CommandWithParam(Commands.CommandDeleteDoorElevator, node);

            _contextMenuStatistics.Tag = new CommandWithParam(Commands.CommandStatistics, node);

            // The single gateway item carries the online firmware command, the single lock item
            // the offline one.
            _contextMenuFirmwareUpdateSingleGateway.Tag = new CommandWithParam(Commands.CommandOnlineLockFirmwareUpdate, node);
            _contextMenuFirmwareUpdateSingleLock.Tag = new CommandWithParam(Commands.CommandOfflineLockFirmwareUpdate, node);

            _contextMenuFirmwareUpdateOfflineLockCollection.Tag = new CommandWithParam(Commands.CommandOfflineLockFirmwareUpdate, node);
            _contextMenuFirmwareUpdateOnlineLockCollection.Tag = new CommandWithParam(Commands.CommandOnlineLockFirmwareUpdate, node);

            _contextMenuUnlinkOnlineDoors.Tag = new CommandWithParam(Commands.CommandUnlinkOnlineDoors, node);
            _toolStripMenuItemLinkUnlinkDoors.Tag = new CommandWithParam(Commands.CommandUnlinkOnlineDoors, node);

            _toolStripMenuItemLink.Tag = new CommandWithParam(Commands.CommandLink, node);
            _contextMenuLink.Tag = new CommandWithParam(Commands.CommandLink, node);

            _contextMenuDiagnostics.Tag = new CommandWithParam(Commands.CommandDiagnostics, node);
        }
        #endregion
        /// <summary>
        /// Configs the hw_ key press.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.KeyPressEventArgs"/> instance containing the event data.</param>
        private void ConfigHW_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Matches only when Control is the sole modifier and the character code is 4; a
            // visible download button is clicked, otherwise the download dialog opens for polling
            // SCPs not of type Constant.amazonSCP.
            if (System.Windows.Forms.Control.ModifierKeys == Keys.Control && Convert.ToInt32(e.KeyChar) == 4)
            {
                if (toolStripButtonDownload.Visible)
                {
                    toolStripButtonDownload.PerformClick();
                }
                else
                {
                    using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                    {
                        var scpIds = dataContext.SCPs
                            .Where(s => s.SCPType_ID != (int)Constant.amazonSCP &&
                                        s.IsPolling).Select(s => (int)s.SCP_ID)
                            .ToList();
                        ShowSCPDownloadDialog(scpIds);
                    }
                }
            }
        }

        /// <summary>
        /// Prompt for download.
        /// </summary>
        /// <param name="accessObject">The access object.</param>
        /// <param name="linkNode">The link node.</param>
        /// <param name="scpIdsForDownload">The scp ids for download.</param>
        private void PromptForDownload(AccessBO accessObject, LinkNode linkNode, List<int> scpIdsForDownload)
        {
            // An ACR marks its SCP for download in the database before the prompt.
            var acr = linkNode.AccessObjectLink as ACR;
            if (acr != null)
            {
                SetScpDownloadFlag(acr.ScpId, true);
            }

            using (var dialog = new DownloadRequiredDialog())
            {
                dialog.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterScreen;
                dialog.BringIntoView();
                // True from the dialog opens a download: for the listed SCPs if ids were gathered,
                // else for the link node.
                var dialogResult = dialog.ShowDialog();
                if (dialogResult.HasValue && dialogResult.Value)
                {
                    if (scpIdsForDownload.Count > 0)
                    {
                        ShowSCPDownloadDialog(scpIdsForDownload);
                    }
                    else
                    {
                        ShowSCPDownloadDialog(linkNode);
                    }
                }
            }

            if (accessObject != null)
            {
                // The object's flag is cleared after the prompt whatever the user chose.
                accessObject.DownloadRequired = false;
            }
        }

        /// <summary>
        /// Sets the scp download flag.
        /// </summary>
        /// <param name="scpId">The scp id.</param>
        /// <param name="flag">if set to <c>true</c> [flag].</param>
        private void SetScpDownloadFlag(int scpId, bool flag)
        {
            // Sets the stored DownloadRequired flag of one SCP; a missing SCP changes nothing, and
            // SingleOrDefault throws when more than one row has the id.
            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var scp = dataContext.SCPs.SingleOrDefault(s => s.SCP_ID == scpId);
                if (scp != null)
                {
                    scp.DownloadRequired = flag;
                    dataContext.SubmitChanges();
                }
            }
        }

        #region Component Designer generated code

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Designer components are released only when disposing is true.
            if (disposing && components != null)
            {
                components.Dispose();
            }

            // The transaction client is disconnected on every Dispose call, including
            // finalizer-path calls where disposing is false; a form whose constructor failed
            // before making it has none.
            _transactionHandlingClient?.Disconnect();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ConfigHW));
            this._imageList = new System.Windows.Forms.ImageList(components);
            this._colHeaderName = new System.Windows.Forms.ColumnHeader();
            this._contextMenuStrip = new System.Windows.Forms.ContextMenuStrip(components);
            this._contextMenuAdd = new System.Windows.Forms.ToolStripMenuItem();
            this._contextMenuEdit = new System.Windows.Forms.ToolStripMenuItem();
            this._contextMenuDelete = new System.Windows.Forms.ToolStripMenuItem();
            this._contextMenuRemoveDoorFromGroup = new System.Windows.Forms.ToolStripMenuItem();
            this._contextMenuDownload = new System.Windows.Forms.ToolStripMenuItem();
            this._contextMenuStatistics = new System.Windows.Forms.ToolStripMenuItem();
            this._contextMenuRefresh = new System.Windows.Forms.ToolStripMenuItem();
            this._contextMenuPollingToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._contextMenuFirmwareUpdateSingleGateway = new System.Windows.Forms.ToolStripMenuItem();
            this._contextMenuFirmwareUpdateSingleLock = new System.Windows.Forms.ToolStripMenuItem();
            this._contextMenuFirmwareUpdateLockCollection = new System.Windows.Forms.ToolStripMenuItem();
            this._contextMenuFirmwareUpdateOfflineLockCollection = new System.Windows.Forms.ToolStripMenuItem();
            this._contextMenuFirmwareUpdateOnlineLockCollection = new System.Windows.Forms.ToolStripMenuItem();
            this._contextMenuLink = new System.Windows.Forms.ToolStripMenuItem();
            this._contextMenuUnlinkOnlineDoors = new System.Windows.Forms.ToolStripMenuItem();
            this._contextMenuDiagnostics = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStrip = new System.Windows.Forms.ToolStrip();
            this.toolStripButtonAdd = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonEdit = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonDelete = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonDownload = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonFirmware = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonDeleteDoorElevator = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonRefresh = new System.Windows.Forms.ToolStripButton();
            this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.configureToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.addToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.editToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.downloadToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.refreshToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.firmwareToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._toolStripMenuItemLink = new System.Windows.Forms.ToolStripMenuItem();
            this._toolStripMenuItemLinkUnlinkDoors = new System.Windows.Forms.ToolStripMenuItem();
            this.settingsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.iconMappingsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.viewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.iconsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.listToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.detailsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ((System.ComponentModel.ISupportInitialize)(this._splitContainer)).BeginInit();
            this._splitContainer.Panel1.SuspendLayout();
            this._splitContainer.Panel2.SuspendLayout();
            this._splitContainer.SuspendLayout();
            this._tabControlMain.SuspendLayout();
            this._tabPageHardware.SuspendLayout();
            this._tabPageAssets.SuspendLayout();
            this._tabPageGlobals.SuspendLayout();
            this._tabPageDevices.SuspendLayout();
            this._tabPageNdeHardware.SuspendLayout();
            this._contextMenuStrip.SuspendLayout();
            this.toolStrip.SuspendLayout();
            this.menuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // _splitContainer
            // 
            this._helpProvider.SetHelpKeyword(this._splitContainer, ((string)(resources.GetObject("_splitContainer.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._splitContainer, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_splitContainer.HelpNavigator"))));
            // 
            // _splitContainer.Panel1
            // 
            this._helpProvider.SetHelpKeyword(this._splitContainer.Panel1, ((string)(resources.GetObject("_splitContainer.Panel1.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._splitContainer.Panel1, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_splitContainer.Panel1.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._splitContainer.Panel1, ((bool)(resources.GetObject("_splitContainer.Panel1.ShowHelp"))));
            // 
            // _splitContainer.Panel2
            // 
            this._helpProvider.SetHelpKeyword(this._splitContainer.Panel2, ((string)(resources.GetObject("_splitContainer.Panel2.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._splitContainer.Panel2, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_splitContainer.Panel2.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._splitContainer.Panel2, ((bool)(resources.GetObject("_splitContainer.Panel2.ShowHelp"))));
            this._helpProvider.SetShowHelp(this._splitContainer, ((bool)(resources.GetObject("_splitContainer.ShowHelp"))));
            resources.ApplyResources(this._splitContainer, "_splitContainer");
            // 
            // _treeViewHardware
            // 
            this._helpProvider.SetHelpKeyword(this._treeViewHardware, ((string)(resources.GetObject("_treeViewHardware.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._treeViewHardware, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_treeViewHardware.HelpNavigator"))));
            this._treeViewHardware.LineColor = System.Drawing.Color.Black;
            this._helpProvider.SetShowHelp(this._treeViewHardware, ((bool)(resources.GetObject("_treeViewHardware.ShowHelp"))));
            resources.ApplyResources(this._treeViewHardware, "_treeViewHardware");
            this._treeViewHardware.BeforeLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this._treeView_BeforeLabelEdit);
            this._treeViewHardware.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this._treeView_AfterLabelEdit);
            this._treeViewHardware.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ConfigHW_KeyPress);
            // 
            // _treeViewAssets
            // 
            this._helpProvider.SetHelpKeyword(this._treeViewAssets, ((string)(resources.GetObject("_treeViewAssets.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._treeViewAssets, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_treeViewAssets.HelpNavigator"))));
            this._treeViewAssets.LineColor = System.Drawing.Color.Black;
            this._helpProvider.SetShowHelp(this._treeViewAssets, ((bool)(resources.GetObject("_treeViewAssets.ShowHelp"))));
            this._treeViewAssets.BeforeLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this._treeView_BeforeLabelEdit);
            this._treeViewAssets.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this._treeView_AfterLabelEdit);
            this._treeViewAssets.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ConfigHW_KeyPress);
            // 
            // _listViewItems
            // 
            this._listViewItems.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this._colHeaderName});
            this._helpProvider.SetHelpKeyword(this._listViewItems, ((string)(resources.GetObject("_listViewItems.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._listViewItems, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_listViewItems.HelpNavigator"))));
            this._listViewItems.MultiSelect = true;
            this._helpProvider.SetShowHelp(this._listViewItems, ((bool)(resources.GetObject("_listViewItems.ShowHelp"))));
            resources.ApplyResources(this._listViewItems, "_listViewItems");
            this._listViewItems.View = System.Windows.Forms.View.Details;
            this._listViewItems.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this._listViewItems_ColumnClick);
            this._listViewItems.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this._listViewItems_ItemDrag);
            this._listViewItems.DragOver += new System.Windows.Forms.DragEventHandler(this._listViewItems_DragOver);
            this._listViewItems.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ConfigHW_KeyPress);
            // 
            // _tabControlMain
            // 
            this._helpProvider.SetHelpKeyword(this._tabControlMain, ((string)(resources.GetObject("_tabControlMain.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._tabControlMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_tabControlMain.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._tabControlMain, ((bool)(resources.GetObject("_tabControlMain.ShowHelp"))));
            resources.ApplyResources(this._tabControlMain, "_tabControlMain");
            // 
            // _tabPageHardware
            // 
            this._helpProvider.SetHelpKeyword(this._tabPageHardware, ((string)(resources.GetObject("_tabPageHardware.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._tabPageHardware, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_tabPageHardware.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._tabPageHardware, ((bool)(resources.GetObject("_tabPageHardware.ShowHelp"))));
            resources.ApplyResources(this._tabPageHardware, "_tabPageHardware");
            // 
            // _tabPageAssets
            // 
            this._helpProvider.SetHelpKeyword(this._tabPageAssets, ((string)(resources.GetObject("_tabPageAssets.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._tabPageAssets, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_tabPageAssets.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._tabPageAssets, ((bool)(resources.GetObject("_tabPageAssets.ShowHelp"))));
            // 
            // _tabPageGlobals
            // 
            this._helpProvider.SetHelpKeyword(this._tabPageGlobals, ((string)(resources.GetObject("_tabPageGlobals.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._tabPageGlobals, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_tabPageGlobals.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._tabPageGlobals, ((bool)(resources.GetObject("_tabPageGlobals.ShowHelp"))));
            resources.ApplyResources(this._tabPageGlobals, "_tabPageGlobals");
            // 
            // _treeViewGlobals
            // 
            this._helpProvider.SetHelpKeyword(this._treeViewGlobals, ((string)(resources.GetObject("_treeViewGlobals.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this._treeViewGlobals, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_treeViewGlobals.HelpNavigator"))));
            this._treeViewGlobals.LineColor = System.Drawing.Color.Black;
            this._helpProvider.SetShowHelp(this._treeViewGlobals, ((bool)(resources.GetObject("_treeViewGlobals.ShowHelp"))));
            resources.ApplyResources(this._treeViewGlobals, "_treeViewGlobals");
            this._treeViewGlobals.BeforeLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this._treeView_BeforeLabelEdit);
            this._treeViewGlobals.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this._treeView_AfterLabelEdit);
            this._treeViewGlobals.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ConfigHW_KeyPress);
            // 
            // _treeViewDevices
            // 
            this._treeViewDevices.LineColor = System.Drawing.Color.Black;
            this._treeViewDevices.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ConfigHW_KeyPress);
            // 
            // _treeViewNdeHardware
            // 
            this._treeViewNdeHardware.LineColor = System.Drawing.Color.Black;
            // 
            // _imageList
            // 
            this._imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("_imageList.ImageStream")));
            this._imageList.TransparentColor = System.Drawing.Color.FromArgb(((int)(((byte)(204)))), ((int)(((byte)(204)))), ((int)(((byte)(204)))));
            this._imageList.Images.SetKeyName(0, "");
            this._imageList.Images.SetKeyName(1, "");
            this._imageList.Images.SetKeyName(2, "");
            this._imageList.Images.SetKeyName(3, "");
            this._imageList.Images.SetKeyName(4, "");
            // 
            // _colHeaderName
            // 
            resources.ApplyResources(this._colHeaderName, "_colHeaderName");
            // 
            // _contextMenuStrip
            // 
            this._contextMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._contextMenuAdd,
            this._contextMenuEdit,
            this._contextMenuDelete,
            this._contextMenuRemoveDoorFromGroup,
            this._contextMenuDownload,
            this._contextMenuStatistics,
            this._contextMenuRefresh,
            this._contextMenuPollingToolStripMenuItem,
            this._contextMenuFirmwareUpdateSingleGateway,
            this._contextMenuFirmwareUpdateSingleLock,
            this._contextMenuFirmwareUpdateLockCollection,
            this._contextMenuLink,
            this._contextMenuUnlinkOnlineDoors,
            this._contextMenuDiagnostics});
            this._contextMenuStrip.Name = "_contextMenuStrip";
            resources.ApplyResources(this._contextMenuStrip, "_contextMenuStrip");
            // 
            // _contextMenuAdd
            // 
            resources.ApplyResources(this._contextMenuAdd, "_contextMenuAdd");
            this._contextMenuAdd.Name = "_contextMenuAdd";
            // 
            // _contextMenuEdit
            // 
            resources.ApplyResources(this._contextMenuEdit, "_contextMenuEdit");
            this._contextMenuEdit.Name = "_contextMenuEdit";
            // 
            // _contextMenuDelete
            // 
            resources.ApplyResources(this._contextMenuDelete, "_contextMenuDelete");
            this._contextMenuDelete.Name = "_contextMenuDelete";
            // 
            // _contextMenuRemoveDoorFromGroup
            // 
            resources.ApplyResources(this._contextMenuRemoveDoorFromGroup, "_contextMenuRemoveDoorFromGroup");
            this._contextMenuRemoveDoorFromGroup.Name = "_contextMenuRemoveDoorFromGroup";
            // 
            // _contextMenuDownload
            // 
            resources.ApplyResources(this._contextMenuDownload, "_contextMenuDownload");
            this._contextMenuDownload.Name = "_contextMenuDownload";
            // 
            // _contextMenuStatistics
            // 
            this._contextMenuStatistics.Name = "_contextMenuStatistics";
            resources.ApplyResources(this._contextMenuStatistics, "_contextMenuStatistics");
            // 
            // _contextMenuRefresh
            // 
            resources.ApplyResources(this._contextMenuRefresh, "_contextMenuRefresh");
            this._contextMenuRefresh.Name = "_contextMenuRefresh";
            // 
            // _contextMenuPollingToolStripMenuItem
            // 
            this._contextMenuPollingToolStripMenuItem.Checked = true;
            this._contextMenuPollingToolStripMenuItem.CheckOnClick = true;
            this._contextMenuPollingToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this._contextMenuPollingToolStripMenuItem.Name = "_contextMenuPollingToolStripMenuItem";
            resources.ApplyResources(this._contextMenuPollingToolStripMenuItem, "_contextMenuPollingToolStripMenuItem");
            // 
            // _contextMenuFirmwareUpdateSingleGateway
            // 
            this._contextMenuFirmwareUpdateSingleGateway.Image = ResUI.firmware;
            this._contextMenuFirmwareUpdateSingleGateway.Name = "_contextMenuFirmwareUpdateSingleGateway";
            resources.ApplyResources(this._contextMenuFirmwareUpdateSingleGateway, "_contextMenuFirmwareUpdateSingleGateway");
            // 
            // _contextMenuFirmwareUpdateSingleLock
            // 
            this._contextMenuFirmwareUpdateSingleLock.Image = ResUI.firmware;
            this._contextMenuFirmwareUpdateSingleLock.Name = "_contextMenuFirmwareUpdateSingleLock";
            resources.ApplyResources(this._contextMenuFirmwareUpdateSingleLock, "_contextMenuFirmwareUpdateSingleLock");
            // 
            // _contextMenuFirmwareUpdateLockCollection
            // 
            this._contextMenuFirmwareUpdateLockCollection.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._contextMenuFirmwareUpdateOfflineLockCollection,
            this._contextMenuFirmwareUpdateOnlineLockCollection});
            this._contextMenuFirmwareUpdateLockCollection.Image = ResUI.firmware;
            this._contextMenuFirmwareUpdateLockCollection.Name = "_contextMenuFirmwareUpdateLockCollection";
            resources.ApplyResources(this._contextMenuFirmwareUpdateLockCollection, "_contextMenuFirmwareUpdateLockCollection");
            // 
            // _contextMenuFirmwareUpdateOfflineLockCollection
            // 
            this._contextMenuFirmwareUpdateOfflineLockCollection.Name = "_contextMenuFirmwareUpdateOfflineLockCollection";
            resources.ApplyResources(this._contextMenuFirmwareUpdateOfflineLockCollection, "_contextMenuFirmwareUpdateOfflineLockCollection");
            // 
            // _contextMenuFirmwareUpdateOnlineLockCollection
            // 
            this._contextMenuFirmwareUpdateOnlineLockCollection.Name = "_contextMenuFirmwareUpdateOnlineLockCollection";
            resources.ApplyResources(this._contextMenuFirmwareUpdateOnlineLockCollection, "_contextMenuFirmwareUpdateOnlineLockCollection");
            // 
            // _contextMenuLink
            // 
            this._contextMenuLink.Name = "_contextMenuLink";
            resources.ApplyResources(this._contextMenuLink, "_contextMenuLink");
            // 
            // _contextMenuUnlinkOnlineDoors
            // 
            this._contextMenuUnlinkOnlineDoors.Name = "_contextMenuUnlinkOnlineDoors";
            resources.ApplyResources(this._contextMenuUnlinkOnlineDoors, "_contextMenuUnlinkOnlineDoors");
            // 
            // _contextMenuDiagnostics
            // 
            this._contextMenuDiagnostics.Name = "_contextMenuDiagnostics";
            resources.ApplyResources(this._contextMenuDiagnostics, "_contextMenuDiagnostics");
            // 
            // toolStrip
            // 
            this.toolStrip.BackColor = System.Drawing.SystemColors.Control;
            this.toolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonAdd,
            this.toolStripButtonEdit,
            this.toolStripButtonDelete,
            this.toolStripButtonDownload,
            this.toolStripButtonFirmware,
            this.toolStripButtonDeleteDoorElevator,
            this.toolStripButtonRefresh});
            resources.ApplyResources(this.toolStrip, "toolStrip");
            this.toolStrip.Name = "toolStrip";
            this.toolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
            this.toolStrip.Tag = "";
            // 
            // toolStripButtonAdd
            // 
            this.toolStripButtonAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButtonAdd, "toolStripButtonAdd");
            this.toolStripButtonAdd.Name = "toolStripButtonAdd";
            // 
            // toolStripButtonEdit
            // 
            this.toolStripButtonEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButtonEdit, "toolStripButtonEdit");
            this.toolStripButtonEdit.Name = "toolStripButtonEdit";
            // 
            // toolStripButtonDelete
            // 
            this.toolStripButtonDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButtonDelete, "toolStripButtonDelete");
            this.toolStripButtonDelete.Name = "toolStripButtonDelete";
            // 
            // toolStripButtonDownload
            // 
            this.toolStripButtonDownload.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButtonDownload, "toolStripButtonDownload");
            this.toolStripButtonDownload.Name = "toolStripButtonDownload";
            // 
            // toolStripButtonFirmware
            // 
            this.toolStripButtonFirmware.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButtonFirmware, "toolStripButtonFirmware");
            this.toolStripButtonFirmware.Name = "toolStripButtonFirmware";
            // 
            // toolStripButtonDeleteDoorElevator
            // 
            this.toolStripButtonDeleteDoorElevator.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButtonDeleteDoorElevator, "toolStripButtonDeleteDoorElevator");
            this.toolStripButtonDeleteDoorElevator.Name = "toolStripButtonDeleteDoorElevator";
            // 
            // toolStripButtonRefresh
            // 
            this.toolStripButtonRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButtonRefresh, "toolStripButtonRefresh");
            this.toolStripButtonRefresh.Name = "toolStripButtonRefresh";
            // 
            // menuStrip1
            // 
            this.menuStrip1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(59)))), ((int)(((byte)(59)))), ((int)(((byte)(59)))));
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.configureToolStripMenuItem,
            this.settingsToolStripMenuItem,
            this.viewToolStripMenuItem});
            resources.ApplyResources(this.menuStrip1, "menuStrip1");
            this.menuStrip1.Name = "menuStrip1";
            this.menuStrip1.Tag = "9999";
            // 
            // configureToolStripMenuItem
            // 
            this.configureToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.addToolStripMenuItem,
            this.editToolStripMenuItem,
            this.deleteToolStripMenuItem,
            this.downloadToolStripMenuItem,
            this.refreshToolStripMenuItem,
            this.firmwareToolStripMenuItem,
            this._toolStripMenuItemLink,
            this._toolStripMenuItemLinkUnlinkDoors});
            this.configureToolStripMenuItem.ForeColor = System.Drawing.Color.White;
            this.configureToolStripMenuItem.MergeAction = System.Windows.Forms.MergeAction.Insert;
            this.configureToolStripMenuItem.MergeIndex = 2;
            this.configureToolStripMenuItem.Name = "configureToolStripMenuItem";
            resources.ApplyResources(this.configureToolStripMenuItem, "configureToolStripMenuItem");
            this.configureToolStripMenuItem.Tag = "9999";
            // 
            // addToolStripMenuItem
            // 
            this.addToolStripMenuItem.Name = "addToolStripMenuItem";
            resources.ApplyResources(this.addToolStripMenuItem, "addToolStripMenuItem");
            // 
            // editToolStripMenuItem
            // 
            this.editToolStripMenuItem.Name = "editToolStripMenuItem";
            resources.ApplyResources(this.editToolStripMenuItem, "editToolStripMenuItem");
            // 
            // deleteToolStripMenuItem
            // 
            this.deleteToolStripMenuItem.Name = "deleteToolStripMenuItem";
            resources.ApplyResources(this.deleteToolStripMenuItem, "deleteToolStripMenuItem");
            // 
            // downloadToolStripMenuItem
            // 
            this.downloadToolStripMenuItem.Name = "downloadToolStripMenuItem";
            resources.ApplyResources(this.downloadToolStripMenuItem, "downloadToolStripMenuItem");
            // 
            // refreshToolStripMenuItem
            // 
            this.refreshToolStripMenuItem.Name = "refreshToolStripMenuItem";
            resources.ApplyResources(this.refreshToolStripMenuItem, "refreshToolStripMenuItem");
            // 
            // firmwareToolStripMenuItem
            // 
            this.firmwareToolStripMenuItem.Name = "firmwareToolStripMenuItem";
            resources.ApplyResources(this.firmwareToolStripMenuItem, "firmwareToolStripMenuItem");
            // 
            // _toolStripMenuItemLink
            // 
            this._toolStripMenuItemLink.Name = "_toolStripMenuItemLink";
            resources.ApplyResources(this._toolStripMenuItemLink, "_toolStripMenuItemLink");
            // 
            // _toolStripMenuItemLinkUnlinkDoors
            // 
            this._toolStripMenuItemLinkUnlinkDoors.Name = "_toolStripMenuItemLinkUnlinkDoors";
            resources.ApplyResources(this._toolStripMenuItemLinkUnlinkDoors, "_toolStripMenuItemLinkUnlinkDoors");
            // 
            // settingsToolStripMenuItem
            // 
            this.settingsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.iconMappingsToolStripMenuItem});
            this.settingsToolStripMenuItem.ForeColor = System.Drawing.Color.White;
            this.settingsToolStripMenuItem.MergeAction = System.Windows.Forms.MergeAction.Insert;
            this.settingsToolStripMenuItem.MergeIndex = 3;
            this.settingsToolStripMenuItem.Name = "settingsToolStripMenuItem";
            resources.ApplyResources(this.settingsToolStripMenuItem, "settingsToolStripMenuItem");
            this.settingsToolStripMenuItem.Tag = "9999";
            // 
            // iconMappingsToolStripMenuItem
            // 
            this.iconMappingsToolStripMenuItem.Name = "iconMappingsToolStripMenuItem";
            resources.ApplyResources(this.iconMappingsToolStripMenuItem, "iconMappingsToolStripMenuItem");
            // 
            // viewToolStripMenuItem
            // 
            this.viewToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.iconsToolStripMenuItem,
            this.listToolStripMenuItem,
            this.detailsToolStripMenuItem});
            this.viewToolStripMenuItem.ForeColor = System.Drawing.Color.White;
            this.viewToolStripMenuItem.MergeAction = System.Windows.Forms.MergeAction.Insert;
            this.viewToolStripMenuItem.MergeIndex = 4;
            this.viewToolStripMenuItem.Name = "viewToolStripMenuItem";
            resources.ApplyResources(this.viewToolStripMenuItem, "viewToolStripMenuItem");
            this.viewToolStripMenuItem.Tag = "9999";
            // 
            // iconsToolStripMenuItem
            // 
            this.iconsToolStripMenuItem.Name = "iconsToolStripMenuItem";
            resources.ApplyResources(this.iconsToolStripMenuItem, "iconsToolStripMenuItem");
            // 
            // listToolStripMenuItem
            // 
            this.listToolStripMenuItem.Name = "listToolStripMenuItem";
            resources.ApplyResources(this.listToolStripMenuItem, "listToolStripMenuItem");
            // 
            // detailsToolStripMenuItem
            // 
            this.detailsToolStripMenuItem.Name = "detailsToolStripMenuItem";
            resources.ApplyResources(this.detailsToolStripMenuItem, "detailsToolStripMenuItem");
            // 
            // ConfigHW
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.toolStrip);
            this.Controls.Add(this.menuStrip1);
            this._helpProvider.SetHelpKeyword(this, ((string)(resources.GetObject("$this.HelpKeyword"))));
            this._helpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.MainMenuStrip = this.menuStrip1;
            this.Name = "ConfigHW";
            this._helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ConfigHW_KeyPress);
            this.Controls.SetChildIndex(this.menuStrip1, 0);
            this.Controls.SetChildIndex(this.toolStrip, 0);
            this.Controls.SetChildIndex(this._splitContainer, 0);
            this._splitContainer.Panel1.ResumeLayout(false);
            this._splitContainer.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._splitContainer)).EndInit();
            this._splitContainer.ResumeLayout(false);
            this._tabControlMain.ResumeLayout(false);
            this._tabPageHardware.ResumeLayout(false);
            this._tabPageAssets.ResumeLayout(false);
            this._tabPageGlobals.ResumeLayout(false);
            this._tabPageDevices.ResumeLayout(false);
            this._tabPageNdeHardware.ResumeLayout(false);
            this._contextMenuStrip.ResumeLayout(false);
            this.toolStrip.ResumeLayout(false);
            this.toolStrip.PerformLayout();
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        #region Collections of the trees

        /// <summary>The asset collection (time zones, holidays, maps...) of the hardware tree.</summary>
        public AssetCollection AssetCollection
        {
            // Finds the first link node under the hardware tree's roots with the AssetCollection
            // type name, creates its collection when missing, and returns null when none is found.
            get { return GetCollection(FindTreeLinkNode(_treeViewHardware, typeof(AssetCollection))) as AssetCollection; }
        }

        /// <summary>The ENGAGE holidays of the NDE hardware tree; null when the user may not view them.</summary>
        public LinkNode NdeHolidayCollection
        {
            // Returns the NDE holiday link node with its collection created, or null when the NDE
            // tree holds no such node.
            get { return WithCollection(FindTreeLinkNode(_treeViewNdeHardware, typeof(NdeHolidayCollection))); }
        }

        /// <summary>The ENGAGE time zones of the NDE hardware tree; null when the user may not view them.</summary>
        public LinkNode NdeTimeZoneCollection
        {
            // Same as NdeHolidayCollection, for NDE time zones.
            get { return WithCollection(FindTreeLinkNode(_treeViewNdeHardware, typeof(NdeTimeZoneCollection))); }
        }

        /// <summary>Reads the hardware tree again, so a new time zone or map is in the asset collection.</summary>
        public void RefreshAssetCollection()
        {
            // Rebuilds the hardware tree so later AssetCollection reads see new objects.
            ReloadHardwareTreeView(false);
        }

        /// <summary>Reads the NDE hardware tree again, with its holidays and time zones.</summary>
        public void RefreshNdeHardwareCollections()
        {
            // Rebuilds the NDE tree so later NdeHolidayCollection and NdeTimeZoneCollection reads
            // see new objects.
            ReloadNdeHardwareTreeView(false);
        }

        private static LinkNode FindTreeLinkNode(TreeView tree, Type collectionType)
        {
            // Starts from the link node tags of the tree's root nodes and flattens their link
            // trees, so it searches links, including ones not shown as tree nodes, and returns the
            // first match.
            return tree.Nodes.Cast<TreeNode>().Select(node => node.Tag).OfType<LinkNode>()
                .SelectMany(LinkNodeManager.Flatten)
                .FirstOrDefault(node => node.UiId == collectionType.FullName);
        }

        private static AccessBOCollection GetCollection(LinkNode linkNode)
        {
            // Creates the collection on first use and caches it on the link node; null input
            // returns null.
            if (linkNode != null && linkNode.AccessCollectionLink == null)
            {
                linkNode.AccessCollectionLink = LinkNodeManager.CreateAccessCollection(linkNode);
            }
            return linkNode?.AccessCollectionLink;
        }

        private static LinkNode WithCollection(LinkNode linkNode)
        {
            // Ensures the collection exists and returns the link node itself, for callers that
            // want the node.
            GetCollection(linkNode);
            return linkNode;
        }

        #endregion
    }
}
