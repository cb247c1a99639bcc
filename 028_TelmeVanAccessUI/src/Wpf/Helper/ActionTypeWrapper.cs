/*
 * Builds and serves lists of action types that combine enabled rows from the SCPActionTypes table
 * with actions reported by the plugin manager. Two static function wrappers, each given a
 * 15-second cacheTimeout, call the private loader with their own context. One builds the full list
 * of table types and all plugin actions, and the other is keyed by namespace id and holds only the
 * plugin actions targeting that namespace. The internal LoadActionTypes overloads just call Get on
 * these wrappers. Each row carries its list position, a plugin flag, an id, a name, a description
 * and a map keyed by namespace id.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Linq;

using TelmeVan.Access.Common;
using TelmeVan.PluginManager;
using TelmeVan.PluginManager.Objects;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Wpf.Helper
{
    public class ActionTypeWrapper
    {
        /// <summary>
        /// short.MinValue is the loader's marker for no namespace filter, so this list keeps every
        /// plugin action that survives the name filter.
        /// </summary>
        private static readonly CacheFunctionReturnValueWithTimeout<IList<ActionTypeWrapper>> CacheLoadAllActionTypes =
            new CacheFunctionReturnValueWithTimeout<IList<ActionTypeWrapper>>(
                cacheTimeout: new System.TimeSpan(0, 0, 15),
                functionToGetValue: () =>
                    {
                        using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                        {
                            return LoadActionTypes(context, true, short.MinValue);
                        }
                    });

        /// <summary>
        /// Passes false, so per-namespace lists hold no table types and start their Index at 0 with
        /// the plugin actions.
        /// </summary>
        private static readonly CacheFunctionReturnValueWithTimeout<short, IList<ActionTypeWrapper>> CacheLoadNamespaceActionTypes =
            new CacheFunctionReturnValueWithTimeout<short, IList<ActionTypeWrapper>>(
                cacheTimeout: new System.TimeSpan(0, 0, 15),
                functionToGetValueWithParameter: (short namespaceId) =>
                    {
                        using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                        {
                            return LoadActionTypes(context, false, namespaceId);
                        }
                    });

        /// <summary>
        /// Zero-based position of the row in the list it was loaded into, counting table types
        /// first and plugin actions after them.
        /// </summary>
        public int Index { get; set; }

        public bool IsPlugin { get; set; }

        public short Id { get; set; }

        public string Name { get; set; }

        public string Description { get; set; }

        /// <summary>
        /// For plugin rows this is the plugin action's TargetNamespaceIds; table rows leave it
        /// null.
        /// </summary>
        public IDictionary<short, string> MapNamespaceIdToUiId { get; set; }

        public ActionTypeWrapper()
        {
        }

        public ActionTypeWrapper(int index,
                                 bool isPlugin,
                                 short id,
                                 string name,
                                 string description,
                                 IDictionary<short, string> mapNamespaceIdToUiId)
        {
            Index = index;
            IsPlugin = isPlugin;
            Id = id;
            Name = name;
            Description = description;
            MapNamespaceIdToUiId = mapNamespaceIdToUiId;
        }

        /// <summary>
        /// Returns the all-types list through its wrapper, which builds the list with a context it
        /// opens itself.
        /// </summary>
        internal static IList<ActionTypeWrapper> LoadActionTypes(PremisysDataContext context)
        {
            return CacheLoadAllActionTypes.Get();
        }

        internal static IList<ActionTypeWrapper> LoadActionTypes(PremisysDataContext context, short namespaceId)
        {
            return CacheLoadNamespaceActionTypes.Get(namespaceId);
        }

        [SuppressMessage("Globalization", "CA1303:DoNotPassLiteralsAsLocalizedParameters", MessageId = "Parameter", Justification = "Descriptions are not pertinent here.")]
        [Localizable(false)]
        private static IList<ActionTypeWrapper> LoadActionTypes(PremisysDataContext context, bool includeMercuryActions, short namespaceId)
        {
            var actionTypeWrapperList = new List<ActionTypeWrapper>();

            var index = 0;

            if (includeMercuryActions)
            {
                // Takes only enabled rows, ordered by SCPActionType_ID, so table types get Index
                // 0, 1, 2 and so on in id order before any plugin action.
                actionTypeWrapperList = (from actionTypes in context.SCPActionTypes
                                         where actionTypes.Enabled == true
                                         orderby actionTypes.SCPActionType_ID
                                         select new ActionTypeWrapper
                                         {
                                             Id = actionTypes.SCPActionType_ID,
                                             Name = actionTypes.TypeName,
                                             Description = actionTypes.TypeDescription,
                                             IsPlugin = false
                                         }).ToList<ActionTypeWrapper>();

                foreach (var actionTypeWrapper in actionTypeWrapperList)
                {
                    actionTypeWrapper.Index = index++;
                }
            }

            // Drops two plugin actions by exact name match; any other name passes.
            var pluginActions = (from action in PluginManager.PluginManager.Instance.Actions
                                 where (action.Name != "Start Recording" && 
                                        action.Name != "Stop Recording")
                                 select action).ToList<PluginAction>();
            
            // With no plugin actions, the table list is returned as is, which may be empty.
            if (pluginActions == null || pluginActions.Count <= 0)
            {
                return actionTypeWrapperList;
            }

            // Keeps actions whose TargetNamespaceIds has this namespace as a key; short.MinValue
            // skips this step.
            if (namespaceId != short.MinValue)
            {
                pluginActions = pluginActions
                    .Where((action) => action.TargetNamespaceIds.ContainsKey(namespaceId)).ToList<PluginAction>();
            }

            if (pluginActions.Count > 0)
            {
                // Index continues from the table rows: with 3 table types (0 to 2) and 2 plugin
                // actions, the plugins get 3 and 4. Plugin rows get an empty description and their
                // ActionId cast to short.
                actionTypeWrapperList.AddRange(from action in pluginActions
                                               select new ActionTypeWrapper(index++,
                                                                            true,
                                                                            (short)action.ActionId,
                                                                            action.Name,
                                                                            string.Empty,
                                                                            action.TargetNamespaceIds));
            }

            return actionTypeWrapperList;
        }
    }
}
