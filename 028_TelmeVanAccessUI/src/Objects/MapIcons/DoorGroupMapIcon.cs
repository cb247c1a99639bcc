/*
 * A map icon for a door global group. Each constructor loads the group's point ids from
 * GlobalGroupPoints, matched on the icon's node id and namespace id. No status is requested and
 * the filter spec is empty. Only Strike replies are accepted as reports. Acting on the icon builds
 * a DoorGroup from the node id and shows its actions dialog.
 */
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing.HardwareStatusing;
using System.Windows.Forms;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Objects.MapIcons
{
    internal class DoorGroupMapIcon : MapIcon
    {
        public List<short> DoorPoints { get { return _doorPoints; } }
        /// <summary>
        /// Starts empty and is replaced by ReadPoints; stays empty when the group has no matching
        /// points.
        /// </summary>
        List<short> _doorPoints = new List<short>();

        public DoorGroupMapIcon(int databaseId, object parent) : base(databaseId, parent)
        {
            _type = MapIconTypeEnum.DoorGroup;
            ReadPoints();
        }


        public DoorGroupMapIcon(int databaseId, short mapId, short drillDownMapId, short mapIconNodeId, short mapIconNamespaceId, short mapIconSubTypeId, short mapIconScpId, short xPosition, short yPosition, int height, int width, int labelPosition, object parent) : base(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent)
        {
            _type = MapIconTypeEnum.DoorGroup;
            // Runs after the base constructor has stored the node and namespace ids that the query
            // filters on.
            ReadPoints();
        }

        private void ReadPoints()
        {
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var points = from globalGroupPoints in db.GlobalGroupPoints
                             where globalGroupPoints.GlobalGroup_ID == _mapIconNodeId && globalGroupPoints.NameSpace_ID == _mapIconNamespaceId
                             select globalGroupPoints.GlobalGroupPoint_ID;

                // The list is built while the context is still open; enumerating the deferred
                // query after disposal would fail.
                _doorPoints = points.ToList();
            }
        }

        public override AccessHardwareStatusFilterSpec GetFilterSpec()
        {
            AccessHardwareStatusFilterSpec filters = new AccessHardwareStatusFilterSpec();
            return filters;
        }

        public override void RequestStatus(IAsi asi)
        {

        }

        public override void ShowActionDialog(ImageList imgList, IMainFormAccessMethods methods)
        {
            // The DoorGroup gets a null parent and exists only to open its actions dialog.
            Global.DoorGroup doorGroupForm = new Global.DoorGroup(MapIconNodeId, null);
            doorGroupForm.ActionsDialog(imgList, methods);
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            // Only Strike replies count as status reports for door groups.
            return replyType == MercurySCPReplyType.Strike;
        }
    }
}
