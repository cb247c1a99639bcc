/*
 * Carries one group's hardware permissions for one node: the allow and deny pair of each right,
 * read by CreateGroupHardwareSecurity from the stored GroupFilterHardware row. The summary members
 * (Name, the Has...Permission flags, IsBase and SaveRequired) are not filled by the factory and
 * stay at their defaults until a caller sets them.
 */
namespace TelmeVan.Common.Security
{
    /// <summary>What members of a hardware group may do with the group's objects.</summary>
    public class GroupHardwareSecurity
    {
        public string Name { get; set; }
        public bool HasViewPermission { get; set; }
        public bool HasAddPermission { get; set; }
        public bool HasDeletePermission { get; set; }
        public bool HasViewActionsPermission { get; set; }

        // The permission row of a group for one node (GroupFilterHardware), as the access layer edits it.
        public int GroupId { get; set; }
        public short NameSpaceId { get; set; }
        public short DatabaseId { get; set; }
        public bool ViewAllow { get; set; }
        public bool ViewDeny { get; set; }
        public bool AddAllow { get; set; }
        public bool AddDeny { get; set; }
        public bool DeleteAllow { get; set; }
        public bool DeleteDeny { get; set; }
        public bool ViewActionsAllow { get; set; }
        public bool ViewActionsDeny { get; set; }
        public bool IsInherited { get; set; }
        public bool IsBase { get; set; }
        public bool SaveRequired { get; set; }

        /// <summary>The stored permissions of a group for a node; all false when none are stored.</summary>
        public static GroupHardwareSecurity CreateGroupHardwareSecurity(short nameSpaceId, short databaseId, int groupId)
        {
            // The context is disposed when the method returns, so every value needed is copied
            // into the new object before then.
            using (var db = TelmeVan.PremisysDataContextWrapper.DataContext)
            {
                // The row is matched on all three keys; when several match, the first one returned
                // is used.
                var row = System.Linq.Enumerable.FirstOrDefault(db.GroupFilterHardwares,
                    f => f.NameSpace_ID == nameSpaceId && f.Database_ID == databaseId && f.Group_ID == groupId);
                // The keys are set before the look-up result is known, so even with no row the
                // object names the node and group it was asked for. For namespace 5, database 2
                // and group 7 with nothing stored, every allow, deny and IsInherited flag stays
                // false.
                var security = new GroupHardwareSecurity { GroupId = groupId, NameSpaceId = nameSpaceId, DatabaseId = databaseId };
                if (row != null)
                {
                    security.ViewAllow = row.ViewPermissionAllow;
                    security.ViewDeny = row.ViewPermissionDeny;
                    security.AddAllow = row.AddPermissionAllow;
                    security.AddDeny = row.AddPermissionDeny;
                    security.DeleteAllow = row.DeletePermissionAllow;
                    security.DeleteDeny = row.DeletePermissionDeny;
                    security.ViewActionsAllow = row.ViewActionsPermissionAllow;
                    security.ViewActionsDeny = row.ViewActionsPermissionDeny;
                    security.IsInherited = row.IsInherited;
                }
                return security;
            }
        }
    }
}
