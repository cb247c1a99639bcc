// Entities of the PremiSys database that the files of TelmeVan use: plain LINQ to SQL classes
// (one property a column) with the members their callers use.
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    [Table(Name = "dbo._Client")]
    public partial class _Client
    {
        /// <summary>
        /// _Client maps dbo._Client with Client_ID as its identity key. With object tracking on, a
        /// DataContext holds at most one _Client per Client_ID and targets updates and deletes by
        /// it. _Lookup, BitmapLogic, CardConfig, CardholderFilter, GweLinkDetail, ResidentSchedule
        /// and TimePeriod have the same shape: one int key and a Name.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int Client_ID { get; set; }
        /// <summary>
        /// Name is a reference type with no CanBeNull setting, so a NULL column arrives as a null
        /// string.
        /// </summary>
        [Column] public string Name { get; set; }
    }

    [Table(Name = "dbo._Lookup")]
    public partial class _Lookup
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int Lookup_ID { get; set; }
        [Column] public string Name { get; set; }
    }

    [Table(Name = "dbo.BadgeLogicCondition")]
    public partial class BadgeLogicCondition
    {
        /// <summary>
        /// Only the key and the parent BadgeLogic_ID are mapped, so a query can select the rows of
        /// one BadgeLogic_ID. BadgeLogicExpression and the two bitmap logic tables have the same
        /// shape.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int BadgeLogicCondition_ID { get; set; }
        /// <summary>
        /// BadgeLogic_ID is a non-nullable int. A row whose column holds NULL cannot be
        /// materialized into this class, and the query throws while reading it.
        /// </summary>
        [Column] public int BadgeLogic_ID { get; set; }
    }

    [Table(Name = "dbo.BadgeLogicExpression")]
    public partial class BadgeLogicExpression
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int BadgeLogicExpression_ID { get; set; }
        [Column] public int BadgeLogic_ID { get; set; }
    }

    [Table(Name = "dbo.BitmapLogic")]
    public partial class BitmapLogic
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int BitmapLogic_ID { get; set; }
        [Column] public string Name { get; set; }
    }

    [Table(Name = "dbo.BitmapLogicCondition")]
    public partial class BitmapLogicCondition
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int BitmapLogicCondition_ID { get; set; }
        [Column] public int BitmapLogic_ID { get; set; }
    }

    [Table(Name = "dbo.BitmapLogicExpression")]
    public partial class BitmapLogicExpression
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int BitmapLogicExpression_ID { get; set; }
        [Column] public int BitmapLogic_ID { get; set; }
    }

    [Table(Name = "dbo.Building")]
    public partial class Building
    {
        /// <summary>
        /// Building_Id is a short, the same type as the BuildingMember key columns, so a join
        /// between them compares without conversion.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short Building_Id { get; set; }
        [Column] public string Name { get; set; }
        [Column] public string Description { get; set; }
        [Column] public int CurrentMode { get; set; }
    }

    [Table(Name = "dbo.BuildingMember")]
    public partial class BuildingMember
    {
        /// <summary>
        /// BuildingMember has a three-part key. Updates and deletes match on all three columns, and
        /// two rows that differ only in Namespace_Id are separate members.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short Building_Id { get; set; }
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short Namespace_Id { get; set; }
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short Node_Id { get; set; }
        /// <summary>
        /// IsLockout is stored per member row, so one building can mix members with and without it
        /// set.
        /// </summary>
        [Column] public bool IsLockout { get; set; }
    }

    [Table(Name = "dbo.Card")]
    public partial class Card
    {
        /// <summary>
        /// Card is keyed by the long Card_Number, and CardHolder_ID is a plain column, so one
        /// holder can have several cards and a query by holder returns all of them. Most columns
        /// are nullable value types, so check HasValue before reading them.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public long Card_Number { get; set; }
        [Column] public short? SCP_ID { get; set; }
        [Column] public long CardHolder_ID { get; set; }
        [Column] public short? Flags { get; set; }
        [Column] public string EncodedData { get; set; }
        [Column] public short? NdeFunction { get; set; }
        [Column] public int? SiteCode { get; set; }
        [Column] public short? NdeCardFormat { get; set; }
        /// <summary>
        /// CheckInExempt is the only non-nullable bool in Card. A new Card inserts false for it
        /// unless it is set, because a bool defaults to false.
        /// </summary>
        [Column] public bool CheckInExempt { get; set; }
        [Column] public int? EngageIssueCode { get; set; }
        [Column] public short? Issue_Code { get; set; }
        [Column] public string PinNumber { get; set; }
        /// <summary>
        /// These DateTime? columns store NULL when empty. The mapping writes the value as given and
        /// does not keep its DateTimeKind.
        /// </summary>
        [Column] public DateTime? Activation_Time { get; set; }
        [Column] public DateTime? Deactivation_Time { get; set; }
        [Column] public DateTime? Vacation_Date { get; set; }
        [Column] public short? Vacation_Days { get; set; }
        [Column] public DateTime? TemporaryUpgrade_Date { get; set; }
        [Column] public short? TemporaryUpgrade_Days { get; set; }
        /// <summary>
        /// IsPrimary has three states. A test such as IsPrimary == true treats NULL the same as
        /// false.
        /// </summary>
        [Column] public bool? IsPrimary { get; set; }
        [Column] public short? APB_Location { get; set; }
        [Column] public short? AccessArea_ID { get; set; }
        [Column] public short? Use_Count { get; set; }
        [Column] public short? Asset_Group { get; set; }
    }

    [Table(Name = "dbo.CardAccessGroup")]
    public partial class CardAccessGroup
    {
        /// <summary>
        /// Both columns form the key, so each card and access group pair exists once. Changing
        /// either key on a tracked object throws at SubmitChanges, so a change of group is a delete
        /// plus an insert.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public long Card_Number { get; set; }
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short AccessGroup_ID { get; set; }
    }

    [Table(Name = "dbo.CardConfig")]
    public partial class CardConfig
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int CardConfig_ID { get; set; }
        [Column] public string Name { get; set; }
    }

    [Table(Name = "dbo.CardConfigKey")]
    public partial class CardConfigKey
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int CardConfigKey_ID { get; set; }
        [Column] public int CardConfig_ID { get; set; }
    }

    [Table(Name = "dbo.CardDatabase")]
    public partial class CardDatabase
    {
        /// <summary>
        /// No Name is given in these Column attributes, so LINQ to SQL uses the property name as
        /// the column name. CardDataBase_ID must keep that exact spelling.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short CardDataBase_ID { get; set; }
        [Column] public string Name { get; set; }
        [Column] public int NumberOfCards { get; set; }
        [Column] public short AccessLevelsPerCard { get; set; }
        [Column] public short? PinDigits { get; set; }
    }

    [Table(Name = "dbo.CardDesign")]
    public partial class CardDesign
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int CardDesign_ID { get; set; }
        [Column] public string Name { get; set; }
        /// <summary>
        /// Card_Def_ID has the same name and type as CardTemplate's key, but no association is
        /// mapped, so any join is written by the caller. In a join, a null id matches no row.
        /// </summary>
        [Column] public int? Card_Def_ID { get; set; }
        /// <summary>
        /// CardDesignData is a Binary column without IsDelayLoaded, so the whole blob is read with
        /// every CardDesign query. Binary is immutable, so changing the data means assigning a new
        /// Binary.
        /// </summary>
        [Column] public Binary CardDesignData { get; set; }
    }

    [Table(Name = "dbo.CardDesignPrintQueue")]
    public partial class CardDesignPrintQueue
    {
        /// <summary>
        /// The only key is CardDesign_ID, so the DataContext tracks one row per card design, which
        /// names its queue through PrintQueue_Id.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int CardDesign_ID { get; set; }
        [Column] public int PrintQueue_Id { get; set; }
        /// <summary>
        /// The property reads through the EntityRef named by Storage. With deferred loading on, the
        /// first read queries the PrintQueue whose PrintQueue_Id matches and later reads reuse it.
        /// The setter only replaces the referenced entity; it writes neither PrintQueue_Id nor
        /// anything on the PrintQueue side.
        /// </summary>
        [Association(Storage = "_PrintQueue", ThisKey = "PrintQueue_Id", OtherKey = "PrintQueue_Id", IsForeignKey = true)] public PrintQueue PrintQueue { get { return _PrintQueue.Entity; } set { _PrintQueue.Entity = value; } }
        /// <summary>
        /// The EntityRef struct starts at its default value. LINQ to SQL fills it through the
        /// Storage name, so the field must keep this exact name.
        /// </summary>
        private EntityRef<PrintQueue> _PrintQueue;
    }

    [Table(Name = "dbo.CardTemplate")]
    public partial class CardTemplate
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int Card_Def_ID { get; set; }
        [Column] public string Card_Def_Name { get; set; }
        [Column] public string Card_Def_Desc { get; set; }
    }

    [Table(Name = "dbo.CardholderFilter")]
    public partial class CardholderFilter
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int CardholderFilter_ID { get; set; }
        [Column] public string Name { get; set; }
    }

    [Table(Name = "dbo.Channel")]
    public partial class Channel : AccessUIBase
    {
        /// <summary>
        /// RTSMode_ID and BaudRate_ID are nullable, while PortNumber, SCPReplyTimeout and
        /// TCPRetryConnectInterval are not, so a NULL in those three fails the read.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short Channel_ID { get; set; }
        [Column] public short SITE_ID { get; set; }
        [Column] public short CommType_ID { get; set; }
        [Column] public short? RTSMode_ID { get; set; }
        [Column] public int? BaudRate_ID { get; set; }
        [Column] public int PortNumber { get; set; }
        [Column] public int SCPReplyTimeout { get; set; }
        [Column] public int TCPRetryConnectInterval { get; set; }
        [Column] public string ModemName { get; set; }
        [Column] public string ComputerName { get; set; }
        [Column] public bool IsRedundant { get; set; }
        /// <summary>
        /// NamespaceId is not a column. It returns the Channel constant, and together with Id forms
        /// the pair the AccessUIBase overrides expose. ControlPoint, MonitorPoint, Reader and SIO
        /// repeat this with their own constant and key. Unmapped members have no SQL translation,
        /// so using them inside a database query throws.
        /// </summary>
        public override short NamespaceId { get { return TelmeVan.NameSpaceIdEnum.Channel; } }
        /// <summary>
        /// Id returns Channel_ID, so it follows any change to the key. Filter on Channel_ID, not
        /// Id, in translated queries.
        /// </summary>
        public override short Id { get { return Channel_ID; } }
    }

    [Table(Name = "dbo.ConfigValues")]
    public partial class ConfigValue
    {
        /// <summary>
        /// ConfigValue is keyed by the string item_name. CanBeNull = false marks that key non-null,
        /// which a string type does not imply. Lookups compare in SQL, so case rules come from the
        /// database collation, not from C# string equality.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public string item_name { get; set; }
        /// <summary>
        /// item_value may be null and is always read as a string. Any conversion is left to
        /// callers.
        /// </summary>
        [Column] public string item_value { get; set; }
    }

    [Table(Name = "dbo.ControlPoint")]
    public partial class ControlPoint : AccessUIBase
    {
        /// <summary>
        /// Output_ID and SCP_ID are nullable, so a control point row can exist with either left
        /// unset.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short ControlPoint_ID { get; set; }
        [Column] public short? Output_ID { get; set; }
        [Column] public short? SCP_ID { get; set; }
        [Column] public short? Mercury_ControlPoint_Index { get; set; }
        [Column] public short? DefaultPulse { get; set; }
        public override short NamespaceId { get { return TelmeVan.NameSpaceIdEnum.ControlPoint; } }
        public override short Id { get { return ControlPoint_ID; } }
    }

    [Table(Name = "dbo.DhcpRange")]
    public partial class DhcpRange
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int DhcpRange_ID { get; set; }
        [Column] public short SCP_ID { get; set; }
        /// <summary>
        /// Both bounds are non-nullable longs, so each range row carries both and a NULL in either
        /// fails the read. DhcpRange_ID is the key, so one SCP_ID may have several ranges.
        /// </summary>
        [Column] public long StartAddress { get; set; }
        [Column] public long EndAddress { get; set; }
    }

    [Table(Name = "dbo.DownloadLog")]
    public partial class DownloadLog
    {
        /// <summary>
        /// The key and a nullable SCP_ID are all that is mapped, enough to select or delete the
        /// rows of one SCP_ID.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int DownloadLog_ID { get; set; }
        [Column] public short? SCP_ID { get; set; }
    }

    [Table(Name = "dbo.ElevAccessLevel")]
    public partial class ElevAccessLevel
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short ElevAccessLevel_ID { get; set; }
        [Column] public short? SCP_ID { get; set; }
        [Column] public short? NumberRelays { get; set; }
        [Column] public short? Mercury_ElevAccessLevel_Index { get; set; }
    }

    [Table(Name = "dbo.ElevAccessLevelTimeZone")]
    public partial class ElevAccessLevelTimeZone
    {
        /// <summary>
        /// The key is ElevAccessLevel_ID alone and RelayNumber is a plain column. Every row sharing
        /// that id resolves to the first tracked object, and updates or deletes match on the id
        /// only.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short ElevAccessLevel_ID { get; set; }
        [Column] public short RelayNumber { get; set; }
        [Column] public short? TimeZone_ID { get; set; }
        /// <summary>
        /// OverRideTimeZone_ID is required while TimeZone_ID is nullable, so every row carries an
        /// override id even when TimeZone_ID is NULL.
        /// </summary>
        [Column] public short OverRideTimeZone_ID { get; set; }
    }

    [Table(Name = "dbo.ElevatorFloors")]
    public partial class ElevatorFloor
    {
        /// <summary>
        /// The key is Node_ID, not ElevatorFloor_ID. Identity tracking, updates and deletes go by
        /// Node_ID, and ElevatorFloor_ID is an ordinary column.
        /// </summary>
        [Column] public short ElevatorFloor_ID { get; set; }
        [Column] public short ACR_ID { get; set; }
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short Node_ID { get; set; }
        [Column] public short? Input_ID { get; set; }
        [Column] public short? Output_ID { get; set; }
        [Column] public short? FloorNumber { get; set; }
        [Column] public string Name { get; set; }
    }

    [Table(Name = "dbo.Fileshare")]
    public partial class Fileshare
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int Fileshare_ID { get; set; }
        [Column] public string Name { get; set; }
        [Column] public string Description { get; set; }
        [Column] public string Directory { get; set; }
        /// <summary>
        /// Name maps the Type property to the FileshareType_ID column, and LINQ to SQL converts the
        /// stored integer to FileshareTypeEnum. Renaming the property needs no schema change; a
        /// column rename means editing Name here.
        /// </summary>
        [Column(Name = "FileshareType_ID")] public TelmeVan.Types.FileshareTypeEnum Type { get; set; }
    }

    [Table(Name = "dbo.GlobalActionController")]
    public partial class GlobalActionController
    {
        /// <summary>
        /// The two-part key admits each action and controller pair once. To move an action to
        /// another controller, delete the row and insert a new one.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short GlobalAction_ID { get; set; }
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short Controller_ID { get; set; }
        /// <summary>
        /// GlobalAction loads lazily by GlobalAction_ID, in the same pattern as
        /// CardDesignPrintQueue.PrintQueue. It yields null when no row matches.
        /// </summary>
        [Association(Storage = "_GlobalAction", ThisKey = "GlobalAction_ID", OtherKey = "GlobalAction_ID", IsForeignKey = true)] public GlobalAction GlobalAction { get { return _GlobalAction.Entity; } set { _GlobalAction.Entity = value; } }
        private EntityRef<GlobalAction> _GlobalAction;
    }

    [Table(Name = "dbo.GlobalActionGroupAction")]
    public partial class GlobalActionGroupAction
    {
        /// <summary>
        /// Each row has its own key, so the same GlobalAction_ID may appear more than once in one
        /// GlobalActionGroup_ID.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short GlobalActionGroupAction_ID { get; set; }
        [Column] public short GlobalActionGroup_ID { get; set; }
        [Column] public short GlobalAction_ID { get; set; }
        [Column] public short? ActionTypeNamespaceId { get; set; }
        /// <summary>
        /// SequenceNumber has no uniqueness in the mapping. Ordering a group's actions needs an
        /// explicit OrderBy on it, since SQL returns rows in no fixed order.
        /// </summary>
        [Column] public short SequenceNumber { get; set; }
        /// <summary>
        /// Each of the two EntityRefs loads on first access. Reading both for many rows issues one
        /// query per row per parent unless DataLoadOptions.LoadWith is set on the DataContext.
        /// </summary>
        [Association(Storage = "_GlobalAction", ThisKey = "GlobalAction_ID", OtherKey = "GlobalAction_ID", IsForeignKey = true)] public GlobalAction GlobalAction { get { return _GlobalAction.Entity; } set { _GlobalAction.Entity = value; } }
        private EntityRef<GlobalAction> _GlobalAction;
        [Association(Storage = "_GlobalActionGroup", ThisKey = "GlobalActionGroup_ID", OtherKey = "GlobalActionGroup_ID", IsForeignKey = true)] public GlobalActionGroup GlobalActionGroup { get { return _GlobalActionGroup.Entity; } set { _GlobalActionGroup.Entity = value; } }
        private EntityRef<GlobalActionGroup> _GlobalActionGroup;
    }

    [Table(Name = "dbo.GlobalGroupPoints")]
    public partial class GlobalGroupPoints
    {
        /// <summary>
        /// GlobalGroup_ID is the only key, so rows that share it resolve to a single tracked object
        /// whatever their Node_ID and NameSpace_ID.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short GlobalGroup_ID { get; set; }
        [Column] public short Node_ID { get; set; }
        [Column] public short NameSpace_ID { get; set; }
    }

    [Table(Name = "dbo.GlobalProcedureActionGroup")]
    public partial class GlobalProcedureActionGroup
    {
        /// <summary>
        /// With GlobalProcedure_ID as the only key, the DataContext tracks one row per procedure,
        /// which points at one GlobalActionGroup_ID.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short GlobalProcedure_ID { get; set; }
        [Column] public short GlobalActionGroup_ID { get; set; }
        [Association(Storage = "_GlobalProcedure", ThisKey = "GlobalProcedure_ID", OtherKey = "GlobalProcedure_ID", IsForeignKey = true)] public GlobalProcedure GlobalProcedure { get { return _GlobalProcedure.Entity; } set { _GlobalProcedure.Entity = value; } }
        private EntityRef<GlobalProcedure> _GlobalProcedure;
        [Association(Storage = "_GlobalActionGroup", ThisKey = "GlobalActionGroup_ID", OtherKey = "GlobalActionGroup_ID", IsForeignKey = true)] public GlobalActionGroup GlobalActionGroup { get { return _GlobalActionGroup.Entity; } set { _GlobalActionGroup.Entity = value; } }
        private EntityRef<GlobalActionGroup> _GlobalActionGroup;
    }

    [Table(Name = "dbo.GlobalTriggerController")]
    public partial class GlobalTriggerController
    {
        /// <summary>
        /// The key pairs a trigger with an SCP_ID. Controller_ID below is unmapped, so queries must
        /// filter on SCP_ID.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short GlobalTrigger_ID { get; set; }
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short SCP_ID { get; set; }
        /// <summary>The controller under the name the trigger helper reads (SCP_ID).</summary>
        public short Controller_ID { get { return SCP_ID; } }
        /// <summary>
        /// An unloaded GlobalTrigger is fetched on first read. Once the DataContext is disposed,
        /// that read throws instead.
        /// </summary>
        [Association(Storage = "_GlobalTrigger", ThisKey = "GlobalTrigger_ID", OtherKey = "GlobalTrigger_ID", IsForeignKey = true)] public GlobalTrigger GlobalTrigger { get { return _GlobalTrigger.Entity; } set { _GlobalTrigger.Entity = value; } }
        private EntityRef<GlobalTrigger> _GlobalTrigger;
    }

    [Table(Name = "dbo.GroupFilterHardware")]
    public partial class GroupFilterHardware
    {
        /// <summary>
        /// The row's own int key lets one Group_ID hold several NameSpace_ID and Database_ID
        /// entries. ViewPermissionDeny is a required bool.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int GroupFilterHardware_ID { get; set; }
        [Column] public int Group_ID { get; set; }
        [Column] public short NameSpace_ID { get; set; }
        [Column] public short Database_ID { get; set; }
        [Column] public bool ViewPermissionDeny { get; set; }
    }

    [Table(Name = "dbo.GweLinkDetail")]
    public partial class GweLinkDetail
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int GweLinkDetail_ID { get; set; }
        [Column] public string Name { get; set; }
    }

    [Table(Name = "dbo.ListReportSetting")]
    public partial class ListReportSetting
    {
        /// <summary>
        /// ListReportSetting, ReportSetting and ReportFilterCondition are each keyed by their own
        /// id, so a query by User_Name can return several rows.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int ListReportSetting_ID { get; set; }
        [Column] public string User_Name { get; set; }
    }

    [Table(Name = "dbo.Map")]
    public partial class Map
    {
        /// <summary>
        /// MapImage and Thumbnail are Binary columns without IsDelayLoaded, so every Map query
        /// reads both images. Select FileName or Map_ID alone when the images are not needed.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short Map_ID { get; set; }
        [Column] public string FileName { get; set; }
        [Column] public Binary MapImage { get; set; }
        [Column] public Binary Thumbnail { get; set; }
        [Column] public bool? DBStore { get; set; }
    }

    [Table(Name = "dbo.Map_Icon")]
    public partial class Map_Icon
    {
        /// <summary>
        /// Every column besides the key and RotateAngle is nullable, so an icon row may carry any
        /// subset of map, node, namespace, SCP_ID, position and size.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short Map_Icon_ID { get; set; }
        [Column] public short? Map_ID { get; set; }
        [Column] public short? Node_ID { get; set; }
        [Column] public short? NameSpace_ID { get; set; }
        [Column] public short? SubType_ID { get; set; }
        [Column] public short? SCP_ID { get; set; }
        /// <summary>
        /// X and Y are shorts, holding -32768 to 32767, while Height and Width are ints.
        /// </summary>
        [Column] public short? X { get; set; }
        [Column] public short? Y { get; set; }
        [Column] public int? Height { get; set; }
        [Column] public int? Width { get; set; }
        [Column] public int? LabelPosition { get; set; }
        [Column] public int? IconType { get; set; }
        [Column] public int? MercuryIndex { get; set; }
        /// <summary>
        /// RotateAngle is non-nullable, so a NULL in it makes the read throw. A new icon inserts
        /// 0.0 unless the angle is set.
        /// </summary>
        [Column] public double RotateAngle { get; set; }
    }

    [Table(Name = "dbo.MonitorPoint")]
    public partial class MonitorPoint : AccessUIBase
    {
        /// <summary>
        /// MonitorPoint has ControlPoint's shape, with Input_ID in place of Output_ID. The links
        /// are plain columns with no associations, so related rows come from separate queries or
        /// joins.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short MonitorPoint_ID { get; set; }
        [Column] public short? Input_ID { get; set; }
        [Column] public short? SCP_ID { get; set; }
        [Column] public short? Mercury_MonitorPoint_Index { get; set; }
        [Column] public short? MonitorPointMode_ID { get; set; }
        [Column] public short? LogFunctionCode_ID { get; set; }
        [Column] public short? Entry_Delay { get; set; }
        [Column] public short? Exit_Delay { get; set; }
        public override short NamespaceId { get { return TelmeVan.NameSpaceIdEnum.MonitorPoint; } }
        public override short Id { get { return MonitorPoint_ID; } }
    }

    [Table(Name = "dbo.NdeDbMessage")]
    public partial class NdeDbMessage
    {
        /// <summary>
        /// Each JSON column is a plain string with its own nullable time column. The mapping
        /// neither parses the JSON nor keeps a text in step with its time; whatever writes them
        /// decides that.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int NdeDbMessage_ID { get; set; }
        [Column] public string LockId { get; set; }
        [Column] public string PropertiesJson { get; set; }
        [Column] public DateTime? PropertiesJsonTime { get; set; }
        [Column] public string ConfigJson { get; set; }
        [Column] public DateTime? ConfigJsonTime { get; set; }
        [Column] public string DbJson { get; set; }
        [Column] public DateTime? DbJsonTime { get; set; }
        [Column] public DateTime? LastSyncTime { get; set; }
    }

    [Table(Name = "dbo.NodeViewState")]
    public partial class NodeViewState
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int NodeViewState_ID { get; set; }
        [Column] public short? Node_ID { get; set; }
    }

    [Table(Name = "dbo.PluginVariable")]
    public partial class PluginVariable
    {
        /// <summary>
        /// Name is not a key, so two rows may share a Name. A lookup by Name with Single throws on
        /// duplicates, while First picks one of them.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int PluginVariable_ID { get; set; }
        [Column] public string Name { get; set; }
        [Column] public string Value { get; set; }
    }

    [Table(Name = "dbo.PrintJob")]
    public partial class PrintJob
    {
        /// <summary>
        /// CardDesignId and CardholderCardId are plain ids without associations. CardholderCardId
        /// is a long, the same type as Card.Card_Number.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int PrintJob_Id { get; set; }
        [Column] public int PrintQueue_Id { get; set; }
        [Column] public int? PrintJobAction_Id { get; set; }
        [Column] public int? LocalQueueIndex { get; set; }
        /// <summary>
        /// PrintPosition is non-nullable while LocalQueueIndex and PrintJobAction_Id are nullable,
        /// so each materialized job has a position but may lack a local index.
        /// </summary>
        [Column] public int PrintPosition { get; set; }
        [Column] public int CardDesignId { get; set; }
        [Column] public long CardholderCardId { get; set; }
        /// <summary>
        /// This association follows the same deferred pattern as CardDesignPrintQueue.PrintQueue,
        /// keyed by PrintQueue_Id.
        /// </summary>
        [Association(Storage = "_PrintQueue", ThisKey = "PrintQueue_Id", OtherKey = "PrintQueue_Id", IsForeignKey = true)] public PrintQueue PrintQueue { get { return _PrintQueue.Entity; } set { _PrintQueue.Entity = value; } }
        private EntityRef<PrintQueue> _PrintQueue;
    }

    [Table(Name = "dbo.Reader")]
    public partial class Reader : AccessUIBase
    {
        /// <summary>
        /// SIO_ID and the reader index column are required while SCP_ID may be NULL, so each reader
        /// row names its SIO and index.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short Reader_ID { get; set; }
        [Column] public short SIO_ID { get; set; }
        [Column] public short? SCP_ID { get; set; }
        [Column] public short? SIOType_ID { get; set; }
        [Column] public short Mercury_Reader_Index { get; set; }
        [Column] public short? KeypadMode_ID { get; set; }
        [Column] public short? LEDDriveMode_ID { get; set; }
        [Column] public int? OSDP_BaudRate { get; set; }
        [Column] public short? OSDP_Address { get; set; }
        /// <summary>
        /// The OSDP_ bools are nullable, so code that must tell NULL apart from false reads
        /// HasValue first.
        /// </summary>
        [Column] public bool? OSDP_SecureMode { get; set; }
        [Column] public bool? OSDP_Tracing { get; set; }
        [Column] public short? CardDataFormatFlags { get; set; }
        public override short NamespaceId { get { return TelmeVan.NameSpaceIdEnum.Reader; } }
        public override short Id { get { return Reader_ID; } }
    }

    [Table(Name = "dbo.ReaderCardDataFormatFlag")]
    public partial class ReaderCardDataFormatFlag
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short ReaderCardDataFormatFlag_ID { get; set; }
        [Column] public string Name { get; set; }
        [Column] public string Description { get; set; }
    }

    [Table(Name = "dbo.ReportDefinition")]
    public partial class ReportDefinition
    {
        /// <summary>
        /// AvailableAll and Active are bool?. A query filter such as Active == true leaves out rows
        /// whose Active is NULL.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int ReportDefinition_ID { get; set; }
        [Column] public string Name { get; set; }
        [Column] public string Description { get; set; }
        [Column] public string Type { get; set; }
        [Column] public string Definition { get; set; }
        [Column] public bool? AvailableAll { get; set; }
        [Column] public bool? Active { get; set; }
        [Column] public DateTime? LastUpdate { get; set; }
        [Column] public string User_Name { get; set; }
    }

    [Table(Name = "dbo.ReportFilterCondition")]
    public partial class ReportFilterCondition
    {
        /// <summary>
        /// User_Name, FormName and Culture are nullable strings outside the key, and the mapping
        /// sets no uniqueness on IsDefault. A query for one form's default may therefore return
        /// several rows.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int ReportFilterCondition_ID { get; set; }
        [Column] public string User_Name { get; set; }
        [Column] public string FormName { get; set; }
        [Column] public string FilterCondition { get; set; }
        [Column] public string PreviewText { get; set; }
        [Column] public string Description { get; set; }
        [Column] public bool? IsDefault { get; set; }
        [Column] public string Culture { get; set; }
    }

    [Table(Name = "dbo.ReportSetting")]
    public partial class ReportSetting
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int ReportSetting_ID { get; set; }
        [Column] public string User_Name { get; set; }
    }

    [Table(Name = "dbo.ResidentSchedule")]
    public partial class ResidentSchedule
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int ResidentSchedule_ID { get; set; }
        [Column] public string Name { get; set; }
    }

    [Table(Name = "dbo.SCPAccessArea")]
    public partial class SCPAccessArea
    {
        /// <summary>
        /// SCPAccessArea, SCPCardFormat, SCPHoliday and SCPTimeZone share a shape: SCP_ID as the
        /// sole key, a DB_ID, one item id and two index columns. Identity and updates go by SCP_ID
        /// alone, so rows with the same SCP_ID resolve to one tracked object.
        /// </summary>
        [Column(IsPrimaryKey = true)] public short? SCP_ID { get; set; }
        [Column] public short AccessArea_ID { get; set; }
        [Column] public short? DB_ID { get; set; }
        [Column] public short? Mercury_Index { get; set; }
        [Column] public short? Mercury_AccessArea_Index { get; set; }
    }

    [Table(Name = "dbo.SCPActionType")]
    public partial class SCPActionType
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short SCPActionType_ID { get; set; }
        [Column] public bool? Enabled { get; set; }
        [Column] public string TypeName { get; set; }
        [Column] public string TypeDescription { get; set; }
    }

    [Table(Name = "dbo.SCPCardFormat")]
    public partial class SCPCardFormat
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short SCP_ID { get; set; }
        [Column] public short DB_ID { get; set; }
        [Column] public short? CardFormat_ID { get; set; }
        [Column] public short? Mercury_CardFormat_Index { get; set; }
        [Column] public short? Mercury_Index { get; set; }
    }

    [Table(Name = "dbo.SCPChannel")]
    public partial class SCPChannel
    {
        /// <summary>
        /// Port and SIODriver are required shorts, while TR may be NULL.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short SCPChannel_ID { get; set; }
        [Column] public short SCPType_ID { get; set; }
        [Column] public short Port { get; set; }
        [Column] public short SIODriver { get; set; }
        [Column] public short? TR { get; set; }
    }

    [Table(Name = "dbo.SCPHoliday")]
    public partial class SCPHoliday
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short SCP_ID { get; set; }
        [Column] public short DB_ID { get; set; }
        [Column] public short? Holiday_ID { get; set; }
        [Column] public short? Mercury_Holiday_Index { get; set; }
        [Column] public short? Mercury_Index { get; set; }
    }

    [Table(Name = "dbo.SCPMemory")]
    public partial class SCPMemory
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short Memory_ID { get; set; }
        [Column] public string Name { get; set; }
        [Column] public string Description { get; set; }
    }

    [Table(Name = "dbo.SCPMemoryType")]
    public partial class SCPMemoryType
    {
        /// <summary>
        /// SCPMemoryType is keyed by Memory_ID alone, with SCPType_ID as a plain column, so each
        /// Memory_ID maps to one tracked object. SCPType.Memory_ID carries the same short id but
        /// may be NULL.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short Memory_ID { get; set; }
        [Column] public short SCPType_ID { get; set; }
    }

    [Table(Name = "dbo.SCPTimeZone")]
    public partial class SCPTimeZone
    {
        [Column(IsPrimaryKey = true)] public short? SCP_ID { get; set; }
        [Column] public short DB_ID { get; set; }
        [Column] public short? TimeZone_ID { get; set; }
        [Column] public short? Mercury_TimeZone_Index { get; set; }
        [Column] public short? Mercury_Index { get; set; }
    }

    [Table(Name = "dbo.SCPType")]
    public partial class SCPType
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short SCPType_ID { get; set; }
        [Column] public string Name { get; set; }
        [Column] public string Description { get; set; }
        [Column] public short? NumMsp1Ports { get; set; }
        [Column] public short? SIOCnt { get; set; }
        [Column] public short? Memory_ID { get; set; }
    }

    [Table(Name = "dbo.SIO")]
    public partial class SIO : AccessUIBase
    {
        /// <summary>
        /// InputCnt, OutputCnt and ReaderCnt are stored per row as nullable shorts. This mapping
        /// does not derive them from other tables.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public short SIO_ID { get; set; }
        [Column] public short? SCP_ID { get; set; }
        [Column] public short? Mercury_SIO_Index { get; set; }
        [Column] public short? SIOType_ID { get; set; }
        [Column] public short? Port { get; set; }
        [Column] public short? PhysicalAddress { get; set; }
        [Column] public bool? Enable { get; set; }
        [Column] public short? InputCnt { get; set; }
        [Column] public short? OutputCnt { get; set; }
        [Column] public short? ReaderCnt { get; set; }
        public override short NamespaceId { get { return TelmeVan.NameSpaceIdEnum.SIO; } }
        public override short Id { get { return SIO_ID; } }
    }

    [Table(Name = "dbo.SIOIpAssignment")]
    public partial class SIOIpAssignment
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int SIOIpAssignment_ID { get; set; }
        [Column] public short? SIO_ID { get; set; }
        /// <summary>
        /// IpAddress and MacAddress are nullable longs. WiQMacAddress is a separate string column,
        /// and the mapping converts nothing between them.
        /// </summary>
        [Column] public long? IpAddress { get; set; }
        [Column] public long? MacAddress { get; set; }
        [Column] public string WiQMacAddress { get; set; }
    }

    [Table(Name = "dbo.SyderoBleSecurityToken")]
    public partial class SyderoBleSecurityToken
    {
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int SyderoBleSecurityToken_ID { get; set; }
        /// <summary>
        /// Token is a nullable string with its own int key, so the table may hold several tokens.
        /// </summary>
        [Column] public string Token { get; set; }
    }

    [Table(Name = "dbo.SysUser")]
    public partial class SysUser
    {
        /// <summary>
        /// User_ID is not marked IsDbGenerated, so LINQ to SQL sends whatever User_ID holds on
        /// insert. Set it before SubmitChanges, for example with Guid.NewGuid.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public Guid User_ID { get; set; }
        [Column] public string Name { get; set; }
        /// <summary>
        /// Password and Salt are read and written as given; this class does no hashing or
        /// comparison.
        /// </summary>
        [Column] public string Password { get; set; }
        [Column] public string Salt { get; set; }
        /// <summary>
        /// Both dates may be NULL. In a translated query, a comparison such as Expires &lt; now is
        /// not true for rows where Expires is NULL.
        /// </summary>
        [Column] public DateTime? Activation { get; set; }
        [Column] public DateTime? Expires { get; set; }
    }

    [Table(Name = "dbo.TimePeriod")]
    public partial class TimePeriod
    {
        /// <summary>
        /// TimePeriod exposes only its key and Name, the same two columns as _Client.
        /// </summary>
        [Column(IsPrimaryKey = true, CanBeNull = false)] public int TimePeriod_ID { get; set; }
        [Column] public string Name { get; set; }
    }
}
