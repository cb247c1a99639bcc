/*
 * Wraps one elevator floor as an access-control object and looks up the floor's time-zone settings
 * on demand. Several lazy properties chain together: the two time-zone IDs need the access-level
 * ID and the floor number, and the access-level ID needs the floor's reader. Each value is fetched
 * from the Premisys data layer on first read and then cached. Create applies the name and
 * description saved by the four-argument constructor, then links the new record under its parent
 * collection. The static GetOverrideTimezone runs one SQL join to fetch the override time zone for
 * a floor node.
 */
using System;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.PropertiesDialogs;
using TelmeVan.Data;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    /// <summary>Manages an access control model for ElevatorFloor.</summary>
    public class ElevatorFloor : AccessBO
    {
        /// <summary>
        /// TimezonesSet fills both time-zone fields in one call, and this flag stops a second load;
        /// nothing in this class clears it, so the values stay cached for the life of the object.
        /// </summary>
        private bool _timezones_IsSet;
        private short _myCurrentOverRideTzID;
        private short _myCurrentTimeZoneID;
        private AccessControlReader _myACR;
        private bool _myFloor_IsSet;
        private short _myFloor;

        /// <summary>
        /// Starts true; Create sets it to false, so only the first properties dialog opened after a
        /// create gets false, and GetPropertiesDialog sets it back to true.
        /// </summary>
        private bool isEditMode = true;

        /// <summary>Defaulted constructor</summary>
        public ElevatorFloor() { }

        /// <summary>
        /// LinkNode Constructor
        /// </summary>
        /// <param name="linkNode">Tree node instance</param>
        public ElevatorFloor(LinkNode linkNode)
            : base(linkNode)
        {
            ElevatorFloorID = linkNode.Id;
            Read();
        }

        /// <summary>
        /// Standard constructor
        /// </summary>
        /// <param name="databaseId">Database row id</param>
        public ElevatorFloor(short databaseId)
            : base(databaseId, null)
        {
            ElevatorFloorID = databaseId;
            Read();
        }

        public ElevatorFloor(int databaseId, object parent, string name, string description) : base(databaseId, parent)
        {
            // Narrowing cast, so the int id must fit in a short.
            ElevatorFloorID = (short)databaseId;
            theName = name;
            theDescription = description;
            ReadCreateIfAbsent();
        }

        /// <summary>Menu mask flags</summary>
        public override int MenuMask
        {
            get { return 0x0002; }
        }

        private void TimezonesSet()
        {
            // The relay index is the floor number minus one, the same as the RelayNumber join in
            // GetOverrideTimezone, so floor 3 reads relay 2; reading myFloor and
            // ElevAccessLevel_ID here also triggers their lazy loads. TimeZone_ID is nullable, and
            // .Value throws InvalidOperationException when the row has none.
            var etz = ElevAccessLevelTimeZone.Read(ElevAccessLevel_ID, myFloor - 1);
            _myCurrentTimeZoneID = etz.TimeZone_ID.Value;
            _myCurrentOverRideTzID = etz.OverRideTimeZone_ID;
            _timezones_IsSet = true;
        }

        public short myCurrentOverRideTzID
        {
            get
            {
                if (!_timezones_IsSet)
                    TimezonesSet();
                return _myCurrentOverRideTzID;
            }
        }
        public short myCurrentTimeZoneID
        {
            get
            {
                if (!_timezones_IsSet)
                    TimezonesSet();
                return _myCurrentTimeZoneID;
            }
        }
        public AccessControlReader myACR
        {
            get
            {
                // Fetched once by floor ID and then reused by ElevAccessLevel_ID on every later
                // read.
                if (_myACR == null)
                    _myACR = Premisys.ElevatorFloor.GetAcr(ElevatorFloorID);
                return _myACR;
            }
        }
        public short ElevAccessLevel_ID
        {
            get
            {
                // The elevator access-level ID is the reader's paired ACR ID; .Value throws if the
                // reader has no pair.
                return myACR.Pair_ACR_ID.Value;
            }
        }
        public short myFloor
        {
            get
            {
                if (!_myFloor_IsSet)
                {
                    // FloorNumber is nullable, and .Value throws InvalidOperationException for a
                    // floor row without a number.
                    _myFloor = Premisys.ElevatorFloor.Read(ElevatorFloorID).FloorNumber.Value;
                    _myFloor_IsSet = true;
                }
                return _myFloor;
            }
        }
        public short ElevatorFloorID { get; private set; }

        /// <summary>
        /// Hold the name and description given to the four-argument constructor until Create copies
        /// them onto Name and Description.
        /// </summary>
        private string theName { get; set; }
        private string theDescription { get; set; }

        /// <summary>Creates a new record in the database for the current ElevatorFloor</summary>
        public override void Create()
        {
            // Clearing edit mode here makes the next GetPropertiesDialog open in non-edit mode for
            // the new record.
            isEditMode = false;
            Name = theName;
            Description = theDescription;
            base.Create();
            // Parent must be an AccessBOCollection: a null Parent fails with
            // NullReferenceException at .Link, and any other type fails with InvalidCastException.
            // The link is made only after base.Create, and Read then reloads the object.
            AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.ElevatorFloor, false);
            Read();
        }

        /// <summary>Gets the default Prop form for the current ElevatorFloor</summary>
        public override PropertiesBase GetPropertiesDialog()
        {
            var propForm = new ElevatorFloorProperties(this, isEditMode);
            isEditMode = true;
            return propForm;
        }

        /// <summary>Gets the default action form for the current ElevatorFloor</summary>
        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            return new ElevatorFloorAction(this, methods);
        }

        /// <summary>Gets the control menu mask</summary>
        public override int ControlMenuMask
        {
            get { return 0x0001; }
        }

        /// <summary>
        /// Follows the floor to its node, its reader, the reader's paired elevator access level and
        /// that level's time-zone row for relay FloorNumber - 1. ExecuteQuery sends {0} as a SQL
        /// parameter, and FirstOrDefault returns null when no row matches.
        /// </summary>
        public static OverrideTimezoneInfo GetOverrideTimezone(short ElevatorFloorID)
        {
            OverrideTimezoneInfo info;
            using (PremisysDataContext pdc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                info = pdc.ExecuteQuery<OverrideTimezoneInfo>("SELECT [Node].Name, [Node].Node_ID, [ElevAccessLevelTimeZone].OverRideTimeZone_ID, [AccessControlReader].SCP_ID " +
                "FROM [ElevatorFloors] " +
                "JOIN [Node] ON [ElevatorFloors].Node_ID = [Node].Node_ID AND [Node].NameSpace_ID = 129 " +
                "JOIN [AccessControlReader] ON [ElevatorFloors].ACR_ID = [AccessControlReader].ACR_ID " +
                "JOIN [ElevAccessLevel] ON [ElevAccessLevel].ElevAccessLevel_ID = [AccessControlReader].Pair_ACR_ID " +
                "JOIN [ElevAccessLevelTimeZone] ON [ElevAccessLevelTimeZone].ElevAccessLevel_ID = [ElevAccessLevel].ElevAccessLevel_ID " +
                "AND [ElevAccessLevelTimeZone].RelayNumber = [ElevatorFloors].FloorNumber -1 " +
                "WHERE [Node].Node_ID = {0}", ElevatorFloorID).FirstOrDefault();
            }

            return info;
        }
        /// <summary>
        /// ExecuteQuery fills these fields by column name, so they must keep the same names as the
        /// columns in the SELECT.
        /// </summary>
        public class OverrideTimezoneInfo
        {
            public string Name;
            public short Node_ID;
            public short OverRideTimeZone_ID;
            public short SCP_ID;
        }
    }
}
