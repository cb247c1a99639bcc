/*
 * Builds a row of cabinets from front and back reader, panel and relay settings, then links each
 * cabinet to the system's elevator floor records. The write-only setters must all be assigned
 * before Update runs, because Update reads them as they stand. Update creates one Cabinet per
 * position and chains neighbouring cabinets left and right. It then reparents the matching
 * elevator floor nodes under each cabinet's front or back latch in the system database, and
 * finally refreshes the parent collection.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;

using TelmeVan.AccessUI.Collections.Global;
using TelmeVan.AccessUI.Objects;
using TelmeVan.Access.Common;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Objects
{
    public class CabinetRow : Access.Common.AccessBO
    {
        /// <summary>
        /// Filled by Update in position order: entry i is the cabinet whose node id is Node_ID + i,
        /// and the reader-index fields select entries from this list.
        /// </summary>
        private List<Cabinet> _cabinets = new List<Cabinet>();

        /// <summary>
        /// -1 means the setting was not assigned; Update compares _frontReaderId and _backReaderId
        /// with this to choose the relay layout and the ACR id used for matching.
        /// </summary>
        private int _frontSiteId = -1;
        public int FrontSiteId { set { _frontSiteId = value; } }

        private int _frontPanelId = -1;
        public int FrontPanelId { set { _frontPanelId = value; } }

        private int _frontReaderId = -1;
        public int FrontReaderId { set { _frontReaderId = value; } }

        private int _frontFirstRelay = -1;
        public int FrontFirstRelay { set { _frontFirstRelay = value; } }

        /// <summary>
        /// Zero-based position of the cabinet that is given the front reader; every other cabinet
        /// gets front reader id -1.
        /// </summary>
        private int _frontReaderIndex = 0;
        public int FrontReaderIndex { set { _frontReaderIndex = value; } }

        private int _backSiteId = -1;
        public int BackSiteId { set { _backSiteId = value; } }

        private int _backPanelId = -1;
        public int BackPanelId { set { _backPanelId = value; } }

        private int _backReaderId = -1;
        public int BackReaderId { set { _backReaderId = value; } }

        private int _backFirstRelay = -1;
        public int BackFirstRelay { set { _backFirstRelay = value; } }

        /// <summary>
        /// Zero-based position of the cabinet that is given the back reader; it also indexes
        /// _cabinets, so it must be below the cabinet count.
        /// </summary>
        private int _backReaderIndex = 0;
        public int BackReaderIndex { set { _backReaderIndex = value; } }

        /// <summary>
        /// Number of cabinets Update creates; zero or less creates none, and linking and floor
        /// reparenting are then skipped.
        /// </summary>
        private int _cabinetQty = 0;
        public int CabinetQty { set { _cabinetQty = value; } }

        private bool _isHalfRack = false;
        public bool IsHalfRack
        {
            get { return _isHalfRack; }
            set { _isHalfRack = value; }
        }

        public bool UseNameVerbatim { get; set; }

        public CabinetRow() { }

        public CabinetRow(LinkNode linkNode) : base(linkNode) { }

        /// <summary>
        /// Gives a new row the default name "Rack" and an empty LinkNode.
        /// </summary>
        public CabinetRow(int databaseId, object parent)
            : base(databaseId, parent)
        {
            this.Name = "Rack";
            this.Link = new LinkNode();
        }

        /// <summary>
        /// Sets Parent_UI_ID to the Cabinet type name for every node in namespace 129 whose parent
        /// namespace is 153 or 154. These are the values Update passes to Cabinet.UpdateNodeParent
        /// for front and back latches, and the statement covers all such rows, not just this row's.
        /// </summary>
        private static void UpdateAllElevatorFloorParentUiId()
        {
            using (var systemDbConnection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                const string query = @"UPDATE Node SET Parent_UI_ID = 'TelmeVan.AccessUI.Objects.Cabinet'
                                                        WHERE NameSpace_ID = 129 and (Parent_NameSpace_ID = 153 or Parent_NameSpace_ID = 154)";
                using (SqlCommand cmd = new SqlCommand(query, systemDbConnection))
                {
                    systemDbConnection.Open();
                    cmd.ExecuteNonQuery();
                }
                systemDbConnection.Close();
            }
        }

        public override void Delete()
        {
            
        }

        public override PropertiesBase GetPropertiesDialog()
        {
            return new CabinetRowProperties(Parent, this);
        }

        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            return null;
        }

        public override void Update()
        {
            // Relay step between adjacent cabinets. It is 1 for half racks and for full racks with
            // both readers, and 2 when a full rack has only one reader, so that front and back
            // latches take alternating relays.
            int relayIncrement = 1;
            if (!_isHalfRack)
            {
                //this is a full rack
                if (_frontReaderId < 0)
                {
                    _frontFirstRelay = _backFirstRelay;
                    _backFirstRelay++;
                    relayIncrement = 2;
                }

                // No back reader: the back latches take the relay after each front one. For
                // example, with _frontFirstRelay 3, the cabinets get 3/4, 5/6, 7/8.
                if (_backReaderId < 0)
                {
                    _backFirstRelay = _frontFirstRelay + 1;
                    relayIncrement = 2;
                }
            }

            for (int i = 0; i < _cabinetQty; i++)
            {
                int frontReaderId = -1;
                int backReaderId = -1;

                // Only the cabinet at the reader index carries the reader id; the rest are built
                // with -1.
                if (i == _frontReaderIndex)
                    frontReaderId = _frontReaderId;

                if (i == _backReaderIndex)
                    backReaderId = _backReaderId;

                // A half rack passes -1 for every back-side value, so only front latches get
                // relays, at _frontFirstRelay + i.
                if (_isHalfRack)
                    _cabinets.Add(
                        new Cabinet(
                            Node_ID + i,
                            _frontSiteId,
                            _frontPanelId,
                            frontReaderId,
                            _frontFirstRelay,
                            -1,
                            -1,
                            -1,
                            -1,
                            _cabinetQty,
                            _frontFirstRelay + (i * relayIncrement),
                            -1,
                            Parent,
                            this));
                else
                    _cabinets.Add(
                        new Cabinet(
                            Node_ID + i,
                            _frontSiteId,
                            _frontPanelId,
                            frontReaderId,
                            _frontFirstRelay,
                            _backSiteId,
                            _backPanelId,
                            backReaderId,
                            _backFirstRelay,
                            _cabinetQty,
                            _frontFirstRelay + (i * relayIncrement),
                            _backFirstRelay + (i * relayIncrement),
                            Parent,
                            this));
            }

            // UpdateCabinetLinks runs on each cabinet once both its left link (set in the previous
            // pass) and its right link are in place. The last cabinet has no right neighbour, so
            // it is updated after the loop; a single cabinet is never updated here.
            if (_cabinets.Count > 1)
            {
                for (int m = 1; m < _cabinets.Count; ++m)
                {
                    _cabinets[m].LeftCabinetLink = _cabinets[m - 1];
                    _cabinets[m - 1].RightCabinetLink = _cabinets[m];

                    _cabinets[m - 1].UpdateCabinetLinks();
                }

                _cabinets[_cabinets.Count - 1].UpdateCabinetLinks();
            }

            if (_cabinets.Count > 0)
            {
                int frontReaderAcrId;
                int backReaderAcrId;

                // A side without a reader matches its latches against the other side's reader ACR
                // id, in line with the shared relay layout chosen above.
                if (_frontReaderId > -1)
                {
                    frontReaderAcrId = _cabinets[_frontReaderIndex].FrontReader.AcrId;
                }
                else
                {
                    frontReaderAcrId = _cabinets[_backReaderIndex].BackReader.AcrId;
                }

                if (_backReaderId > -1)
                {
                    backReaderAcrId = _cabinets[_backReaderIndex].BackReader.AcrId;
                }
                else
                {
                    backReaderAcrId = _cabinets[_frontReaderIndex].FrontReader.AcrId;
                }

                // Each latch is matched to the first floor with the chosen ACR id and the same
                // output id. Matched floors are removed from this local list, so no floor is
                // reparented under two cabinets.
                var elevatorFloors = Cabinet.ReadAllElevatorFloors();
                foreach (Cabinet cabinet in _cabinets)
                {
                    var frontElevatorFloor = elevatorFloors.Where(elevatorFloor => elevatorFloor.ACR_ID == frontReaderAcrId).FirstOrDefault(elevatorFloor => elevatorFloor.Output_ID == cabinet.FrontLatchId);
                    if (frontElevatorFloor != null)
                    {
                        // Moves the floor node under the cabinet as its front latch, named from
                        // the cabinet name plus the front-latch suffix.
                        Cabinet.UpdateNodeParent(129, frontElevatorFloor.Node_ID, 153, cabinet.Node_ID, cabinet.Name + TelmeVan.Access.Common.ResUI.___Front_Latch);
                        elevatorFloors.Remove(frontElevatorFloor);
                    }


                    var backElevatorFloor = elevatorFloors.Where(elevatorFloor => elevatorFloor.ACR_ID == backReaderAcrId).FirstOrDefault(elevatorFloor => elevatorFloor.Output_ID == cabinet.BackLatchId);
                    if (backElevatorFloor != null)
                    {
                        Cabinet.UpdateNodeParent(129, backElevatorFloor.Node_ID, 154, cabinet.Node_ID, cabinet.Name + TelmeVan.Access.Common.ResUI.___Back_Latch);
                        elevatorFloors.Remove(backElevatorFloor);
                    }
                }

                // Runs after all reparenting so the UI id reaches the moved nodes. The parent is
                // reloaded only when it is a CabinetCollection.
                UpdateAllElevatorFloorParentUiId();
                var cabinetCollection = Parent as CabinetCollection;
                cabinetCollection?.ReadCollectionCabinets();
            }
        }
    }
}
