namespace TelmeVan.Premisys
{
    public partial class Node
    {
        /// <summary>
        /// The namespace ids of an ENGAGE lock's node and of the nodes that link one to a panel,
        /// in NameSpaceIdEnum's numbers: the lock, then the linked NDE, Schlage Control, LE, RMRU
        /// and CTE forms in the order the lock queries list them.
        /// </summary>
        public const short NameSpaceNdeLock = NameSpaceIdEnum.NdeLock;
        public const short NameSpaceNdeReaderLink = NameSpaceIdEnum.LinkedNdeLock;
        public const short NameSpaceNdeSetPointScheduleLink = NameSpaceIdEnum.LinkedSchlageControl;
        public const short NameSpaceNdeLockLink = NameSpaceIdEnum.LinkedLELock;
        public const short NameSpaceNdeRmruLink = NameSpaceIdEnum.LinkedRmruLock;
        public const short NameSpaceNdeCteLink = NameSpaceIdEnum.LinkedCteLock;

        /// <summary>
        /// The namespace IDs of the hardware nodes, as NameSpaceIdEnum numbers them. The kinds of
        /// lock, gateway and panel that NameSpaceIdEnum does not list get negative values, which no
        /// node has.
        /// </summary>
        public enum NamespaceID : short
        {
            eSite = NameSpaceIdEnum.Site,
            eChannel = NameSpaceIdEnum.Channel,
            eScp = NameSpaceIdEnum.SCP,
            eDoor = NameSpaceIdEnum.Door,
            eElevator = NameSpaceIdEnum.Elevator,
            eElevator_Floor = NameSpaceIdEnum.ElevatorFloor,
            eResidentDoor = NameSpaceIdEnum.ResidentDoor,
            eSchlageNdl = -1,
            eSchlageENLock = -2,
            eAssaAbloy = -3,
            eSallisPort = -4,
            eAurora = -5,
            eLcnLock = -6,
            eLcnGateway = -7,
            eSchlageGateway = -8,
            eAdaptorPanel = -9,
            eExecutiveSeries = -10,
        }
    }
}
