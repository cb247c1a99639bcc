namespace TelmeVan.PluginManager.Objects
{
    /// <summary>One device namespace (node type) of a plug-in.</summary>
    public class PluginNamespace
    {
        public short Id { get; set; }

        /// <summary>The UI id that the client's nodes of this namespace carry.</summary>
        public string UiID { get; set; }

        public string Name { get; set; }

        /// <summary>The name shown for all devices of the namespace.</summary>
        public string DisplayAllName { get; set; }

        public bool CanDelete { get; set; }

        /// <summary>Its children are found by discovery, not added by hand.</summary>
        public bool IsAutoDiscover { get; set; }

        public bool IsStateMonitored { get; set; }

        /// <summary>How many devices of the namespace one parent may hold.</summary>
        public int AllowedCount { get; set; }

        public IPlugin Plugin { get; set; }
    }
}
