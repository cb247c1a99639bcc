using System.Collections.Generic;
using System.Xml.Linq;
using TelmeVan.PluginManager.Enumerations;

namespace TelmeVan.PluginManager.Objects
{
    /// <summary>An action of a plug-in, with the namespaces it runs on and its configuration for each use in the client.</summary>
    public class PluginAction
    {
        public int ActionId { get; set; }

        public string Name { get; set; }

        public string PluginName { get; set; }

        public bool EnableTest { get; set; }

        public PluginActionExecutionType ExecutionType { get; set; }

        /// <summary>The namespaces the action runs on, with their names.</summary>
        public Dictionary<short, string> TargetNamespaceIds { get; set; } = new Dictionary<short, string>();

        public bool IsMonitorTransaction { get; set; }
        public bool IsMonitorControlDetails { get; set; }
        public bool IsAlarmAcknowledgement { get; set; }
        public bool IsMapping { get; set; }
        public bool IsTransactionsWithDeviceLinksReport { get; set; }

        public XDocument MonitorTransactionActionConfig { get; set; }
        public XDocument MonitorControlDetailActionConfig { get; set; }
        public XDocument AlarmAcknowledgementActionConfig { get; set; }
        public XDocument MappingActionConfig { get; set; }
        public XDocument TransactionsWithDeviceLinksReportActionConfig { get; set; }

        public override string ToString() => PluginName + ": " + Name;
    }
}
