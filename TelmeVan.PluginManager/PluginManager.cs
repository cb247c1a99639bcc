using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Forms;
using System.Xml.Linq;
using TelmeVan.PluginManager.Enumerations;
using TelmeVan.PluginManager.Objects;

namespace TelmeVan.PluginManager
{
    /// <summary>
    /// Loads the plug-ins of the plug-in folder and hands the client's calls to the plug-in that
    /// owns the namespace.
    /// </summary>
    public class PluginManager
    {
        private static readonly Lazy<PluginManager> _instance = new Lazy<PluginManager>(() => new PluginManager(PluginFolder));

        /// <summary>The folder searched for plug-ins (with its sub-folders); "Plugins" beside the program by default.</summary>
        public static string PluginFolder { get; set; } = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Plugins");

        public static PluginManager Instance => _instance.Value;

        public List<IPlugin> Plugins { get; } = new List<IPlugin>();

        public List<PluginAction> Actions { get; } = new List<PluginAction>();

        private readonly List<PluginNamespace> _namespaces = new List<PluginNamespace>();

        /// <summary>The device configuration view last given for each namespace, until DisposeDevice.</summary>
        private readonly Dictionary<short, object> _deviceControls = new Dictionary<short, object>();

        /// <summary>The actions (action id, namespace) whose configuration view was given.</summary>
        private readonly HashSet<KeyValuePair<int, short>> _actionControls = new HashSet<KeyValuePair<int, short>>();

        /// <summary>The devices whose state is monitored, with their last known state.</summary>
        private readonly List<MonitoredDevice> _monitoredDevices = new List<MonitoredDevice>();

        /// <summary>Raised when the state of a monitored device changes.</summary>
        public event EventHandler<MonitoredDeviceStateChangedEventArgs> DeviceStateChanged;

        private PluginManager(string pluginFolder)
        {
            if (Directory.Exists(pluginFolder))
                LoadPlugins(pluginFolder);
        }

        private void LoadPlugins(string pluginFolder)
        {
            foreach (string file in Directory.GetFiles(pluginFolder, "*.dll", SearchOption.AllDirectories))
            {
                Type[] types;
                try
                {
                    types = Assembly.LoadFrom(file).GetTypes();
                }
                catch (ReflectionTypeLoadException ex)
                {
                    types = ex.Types.Where(t => t != null).ToArray();
                }
                catch (BadImageFormatException ex)
                {
                    Trace.WriteLine($"PluginManager: {file} skipped: {ex.Message}");
                    continue;
                }
                foreach (Type type in types.Where(IsPlugin))
                {
                    if (Plugins.Any(p => p.GetType() == type))
                        continue;
                    Register((IPlugin)Activator.CreateInstance(type));
                }
            }
        }

        private static bool IsPlugin(Type type)
        {
            try
            {
                return type.IsPublic && type.IsClass && !type.IsAbstract && typeof(IPlugin).IsAssignableFrom(type);
            }
            catch (TypeLoadException)
            {
                // a type that needs an assembly missing here (such as WPF under Mono)
                return false;
            }
        }

        private void Register(IPlugin plugin)
        {
            Plugins.Add(plugin);
            foreach (PluginNamespace ns in plugin.Namespaces)
            {
                ns.Plugin = plugin;
                _namespaces.Add(ns);
            }
            foreach (PluginAction action in plugin.Actions)
            {
                action.PluginName = action.PluginName ?? plugin.Name;
                Actions.Add(action);
            }
        }

        public PluginNamespace GetNamespace(short namespaceId) => _namespaces.FirstOrDefault(ns => ns.Id == namespaceId);

        public PluginNamespace GetNamespace(string uiId) => _namespaces.FirstOrDefault(ns => ns.UiID == uiId);

        public bool IsPluginAutoDiscover(string uiId) => GetNamespace(uiId)?.IsAutoDiscover ?? false;

        public bool IsDeviceStateMonitored(string uiId, XDocument configuration) =>
            configuration != null && (GetNamespace(uiId)?.IsStateMonitored ?? false);

        /// <summary>
        /// How many devices the node may hold: its namespace's count below a device (maxItems), no
        /// limit from the plug-in for a node directly under the driver root.
        /// </summary>
        public int GetAllowedCount(string uiId, bool maxItems)
        {
            PluginNamespace ns = GetNamespace(uiId);
            if (ns == null)
                return 0;
            return maxItems ? ns.AllowedCount : short.MaxValue;
        }

        /// <summary>The devices that the plug-in finds under a device: the top nodes of its &lt;addnodes&gt; answer.</summary>
        public List<PluginNode> DiscoverDeviceDescendents(short namespaceId, int nodeId, XDocument configuration)
        {
            XDocument nodes = GetNamespace(namespaceId)?.Plugin.DiscoverDescendents(namespaceId, configuration);
            if (nodes?.Root == null)
                return new List<PluginNode>();
            return nodes.Root.Elements("node").Select(PluginNode.Parse).ToList();
        }

        /// <summary>
        /// Discovers the devices under a stored device and stores them (with their children) under
        /// its node, with the groups' permissions of the device.
        /// </summary>
        public List<PluginNode> DiscoverDeviceDescendents(short namespaceId, short nodeId, XDocument configuration,
            Dictionary<int, TelmeVan.Common.Security.GroupHardwareSecurity> groupSecurity)
        {
            List<PluginNode> nodes = DiscoverDeviceDescendents(namespaceId, (int)nodeId, configuration);
            foreach (PluginNode node in nodes)
                node.DbCreate(nodeId, true, groupSecurity);
            return nodes;
        }

        public bool IsDevicesEqual(short namespaceId, XDocument configuration1, XDocument configuration2) =>
            GetNamespace(namespaceId)?.Plugin.IsDevicesEqual(namespaceId, configuration1, configuration2) ?? false;

        public FrameworkElement GetDeviceConfigurationControl(string uiId, XDocument configuration)
        {
            PluginNamespace ns = GetNamespace(uiId);
            if (ns == null)
                return null;
            object control = ns.Plugin.GetDeviceConfigurationControl(ns.Id, configuration);
            _deviceControls[ns.Id] = control;
            return (FrameworkElement)control;
        }

        /// <summary>
        /// The view of a new device, with the configurations of the devices above it by namespace;
        /// the plug-in contract takes the device's own configuration only.
        /// </summary>
        public FrameworkElement GetDeviceConfigurationControl(string uiId, Dictionary<short, XDocument> ancestorConfigurations) =>
            GetDeviceConfigurationControl(uiId, (XDocument)null);

        public FrameworkElement GetDeviceConfigurationControl(string uiId, XDocument configuration,
            Dictionary<short, XDocument> ancestorConfigurations) =>
            GetDeviceConfigurationControl(uiId, configuration);

        public XDocument ReadDeviceConfiguration(short namespaceId, ref bool refreshNeed)
        {
            PluginNamespace ns = GetNamespace(namespaceId);
            if (ns == null)
                return null;
            XDocument configuration = ns.Plugin.ReadDeviceConfiguration(namespaceId, out bool refresh);
            refreshNeed = refresh;
            return configuration;
        }

        public FrameworkElement GetActionConfigurationControl(int actionId, string uiId, XDocument actionConfiguration, XDocument deviceConfiguration)
        {
            PluginNamespace ns = GetNamespace(uiId);
            if (ns == null)
                return null;
            object control = ns.Plugin.GetActionConfigurationControl(actionId, ns.Id, actionConfiguration, deviceConfiguration);
            if (control != null)
                _actionControls.Add(new KeyValuePair<int, short>(actionId, ns.Id));
            return (FrameworkElement)control;
        }

        public XDocument ReadActionConfiguration(int actionId, short namespaceId) =>
            GetNamespace(namespaceId)?.Plugin.ReadActionConfiguration(actionId, namespaceId);

        public KeyValuePair<Guid, FrameworkElement>? ExecuteActionClientSide(short actionId, short namespaceId,
            XDocument deviceConfiguration, XDocument actionConfiguration, out string message) =>
            ExecuteActionClientSide(actionId, namespaceId, null, deviceConfiguration, actionConfiguration, out message);

        /// <summary>Runs the action in the plug-in; the window content it gives gets a new id.</summary>
        public KeyValuePair<Guid, FrameworkElement>? ExecuteActionClientSide(short actionId, short namespaceId,
            Dictionary<string, string> variables, XDocument deviceConfiguration, XDocument actionConfiguration, out string message)
        {
            message = string.Empty;
            PluginNamespace ns = GetNamespace(namespaceId);
            if (ns == null)
            {
                message = $"No plug-in is loaded for the namespace {namespaceId}.";
                return null;
            }
            var content = (FrameworkElement)ns.Plugin.ExecuteActionClientSide(actionId, namespaceId, deviceConfiguration, actionConfiguration, variables, out message);
            if (content == null)
                return null;
            return new KeyValuePair<Guid, FrameworkElement>(Guid.NewGuid(), content);
        }

        public Bitmap GetIcon(short namespaceId) => GetNamespace(namespaceId)?.Plugin.GetIcon(namespaceId);

        public string GetPluginNameForUiId(string uiId) => GetNamespace(uiId)?.Plugin.Name;

        public bool IsPluginAvailable(short namespaceId) => GetNamespace(namespaceId) != null;

        /// <summary>A device can be linked to points when an action of its plug-in runs on its namespace.</summary>
        public bool IsDeviceLinkable(string uiId)
        {
            PluginNamespace ns = GetNamespace(uiId);
            return ns != null && Actions.Any(a => a.PluginName == ns.Plugin.Name && a.TargetNamespaceIds.ContainsKey(ns.Id));
        }

        /// <summary>The device view holds a valid configuration when the plug-in can read one from it.</summary>
        public bool IsDeviceControlConfigurationValid(string uiId, ref string error)
        {
            PluginNamespace ns = GetNamespace(uiId);
            if (ns == null)
            {
                error = $"No plug-in is loaded for {uiId}.";
                return false;
            }
            return ns.Plugin.ReadDeviceConfiguration(ns.Id, out bool _) != null;
        }

        /// <summary>
        /// An action without a configuration view needs none; one that has a view is valid when
        /// the plug-in can read its configuration.
        /// </summary>
        public bool IsActionControlConfigurationValid(int actionId, string uiId, ref string error)
        {
            PluginNamespace ns = GetNamespace(uiId);
            if (ns == null)
            {
                error = $"No plug-in is loaded for {uiId}.";
                return false;
            }
            return !_actionControls.Contains(new KeyValuePair<int, short>(actionId, ns.Id))
                   || ns.Plugin.ReadActionConfiguration(actionId, ns.Id) != null;
        }

        /// <summary>Releases the namespace's device configuration view (and its view model).</summary>
        public void DisposeDevice(short namespaceId)
        {
            if (!_deviceControls.TryGetValue(namespaceId, out object control))
                return;
            _deviceControls.Remove(namespaceId);
            (((control as FrameworkElement)?.DataContext) as IDisposable)?.Dispose();
            (control as IDisposable)?.Dispose();
        }

        /// <summary>
        /// The namespace's icon for a device state: an offline device's icon is crossed out in red,
        /// an unknown state is greyed.
        /// </summary>
        public Image RetrieveIconImage(short namespaceId, short iconId, PluginDeviceStates deviceState)
        {
            Bitmap icon = GetIcon(namespaceId);
            if (icon == null || deviceState == PluginDeviceStates.Online)
                return icon;
            var image = new Bitmap(icon.Width, icon.Height);
            using (Graphics g = Graphics.FromImage(image))
            {
                if (deviceState == PluginDeviceStates.Offline)
                {
                    g.DrawImage(icon, 0, 0, icon.Width, icon.Height);
                    using (var pen = new Pen(Color.Red, Math.Max(2, icon.Width / 8)))
                    {
                        g.DrawLine(pen, 0, 0, icon.Width - 1, icon.Height - 1);
                        g.DrawLine(pen, icon.Width - 1, 0, 0, icon.Height - 1);
                    }
                }
                else
                {
                    ControlPaint.DrawImageDisabled(g, icon, 0, 0, Color.Transparent);
                }
            }
            return image;
        }

        /// <summary>The icon of several devices of a namespace: its icon twice, one behind the other.</summary>
        public Bitmap RetrieveMultipleDeviceIcon(short namespaceId)
        {
            Bitmap icon = GetIcon(namespaceId);
            if (icon == null)
                return null;
            var image = new Bitmap(icon.Width, icon.Height);
            using (Graphics g = Graphics.FromImage(image))
            {
                g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                int w = icon.Width * 3 / 4, h = icon.Height * 3 / 4;
                g.DrawImage(icon, icon.Width - w, 0, w, h);
                g.DrawImage(icon, 0, icon.Height - h, w, h);
            }
            return image;
        }

        /// <summary>The stored configuration of a plug-in device (table PluginDevice), or null.</summary>
        public string ReadPluginConfigurationFromDB(short namespaceId, short nodeId) =>
            TelmeVan.Premisys.Node.GetPluginConfiguration(namespaceId, nodeId);

        /// <summary>A transaction's details as the variables an action gets: each detail under its name.</summary>
        public Dictionary<string, string> ExtractPluginVariables(PluginTransactionDetails transactionDetails)
        {
            var variables = new Dictionary<string, string>();
            foreach (PropertyInfo property in typeof(PluginTransactionDetails).GetProperties())
                variables[property.Name] = Convert.ToString(property.GetValue(transactionDetails, null), System.Globalization.CultureInfo.InvariantCulture);
            return variables;
        }

        /// <summary>The alarm acknowledgement actions that run on the namespace; none gives a message.</summary>
        public short[] GetAcknowledgeAlarmActionsIds(short namespaceId, ref string message)
        {
            short[] ids = Actions.Where(a => a.IsAlarmAcknowledgement && a.TargetNamespaceIds.ContainsKey(namespaceId))
                                 .Select(a => (short)a.ActionId).Distinct().ToArray();
            if (ids.Length == 0)
                message = $"No alarm acknowledgement action runs on the namespace {namespaceId}.";
            return ids;
        }

        /// <summary>Monitors the state of the device; its state is unknown until a change is reported.</summary>
        public void RegisterStateMonitoring(short namespaceId, XDocument configuration)
        {
            if (configuration != null && FindMonitoredDevice(namespaceId, configuration) == null)
                _monitoredDevices.Add(new MonitoredDevice { NamespaceId = namespaceId, Configuration = configuration });
        }

        public void UnRegisterStateMonitoring(short namespaceId, XDocument configuration)
        {
            MonitoredDevice device = FindMonitoredDevice(namespaceId, configuration);
            if (device != null)
                _monitoredDevices.Remove(device);
        }

        public PluginDeviceStates GetDeviceState(short namespaceId, XDocument configuration) =>
            FindMonitoredDevice(namespaceId, configuration)?.State ?? PluginDeviceStates.Unknown;

        /// <summary>
        /// Takes a device's new state (as the plug-in or the server reports it); a monitored device
        /// whose state changed raises DeviceStateChanged, others are ignored.
        /// </summary>
        public void UpdateDeviceState(short namespaceId, XDocument configuration, PluginDeviceStates state)
        {
            MonitoredDevice device = FindMonitoredDevice(namespaceId, configuration);
            if (device == null || device.State == state)
                return;
            PluginDeviceStates oldState = device.State;
            device.State = state;
            DeviceStateChanged?.Invoke(this, new MonitoredDeviceStateChangedEventArgs(namespaceId, device.Configuration, oldState, state));
        }

        private MonitoredDevice FindMonitoredDevice(short namespaceId, XDocument configuration) =>
            configuration == null ? null : _monitoredDevices.FirstOrDefault(d => d.NamespaceId == namespaceId &&
                (XNode.DeepEquals(d.Configuration, configuration) || IsDevicesEqual(namespaceId, d.Configuration, configuration)));

        private class MonitoredDevice
        {
            public short NamespaceId;
            public XDocument Configuration;
            public PluginDeviceStates State = PluginDeviceStates.Unknown;
        }
    }
}
