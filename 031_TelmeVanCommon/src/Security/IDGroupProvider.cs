/*
 * Manages security groups in the system database: groups, their role rules, screen layouts, member
 * users and cardholder filters are created, rewritten, queried and deleted through a
 * PremisysDataContext opened per call. Initialize must run first, because it resolves _context,
 * and the instance methods that reach the database take their connection string from
 * _context.Settings. The per-object permission check instead goes through a nested cache that
 * keeps whether a user is a security administrator and the user's namespace permission rows. It
 * falls back to full permission when the user is an administrator or no row matches. The
 * hardware-group check decides only from a supplied map of group security settings and the current
 * thread principal.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Data.Linq;
using System.Linq;
using System.Threading;
using TelmeVan.Access.Common;
using TelmeVan.LookupTables;
using TelmeVan.Premisys;

namespace TelmeVan.Common.Security
{
    public partial class IDGroupProvider : GroupProvider
    {
        /// <summary>
        /// Stays null until InitializeAppContext assigns it. It is volatile so that the
        /// double-checked lock there publishes the assigned context to other threads.
        /// </summary>
        private volatile IAppContext _context;

        [Localizable(false)]
        private string _applicationName = "TelmeVan Keystone";

        public override string ApplicationName
        {
            get => _applicationName;
            set => _applicationName = value;
        }

        /// <summary>
        /// Guards only the one-time assignment of _context.
        /// </summary>
        private object _lock = new object();

        /// <summary>
        /// Writes one group's rules, layouts, users and cardholder filters. Role rules use their
        /// own context and are committed first. Layouts and users then go through procedure calls
        /// on dataContext. The group's existing filter links are deleted and committed before the
        /// new ones are queued, so the passed names replace the old links rather than adding to
        /// them.
        /// </summary>
        private void AddGroupInformation(PremisysDataContext dataContext, int groupId, int[] roleIds, Guid[] users, string[] screenDesigns, string[] cardholderFilters)
        {
            using (PremisysDataContext smallPermContext = new PremisysDataContext(_context.Settings.SystemDBConnStr))
            {
                // Each role id must exist in LookupTable.SysRole. First throws for an unknown id
                // during this loop, so SubmitChanges below is never reached and none of the queued
                // rules are saved.
                foreach (SysRoleTable eType in roleIds.Select(r => LookupTable.SysRole.First(sr => sr.SysRoleId == r)))
                {
                    GroupRule grcType = new GroupRule();
                    grcType.group_id = groupId;
                    grcType.rule_id = eType.SysRoleId;
                    smallPermContext.GroupRules.InsertOnSubmit(grcType);
                }

                smallPermContext.SubmitChanges();
            }

            foreach (String layout in screenDesigns)
                dataContext.ID_AddGroupLayoutById(groupId, layout);

            foreach (Guid user in users)
                dataContext.ID_UserGroupCreate(groupId, user);

            // Removes every current cardholder-filter link of the group, so an empty
            // cardholderFilters array leaves the group with none.
            var existingGroups = dataContext.GroupFilterCardholders.Where(groupFilterCardholder => groupFilterCardholder.Group_ID == groupId);
            dataContext.GroupFilterCardholders.DeleteAllOnSubmit(existingGroups.AsEnumerable());

            dataContext.SubmitChanges();

            // Names with no stored CardholderFilter are skipped silently. For example, with
            // {"A","B"} where only "A" is stored, the group ends with a single link to A's id.
            foreach (string cardholderFilter in cardholderFilters)
            {
                GroupFilterCardholder groupFilter = new GroupFilterCardholder();
                groupFilter.Group_ID = groupId;
                var storedFilter = dataContext.CardholderFilters
                    .Where(filters => filters.Name == cardholderFilter).FirstOrDefault();
                if (storedFilter == null)
                    continue;
                groupFilter.CardholderFilter_ID = storedFilter.CardholderFilter_ID;
                dataContext.GroupFilterCardholders.InsertOnSubmit(groupFilter);
            }

            dataContext.SubmitChanges();
        }

        /// <summary>
        /// Prefers AppContext.One when its Settings are loaded. Otherwise it initializes
        /// WebAppContext.One if needed and uses that. The second null check inside the lock stops
        /// two threads that both passed the outer check from assigning twice.
        /// </summary>
        private void InitializeAppContext()
        {
            if (_context == null)
            {
                lock (_lock)
                {
                    if (_context == null)
                    {
                        if (AppContext.One.Settings != null)
                        {
                            _context = AppContext.One;
                        }
                        else
                        {
                            if (!WebAppContext.One.IsInitialized)
                                WebAppContext.One.Initialize();
                            _context = WebAppContext.One;
                        }
                    }
                }
            }
        }

        #region GroupProvider Overrides

        /// <summary>
        /// Calls ID_UserGroupCreate once per user and group pair, so 2 users and 3 groups make 6
        /// calls. No SubmitChanges is issued here.
        /// </summary>
        public override void AddUsersToGroups(Guid[] users, int[] groups)
        {
            using (PremisysDataContext permContext = new PremisysDataContext(_context.Settings.SystemDBConnStr))
            {
                foreach (Guid user in users)
                {
                    foreach (int group in groups)
                    {
                        permContext.ID_UserGroupCreate(group, user);
                    }
                }
            }
        }

        /// <summary>
        /// Returns null rather than an array, so callers must handle null.
        /// </summary>
        public override string[] FindUsersInGroup(string group, string usernameToMatch)
        {
            return null;
        }

        public override void CreateGroup(string groupName, string description, int[] roleIds, Guid[] users,
            string[] layouts, string[] cardholderFilters, string timeperiod)
        {
            using (PremisysDataContext permContext = new PremisysDataContext(_context.Settings.SystemDBConnStr))
            {
                //adding the group
                int? newId = null;
                // The procedure returns the new group's id through the ref argument. If it leaves
                // it null, int.MinValue is passed on as the group id.
                permContext.ID_AddGroup(groupName, description, timeperiod, ref newId);

                //editing the group information
                AddGroupInformation(permContext, newId ?? int.MinValue, roleIds, users, layouts, cardholderFilters);
            }
        }

        /// <summary>
        /// Because rules, users and layouts are cleared before AddGroupInformation runs, the lists
        /// passed in replace the group's previous settings instead of merging with them. Cardholder
        /// filters are replaced inside AddGroupInformation.
        /// </summary>
        public override void UpdateGroup(int groupId, string groupName, string description, int[] roleIds, Guid[] users,
            string[] layouts, string[] cardholderFilters, string timeperiod)
        {
            using (PremisysDataContext permContext = new PremisysDataContext(_context.Settings.SystemDBConnStr))
            {
                //editing the group information
                permContext.ID_EditGroup(groupId, groupName, description, timeperiod);

                //clearing the access rules, users, and layouts of the group
                permContext.ClearGroupRulesById(groupId);
                permContext.ID_UserGroupDelete(groupId, null);
                permContext.ID_ClearGroupLayoutsById(groupId);

                //adding the group information
                AddGroupInformation(permContext, groupId, roleIds, users, layouts, cardholderFilters);
            }
        }

        /// <summary>
        /// Matches groups by display_name, so every group with that name is removed, together with
        /// its user links, layouts and rules, in one SubmitChanges. Groups that still have members
        /// are deleted as well. Any exception, including one from opening the context, yields false
        /// instead of propagating.
        /// </summary>
        public override bool DeleteGroup(string groupName, bool throwOnPopulatedGroup)
        {
            var result = false;
            try
            {
                using (PremisysDataContext permContext = new PremisysDataContext(_context.Settings.SystemDBConnStr))
                {
                    try
                    {
                        // These queries are not run here. DeleteAllOnSubmit enumerates each one
                        // inside the inner try, so query failures are also caught and turned into
                        // false.
                        var usergroupQuery = from groups in permContext.Groups
                                             join userGroups in permContext.UserGroups on groups.group_id equals userGroups.Group_ID
                                             where groups.display_name == groupName
                                             select userGroups;

                        var layoutQuery = from groups in permContext.Groups
                                          join groupLayouts in permContext.GroupLayouts on
                                              groups.group_id equals groupLayouts.group_id
                                          where groups.display_name == groupName
                                          select groupLayouts;

                        var groupRoleQuery = from groups in permContext.Groups
                                             join groupRoles in permContext.GroupRules on
                                                 groups.group_id equals groupRoles.group_id
                                             where groups.display_name == groupName
                                             select groupRoles;

                        var groupQuery = permContext.Groups.Where(groups => groups.display_name == groupName);

                        //Deleting the group and it's rules, layouts, and users.
                        permContext.UserGroups.DeleteAllOnSubmit(usergroupQuery);
                        permContext.GroupLayouts.DeleteAllOnSubmit(layoutQuery);
                        permContext.GroupRules.DeleteAllOnSubmit(groupRoleQuery);
                        permContext.Groups.DeleteAllOnSubmit(groupQuery);
                        permContext.SubmitChanges();
                        result = true;
                    }
                    catch (Exception)
                    {
                        result = false;
                    }
                }
            }
            catch (Exception)
            {
                result = false;
            }

            return result;
        }

        /// <summary>
        /// Returns the display names of all groups, or an empty array when the table is empty.
        /// </summary>
        public override string[] GetAllGroups()
        {
            var groups = new string[0];
            using (var permContext = new PremisysDataContext(_context.Settings.SystemDBConnStr))
            {
                var query = from g in permContext.Groups
                            select g.display_name;
                groups = query.ToArray();
            }

            return groups;
        }

        /// <summary>
        /// True when GetGroupsForUser returns at least one group for the user.
        /// </summary>
        public override bool IsUserInGroup(string username)
        {
            return GetGroupsForUser(username).Length > 0;
        }

        /// <summary>
        /// Returns the opposite of GroupExists, testing the same display_name equality with Any.
        /// </summary>
        public override bool IsGroupNameAvailable(string groupName)
        {
            var result = false;
            using (var permContext = new PremisysDataContext(_context.Settings.SystemDBConnStr))
            {
                var query = from groups in permContext.Groups
                            where groups.display_name == groupName
                            select groups;
                result = !query.Any();
            }

            return result;
        }

        public override void RemoveUsersFromGroups(Guid[] userGuids, int[] allGroups)
        {
            //hack to remove null type warning (from SqlMetal generated code, marked as known issue).
            #pragma warning disable 0612

            using (var permContext = new PremisysDataContext(_context.Settings.SystemDBConnStr))
            {
                foreach (var userGuid in userGuids)
                {
                    foreach (var groupId in allGroups)
                    {
                        permContext.ID_UserGroupDelete(groupId, userGuid);
                    }
                }
            }
            #pragma warning restore 0612
        }

        public override bool GroupExists(string groupName)
        {
            var result = false;
            using (PremisysDataContext permContext = new PremisysDataContext(_context.Settings.SystemDBConnStr))
            {
                var query = from groups in permContext.Groups
                            where groups.display_name == groupName
                            select groups;
                result = query.Any();
            }

            return result;
        }

        /// <summary>
        /// Holds two caches, each built with a 30-second TimeSpan and a static loader. One is keyed
        /// by username for the administrator test. The other is keyed by a (namespace, username)
        /// tuple for that user's permission rows in the namespace.
        /// </summary>
        private class UserHasObjectPermissionCache
        {
            private readonly CacheFunctionReturnValueWithTimeout<string, bool> _isUserSecurityAdminCache =
                new CacheFunctionReturnValueWithTimeout<string, bool>(new TimeSpan(0, 0, 30),
                    IsUserSecurityAdministrator);

            private readonly CacheFunctionReturnValueWithTimeout<Tuple<string, string>, List<ID_UserNamespacePermissionResult>>
                _idUserNamespacePermissionResultCache =
                    new CacheFunctionReturnValueWithTimeout<Tuple<string, string>, List<ID_UserNamespacePermissionResult>>(
                        new TimeSpan(0, 0, 30), a => IdUserNamespacePermissionResult(a.Item1, a.Item2));

            /// <summary>
            /// For a non-administrator with a row whose NodeId equals databaseId, returns that
            /// row's four Effective values. SingleOrDefault throws if two rows share that NodeId.
            /// </summary>
            public ID_UserObjectPermissionResult GetIdUserObjectPermissionResult(int databaseId, string typeFullNamespace,
                string username)
            {
                var isAdmin = _isUserSecurityAdminCache.Get(username);
                if (!isAdmin)
                {
                    var namespacePermissions = _idUserNamespacePermissionResultCache.Get(Tuple.Create(typeFullNamespace, username));
                    var namespacePermission = namespacePermissions.Where(r => r.NodeId == databaseId).SingleOrDefault();

                    if (namespacePermission != null)
                    {
                        return new ID_UserObjectPermissionResult
                        {
                            EffectiveAdd = namespacePermission.EffectiveAdd,
                            EffectiveDelete = namespacePermission.EffectiveDelete,
                            EffectiveView = namespacePermission.EffectiveView,
                            EffectiveViewActions = namespacePermission.EffectiveViewActions
                        };
                    }
                }

                // if user is admin or there was no permission entry for the object itself on the namespace
                return new ID_UserObjectPermissionResult
                {
                    EffectiveAdd = 1,
                    EffectiveDelete = 1,
                    EffectiveView = 1,
                    EffectiveViewActions = 1
                };
            }
        }

        /// <summary>
        /// Static because the cache loaders are static and have no instance _context. It uses the
        /// same preference as InitializeAppContext but does not initialize WebAppContext.One.
        /// </summary>
        private static string SystemDbConnectionString()
        {
            IAppContext context = AppContext.One.Settings != null ? (IAppContext)AppContext.One : WebAppContext.One;
            return context.Settings.SystemDBConnStr;
        }

        /// <summary>
        /// Joins users, memberships and group rules in the database, then loads the whole join with
        /// ToList and matches rule_id against the in-memory SysRole lookup. The result is true when
        /// any row has the localized Security Administrator role name and the given user name. The
        /// username filter is applied only after all rows are loaded.
        /// </summary>
        private static bool IsUserSecurityAdministrator(string username)
        {
            using (PremisysDataContext datacontext = new PremisysDataContext(SystemDbConnectionString()))
            {
                var guidAssignedSecurityGroups =
                    from su in datacontext.SysUsers
                    join ug in datacontext.UserGroups on su.User_ID equals ug.User_ID
                    select new { su, ug };

                var joinAssignedSecurityGroupWithRules =
                    from ugg in guidAssignedSecurityGroups
                    join gr in datacontext.GroupRules on ugg.ug.Group_ID equals gr.group_id
                    select new { ugg, gr };

                var isUserAdmin =
                    joinAssignedSecurityGroupWithRules.ToList().Join(LookupTable.SysRole, grr => grr.gr.rule_id, sr => sr.SysRoleId, (grr, sr) => new { grr, sr }).
                    Any(srr => srr.sr.Name == CommonRes.IDGroupProvider_IsUserSecurityAdministrator_Security_Administrator &&
                        srr.grr.ugg.su.Name == username);

                return isUserAdmin;
            }
        }

        /// <summary>
        /// ToList runs the procedure and copies its rows before the context is disposed at the end
        /// of the using block.
        /// </summary>
        private static List<ID_UserNamespacePermissionResult> IdUserNamespacePermissionResult(string typeFullNamespace,
            string username)
        {
            using (PremisysDataContext datacontext = new PremisysDataContext(SystemDbConnectionString()))
            {
                return datacontext.ID_UserNamespacePermission(username, typeFullNamespace).ToList();
            }
        }

        public override bool UserHasObjectPermission(int databaseId, string typeFullNamespace, AccessPermissionType permissionType)
        {
            var permission = 0;
            // Uses the thread principal's name, or the configured AppContext.One username when
            // that name is null or empty.
            var username = String.IsNullOrEmpty(Thread.CurrentPrincipal.Identity.Name)
                ? AppContext.One.Settings.Username
                : Thread.CurrentPrincipal.Identity.Name;
            // One cache serves all callers of this provider instance, so a user's administrator
            // flag and namespace rows can be reused for calls made within the cache timeout.
            var userPermissions = _hasObjectPermissionCache.GetIdUserObjectPermissionResult(databaseId, typeFullNamespace, username);

            if (userPermissions != null)
            {
                switch (permissionType)
                {
                    case AccessPermissionType.View:
                        permission = userPermissions.EffectiveView;
                        break;
                    case AccessPermissionType.Delete:
                        permission = userPermissions.EffectiveDelete;
                        break;
                    case AccessPermissionType.Add:
                        permission = userPermissions.EffectiveAdd;
                        break;
                    case AccessPermissionType.ViewActions:
                        permission = userPermissions.EffectiveViewActions;
                        break;
                    // Any other permission type leaves 0, which makes the method return false.
                    default:
                        permission = 0;
                        break;
                }
            }
            
            // The Effective fields are integers, and Convert.ToBoolean maps any non-zero value to
            // true, for example 1 to true and 0 to false.
            return Convert.ToBoolean(permission);
        }

        /// <summary>
        /// Created once per provider and shared across threads and users.
        /// </summary>
        private readonly UserHasObjectPermissionCache _hasObjectPermissionCache = new UserHasObjectPermissionCache();

        /// <summary>
        /// Security administrators and an empty map always get true. Otherwise only the groups the
        /// current user belongs to are checked, and the first one lacking the requested flag ends
        /// the loop with false. For example, if the user is in G1 (view allowed) and G2 (view
        /// denied), a View check returns false once G2 is reached. If the user is in neither, it
        /// returns true.
        /// </summary>
        public override bool UserHasObjectPermission(Dictionary<int, GroupHardwareSecurity> mapGroupIdToSecurity, AccessPermissionType permissionType)
        {
            var userHasPermission = false;
            if (!Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator))
            {
                if (mapGroupIdToSecurity.Count > 0)
                {
                    var userPertainsInReaderGroup = false;
                    foreach (var item in mapGroupIdToSecurity)
                    {
                        //In order to in the group, it might be a hardware group (no display group)
                        var pertainsInReaderGroup = GroupSecurity.IsUserInGroup(Thread.CurrentPrincipal.Identity.Name, item.Value.Name);
                        if (pertainsInReaderGroup)
                        {
                            userPertainsInReaderGroup = true;
                            if (permissionType == AccessPermissionType.View && !item.Value.HasViewPermission ||
                                permissionType == AccessPermissionType.Delete && !item.Value.HasDeletePermission ||
                                permissionType == AccessPermissionType.Add && !item.Value.HasAddPermission ||
                                permissionType == AccessPermissionType.ViewActions && !item.Value.HasViewActionsPermission)
                            {
                                userHasPermission = false;
                                break;
                            }
                            userHasPermission = true;
                        }
                    }
                    // Belonging to none of the mapped groups grants the permission rather than
                    // denying it.
                    if (!userPertainsInReaderGroup)
                    {
                        //Some readers are attached to a display group, that the current user doesn't belong or none of
                        //their hardware groups belongs to.
                        userHasPermission = true;
                    }
                }
                else
                {
                    userHasPermission = true;
                }
            }
            else
            {
                userHasPermission = true;
            }
            return userHasPermission;
        }

        #endregion

        /// <summary>
        /// The base class is initialized before the context so that its name and configuration are
        /// set first. InitializeAppContext must complete before any database member is called.
        /// </summary>
        public override void Initialize(string name, NameValueCollection config)
        {
            base.Initialize(name, config);

            //We must make sure the context will be initialized before anything else. Some function execute on SQL.
            InitializeAppContext();
        }
    }
}
