/*
 * Shows the items that still depend on the items being deleted, and closes with DialogResult true
 * on OK or false on close. The constructor wraps the deleted items in a DeleteTimeZoneMainModel
 * and a RelatedItemsViewModel, subscribes to its events, then builds the view and binds it. When a
 * row's Configure is raised, a door is looked up in the hardware tree of the open ConfigHW form
 * and its properties dialog is shown; any other item is looked up among the trigger-action nodes
 * and opened in that form's wizard. After an OK or Yes result the row is validated again, which
 * updates its valid/invalid images.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Wpf.DoorTimeZone.ViewModels;
using System.Windows.Interop;

namespace TelmeVan.AccessUI.Wpf.DeleteTimeZone
{
    public partial class DeleteTimeZoneDialog : Window, IDisposable, System.Windows.Forms.IWin32Window
    {
        /// <summary>
        /// Native window handle, cached on the first Handle read that returns a nonzero value.
        /// </summary>
        private IntPtr _handle = IntPtr.Zero;
        RelatedItemsViewModel _viewModel;
        /// <summary>
        /// Cached ConfigHW form, found on the first read of HardwareConfigWindow.
        /// </summary>
        private ConfigHW hardwareConfigWindow;

        /// <summary>
        /// Initializes a new instance of the <see cref="DeleteTimeZoneDialog"/> class.
        /// </summary>
        /// <param name="deletedItems">Items that will be deleted.</param>
        public DeleteTimeZoneDialog(List<AccessBO> deletedItems)
        {
            // The view model constructor reloads the related items from the model, so
            // RelatedItemsCount is usable as soon as this constructor returns.
            _viewModel = new RelatedItemsViewModel(new Models.DeleteTimeZoneMainModel(deletedItems));
            _viewModel.Close += ViewModel_Close;
            _viewModel.OkEvent += ViewModel_OkEvent;
            _viewModel.ConfigureRelatedItem += ViewModel_ConfigureRelatedItem;

            // _relatedItemsView is created by InitializeComponent, so its DataContext can only be
            // set after this call.
            InitializeComponent();
            _relatedItemsView.DataContext = _viewModel;
        }

        /// <summary>
        /// Gets count of the related items.
        /// </summary>
        public int RelatedItemsCount
        {
            get
            {
                return _viewModel.RelatedItemsCount;
            }
        }

        /// <summary>
        /// Gets reference to hardware config window.
        /// </summary>
        public ConfigHW HardwareConfigWindow
        {
            get
            {
                if (hardwareConfigWindow == null)
                {
                    // Takes the first ConfigHW among the open WinForms forms; if none is open the
                    // field stays null and the search runs again on the next read.
                    hardwareConfigWindow = System.Windows.Forms.Application.OpenForms.OfType<ConfigHW>().FirstOrDefault();
                }
                return hardwareConfigWindow;
            }
        }

        private List<Door> _doors;
        /// <summary>
        /// Gets list of doors.
        /// </summary>
        public List<Door> Doors
        {
            get
            {
                if (_doors == null)
                {
                    // The hardware tree is built only when SiteLinkNode has not been created yet.
                    if (HardwareConfigWindow.SiteLinkNode == null)
                    {
                        HardwareConfigWindow.LoadHardwareTreeView(false);
                    }
                    // The door list is built once and cached, so later changes to the hardware
                    // tree are not seen by this dialog.
                    _doors = new List<Door>();
                    FindDoors(HardwareConfigWindow.Sites, _doors);
                }
                return _doors;
            }
        }

        /// <summary>
        /// Finds doors on hardware connection tree.
        /// </summary>
        /// <param name="linkNode"></param>
        /// <param name="foundDoors"></param>
        private static void FindDoors(LinkNode linkNode, List<Door> foundDoors)
        {
            // Depth-first walk: a DoorCollection node contributes its doors and is not searched
            // further, and any other node recurses into its children, so doors come out in tree
            // order.
            if (linkNode != null)
            {
                if (linkNode.NamespaceId == NameSpaceIdEnum.DoorCollection)
                {
                    if (linkNode.AccessCollectionLink == null)
                    {
                        // The collection is created on first use and stored on the node, so later
                        // walks reuse it.
                        linkNode.AccessCollectionLink = LinkNodeManager.CreateAccessCollection(linkNode);
                    }
                    var foundObjects = linkNode.AccessCollectionLink as DoorCollection;
                    foreach (var item in foundObjects)
                    {
                        foundDoors.Add(item as Door);
                    }
                }
                else
                {
                    foreach (var item in linkNode.Children)
                    {
                        FindDoors(item, foundDoors);
                    }
                }
            }
        }

        private void ViewModel_OkEvent(object sender, EventArgs e)
        {
            // Setting DialogResult only works on a window opened with ShowDialog; true is what
            // that call returns to the caller.
            Window.GetWindow(this).DialogResult = true;
            Window.GetWindow(this).Close();
        }

        private void ViewModel_Close(object sender, EventArgs e)
        {
            Window.GetWindow(this).DialogResult = false;
            Window.GetWindow(this).Close();
        }

        /// <summary>
        /// Configures related item.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ViewModel_ConfigureRelatedItem(object sender, EventArgs e)
        {
            // Starts as Cancel, so if no matching door is found, the item is not validated again.
            System.Windows.Forms.DialogResult result = System.Windows.Forms.DialogResult.Cancel;
            var relatedItem = (sender as DoorTimeZone.ViewModels.RelatedItemViewModel).RelatedItem;
            if (relatedItem is Door)
            {
                // The door is matched by Node_ID against the hardware tree's own Door instances,
                // and that instance is the one whose dialog is opened.
                Door door = Doors.FirstOrDefault(d => d.Node_ID == relatedItem.Node_ID);
                if (door != null)
                {
                    var imagelist = HardwareConfigWindow.MasterLargeImageList;
                    result = door.PropertiesDialogDoorTabSelected(imagelist);
                }
            }
            else
            {
                // The globals tree is loaded on demand, before Triggers is read.
                if (HardwareConfigWindow.GlobalLinkNodes == null)
                {
                    HardwareConfigWindow.LoadGlobalsTreeView(false);
                }
                // The first child of Triggers is used as the trigger-action collection; its
                // collection object is created and stored before its children are searched.
                var triggerActionLinkNode = HardwareConfigWindow.Triggers.Children[0];
                if (triggerActionLinkNode.AccessCollectionLink == null)
                {
                    triggerActionLinkNode.AccessCollectionLink = LinkNodeManager.CreateAccessCollection(triggerActionLinkNode);
                }
                // The trigger-action node is matched by its Id against the related item's Node_ID.
                var node = triggerActionLinkNode.Children.FirstOrDefault(t => t.Id == relatedItem.Node_ID);
                if (node.AccessObjectLink == null)
                {
                    node.AccessObjectLink = LinkNodeManager.CreateAccessObject(node);
                }
                result = HardwareConfigWindow.RunWizard(node.AccessObjectLink);
            }
            // Only OK or Yes counts as a change; Validate reruns the model check and raises change
            // notices for both image properties, and the OK button is enabled only when every item
            // is valid.
            if (result == System.Windows.Forms.DialogResult.OK || result == System.Windows.Forms.DialogResult.Yes)
            {
                (sender as DoorTimeZone.ViewModels.RelatedItemViewModel).Validate();
            }
        }

        /// <summary>
        /// Disposes resources.
        /// </summary>
        public void Dispose()
        {
            // Only drops the view model reference; the window itself is not closed here.
            _viewModel = null;
        }

        /// <summary>
        /// Gets a handle for the window.
        /// </summary>
        public IntPtr Handle
        {
            get
            {
                // WindowInteropHelper.Handle is zero until the window's native handle exists, so a
                // read before the window is shown returns zero and tries again on the next read.
                // The handle is exposed through WinForms IWin32Window.
                if (_handle == IntPtr.Zero)
                {
                    _handle = new WindowInteropHelper(this).Handle;
                }
                return _handle;
            }
        }
    }
}
