using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Security;
using TelmeVan.Common.Security;

namespace TelmeVan.AccessUI.Objects.Global
{
    /// <summary>
    /// An alarm point group: a global group of monitor points with its own node type and
    /// permissions, whose status, dialogs and points are those of a monitor point global group.
    /// </summary>
    public class AlarmPointGroup : MonitorPointGlobal
    {
        public AlarmPointGroup(LinkNode linkNode) : base(linkNode)
        {
        }

        public AlarmPointGroup(short databaseId, object parent) : base(databaseId, parent)
        {
        }

        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            return SecurityPermissionHelper.UserHasComponentPermissionForAlarmPointGroup(_nodeId, permissionType);
        }
    }
}
