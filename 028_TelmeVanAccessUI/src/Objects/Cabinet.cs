/*
 * Models a rack (cabinet) as a set of database rows and drives its hardware commands. A rack has
 * one or two Elevator readers, a front and a back latch elevator floor, up to nine monitor point
 * slots, a SecurityRisk row and links to neighbouring racks. The long constructor allocates ACR
 * IDs and Mercury indexes on the rack's SCP, creates and re-parents the reader nodes, then creates
 * the rack's own node. Read loads everything back from the Node, ElevatorFloors,
 * AccessControlReader and MonitorPoint tables into the properties, and Update writes it out again,
 * replacing the monitor point rows of each slot. The ID allocators return -1 until _scpId is
 * known, neighbours are found through the Input_ID column of each latch floor, and Delete walks
 * that chain so linked racks are removed together. ExecuteRackAction turns a RackTransCode into an
 * ACR mode change, an elevator floor command or a momentary unlock.
 */
using TelmeVan.Access.Common;
using TelmeVan.Common.Security;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Threading.Tasks;
using TelmeVan.Premisys;
using TelmeVan.Data.SqlClient;
using System;
using TelmeVan.Access.Common.Services;
using TelmeVan.AccessUI.CustomCommand;
using System.Collections.Concurrent;

namespace TelmeVan.AccessUI.Objects
{
    /// <summary>
    /// This class is a wrapper for the ID900-E Door and the ID900 Door objects that are
    /// used in the Implementation Storyboards. Additional data related of settings, cabinets, and nodes
    /// are also used in this class.  These objects are called Racks within the UI.  An ID900-E Rack has
    /// two ELEVATOR objects (one for the front and one for the back) and four NODE objects for the latch
    /// (front and back) and cabinet door sensors (dpitamper - front and back).
    /// </summary>
    public class Cabinet : AccessBO
    {
        /// <summary>
        /// Stores the ACR object for the Elevator (whether it is connected to the front or back reader).
        /// </summary>
        private AccessControlReader _acr;

        /// <summary>
        /// Stores the front latch ElevatorFloor.
        /// </summary>
        private Premisys.ElevatorFloor _frontElevatorFloor;

        /// <summary>
        /// Stores the back latch ElevatorFloor.
        /// </summary>
        private Premisys.ElevatorFloor _backElevatorFloor;

        //The front elevator should point to the top link OutputPoint
        public Elevator FrontReader { get; set; }

        //The back elevator should point to the bottom link Outputpoint
        public Elevator BackReader { get; set; }

        /// <summary>
        /// Rack on the right, loaded by ReadRightCabinetLink from the front latch floor's Input_ID.
        /// UpdateCabinetLinks writes that rack's Node_ID back into the same column, and
        /// DeleteCabinetLinks deletes the linked rack along with this one.
        /// </summary>
        public Cabinet LeftCabinetLink { get; set; }

        /// <summary>
        /// Rack on the left, found through the back latch floor's Input_ID or, for a half rack,
        /// through the floor numbered one below the front latch floor on the same ACR.
        /// </summary>
        public Cabinet RightCabinetLink { get; set; }

        /// <summary>
        /// -1 means no SCP is known yet. NextAcrId, NextAcrMercuryIndex, GetNextMonitorPointId and
        /// GetNextMonitorPointIndex each return -1 while it holds that value, so the constructor
        /// must set it before allocating any IDs.
        /// </summary>
        private int _scpId = -1;

        /// <summary>
        /// Gets the ScpId for the rack.
        /// </summary>
        public new int ScpId
        {
            // Declared with new, so it hides the inherited ScpId: a caller holding this object
            // through the AccessBO type reads the base member, not this field.
            get { return _scpId; }
        }

        /// <summary>
        /// Gets the ACR object for the Elevator (whether it is connected to the front or back reader).
        /// </summary>
        public AccessControlReader Acr
        {
            // Only Read's fallback branch assigns _acr, when no reader node supplied an SCP; on
            // every other path it stays null.
            get { return _acr; }
        }

        /// <summary>
        /// Gets the front latch ElevatorFloor.
        /// </summary>
        public Premisys.ElevatorFloor FrontElevatorFloor
        {
            // Set only by Read, from the ElevatorFloors row of the front latch node; IsHalfRack,
            // the link lookups and ElevatorFloorChange all test it for null.
            get { return _frontElevatorFloor; }
        }

        /// <summary>
        /// Gets the ID value of the front latch 
        /// </summary>
        public int FrontLatchId { get; private set; }

        /// <summary>
        /// Gets the ID value of the front elevator floor
        /// </summary>
        public int FrontFloorId { get; private set; }

        /// <summary>
        /// Gets the ID value of the front ACR
        /// </summary>
        public int FrontAcrId { get; private set; }

        /// <summary>
        /// Gets the Mercury index value of the front ACR
        /// </summary>
        public int FrontAcrMercuryIndex { get; private set; }

        /// <summary>
        /// Gets the back latch ElevatorFloor.
        /// </summary>
        public Premisys.ElevatorFloor BackElevatorFloor
        {
            // Set only by Read, from the back latch node's floor row; null here with a non-null
            // front floor makes IsHalfRack true.
            get { return _backElevatorFloor; }
        }

        /// <summary>
        /// Gets the ID value of the back latch
        /// </summary>
        public int BackLatchId { get; private set; }

        /// <summary>
        /// Gets the ID value of the back elevator floor
        /// </summary>
        public int BackFloorId { get; private set; }

        /// <summary>
        /// Gets the ID value of the back ACR
        /// </summary>
        public int BackAcrId { get; private set; }

        /// <summary>
        /// Gets the Mercury index value of the back ACR
        /// </summary>
        public int BackAcrMercuryIndex { get; private set; }

        /// <summary>
        /// Child nodes of the rack in the Node namespace, picked by Read on parent namespace
        /// ElevatorFrontReader or ElevatorBackReader. Update renames each one and only then
        /// replaces the monitor points of that side.
        /// </summary>
        public Node FrontLatch { get; set; }
        public Node BackLatch { get; set; }

        /// <summary>
        /// Input IDs the nine monitor point slots are wired to. InitializeInputValues sets them to
        /// -1, meaning the slot has no input, and CreateMonitorPoint then only removes any existing
        /// point for that slot.
        /// </summary>
        public int TopMonitorPointInputId { get; set; }
        public int LeftMonitorPointInputId { get; set; }
        public int RightMonitorPointInputId { get; set; }
        public int FrontDpiInputId { get; set; }
        public int FrontElecLockInputId { get; set; }
        public int FrontMechLockInputId { get; set; }
        public int BackDpiInputId { get; set; }
        public int BackElecLockInputId { get; set; }
        public int BackMechLockInputId { get; set; }

        /// <summary>
        /// MonitorPoint_ID of each slot, which is also the monitor point's Node_ID, as loaded by
        /// Read. -1 marks an empty slot for IsLinkedMonitorPoint and the list builders.
        /// </summary>
        public int TopMonitorPointNodeId { get; set; }
        public int LeftMonitorPointNodeId { get; set; }
        public int RightMonitorPointNodeId { get; set; }
        public int FrontDpiNodeId { get; set; }
        public int FrontElecLockNodeId { get; set; }
        public int FrontMechLockNodeId { get; set; }
        public int BackDpiNodeId { get; set; }
        public int BackElecLockNodeId { get; set; }
        public int BackMechLockNodeId { get; set; }

        /// <summary>
        /// Mercury_MonitorPoint_Index of each slot as loaded by Read;
        /// GetAllMonitorPointMercuryIndexes gathers the non-negative ones for status requests.
        /// </summary>
        public int FrontDpiMercuryIndex { get; set; }
        public int FrontElecLockMercuryIndex { get; set; }
        public int FrontMechLockMercuryIndex { get; set; }
        public int BackDpiMercuryIndex { get; set; }
        public int BackElecLockMercuryIndex { get; set; }
        public int BackMechLockMercuryIndex { get; set; }
        public int TopMonitorPointMercuryIndex { get; set; }
        public int RightMonitorPointMercuryIndex { get; set; }
        public int LeftMonitorPointMercuryIndex { get; set; }

        /// <summary>
        /// Read takes both flags from the front ACR row, and Update writes them to both the front
        /// and back ACR rows through UpdateRackOption.
        /// </summary>
        public bool GenerateAlarmTransaction { get; set; }
        public bool AutoRecordVideo { get; set; }

        public override int ControlMenuMask => 1;

        /// <summary>
        /// Blank rack with both latch IDs and every input and monitor point node slot at -1;
        /// nothing is read from or written to the database.
        /// </summary>
        public Cabinet()
        {
            FrontLatchId = BackLatchId = -1;
            InitializeInputValues();
        }

        /// <summary>
        /// FrontLatchId and BackLatchId are reset to -1 before Read because Read returns at once
        /// when both are already set.
        /// </summary>
        public Cabinet(LinkNode linkNode)
            : base(linkNode)
        {
            FrontLatchId = BackLatchId = -1;
            InitializeInputValues();
            Read();
        }

        /// <summary>
        /// Initializes a new instance of the Cabinet class with no parent, read from the database.
        /// </summary>
        public Cabinet(int databaseId)
            : this(databaseId, null)
        {
        }

        /// <summary>
        /// Same reset as the link-node constructor, so the following Read loads the rack from the
        /// database. Linked-rack loading and DeleteCabinetsOnSio use this with a null parent.
        /// </summary>
        public Cabinet(int databaseId, object parent)
            : base(databaseId, parent)
        {
            FrontLatchId = BackLatchId = -1;
            InitializeInputValues();
            Read();
        }

        /// <summary>
        /// Initializes a new instance of the Cabinet class.
        /// </summary>
        /// <param name="databaseId">The unique ID of the Cabinet.</param>
        /// <param name="frontSiteId">The unique ID of the site (SCP) for the front reader.</param>
        /// <param name="frontPanelId">The unique ID of the panel for the front reader.</param>
        /// <param name="frontReaderId">The unique ID of the reader for the front reader.</param>
        /// <param name="frontFirstRelay">The unique ID of the first relay for the front reader.</param>
        /// <param name="backSiteId">The unique ID of the site (SCP) for the back reader.</param>
        /// <param name="backPanelId">The unique ID of the panel for the back reader.</param>
        /// <param name="backReaderId">The unique ID of the reader for the back reader.</param>
        /// <param name="backFirstRelay">The unique ID of the first relay for the back reader.</param>
        /// <param name="cabinetQty">The number of elevator floors in the cabinet.</param>
        /// <param name="frontRelay">The unique ID of the output to be used as the front latch.</param>
        /// <param name="backRelay">The unique ID of the output to be used as the back latch.</param>
        /// <param name="parent">The parent of this object.</param>
        /// <param name="parentRow">The row generated in the UI that is used to create the cabinet.</param>
        public Cabinet(int databaseId, int frontSiteId, int frontPanelId, int frontReaderId, int frontFirstRelay,
                       int backSiteId, int backPanelId, int backReaderId, int backFirstRelay,
                       int cabinetQty, int frontRelay, int backRelay, object parent, CabinetRow parentRow)
            : base(databaseId, parent)
        {
            // The latch IDs are assigned from frontRelay and backRelay only after both readers are
            // built; once both are set, a later Read on this instance returns without querying.
            InitializeInputValues();

            //Name
            Name = parentRow.Name;
            // A verbatim name is kept as typed; otherwise the rack's Node_ID is appended, so "Rack
            // A" with Node_ID 105 becomes "Rack A(ID: 105)".
            if (!parentRow.UseNameVerbatim)
            {
                Name += "(ID: " + Node_ID + ")";
            }

            //Description
            Description = parentRow.Description;

            //Get the Base AccessBOCollection that the rack will be loaded into
            int floorQty = cabinetQty;
            // The parent must be an AccessBOCollection: the cast throws for any other type, and a
            // null parent fails at the Node_ID read on the next line.
            AccessBOCollection parentCollection = (AccessBOCollection)parent;
            // The collection's own Node_ID is saved because it is overwritten with the rack's
            // Node_ID while the readers are created with the collection as parent, and it is
            // restored just before the rack's node is created.
            short tempId = parentCollection.Node_ID;
            // The rack belongs to the front site unless that is -1, in which case the back site is
            // used. This must run before NextAcrId and NextAcrMercuryIndex, which return -1 while
            // _scpId is -1.
            _scpId = (frontSiteId != -1) ? frontSiteId : backSiteId;
            // The first ACR ID and Mercury index are drawn here for whichever reader is built
            // first; the back reader draws a fresh pair only when a front reader has already used
            // this one.
            int tempAcrId = NextAcrId();
            int tempAcrMercuryIndex = NextAcrMercuryIndex();

            // A full rack with only one reader doubles the floor count so that reader drives the
            // outputs of both latches; a half rack, or a full rack with both sites, keeps
            // cabinetQty. Example: cabinetQty 4 with frontSiteId -1 gives floorQty 8.
            if (!parentRow.IsHalfRack)
            {
                if (frontSiteId < 0 || backSiteId < 0)
                {
                    floorQty *= 2;
                    if (frontSiteId < 0)
                    {
                        // With no front site the back reader's output range starts one relay
                        // lower. Example: backFirstRelay 10 becomes 9, and with floorQty 8 the
                        // back outputs are 9 through 16.
                        backFirstRelay--;
                    }
                }
            }

            //Setup the front reader
            parentCollection.Node_ID = base.Node_ID;
            if (frontReaderId != -1)
            {
                // By the column order ReadElevator passes to the same constructor, floorQty sits
                // in the StrikeMode_ID position, which ReadLatchCountOnAcr later returns as the
                // latch count and IsSingleTwoReader compares with 1. The remaining literals are
                // fixed reader settings shared with the back reader.
                FrontReader = new Elevator(tempAcrId, frontSiteId, tempAcrMercuryIndex, 4, -1, frontPanelId, frontReaderId,
                                            frontPanelId, frontFirstRelay, 3, 15, floorQty, -1, -1, 32767, -1, -1, -1, -1, -1, -1,
                                            0, 1, 0, 0, 0, 0, 3, 5, 1, 32767, 0, 15, 32767, 0, 0, 0, parentCollection);
                // Create inserts the reader first; its outputs, name and time zones are set
                // afterwards and saved by Update. The card format is registered on the front site
                // once the reader exists.
                FrontReader.Create();
                AssignCardFormatToScp(frontSiteId);

                // Outputs are consecutive relays from the first relay. Example: frontFirstRelay 5
                // and floorQty 4 give outputs 5, 6, 7 and 8.
                var outputs = new List<int>(floorQty);
                for (int i = 0; i < floorQty; i++)
                {
                    outputs.Add(frontFirstRelay + i);
                }
                FrontReader.Outputs = outputs;

                FrontReader.Name = Name + " - Front Reader";
                // Each of the three time zone maps gets its own dictionary, with every floor index
                // from 0 to floorQty - 1 mapped to the never-active time zone index.
                FrontReader.TimeZonesStandard = GetAccesLevelDictionary(floorQty);
                FrontReader.TimeZonesOffline = GetAccesLevelDictionary(floorQty);
                FrontReader.TimeZonesFacilityCode = GetAccesLevelDictionary(floorQty);
                FrontReader.Update();

                // Moves the reader's node in namespace 72 under this rack with parent namespace
                // 153, then stamps the Cabinet class name as Parent_UI_ID on every namespace 72
                // child of that parent. Node_ID here is the rack's, already used for the name
                // although its node row is created later.
                UpdateNodeParent(72, FrontReader.Node_ID, 153, Node_ID); //Front Elevator
                UpdateElevatorNodeParentUid(153, Node_ID);
                // FrontAcrId feeds UpdateRackOption below and selects the ACR in
                // ExecuteRackAction.
                FrontAcrId = FrontReader.AcrId;
            }

            //Setup the back reader
            if (backReaderId != -1)
            {
                // The back reader needs new IDs only when the front reader has used the first
                // pair, and then its Mercury index is taken on its own site; otherwise it takes
                // them over. The card format is registered on the back reader's site either way.
                if (frontReaderId != -1)
                {
                    tempAcrId = NextAcrId();
                    // _scpId is switched to the back site only for the index lookup and then
                    // restored, so the rack keeps the front site as its ScpId while the back
                    // reader gets a free index on its own site.
                    int rackScpId = _scpId;
                    _scpId = backSiteId;
                    tempAcrMercuryIndex = NextAcrMercuryIndex();
                    _scpId = rackScpId;
                    AssignCardFormatToScp(backSiteId);
                }
                else
                {
                    AssignCardFormatToScp(backSiteId);
                }

                // Same fixed settings as the front reader; when no front reader was built,
                // tempAcrId and tempAcrMercuryIndex are still the first pair drawn above.
                BackReader = new Elevator(tempAcrId, backSiteId, tempAcrMercuryIndex, 4, -1, backPanelId, backReaderId,
                                    backPanelId, backFirstRelay, 3, 15, floorQty, -1, -1, 32767, -1, -1, -1, -1, -1, -1,
                                    0, 1, 0, 0, 0, 0, 3, 5, 1, 32767, 0, 15, 32767, 0, 0, 0, parentCollection);
                BackReader.Create();

                // Starts from backFirstRelay, which was already lowered by one for a full rack
                // with no front site.
                var outputs = new List<int>(floorQty);
                for (int i = 0; i < floorQty; i++)
                {
                    outputs.Add(backFirstRelay + i);
                }
                BackReader.Outputs = outputs;

                BackReader.Name = Name + " - Back Reader";
                BackReader.TimeZonesStandard = GetAccesLevelDictionary(floorQty);
                BackReader.TimeZonesOffline = GetAccesLevelDictionary(floorQty);
                BackReader.TimeZonesFacilityCode = GetAccesLevelDictionary(floorQty);
                BackReader.Update();

                // Same re-parenting as the front reader, under parent namespace 154 instead of
                // 153.
                UpdateNodeParent(72, BackReader.Node_ID, 154, Node_ID); //Back Elevator
                UpdateElevatorNodeParentUid(154, Node_ID);
                BackAcrId = BackReader.AcrId;
            }

            // New readers start with alarm transactions on and rack video recording off, written
            // to the ACR rows that match FrontAcrId or BackAcrId.
            UpdateRackOption(FrontAcrId, BackAcrId, true, false);

            //Set latch numbers
            FrontLatchId = frontRelay;
            // With both latch IDs set, a later Read on this instance returns early unless a relay
            // argument was -1.
            BackLatchId = backRelay;

            //Create the Cabinet Rack NODE row
            parentCollection.Node_ID = tempId;
            // The collection's Node_ID is restored before Create inserts the rack's own node; the
            // rack is then linked into the device tree and given a SecurityRisk row with every
            // column at 0.
            Create();
            base.AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.Device, false);
            InsertSecurityRiskRow();
        }

        /// <summary>
        /// Resets only the input ID and node ID slots; the Mercury index slots are left as they
        /// are.
        /// </summary>
        private void InitializeInputValues()
        {
            TopMonitorPointInputId = -1;
            LeftMonitorPointInputId = -1;
            RightMonitorPointInputId = -1;
            FrontDpiInputId = -1;
            FrontElecLockInputId = -1;
            FrontMechLockInputId = -1;
            BackDpiInputId = -1;
            BackElecLockInputId = -1;
            BackMechLockInputId = -1;

            TopMonitorPointNodeId = -1;
            LeftMonitorPointNodeId = -1;
            RightMonitorPointNodeId = -1;
            FrontDpiNodeId = -1;
            FrontElecLockNodeId = -1;
            FrontMechLockNodeId = -1;
            BackDpiNodeId = -1;
            BackElecLockNodeId = -1;
            BackMechLockNodeId = -1;
        }

        /// <summary>
        /// Finds the highest Cabinet NODE id then increments that value to create a unique ID.
        /// </summary>
        /// <returns>The next available ID for a Cabinet (NODE).</returns>
        /// <remarks>Rack ID range is 100 - 399.</remarks>
        public static short GetNextCabinetNodeId()
        {
            // Example: rack nodes 100, 101 and 105 give 106, and no rack nodes give 100. Only the
            // highest ID counts, so a gap such as 102 is not reused.
            List<short> retVal;
            short nextValue = 100;

            using (Premisys.PremisysDataContext dc = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Only nodes in the Rack namespace are considered, ordered ascending.
                retVal = dc.Nodes.Where(s => s.NameSpace_ID == (short)NameSpaceType.Rack).OrderBy(s1 => s1.Node_ID).Select(s2 => s2.Node_ID).ToList();
            }

            if (retVal.Count > 0)
            {
                // The last element of the ascending list is the highest ID; one is added and the
                // result cast back to short.
                nextValue = (short)(retVal[retVal.Count - 1] + 1);
            }

            return nextValue;
        }

        /// <summary>
        /// Inserts one SecurityRisk row for this rack's Node_ID with the two door and two swing
        /// handle columns at 0; DeleteSecurityRiskRow removes it when the rack is deleted.
        /// </summary>
        private void InsertSecurityRiskRow()
        {
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(@"INSERT INTO SecurityRisk (Node_Id, Front_Door, Back_Door, Front_Swing_Handle, Back_Swing_Handle)
                                                                    VALUES (@nodeId, 0, 0, 0, 0)", conn))
                {
                    cmd.Parameters.AddWithValue("@nodeId", base.Node_ID);
                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Removes every SecurityRisk row keyed by this rack's Node_ID.
        /// </summary>
        private void DeleteSecurityRiskRow()
        {
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(@"delete from SecurityRisk
                                                    where Node_Id =  @nodeId", conn))
                {
                    cmd.Parameters.AddWithValue("@nodeId", base.Node_ID);
                    cmd.ExecuteNonQuery();
                }
            }
        }


        /// <summary>
        /// Finds the highest MonitorPoint ID from the database and increments that value to create a unique ID.
        /// </summary>
        /// <returns>The next available ID for a MonitorPoint.</returns>
        /// <remarks>MonitorPoint ID range is 32 - 274.</remarks>
        private int GetNextMonitorPointId()
        {
            // The ID itself comes from the table-wide helper and does not depend on the site; the
            // SCP check only forces -1 while no site is known.
            if (ScpId == -1)
            {
                return -1;
            }

            return AccessCommonLookup.FindNextSmallintDatabaseID("MonitorPoint", "MonitorPoint_ID");
        }

        /// <summary>
        /// Finds the highest ACR ID from the database and increments that value by and amount to create a unique ID.
        /// </summary>
        /// <returns>The next available ID for an ACR.</returns>
        private int NextAcrId()
        {
            // Same pattern for ACR IDs: the next table-wide ACR_ID, or -1 when the rack has no SCP
            // yet.
            if (ScpId == -1)
            {
                return -1;
            }

            return AccessCommonLookup.FindNextSmallintDatabaseID("AccessControlReader", "ACR_ID");
        }

        /// <summary>
        /// Finds the highest ACR Index from the database and increments that value by and amount to create a unique ID.
        /// </summary>
        /// <returns>The next available Mercury index for an ACR.</returns>
        private int NextAcrMercuryIndex()
        {
            // Returns the lowest index not used by any ACR on this SCP, below the ACR_PER_SCP
            // maximum. Example: used indexes 0, 1 and 3 with a maximum of 64 give 2; if every
            // index below the maximum is taken, -1 is returned.
            if (ScpId == -1)
            {
                return -1;
            }

            int maxCount = AccessCommonLookup.ReadMaxCount("ACR_PER_SCP");

            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Reads the site through ScpId, so temporarily changing _scpId, as the constructor
                // does for the back reader, changes which site is searched.
                List<short> mercuryIndexes = dc.AccessControlReaders.Where(s => s.SCP_ID == ScpId && s.Mercury_ACR_Index != null)
                    .Select(s => s.Mercury_ACR_Index.Value).ToList();
                mercuryIndexes.Sort();
                for (short i = 0; i < maxCount; i++)
                {
                    if (!mercuryIndexes.Contains(i))
                    {
                        return i;
                    }
                }
            }

            return -1;
        }

        /// <summary>
        /// Finds the highest MonitorPoint Index from the database and increments that value by and amount to create a unique ID.
        /// </summary>
        /// <returns>The next available Mercury index for a MonitorPoint.</returns>
        private int GetNextMonitorPointIndex()
        {

            // Same lowest-free search as NextAcrMercuryIndex, over the MonitorPoint rows of this
            // SCP and bounded by the MonitorPoints maximum. Example: used indexes 0 and 2 give 1.
            if (ScpId == -1)
            {
                return -1;
            }

            var maxCount = AccessCommonLookup.ReadMaxCount("MonitorPoints");

            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var mercuryIndexes = dc.MonitorPoints.Where(s => s.SCP_ID == ScpId && s.Mercury_MonitorPoint_Index != null)
                    .Select(s => s.Mercury_MonitorPoint_Index.Value).ToList();
                mercuryIndexes.Sort();
                for (short i = 0; i < maxCount; i++)
                {
                    if (!mercuryIndexes.Contains(i))
                    {
                        return i;
                    }
                }
            }

            return -1;
        }

        /// <summary>
        /// With the default -1 every ACR that has a Mercury index is returned; otherwise only those
        /// on the given SCP.
        /// </summary>
        private static List<AccessControlReader> GetAllAcrs(int scpId = -1)
        {    
            List<AccessControlReader> acrs;
            if (scpId == -1)
            {
                using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    acrs = dc.AccessControlReaders.Where(s => s.Mercury_ACR_Index != null).ToList();
                }
            }
            else
            {
                using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    acrs = dc.AccessControlReaders.Where(s => s.Mercury_ACR_Index != null && s.SCP_ID == scpId).ToList();
                }
            }

            return acrs;
        }

        /// <summary>
        /// Returns every MonitorPoint row that has a Mercury index, across all SCPs.
        /// </summary>
        private static List<Premisys.MonitorPoint> GetAllMonitorPoints()
        {
            List<Premisys.MonitorPoint> resultList;

            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                resultList = dc.MonitorPoints.Where(s => s.Mercury_MonitorPoint_Index != null).ToList();
            }

            return resultList;
        }

        /// <summary>
        /// Next ID from the table-wide helper on ElevatorFloors.Node_ID.
        /// </summary>
        public static int GetNextElevatorFloorNodeId()
        {
            int nextId = AccessCommonLookup.FindNextSmallintDatabaseID("ElevatorFloors", "Node_ID");
            return nextId;
        }

        /// <summary>
        /// Looks at the provided ACR_ID and SCP_ID to find the elevator node.
        /// </summary>
        /// <param name="acrId">Unique ID of the ACR</param>
        /// <returns>The ELEVATOR represented by the unique ID for an ACR that has it's STRIKE_MODE_ID = 3.</returns>
        private Elevator ReadElevator(int acrId)
        {
            // The stored procedure is called with the given ACR ID and SCP_ID -1; if it returns
            // several rows the last one wins, and if none, null is returned. Read passes an
            // elevator node's Node_ID here, and DeleteCabinetsOnSio likewise matches elevator
            // nodes to ACR IDs by Node_ID.
            Elevator retVal = null;
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                using (SqlCommand cmd = new SqlCommand("ID_ACRElevatorRead", conn))
                {
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@ACR_ID", acrId);
                    cmd.Parameters.AddWithValue("@SCP_ID", -1);
                    conn.Open();
                    using (SqlDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            // Columns are passed in the constructor's parameter order, and the
                            // reader gets this rack's Parent as its parent.
                            retVal = new Elevator(
                                SqlParamHelper.GetInt(rdr["ACR_ID"]),
                                SqlParamHelper.GetInt(rdr["SCP_ID"]),
                                SqlParamHelper.GetInt(rdr["Mercury_ACR_Index"]),
                                SqlParamHelper.GetInt(rdr["Reader_Cfg_ID"]),
                                SqlParamHelper.GetInt(rdr["Pair_ACR_ID"]),
                                SqlParamHelper.GetInt(rdr["Reader_SIO_ID"]),
                                SqlParamHelper.GetInt(rdr["Reader_Reader_ID"]),
                                SqlParamHelper.GetInt(rdr["Strike_SIO_ID"]),
                                SqlParamHelper.GetInt(rdr["Strike_Output_ID"]),
                                SqlParamHelper.GetInt(rdr["Strike_Min_Time"]),
                                SqlParamHelper.GetInt(rdr["Strike_Max_Time"]),
                                SqlParamHelper.GetInt(rdr["StrikeMode_ID"]),
                                SqlParamHelper.GetInt(rdr["Door_SIO_ID"]),
                                SqlParamHelper.GetInt(rdr["Door_Input_ID"]),
                                SqlParamHelper.GetInt(rdr["Door_Hold_Open_Time"]),
                                SqlParamHelper.GetInt(rdr["REX0_SIO_ID"]),
                                SqlParamHelper.GetInt(rdr["REX0_Input_ID"]),
                                SqlParamHelper.GetInt(rdr["REX1_SIO_ID"]),
                                SqlParamHelper.GetInt(rdr["REX1_Input_ID"]),
                                SqlParamHelper.GetInt(rdr["Alt_Reader_SIO_ID"]),
                                SqlParamHelper.GetInt(rdr["Alt_Reader_Reader_ID"]),
                                SqlParamHelper.GetInt(rdr["Alt_Reader_Cfg_ID"]),
                                SqlParamHelper.GetInt(rdr["CDFormatFlag"]),
                                SqlParamHelper.GetInt(rdr["Anti_Passback_Mode_ID"]),
                                SqlParamHelper.GetInt(rdr["Anti_Passback_Area_In_ID"]),
                                SqlParamHelper.GetInt(rdr["Anti_Passback_Area_to_ID"]),
                                SqlParamHelper.GetInt(rdr["AcrControlFlags"]),
                                SqlParamHelper.GetInt(rdr["Offline_Mode_ID"]),
                                SqlParamHelper.GetInt(rdr["Default_Mode_ID"]),
                                SqlParamHelper.GetInt(rdr["LEDMode_ID"]),
                                SqlParamHelper.GetInt(rdr["Pre_Held_Open_Alarm"]),
                                SqlParamHelper.GetInt(rdr["Anti_Passback_Delay"]),
                                SqlParamHelper.GetInt(rdr["ADA_Door_Strike_Time"]),
                                SqlParamHelper.GetInt(rdr["ADA_Door_Hold_Open_Time"]),
                                SqlParamHelper.GetInt(rdr["RexTimeZoneMask"]),
                                SqlParamHelper.GetInt(rdr["RexTimeZoneMaskLast"]),
                                SqlParamHelper.GetInt(rdr["ReaderFlags"]),
                                Parent);
                        }//END while (rdr.Read())
                    }
                }//END using (SqlCommand cmd = new SqlCommand(ID_ACRElevatorRead, conn))
                conn.Close();
            }//END using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))

            return retVal;
        }

        /// <summary>
        /// Gets all elevator floors for all elevators.
        /// </summary>
        /// <returns></returns>
        public static List<Premisys.ElevatorFloor> ReadAllElevatorFloors()
        {
            // Loads the whole ElevatorFloors table; Read filters it in memory by ACR and by latch
            // node.
            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                return dc.ElevatorFloors.ToList();
            }
        }

        /// <summary>
        /// Gets the nodes representing the cabinet.  This information is important in order to know if routines are
        /// being run on a rack object or if they are being run on a site of for a site.  If a site (panel) is involved
        /// it should not try to gather a security risk list.
        /// </summary>
        /// <param name="parentNodeId">The NODE_ID of the rack we want to read the nodes for.</param>
        /// <returns>A list of filled NODE objects.</returns>
        public static List<Node> ReadElevatorFloorNodes(short parentNodeId)
        {
            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Matches direct children of the given rack in the Node namespace; Read picks the
                // front and back latch among them by parent namespace.
                return dc.Nodes.Where(s => (short?)s.Parent_Node_ID == parentNodeId && s.NameSpace_ID == (short)NameSpaceType.Node).ToList();
            }
        }

        /// <summary>
        /// Gets the name of the rack by reading the OUTPUT_POINT from the database.
        /// </summary>
        /// <param name="nodeId">The NODE_ID of the rack we want to read the nodes for.</param>
        /// <returns>A name of the rack.</returns>
        public static string ReadOutputPointName(short nodeId)
        {
            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Returns the node's Name, or an empty string when no output point node has that
                // ID.
                var retVal = dc.Nodes.FirstOrDefault(s => s.Node_ID == nodeId && s.NameSpace_ID == (short)NameSpaceType.OuputPoint);
                return retVal != null ? retVal.Name : "";
            }
        }

        /// <summary>
        /// Determines if this object is a special rack type.
        /// </summary>
        /// <param name="acrId">The ACR_ID of the object we are reading the options for.</param>
        private void ReadSpecialRackOptions(int acrId)
        {
            // With no ACR row both options default to true. With a row whose
            // GenerateAlarmTransaction is null that option is also true, while AutoRecordVideo
            // always follows RackVideoRecording when a row exists.
            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var retVal = dc.AccessControlReaders.FirstOrDefault(s => s.ACR_ID == acrId);
                GenerateAlarmTransaction = (retVal != null && retVal.GenerateAlarmTransaction != null) ? retVal.GenerateAlarmTransaction.GetValueOrDefault() : true;
                AutoRecordVideo = (retVal == null) || retVal.RackVideoRecording;
            }
        }

        private static void UpdateRackOption(int frontAcrId, int backAcrId, bool generateAlarmTransaction, bool autoRecordVideo)
        {
            // Does nothing when both IDs are -1; otherwise every ACR row matching either ID gets
            // both flags, with changes submitted after each row.
            if (frontAcrId == -1 && backAcrId == -1)
            {
                return;
            }
            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var objects = dc.AccessControlReaders.Where(s => s.ACR_ID == frontAcrId || s.ACR_ID == backAcrId);

                foreach (AccessControlReader acr in objects)
                {
                    acr.GenerateAlarmTransaction = generateAlarmTransaction;
                    acr.RackVideoRecording = autoRecordVideo;

                    dc.SubmitChanges();
                }
            }
        }

        /// <summary>
        /// Updates the parent Namespace and parent nodeId for a database row based of it's namespaceId and nodeId.
        /// </summary>
        public static void UpdateNodeParent(short namespaceId, short nodeId, short parentNamepaceId, short parentNodeId, string name="")
        {
            // A non-empty name is written along with the parent columns; the default empty name
            // leaves Name untouched. In both branches only the row matching both Node_ID and
            // NameSpace_ID is updated.
            if (name != string.Empty)
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    using (SqlCommand cmd = new SqlCommand(@"UPDATE Node SET Parent_NameSpace_ID = @parentNamespaceId, Parent_Node_ID = @ParentNodeID, Name = @name
                                                        WHERE Node_ID = @nodeId and NameSpace_ID = @namespaceId", conn))
                    {
                        cmd.Parameters.AddWithValue("@name", name);
                        cmd.Parameters.AddWithValue("@parentNamespaceId", parentNamepaceId);
                        cmd.Parameters.AddWithValue("@parentNodeId", parentNodeId);
                        cmd.Parameters.AddWithValue("@nodeId", nodeId);
                        cmd.Parameters.AddWithValue("namespaceId", namespaceId);
                        conn.Open();
                        cmd.ExecuteNonQuery();
                    }
                    conn.Close();
                }           
            }
            else
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    using (SqlCommand cmd = new SqlCommand(@"UPDATE Node SET Parent_NameSpace_ID = @parentNamespaceId, Parent_Node_ID = @ParentNodeID
                                                        WHERE Node_ID = @nodeId and NameSpace_ID = @namespaceId", conn))
                    {
                        cmd.Parameters.AddWithValue("@parentNamespaceId", parentNamepaceId);
                        cmd.Parameters.AddWithValue("@parentNodeId", parentNodeId);
                        cmd.Parameters.AddWithValue("@nodeId", nodeId);
                        cmd.Parameters.AddWithValue("namespaceId", namespaceId);
                        conn.Open();
                        cmd.ExecuteNonQuery();
                    }
                    conn.Close();
                }
            }
        }

        /// <summary>
        /// Sets Parent_UI_ID to the Cabinet class name on every namespace 72 node under the given
        /// parent node and parent namespace, so reader nodes re-parented there earlier are stamped
        /// again.
        /// </summary>
        public static void UpdateElevatorNodeParentUid(short parentNamepaceId, short parentNodeId)
        {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    using (SqlCommand cmd = new SqlCommand(@"UPDATE Node SET Parent_UI_ID = 'TelmeVan.AccessUI.Objects.Cabinet'
                                                        WHERE Parent_Node_ID = @parentNodeId and NameSpace_ID = '72' and Parent_NameSpace_ID = @parentNamespaceId", conn))
                    {
                        cmd.Parameters.AddWithValue("@parentNamespaceId", parentNamepaceId);
                        cmd.Parameters.AddWithValue("@parentNodeId", parentNodeId);
                        
                        conn.Open();
                        cmd.ExecuteNonQuery();
                    }
                    conn.Close();
                }          
        }

        /// <summary>
        /// Updates the Name for a database row based of it's namespaceId and nodeId.
        /// </summary>
        /// <param name="namespaceId">Name of the Namespace to use</param>
        /// <param name="nodeId">Node_ID of the row to update.</param>
        /// <param name="name">The name of the Node</param>
        public static void UpdateNodeName(short namespaceId, short nodeId, string name)
        {
            // Renames the single node identified by both namespace and ID; Update uses it for the
            // latch nodes.
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                using (SqlCommand cmd = new SqlCommand("UPDATE Node SET Name = @name WHERE Node_ID = @nodeId and NameSpace_ID = @namespaceId", conn))
                {
                    cmd.Parameters.AddWithValue("@name", name);
                    cmd.Parameters.AddWithValue("@nodeId", nodeId);
                    cmd.Parameters.AddWithValue("@namespaceId", namespaceId);
                    conn.Open();
                    cmd.ExecuteNonQuery();
                }
                conn.Close();
            }
        }

        /// <summary>
        /// -1 or an unknown rack ID does nothing; otherwise the rack node is moved to
        /// Parent_Node_ID 0 under the global CabinetCollection UI ID.
        /// </summary>
        public static void UpdateRackNodeParent(short rackNodeId)
        {
            if (rackNodeId == -1)
            {
                return;
            }

            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var rackNode = dc.Nodes.FirstOrDefault(s => s.NameSpace_ID == (short)NameSpaceType.Rack && s.Node_ID == rackNodeId);
                if (rackNode == null)
                {
                    return;
                }

                rackNode.Parent_Node_ID = 0;
                rackNode.Parent_UI_ID = "TelmeVan.AccessUI.Collections.Global.CabinetCollection";

                dc.SubmitChanges();
            }
        }

        /// <summary>
        /// Passing -1 returns false even though empty slots hold -1; any other ID returns true when
        /// it equals one of the nine node ID slots.
        /// </summary>
        public bool IsLinkedMonitorPoint(int monitorPointNodeId)
        {
            return (monitorPointNodeId != -1 && 
                (monitorPointNodeId == FrontDpiNodeId ||
                monitorPointNodeId == FrontElecLockNodeId ||
                monitorPointNodeId == FrontMechLockNodeId ||
                monitorPointNodeId == BackDpiNodeId ||
                monitorPointNodeId == BackElecLockNodeId ||
                monitorPointNodeId == BackMechLockNodeId ||
                monitorPointNodeId == TopMonitorPointNodeId || 
                monitorPointNodeId == LeftMonitorPointNodeId ||
                monitorPointNodeId == RightMonitorPointNodeId));
        }

        /// <summary>
        /// Collects the node IDs of filled slots in a fixed order: front DPI, electric and
        /// mechanical lock, the same three at the back, then top, left and right. Example: only
        /// FrontDpiNodeId 40 and TopMonitorPointNodeId 41 set gives [40, 41].
        /// </summary>
        public List<short> GetAllMonitorPointIds()
        {
            var nodeIds = new List<short>(9);
            if (FrontDpiNodeId > -1)
            {
                nodeIds.Add((short)FrontDpiNodeId);
            }
            if (FrontElecLockNodeId > -1)
            {
                nodeIds.Add((short)FrontElecLockNodeId);
            }
            if (FrontMechLockNodeId > -1)
            {
                nodeIds.Add((short)FrontMechLockNodeId);
            }
            if (BackDpiNodeId > -1)
            {
                nodeIds.Add((short)BackDpiNodeId);
            }
            if (BackElecLockNodeId > -1)
            {
                nodeIds.Add((short)BackElecLockNodeId);
            }
            if (BackMechLockNodeId > -1)
            {
                nodeIds.Add((short)BackMechLockNodeId);
            }
            if (TopMonitorPointNodeId > -1)
            {
                nodeIds.Add((short)TopMonitorPointNodeId);
            }
            if (LeftMonitorPointNodeId > -1)
            {
                nodeIds.Add((short)LeftMonitorPointNodeId);
            }
            if (RightMonitorPointNodeId > -1)
            {
                nodeIds.Add((short)RightMonitorPointNodeId);
            }

            return nodeIds;
        }

        /// <summary>
        /// Same slot order and the same skip rule for negative values, over the Mercury indexes;
        /// RequestMonitorPointStatus uses only their minimum and maximum.
        /// </summary>
        public List<short> GetAllMonitorPointMercuryIndexes()
        {
            var mercuryIndexes = new List<short>(9);
            if (FrontDpiMercuryIndex > -1)
            {
                mercuryIndexes.Add((short)FrontDpiMercuryIndex);
            }
            if (FrontElecLockMercuryIndex > -1)
            {
                mercuryIndexes.Add((short)FrontElecLockMercuryIndex);
            }
            if (FrontMechLockMercuryIndex > -1)
            {
                mercuryIndexes.Add((short)FrontMechLockMercuryIndex);
            }
            if (BackDpiMercuryIndex > -1)
            {
                mercuryIndexes.Add((short)BackDpiMercuryIndex);
            }
            if (BackElecLockMercuryIndex > -1)
            {
                mercuryIndexes.Add((short)BackElecLockMercuryIndex);
            }
            if (BackMechLockMercuryIndex > -1)
            {
                mercuryIndexes.Add((short)BackMechLockMercuryIndex);
            }
            if (TopMonitorPointMercuryIndex > -1)
            {
                mercuryIndexes.Add((short)TopMonitorPointMercuryIndex);
            }
            if (LeftMonitorPointMercuryIndex > -1)
            {
                mercuryIndexes.Add((short)LeftMonitorPointMercuryIndex);
            }
            if (RightMonitorPointMercuryIndex > -1)
            {
                mercuryIndexes.Add((short)RightMonitorPointMercuryIndex);
            }

            return mercuryIndexes;
        }

        /// <summary>
        /// Same slot order over the input IDs; RequestBoardStatus maps them to SIO IDs.
        /// </summary>
        public List<short> GetAllInputPointIds()
        {
            var inputPointIds = new List<short>(9);
            if (FrontDpiInputId > -1)
            {
                inputPointIds.Add((short)FrontDpiInputId);
            }
            if (FrontElecLockInputId > -1)
            {
                inputPointIds.Add((short)FrontElecLockInputId);
            }
            if (FrontMechLockInputId > -1)
            {
                inputPointIds.Add((short)FrontMechLockInputId);
            }
            if (BackDpiInputId > -1)
            {
                inputPointIds.Add((short)BackDpiInputId);
            }
            if (BackElecLockInputId > -1)
            {
                inputPointIds.Add((short)BackElecLockInputId);
            }
            if (BackMechLockInputId > -1)
            {
                inputPointIds.Add((short)BackMechLockInputId);
            }
            if (TopMonitorPointInputId > -1)
            {
                inputPointIds.Add((short)TopMonitorPointInputId);
            }
            if (LeftMonitorPointInputId > -1)
            {
                inputPointIds.Add((short)LeftMonitorPointInputId);
            }
            if (RightMonitorPointInputId > -1)
            {
                inputPointIds.Add((short)RightMonitorPointInputId);
            }

            return inputPointIds;
        }

        /// <summary>
        /// Looks at the provided ParentNamespace_ID and SCP_ID to find the BP_POINT.
        /// </summary>
        /// <param name="parentNamespaceId">The ParentNamespace of the BP_POINT.</param>
        private int GetMonitorPointNodeId(int parentNamespaceId)
        {
            // Returns the Node_ID of the first monitor point node under this rack with the given
            // parent namespace, or -1 when there is none; CreateMonitorPoint uses it to find the
            // point it replaces.
            var retVal = -1;

            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var node = dc.Nodes.FirstOrDefault(s => s.Parent_Node_ID == Node_ID && s.NameSpace_ID == (short)NameSpaceType.MonitorPoint && s.Parent_NameSpace_ID == parentNamespaceId);
                if (node != null)
                {
                    retVal = node.Node_ID;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Deletes all of the BP_POINT nodes and BP_POINT rows that are in a Rack.  This should
        /// be called from a delete all node function.
        /// </summary>
        /// <remarks>These can only exist within the XML if they are added in the .cs file</remarks>
        private void DeleteAllMonitorPoints()
        {
            // MonitorPoint rows are deleted first because the join that finds them needs the Node
            // rows still present. Only nodes under this rack with a parent namespace above 0 are
            // touched.
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(@"delete m from Node n INNER JOIN MonitorPoint m
                                                        on n.Node_ID = m.MonitorPoint_ID
                                                           where n.NameSpace_ID = 27 and n.Parent_Node_ID = @parentNodeId and n.Parent_NameSpace_ID > 0", conn))
                {
                    cmd.Parameters.AddWithValue("@parentNodeId", Node_ID);
                    cmd.ExecuteNonQuery();
                }

                // Then the namespace 27 nodes themselves, matched by the same parent filter.
                using (SqlCommand cmd = new SqlCommand(@"delete from Node
                                                    where NameSpace_ID = 27 and Parent_Node_ID = @parentNodeId and Parent_NameSpace_ID > 0", conn))
                {
                    cmd.Parameters.AddWithValue("@parentNodeId", Node_ID);
                    cmd.ExecuteNonQuery();
                }
            }

            // Clears the namespace 27 permission rows by the node IDs held in the slot properties,
            // so those slots must have been loaded by Read for the right rows to go.
            DeleteAllChildMonitorPointPermissions();
        }

        /// <summary>
        /// Deletes one monitor point's MonitorPoint row, its namespace 27 node and its permission
        /// rows, each in a separate statement.
        /// </summary>
        private static void DeleteMonitorPoint(short monitorPointId)
        {
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(@"delete from MonitorPoint 
                                                    where MonitorPoint_ID = @NodeId", conn))
                {
                    cmd.Parameters.AddWithValue("@NodeId", monitorPointId);
                    cmd.ExecuteNonQuery();
                }

                using (SqlCommand cmd = new SqlCommand(@"delete from Node 
                                                    where Node_ID = @NodeId and NameSpace_ID = 27", conn))
                {
                    cmd.Parameters.AddWithValue("@NodeId", monitorPointId);
                    cmd.ExecuteNonQuery();
                }
            }

            DeleteChildMonitorPointPermissions(monitorPointId);
        }

        /// <summary>
        /// Removes the namespace 27 GroupFilterHardware rows for one monitor point ID.
        /// </summary>
        public static void DeleteChildMonitorPointPermissions(short monitorPointId)
        {
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(@"delete from GroupFilterHardware
                                                    where NameSpace_ID = 27 and Database_ID = @NodeId", conn))
                {
                    cmd.Parameters.AddWithValue("@NodeId", monitorPointId);
                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Replaces the MonitorPoint row and node of the rack for the given parent namespace.
        /// </summary>
        /// <param name="inputId">The input the new monitor point is linked to, or -1 for none.</param>
        /// <param name="inputPositionName">The name of the new monitor point node.</param>
        /// <param name="parentNamespaceId">The position of the monitor point in the rack.</param>
        private void CreateMonitorPoint(int inputId, string inputPositionName, int parentNamespaceId)
        {
            // The existing point for this position is looked up before anything is deleted. Update
            // calls this once per slot, so each save replaces the slot's point with a freshly
            // numbered one.
            var previousNodeId = GetMonitorPointNodeId(parentNamespaceId);

            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                conn.Open();

                // The old node, its MonitorPoint row and the permissions copied to it are all
                // removed.
                if (previousNodeId > -1)
                {
                    using (SqlCommand cmd = new SqlCommand(@"delete from Node where NameSpace_ID = 27 and Node_ID = @previousNodeId", conn))
                    {
                        cmd.Parameters.AddWithValue("@previousNodeId", previousNodeId);
                        cmd.ExecuteNonQuery();
                    }

                    using (SqlCommand cmd = new SqlCommand(@"delete from MonitorPoint where MonitorPoint_ID = @previousNodeId", conn))
                    {
                        cmd.Parameters.AddWithValue("@previousNodeId", previousNodeId);
                        cmd.ExecuteNonQuery();
                    }

                    // Permissions are removed under the MonitorPoint namespace and the old ID.
                    DeleteChildObjectPermissions((short)NameSpaceType.MonitorPoint, (short)previousNodeId);
                }

                // A slot with input -1 ends here, left empty; otherwise the new point gets the
                // next table-wide ID and the lowest free Mercury index on this SCP.
                if (inputId != -1)
                {
                    int monitorPointId = GetNextMonitorPointId();
                    int mercuryIndex = GetNextMonitorPointIndex();

                    // Entry and exit delays are 30 and the row is tied to the rack's _scpId;
                    // mercuryIndex is -1 when the SCP has no free index or the rack has no SCP.
                    using (SqlCommand cmd = new SqlCommand(@"INSERT INTO MonitorPoint (Input_ID, MonitorPoint_ID, Entry_Delay, Mercury_MonitorPoint_Index,
                                                                    Exit_Delay, LogFunctionCode_ID, MonitorPointMode_ID, SCP_ID)
                                                                    VALUES (@inputId, @nodeId, 30, @mercuryIndexId, 30, 0, 0, @scpId)", conn))
                    {
                        cmd.Parameters.AddWithValue("@inputId", inputId);
                        cmd.Parameters.AddWithValue("@nodeId", monitorPointId);
                        cmd.Parameters.AddWithValue("@mercuryIndexId", mercuryIndex);
                        cmd.Parameters.AddWithValue("@scpId", _scpId);
                        cmd.ExecuteNonQuery();
                    }

                    // The node takes the monitor point ID as its Node_ID, the given position name
                    // as its Name, the rack as parent and the slot's namespace as
                    // Parent_Namespace_ID, which is what GetMonitorPointNodeId and Read match on.
                    using (SqlCommand cmd = new SqlCommand(@"INSERT INTO Node (UI_ID, Name, Parent_UI_ID, Description, Node_ID, Parent_Node_ID, Expanded,
                                                    Namespace_ID, Parent_Namespace_ID, SubType_ID)
                                            VALUES ('TelmeVan.AccessUI.MonitorPoint', @name, 'TelmeVan.AccessUI.MonitorPointCollection', ' ', @nodeId, @parentNodeID, 1,
                                                    27, @parentNamespaceId, 0)", conn))
                    {
                        cmd.Parameters.AddWithValue("@name", inputPositionName);
                        cmd.Parameters.AddWithValue("@nodeId", monitorPointId);
                        cmd.Parameters.AddWithValue("@parentNodeID", Node_ID);
                        cmd.Parameters.AddWithValue("@parentNamespaceId", parentNamespaceId);
                        cmd.ExecuteNonQuery();
                    }
                    // The new point receives copies of the rack's group permission rows.
                    CreateChildObjectPermissions((short)NameSpaceType.MonitorPoint, (short)monitorPointId);
                }
            }
        }

        #region Cabinet Table Specific Queries
        /// <summary>
        /// Returns the ACR's StrikeMode_ID, or -1 when there is no such ACR or the column is null.
        /// </summary>
        public static int ReadLatchCountOnAcr(int acrId)
        {
            var retVal = -1;
            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                
                var acr = dc.AccessControlReaders.FirstOrDefault(s => s.ACR_ID == acrId);
                
                if (acr != null)
                {
                    if (acr.StrikeMode_ID.HasValue)
                    {
                        retVal = acr.StrikeMode_ID.Value;
                    }
                }
            }

            return retVal;
        }

        public static void DeleteCabinetsOnSio(SIO sio)
        {
            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Gathers the readers and outputs on the SIO, the ACRs on those readers and the
                // elevator floors on those outputs.
                var readerIds = dc.Readers.Where(s => s.SIO_ID == sio.SIO_ID && s.SCP_ID == sio.SCP_ID).Select(s => s.Reader_ID).ToList();
                var outputIds = dc.OutputPoints.Where(s => s.SIO_ID == sio.SIO_ID && s.SCP_ID == sio.SCP_ID).Select(s => s.Output_ID).ToList();
                var acrIds = dc.AccessControlReaders.Where(s => readerIds.Contains((short)s.Reader_Reader_ID)).Select(s => s.ACR_ID).ToList();
                var elevatorFloorIds = dc.ElevatorFloors.Where(s => outputIds.Contains((short)s.Output_ID)).Select(s => s.Node_ID).ToList();

                // Racks are found as the distinct parents of elevator nodes on those ACRs or latch
                // floor nodes on those outputs, counting only nodes whose parent namespace lies
                // between Rack and MonitorPointTumblerBack in NameSpaceType.
                var rackIds = dc.Nodes.Where(s => 
                    s.Parent_NameSpace_ID >= (short)NameSpaceType.Rack && s.Parent_NameSpace_ID <= (short)NameSpaceType.MonitorPointTumblerBack &&
                    s.Parent_Node_ID != null && s.Parent_Node_ID > -1 &&
                    ((s.NameSpace_ID == (short)NameSpaceType.Elevator && acrIds.Contains(s.Node_ID)) || 
                    (s.NameSpace_ID == (short)NameSpaceType.Node && elevatorFloorIds.Contains(s.Node_ID)))).Select(s => s.Parent_Node_ID).Distinct().ToList();

                
                // Null and -1 parent IDs are skipped.
                foreach (short? rackId in rackIds)
                {
                    if (rackId.HasValue && rackId != -1)
                    {
                        // Each rack is loaded fresh and deleted; through Delete this also deletes
                        // racks linked to it.
                        Cabinet cab = new Cabinet(rackId.Value, null);
                        cab.Delete();
                    }   
                }

                // Afterwards the monitor points whose inputs are on the SIO are deleted one by
                // one, limited to those with a node that has a parent namespace.
                var inputIds = dc.InputPoints.Where(s => s.SIO_ID == sio.SIO_ID && s.SCP_ID == sio.SCP_ID).Select(s => s.Input_ID).ToList();
                var monitorPointIds = dc.MonitorPoints.Where(s => inputIds.Contains((short)s.Input_ID)).Select(s => s.Id).ToList();
                var monitorPoints = dc.Nodes.Where(s => s.NameSpace_ID == (short)NameSpaceType.MonitorPoint && s.Parent_NameSpace_ID != null &&
                monitorPointIds.Contains(s.Node_ID)).Select(s => s.Node_ID).Distinct().ToList();
                
                foreach (short monitorPoint in monitorPoints)
                {
                    DeleteMonitorPoint(monitorPoint);
                }
            }
        }

        #endregion Cabinet Table Specific Queries

        /// <summary>
        /// Removes plugin device links in namespaces 152 and 154 for this rack's Node_ID.
        /// </summary>
        private void DeletePluginDeviceLinks()
        {
            using (SqlConnection sqlConnection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                sqlConnection.Open();
                using (SqlCommand sqlCommand = new SqlCommand(@"delete from PluginPointDeviceLink
                                                    where (NameSpace_ID = 152 or NameSpace_ID = 154) and Node_ID = @nodeId", sqlConnection))
                {
                    sqlCommand.Parameters.AddWithValue("@nodeId", base.Node_ID);
                    sqlCommand.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Loads the neighbours only when at least one is missing; each loader skips a side that is
        /// already set.
        /// </summary>
        public void ReadCabinetLinks()
        {
            if (LeftCabinetLink == null || RightCabinetLink == null)
            {
                ReadRightCabinetLink();
                ReadLeftCabinetLink();
            }
        }

        private void ReadRightCabinetLink()
        {
            var elevatorFloor = _frontElevatorFloor;
            // A right neighbour exists when the front floor's Input_ID is non-null and not -1;
            // that value is the neighbour's Node_ID as written by UpdateCabinetLink.
            if (elevatorFloor != null && elevatorFloor.Input_ID != null && RightCabinetLink == null
                && (elevatorFloor.Input_ID != null ? (int)elevatorFloor.Input_ID : -1) != -1)
            {
                // The neighbour's LeftCabinetLink is set to this rack so ReadCabinetLinks on it
                // does not load this rack again. The explicit Read returns at once if the
                // constructor's Read already found both latch IDs.
                RightCabinetLink = new Cabinet((int)elevatorFloor.Input_ID, null) { LeftCabinetLink = this };
                RightCabinetLink.Read();
            }
        }

        private void ReadLeftCabinetLink()
        {
            // A full rack finds its left neighbour through the back floor's Input_ID; a half rack
            // has no back floor and uses GetHalfRackLeftCabinetNodeId instead.
            if (!IsHalfRack())
            {
                var elevatorFloor = _backElevatorFloor;
                if (elevatorFloor != null && elevatorFloor.Input_ID != null && LeftCabinetLink == null
                    && (elevatorFloor.Input_ID != null ? (int)elevatorFloor.Input_ID : -1) != -1)
                {
                    LeftCabinetLink = new Cabinet((int)elevatorFloor.Input_ID, null) { RightCabinetLink = this };
                    LeftCabinetLink.Read();
                }
            }
            else
            {
                var leftCabinetNodeId = GetHalfRackLeftCabinetNodeId();

                if (leftCabinetNodeId == -1)
                {
                    return;
                }

                // The half-rack neighbour gets this rack as its right link, as in the full-rack
                // case.
                LeftCabinetLink = new Cabinet(leftCabinetNodeId, null) { RightCabinetLink = this };
                LeftCabinetLink.Read();
            }
        }

        private short GetHalfRackLeftCabinetNodeId()
        {
            // The front floor must be numbered 2 or above. Example: front floor 3 on ACR 12 looks
            // for floor 2 on ACR 12 and returns the parent of that floor's node, which is the rack
            // holding it.
            if (_frontElevatorFloor == null || _frontElevatorFloor.FloorNumber < 2)
            {
                return -1;
            }

            using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var leftRackElevatorFloor = dc.ElevatorFloors.FirstOrDefault(s => s.ACR_ID == _frontElevatorFloor.ACR_ID && s.FloorNumber == _frontElevatorFloor.FloorNumber - 1);

                if (leftRackElevatorFloor == null)
                {
                    return -1;
                }

                // The floor's node in the Node namespace gives its Parent_Node_ID; a missing node
                // or null parent returns -1.
                var elevatorFloorNode = dc.Nodes.FirstOrDefault(s => s.NameSpace_ID == (short) NameSpaceType.Node && s.Node_ID == leftRackElevatorFloor.Node_ID);
                if (elevatorFloorNode != null && elevatorFloorNode.Parent_Node_ID != null)
                {
                    return elevatorFloorNode.Parent_Node_ID.Value;
                }

                return -1;
            }
        }

        /// <summary>
        /// Walks rightwards through the chain, loading each neighbour's security. Returns true as
        /// soon as the user lacks the permission on one of them, and false when the end of the
        /// chain is reached with every rack permitted.
        /// </summary>
        private bool ReadRightCabinetLinkRecursive(AccessPermissionType permissionType = AccessPermissionType.View)
        {
            ReadRightCabinetLink();
            if (RightCabinetLink != null)
            {
                RightCabinetLink.ReadSecurity();
                if (!GroupSecurity.UserHasObjectPermission(RightCabinetLink.MapGroupIdToSecurity, permissionType))
                {
                    return true;
                }

                if (RightCabinetLink.ReadRightCabinetLinkRecursive(permissionType))
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Same walk as ReadRightCabinetLinkRecursive, in the leftward direction.
        /// </summary>
        private bool ReadLeftCabinetLinkRecursive(AccessPermissionType permissionType = AccessPermissionType.View)
        {
            ReadLeftCabinetLink();
            if (LeftCabinetLink != null)
            {
                LeftCabinetLink.ReadSecurity();
                if (!GroupSecurity.UserHasObjectPermission(LeftCabinetLink.MapGroupIdToSecurity, permissionType))
                {
                    return true;
                }

                if (LeftCabinetLink.ReadLeftCabinetLinkRecursive(permissionType))
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Checks the direct neighbours first and then each side's chain outward; true means some
        /// linked rack failed the permission check. Delete uses the links this loads, not the
        /// result.
        /// </summary>
        public bool ReadCabinetLinksRecursive(AccessPermissionType permissionType = AccessPermissionType.View)
        {
            ReadCabinetLinks();

            if (RightCabinetLink != null)
            {
                RightCabinetLink.ReadSecurity();
                if (!GroupSecurity.UserHasObjectPermission(RightCabinetLink.MapGroupIdToSecurity, permissionType))
                {
                    return true;
                }

                if (RightCabinetLink.ReadRightCabinetLinkRecursive(permissionType))
                {
                    return true;
                }
            }

            if (LeftCabinetLink != null)
            {
                LeftCabinetLink.ReadSecurity();
                if (!GroupSecurity.UserHasObjectPermission(LeftCabinetLink.MapGroupIdToSecurity, permissionType))
                {
                    return true;
                }

                if (LeftCabinetLink.ReadLeftCabinetLinkRecursive(permissionType))
                {
                    return true;
                }
            }

            return false;
        }

        public void UpdateCabinetLinks()
        {
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                conn.Open();
                // Writes this rack's neighbours into its latch floors: the right neighbour's
                // Node_ID onto the front latch's floor and the left neighbour's onto the back
                // latch's floor.
                if (RightCabinetLink != null && FrontFloorId != -1)
                {
                    UpdateCabinetLink(FrontLatchId, RightCabinetLink.Node_ID);
                }

                if (LeftCabinetLink != null && BackFloorId != -1)
                {
                    UpdateCabinetLink(BackLatchId, LeftCabinetLink.Node_ID);
                }
            }
        }

        /// <summary>
        /// Updates every ElevatorFloors row whose Output_ID equals latchId, storing the neighbour's
        /// Node_ID in Input_ID, where ReadRightCabinetLink and ReadLeftCabinetLink read it back.
        /// </summary>
        public static void UpdateCabinetLink(int latchId, int linkedCabinetNodeId)
        {
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand("update ElevatorFloors SET Input_ID = @linkId where Output_ID = @floorOutputId", conn))
                {
                    cmd.Parameters.AddWithValue("@linkId", linkedCabinetNodeId);
                    cmd.Parameters.AddWithValue("@floorOutputId", latchId);
                    cmd.ExecuteNonQuery();
                    conn.Close();
                }
            }
        }

        /// <summary>
        /// Copies each GroupFilterHardware row of this rack, with all its allow and deny flags and
        /// IsInherited, onto the given namespace and ID; a rack with no rows gives the child none.
        /// </summary>
        public void CreateChildObjectPermissions(short namespaceId, short nodeId)
        {        
            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var currentData = dc.GroupFilterHardwares.Where(s => 
                    s.NameSpace_ID == (short)NameSpaceType.Rack 
                    && s.Database_ID == Node_ID);

                List<GroupFilterHardware> newContent = new List<GroupFilterHardware>();

                foreach (var currentDatum in currentData)
                {
                    newContent.Add(new GroupFilterHardware {
                        Group_ID = currentDatum.Group_ID,
                        NameSpace_ID = namespaceId,
                        Database_ID = nodeId,
                        ViewPermissionAllow = currentDatum.ViewPermissionAllow,
                        ViewPermissionDeny = currentDatum.ViewPermissionDeny,
                        DeletePermissionAllow = currentDatum.DeletePermissionAllow,
                        DeletePermissionDeny = currentDatum.DeletePermissionDeny,
                        AddPermissionAllow = currentDatum.AddPermissionAllow,
                        AddPermissionDeny = currentDatum.AddPermissionDeny,
                        ViewActionsPermissionAllow = currentDatum.ViewActionsPermissionAllow,
                        ViewActionsPermissionDeny = currentDatum.ViewActionsPermissionDeny,
                        IsInherited = currentDatum.IsInherited
                    });
                }

                // All copies are inserted with a single SubmitChanges.
                dc.GroupFilterHardwares.InsertAllOnSubmit(newContent);

                dc.SubmitChanges();
            }
        }

        public static void DeleteChildObjectPermissions(short namespaceId, short nodeId)
        {
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(@"delete from GroupFilterHardware
                                                    where NameSpace_ID = @namespaceId and
                                                        Database_ID = @nodeId ", conn))
                {
                    cmd.Parameters.AddWithValue("@nodeId", nodeId);
                    cmd.Parameters.AddWithValue("@namespaceId", namespaceId);
                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Deletes the namespace 27 permission rows of all nine node ID slots in one statement;
        /// empty slots pass -1.
        /// </summary>
        public void DeleteAllChildMonitorPointPermissions()
        {
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(@"delete from GroupFilterHardware
                                                    where NameSpace_ID = 27 and
                                                        (Database_ID = @TopMonitorPointNodeId or
                                                         Database_ID = @LeftMonitorPointNodeId or
                                                         Database_ID = @RightMonitorPointNodeId or
                                                         Database_ID = @FrontDpiNodeId or
                                                         Database_ID = @FrontElecLockNodeId or
                                                         Database_ID = @FrontMechLockNodeId or
                                                         Database_ID = @BackDpiNodeId or
                                                         Database_ID = @BackElecLockNodeId or
                                                         Database_ID = @BackMechLockNodeId)", conn))
                {                  
                    cmd.Parameters.AddWithValue("@TopMonitorPointNodeId", TopMonitorPointNodeId);
                    cmd.Parameters.AddWithValue("@LeftMonitorPointNodeId", LeftMonitorPointNodeId);
                    cmd.Parameters.AddWithValue("@RightMonitorPointNodeId", RightMonitorPointNodeId);
                    cmd.Parameters.AddWithValue("@FrontDpiNodeId", FrontDpiNodeId);
                    cmd.Parameters.AddWithValue("@FrontElecLockNodeId", FrontElecLockNodeId);
                    cmd.Parameters.AddWithValue("@FrontMechLockNodeId", FrontMechLockNodeId);
                    cmd.Parameters.AddWithValue("@BackDpiNodeId", BackDpiNodeId);
                    cmd.Parameters.AddWithValue("@BackElecLockNodeId", BackElecLockNodeId);
                    cmd.Parameters.AddWithValue("@BackMechLockNodeId", BackMechLockNodeId);
                    cmd.ExecuteNonQuery();
                }
            }
        }

        public static Dictionary<short, short> GetAccesLevelDictionary(int latchCount)
        {
            // The never-active time zone index is looked up once and every floor gets that same
            // value. Example: latchCount 3 gives keys 0, 1 and 2 each mapped to it; 0 or less
            // gives an empty map.
            short deniedAccessLevel = (System.Convert.ToInt16(Premisys.TimeZone.TimeZoneIndex("*Never*Active*")));
            var dict = new Dictionary<short, short>();

            for (short i = 0; i < latchCount; i++)
            {
                dict.Add(i, deniedAccessLevel);
            }

            return dict;
        }

        /// <summary>
        /// Returns false without sending anything when no slot has a Mercury index. Otherwise
        /// requests start at the lowest index in blocks of 100 until the highest is covered.
        /// Example: indexes 5, 130 and 250 give requests starting at 5, 105 and 205.
        /// </summary>
        public bool RequestMonitorPointStatus(IAsi asi)
        {
            var mercuryIndexes = GetAllMonitorPointMercuryIndexes();

            if (!mercuryIndexes.Any())
            {
                return false;
            }

            var maxMercuryIndex = mercuryIndexes.Max();
            var minMercuryIndex = mercuryIndexes.Min();

            asi.StatusRequestMonitorPoint((short)ScpId, (short)minMercuryIndex, (short)100, ar => { });

            // Each pass moves the start up by 100 while the highest index is at or beyond start +
            // 100.
            while (maxMercuryIndex >= minMercuryIndex + 100)
            {
                minMercuryIndex += 100;
                asi.StatusRequestMonitorPoint((short)ScpId, (short)minMercuryIndex, (short)100, ar => { });
            }

            return true;
        }

        /// <summary>
        /// Maps the rack's input IDs to distinct SIO IDs and sends one request spanning their
        /// range. Example: SIOs 2 and 5 give a request from 2 with count 4; with no inputs nothing
        /// is sent.
        /// </summary>
        public void RequestBoardStatus(IAsi asi)
        {
            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var inputPointIds = GetAllInputPointIds();
                var allInputs = dc.InputPoints.Where(s => inputPointIds.Contains(s.Input_ID)).Select(s => s.SIO_ID).Distinct().ToList();

                if (!allInputs.Any())
                {
                    return;
                }

                var maxSioId = allInputs.Max();
                var minSioId = allInputs.Min();

                asi.StatusRequestSio((short)ScpId, (short)minSioId, (short)(maxSioId - minSioId + 1));
            }
        }

        /// <summary>
        /// Joins inputs to monitor points, keeps this rack's monitor point nodes and maps each SIO
        /// to the first node seen on it; later points on the same SIO are dropped.
        /// </summary>
        public ConcurrentDictionary<short, short> GetMonitorPointSioDictionary()
        {
            var monitorPointSioDictionary = new ConcurrentDictionary<short, short>();

            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var monitorPointIds = GetAllMonitorPointIds();

                var queryResults =
                    dc.InputPoints.Join(dc.MonitorPoints, inputPoint => inputPoint.Input_ID,
                        monitorPoint => (short)monitorPoint.Input_ID, (inputPoint, monitorPoint) => new {inputPoint, monitorPoint})
                    .Where(h => monitorPointIds.Contains(h.monitorPoint.MonitorPoint_ID))
                    .Select(t => new SioIdNodeId {SioId = t.inputPoint.SIO_ID, NodeId = t.monitorPoint.MonitorPoint_ID}).ToList();
                
                foreach (var result in queryResults)
                {
                    if (!monitorPointSioDictionary.ContainsKey(result.SioId))
                    {
                        monitorPointSioDictionary.TryAdd(result.SioId, result.NodeId);
                    }
                }
            }

            return monitorPointSioDictionary;
        }

        /// <summary>
        /// Pair of SIO ID and monitor point node ID, produced by the querying overload and accepted
        /// by the one below.
        /// </summary>
        public class SioIdNodeId
        {
            public short SioId;
            public short NodeId;
        }

        /// <summary>
        /// Same first-per-SIO rule as the querying overload, applied to rows already loaded, so no
        /// database call is made here.
        /// </summary>
        public ConcurrentDictionary<short, short> GetMonitorPointSioDictionary(List<SioIdNodeId> queryResults)
        {
            var monitorPointSioDictionary = new ConcurrentDictionary<short, short>();

            var monitorPointIds = GetAllMonitorPointIds();

            var results = queryResults.Where(t => monitorPointIds.Contains(t.NodeId));

            foreach (var result in results)
            {
                if (!monitorPointSioDictionary.ContainsKey(result.SioId))
                {
                    monitorPointSioDictionary.TryAdd(result.SioId, result.NodeId);
                }
            }
            

            return monitorPointSioDictionary;
        }

        /// <summary>
        /// This method checks to see if there is already an entry for the CardFormat for 
        /// the given scpId. If not, it creates one.
        /// </summary>
        /// <param name="scpId">The unique ID of the Site (SCP).</param>
        /// <remarks>Used while saving a new cabinet.</remarks>
        private static void AssignCardFormatToScp(int scpId)
        {
            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Only an SCP with no card format row gets a new default one; repeated calls for
                // the same SCP add nothing.
                if (!dc.SCPCardFormats.Any(s => s.SCP_ID == scpId))
                {
                    ACR.AssignCardFormatToScp(
                        new SCPCardFormat(scpId, 0, 0, "", ""));
                }
            }
        }

        public bool ExecuteRackAction(ITransactionHandlingServices transactionHandlingClient, IAsi accessInterface, IMainFormAccessMethods accessMethods, RackTransCode rackTransCode, AsyncCallback resultCallback, IDIdentity userIdentity, string computerName, MomentaryUnlockTime unlockTime = MomentaryUnlockTime.Default)
        {
            // No transaction or command is sent unless the rack's SCP row exists and is polling.
            if (!IsPollingEnabled())
            {
                return false;
            }

            // The transaction code's side selects the front or back ACR ID, Mercury index and
            // floor.
            var acrId = rackTransCode.IsFront() ? FrontAcrId : BackAcrId;
            var acrMercuryIndex = rackTransCode.IsFront() ? FrontAcrMercuryIndex : BackAcrMercuryIndex;

            // The user action is logged before the command is sent, so it is recorded even when
            // the command then fails.
            SendUserActionTransaction(ScpId, acrId, (short)rackTransCode, MercurySCPTransSrcType.AccessCard, userIdentity, computerName, transactionHandlingClient, rackTransCode.IsFront() ? (short)FrontFloorId : (short)BackFloorId);

            // Non-momentary codes go either to an ACR mode change or to an elevator floor command;
            // lock and unlock use the floor command unless the rack is a single two-reader, and
            // every other code uses the ACR mode.
            if (!rackTransCode.IsMomentaryUnlock())
            {
                //Single Two reader will not be able to handle the elevator floor commands, so default to the AcrMode.
                if (IsSingleTwoReader() || (!rackTransCode.IsLock() && !rackTransCode.IsUnlock()))
                {
                    return SetAcrMode(accessInterface, ScpId, acrMercuryIndex, rackTransCode, resultCallback);
                }

                return ElevatorFloorChange(accessMethods, rackTransCode, resultCallback);
            }

            // Momentary unlocks go straight to the controller for the chosen side's ACR and floor.
            return MomentaryUnlock(accessInterface, ScpId, acrMercuryIndex, unlockTime, rackTransCode, resultCallback);
        }

        private bool ElevatorFloorChange(IMainFormAccessMethods accessMethods, RackTransCode rackTransCode, AsyncCallback resultCallback)
        {
            var floorNodeId = (short)-1;

            // Without a floor row for the chosen side nothing is queued and false is returned.
            var elevatorFloor = rackTransCode.IsFront() ? FrontElevatorFloor : BackElevatorFloor;
            if (elevatorFloor != null && elevatorFloor.Node_ID != -1)
            {
                floorNodeId = elevatorFloor.Node_ID;
            }
            else
            {
                return false;
            }

            // The command runs on a background task and true is returned as soon as it is queued;
            // the real outcome reaches the caller only through resultCallback.
            Task.Factory.StartNew(() =>
            {
                bool result;

                // A lock returns the floor to normal; any other code that reaches here turns the
                // floor on.
                if (rackTransCode.IsLock())
                {
                    CommandElevatorFloorReturnToNormal cmdRtn = new CommandElevatorFloorReturnToNormal
                    {
                        Methods = accessMethods,
                        PointBO = new ElevatorFloor(floorNodeId)
                    };

                    result = cmdRtn.ExecuteWithResult();
                }
                else
                {
                    CommandElevatorFloorTurnOn cmdTon = new CommandElevatorFloorTurnOn
                    {
                        Methods = accessMethods,
                        PointBO = new ElevatorFloor(floorNodeId)
                    };

                    result = cmdTon.ExecuteWithResult();
                }

                var mercuryCmdManager = new MercuryCmdManager();
                // On failure an empty MercuryCmd is passed through the manager before the callback
                // state is built.
                if (!result)
                {
                    mercuryCmdManager.CmdProcessing(new MercuryCmd());
                }

                // An empty delegate is invoked asynchronously only so that resultCallback fires
                // with a state carrying the manager.
                VoidIntSignatureHandler handler = delegate { };
                var state = new MercuryCmdManagerAsyncState(handler, mercuryCmdManager);
                IAsyncResult res = handler.BeginInvoke(0, resultCallback, state);
            });

            return true;
        }

        /// <summary>
        /// The side's floor number is sent with the unlock time, and the last two arguments are
        /// short.MaxValue.
        /// </summary>
        private bool MomentaryUnlock(IAsi accessInterface, int scpId, int acrMercuryIndex, MomentaryUnlockTime unlockTime, RackTransCode rackTransCode, AsyncCallback resultCallback)
        {
            int floorId = rackTransCode.IsFront() ? FrontFloorId : BackFloorId;

            return accessInterface.AcrMomentaryUnlockCommand((short)scpId, (short)acrMercuryIndex, (short)floorId, (short)unlockTime, short.MaxValue, short.MaxValue, resultCallback);
        }

        private static bool SetAcrMode(IAsi accessInterface, int scpId, int acrMercuryIndex, RackTransCode rackTransCode, AsyncCallback resultCallback)
        {
            // Unlock codes set Unlock, lockout codes set Disable, and anything else, including
            // lock, sets Card.
            AcrMode mode = (rackTransCode.IsUnlock()) ? AcrMode.Unlock : (rackTransCode.IsLockout()) ? AcrMode.Disable : AcrMode.Card;
            return accessInterface.AcrModeSetCommand((short)scpId, (short)acrMercuryIndex, (short)mode, resultCallback);
        }

        /// <summary>
        /// True only when a front reader exists and its StrikeModeId is 1 or less;
        /// ExecuteRackAction then uses ACR modes instead of floor commands for lock and unlock.
        /// </summary>
        public bool IsSingleTwoReader()
        {
            return FrontReader != null && FrontReader.StrikeModeId <= 1;
        }

        /// <summary>
        /// A front latch floor with no back latch floor; both come from Read, so this is false
        /// before Read has run.
        /// </summary>
        public bool IsHalfRack()
        {
            return FrontElevatorFloor != null && BackElevatorFloor == null;
        }

        private bool IsPollingEnabled()
        {
            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var retVal = dc.SCPs.FirstOrDefault(s => s.SCP_ID == ScpId);
                // A missing SCP row counts as not polling.
                return retVal != null && retVal.IsPolling;
            }
        }

        #region Dialogs

        public override PropertiesBase GetPropertiesDialog()
        {
            return new CabinetProperties(this);
        }

        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            // Read reloads the rack only while a latch ID is still -1.
            Read();
            return new CabinetActions(this, methods);
        }

        #endregion Dialogs

        #region Security
        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            // Starts at true and ANDs in a single check, so the result equals that check.
            bool retVal = true; //Default to true, if any fail, fail the call     
            retVal &= AccessUI.Security.SecurityPermissionHelper.UserHasComponentPermissionForRack(_nodeId, permissionType);

            return retVal;
        }
        #endregion Security

        public override void Read()
        {
            // Both latch IDs set means the rack was already read or built, so nothing is reloaded;
            // the reading constructors reset them to -1 to force the first load.
            if (FrontLatchId != -1 && BackLatchId != -1)
            {
                return;
            }

            base.Read();

            List<Node> elevators;
            List<Premisys.ElevatorFloor> elevatorFloors;
            List<Node> elevatorFloorNodes;
            Premisys.ElevatorFloor elevatorFloor;

            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                //REad front and back elevator nodes
                elevators = dc.Nodes.Where(s => s.NameSpace_ID == (short)NameSpaceType.Elevator && s.Parent_Node_ID == Node_ID && s.Parent_NameSpace_ID != null).ToList();
            }

            // Floors are loaded once for the whole table and filtered below for each reader and
            // latch.
            elevatorFloors = ReadAllElevatorFloors();

            //Read the elevator nodes first
            if (elevators.Count > 0)
            {
                foreach (Node node in elevators)
                {
                    // Elevator nodes are told apart by parent namespace, and one with any other
                    // parent namespace is ignored. Each reader found sets _scpId, so with two
                    // readers the one listed last wins.
                    if (node.Parent_NameSpace_ID == (short)NameSpaceType.ElevatorFrontReader)
                    {
                        FrontReader = ReadElevator(node.Node_ID);
                        FrontAcrMercuryIndex = FrontReader.MercuryIndex;
                        _scpId = FrontReader.ScpId;
                        // Outputs become the floor numbers of that ACR's floors, with a null floor
                        // number read as 0.
                        FrontReader.Outputs = elevatorFloors.Where(s => s.ACR_ID == FrontReader.AcrId).Select(s => (s.FloorNumber == null) ? 0 : s.FloorNumber.Value).ToList();
                    }
                    else if (node.Parent_NameSpace_ID == (short)NameSpaceType.ElevatorBackReader)
                    {
                        BackReader = ReadElevator(node.Node_ID);
                        BackAcrMercuryIndex = BackReader.MercuryIndex;
                        _scpId = BackReader.ScpId;
                        BackReader.Outputs = elevatorFloors.Where(s => s.ACR_ID == BackReader.AcrId).Select(s => (s.FloorNumber == null) ? 0 : s.FloorNumber.Value).ToList();
                    }
                }
                
            }

            // With only one reader, the other side shares its Mercury index, so ExecuteRackAction
            // has an index for either side.
            if (FrontReader == null && BackReader != null)
            {
                FrontAcrMercuryIndex = BackAcrMercuryIndex;
            }
            else if (BackReader == null && FrontReader != null)
            {
                BackAcrMercuryIndex = FrontAcrMercuryIndex;
            }
            //Read the front and back latch nodes
            elevatorFloorNodes = ReadElevatorFloorNodes(Node_ID);
            // The front latch is the child node with parent namespace ElevatorFrontReader; its
            // ElevatorFloors row supplies FrontAcrId, the latch output ID and the floor number.
            FrontLatch = elevatorFloorNodes.FirstOrDefault(f => f.Parent_NameSpace_ID == (short)NameSpaceType.ElevatorFrontReader);
            elevatorFloor = elevatorFloors.FirstOrDefault(s => FrontLatch != null && s.Node_ID == FrontLatch.Node_ID);
            if (elevatorFloor != null)
            {
                FrontAcrId = elevatorFloor.ACR_ID;
                _frontElevatorFloor = elevatorFloor;
                if (elevatorFloor.Output_ID != null)
                {
                    // Output_ID is the latch relay, while FloorNumber is the floor index used by
                    // MomentaryUnlock and in user action transactions.
                    FrontLatchId = (int)elevatorFloor.Output_ID;
                }
                if (elevatorFloor.FloorNumber != null)
                {
                    FrontFloorId = (int)elevatorFloor.FloorNumber;
                }
            }

            // Same for the back latch; when it has no floor row, _backElevatorFloor stays null and
            // the rack counts as a half rack.
            BackLatch = elevatorFloorNodes.FirstOrDefault(f => f.Parent_NameSpace_ID == (short)NameSpaceType.ElevatorBackReader);
            elevatorFloor = elevatorFloors.FirstOrDefault(s => BackLatch != null && s.Node_ID == BackLatch.Node_ID);
            if (elevatorFloor != null)
            {
                BackAcrId = elevatorFloor.ACR_ID;
                _backElevatorFloor = elevatorFloor;
                if (elevatorFloor.Output_ID != null)
                {
                    BackLatchId = (int)elevatorFloor.Output_ID;
                }
                if (elevatorFloor.FloorNumber != null)
                {
                    BackFloorId = (int)elevatorFloor.FloorNumber;
                }
            }

            // When no reader node set the SCP, the ACR rows of the latch floors supply it.
            // Example: only ACR 12 found, with index 3, gives _acr for ACR 12, its SCP, and 3 as
            // both the front and back Mercury index.
            if (_scpId == -1)
            {
                using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var acrs = dc.AccessControlReaders.Where(s => s.Mercury_ACR_Index != null && (s.ACR_ID == FrontAcrId || s.ACR_ID == BackAcrId)).ToList();
                    if (acrs.Any())
                    {
                        _acr = acrs.First();
                        _scpId = _acr.SCP_ID ?? -1;

                        var frontAcr = acrs.FirstOrDefault(s => s.ACR_ID == FrontAcrId);
                        var backAcr = acrs.FirstOrDefault(s => s.ACR_ID == BackAcrId);
                        // A side with no ACR row borrows the first row's index, and -1 is used
                        // when that is null as well.
                        FrontAcrMercuryIndex = (short) (frontAcr?.Mercury_ACR_Index ?? (_acr.Mercury_ACR_Index ?? -1));
                        BackAcrMercuryIndex = (short) (backAcr?.Mercury_ACR_Index ?? (_acr.Mercury_ACR_Index ?? -1));
                    }
                }
            }

            // Each monitor point node under this rack is routed to a slot by its parent namespace;
            // a namespace with no case is skipped, and a later row for the same namespace
            // overwrites an earlier one.
            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                //Read the monitor points
                var monitorPointNodeValues = dc.Nodes.Join(dc.MonitorPoints, node => node.Node_ID, monitorPoint => monitorPoint.MonitorPoint_ID, (node, monitorPoint) => new { node, monitorPoint }).
                    Where(monitorPointNode =>
                    monitorPointNode.node.Parent_Node_ID == Node_ID &&
                    monitorPointNode.node.Parent_NameSpace_ID != null &&
                    monitorPointNode.node.NameSpace_ID == (short)NameSpaceType.MonitorPoint)
                    .Select(node => new { node.node.Parent_NameSpace_ID, node.monitorPoint.Input_ID, node.monitorPoint.MonitorPoint_ID, node.monitorPoint.Mercury_MonitorPoint_Index}).Distinct().ToList();

                foreach (var monitorPointValue in monitorPointNodeValues)
                {
                    switch (monitorPointValue.Parent_NameSpace_ID)
                    {
                        // The door position slots share the reader namespaces ElevatorFrontReader
                        // and ElevatorBackReader with the elevator and latch nodes.
                        case (short)NameSpaceType.ElevatorFrontReader:
                            FrontDpiInputId = monitorPointValue.Input_ID.Value;
                            FrontDpiNodeId = monitorPointValue.MonitorPoint_ID;
                            FrontDpiMercuryIndex = monitorPointValue.Mercury_MonitorPoint_Index.Value;
                            break;
                        case (short)NameSpaceType.ElevatorBackReader:
                            BackDpiInputId = monitorPointValue.Input_ID.Value;
                            BackDpiNodeId = monitorPointValue.MonitorPoint_ID;
                            BackDpiMercuryIndex = monitorPointValue.Mercury_MonitorPoint_Index.Value;
                            break;
                        case (short)NameSpaceType.MonitorPointLeft:
                            LeftMonitorPointInputId = monitorPointValue.Input_ID.Value;
                            LeftMonitorPointNodeId = monitorPointValue.MonitorPoint_ID;
                            LeftMonitorPointMercuryIndex = monitorPointValue.Mercury_MonitorPoint_Index.Value;
                            break;
                        case (short)NameSpaceType.MonitorPointRight:
                            RightMonitorPointInputId = monitorPointValue.Input_ID.Value;
                            RightMonitorPointNodeId = monitorPointValue.MonitorPoint_ID;
                            RightMonitorPointMercuryIndex = monitorPointValue.Mercury_MonitorPoint_Index.Value;
                            break;
                        case (short)NameSpaceType.MonitorPointTop:
                            TopMonitorPointInputId = monitorPointValue.Input_ID.Value;
                            TopMonitorPointNodeId = monitorPointValue.MonitorPoint_ID;
                            TopMonitorPointMercuryIndex = monitorPointValue.Mercury_MonitorPoint_Index.Value;
                            break;
                        case (short)NameSpaceType.MonitorPointTumblerFront:
                            FrontMechLockInputId = monitorPointValue.Input_ID.Value;
                            FrontMechLockNodeId = monitorPointValue.MonitorPoint_ID;
                            FrontMechLockMercuryIndex = monitorPointValue.Mercury_MonitorPoint_Index.Value;
                            break;
                        case (short)NameSpaceType.MonitorPointElectricFront:
                            FrontElecLockInputId = monitorPointValue.Input_ID.Value;
                            FrontElecLockNodeId = monitorPointValue.MonitorPoint_ID;
                            FrontElecLockMercuryIndex = monitorPointValue.Mercury_MonitorPoint_Index.Value;
                            break;
                        case (short)NameSpaceType.MonitorPointTumblerBack:
                            BackMechLockInputId = monitorPointValue.Input_ID.Value;
                            BackMechLockNodeId = monitorPointValue.MonitorPoint_ID;
                            BackMechLockMercuryIndex = monitorPointValue.Mercury_MonitorPoint_Index.Value;
                            break;
                        case (short)NameSpaceType.MonitorPointElectricBack:
                            BackElecLockInputId = monitorPointValue.Input_ID.Value;
                            BackElecLockNodeId = monitorPointValue.MonitorPoint_ID;
                            BackElecLockMercuryIndex = monitorPointValue.Mercury_MonitorPoint_Index.Value;
                            break;
                    }
                }
            }

            // Rack options are read from the front ACR only.
            ReadSpecialRackOptions(FrontAcrId);
            DefaultIcon = 195;
        }

        public override void Update()
        {
            base.Update();

            // Each existing reader is saved through BaseUpdate before the shared rack options are
            // written.
            if (FrontReader != null)
                FrontReader.BaseUpdate();
            if (BackReader != null)
                BackReader.BaseUpdate();

            //update the front and back options that are listed in the rack (ACR_ID)
            if (FrontReader != null || BackReader != null)
            {
                // Writes the current alarm and video flags to both the front and back ACR rows.
                UpdateRackOption(FrontAcrId, BackAcrId, GenerateAlarmTransaction, AutoRecordVideo);
            }

            //Create/Update front monitor points
            if (FrontLatch != null)
            {
                // The latch node is renamed before the side's three monitor points are replaced,
                // each named after the rack.
                UpdateNodeName(FrontLatch.NameSpace_ID, FrontLatch.Node_ID, FrontLatch.Name);
                CreateMonitorPoint(FrontDpiInputId, Name, (short)NameSpaceType.ElevatorFrontReader);
                CreateMonitorPoint(FrontElecLockInputId, Name, (short)NameSpaceType.MonitorPointElectricFront);
                CreateMonitorPoint(FrontMechLockInputId, Name, (short)NameSpaceType.MonitorPointTumblerFront);
            }

            //Create/Update back monitor points
            if (BackLatch != null)
            {
                UpdateNodeName(BackLatch.NameSpace_ID, BackLatch.Node_ID, BackLatch.Name);
                CreateMonitorPoint(BackDpiInputId, Name, (short)NameSpaceType.ElevatorBackReader);
                CreateMonitorPoint(BackElecLockInputId, Name, (short)NameSpaceType.MonitorPointElectricBack);
                CreateMonitorPoint(BackMechLockInputId, Name, (short)NameSpaceType.MonitorPointTumblerBack);
            }

            //Create/Update left, right and top monitor points
            CreateMonitorPoint(LeftMonitorPointInputId, Name, (short)NameSpaceType.MonitorPointLeft);
            // Left, right and top points do not depend on a latch, so they are replaced on every
            // save.
            CreateMonitorPoint(RightMonitorPointInputId, Name, (short)NameSpaceType.MonitorPointRight);
            CreateMonitorPoint(TopMonitorPointInputId, Name, (short)NameSpaceType.MonitorPointTop);
        }

        public override void Delete()
        {
            // A rack with neither reader is read first so the readers, latches and slots to delete
            // are known.
            if (FrontReader == null && BackReader == null)
            {
                Read();
            }

            // Loads linked racks in both directions so DeleteAfterRead can delete the whole chain.
            ReadCabinetLinksRecursive();

            DeleteAfterRead();

            DownloadRequired = true;
        }

        public void DeleteAfterRead()
        {
            // Linked racks are deleted first, then this rack's readers and rows.
            DeleteCabinetLinks();

            if (FrontReader != null)
            {
                FrontReader.Delete();
            }
            if (BackReader != null)
            {
                BackReader.Delete();
            }

            // Monitor points, indicator icon links, plugin device links and the SecurityRisk row
            // are removed before base.Delete is called last.
            DeleteAllMonitorPoints();
            IndicatorIcon.DeleteIndicatorIconLinks((short)NameSpaceType.Rack, Node_ID);
            DeletePluginDeviceLinks();
            DeleteSecurityRiskRow();

            base.Delete();
        }

        private void DeleteCabinetLinks()
        {
            if (LeftCabinetLink != null)
            {
                // Clearing the neighbour's pointer back to this rack before its DeleteAfterRead
                // stops the two racks from deleting each other in a loop.
                LeftCabinetLink.RightCabinetLink = null;
                LeftCabinetLink.DeleteAfterRead();
            }

            if (RightCabinetLink != null)
            {
                RightCabinetLink.LeftCabinetLink = null;
                RightCabinetLink.DeleteAfterRead();
            }
        }
    }
}
