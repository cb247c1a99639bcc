/*
 * Answers group questions against the system database by joining SysUsers, UserGroups and Groups,
 * and GroupLayouts and Layouts for screen designs. Groups are matched by display name and users by
 * name.
 */
using System.Linq;
using TelmeVan.Premisys;

namespace TelmeVan.Common.Security
{
    /// <summary>The group look-ups of the provider: a user's groups, a group's users and screen designs.</summary>
    public partial class IDGroupProvider
    {
        public override string[] GetGroupsForUser(string username)
        {
            // Each query opens its own context and calls ToArray inside the using block, so the
            // rows are read before the context is disposed.
            using (var permContext = new PremisysDataContext(_context.Settings.SystemDBConnStr))
            {
                // A name with no user, or a user with no groups, gives an empty array, not null.
                return (from su in permContext.SysUsers
                        join ug in permContext.UserGroups on su.User_ID equals ug.User_ID
                        join g in permContext.Groups on ug.Group_ID equals g.group_id
                        where su.Name == username
                        select g.display_name).ToArray();
            }
        }

        public override string[] GetUsersInGroup(string groupName)
        {
            using (var permContext = new PremisysDataContext(_context.Settings.SystemDBConnStr))
            {
                return (from g in permContext.Groups
                        join ug in permContext.UserGroups on g.group_id equals ug.Group_ID
                        join su in permContext.SysUsers on ug.User_ID equals su.User_ID
                        where g.display_name == groupName
                        select su.Name).ToArray();
            }
        }

        public override Layout[] GetScreenDesignsInGroup(string groupName)
        {
            using (var permContext = new PremisysDataContext(_context.Settings.SystemDBConnStr))
            {
                // The Layout rows come back as entities of a context that is already disposed.
                return (from g in permContext.Groups
                        join gl in permContext.GroupLayouts on g.group_id equals gl.group_id
                        join l in permContext.Layouts on gl.layout_id equals l.layout_id
                        where g.display_name == groupName
                        select l).ToArray();
            }
        }

        public override bool IsUserInGroup(string username, string groupName)
        {
            // Compares in memory with ordinary string equality, so the group name must match a
            // display name exactly, case included.
            return GetGroupsForUser(username).Contains(groupName);
        }
    }
}
