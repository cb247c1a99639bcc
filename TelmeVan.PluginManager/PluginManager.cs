using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Xml.Linq;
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

        public PluginManager(string pluginFolder)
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
        /// How many devices of the node's namespace may be added: the namespace's count under a
        /// device; one for a top device under the driver root.
        /// </summary>
        public int GetAllowedCount(string uiId, bool maxItems)
        {
            PluginNamespace ns = GetNamespace(uiId);
            if (ns == null)
                return 0;
            return maxItems ? ns.AllowedCount : 1;
        }

        /// <summary>The devices that the plug-in finds under a device: the top nodes of its &lt;addnodes&gt; answer.</summary>
        public List<PluginNode> DiscoverDeviceDescendents(short namespaceId, int nodeId, XDocument configuration)
        {
            XDocument nodes = GetNamespace(namespaceId)?.Plugin.DiscoverDescendents(namespaceId, configuration);
            if (nodes?.Root == null)
                return new List<PluginNode>();
            return nodes.Root.Elements("node").Select(PluginNode.Parse).ToList();
        }

        public bool IsDevicesEqual(short namespaceId, XDocument configuration1, XDocument configuration2) =>
            GetNamespace(namespaceId)?.Plugin.IsDevicesEqual(namespaceId, configuration1, configuration2) ?? false;

        public FrameworkElement GetDeviceConfigurationControl(string uiId, XDocument configuration)
        {
            PluginNamespace ns = GetNamespace(uiId);
            return (FrameworkElement)ns?.Plugin.GetDeviceConfigurationControl(ns.Id, configuration);
        }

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
            return (FrameworkElement)ns?.Plugin.GetActionConfigurationControl(actionId, ns.Id, actionConfiguration, deviceConfiguration);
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
    }
}
