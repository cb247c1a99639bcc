/*
 * Answers the hardware Quick Search box. GetAllowedNodes picks a filter from the type of the
 * calling form, builds a parameterized query with one NAME LIKE condition per term, and runs it
 * against the system database for the current user. Each returned row is kept only when
 * IsSearchable accepts its namespace ID for that filter. IsSearchable combines one of two
 * hard-coded ID maps with the namespace list that the lazily created singleton loads once. For
 * MonitorHW forms, SCP and channel rows tied to SCPs of type 128 are then removed. TreeType,
 * IsTreeNode and IsSearchable all read that same cached namespace list.
 */
namespace TelmeVan.AccessUI
{
    using System;
    using AppContext = TelmeVan.AppContext;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.SqlClient;
    using System.Linq;
    using System.Threading;
    using Access.Common;
    using Common.Security;
    using ObjectItems;
    using Premisys;

    /// <summary>
    /// Singleton helper that assists in Quick Search box functions and basic parsing of query terms.
    /// </summary>
    public class HwSearchHelper
    {
        /// <summary>
        /// The always equal clause
        /// </summary>
        private const string AlwaysEqual = "1=1";

        /// <summary>
        /// Singleton storage
        /// </summary>
        private static HwSearchHelper _instance;

        /// <summary>
        /// The loaded namespaces
        /// </summary>
        private readonly List<NameSpace> _nameSpaces;

        /// <summary>
        /// Monitors the control searchable namespace map.
        /// </summary>
        /// <returns>The dictionary</returns>
        private static Dictionary<short, bool> MonitorControlSearchableNamespaceMap()
        {
            // Maps a namespace ID to its searchable flag for the MonitorHW form. A false entry
            // hides that namespace even when its tree type and collection checks pass. A new
            // dictionary is built on every call, so a caller may add to it without affecting later
            // lookups.
            var nameSpaceMap = new Dictionary<short, bool>
            {
                { 187, false },
                { 183, false },
                { 211, false },
                { 213, false },
                { 185, false },
                { 203, false },
                { 207, false },
                { 1, true },
                { 3, true },
                { 5, true },
                { 7, true },
                { 9, true },
                { 11, false },
                { 13, false },
                { 17, false },
                { 19, false },
                { 21, false },
                { 27, true },
                { 29, true },
                { 33, true },
                { 35, false },
                { 43, true },
                { 47, false },
                { 64, false },
                { 68, false },
                { 70, true },
                { 72, true },
                { 92, false },
                { 94, false },
                { 96, false },
                { 98, false },
                { 100, true },
                { 102, true },
                { 107, true },
                { 109, true },
                { 113, true },
                { 115, false },
                { 117, false },
                { 119, true },
                { 121, false },
                { 123, false },
                { 125, true },
                { 129, true },
                { 141, true },
                { 152, true },
                { 163, false },
                { 164, false },
                { 165, false },
                { 167, true },
                { 170, false },
                { 172, true },
                { 178, false },
                { 180, false },
                { 182, true },
                { 184, true },
                { 186, true },
                { 209, false },
                { 210, true },
                { 212, true },
                { 205, false }
            };

            return nameSpaceMap;
        }

        /// <summary>
        /// Hardware Configuration Searchable Namespace Map
        /// </summary>
        /// <returns>The dictionary</returns>
        private static Dictionary<short, bool> HardwareConfigSearchableNamespaceMap()
        {
            // The ConfigHW counterpart of the monitor map, with every listed flag true. 205 is
            // left out of this literal because IsSearchable adds it per role, and Dictionary.Add
            // throws on a duplicate key.
            var nameSpaceMap = new Dictionary<short, bool>
            {
                { 187, false },
                { 183, false },
                { 211, false },
                { 213, false },
                { 185, false },
                { 203, false },
                { 207, false },
                { 1, true },
                { 3, true },
                { 5, true },
                { 7, true },
                { 9, true },
                { 11, true },
                { 13, true },
                { 17, true },
                { 19, true },
                { 21, true },
                { 27, true },
                { 29, true },
                { 33, true },
                { 35, true },
                { 43, true },
                { 47, true },
                { 64, true },
                { 68, true },
                { 70, true },
                { 72, true },
                { 92, true },
                { 94, true },
                { 96, true },
                { 98, true },
                { 100, true },
                { 102, true },
                { 107, true },
                { 109, true },
                { 113, true },
                { 115, true },
                { 117, true },
                { 119, true },
                { 121, true },
                { 123, true },
                { 125, true },
                { 129, true },
                { 141, true },
                { 152, true },
                { 163, true },
                { 165, true },
                { 167, true },
                { 170, true },
                { 172, true },
                { 178, true },
                { 180, true },
                { 182, true },
                { 184, true },
                { 186, true },
                { 209, true },
                { 210, true },
                { 212, true }
            };

            return nameSpaceMap;
        }

        /// <summary>
        /// Gets the instance.
        /// </summary>
        /// <value>The instance.</value>
        public static HwSearchHelper Instance
        {
            get
            {
                // The first access after the application context is initialized loads the namespace
                // list once for the lifetime of the application. Namespaces added to the database
                // later are not seen.
                if (_instance == null || _instance._nameSpaces == null)
                {
                    // Replaces an instance whose constructor ran before the application context
                    // was ready, so the new constructor call retries the namespace load.
                    _instance = new HwSearchHelper();
                }

                return _instance;
            }
        }

        /// <summary>
        /// Gets the type of the tree.
        /// </summary>
        /// <param name="namespaceId">The namespace identifier.</param>
        /// <returns>The tree type value</returns>
        public TreeType TreeType(short namespaceId)
        {
            // SingleOrDefault throws InvalidOperationException if the loaded list holds two
            // namespaces with this ID. An ID not in the list yields 0, which IsSearchable treats
            // as not searchable.
            var loadedNamespace = _nameSpaces.SingleOrDefault(ns => ns.NameSpace_ID == namespaceId);
            if (loadedNamespace == null)
            {
                return 0;
            }

            // The stored tree type is cast straight to the enum without checking that it is a
            // defined member.
            return (TreeType)loadedNamespace.TreeType;
        }

        /// <summary>
        /// Determines whether [is tree node] [the specified namespace identifier].
        /// </summary>
        /// <param name="namespaceId">The namespace identifier.</param>
        /// <returns>
        ///   <c>true</c> if [is tree node] [the specified namespace identifier]; otherwise, <c>false</c>.
        /// </returns>
        public bool IsTreeNode(short namespaceId)
        {
            // An unknown ID counts as not a tree node rather than an error, but duplicate IDs
            // still throw through SingleOrDefault.
            var loadedNamespace = _nameSpaces.SingleOrDefault(ns => ns.NameSpace_ID == namespaceId);
            return loadedNamespace != null && loadedNamespace.IsTreeNode;
        }

        /// <summary>
        /// Determines whether the specified hardware search filter is searchable.
        /// </summary>
        /// <param name="hardwareSearchFilter">The hardware search filter.</param>
        /// <param name="namespaceSpec">The namespace specifier.</param>
        /// <returns>Whether the target is state-searchable</returns>
        private bool IsSearchable(HardwareSearchTarget hardwareSearchFilter, short namespaceSpec)
        {
            // Checks run in a fixed order: filter validity, tree type, collection flag, the
            // per-filter ID map, then the high-ID rule. The first check that decides returns.
            // GetAllowedNodes returns before calling here when its filter is Unknown, so this
            // throw does not occur on that path.
            if (hardwareSearchFilter == HardwareSearchTarget.Unknown)
            {
                throw new NotImplementedException(string.Format("Unknown Search Filter specification {0}", hardwareSearchFilter));
            }

            // A namespace missing from the loaded list, or one with tree type 0, is not searchable
            // whatever the maps say.
            if (TreeType(namespaceSpec) == 0)
            {
                return false;
            }

            // On reaching this line, TreeType has already found the namespace, so this lookup is
            // non-null here. Collection namespaces are excluded before the maps are consulted.
            var nameSpace = _nameSpaces.FirstOrDefault(n => n.NameSpace_ID == namespaceSpec);
            if (nameSpace != null)
            {
                if (nameSpace.IsCollection || nameSpace.TreeType == 0)
                {
                    return false;
                }
            }

            Dictionary<short, bool> targetMap = null;

            switch (hardwareSearchFilter)
            {
                case HardwareSearchTarget.HardwareConfig:
                    targetMap = HardwareConfigSearchableNamespaceMap();
		            // Namespace 205 is searchable in the hardware configuration view only when the
		            // current thread principal is in the security administrator role. Because the
		            // map is rebuilt on each call, this role check runs again for every row.
		            targetMap.Add(205, Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator));
                    break;
                case HardwareSearchTarget.MonitorControl:
                    targetMap = MonitorControlSearchableNamespaceMap();
                    break;
                default:
                    break;
            }

            // Guards the default branch of the switch, which leaves targetMap null and so reports
            // the namespace as not searchable.
            if (targetMap == null)
            {
                return false;
            }

            // An explicit map entry wins, including a false one, so a listed ID never reaches the
            // rules below. Example: ID 11 returns true for ConfigHW and false for MonitorHW.
            if (targetMap.ContainsKey(namespaceSpec))
            {
                return targetMap[namespaceSpec];
            }

            // An ID that is absent from the map but is 1024 or above is accepted when its
            // namespace is loaded and not a collection. For example, ID 1030 with a non-zero tree
            // type returns true under both filters.
            var matchingNamespace = _nameSpaces.FirstOrDefault(n => n.NameSpace_ID == namespaceSpec);
            if (namespaceSpec >= 1024 && matchingNamespace != null)
            {
                return !matchingNamespace.IsCollection;
            }

            // Any other unmapped ID below 1024 is logged and treated as not searchable. The
            // message is written once per matching row, not once per search.
            var message = string.Format("Unrecognized Namespace {0} while applying filter to Quick Search results", namespaceSpec);
            AppContext.One.Logger.Log(message);

            return false;
        }

        /// <summary>
        /// Prevents a default instance of the <see cref="HwSearchHelper"/> class from being created.
        /// </summary>
        private HwSearchHelper()
        {
            // If the application context is not initialized at first access, _nameSpaces stays
            // null and that instance is replaced on a later access.
            if (AppContext.One != null && AppContext.One.IsInitialized)
            {
                // Namespaces are read through the data context and materialized with ToList, so
                // the list stays usable after the context is disposed.
                using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    _nameSpaces = dataContext.NameSpaces.ToList();
                }
            }
        }

        /// <summary>
        /// Types of search filters based on opened dialog
        /// </summary>
        private enum HardwareSearchTarget
        {
            /// <summary>
            /// Hardware Config
            /// </summary>
            HardwareConfig,

            /// <summary>
            /// Monitor Hardware
            /// </summary>
            MonitorControl,

            /// <summary>
            /// Unknown
            /// </summary>
            Unknown
        }

        /// <summary>
        /// Retrieves a filter based on the active parent form.
        /// </summary>
        /// <param name="parentForm">The parent form.</param>
        /// <returns>The <see cref="HardwareSearchTarget"/></returns>
        private static HardwareSearchTarget GetSearchFilterType(HardwareComponentTreeBase parentForm)
        {
            // The form type alone picks the filter. Any other form, including a null one, gets
            // Unknown, and GetAllowedNodes then returns an empty list.
            if (parentForm is ConfigHW)
            {
                return HardwareSearchTarget.HardwareConfig;
            }

            if (parentForm is MonitorHW)
            {
                return HardwareSearchTarget.MonitorControl;
            }

            return HardwareSearchTarget.Unknown;
        }

        /// <summary>
        /// Builds the search clause for terms.
        /// </summary>
        /// <param name="numberOfTerms">The number of terms.</param>
        /// <returns>A string contained search terms in the form of (NAME LIKE @p0), ...</returns>
        private static string BuildSearchClauseForTerms(int numberOfTerms)
        {
            // Example: numberOfTerms 2 gives " (NAME LIKE @p0) AND  (NAME LIKE @p1)", so every
            // term must match the name. A count of 0 gives an empty string.
            var terms = Enumerable.Range(0, numberOfTerms).ToList();
            var searchClause = string.Join(" AND ", terms.Select(t => string.Format(" (NAME LIKE @p{0})", t)));

            return searchClause;
        }

        /// <summary>
        /// Generates the SQL select.
        /// </summary>
        /// <param name="searchTerms">The search terms.</param>
        /// <returns>The parameterized SQL code</returns>
        private static string GenerateSqlSelect(string[] searchTerms)
        {
            // The parameter names @p0 to @pN-1 produced here must line up with the parameters that
            // GetAllowedNodes adds in the same index order.
            var termCount = searchTerms.Length;
            var searchClause = BuildSearchClauseForTerms(termCount);

            // With no terms, the wrapped clause would be "()", which SQL Server rejects. Using 1=1
            // keeps the statement valid and matches every node that the other conditions allow.
            if (string.IsNullOrWhiteSpace(searchClause))
            {
                searchClause = AlwaysEqual;
            }

            // The parentheses keep the ANDed term conditions grouped as one condition when they
            // are appended after the fixed conditions.
            searchClause = "(" + searchClause + ")";

            // Only the clause text is formatted into the statement; search text and the user ID
            // arrive as parameters. GetAllowedNodes reads the columns by ordinal 0 to 3 in the
            // order Node_Id, Namespace_ID, Name, TypeName. Rows come back ordered by name and then
            // by type name.
            return
                string.Format(
                    "SELECT Node_Id, N.Namespace_ID, Name, NS1.TypeName FROM Node N JOIN NameSpace NS1 ON N.NameSpace_ID = NS1.NameSpace_ID WHERE (ISNULL(N.Parent_NameSpace_ID,0) NOT IN (153,154)) AND ((N.IsSystemGenerated = 0) OR (N.IsSystemGenerated = 1 AND N.NameSpace_ID = 9)) AND	dbo.HasPermission(N.NameSpace_ID, Node_ID, @userId) = 1 AND NOT (N.UI_ID LIKE 'TelmeVan.AccessUI.MonitorPoint' AND ISNULL(N.Parent_NameSpace_ID,0) IN (153, 154,158,159,160,161)) AND N.NameSpace_ID <> 45 AND {0} ORDER BY N.Name, NS1.TypeName",
                    searchClause);
        }

        /// <summary>
        /// Removes the ralvaria items.
        /// </summary>
        /// <param name="unfilteredResults">The unfiltered results.</param>
        /// <returns>Updated search results</returns>
        private List<HardwareQuickSearchResult> RemoveRalvariaItems(List<HardwareQuickSearchResult> unfilteredResults)
        {
            // Collects the SCP IDs and channel IDs of every SCP row whose SCPType_ID is 128, using
            // one database read.
            List<short> ralvariaScps = null;
            List<short> ralvariaChannels = null;

            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // ToList loads the matching SCP rows once, so both projections below work on the
                // in-memory list rather than querying again.
                var scpsViaLinq = dataContext.SCPs.Where(s => s.SCPType_ID == 128).ToList();
                ralvariaScps = scpsViaLinq.Select(s => s.SCP_ID).Distinct().ToList();
                ralvariaChannels = scpsViaLinq.Select(s => s.Channel_ID).Distinct().ToList();
            }

            // A result is removed when its namespace is SCP and its node ID is one of those SCP
            // IDs, or when its namespace is Channel and its node ID is one of those channel IDs.
            var matchingScps =
                from qs in unfilteredResults
                where qs.NamespaceId == NameSpaceIdEnum.SCP && ralvariaScps.Contains(qs.NodeId)
                select qs;

            var matchingChannels =
                from qs in unfilteredResults
                where qs.NamespaceId == NameSpaceIdEnum.Channel && ralvariaChannels.Contains(qs.NodeId)
                select qs;

            // The list passed in is modified in place, and the same instance is returned to the
            // caller.
            unfilteredResults.RemoveAll(i => matchingScps.Contains(i));
            unfilteredResults.RemoveAll(i => matchingChannels.Contains(i));


            return unfilteredResults;
        }

        /// <summary>
        /// Gets the allowed nodes.
        /// </summary>
        /// <param name="parentForm">The parent form.</param>
        /// <param name="searchTerms">The search terms.</param>
        /// <returns>A list of <see cref="HardwareQuickSearchResult"/>search results</returns>
        public List<HardwareQuickSearchResult> GetAllowedNodes(HardwareComponentTreeBase parentForm, string[] searchTerms)
        {
            // An empty list is returned, without opening a connection, when the form type is not
            // recognised.
            var results = new List<HardwareQuickSearchResult>();

            var searchFilterType = GetSearchFilterType(parentForm);
            if (searchFilterType == HardwareSearchTarget.Unknown)
            {
                return results;
            }

            // One connection is opened per search. The using blocks close the reader, command and
            // connection even when a read throws.
            using (var connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                connection.Open();

                var selectCommand = GenerateSqlSelect(searchTerms);

                using (var command = new SqlCommand(selectCommand, connection))
                {
                    command.CommandType = CommandType.Text;
                    // The current principal's identity is cast to IDIdentity, which throws
                    // InvalidCastException for any other identity type. Its UserId feeds
                    // dbo.HasPermission inside the query.
                    command.Parameters.AddWithValue("@userId", ((TelmeVan.Common.Security.IDIdentity)Thread.CurrentPrincipal.Identity).UserId);

                    for (var searchTermIndex = 0; searchTermIndex < searchTerms.Length; searchTermIndex++)
                    {
                        // Each term goes through QuickSearchTermHelper and is then wrapped in % on
                        // both sides, so it matches anywhere in the name. The term at index i
                        // becomes parameter pi.
                        var escapedSearchTerm = QuickSearchTermHelper.EscapeQuickSearchTerm(searchTerms[searchTermIndex]);
                        command.Parameters.AddWithValue(string.Format("p{0}", searchTermIndex), "%" + escapedSearchTerm + "%");
                    }

                    using (var reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // GetInt16 does no conversion, so Namespace_ID and Node_Id must come
                            // back as smallint values, or an InvalidCastException is thrown.
                            var namespaceId = reader.GetInt16(1);
                            // Filtering by namespace happens in memory, row by row, after the
                            // database has already applied the term, permission and exclusion
                            // conditions.
                            if (IsSearchable(searchFilterType, namespaceId))
                            {
                                var result = new HardwareQuickSearchResult(
                                    reader.GetString(2),
                                    reader.GetInt16(0),
                                    namespaceId,
                                    reader.GetString(3));

                                results.Add(result);
                            }
                        }
                    }
                }
            }

            // The type-128 SCP removal applies only to MonitorHW. It runs after namespace
            // filtering and makes a second database read.
            if (parentForm is MonitorHW)
            {
                results = RemoveRalvariaItems(results);
            }

            return results;
        }
    }
}
