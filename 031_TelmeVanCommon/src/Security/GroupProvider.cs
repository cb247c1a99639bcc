/*
 * Defines the group-management contract that a concrete provider must implement, deriving from
 * ProviderBase so that it can be created from provider settings in configuration. Queries mostly
 * identify groups and users by name strings. Membership changes and UpdateGroup take numeric group
 * ids and user Guids instead. No state or behaviour lives here; each member is abstract.
 */
using System;
using System.Collections.Generic;
using System.Configuration.Provider;
using TelmeVan.Premisys;

namespace TelmeVan.Common.Security
{
    public abstract class GroupProvider : ProviderBase
    {
        abstract public string ApplicationName { get; set; }

        abstract public void AddUsersToGroups(Guid[] users, int[] groups);

        abstract public string[] FindUsersInGroup(string group, string usernameToMatch);

        /// <summary>
        /// The role, user, layout and cardholder-filter arrays give the group's contents at
        /// creation, alongside a single time-period string.
        /// </summary>
        abstract public void CreateGroup(string groupName, string description, int[] roleIds, Guid[] users, string[] layouts, string[] cardholderFilters, string timeperiod);

        /// <summary>
        /// Takes the same contents as CreateGroup, but addresses the group by its numeric id, so
        /// the name itself can be changed.
        /// </summary>
        abstract public void UpdateGroup(int groupId, string groupName, string description, int[] roleIds, Guid[] users, string[] layouts, string[] cardholderFilters, string timeperiod);

        abstract public bool DeleteGroup(string groupName, bool throwOnPopulatedGroup);

        abstract public string[] GetAllGroups();

        abstract public string[] GetGroupsForUser(string username);

        abstract public string[] GetUsersInGroup(string groupName);

        abstract public Premisys.Layout[] GetScreenDesignsInGroup(string groupName);

        abstract public bool IsUserInGroup(string username, string groupName);

        abstract public bool IsUserInGroup(string username);

        abstract public bool IsGroupNameAvailable(string groupName);

        abstract public void RemoveUsersFromGroups(Guid[] userGuids, int[] allGroups);

        abstract public bool GroupExists(string groupName);

        abstract public bool UserHasObjectPermission(int databaseId, string typeFullNamespace, AccessPermissionType permissionType);

        /// <summary>
        /// This overload checks against a map, already built by the caller, from group id to
        /// hardware security settings, rather than against a database id and type name.
        /// </summary>
        abstract public bool UserHasObjectPermission(Dictionary<int, GroupHardwareSecurity> mapGroupIdToSecurity, AccessPermissionType permissionType);
    }
}
