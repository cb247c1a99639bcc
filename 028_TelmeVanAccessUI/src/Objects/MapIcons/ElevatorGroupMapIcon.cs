/*
 * A map icon for an elevator global group. It loads the group's point ids at construction by
 * matching GlobalGroupPoints on the icon's node id and namespace id. The icon requests no status
 * and returns an empty filter spec. It treats only Strike replies as valid reports, and opens an
 * ElevatorGroup's actions dialog for the icon's node.
 */
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing.HardwareStatusing;
using System.Windows.Forms;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Objects.MapIcons
{
    public class ElevatorGroupMapIcon : MapIcon
    {
        public List<short> ElevatorPoints => _elevatorPoints;
        /// <summary>
        /// Starts empty and is replaced by ReadPoints; stays empty if no rows match.
        /// </summary>
        List<short> _elevatorPoints = new List<short>();

        public ElevatorGroupMapIcon( int databaseId, object parent ): base( databaseId, parent )
        {
            _type = MapIconTypeEnum.ElevatorGroup;
            ReadPoints();
        }


        public ElevatorGroupMapIcon( int databaseId, short mapId, short drillDownMapId, short mapIconNodeId, short mapIconNamespaceId, short mapIconSubTypeId, short mapIconScpId, short xPosition, short yPosition, int height, int width, int labelPosition, object parent ): base( databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent )
        {
            _type = MapIconTypeEnum.ElevatorGroup;
            // The base constructor runs first, so the node and namespace ids used by the query are
            // already stored.
            ReadPoints();
        }

        private void ReadPoints()
        {
            using ( var db = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
            {
                var points = from globalGroupPoints in db.GlobalGroupPoints
                             where globalGroupPoints.GlobalGroup_ID == _mapIconNodeId && globalGroupPoints.NameSpace_ID == _mapIconNamespaceId
                             select globalGroupPoints.GlobalGroupPoint_ID;

                // ToList reads the rows before the context is disposed at the end of the using
                // block.
                _elevatorPoints = points.ToList();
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

        public override void ShowActionDialog( ImageList imgList, IMainFormAccessMethods methods )
        {
            // Built from the node id with a null parent, only so its actions dialog can be shown.
            Global.ElevatorGroup elevatorGroupForm = new Global.ElevatorGroup(MapIconNodeId, null);
            elevatorGroupForm.ActionsDialog( imgList, methods );
        }

        protected override bool ValidReportType( MercurySCPReplyType replyType )
        {
            // Strike replies are the only ones this icon treats as reports, as for door groups.
            return replyType == MercurySCPReplyType.Strike;
        }
    }
}
