using System.Windows;

namespace TelmeVan.PluginManager.Objects
{
    /// <summary>
    /// The window in which a plug-in's client-side action runs for one device (its namespace and
    /// node). A host may show it docked, without its lock button.
    /// </summary>
    public class ClientActionWindow : Window
    {
        public ClientActionWindow(int actionId, short namespaceId, short nodeId)
        {
            ActionId = actionId;
            NamespaceId = namespaceId;
            NodeId = nodeId;
        }

        public int ActionId { get; }

        public short NamespaceId { get; }

        public short NodeId { get; }

        /// <summary>Whether the lock button, which keeps the window open, is shown.</summary>
        public bool IsLockButtonVisible { get; set; } = true;

        /// <summary>Whether the window is locked open.</summary>
        public bool IsLock { get; set; }
    }
}
