/*
 * Resolves a plugin action's configuration document and the plugin action that serves a device
 * link. Each lookup that finds nothing goes through ThrowIfNull with a message naming the action
 * or link.
 */
using System.ComponentModel;
using System.Linq;
using System.Xml.Linq;
using TelmeVan.Extensions;
using TelmeVan.PluginManager.Objects;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Extensions
{
    internal static class PluginExtensions
    {
        [Localizable(false)]
        public static XDocument GetActionConfiguration(this PluginAction action)
        {
            // The first flag that is set wins, in this order: monitor transaction, alarm
            // acknowledgement, monitor control details, mapping, then the device-link transactions
            // report. If none is set, the value is null.
            return (action.IsMonitorTransaction ? action.MonitorTransactionActionConfig :
                action.IsAlarmAcknowledgement ? action.AlarmAcknowledgementActionConfig :
                action.IsMonitorControlDetails ? action.MonitorControlDetailActionConfig : 
                action.IsMapping ? action.MappingActionConfig : action.IsTransactionsWithDeviceLinksReport
                    ? action.TransactionsWithDeviceLinksReportActionConfig
                    : null)
                .ThrowIfNull($"No action configuration found for the plugin action: {action}");
        }

        [Localizable(false)]
        public static PluginAction GetPluginAction(this PluginPointDeviceLink deviceLink)
        {
            // Takes the first of the plugin manager's actions whose TargetNamespaceIds has the
            // link's device namespace as a key.
            return
                PluginManagerInstance.Actions.FirstOrDefault(
                    action => action.TargetNamespaceIds.ContainsKey(deviceLink.PluginDeviceNamespace_Id))
                    .ThrowIfNull($"No plugin action found for the device link: {deviceLink}");
        }

        private static readonly PluginManager.PluginManager PluginManagerInstance = PluginManager.PluginManager.Instance;
    }
}
