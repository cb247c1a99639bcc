/*
 * Single shared controller for the application's status strip. It manages a left and a right
 * StatusBarLabelPanel, a button that opens the queued command list and, outside Enterprise
 * installs, a flag button for plugin devices needing attention. SetControl must be called once
 * with the strip to add these items. After that, callers post and clear StatusItems through
 * EnqueueItem and ClearItem. The queued-command update handler adds or removes
 * QueuedCommandDisplayItem entries in a local list, and whether that list is empty decides the
 * queue button's visibility. The plugin flag follows the PluginDeviceStateManager's list in the
 * same way.
 */
using TelmeVan.Access.Eventing;
using TelmeVan.Access.Eventing.QueuedCommands;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;


namespace TelmeVan.AccessUI
{
    public class StatusBarManager
    {
        #region singleton implementation


        /// <summary>
        /// volatile so that, under the double-checked lock in Instance, other threads do not see
        /// the reference before construction is visible.
        /// </summary>
        private static volatile StatusBarManager _instance = null;
        private static object _syncRoot = new object();
        private StatusBarManager()
        {
            this.Initialize();
        }

        /// <summary>
        /// The first read builds the manager, with both panels and the buttons, on whatever thread
        /// makes that read. Later reads return the same instance.
        /// </summary>
        public static StatusBarManager Instance
        {
            get
            {
                if (_instance == null)
                {
                    lock (_syncRoot)
                    {
                        if (_instance == null)
                            _instance = new StatusBarManager();
                    }
                }

                return _instance;
            }
        }
        #endregion

        #region member variables

        private StatusStrip _statusStrip;
        private StatusBarLabelPanel _left;
        private StatusBarLabelPanel _right;
        private ToolStripButton _queuedCommandLink;
        private ToolStripButton _pluginDeviceStateLink;
        private volatile AccessEventClient _eventClient;
        /// <summary>
        /// Created in Initialize. EventClient locks on it, so it must exist before the first read
        /// of that property.
        /// </summary>
        private object _methodLock;
        /// <summary>
        /// Queue_Click passes this list itself to the dialog. The dialog copies its entries into
        /// the list box once, so changes made while it is open are not shown.
        /// </summary>
        private List<QueuedCommandDisplayItem> _commandQueue = new List<QueuedCommandDisplayItem>();
        #endregion

        #region public methods

        #region private properties

        [System.ComponentModel.Localizable(false)]
        private AccessEventClient EventClient
        {
            get
            {

                // The client is created lazily under _methodLock. Every read also calls Connect
                // whenever IsConnectRequired is true, so any read can block on connecting.
                if (this._eventClient == null)
                {
                    lock (this._methodLock)
                    {
                        if (this._eventClient == null)
                        {
                            this._eventClient = new AccessEventClient();
                        }
                    }
                }
                if (this._eventClient.IsConnectRequired)
                {
                    Trace.WriteLine("Connecting this service to the event service @ location:" + this._eventClient.Url.ToServicesServerUrlString());
                    this._eventClient.Connect(false);
                }
                return this._eventClient;
            }
        }

        #endregion

        private void Initialize()
        {
            this._left = new StatusBarLabelPanel(300, true);
            this._right = new StatusBarLabelPanel(100, true);
            this._methodLock = new object();

            _queuedCommandLink = new ToolStripButton(string.Empty, TelmeVan.Properties.Resources.commandQueue, Queue_Click);

            // Enterprise installs leave _pluginDeviceStateLink null. The status handler is
            // subscribed only here, so it never runs with a null link, and SetupStatusStripItems
            // checks for null.
            if (TelmeVan.AppContext.One.Settings.InstalledProduct != Types.IAProductVersion.Enterprise)
            {
                _pluginDeviceStateLink = new ToolStripButton(string.Empty, TelmeVan.Properties.Resources.Flag_system_red, PluginDevices_Click);
                _pluginDeviceStateLink.ToolTipText = Properties.Resources.OfflinePluginDevices;

                PluginDeviceStateManager.Instance.PluginDeviceThatRequiresAttentionStatusChanged +=
                    PluginDeviceStateManager_PluginDeviceThatRequiresAttentionStatusChanged;

                // Starts visible only when some device already needs attention.
                _pluginDeviceStateLink.Visible = PluginDeviceStateManager.Instance.PluginDevicesThatRequireAttention.Count > 0 ? true : false;
            }
        }

        private void PluginDeviceStateManager_PluginDeviceThatRequiresAttentionStatusChanged(object sender, PluginDeviceThatRequiresAttentionStatusChangedEventArgs e)
        {
            // GetCurrentParent is null until the button is on a strip, so events before SetControl
            // are dropped.
            var parent = _pluginDeviceStateLink.GetCurrentParent();
            if (parent != null)
            {
                // Invoke re-runs this handler, with the same arguments, on the thread that owns
                // the strip.
                if (parent.InvokeRequired)
                {
                    EventHandler<PluginDeviceThatRequiresAttentionStatusChangedEventArgs> handler =
                        PluginDeviceStateManager_PluginDeviceThatRequiresAttentionStatusChanged;

                    parent.Invoke(handler, sender, e);
                    return;
                }

                _pluginDeviceStateLink.Visible = PluginDeviceStateManager.Instance.PluginDevicesThatRequireAttention.Count > 0 ? true : false;
            }
        }

        private void EventClient_QueuedCommandUpdateEventReceived(object sender, Access.Eventing.QueuedCommands.QueuedCommandUpdateEventArgs args)
        {
            var queuedEvent = args.Event;
            // Queued adds one display item, Dequeued removes entries by queue index, and Purged
            // removes every entry for the controller. Any other action, such as Retry, is ignored.
            switch (queuedEvent.Action)
            {
                case QueueAction.Queued:
                    {
                        this.QueueCommand(new QueuedCommandDisplayItem(queuedEvent));
                    }
                    break;

                case QueueAction.Dequeued:
                    {
                        this.RemoveQueuedCommand(queuedEvent.QueueIdx);
                    }
                    break;

                case QueueAction.Purged:
                    {
                        this.PurgeCommandsForController(queuedEvent.ControllerId);
                    }

                    break;

                default:
                    break;
            }
        }

        /// <summary>
        /// Clearing first gives a fixed order: left panel, right panel, queue button, then the
        /// optional plugin flag. Process needs the panels to have a parent, so it runs only after
        /// they are added. It shows their best item at once, because the panel timers start only on
        /// Enqueue.
        /// </summary>
        private void SetupStatusStripItems()
        {
            _statusStrip.Items.Clear();
            _statusStrip.Items.Add(this._left);
            _statusStrip.Items.Add(this._right);
            _statusStrip.Items.Add(this._queuedCommandLink);
            if (this._pluginDeviceStateLink != null)
            {
                _statusStrip.Items.Add(this._pluginDeviceStateLink);
            }

            this.LoadQueuedCommands();
            this._left.Process();
            this._right.Process();
        }

        [System.ComponentModel.Localizable(false)]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Globalization", "CA1303:Do not pass literals as localized parameters", MessageId = "System.ApplicationException.#ctor(System.String)", Justification = "This is a developer error.")]
        public void SetControl(StatusStrip statusStrip)
        {
            // A second strip is refused with an exception until ClearControl resets the field.
            if (_statusStrip == null)
            {
                _statusStrip = statusStrip;
                SetupStatusStripItems();
            }
            else
            {
                throw new ApplicationException("StatusBar already set in Manager.");
            }
        }

        /// <summary>
        /// Only forgets the strip; the panels and buttons are not removed from it.
        /// </summary>
        public void ClearControl()
        {
            //clearing the control, will allow a window to dock its custom statusstrip to the main window
            _statusStrip = null;
        }

        public enum PanelItem
        {
            LabelLeft,
            LabelRight
        };

        [System.ComponentModel.Localizable(false)]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Globalization", "CA1303:Do not pass literals as localized parameters", MessageId = "System.ApplicationException.#ctor(System.String)", Justification = "This is a development error.")]
        public void EnqueueItem(PanelItem panelItem, StatusItem statusItem)
        {
            // Any value outside the two enum members throws.
            switch (panelItem)
            {
                case PanelItem.LabelLeft:
                    this._left.Enqueue(statusItem);
                    break;

                case PanelItem.LabelRight:
                    this._right.Enqueue(statusItem);
                    break;
                default:
                    throw new ApplicationException("unsupported PanelItem");
            }
        }

        /// <summary>
        /// Both panels are asked. Each panel checks Contains before removing, so a panel that does
        /// not hold the item is unaffected.
        /// </summary>
        public void ClearItem(StatusItem statusItem)
        {
            this._left.ClearItem(statusItem);
            this._right.ClearItem(statusItem);
        }

        /// <summary>
        /// Each click opens a new modal window that runs until the user closes it.
        /// </summary>
        public static void PluginDevices_Click(object sender, EventArgs e)
        {
            var pluginDevicesThatRequireAttentionDialog = new PluginDevicesRequiringAttention();
            pluginDevicesThatRequireAttentionDialog.ShowDialog();
        }

        public void Queue_Click(object sender, EventArgs e)
        {
            var dialog = new QueuedCommandDialog();
            dialog.Items = this._commandQueue;
            dialog.ShowDialog();
            dialog = null;
        }

        private void QueueCommand(QueuedCommandDisplayItem queueItem)
        {
            this._commandQueue.Add(queueItem);
            RefreshCommandQueue();
        }

        private void RemoveQueuedCommand(long queueIndex)
        {
            // RemoveAll drops every entry with this queue index, so duplicates from repeated
            // Queued events are all removed.
            this._commandQueue.RemoveAll(i => i.QueueIdx == queueIndex);
            RefreshCommandQueue();
        }

        private void PurgeCommandsForController(short controllerId)
        {
            this._commandQueue.RemoveAll(i => i.ControllerId == controllerId);
            RefreshCommandQueue();
        }

        /// <summary>
        /// Only sets the queue button's visibility from the list as it stands; nothing is fetched.
        /// </summary>
        private void LoadQueuedCommands()
        {
            RefreshCommandQueue();
        }

        /// <summary>
        /// Only visibility changes; the count is not displayed.
        /// </summary>
        private void RefreshCommandQueue()
        {
            _queuedCommandLink.Visible = _commandQueue.Count > 0 ? true : false;
        }

        #endregion

        /// <summary>
        /// Returns a list of any status items in the queue that are of type or sub-type T
        /// </summary>
        /// <typeparam name="T">The type to evaluate for matches.</typeparam>
        /// <returns>A list instance containing any matching items.</returns>
        public List<T> GetItemsOfType<T>() where T : StatusItem
        {
            // Right-panel items come before left-panel items. Each panel's list is copied under
            // its own lock, so the result is a snapshot.
            var ret = new List<T>();
            ret.AddRange(this._right.GetItemsOfType<T>());
            ret.AddRange(this._left.GetItemsOfType<T>());
            return ret;
        }
    }
}
