/*
 * Keeps the floors of an elevator access level and watches their hardware status. The tree
 * constructor calls Read, and the on-the-fly constructor calls ReadCreateIfAbsent. Reading
 * rebuilds the child link nodes of the tree node and adds one ElevatorFloor per child. The
 * monitoring overrides build status and transaction filters from each floor's reader controller
 * id. They accept only timezone-status replies and send one timezone status request per distinct
 * controller and override-timezone pair found in the database.
 */
using System;
using System.Collections.Generic;
using System.Data.Linq;
using System.Data.SqlClient;
using System.Linq;
using System.Windows;
using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing;
using TelmeVan.Access.Eventing.Configuration;
using TelmeVan.Access.Eventing.Configuration.HardwareStatusing;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.Access.Eventing.Transactions;
using TelmeVan.Common.Logging;
using TelmeVan.Common.Logging.Interfaces;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Collection of elevator access level floors
    /// </summary>
    public class ElevatorFloorCollection : AccessMonitoringCollection
    {
        #region Constructors

        /// <summary>
        /// Constructor Overload for Structure Tree
        /// </summary>
        /// <param name="nodeCurrent">Current LinkNode</param>
        /// <param name="maxIndex">Max Number of ElevatorFloors</param>
        public ElevatorFloorCollection(LinkNode nodeCurrent, int maxIndex)
          : base(nodeCurrent, maxIndex)
        {
            Read();
        }

        /// <summary>
        /// Constructor Overload for when created on the fly
        /// </summary>
        /// <param name="databaseId">Database Id of the Collection</param>
        /// <param name="parent">Parent object</param>
        public ElevatorFloorCollection(short databaseId, object parent)
          : base(databaseId, parent, "ELALVL")
        {
            // Unlike the tree constructor, this path passes the fixed key "ELALVL", the given
            // database id and the parent to the base, then calls ReadCreateIfAbsent instead of
            // Read.
            ReadCreateIfAbsent();
        }
        #endregion

        public override int MenuMask
        {
            get
            {
                return 2;
            }
        }

        /// <summary>
        /// The cast assumes every stored item is an ElevatorFloor, which holds for items added by
        /// ReadCollectionObjects.
        /// </summary>
        public ElevatorFloor this[int index]
        {
            get
            {
                return (ElevatorFloor)List[index];
            }
            set
            {
                List[index] = value;
            }
        }

        protected override void ReadCollectionObjects(SqlConnection connection)
        {
            // Clearing first keeps a repeated read from appending a second copy of every child
            // node.
            Link.Children.Clear();
            using (PremisysDataContext ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                List<LinkNode> elevatorLinkChildren = LinkNode.GetObjects(Link);
                // The fetched nodes are added to the tree node's children and then get this node
                // as their Parent, so navigation works in both directions.
                Link.Children.AddRange(elevatorLinkChildren);

                // Link the child LinkNode to the LinkNode
                elevatorLinkChildren.ForEach(childlinknode => childlinknode.Parent = Link);
            }

            // Create the ElevatorFloor for each LinkNode / Elevator / Floor
            foreach (LinkNode elevFloorNode in Link.Children)
            {
                // Each floor is built from its node Id alone, so the list order follows the order
                // of Link.Children.
                Add(new ElevatorFloor(elevFloorNode.Id));
            }
        }

        #region Monitoring Code

        protected override AccessHardwareStatusFilterSpec BuildHardwareStatusFilterSpecification()
        {
            AccessHardwareStatusFilterSpec filterSpec = new AccessHardwareStatusFilterSpec();
            // Only timezone status replies are requested, which matches the single type that
            // ValidReportType accepts.
            filterSpec.AddReplyType(MercurySCPReplyType.TimezoneStatus);

            // Filter on the SCPs belonging to the elevator IP
            foreach (ElevatorFloor elevFloor in this)
            {
                var accessLevelTimezone = ElevAccessLevelTimeZone.Read(elevFloor.ElevAccessLevel_ID, (elevFloor.myFloor - 1));
                // Each floor adds its reader's SCP id, narrowed to short, so floors on the same
                // controller add the same id.
                filterSpec.AddPanelID((short)elevFloor.myACR.SCP_ID);
            }

            return filterSpec;
        }

        /// <summary>
        /// Issue the hardware status request.
        /// </summary>
        protected override void IssueHardwareStatusRequest(short firstIndex, short lastIndex, string computerName)
        {
            // Joins every elevator access-level timezone with SCP timezones on TimeZone_ID,
            // keeping the controller id and the override timezone id. Distinct collapses repeats.
            // For example, two rows that both give controller 5 with override timezone 3 produce
            // one pair.
            using (PremisysDataContext ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Get the unique SCPs and Timezones for the collection.
                var nodeIdTz = ctx.ElevAccessLevelTimeZones.Join(ctx.SCPTimeZones,
                                                                 eltz => eltz.TimeZone_ID, scpTz => scpTz.TimeZone_ID,
                                                                 (eltz, scpTz) => new { controllerID = scpTz.SCP_ID, timeZoneID = eltz.OverRideTimeZone_ID }).Distinct().ToList();

                foreach (var nodeAndTz in nodeIdTz)
                {
                    // One request is sent per distinct pair, at normal priority.
                    _IAsi.StatusRequestTimezone((short)nodeAndTz.controllerID, nodeAndTz.timeZoneID, MercuryConstants.NORMAL_PRIORITY);
                }
            }
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            // Replies of any other type are rejected by this check.
            return replyType == MercurySCPReplyType.TimezoneStatus;
        }

        protected override AccessTransactionSubscriptionFilterSpec BuildTransactionFilterSpecification()
        {
            AccessTransactionSubscriptionFilterSpec filterSpec = new AccessTransactionSubscriptionFilterSpec();

            // Filter on the SCPs belonging to the elevator IP
            foreach (ElevatorFloor elevFloor in this)
            {
                var accessLevelTimezone = ElevAccessLevelTimeZone.Read(elevFloor.ElevAccessLevel_ID, (elevFloor.myFloor - 1));
                // Transactions are filtered on the same controller ids as the status filter, but
                // with no restriction on reply type.
                filterSpec.AddPanelID((short)elevFloor.myACR.SCP_ID);
            }

            return filterSpec;
        }
        #endregion
    }
}
