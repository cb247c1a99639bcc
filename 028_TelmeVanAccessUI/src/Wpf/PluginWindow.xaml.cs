/*
 * Edits one plugin device: its name, description, the configuration element supplied by the
 * plugin, security permissions for security administrators, and links to points when the
 * controller allows them. The constructor decides whose points may be listed and loads them, and
 * Loaded fills the title, permissions, text boxes and configuration host. OK runs a fixed chain:
 * data-changed check, validation, reading the configuration back from the plugin manager, a
 * duplicate check, a refresh warning, saving security, link confirmation and update, and finally
 * writing the plugin. The Closing handler disposes the device on every close, whichever button
 * closed the window.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Xml.Linq;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.Wpf.ViewModels;
using TelmeVan.Common;
using TelmeVan.Common.Security;
using TelmeVan.PluginManager;

namespace TelmeVan.AccessUI.Wpf
{
    /// <summary>
    /// Interaction logic for PluginWindow.xaml
    /// </summary>
    public partial class PluginWindow : Window
    {
        /// <summary>
        /// The device being edited; its Name, Description and Configuration change only when OK
        /// gets through every check.
        /// </summary>
        private Plugin _plugin;
        private Dictionary<short, XDocument> _mapping;
        /// <summary>
        /// Built by the caller and added to _gridPluginConfiguration in Loaded.
        /// </summary>
        private FrameworkElement _configurationElement;
        /// <summary>
        /// Filled by ReadDeviceConfiguration through ref during OK, so it can be true even when the
        /// user then cancels the refresh warning.
        /// </summary>
        private bool _refreshNeed;
        /// <summary>
        /// Starts empty, so searching and loading work with no points when device links are not
        /// supported.
        /// </summary>
        private List<LinkedPoint> _points = new List<LinkedPoint>();
        public PluginWindow(Plugin plugin, Dictionary<short, XDocument> mapping, FrameworkElement configurationElement)
        {
            _plugin = plugin;
            _mapping = mapping;
            _configurationElement = configurationElement;
            InitializeComponent();
            Closing += PluginWindow_Closing;
            // The cast assumes the current identity is an IDIdentity; any other identity type
            // throws here.
            Guid? userId = ((IDIdentity)Thread.CurrentPrincipal.Identity).UserId;
            // Security administrators pass null instead of their own id when points are
            // enumerated.
            if (Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator))
                userId = null;
            // Link to Devices Screen
            if (PluginManager.PluginManager.Instance.IsDeviceLinkable(_plugin.Link.UiId)) 
            {
                _tabDeviceLinks.Visibility = Visibility.Visible;
                // Points come from the plugin's namespace and node, and the links tab is only
                // shown when the plugin manager allows linking for this UI id.
                _points = LinkedPoint.EnumerateForPluginDevice(plugin.NameSpaceID, plugin.Node_ID, userId);
                LoadItems();
                return;
            }
            _tabDeviceLinks.Visibility = Visibility.Collapsed;  // Controller does not allow plugin devices links
        }



        /// <summary>
        /// Read by the caller after the dialog closes; it reflects the last configuration read in
        /// OK.
        /// </summary>
        public bool RefreshNeed
        {
            get { return _refreshNeed; }
        }

        /// <summary>
        /// Set when DataChangedDialog reports changed data; the dialog then closes with
        /// DialogResult false and nothing is saved.
        /// </summary>
        public bool ReloadNeed { get; set; }

        public bool HasAddEditPermition
        {
            get
            {
                // Evaluated on every read against the plugin's security mapping, with no caching.
                return GroupSecurity.UserHasObjectPermission(_plugin.MapGroupIdToSecurity, AccessPermissionType.Edit);
            }
        }
        /// <summary>
        /// Validate that a name was entered and that the plugin configuration is valid.
        /// </summary>
        /// <returns>True if valid.</returns>
        private bool IsValid()
        {
            bool valid = true;
            // Whitespace-only names count as empty.
            valid &= _textBoxName.Text.Trim() != string.Empty;
            if (!valid)
            {
                MessageBox.Show(Access.Common.ResUI.Please_enter_a_name_, Access.Common.ResUI.Validation_Error, MessageBoxButton.OK, MessageBoxImage.Hand);
                // The name is checked first, so the user never sees two messages at once.
                return valid;
            }
            string error = string.Empty;
            // The plugin manager may fill error through ref; if it leaves it empty, the generic
            // invalid-configuration text is shown.
            valid &= PluginManager.PluginManager.Instance.IsDeviceControlConfigurationValid(_plugin.Link.UiId, ref error);
            if (!valid)
            {
                if (string.IsNullOrEmpty(error))
                {
                    error = Access.Common.ResUI.The_configuration_is_invalid_;
                }
                MessageBox.Show(error, Access.Common.ResUI.Validation_Error, MessageBoxButton.OK, MessageBoxImage.Hand);
            }
            return valid;
        }

        private void LoadItems()
        {
            _lstPoints.Items.Clear();
            // New view models are built on each call, but they wrap the same LinkedPoint objects,
            // so ticks made before a search survive it. OrderBy is stable, so points that share a
            // Namespace_ID keep their list order.
            var orderedSpecializationPoints = _points.OrderBy(s => s.Namespace_ID).ToList();
            foreach (var orderedSpecializationPoint in orderedSpecializationPoints)
            {
                _lstPoints.Items.Add(new LinkedPointViewModel(orderedSpecializationPoint));
            }
        }
        private void LoadItems(string searchText)
        {
            _lstPoints.Items.Clear();

            var orderedSpecializationPoints = _points.OrderBy(s => s.Namespace_ID).ToList();
            // Same ordering as LoadItems, but only points for which LinkedPoint.Match accepts the
            // text are shown.
            foreach (var orderedSpecializationPoint in orderedSpecializationPoints.Where(pt => pt.Match(searchText)))
            {
                _lstPoints.Items.Add(new LinkedPointViewModel(orderedSpecializationPoint));
            }

        }

        private bool UpdateLinks()
        {
            Dictionary<LinkedPoint, Premisys.PluginPointDeviceLink> deletedLinks;
            // The first call passes false; when it returns false, deletedLinks holds the points
            // whose default devices would be overwritten.
            bool includeDeletedLinks = LinkedPoint.UpdateLinkedPoints(_points, _plugin.NameSpaceID, _plugin.Node_ID, false, out deletedLinks);
            if (!includeDeletedLinks)
            {
                string msg = Access.Common.ResUI.Saving_will_overwrite_default_devices_for_the_following_points___;
                string[] pt = deletedLinks.Select(pt0 => pt0.Key.Point_Name).ToArray();
                // The resource is a format string; the point names fill it one per line, for
                // example "Door A\nDoor B".
                msg = string.Format(msg, string.Join("\n", pt));
                MessageBoxResult result = MessageBox.Show(msg, Access.Common.ResUI.Overwrite_Default_Devices, MessageBoxButton.YesNo, MessageBoxImage.Warning);
                // On Yes the update is repeated with true and its result returned. On No, false is
                // returned and OK stops without saving the plugin.
                if (result == MessageBoxResult.Yes)
                {
                    // Update point links and include deleted links
                    includeDeletedLinks = LinkedPoint.UpdateLinkedPoints(_points, _plugin.NameSpaceID, _plugin.Node_ID, true, out deletedLinks);

                }
            }
            return includeDeletedLinks;
        }

        private void PluginWindow_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Runs for OK, Cancel and the title-bar close alike, and uses the link's NamespaceId.
            PluginManager.PluginManager.Instance.DisposeDevice(_plugin.Link.NamespaceId);
        }

        private void PluginWindow_Loaded(object sender, RoutedEventArgs e)
        {
            Title = PluginManager.PluginManager.Instance.GetPluginNameForUiId(_plugin.Link.UiId);
            // Security administrators only; this visibility later decides whether OK saves
            // security.
            if (Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator))
            {
                _tabPermissions.Visibility = Visibility.Visible;
                _permissionsControl.LoadSecurity(_plugin);
            }
            else
            {
                _tabPermissions.Visibility = Visibility.Collapsed;
            }
            _textBoxName.Text = _plugin.Name;
            _textBoxDescription.Text = _plugin.Description;
            _gridPluginConfiguration.Children.Add(_configurationElement);
        }

        private void _buttonOk_Click(object sender, RoutedEventArgs e)
        {
            // Changed data ends the dialog as cancelled before any validation or saving.
            if (_plugin.DataChangedDialog())
            {
                ReloadNeed = true;
                _buttonCancel_Click(sender, e);
                return;
            }

            bool? value = false;
            if (IsValid())
            {
                // The configuration is read from the plugin manager before the duplicate check,
                // and the same xDoc is what gets stored on the plugin.
                XDocument xDoc = PluginManager.PluginManager.Instance.ReadDeviceConfiguration(_plugin.NameSpaceID, ref _refreshNeed);
                if (Exist(xDoc))
                {
                    MessageBox.Show(ResUI.PluginWindow_DeviceAlreadyExistsMsg, ResUI.PluginWindow_DeviceAlreadyExistsTitle, MessageBoxButton.OK, MessageBoxImage.Warning);
                    return;
                }
                MessageBoxResult refreshResult = MessageBoxResult.OK;
                if (_refreshNeed)
                {
                    refreshResult = MessageBox.Show(ResUI.PluginWindow_RefreshNeedWarningMessage,
                        ResUI.PluginWindow_RefreshNeedWarningTitle, MessageBoxButton.OKCancel, MessageBoxImage.Warning);
                }
                // Cancel on the refresh warning ends OK with the window still open.
                if (refreshResult == MessageBoxResult.OK || refreshResult == MessageBoxResult.Yes)
                {
                    if (_tabPermissions.Visibility == Visibility.Visible)
                    {
                        if (_permissionsControl.IsAnySecurityGroupViewDenyAndIsBase)
                        {
                            MessageBoxResult messageBoxResult = MessageBox.Show(Properties.Resources.ApplyViewDenyToChildObjectsMsg, Properties.Resources.ApplyViewDenyToChildObjectsHeader, MessageBoxButton.YesNo, MessageBoxImage.Question);
                            // Answering No stops before any security is saved.
                            if (messageBoxResult == MessageBoxResult.No)
                                return;
                        }

                        // Security is saved here, ahead of the link confirmation and the plugin
                        // update. A later No or a failed link update leaves these permission
                        // changes saved.
                        _permissionsControl.SaveSecurity();

                        if (_permissionsControl.IsViewPermissionModified)
                        {
                            // Clients are told about an access-permission change only when view
                            // permission was modified; the third argument is passed as null.
                            PluginDeviceStateManager.Instance.NotifyAllClientsAboutPluginDeviceStateUpdate(
                                new TelmeVan.Access.Eventing.PluginDeviceStateUpdate.PluginDeviceStateUpdateEvent(
                                    _plugin.NameSpaceID,
                                    _plugin.Node_ID,
                                    null,
                                    Access.Eventing.PluginDeviceStateUpdate.PluginDeviceStateUpdateAction.AccessPermission
                                    )
                                );
                        }
                    }
                    //check if  existed links are going to be deleted
                    if (LinkedPoint.CheckNeedToDeleteLinks(_points, _plugin.NameSpaceID, _plugin.Node_ID))
                    {
                        var result = MessageBox.Show(
                             ResUI.PluginWindow_LinkDeletedWarningMessage,
                             ResUI.PluginWindow_LinkDeletedWarningTitle, MessageBoxButton.YesNo, MessageBoxImage.Question);
                        // No leaves the window open with links and plugin unchanged.
                        if (result == MessageBoxResult.No)
                            return;
                    }
                    // IsVisible is false for the collapsed tab, so links are only written when
                    // linking is supported; then the save depends on UpdateLinks.
                    bool updated = (!_tabDeviceLinks.IsVisible || (_tabDeviceLinks.IsVisible && UpdateLinks()));
                    if (updated)
                    {
                        // Text is trimmed before storing, and Update persists the new name,
                        // description and configuration.
                        _plugin.Name = _textBoxName.Text.Trim();
                        _plugin.Description = _textBoxDescription.Text.Trim();
                        _plugin.Configuration = xDoc;
                        _plugin.Update();
                        value = true;
                        // Setting DialogResult on a window shown with ShowDialog ends the dialog;
                        // Closing then disposes the device.
                        Window.GetWindow(this).DialogResult = value;
                        Window.GetWindow(this).Close();
                    }
                }
            }
        }
        /// <summary>
        /// Opens a data context on the system database and scans the other devices in the same
        /// namespace, skipping this node. Each stored configuration is parsed and compared by the
        /// plugin manager. Devices with no configuration are skipped, the first match stops the
        /// scan, and malformed stored XML makes XDocument.Parse throw.
        /// </summary>
        private bool Exist(XDocument deviceConfig)
        {
            bool exist = false;
            using (Premisys.PremisysDataContext pdc = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var plugins = pdc.PluginDevices.Where(d => d.NameSpace_ID == _plugin.NameSpaceID && d.Node_ID != _plugin.Node_ID);
                foreach (var pDevice in plugins)
                {
                    if (pDevice.Configuration != null && PluginManager.PluginManager.Instance.IsDevicesEqual(_plugin.NameSpaceID, deviceConfig, XDocument.Parse(pDevice.Configuration)))
                    {
                        exist = true;
                        break;
                    }
                }
            }
            return exist;
        }

        private void _buttonCancel_Click(object sender, RoutedEventArgs e)
        {
            // Also used by OK when changed data is detected; it ends the dialog as not accepted.
            bool? value = false;
            Window.GetWindow(this).DialogResult = value;
            Window.GetWindow(this).Close();
        }

        private void _txtSearch_TextChanged(object sender, TextChangedEventArgs e)
        {
            // An emptied search box shows the full list again.
            if (string.IsNullOrEmpty(_txtSearch.Text))
            {
                LoadItems();
                return;
            }
            LoadItems(_txtSearch.Text);

        }
    }
}
