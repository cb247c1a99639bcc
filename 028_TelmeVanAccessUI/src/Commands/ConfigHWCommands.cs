/*
 * Exposes the hardware configuration form's actions as lazily created WPF commands. Most commands
 * pass the clicked tree or list node straight to a Perform method on the owning ConfigHW. A few
 * open their own dialogs here instead: they first resolve the node to a LinkNode through
 * GetLinkNodeFromObject and return quietly when that fails. Instance state is just the parent
 * reference plus one cached command per property, so each getter returns the same instance on
 * every read. The online lock firmware action hosts a WPF window over the parent form and narrows
 * it to lock ids chosen by the node's namespace.
 */
using Ionic.Zip;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Input;
using TelmeVan;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.BusinessObject;
using TelmeVan.Common;
using System.Windows;
using TelmeVan.Common.Wpf;
using TelmeVan.Access;
using Brushes = System.Windows.Media.Brushes;
using Color = System.Drawing.Color;
using DataColumn = System.Data.DataColumn;
using DataTable = System.Data.DataTable;
using File = System.IO.File;
using TelmeVan.WcfClient.UI;
using TelmeVan.AccessUI.Commands;

namespace TelmeVan.AccessUI.Commands
{
    class ConfigHWCommands
    {
        /// <summary>
        /// Namespace ids compared against LinkNode.NamespaceId to decide which lock ids the online
        /// firmware window is limited to.
        /// </summary>
        private const short EngageGatewayNamespace = 167;
        private const short EngageSubnetNamespace = 171;
        private const short EngageLockNamespace = 172;

        /// <summary>
        /// Owner that receives forwarded clicks and supplies the image list and window handle; it
        /// is set once in the constructor and never null-checked here.
        /// </summary>
        readonly ConfigHW _parent;

        public ConfigHWCommands(ConfigHW parent)
        {
            _parent = parent;
        }

        private RelayCommand<object> _commandAdd;
        public ICommand CommandAdd
        {
            // The ?? builds the command on first read and caches it, so repeated reads by bindings
            // share one instance; the node argument is passed on untouched, leaving null or
            // unexpected objects for the parent method to handle.
            get { return _commandAdd ?? (_commandAdd = new RelayCommand<object>(node => _parent.PerformAddClick(node))); }
        }

        private RelayCommand<object> _commandEdit;
        public ICommand CommandEdit
        {
            get { return _commandEdit ?? (_commandEdit = new RelayCommand<object>(node => _parent.PerformEditClick(node))); }
        }

        private RelayCommand<object> _commandDelete;
        public ICommand CommandDelete
        {
            get { return _commandDelete ?? (_commandDelete = new RelayCommand<object>(node => _parent.PerformDeleteClick(node))); }
        }

        private RelayCommand<object> _commandDownload;
        public ICommand CommandDownload
        {
            get { return _commandDownload ?? (_commandDownload = new RelayCommand<object>(node => _parent.PerformDownloadClick(node))); }
        }

        private RelayCommand<object> _commandRefresh;
        public ICommand CommandRefresh
        {
            get { return _commandRefresh ?? (_commandRefresh = new RelayCommand<object>(node => _parent.RefreshPluginDevice(node))); }
        }

        private RelayCommand<object> _commandFirmware;
        public ICommand CommandFirmware
        {
            get { return _commandFirmware ?? (_commandFirmware = new RelayCommand<object>(node => _parent.PerformFirmware_Click(node))); }
        }
        
        private RelayCommand<object> _commandDiagnostics;
        
        public ICommand CommandDiagnostics
        {
            get { return _commandDiagnostics ?? (_commandDiagnostics = new RelayCommand<object>(node => _parent.PerformDiagnostics_Click(node))); }
        }

        private RelayCommand _commandIconMappings;
        public ICommand CommandIconMappings
        {
            get { 
                // Parameterless command: shows the icon settings dialog modally with the parent's
                // large image list, and the using block disposes the dialog once it closes.
                return _commandIconMappings ?? (_commandIconMappings = new RelayCommand(() =>
                {
                    using (var dlg = new IconSettings())
                    {
                        dlg.MasterImageList = _parent.MasterLargeImageList;
                        dlg.ShowDialog();
                    }
                }));
            }
            
        }
        /// <summary>
        /// Typed by View, so the bound command parameter has to arrive as a View value before it is
        /// forwarded to SetListViewViewState.
        /// </summary>
        private RelayCommand<View> _commandListViewState;
        
        public ICommand CommandListViewState
        {
            get { return _commandListViewState ?? (_commandListViewState = new RelayCommand<View>(state => _parent.SetListViewViewState(state))); }
        }

        private RelayCommand<object> _commandDeleteDoorElevator;
        public ICommand CommandDeleteDoorElevator
        {
            get
            {
                return _commandDeleteDoorElevator ?? (_commandDeleteDoorElevator = new RelayCommand<object>(PerformDeleteDoorElevatorClick));
            }
        }

        private static void PerformDeleteDoorElevatorClick(object node)
        {
            // The node serves only as a gate: the dialog takes nothing from it, so it opens for
            // any node tagged with a LinkNode and nothing happens otherwise.
            var ln = GetLinkNodeFromObject(node);
            if (ln == null) return;
            using (var formAccessPoint = new DeleteDoorElevator())
            {
                formAccessPoint.ShowDialog();
            }
        }

        private RelayCommand<object> _commandStatistics;
        public ICommand CommandStatistics
        {
            get { return _commandStatistics ?? (_commandStatistics = new RelayCommand<object>(node => _parent.PerformStatisticsClick(node))); }
        }

        private RelayCommand<object> _commandOfflineLockFirmwareUpdate;
        public ICommand CommandOfflineLockFirmwareUpdate
        {
            get
            {
                return _commandOfflineLockFirmwareUpdate ?? (_commandOfflineLockFirmwareUpdate = new RelayCommand<object>(PerformOfflineLockFirmwareUpdateClick));
            }
        }

        private static void PerformOfflineLockFirmwareUpdateClick(object node)
        {
            var ln = GetLinkNodeFromObject(node);
            if (ln == null) return;
            // Namespace, id and name from the resolved node tell the dialog which single node it
            // works on.
            using (var updateFirmwareForm = new OfflineLockFirmwareUpdateDialog(ln.NamespaceId, ln.Id, ln.Name))
            {
                updateFirmwareForm.ShowDialog();
            }
        }

        private RelayCommand<object> _commandOnlineLockFirmwareUpdate;
        public ICommand CommandOnlineLockFirmwareUpdate
        {
            get
            {
                return _commandOnlineLockFirmwareUpdate ?? (_commandOnlineLockFirmwareUpdate = new RelayCommand<object>(PerformOnlineLockFirmwareUpdateClick));
            }
        }

        /// <summary>
        /// Assigns the native handle of a WinForms owner to a WPF window, so the window stays in
        /// front of that form.
        /// </summary>
        static void SetOwner(IWin32Window ownerForm, Window window)
        {
            var helper = new System.Windows.Interop.WindowInteropHelper(window);
            helper.Owner = ownerForm.Handle;
        }
        /// <summary>
        /// Unlike the other local handlers this one is an instance method, because it needs _parent
        /// as the window's owner.
        /// </summary>
        private void PerformOnlineLockFirmwareUpdateClick(object node)
        {
            var linkNode = GetLinkNodeFromObject(node);
            if (linkNode == null) return;
            var updateFirmwareForm = new EngageOnlineFirmware
            {
                WindowStartupLocation = WindowStartupLocation.CenterScreen,
                ShowInTaskbar = false,
            };
            
            // Ownership is set before ShowDialog so the window opens already tied to the parent
            // form.
            SetOwner(_parent, updateFirmwareForm);
            
            // For namespaces other than the two checked below, NodeFilter is left at whatever
            // default EngageOnlineFirmware gives it.
            if (linkNode.NamespaceId == EngageGatewayNamespace)
            {
                // Gathers ids of grandchildren reached through subnet children only; e.g. subnets
                // with children 3,4 and 7 plus a non-subnet child give [3,4,7], and duplicates are
                // kept.
                updateFirmwareForm.NodeFilter = linkNode.Children.Where(c => c.NamespaceId == EngageSubnetNamespace).SelectMany(s => s.Children.Select(c => c.Id)).ToList();
            }
            else if (linkNode.NamespaceId == EngageLockNamespace)
            {
                // A lock node limits the window to its own id.
                updateFirmwareForm.NodeFilter = new List<short>() { linkNode.Id };
            }

            updateFirmwareForm.BringIntoView();
            updateFirmwareForm.ShowDialog();
        }

        private RelayCommand<object> _commandUnlinkOnlineDoors;
        public ICommand CommandUnlinkOnlineDoors
        {
            get { return _commandUnlinkOnlineDoors ?? (_commandUnlinkOnlineDoors = new RelayCommand<object>(node => _parent.PerformUnlinkOnlineDoorsClick(node))); }
        }

        private RelayCommand<object> _commandLink;
        public ICommand CommandLink
        {
            get { return _commandLink ?? (_commandLink = new RelayCommand<object>(node => _parent.PerformLinkClick(node))); }
        }


        /// <summary>
        /// Accepts a TreeNode or ListViewItem and returns its Tag as a LinkNode; null input, other
        /// types, a missing tag or a tag of another type all yield null.
        /// </summary>
        public static LinkNode GetLinkNodeFromObject(object node)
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

            return tag as LinkNode;
        }
    }
}
