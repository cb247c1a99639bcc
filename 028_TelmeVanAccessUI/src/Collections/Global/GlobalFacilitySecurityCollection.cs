/*
 * Groups the buildings of the global facility-security level: menus offer only modify, the
 * permissions tab is hidden, and Buildings finds the building collection among this link node's
 * children.
 */
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.Collections.Global
{
    public class GlobalFacilitySecurityCollection : AccessBOCollection
    {
        public GlobalFacilitySecurityCollection(LinkNode nodeCurrent, int maxIndex)
            : base(nodeCurrent, maxIndex)
        {
            Read();
            ShowPermissionsTab = false;
        }

        public GlobalFacilitySecurityCollection(SiteCollection sites)
            : base(0, null, null)
        {
            ReadCreateIfAbsent();
            ChildrenInit();
            ShowPermissionsTab = false;
        }

        public override int MenuMask
        {
            get
            {
                // Always one overview/summary control on this panel, and don't support any other display mode.
                return (int)MenuController.MenuPostionAllowedInCollection.ModifyItemAllowed;
            }
        }

        public BuildingCollection Buildings
        {
            get { return LinkNodeManager.GetCollectionFromChildren<BuildingCollection>(_linkNode); }
        }

        /// <summary>
        /// The new collection is not kept here; Buildings later looks it up among the link node's
        /// children, with this object passed as its parent.
        /// </summary>
        private void ChildrenInit()
        {
            // Init buildings
            new BuildingCollection(0, this);
        }
    }
}
