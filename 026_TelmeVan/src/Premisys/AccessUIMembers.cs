// The look-ups and stored procedures of the PremiSys database that the access UI (028) calls,
// mapped the way the rest of this model is.
using System;
using System.Collections.Generic;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq;
using System.Reflection;

namespace TelmeVan.Premisys
{
    /// <summary>The TransactionType_ID values of the transactions a photo recall shows by default.</summary>
    public enum PremisysTransaction : short
    {
        /// <summary>
        /// Each member is the stored TransactionType_ID itself, so casting a member to short gives
        /// the number to compare with a transaction row. Changing a number points the member at
        /// another transaction type.
        /// </summary>
        AccessGranted = 5,
        AccessDenied = 6,
        CardNotFound = 21,
        CardSubPartFailure = 22,
        /// <summary>
        /// The cleared and active alarm zone transactions are separate ids, so a recall that should
        /// show both states needs both members.
        /// </summary>
        AlarmZoneCleared = 37,
        AlarmZoneActive = 38,
        AsynchronousAcknowledgeLogic = 53
    }

    public partial class Node
    {
        /// <summary>
        /// The kinds of ENGAGE device node, as namespace ids of NameSpaceIdEnum: each linked form
        /// (even id) and its card-only, unlinked form (the odd id after it); a resident door.
        /// </summary>
        public enum NodeType : short
        {
            /// <summary>
            /// Each member takes its number from NameSpaceIdEnum, so a node's NameSpace_ID can be
            /// cast straight to NodeType or compared with it without any lookup table.
            /// </summary>
            NdeLock = NameSpaceIdEnum.LinkedNdeLock,
            NdeLockCard = NameSpaceIdEnum.UnlinkedNdeLock,
            SetPointSchedLock = NameSpaceIdEnum.LinkedSchlageControl,
            SetPointSchedLockCard = NameSpaceIdEnum.UnlinkedSchlageControl,
            LeLock = NameSpaceIdEnum.LinkedLELock,
            LeLockCard = NameSpaceIdEnum.UnlinkedLELock,
            /// <summary>
            /// The resident door has no card-only partner, so the pairing described above covers
            /// only the three lock kinds before it.
            /// </summary>
            ResiDoor = NameSpaceIdEnum.ResidentDoor
        }
    }

    public partial class SCPTimeZone
    {
        /// <summary>The panel's record of the time zone, or null when the panel has none.</summary>
        public static SCPTimeZone Read(short scpId, short timeZoneId)
        {
            // The context is disposed as the using block ends, so the caller gets a row whose
            // context is closed and whose associations can no longer be loaded lazily. The panel
            // id and time zone id together pick the row; null when the panel has no record of that
            // zone.
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.SCPTimeZones.FirstOrDefault(s => s.SCP_ID == scpId && s.TimeZone_ID == timeZoneId);
        }

        /// <summary>Gives the panel a record of the time zone (ID_SCPTimeZoneCreate picks its index).</summary>
        public static void Insert(short scpId, short timeZoneId)
        {
            // This opens a PremisysDataContext on the system database connection string from the
            // application settings rather than taking the wrapper's context. The stored procedure
            // writes the row itself, so no SubmitChanges follows, and its int return code is
            // dropped.
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                db.ID_SCPTimeZoneCreate(scpId, timeZoneId);
        }

        /// <summary>Removes the panel's time zone records in the caller's context, sent with its next SubmitChanges.</summary>
        public static void Delete(PremisysDataContext db, short scpId)
        {
            // Only the deletions are queued here. Nothing reaches the database until the caller
            // runs SubmitChanges on this same db, which lets the removal go out in one submit
            // together with the caller's other changes.
            db.SCPTimeZones.DeleteAllOnSubmit(db.SCPTimeZones.Where(s => s.SCP_ID == scpId));
        }
    }

    public partial class ElevAccessLevelTimeZone
    {
        /// <summary>The time zones of one relay (floor, zero-based) of an elevator access level, or null.</summary>
        public static ElevAccessLevelTimeZone Read(short elevAccessLevelId, int relayNumber)
        {
            // The relay number is taken as an int and compared with the stored value, while
            // SetTimeZone takes a short; both address the same zero-based relay. For example, the
            // third floor is relay 2.
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.ElevAccessLevelTimeZones.FirstOrDefault(e => e.ElevAccessLevel_ID == elevAccessLevelId && e.RelayNumber == relayNumber);
        }

        /// <summary>Stores the relay's time zone and the override time zone that is in force now.</summary>
        public static void SetTimeZone(short elevAccessLevelId, short relayNumber, short timeZoneId, short overRideTimeZoneId)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                // This is a find-or-create: the row keyed by level and relay is reused when it
                // exists, and otherwise a new one is queued for insert. Calling twice for the same
                // relay therefore updates one row and never adds a second.
                var row = db.ElevAccessLevelTimeZones.FirstOrDefault(e => e.ElevAccessLevel_ID == elevAccessLevelId && e.RelayNumber == relayNumber);
                if (row == null)
                {
                    row = new ElevAccessLevelTimeZone { ElevAccessLevel_ID = elevAccessLevelId, RelayNumber = relayNumber };
                    db.ElevAccessLevelTimeZones.InsertOnSubmit(row);
                }
                // Both time zones are overwritten on every call, so a caller that wants to change
                // only one must pass the current value of the other, for example as read by Read.
                row.TimeZone_ID = timeZoneId;
                row.OverRideTimeZone_ID = overRideTimeZoneId;
                // One SubmitChanges sends either the insert carrying both values or the update of
                // the tracked row, depending on which branch ran.
                db.SubmitChanges();
            }
        }
    }

    public partial class ElevatorFloor
    {
        /// <summary>The floor of the node id, or null.</summary>
        public static ElevatorFloor Read(short nodeId)
        {
            // The floor is looked up by its node id, not by a floor id; a node that is not an
            // elevator floor gives null.
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.ElevatorFloors.FirstOrDefault(f => f.Node_ID == nodeId);
        }

        /// <summary>The elevator reader the floor belongs to, or null.</summary>
        public static AccessControlReader GetAcr(short nodeId)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                // Two look-ups share one context: first the floor by node, then the reader whose
                // ACR_ID the floor carries. The result is null when the floor is missing or when
                // its reader is.
                var floor = db.ElevatorFloors.FirstOrDefault(f => f.Node_ID == nodeId);
                return floor == null ? null : db.AccessControlReaders.FirstOrDefault(a => a.ACR_ID == floor.ACR_ID);
            }
        }
    }

    public partial class Card
    {
        /// <summary>
        /// Card_Number is the key; a number no card carries gives null.
        /// </summary>
        public static Card Read(long cardNumber)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.Cards.FirstOrDefault(c => c.Card_Number == cardNumber);
        }

        /// <summary>Takes the card out of all its access groups.</summary>
        public void ClearAccessGroups()
        {
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                // The group rows are materialized with ToList, so each one is a tracked entity
                // that the loop can hand to DeleteOnSubmit. All the deletions then go out in the
                // single submit below.
                foreach (var group in db.CardAccessGroups.Where(g => g.Card_Number == Card_Number).ToList())
                    db.CardAccessGroups.DeleteOnSubmit(group);
                // For a card with no groups this submit has nothing to send.
                db.SubmitChanges();
            }
        }

        /// <summary>
        /// Moves the number that card entry offers next on from the card number just saved: one up
        /// when numbers increment, one down when they decrement; other methods keep no sequence.
        /// </summary>
        public static void SetNextCardNumber(long cardNumber, TelmeVan.Utilities.CardGenerationMethod method)
        {
            // Example: saving card 1000 with Increment stores 1001, and with Decrement stores 999.
            // Any other method writes nothing, so the stored next number stays as it was.
            // WriteValue stores the number as text.
            if (method == TelmeVan.Utilities.CardGenerationMethod.Increment)
                ConfigValue.WriteValue(TelmeVan.Utilities.CardEntrySettings.NextCardNumberConfigValue, cardNumber + 1);
            else if (method == TelmeVan.Utilities.CardGenerationMethod.Decrement)
                ConfigValue.WriteValue(TelmeVan.Utilities.CardEntrySettings.NextCardNumberConfigValue, cardNumber - 1);
        }
    }

    public partial class SIOIpAssignment
    {
        /// <summary>
        /// Gives the I/O board the address when no board holds it yet; the address, or null when
        /// it is taken.
        /// </summary>
        public static System.Net.IPAddress ID_SioAssignIp(short sioId, System.Net.IPAddress address)
        {
            // The address becomes a long for the IpAddress column, and both the clash check and
            // the stored value use that same long.
            long value = TelmeVan.Extensions.IpAddressExtenders.ToLong(address);
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                // An address counts as taken only when a different board holds it. Assigning a
                // board its own address again passes the check and simply rewrites the same value.
                if (db.SIOIpAssignments.Any(a => a.IpAddress == value && a.SIO_ID != sioId))
                    return null;
                // The board's assignment row is reused when it exists, or created and queued for
                // insert, so each board keeps at most one row that this method writes.
                var row = db.SIOIpAssignments.FirstOrDefault(a => a.SIO_ID == sioId);
                if (row == null)
                {
                    row = new SIOIpAssignment { SIO_ID = sioId };
                    db.SIOIpAssignments.InsertOnSubmit(row);
                }
                row.IpAddress = value;
                db.SubmitChanges();
                // The same IPAddress object comes back on success, so callers tell success from a
                // clash by testing for null.
                return address;
            }
        }
    }

    public partial class SIO
    {
        /// <summary>
        /// These column properties carry the same names as the last six parameters of ID_SIOCreate
        /// and ID_SIOUpdate, so a board's values can be handed through to those procedures one to
        /// one.
        /// </summary>
        [Column] public short? MaxSIORetryCount { get; set; }
        [Column] public short? NumOfSioNextIn { get; set; }
        [Column] public short? NumOfSioNextOut { get; set; }
        [Column] public short? NumOfSioNextRdr { get; set; }
        [Column] public short? SisterSIO_ID { get; set; }
        /// <summary>
        /// Reverse is a plain bool here, while the procedures take a bool?; a read row always has a
        /// value to pass.
        /// </summary>
        [Column] public bool Reverse { get; set; }

        /// <summary>
        /// Every board of every panel is returned, with no filter and in no set order.
        /// </summary>
        public static List<SIO> Enumerate()
        {
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.SIOs.ToList();
        }

        /// <summary>
        /// Only this board's input points are returned, matched on its SIO_ID; the list is empty
        /// when it has none. Each of the three Enumerate methods opens its own context.
        /// </summary>
        public List<InputPoint> EnumerateInputs()
        {
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.InputPoints.Where(i => i.SIO_ID == SIO_ID).ToList();
        }

        public List<OutputPoint> EnumerateOutputs()
        {
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.OutputPoints.Where(o => o.SIO_ID == SIO_ID).ToList();
        }

        public List<Reader> EnumerateReaders()
        {
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.Readers.Where(r => r.SIO_ID == SIO_ID).ToList();
        }
    }

    public partial class SCP
    {
        /// <summary>Panel types (SCPType_ID) that the card checks tell apart: an I/O-only panel holds no cards.</summary>
        public enum DeviceType : short
        {
            /// <summary>
            /// Only one panel type has a name. Any other SCPType_ID cast to DeviceType is still a
            /// legal value without a name, so checks compare with IOStar for equality instead of
            /// switching over a full list.
            /// </summary>
            IOStar = 128
        }

        /// <summary>Whether the panel's web services (Overwatch) login is in use.</summary>
        [Column] public bool Overwatch_Enabled { get; set; }

        /// <summary>True when the card is stored on this panel.</summary>
        public bool ContainsCard(long cardNumber)
        {
            // Both the panel and the card number must match, so a card with that number stored on
            // another panel gives false.
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.Cards.Any(c => c.SCP_ID == SCP_ID && c.Card_Number == cardNumber);
        }
    }

    public partial class Channel
    {
        /// <summary>
        /// Null when no channel has the id.
        /// </summary>
        public static Channel Read(short channelId)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.Channels.FirstOrDefault(c => c.Channel_ID == channelId);
        }
    }

    public partial class AccessGroup
    {
        /// <summary>The AccessGroup_ID of an assignment without an access group: the -1 that stands for NULL.</summary>
        public const short NoneAccessGroupId = DataConstants.NullShort;
    }

    public partial class CardDatabase
    {
        /// <summary>The card database of the id, or null (also for no id).</summary>
        public static CardDatabase Read(short? cardDatabaseId)
        {
            // The nullable id goes into the query as given, and FirstOrDefault gives null when no
            // row matches.
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.CardDatabases.FirstOrDefault(c => c.CardDataBase_ID == cardDatabaseId);
        }
    }

    public partial class ControlPoint
    {
        /// <summary>
        /// Each Read below opens and disposes its own context and gives null for an id with no row.
        /// </summary>
        public static ControlPoint Read(short controlPointId)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.ControlPoints.FirstOrDefault(c => c.ControlPoint_ID == controlPointId);
        }
    }

    public partial class MonitorPoint
    {
        public static MonitorPoint Read(short monitorPointId)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.MonitorPoints.FirstOrDefault(m => m.MonitorPoint_ID == monitorPointId);
        }
    }

    public partial class Reader
    {
        public static Reader Read(short readerId)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.Readers.FirstOrDefault(r => r.Reader_ID == readerId);
        }
    }

    public partial class PremisysDataContext
    {
        /// <summary>
        /// Each mapped procedure hands Run this method's own MethodInfo and its arguments in the
        /// order of the signature, then casts ReturnValue to the declared return type. Adding or
        /// reordering a parameter means changing both the signature and the argument list. An
        /// ISingleResult is a query result that can be enumerated only once.
        /// </summary>
        [Function(Name = "dbo.ID_GetNextGlobalDatabaseID")]
        public ISingleResult<ID_GetNextGlobalDatabaseIDResult> ID_GetNextGlobalDatabaseID([Parameter(Name = "NameSpace_ID", DbType = "SmallInt")] short? nameSpace_ID)
        {
            return (ISingleResult<ID_GetNextGlobalDatabaseIDResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), nameSpace_ID).ReturnValue;
        }

        /// <summary>
        /// The int is the procedure's return value, cast from ReturnValue.
        /// </summary>
        [Function(Name = "dbo.ID_NodeDelete")]
        public int ID_NodeDelete([Parameter(Name = "UI_ID", DbType = "NVarChar(255)")] string uI_ID, [Parameter(Name = "Node_ID", DbType = "SmallInt")] short? node_ID, [Parameter(Name = "User_Name", DbType = "NVarChar(50)")] string user_Name)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), uI_ID, node_ID, user_Name).ReturnValue;
        }

        /// <summary>
        /// Create and Update take the same fifteen arguments in the same order, ending with the six
        /// values that match SIO's added column properties.
        /// </summary>
        [Function(Name = "dbo.ID_SIOCreate")]
        public int ID_SIOCreate([Parameter(Name = "SIO_ID", DbType = "SmallInt")] short? sIO_ID, [Parameter(Name = "SCP_ID", DbType = "SmallInt")] short? sCP_ID, [Parameter(Name = "Mercury_SIO_Index", DbType = "SmallInt")] short? mercury_SIO_Index, [Parameter(Name = "SIOType_ID", DbType = "SmallInt")] short? sIOType_ID, [Parameter(Name = "Enable", DbType = "Bit")] bool? enable, [Parameter(Name = "Port", DbType = "SmallInt")] short? port, [Parameter(Name = "Channel_Out", DbType = "SmallInt")] short? channel_Out, [Parameter(Name = "Channel_In", DbType = "SmallInt")] short? channel_In, [Parameter(Name = "PhysicalAddress", DbType = "SmallInt")] short? physicalAddress, [Parameter(Name = "MaxSIORetryCount", DbType = "SmallInt")] short? maxSIORetryCount, [Parameter(Name = "NumOfSioNextIn", DbType = "SmallInt")] short? numOfSioNextIn, [Parameter(Name = "NumOfSioNextOut", DbType = "SmallInt")] short? numOfSioNextOut, [Parameter(Name = "NumOfSioNextRdr", DbType = "SmallInt")] short? numOfSioNextRdr, [Parameter(Name = "SisterSIO_ID", DbType = "SmallInt")] short? sisterSIO_ID, [Parameter(Name = "Reverse", DbType = "Bit")] bool? reverse)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), sIO_ID, sCP_ID, mercury_SIO_Index, sIOType_ID, enable, port, channel_Out, channel_In, physicalAddress, maxSIORetryCount, numOfSioNextIn, numOfSioNextOut, numOfSioNextRdr, sisterSIO_ID, reverse).ReturnValue;
        }

        [Function(Name = "dbo.ID_SIOUpdate")]
        public int ID_SIOUpdate([Parameter(Name = "SIO_ID", DbType = "SmallInt")] short? sIO_ID, [Parameter(Name = "SCP_ID", DbType = "SmallInt")] short? sCP_ID, [Parameter(Name = "Mercury_SIO_Index", DbType = "SmallInt")] short? mercury_SIO_Index, [Parameter(Name = "SIOType_ID", DbType = "SmallInt")] short? sIOType_ID, [Parameter(Name = "Enable", DbType = "Bit")] bool? enable, [Parameter(Name = "Port", DbType = "SmallInt")] short? port, [Parameter(Name = "Channel_Out", DbType = "SmallInt")] short? channel_Out, [Parameter(Name = "Channel_In", DbType = "SmallInt")] short? channel_In, [Parameter(Name = "PhysicalAddress", DbType = "SmallInt")] short? physicalAddress, [Parameter(Name = "MaxSIORetryCount", DbType = "SmallInt")] short? maxSIORetryCount, [Parameter(Name = "NumOfSioNextIn", DbType = "SmallInt")] short? numOfSioNextIn, [Parameter(Name = "NumOfSioNextOut", DbType = "SmallInt")] short? numOfSioNextOut, [Parameter(Name = "NumOfSioNextRdr", DbType = "SmallInt")] short? numOfSioNextRdr, [Parameter(Name = "SisterSIO_ID", DbType = "SmallInt")] short? sisterSIO_ID, [Parameter(Name = "Reverse", DbType = "Bit")] bool? reverse)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), sIO_ID, sCP_ID, mercury_SIO_Index, sIOType_ID, enable, port, channel_Out, channel_In, physicalAddress, maxSIORetryCount, numOfSioNextIn, numOfSioNextOut, numOfSioNextRdr, sisterSIO_ID, reverse).ReturnValue;
        }

        /// <summary>
        /// A null argument is passed to the procedure as a SQL NULL. SoundFile is unbounded text
        /// and UserID a Guid.
        /// </summary>
        [Function(Name = "dbo.ID_AlarmAckPriorityLevelCreateUpdate")]
        public int ID_AlarmAckPriorityLevelCreateUpdate([Parameter(Name = "AlarmAckPriorityLevel_ID", DbType = "Int")] int? alarmAckPriorityLevel_ID, [Parameter(Name = "PriorityLevel_ID", DbType = "Int")] int? priorityLevel_ID, [Parameter(Name = "AlarmAckPriorityFlags", DbType = "Int")] int? alarmAckPriorityFlags, [Parameter(Name = "UserID", DbType = "UniqueIdentifier")] Guid? userID, [Parameter(Name = "SoundFile", DbType = "NVarChar(MAX)")] string soundFile)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), alarmAckPriorityLevel_ID, priorityLevel_ID, alarmAckPriorityFlags, userID, soundFile).ReturnValue;
        }

        [Function(Name = "dbo.ID_AlarmAckPriorityLevelRead")]
        public ISingleResult<ID_AlarmAckPriorityLevelReadResult> ID_AlarmAckPriorityLevelRead([Parameter(Name = "AlarmAckPriorityLevel_ID", DbType = "Int")] int? alarmAckPriorityLevel_ID)
        {
            return (ISingleResult<ID_AlarmAckPriorityLevelReadResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), alarmAckPriorityLevel_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_AlarmAckPriorityLevelDelete")]
        public int ID_AlarmAckPriorityLevelDelete([Parameter(Name = "AlarmAckPriorityLevel_ID", DbType = "Int")] int? alarmAckPriorityLevel_ID)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), alarmAckPriorityLevel_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_AlarmAckNoteGetAllNotesForAlarm")]
        public ISingleResult<ID_AlarmAckNoteGetAllNotesForAlarmResult> ID_AlarmAckNoteGetAllNotesForAlarm([Parameter(Name = "AlarmAck_ID", DbType = "BigInt")] long? alarmAck_ID)
        {
            return (ISingleResult<ID_AlarmAckNoteGetAllNotesForAlarmResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), alarmAck_ID).ReturnValue;
        }

        /// <summary>
        /// The check comes back as rows for one panel and one access group, not as a bool; callers
        /// read the result set.
        /// </summary>
        [Function(Name = "dbo.ID_ValidateAccessLevelCountPerCardByScp")]
        public ISingleResult<ID_ValidateAccessLevelCountPerCardByScpResult> ID_ValidateAccessLevelCountPerCardByScp([Parameter(Name = "SCP_ID", DbType = "SmallInt")] short? sCP_ID, [Parameter(Name = "AccessGroup_ID", DbType = "SmallInt")] short? accessGroup_ID)
        {
            return (ISingleResult<ID_ValidateAccessLevelCountPerCardByScpResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), sCP_ID, accessGroup_ID).ReturnValue;
        }

        /// <summary>
        /// SITE_ID is SmallInt on the SQL side even though its C# type is int?, so ids must lie
        /// between -32768 and 32767.
        /// </summary>
        [Function(Name = "dbo.ID_SiteCreate")]
        public int ID_SiteCreate([Parameter(Name = "SITE_ID", DbType = "SmallInt")] int? sITE_ID, [Parameter(Name = "CheckInRequired", DbType = "Bit")] bool? checkInRequired, [Parameter(Name = "AccessDeactivationHours", DbType = "SmallInt")] short? accessDeactivationHours)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), sITE_ID, checkInRequired, accessDeactivationHours).ReturnValue;
        }

        [Function(Name = "dbo.ID_SiteRead")]
        public ISingleResult<ID_SiteReadResult> ID_SiteRead([Parameter(Name = "SITE_ID", DbType = "SmallInt")] int? sITE_ID)
        {
            return (ISingleResult<ID_SiteReadResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), sITE_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_SiteUpdate")]
        public int ID_SiteUpdate([Parameter(Name = "SITE_ID", DbType = "SmallInt")] int? sITE_ID, [Parameter(Name = "CheckInRequired", DbType = "Bit")] bool? checkInRequired, [Parameter(Name = "AccessDeactivationHours", DbType = "SmallInt")] short? accessDeactivationHours)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), sITE_ID, checkInRequired, accessDeactivationHours).ReturnValue;
        }

        [Function(Name = "dbo.ID_SiteDelete")]
        public int ID_SiteDelete([Parameter(Name = "SITE_ID", DbType = "SmallInt")] int? sITE_ID)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), sITE_ID).ReturnValue;
        }

        /// <summary>
        /// SCPTimeZone.Insert calls this procedure and ignores the int it returns.
        /// </summary>
        [Function(Name = "dbo.ID_SCPTimeZoneCreate")]
        public int ID_SCPTimeZoneCreate([Parameter(Name = "SCP_ID", DbType = "SmallInt")] short? sCP_ID, [Parameter(Name = "TimeZone_ID", DbType = "SmallInt")] short? timeZone_ID)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), sCP_ID, timeZone_ID).ReturnValue;
        }

        /// <summary>Removes the point (a building, by its source) from the panels' actions.</summary>
        [Function(Name = "dbo.ID_DeletePointFromSCPAction")]
        public int ID_DeletePointFromSCPAction([Parameter(Name = "Point_ID", DbType = "SmallInt")] short? point_ID, [Parameter(Name = "Source_ID", DbType = "SmallInt")] short? source_ID)
        {
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), point_ID, source_ID).ReturnValue;
        }

        /// <summary>
        /// Either key may be null; both are passed to the procedure exactly as given.
        /// </summary>
        [Function(Name = "dbo.ID_CardRead")]
        public ISingleResult<ID_CardReadResult> ID_CardRead([Parameter(Name = "CardHolder_ID", DbType = "BigInt")] long? cardHolder_ID, [Parameter(Name = "Card_Number", DbType = "BigInt")] long? card_Number)
        {
            return (ISingleResult<ID_CardReadResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), cardHolder_ID, card_Number).ReturnValue;
        }

        [Function(Name = "dbo.ID_CardAccessGroupBelong")]
        public ISingleResult<ID_CardAccessGroupBelongResult> ID_CardAccessGroupBelong([Parameter(Name = "Card_Number", DbType = "BigInt")] long? card_Number)
        {
            return (ISingleResult<ID_CardAccessGroupBelongResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), card_Number).ReturnValue;
        }

        /// <summary>
        /// This parameter is named CardNumber, not Card_Number as in the two calls above. The Name
        /// must match the procedure's own parameter name.
        /// </summary>
        [Function(Name = "dbo.ID_CardUserLevelBelong")]
        public ISingleResult<ID_CardUserLevelBelongResult> ID_CardUserLevelBelong([Parameter(Name = "CardNumber", DbType = "BigInt")] long? cardNumber)
        {
            return (ISingleResult<ID_CardUserLevelBelongResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), cardNumber).ReturnValue;
        }
    }
}

namespace TelmeVan.Cardholders
{
    public partial class Cardholder
    {
        /// <summary>True when no card of the system has the number.</summary>
        public static bool IsCardNumberUnique(long cardNumber)
        {
            // Cards on every panel count, so a number already used on one panel is not unique for
            // another.
            using (var db = PremisysDataContextWrapper.DataContext)
                return !db.Cards.Any(c => c.Card_Number == cardNumber);
        }

        /// <summary>True when no card of the system carries the encoded data.</summary>
        public static bool IsCardEncodedDataUnique(string encodedData)
        {
            // The encoded text is compared as given, with no trimming or change of case in this
            // code.
            using (var db = PremisysDataContextWrapper.DataContext)
                return !db.Cards.Any(c => c.EncodedData == encodedData);
        }
    }
}

namespace TelmeVan.Premisys
{
    /// <summary>A controller download's log row: who ran it from where, when it began and ended, and whether cards went down.</summary>
    public partial class DownloadLog
    {
        /// <summary>
        /// These columns are set in two steps: Start fills the first four, and MarkLogItemFinished
        /// the last two. A download that has started but not finished leaves End_Time and
        /// Cards_Downloaded null.
        /// </summary>
        [Column] public string User_Name { get; set; }
        [Column] public string PC_Name { get; set; }
        [Column] public DateTime? Start_Time { get; set; }
        [Column] public DateTime? End_Time { get; set; }
        [Column] public bool? Cards_Downloaded { get; set; }

        /// <summary>Records the start of a controller's download and returns the log row's id.</summary>
        public static long Start(short scpId, string userName, string pcName)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                // The new id is the largest DownloadLog_ID plus one. The int? cast makes Max
                // return null on an empty table, and GetValueOrDefault turns that into 0, so the
                // first row gets id 1. With ids 1 to 7 stored, the next row gets 8. Start_Time is
                // UTC.
                var row = new DownloadLog
                {
                    DownloadLog_ID = db.DownloadLogs.Select(l => (int?)l.DownloadLog_ID).Max().GetValueOrDefault() + 1,
                    SCP_ID = scpId, User_Name = userName, PC_Name = pcName, Start_Time = DateTime.UtcNow
                };
                db.DownloadLogs.InsertOnSubmit(row);
                db.SubmitChanges();
                // This id is the value that MarkLogItemFinished expects as logId.
                return row.DownloadLog_ID;
            }
        }

        /// <summary>Records the end of the download begun under logId, and whether cards were sent.</summary>
        public static void MarkLogItemFinished(long logId, bool cardsDownloaded)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                // First, not FirstOrDefault, is used here, so a logId with no row throws an
                // InvalidOperationException instead of returning quietly.
                var row = db.DownloadLogs.First(l => l.DownloadLog_ID == logId);
                // End_Time is UTC like Start_Time, so subtracting one from the other gives the
                // length of the download.
                row.End_Time = DateTime.UtcNow;
                row.Cards_Downloaded = cardsDownloaded;
                db.SubmitChanges();
            }
        }
    }
}
