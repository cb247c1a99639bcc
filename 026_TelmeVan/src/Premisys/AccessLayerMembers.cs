// The columns, look-ups and stored procedures of the PremiSys database that the access layer
// (027) reads, mapped the way the rest of this model is.
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq;
using System.Reflection;

namespace TelmeVan.Premisys
{
    public partial class GlobalGroupPoints
    {
        /// <summary>
        /// A Column attribute with no Name maps to the database column that has the property's own
        /// name.
        /// </summary>
        [Column] public short GlobalGroupPoint_ID { get; set; }
    }

    public partial class GlobalProcedureActionGroup
    {
        /// <summary>Which argument of the group's actions the procedure overrides (0 to 3).</summary>
        [Column] public short ActionPrefixValue { get; set; }
    }

    public partial class GroupFilterHardware
    {
        /// <summary>
        /// Permissions come in allow and deny pairs, except view, which has only an allow column.
        /// </summary>
        [Column] public bool ViewPermissionAllow { get; set; }
        [Column] public bool AddPermissionAllow { get; set; }
        [Column] public bool AddPermissionDeny { get; set; }
        [Column] public bool DeletePermissionAllow { get; set; }
        [Column] public bool DeletePermissionDeny { get; set; }
        [Column] public bool ViewActionsPermissionAllow { get; set; }
        [Column] public bool ViewActionsPermissionDeny { get; set; }
        [Column] public bool IsInherited { get; set; }
    }

    public partial class NodeViewState
    {
        /// <summary>
        /// These three columns map one user's view state for a namespace; User_ID is a Guid, unlike
        /// the short IDs used elsewhere.
        /// </summary>
        [Column] public short NameSpace_ID { get; set; }
        [Column] public Guid User_ID { get; set; }
        [Column] public int ViewState { get; set; }
    }

    public partial class SIO
    {
        /// <summary>The I/O board type's flags, which pick the hardware template of its points.</summary>
        [Column] public int? SioTypeFlag { get; set; }

        /// <summary>
        /// Returns the SIO whose ID matches, or null when none does. FirstOrDefault runs the query
        /// before the using block disposes the data context.
        /// </summary>
        public static SIO Read(short sioId)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.SIOs.FirstOrDefault(s => s.SIO_ID == sioId);
        }
    }

    /// <summary>A row of the stored procedure ID_GetAllGroups: the user groups.</summary>
    public class ID_GetAllGroupsResult
    {
        /// <summary>
        /// The lowercase names must match the columns of the procedure's result set, because the
        /// Column attributes give no Name.
        /// </summary>
        [Column] public int group_id { get; set; }
        [Column] public string display_name { get; set; }
    }

    public partial class PremisysDataContext
    {
        /// <summary>
        /// The Function attribute names the stored procedure. The Parameter attributes on each
        /// method's parameters give the SQL names and types of the arguments.
        /// </summary>
        [Function(Name = "dbo.ID_GetAllGroups")]
        public ISingleResult<ID_GetAllGroupsResult> ID_GetAllGroups()
        {
            // GetCurrentMethod passes this method's own MethodInfo, so its attributes describe the
            // call. The arguments that follow must be in the same order as the method's
            // parameters.
            return (ISingleResult<ID_GetAllGroupsResult>)Run((MethodInfo)MethodBase.GetCurrentMethod()).ReturnValue;
        }

        [Function(Name = "dbo.ID_Command_117")]
        public ISingleResult<ID_Command_117Result> ID_Command_117([Parameter(Name = "GlobalTrigger_ID", DbType = "SmallInt")] short? globalTrigger_ID)
        {
            // A null argument is sent to the procedure as a SQL NULL.
            return (ISingleResult<ID_Command_117Result>)Run((MethodInfo)MethodBase.GetCurrentMethod(), globalTrigger_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_Command_118")]
        public ISingleResult<ID_Command_118Result> ID_Command_118([Parameter(Name = "GlobalAction_ID", DbType = "SmallInt")] short? globalAction_ID)
        {
            return (ISingleResult<ID_Command_118Result>)Run((MethodInfo)MethodBase.GetCurrentMethod(), globalAction_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_Command_128")]
        public ISingleResult<ID_Command_128Result> ID_Command_128([Parameter(Name = "SCP_ID", DbType = "SmallInt")] short? sCP_ID, [Parameter(Name = "SIO_ID", DbType = "SmallInt")] short? sIO_ID)
        {
            // The arguments go in order, SCP then SIO, matching the declared parameter order that
            // the MethodInfo describes.
            return (ISingleResult<ID_Command_128Result>)Run((MethodInfo)MethodBase.GetCurrentMethod(), sCP_ID, sIO_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_Command_322")]
        public ISingleResult<ID_Command_322Result> ID_Command_322([Parameter(Name = "AccessArea_ID", DbType = "SmallInt")] short? accessArea_ID)
        {
            return (ISingleResult<ID_Command_322Result>)Run((MethodInfo)MethodBase.GetCurrentMethod(), accessArea_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_DownloadPointCount")]
        public int ID_DownloadPointCount([Parameter(Name = "SCP_ID", DbType = "SmallInt")] short? sCP_ID, [Parameter(Name = "CardsDownload", DbType = "Bit")] bool? cardsDownload, [Parameter(Name = "Count", DbType = "Int")] ref int? count)
        {
            var result = Run((MethodInfo)MethodBase.GetCurrentMethod(), sCP_ID, cardsDownload, count);
            // GetParameterValue(2) reads the output of the third parameter, which is count (sCP_ID
            // is 0 and cardsDownload is 1), and copies it back to the caller.
            count = (int?)result.GetParameterValue(2);
            // The int returned is the procedure's return value, not the count.
            return (int)result.ReturnValue;
        }

        [Function(Name = "dbo.ID_NodeRead")]
        public ISingleResult<ID_NodeReadResult> ID_NodeRead([Parameter(Name = "UI_ID", DbType = "VarChar(255)")] string uI_ID, [Parameter(Name = "Node_ID", DbType = "SmallInt")] short? node_ID, [Parameter(Name = "Parent_ID", DbType = "SmallInt")] short? parent_ID)
        {
            return (ISingleResult<ID_NodeReadResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), uI_ID, node_ID, parent_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_GroupHardwareFilterChildObjectPermission")]
        public ISingleResult<ID_GroupHardwareFilterChildObjectPermissionResult> ID_GroupHardwareFilterChildObjectPermission([Parameter(Name = "TreeType", DbType = "SmallInt")] short? treeType, [Parameter(Name = "UI_ID", DbType = "VarChar(255)")] string uI_ID, [Parameter(Name = "Node_ID", DbType = "SmallInt")] short? node_ID, [Parameter(Name = "User_ID", DbType = "UniqueIdentifier")] Guid? user_ID)
        {
            return (ISingleResult<ID_GroupHardwareFilterChildObjectPermissionResult>)Run((MethodInfo)MethodBase.GetCurrentMethod(), treeType, uI_ID, node_ID, user_ID).ReturnValue;
        }

        [Function(Name = "dbo.ID_PointStatusUpdate")]
        public int ID_PointStatusUpdate([Parameter(Name = "NameSpace_ID", DbType = "SmallInt")] short? nameSpace_ID, [Parameter(Name = "SourceDatabase_ID", DbType = "SmallInt")] short? sourceDatabase_ID,
            [Parameter(Name = "SourceType", DbType = "SmallInt")] short? sourceType, [Parameter(Name = "TransType", DbType = "SmallInt")] short? transType, [Parameter(Name = "TransCode", DbType = "SmallInt")] short? transCode,
            [Parameter(Name = "Transaction_ID", DbType = "BigInt")] long? transaction_ID, [Parameter(Name = "TransactionTime", DbType = "DateTime")] DateTime? transactionTime,
            [Parameter(Name = "SITE_ID", DbType = "SmallInt")] short? sITE_ID, [Parameter(Name = "Channel_ID", DbType = "SmallInt")] short? channel_ID, [Parameter(Name = "SCP_ID", DbType = "SmallInt")] short? sCP_ID,
            [Parameter(Name = "SiteName", DbType = "NVarChar(50)")] string siteName, [Parameter(Name = "SerialNumber", DbType = "Int")] int? serialNumber, [Parameter(Name = "ControllerName", DbType = "NVarChar(50)")] string controllerName,
            [Parameter(Name = "ChannelName", DbType = "NVarChar(50)")] string channelName, [Parameter(Name = "CardHolder_ID", DbType = "BigInt")] long? cardHolder_ID, [Parameter(Name = "Card_Number", DbType = "BigInt")] long? card_Number,
            [Parameter(Name = "CardholderName", DbType = "NVarChar(100)")] string cardholderName)
        {
            // The seventeen arguments are passed in the exact order of the declared parameters.
            // The procedure's return value is cast to int.
            return (int)Run((MethodInfo)MethodBase.GetCurrentMethod(), nameSpace_ID, sourceDatabase_ID, sourceType, transType, transCode, transaction_ID, transactionTime, sITE_ID, channel_ID, sCP_ID,
                siteName, serialNumber, controllerName, channelName, cardHolder_ID, card_Number, cardholderName).ReturnValue;
        }
    }
}

namespace TelmeVan.Cardholders
{
    public partial class Cardholder
    {
        /// <summary>The holder of a card, or null when the card has none or is unknown.</summary>
        public static Cardholder ReadByCard(long cardNumber)
        {
            // An ID of 0 is taken to mean no holder was found.
            long cardholderId = LookupByCardNumber(cardNumber);
            // Only CardHolder_ID is set on the new object; its other members keep their defaults
            // and are not read from the database here.
            return cardholderId == 0 ? null : new Cardholder { CardHolder_ID = cardholderId };
        }

        /// <summary>How a queued card command names its cardholder.</summary>
        public string CommandQueueDetails
        {
            // For example, CardHolder_ID 42 gives "Cardholder 42".
            get { return string.Format("Cardholder {0}", CardHolder_ID); }
        }
    }
}

namespace TelmeVan.Premisys
{
    public partial class ID_Command_128Result
    {
        /// <summary>The host name a WiQ gateway's network I/O board is given: its MAC address.</summary>
        [Column] public string WiQMacAddress { get; set; }
    }
}
