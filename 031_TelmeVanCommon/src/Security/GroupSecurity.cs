using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Web.Configuration;
using System.Configuration.Provider;

using TelmeVan.Premisys;

namespace TelmeVan.Common.Security
{
    /// <summary>
    /// Provides static access to the configured group provider.
    /// </summary>
    public static class GroupSecurity
    {
        /// <summary>
        /// Read via WebConfigurationManager, so the section must be registered under system.web.
        /// </summary>
        private const string GROUP_PROVIDER_SECTION = "system.web/groupProvider";
        /// <summary>
        /// Volatile so the double-checked lock publishes a fully built provider to other threads.
        /// </summary>
        private static volatile GroupProvider _provider = null;
        private static GroupProviderCollection _providers = null;
        private static object _lock = new Object();

        /// <summary>
        /// Gets the current <see cref="GroupProvider" /> instance.
        /// This provides direct access to the provider instance for
        /// provider specific functionality.
        /// </summary>
        /// <value>The <see cref="GroupProvider" /> instance currently in use.</value>
        public static GroupProvider Provider
        {
            get
            {
                // Loads configuration on first use; any member may throw ProviderException here.
                Initialize();
                return _provider;
            }
        }

        /// <summary>
        /// Gets the collection of all instantiated providers.
        /// </summary>
        /// <value>A <see cref="GroupProviderCollection" /> of all instantiated
        /// (loaded) providers.</value>
        public static GroupProviderCollection Providers
        {
            get
            {
                Initialize();
                // Filled alongside _provider; read only after Initialize has set _provider.
                return _providers;
            }
        }

        #region Public Members

        /// <summary>
        /// Adds the users to the groups.
        /// </summary>
        /// <param name="users">The users.</param>
        /// <param name="groups">The groups.</param>
        public static void AddUsersToGroups(Guid[] users, int[] groups)
        {
            Provider.AddUsersToGroups(users, groups);
        }

        /// <summary>
        /// Finds the users in group.
        /// </summary>
        /// <param name="group">The group.</param>
        /// <param name="usernameToMatch">The username to match.</param>
        /// <returns></returns>
        public static string[] FindUsersInGroup(string group, string usernameToMatch)
        {
            return Provider.FindUsersInGroup(group, usernameToMatch);
        }
        /// <summary>
        /// Create a new group.
        /// </summary>
        /// <param name="groupName">The name of the group to create</param>
        /// <param name="roleIds">The roles to add to the group.</param>
        /// <param name="users">The users to add to the group.</param>
        /// <param name="layouts">The layouts to add to the group.</param>
        public static void CreateGroup(string groupName, string description, int[] roleIds, Guid[] users, string[] layouts, string[] cardholderFilters, string timeperiod)
        {
            Provider.CreateGroup(groupName, description, roleIds, users, layouts, cardholderFilters, timeperiod);
        }

        /// <summary>
        /// Replaces the group identified by groupId with the supplied values.
        /// </summary>
        public static void UpdateGroup(int groupId, string groupName, string description, int[] roleIds, Guid[] users, string[] layouts, string[] cardholderFilters, string timeperiod)
        {
            Provider.UpdateGroup(groupId, groupName, description, roleIds, users, layouts, cardholderFilters, timeperiod);
        }

        /// <summary>
        /// deletes the group with the specified name from the system.
        /// </summary>
        /// <param name="groupName">The group name.</param>
        /// <returns></returns>
        public static bool DeleteGroup(string groupName, bool throwOnPopulatedGroup)
        {
            return Provider.DeleteGroup(groupName, throwOnPopulatedGroup);
        }

        /// <summary>
        /// Gets an array of all the groups.
        /// </summary>
        /// <returns></returns>
        public static string[] GetAllGroups()
        {
            return Provider.GetAllGroups();
        }

        /// <summary>
        /// Gets the groups for user.
        /// </summary>
        /// <param name="username">The username.</param>
        /// <returns></returns>
        public static string[] GetGroupsForUser(string username)
        {
            return Provider.GetGroupsForUser(username);
        }

        /// <summary>
        /// Gets the users in group.
        /// </summary>
        /// <param name="groupName">Name of the group.</param>
        /// <returns></returns>
        public static string[] GetUsersInGroup(string groupName)
        {
            return Provider.GetUsersInGroup(groupName);
        }

        public static Premisys.Layout[] GetScreenDesignsInGroup(string groupName)
        {
            return Provider.GetScreenDesignsInGroup(groupName);
        }

        /// <summary>
        /// Determines if the user is in the group.
        /// </summary>
        /// <param name="username">The username.</param>
        /// <param name="groupName">The group.</param>
        /// <returns></returns>
        public static bool IsUserInGroup(string username, string groupName)
        {
            return Provider.IsUserInGroup(username, groupName);
        }

        public static bool IsUserInGroup(string username)
        {
            return Provider.IsUserInGroup(username);
        }

        public static bool IsGroupNameAvailable(string groupName)
        {
            return Provider.IsGroupNameAvailable(groupName);
        }

        /// <summary>
        /// Removes the users from groups.
        /// </summary>
        /// <param name="userGuids">The users.</param>
        /// <param name="allGroups">The groups.</param>
        public static void RemoveUsersFromGroups(Guid[] userGuids, int[] allGroups)
        {
            Provider.RemoveUsersFromGroups(userGuids, allGroups);
        }

        public static bool GroupExists(string groupName)
        {
            return Provider.GroupExists(groupName);
        }

        public static bool UserHasObjectPermission(int databaseId, [Localizable(false)] string typeFullNamespace, AccessPermissionType permissionType)
        {
            return Provider.UserHasObjectPermission(databaseId, typeFullNamespace, permissionType);
        }

        public static bool UserHasObjectPermission(Dictionary<int, GroupHardwareSecurity> mapGroupIdToSecurity, AccessPermissionType permissionType)
        {
            return Provider.UserHasObjectPermission(mapGroupIdToSecurity, permissionType);
        }
        #endregion

        /// <summary>
        /// Configuration names stay untranslated.
        /// </summary>
        [Localizable(false)]
        private static void Initialize()
        {
            // Fast unlocked check; only the first callers take the lock.
            if (_provider == null)
            {
                lock (_lock)
                {
                    // Second check stops a thread that waited on the lock from loading providers
                    // again.
                    if (_provider == null)
                    {
                        //get config settings
                        GroupProviderSection configData = (GroupProviderSection)
                            WebConfigurationManager.GetSection(GROUP_PROVIDER_SECTION);
                        _providers = new GroupProviderCollection();
                        // Creates every configured provider, not only the default, and each must
                        // derive from GroupProvider.
                        ProvidersHelper.InstantiateProviders(configData.Providers, _providers, typeof(GroupProvider));
                        // Looked up by DefaultProvider, which defaults to IDGroupProvider.
                        GroupProvider provider = _providers[configData.DefaultProvider];
                        if (provider == null)
                        {
                            // Leaves _provider null, so the next access retries the whole load.
                            throw new ProviderException("Unable to load default GroupProvider.");
                        }

                        // Assigned last so other threads never see a provider before _providers is
                        // complete.
                        _provider = provider;
                    }
                }
            }
        }
    }
}
