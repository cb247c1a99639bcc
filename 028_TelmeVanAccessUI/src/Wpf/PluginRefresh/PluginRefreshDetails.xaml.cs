/*
 * Modal window listing the trigger actions tied to one device, where each row can open a
 * configuration wizard or delete its action. The caller supplies both operations as delegates and
 * also passes in the global trigger collection used to find the actions. GetActions selects
 * GlobalAction records whose namespace matches the device and whose Argument2 equals the device's
 * Node_ID, then returns the matching objects from the trigger-action tree nodes. After a delete,
 * or after a wizard that returns OK or Yes, LoadItems builds a new collection and PropertyChanged
 * tells the view to rebind it.
 */
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Collections.Global;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Premisys;
using TelmeVan.Wpf.Common;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Forms;
using TriggerAction = TelmeVan.AccessUI.Objects.Global.TriggerAction;
using TriggerActionCollection = TelmeVan.AccessUI.Collections.Global.TriggerActionCollection;

namespace TelmeVan.AccessUI.Wpf.PluginRefresh
{
    /// <summary>
    /// Interaction logic for PluginRefreshDetails.xaml
    /// </summary>
    public partial class PluginRefreshDetails : Window, IDisposable, INotifyPropertyChanged
    {
        /// <summary>
        /// Gets a collection of plugin devices.
        /// </summary>
        public ObservableCollection<PluginDeviceViewModel> PluginDevices { get; set; }

        /// <summary>
        /// Plugin refresh details message.
        /// </summary>
        public string TextMessage { get; private set; }

        /// <summary>
        /// Runs the configuration wizard for one item; its result decides whether the list is
        /// reloaded.
        /// </summary>
        private Func<AccessBO, DialogResult> _runWizardFunc;
        /// <summary>
        /// Deletes an item; it is called with the item's Link and null.
        /// </summary>
        private Action<object, object> _deleteItemAction;
        private GlobalTriggerCollection _globalTriggerCollection;
        private AccessBO _device;

        /// <summary>
        /// Creates an instance of the <see cref="PluginRefreshDetails"/> class.
        /// </summary>
        /// <param name="device">Object representing a predefined device</param>
        /// <param name="globalTriggerCollection">TriggerAction collection.</param>
        /// <param name="runWizardFunc">A func that will run the plugin device configuration wizard.</param>
        /// <param name="deleteItemAction">An action that will be used to delete the item.</param>
        public PluginRefreshDetails(
            AccessBO device,
            GlobalTriggerCollection globalTriggerCollection,
            Func<AccessBO, DialogResult> runWizardFunc,
            Action<object, object> deleteItemAction)
        {
            _globalTriggerCollection = globalTriggerCollection;
            _runWizardFunc = runWizardFunc;
            _deleteItemAction = deleteItemAction;

            _device = device;
            // TextMessage raises no change notice, so it must be set before InitializeComponent
            // creates the bindings that read it.
            TextMessage = String.Format(ResUI.PluginRefreshDetails_Top_Msg, device.Name);
            // Items are loaded before InitializeComponent so the first binding already finds
            // PluginDevices filled.
            LoadItems();
            InitializeComponent();
        }

        #region PluginDeviceViewModel event handlers
        private void pluginDeviceViewModel_DeleteItem(object sender, EventArgs e)
        {
            // The sender is the row view model that raised DeleteItem.
            var viewModel = sender as PluginDeviceViewModel;
            //remove TriggerAction item
            _deleteItemAction.Invoke(viewModel.Item.Link, null);
            // The whole list is rebuilt after the delete. Each rebuild creates a new collection
            // instance, so the PropertyChanged notice is what makes the view pick it up.
            LoadItems();
            OnPropertyChanged("PluginDevices");
        }

        private void pluginDeviceViewModel_ShowDetail(object sender, EventArgs e)
        {
            var viewModel = sender as PluginDeviceViewModel;
            // The list is reloaded only on OK or Yes; any other result leaves it as it was.
            var result = _runWizardFunc.Invoke(viewModel.Item);
            if (result == System.Windows.Forms.DialogResult.OK ||
                result == System.Windows.Forms.DialogResult.Yes)
            {
                LoadItems();
                OnPropertyChanged("PluginDevices");
            }
        }
        #endregion

        #region ui event handlers
        private void _buttonCancel_Click(object sender, RoutedEventArgs e)
        {
            // Cancel returns false from ShowDialog.
            System.Windows.Window.GetWindow(this).DialogResult = false;
            System.Windows.Window.GetWindow(this).Close();
        }

        /// <summary>
        /// Clear selected items.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ListView_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            // The selection is cleared on every change, so rows never stay selected; row actions
            // work through their commands instead.
            var listView = sender as System.Windows.Controls.ListView;
            if (listView != null)
            {
                listView.SelectedItems.Clear();
            }
        }

        #endregion

        #region helper methods
        /// <summary>
        /// Load items.
        /// </summary>
        private void LoadItems()
        {
            // Holds the device's actions before each one is wrapped in a view model.
            List<AccessBO> globalActions = new List<AccessBO>();

            // A fresh collection on each load; the old view models and their handler subscriptions
            // are dropped with the old collection.
            PluginDevices = new ObservableCollection<PluginDeviceViewModel>();

            var actions = GetActions(_device);
            globalActions.AddRange(actions);
            //Fill model.
            foreach (var deviceItem in globalActions)
            {
                PluginDeviceViewModel pluginDeviceViewModel = new PluginDeviceViewModel(deviceItem);
                pluginDeviceViewModel.ShowDetail += new EventHandler(pluginDeviceViewModel_ShowDetail);
                pluginDeviceViewModel.DeleteItem += new EventHandler(pluginDeviceViewModel_DeleteItem);
                PluginDevices.Add(pluginDeviceViewModel);
            }
        }

        /// <summary>
        /// Get a list of TriggerAction-s that are related to plugin devices.
        /// </summary>
        /// <param name="device">A pre defined device.</param>
        /// <returns>List of TriggerAction-s.</returns>
        private List<AccessBO> GetActions(AccessBO device)
        {
            List<AccessBO> filteredActions = new List<AccessBO>();
            // For example, a device with NameSpaceID 5 and Node_ID 42 matches only actions with
            // Namespace_ID 5 and Argument2 42. Each match is wrapped in a TriggerAction built from
            // its id, which is used here only for its Node_ID.
            var actions = GlobalAction.Enumerate().Where(a => a.Namespace_ID == device.NameSpaceID && a.Argument2 == device.Node_ID).ToList();
            List<AccessBO> actionValues = actions.Select(a => new TriggerAction(a.GlobalAction_ID)).ToList<AccessBO>();

            var globalLinkNode = _globalTriggerCollection.Link;
            // Finds the TriggerActionCollection child node under the global trigger link.
            var childNodesCollectionFromChildren = LinkNodeManager.GetLinkNodeCollectionFromChildren<TriggerActionCollection>(globalLinkNode);
            if (childNodesCollectionFromChildren.AccessCollectionLink == null)
            {
                // The collection object is created on first use and stored on the node.
                childNodesCollectionFromChildren.AccessCollectionLink = LinkNodeManager.CreateAccessCollection(childNodesCollectionFromChildren);
            }
            // With no child nodes the result is an empty list.
            if (childNodesCollectionFromChildren.Children.Count > 0)
            {
                foreach (var actionLinkNode in childNodesCollectionFromChildren.Children)
                {
                    // Keeps a node when its Id equals some action's Node_ID. The results follow
                    // tree order and are the tree's own objects rather than the TriggerActions
                    // built above. For example, nodes 7, 9 and 12 with actions 12 and 7 give the
                    // objects for 7 and then 12.
                    if (actionValues.Any(a => a.Node_ID == actionLinkNode.Id))
                    {
                        if (actionLinkNode.AccessObjectLink == null)
                        {
                            // The object is created on first use and stored on the node, so later
                            // loads return the same instance.
                            actionLinkNode.AccessObjectLink = LinkNodeManager.CreateAccessObject(actionLinkNode);
                        }
                        filteredActions.Add(actionLinkNode.AccessObjectLink);
                    }
                }
            }
            return filteredActions;
        }
        #endregion

        #region IDisposable methods
        /// <summary>
        /// Dispose resources.
        /// </summary>
        public void Dispose()
        {
            // Drops the wizard delegate and trigger collection; the result window calls this
            // through its using block once ShowDialog returns.
            _runWizardFunc = null;
            _globalTriggerCollection = null;
        }
        #endregion
        #region INotifyPropertyChanged methods
        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Localizable(false) marks the property name as a string that is not to be translated.
        /// </summary>
        public virtual void OnPropertyChanged([Localizable(false)] String propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
        #endregion
    }
}
