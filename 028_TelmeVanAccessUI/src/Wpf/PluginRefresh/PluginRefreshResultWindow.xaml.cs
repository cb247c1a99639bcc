/*
 * Lists the devices passed in for deletion and lets the user choose among them through each row's
 * IsSelected flag. SelectedItems reads those flags on every access and returns the chosen items in
 * list order. Each row's ShowDetail opens a modal PluginRefreshDetails for that device; it
 * receives this window's trigger collection, wizard delegate and delete delegate, and is owned by
 * the given native window handle. The OK and Cancel buttons close the window with true or false.
 */
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Collections.Global;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Common.Security;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Interop;

namespace TelmeVan.AccessUI.Wpf.PluginRefresh
{
    /// <summary>
    /// Interaction logic for PluginRefreshResultWindow.xaml
    /// </summary>
    public partial class PluginRefreshResultWindow : Window
    {
        /// <summary>
        /// Gets a collection of plugin device view model.
        /// </summary>
        public ObservableCollection<PluginDeviceViewModel> PluginDevices { get; set; }

        /// <summary>
        /// Gets a selected items.
        /// </summary>
        public List<AccessBO> SelectedItems
        {
            get
            {
                // Computed on each read. For example, with three devices where only the second has
                // IsSelected set, the result holds just that device's item.
                List<AccessBO> selectedItems = PluginDevices.Where(p => p.IsSelected).Select(p1 => p1.Item).ToList();
                return selectedItems;
            }
        }

        private Func<AccessBO, System.Windows.Forms.DialogResult> _runWizardFunc;
        private Action<object, object> _deleteItemAction;
        /// <summary>
        /// Native handle that owns each details dialog opened from this window.
        /// </summary>
        private IntPtr _ownerHandle;
        private GlobalTriggerCollection _globalTriggerCollection;
        private List<AccessBO> _devicesForDelete;

        /// <summary>
        /// Creates an instance of the <see cref="PluginRefreshResultWindow"/> class.
        /// </summary>
        /// <param name="devicesForDelete"></param>
        /// <param name="globalTriggerCollection"></param>
        /// <param name="ownerHandle"></param>
        /// <param name="runWizardFunc"></param>
        /// <param name="deleteItemAction"></param>
        public PluginRefreshResultWindow(List<AccessBO> devicesForDelete,
            GlobalTriggerCollection globalTriggerCollection,
            IntPtr ownerHandle,
            Func<AccessBO, System.Windows.Forms.DialogResult> runWizardFunc,
            Action<object, object> deleteItemAction)
        {
            _globalTriggerCollection = globalTriggerCollection;
            _ownerHandle = ownerHandle;
            _runWizardFunc = runWizardFunc;
            _deleteItemAction = deleteItemAction;
            _devicesForDelete = devicesForDelete;
            // Devices are loaded before InitializeComponent so bindings find the collection
            // filled. They are loaded only once, so changes made in a details window do not
            // rebuild this list.
            LoadPluginDevices();

            InitializeComponent();

            Guid userID = ((IDIdentity)Thread.CurrentPrincipal.Identity).UserId;
        }

        /// <summary>
        /// Load plugin devices from plugin device data model.
        /// </summary>
        private void LoadPluginDevices()
        {
            PluginDevices = new ObservableCollection<PluginDeviceViewModel>();

            foreach (var device in _devicesForDelete)
            {
                PluginDeviceViewModel pluginDeviceViewModel = new PluginDeviceViewModel(device);
                // Only ShowDetail is handled here; deletion is done from the details window.
                pluginDeviceViewModel.ShowDetail += new EventHandler(deviceViewModel_ShowDetail);
                PluginDevices.Add(pluginDeviceViewModel);
            }
        }

        #region events handlers

        /// <summary>
        /// Handles show detail event of plugin device view model.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void deviceViewModel_ShowDetail(object sender, EventArgs e)
        {
            var pluginDeviceViewModel = sender as PluginDeviceViewModel;
            bool? result = null;

            // The using block disposes the details window after ShowDialog returns, which releases
            // its references to the delegates and the trigger collection.
            using (TelmeVan.AccessUI.Wpf.PluginRefresh.PluginRefreshDetails pluginRefreshDetails =
                new TelmeVan.AccessUI.Wpf.PluginRefresh.PluginRefreshDetails(
                    pluginDeviceViewModel.Item,
                    _globalTriggerCollection,
                    _runWizardFunc,
                    _deleteItemAction))
            {
                // Setting Owner through WindowInteropHelper makes the native owner window the
                // parent of the WPF dialog, so the dialog stays above it.
                var windowHelper = new System.Windows.Interop.WindowInteropHelper(pluginRefreshDetails) { Owner = _ownerHandle };
                // Centred on the screen rather than on its owner.
                pluginRefreshDetails.WindowStartupLocation = WindowStartupLocation.CenterScreen;
                pluginRefreshDetails.BringIntoView();
                pluginRefreshDetails.ShowInTaskbar = true;
                // Blocks until the details window closes.
                result = pluginRefreshDetails.ShowDialog();
            }
        }
        #endregion

        #region ui event handlers
        private void _buttonOk_Click(object sender, RoutedEventArgs e)
        {
            // OK returns true from ShowDialog; Cancel below returns false.
            System.Windows.Window.GetWindow(this).DialogResult = true;
            System.Windows.Window.GetWindow(this).Close();
        }

        private void _buttonCancel_Click(object sender, RoutedEventArgs e)
        {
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
            // The selection is cleared on every change, the same as in the details window.
            var listView = sender as System.Windows.Controls.ListView;
            if (listView != null)
            {
                listView.SelectedItems.Clear();
            }
        }
        #endregion
    }
}
