/*
 * Shows live status icons for global groups in a list view. GetControlListView adds one item per
 * viewable child group and hooks the service availability events. When the event service is up, it
 * also creates a type-specific updater and subscribes it on a background thread. Updater icon
 * events and service events can arrive on any thread and are marshalled to the list view's UI
 * thread before items change. Offline states use the base status icon with an overlay, cached in
 * the main form's image lists. KillControlListViewUpdate stops updates by setting a flag every
 * handler checks, unhooking events and dropping the view and service references; a later
 * GetControlListView rebuilds them.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using TelmeVan;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Access.Common;
using System.Threading;
using TelmeVan.Data;
using TelmeVan.Common;
using TelmeVan.Premisys;
using System.Collections.Generic;
using TelmeVan.Common.Security;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI.Collections.Global
{
    /// <summary>
    /// Derived collections are recognised by their concrete type in GetControlListView to choose
    /// the updater, so a subclass not listed there gets no updater of its own.
    /// </summary>
    public abstract class GlobalMonitorControlCollection : GlobalHWCollection
    {
        protected const short STATUS_SERVICE_OFFLINE = 100; //use high number to prevent overlap with database status indexes
        protected const short STATUS_SEMIMASKED = 4;     // corresponds to SemiMasked index
        protected const short STATUS_SECURE    = 2;     // corresponds to Secure index
        protected const short STATUS_ALARM     = 1;     // corresponds to Alarm index

        /// <summary>
        /// Built once from the viewable children on the first GetControlListView call and reused
        /// after that, since KillControlListViewUpdate does not clear it.
        /// </summary>
        private List<StatusableGlobalGroup> _groupsToSubscribeTo = new List<StatusableGlobalGroup>();

        /// <summary>
        /// Kept from the first list view passed in until KillControlListViewUpdate sets it to null,
        /// which is why every event handler checks _stopMonitoring before using it.
        /// </summary>
        protected ListView _controlListView;
        protected IAsi _IAsi;
        /// <summary>
        /// Set by KillControlListViewUpdate and cleared by GetControlListView; callbacks from other
        /// threads read it to ignore events that arrive after teardown.
        /// </summary>
        protected bool _stopMonitoring;
        protected GlobalStatusTransactionUpdater _updater;
        
        /// <summary>
        /// Runs SubscribeForStatus once for each GetControlListView call that has an updater; the
        /// thread sets this field back to null when it ends.
        /// </summary>
        private Thread _statusUpdateThread;

        public override int MenuMask
        {
            get
            {
                // Monitor and Control are always offered; Global is added only when the collection
                // holds at least one group, so Count 0 gives Monitor and Control alone.
                int maskValue = (int)(MenusMask.Monitor | MenusMask.Control);
                if (this.Count > 0)
                    maskValue|=(int)MenusMask.Global;
                return maskValue;
            }
        }

        public override bool IsExposedForMonitorAndControl
        {
            get
            {
                return true;
            }
        }

        public GlobalMonitorControlCollection(LinkNode nodeCurrent, int maxIndex) : base(nodeCurrent, maxIndex)
        {
        }

        public GlobalMonitorControlCollection(int nodeId, Object parent, string maxIndexLookupKey) : base(nodeId, parent, maxIndexLookupKey)
        {
        }

        /// <summary>
        /// Off the UI thread, this re-runs itself through Invoke, which waits for the UI thread to
        /// finish it. Each item's icon is reset to the offline variant of its secure-state icon,
        /// and its tooltip is refreshed from the group.
        /// </summary>
        public void SetDefaultOfflineIcons()
        {
            try
            {
                if (_controlListView.InvokeRequired)
                {
                    VoidVoidSignatureHandler d = new VoidVoidSignatureHandler(this.SetDefaultOfflineIcons);
                    _controlListView.Invoke(d);
                }
                else
                {
                    IMainFormAccessMethods MainForm = (IMainFormAccessMethods)_controlListView.FindForm().MdiParent;
                    ImageList largeList = MainForm.LargeImageList();
                    ImageList smallList = MainForm.SmallImageList();
                    foreach (ListViewItem li in _controlListView.Items)
                    {
                        // Each item's Tag must be a LinkNode whose AccessObjectLink is a
                        // StatusableGlobalGroup; anything else makes a cast throw, which the catch
                        // below reports, leaving the remaining items unchanged.
                        LinkNode link = (LinkNode)li.Tag;
                        StatusableGlobalGroup sgg = (StatusableGlobalGroup)link.AccessObjectLink;
                        // The base icon is the secure state for the group's report type, then
                        // mapped to its offline variant.
                        short status = Premisys.GlobalGroup.GetIconStatusID(sgg.GROUP_STATUS_SECURE, (short)sgg.ReportType);
                        status = GetOfflineStatusIndex(status);
                        li.ImageIndex = status;
                        li.ToolTipText = sgg.RolledUpHint();
                        _controlListView.Invalidate(li.Bounds);
                    }
                }
            }
            catch(Exception exception)
            {
                // Errors are traced and passed to the application handler, not rethrown, so a
                // failure here does not reach the caller or the Invoke that marshalled the call.
                exception.WriteToTrace();
                AppContext.One.ExHandler.Handle(exception);
            }
        }

        /// <summary>
        /// Returns the image index of the offline variant of a status icon, creating it on first
        /// use. For example, status 2 looks up key Offline_2; if that key is absent, the image at
        /// index 2 is added under it with the help icon overlaid at the lower right. Both callers
        /// run this on the UI thread, where the main form's image lists are changed.
        /// </summary>
        [Localizable(false)]
        private short GetOfflineStatusIndex(short statusIndex)
        {
            IMainFormAccessMethods MainForm = (IMainFormAccessMethods)_controlListView.FindForm().MdiParent;
            ImageList largeList = MainForm.LargeImageList();
            ImageList smallList = MainForm.SmallImageList();
            string key = string.Format("Offline_{0}", statusIndex);
            // Each list is checked on its own, so a key missing from only one list is added to
            // that list alone.
            if (!largeList.Images.ContainsKey(key))
            {
                TelmeVan.Access.Common.IconTransform iT = new TelmeVan.Access.Common.IconTransform(Access.Common.ResUI.help_128_hot, IconPosition.BelowRight);
                largeList.Images.Add(key, iT.ProcessImage(largeList.Images[statusIndex]));
            }
            if (!smallList.Images.ContainsKey(key))
            {
                TelmeVan.Access.Common.IconTransform iT = new TelmeVan.Access.Common.IconTransform(Access.Common.ResUI.help_128_hot, IconPosition.BelowRight);
                smallList.Images.Add(key, iT.ProcessImage(smallList.Images[statusIndex]));
            }
            // The index is read from the large list and used as ImageIndex for both views, so the
            // two lists are expected to hold the same keys at the same positions.
            return (short)largeList.Images.IndexOfKey(key);
        }

        /// <summary>
        /// Does nothing unless the user may view this collection. It can run again after
        /// KillControlListViewUpdate: the stop flag is reset and a new view and ASI are taken.
        /// </summary>
        public override void GetControlListView(ListView listView)
        {
            try
            {
                if (GroupSecurity.UserHasObjectPermission(this.MapGroupIdToSecurity, AccessPermissionType.View))
                {
                    _stopMonitoring = false;
                    if (_controlListView == null)
                    {
                        _controlListView = listView;
                        Form form = listView.FindForm().MdiParent;
                        _IAsi = ((IMainFormAccessMethods)form).GetASI();
                    }
                    
                    // Only children the user may view are monitored, and an access object is
                    // created for any child that has none yet.
                    if (_groupsToSubscribeTo.Count == 0)
                    {
                        foreach (LinkNode child in this.Link.Children)
                        {
                            if (GroupSecurity.UserHasObjectPermission((int)child.Id, child.UiId, AccessPermissionType.View))
                            {
                                if (child.AccessObjectLink == null)
                                {
                                    child.AccessObjectLink = LinkNodeManager.CreateAccessObject(child);
                                }
                                _groupsToSubscribeTo.Add((StatusableGlobalGroup)child.AccessObjectLink);
                            }
                        }
                    }
                        
                    // With no viewable groups, no items are added and no service events are
                    // hooked.
                    if (_groupsToSubscribeTo.Count > 0)
                    {     
                        foreach (StatusableGlobalGroup child in _groupsToSubscribeTo)
                        {
                            child.AddControlListViewItem(listView);
                        }
                        
                        // Removing each handler before adding it keeps a single subscription when
                        // this method runs more than once on the same event client.
                        _IAsi.EventClient.ServicesBecameAvailable -= new EventHandler(this.EventClient_ServicesBecameAvailable);
                        _IAsi.EventClient.ServicesBecameAvailable += new EventHandler(this.EventClient_ServicesBecameAvailable);
                        _IAsi.EventClient.ServicesBecameUnavailable -= new EventHandler(this.EventClient_ServicesBecameUnavailable);
                        _IAsi.EventClient.ServicesBecameUnavailable += new EventHandler(this.EventClient_ServicesBecameUnavailable);

                        if (_IAsi.EventClient.IsConnectRequired)
                        {
                            _IAsi.EventClient.Connect(false);
                        }
                    }

                    // No updater is created on this call while the event service is unavailable.
                    // Alarm point groups and monitor point globals share one updater type, and a
                    // type not listed keeps whatever _updater it already had.
                    if (_IAsi != null && _IAsi.EventClient.IsAvailable)
                    {
                        if (this is AlarmPointGroupCollection)
                        {
                            _updater = new MonitorPointGlobalUpgrader(_IAsi, _groupsToSubscribeTo);
                        }
                        else if (this is DoorGroupCollection)
                        {
                            _updater = new DoorGroupUpgrader(_IAsi, _groupsToSubscribeTo);
                        }
                        else if (this is MonitorPointGlobalCollection)
                        {
                            _updater = new MonitorPointGlobalUpgrader(_IAsi, _groupsToSubscribeTo);
                        }
                        else if (this is ElevatorFloorsGroupCollection)
                        {
                            _updater = new ElevatorFloorGroupUpgrader(_IAsi, _groupsToSubscribeTo);
                        }
                            
                        if (_updater != null)
                        {
                            _updater.GlobalIconUpdated -= new GlobalIconUpdatedEventHandler(updater_GlobalIconUpdated);
                            _updater.GlobalIconUpdated += new GlobalIconUpdatedEventHandler(updater_GlobalIconUpdated);

                            // Elevator floor groups skip the offline icon reset here; other types
                            // show offline icons until the updater reports live status.
                            if (!(this is ElevatorFloorsGroupCollection))
                            {
                                SetDefaultOfflineIcons();
                            }

                            // Subscribing runs off the UI thread, and the icon events it raises
                            // come back through updater_GlobalIconUpdated.
                            _statusUpdateThread = new Thread(SubscribeForStatus);
                            _statusUpdateThread.IsBackground = true; // do not hold up shutdown because of this thread
                            _statusUpdateThread.Name = "SubscribeForStatus";
                            _statusUpdateThread.Start();
                        }
                    }

                }
            }
            catch (Exception exception)
            {
                exception.WriteToTrace();
                AppContext.One.ExHandler.Handle(exception);
            }
        }

        /// <summary>
        /// Thread body: a failure is traced and handled instead of escaping the thread, and the
        /// field is cleared whether or not the subscription succeeded.
        /// </summary>
        private void SubscribeForStatus()
        {
            try
            {
                _updater.SubscribeForUpdatesIfControllerOnline();
            }
            catch (Exception exception)
            {
                exception.WriteToTrace();
                AppContext.One.ExHandler.Handle(exception);
            }
            finally
            {
                _statusUpdateThread = null;
            }
        }

        public override void KillControlListViewUpdate()
        {
            try
            {
                // Set first so callbacks already queued on the UI thread return without touching
                // the list view that is set to null below.
                _stopMonitoring = true;
                if (_updater != null)
                {
                    _updater.GlobalIconUpdated -= new GlobalIconUpdatedEventHandler(updater_GlobalIconUpdated);
                    _updater.Cleanup();
                }
                if (_IAsi != null)
                {
                    // Service handlers are removed only while the client reports it is available;
                    // otherwise they stay attached and are ignored through _stopMonitoring.
                    if (_IAsi.EventClient.IsAvailable)
                    {
                        _IAsi.EventClient.ServicesBecameAvailable -= new EventHandler(this.EventClient_ServicesBecameAvailable);
                        _IAsi.EventClient.ServicesBecameUnavailable -= new EventHandler(this.EventClient_ServicesBecameUnavailable);
                    }

                    // Dropping the ASI and the view makes the next GetControlListView take both
                    // again from the new list view's main form.
                    _IAsi = null;
                }
                _controlListView = null;
            }
            catch (Exception exception)
            {
                exception.WriteToTrace();
                AppContext.One.ExHandler.Handle(exception);
            }
        }

        /// <summary>
        /// Re-runs itself on the UI thread through Invoke, then asks the existing updater to
        /// subscribe again; with no updater it does nothing.
        /// </summary>
        private void EventClient_ServicesBecameAvailable(object sender, EventArgs e)
        {
            if (!_stopMonitoring)
            {
                if (_controlListView.InvokeRequired)
                {
                    EventHandler d = new EventHandler(this.EventClient_ServicesBecameAvailable);
                    _controlListView.Invoke(d, new object[] {sender, e});
                }
                else
                {
                    if (_updater != null)
                    {
                        _updater.SubscribeForUpdatesIfControllerOnline();
                    }
                }
            }
        }

        /// <summary>
        /// When the services are lost, every item falls back to its offline icon, after the call is
        /// marshalled to the UI thread.
        /// </summary>
        private void EventClient_ServicesBecameUnavailable(object sender, EventArgs e)
        {
            if (!_stopMonitoring)
            {
                if (_controlListView.InvokeRequired)
                {
                    EventHandler d = new EventHandler(this.EventClient_ServicesBecameUnavailable);
                    _controlListView.Invoke(d, new object[] { sender, e });
                }
                else
                {
                    SetDefaultOfflineIcons();
                }
            }
        }

        /// <summary>
        /// Applies one group's status from the updater: it finds the first item whose LinkNode Id
        /// equals globalGroupId and sets that item's icon and tooltip. If no item matches, nothing
        /// changes. When pointsOffline is true, the index is swapped for its offline variant, so
        /// status 1 becomes the index of Offline_1.
        /// </summary>
        private void updater_GlobalIconUpdated(short globalGroupId, bool pointsOffline, short statusIndex, string toolTip)
        {
            if (!_stopMonitoring)
            {
            if (_controlListView.InvokeRequired)
            {
                GlobalIconUpdatedEventHandler d = new GlobalIconUpdatedEventHandler(updater_GlobalIconUpdated);
                _controlListView.Invoke(d, new object[] { globalGroupId, pointsOffline, statusIndex, toolTip });
            }
            else
            {
                foreach (ListViewItem item in _controlListView.Items)
                {
                    LinkNode link = (LinkNode)item.Tag;
                    if (link.Id == globalGroupId)
                    {
                        if (pointsOffline)
                        {
                            statusIndex = GetOfflineStatusIndex(statusIndex);
                        }
                        item.ImageIndex = statusIndex;
                        item.ToolTipText = toolTip;
                        _controlListView.Invalidate(item.Bounds);
                        break;
                    }
                }
            }}
        }
    }
}
