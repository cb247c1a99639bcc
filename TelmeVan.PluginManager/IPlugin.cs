using System.Collections.Generic;
using System.Drawing;
using System.Xml.Linq;
using TelmeVan.PluginManager.Objects;

namespace TelmeVan.PluginManager
{
    /// <summary>
    /// What a plug-in's main class gives the plug-in manager. The manager makes one instance of
    /// each public class that implements it in the plug-in folder. Views are WPF FrameworkElements,
    /// handed over as object so that the contract also loads where WPF is absent (Mono).
    /// </summary>
    public interface IPlugin
    {
        string Name { get; }

        /// <summary>The device namespaces (node types) of the plug-in.</summary>
        IList<PluginNamespace> Namespaces { get; }

        /// <summary>The actions the plug-in runs on its devices.</summary>
        IList<PluginAction> Actions { get; }

        /// <summary>The view that edits a device of the namespace; a null configuration makes a new device.</summary>
        object GetDeviceConfigurationControl(short namespaceId, XDocument configuration);

        /// <summary>The configuration edited in the namespace's last device view.</summary>
        XDocument ReadDeviceConfiguration(short namespaceId, out bool refreshNeed);

        /// <summary>The devices under a device, as an &lt;addnodes&gt; document of nested &lt;node&gt; elements.</summary>
        XDocument DiscoverDescendents(short namespaceId, XDocument configuration);

        bool IsDevicesEqual(short namespaceId, XDocument configuration1, XDocument configuration2);

        object GetActionConfigurationControl(int actionId, short namespaceId, XDocument actionConfiguration, XDocument deviceConfiguration);

        /// <summary>The configuration edited in the action's last configuration view.</summary>
        XDocument ReadActionConfiguration(int actionId, short namespaceId);

        /// <summary>Runs an action on the client; returns the window content it shows, or null with a message.</summary>
        object ExecuteActionClientSide(int actionId, short namespaceId, XDocument deviceConfiguration,
            XDocument actionConfiguration, IDictionary<string, string> variables, out string message);

        Bitmap GetIcon(short namespaceId);
    }
}
