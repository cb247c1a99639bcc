/*
 * A map icon for a control point global group. Each constructor loads the group's point ids from
 * GlobalGroupPoints, matched on both the icon's node id and its namespace id. The icon asks for no
 * live status and returns an empty filter spec. It accepts only Input replies as status reports,
 * and opens the control point global's actions dialog when used.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.AccessUI.Objects.Global;
using System.Windows.Forms;
using TelmeVan.Premisys;




namespace TelmeVan.AccessUI.Objects.MapIcons
{
    //Jira Access-111/112: Control Point does not generate real-time but we still need to display status on the map
    public class ControlPointGroupMapIcon : MapIcon
    {
        public List<short> ControlPoints { get { return _controlPoints; } }
        /// <summary>
        /// Starts empty and is replaced, not filled, by ReadPoints; it stays empty when the group
        /// has no points.
        /// </summary>
        List<short> _controlPoints = new List<short>();

        public ControlPointGroupMapIcon(int databaseId, object parent) : base(databaseId, parent)
        {
            _type = MapIconTypeEnum.ControlPointGroup;
            // Runs after the base constructor, so the query filters on the node and namespace ids
            // that base construction left in the fields.
            ReadPoints();
        }


        public ControlPointGroupMapIcon(int databaseId, short mapId, short drillDownMapId, short mapIconNodeId, short mapIconNamespaceId, short mapIconSubTypeId, short mapIconScpId, short xPosition, short yPosition, int height, int width, int labelPosition, object parent) : base(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent)
        {
            _type = MapIconTypeEnum.ControlPointGroup;
            ReadPoints();
        }

        private void ReadPoints()
        {
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var points = from globalGroupPoints in db.GlobalGroupPoints
                             where globalGroupPoints.GlobalGroup_ID == _mapIconNodeId && globalGroupPoints.NameSpace_ID == _mapIconNamespaceId
                             select globalGroupPoints.GlobalGroupPoint_ID;

                // ToList runs the query before the context is disposed; a deferred query would
                // fail outside the using block.
                _controlPoints = points.ToList();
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
            // A ControlPointGlobal is built from the icon's node id with a null parent only to
            // show its actions dialog.
            Global.ControlPointGlobal controlPointForm = new Global.ControlPointGlobal(MapIconNodeId, null);
            controlPointForm.ActionsDialog(imgList, methods);
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            // Only Input replies count as status for this icon.
            return replyType == MercurySCPReplyType.Input;
        }
    }
}
