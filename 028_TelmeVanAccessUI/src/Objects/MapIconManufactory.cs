/*
 * Turns a MapIconTypeEnum value into the concrete MapIcon subclass that handles that kind of map
 * item. Two static overloads share one type-to-class mapping: the short one passes only the
 * database id and parent, while the long one also forwards the stored map placement to each
 * subclass's positional constructor and then sets the rotation angle. Both map DrillDownFloorPlan
 * to DoorMapIcon and send all five Engage kinds to one EngageMapIcon class. Any type without a
 * case yields null, so callers must check the result.
 */
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.Objects
{
    /// <summary>
    /// Has no fields or state. All work happens in the static CreateMapIcon overloads.
    /// </summary>
    public class MapIconManufactory
    {
        /// <summary>
        /// Does nothing. An instance gives no access to anything the static methods need.
        /// </summary>
        public MapIconManufactory()
        {
        }

        /// <summary>
        /// Picks the subclass by switching on type. Each subclass constructor records its own kind;
        /// for example, CreateMapIcon(MapIconTypeEnum.Sio, 42, parent) returns an SIOMapIcon for
        /// database id 42 whose constructor sets _type to Sio.
        /// </summary>
        public static MapIcon CreateMapIcon(MapIconTypeEnum type, int databaseId, object parent)
        {
            // Starts as null. There is no default branch, so any enum value without a case falls
            // through and returns null instead of throwing.
            MapIcon mapIcon = null;

            switch (type)
            {
                case MapIconTypeEnum.AccessArea:
                    mapIcon = new AccessAreaMapIcon(databaseId, parent);
                    break;

                case MapIconTypeEnum.ControlPoint:
                    mapIcon = new ControlPointMapIcon(databaseId, parent);
                    break;

                case MapIconTypeEnum.Door:
                    mapIcon = new DoorMapIcon(databaseId, parent);
                    break;

                case MapIconTypeEnum.Elevator:
                    mapIcon = new ElevatorMapIcon(databaseId, parent);
                    break;

                case MapIconTypeEnum.MonitorPoint:
                    mapIcon = new MonitorPointMapIcon(databaseId, parent);
                    break;

                // AlarmPointGroupMapIcon subscribes to MonitorStatusReport replies filtered by
                // panel and Mercury index. It requests status through the monitor point group
                // request, not a dedicated alarm request.
                case MapIconTypeEnum.AlarmPointGroup:
                    mapIcon = new AlarmPointGroupMapIcon(databaseId, parent);
                    break;

                case MapIconTypeEnum.Scp:
                    mapIcon = new SCPMapIcon(databaseId, parent);
                    break;

                case MapIconTypeEnum.Sio:
                    mapIcon = new SIOMapIcon(databaseId, parent);
                    break;

                // Group icons live in the MapIcons namespace while single-item icons live in this
                // one. The fully qualified names select the right class.
                case MapIconTypeEnum.DoorGroup:
                    mapIcon = new TelmeVan.AccessUI.Objects.MapIcons.DoorGroupMapIcon(databaseId, parent);
                    break;

                case MapIconTypeEnum.ElevatorGroup:
                    mapIcon = new TelmeVan.AccessUI.Objects.MapIcons.ElevatorGroupMapIcon(databaseId, parent);
                    break;

                case MapIconTypeEnum.ControlPointGroup:
                    mapIcon = new TelmeVan.AccessUI.Objects.MapIcons.ControlPointGroupMapIcon(databaseId, parent);
                    break;

                // MonitorPointGroup is built as MonitorPointGlobalGroupMapIcon. The class name
                // differs from the enum value, so search for that name when tracing its behaviour.
                case MapIconTypeEnum.MonitorPointGroup:
                    mapIcon = new TelmeVan.AccessUI.Objects.MapIcons.MonitorPointGlobalGroupMapIcon(databaseId, parent);
                    break;

                // A DrillDownFloorPlan entry gets a DoorMapIcon, so it takes on door behaviour.
                // The positional overload maps this type the same way.
                case MapIconTypeEnum.DrillDownFloorPlan:
                    mapIcon = new DoorMapIcon(databaseId, parent);
                    break;

                case MapIconTypeEnum.PluginLinkIcon:
                    mapIcon = new PluginMapIcon(databaseId, parent);
                    break;

                case MapIconTypeEnum.ElevatorFloor:
                    mapIcon = new ElevatorFloorMapIcon(databaseId, parent);
                    break;

                case MapIconTypeEnum.ElevatorFloorGroup:
                    mapIcon = new TelmeVan.AccessUI.Objects.MapIcons.ElevatorFloorGroupMapIcon(databaseId, parent);
                    break;

                case MapIconTypeEnum.Cabinet:
                    mapIcon = new CabinetMapIcon(databaseId, parent);
                    break;

                case MapIconTypeEnum.IndicatorIcon:
                    mapIcon = new IndicatorIconMapIcon(databaseId, parent);
                    break;

                case MapIconTypeEnum.EngageSite:
                case MapIconTypeEnum.EngageAccessLevel:
                case MapIconTypeEnum.EngageHoliday:
                case MapIconTypeEnum.EngageReusableHoliday:
                case MapIconTypeEnum.EngageTimePeriod:
                    // The five Engage kinds share one class. The object initializer assigns Type
                    // after the constructor has run, so the icon holds whichever of the five
                    // values was passed in.
                    mapIcon = new TelmeVan.AccessUI.Objects.MapIcons.EngageMapIcon(databaseId, parent) { Type = type };
                    break;
            }

            // Null when type had no case above.
            return mapIcon;
        }

        /// <summary>
        /// Builds an icon with its full map placement. DrillDownFloorPlan is mapped to a
        /// DoorMapIcon here, as in the short overload.
        /// </summary>
        public static MapIcon CreateMapIcon(MapIconTypeEnum type, int databaseId, short mapId, short drillDownMapId, short mapIconNodeId, short mapIconNamespaceId, short mapIconSubTypeId, short mapIconScpId, short xPosition, short yPosition, int height, int width, int labelPosition, float rotateAngle, object parent)
        {
            // Uses the same type-to-class mapping as the short overload. Each case forwards the
            // twelve placement values unchanged to the matching positional constructor, which
            // passes them to the base MapIcon constructor. No constructor takes rotateAngle, so it
            // is applied after the switch.
            MapIcon mapIcon = null;
            switch (type)
            {
                case MapIconTypeEnum.AccessArea:
                    mapIcon = new AccessAreaMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.ControlPoint:
                    mapIcon = new ControlPointMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.Door:
                    mapIcon = new DoorMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.Elevator:
                    mapIcon = new ElevatorMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.MonitorPoint:
                    mapIcon = new MonitorPointMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.AlarmPointGroup:
                    mapIcon = new AlarmPointGroupMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.Scp:
                    mapIcon = new SCPMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.Sio:
                    mapIcon = new SIOMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.DoorGroup:
                    mapIcon = new TelmeVan.AccessUI.Objects.MapIcons.DoorGroupMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.ElevatorGroup:
                    mapIcon = new TelmeVan.AccessUI.Objects.MapIcons.ElevatorGroupMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.ControlPointGroup:
                    mapIcon = new TelmeVan.AccessUI.Objects.MapIcons.ControlPointGroupMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.MonitorPointGroup:
                    mapIcon = new TelmeVan.AccessUI.Objects.MapIcons.MonitorPointGlobalGroupMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                // Kept in line with the short overload's DrillDownFloorPlan case. If the two
                // overloads disagree here, the same stored icon would behave differently depending
                // on which overload loaded it.
                case MapIconTypeEnum.DrillDownFloorPlan:
                    mapIcon = new DoorMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.PluginLinkIcon:
                    mapIcon = new PluginMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.ElevatorFloor:
                    mapIcon = new ElevatorFloorMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.ElevatorFloorGroup:
                    mapIcon = new TelmeVan.AccessUI.Objects.MapIcons.ElevatorFloorGroupMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.Cabinet:
                    mapIcon = new CabinetMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.IndicatorIcon:
                    mapIcon = new IndicatorIconMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent);
                    break;

                case MapIconTypeEnum.EngageSite:
                case MapIconTypeEnum.EngageAccessLevel:
                case MapIconTypeEnum.EngageHoliday:
                case MapIconTypeEnum.EngageReusableHoliday:
                case MapIconTypeEnum.EngageTimePeriod:
                    // Type is set after the constructor runs, as in the short overload, so Engage
                    // icons keep their exact kind. Rotation is still applied below, like every
                    // other case.
                    mapIcon = new TelmeVan.AccessUI.Objects.MapIcons.EngageMapIcon(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent) { Type = type };
                    break;
            }

            // Rotation is set once here instead of in each case. The null check skips it for types
            // without a case, so an unmapped type returns null rather than throwing.
            if (mapIcon != null)
            {
                mapIcon.RotateAngle = rotateAngle;
            }

            // Null for unmapped types, and in that case rotateAngle is simply dropped.
            return mapIcon;
        }
    }
}
