/*
 * Holds one plugin variable's id, display name, database name and type string. The database name
 * and the type are marked Localizable(false), so only the display name is open to translation.
 */
using System.ComponentModel;

namespace TelmeVan.LookupTables
{
    public class PluginVariablesTable
    {
        public PluginVariablesTable(
            int pluginVariableId,
            string pluginVariableName,
            [Localizable(false)]
            string pluginVariableDBName,
            [Localizable(false)]
            string pluginVariableType)
        {
            PluginVariableId = pluginVariableId;
            PluginVariableName = pluginVariableName;
            PluginVariableDBName = pluginVariableDBName;
            // The type is kept as a string rather than a Type, so any parsing or comparison
            // happens in the calling code.
            PluginVariableType = pluginVariableType;
        }

        public int PluginVariableId { get; private set; }
        public string PluginVariableName { get; private set; }
        public string PluginVariableDBName { get; private set; }
        public string PluginVariableType { get; private set; }
    }
}
