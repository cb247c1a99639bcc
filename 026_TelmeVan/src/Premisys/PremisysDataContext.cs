// The LINQ to SQL context of the PremiSys database (SQL Server): one Table property per entity
// and the stored procedures that the TelmeVan code calls.
using System;
using System.Data;
using System.Data.Linq;
using AccessPointStatus = TelmeVan.Cache.AccessPointStatus;
using System.Data.Linq.Mapping;
using System.Reflection;

namespace TelmeVan.Premisys
{
    [Database(Name = "PremiSys")]
    public partial class PremisysDataContext : System.Data.Linq.DataContext, IPremisysDataContext
    {
        /// <summary>
        /// The mapping source is static, so every context of this class uses one
        /// AttributeMappingSource. That source keeps the model it builds from the [Database],
        /// [Table], [Column], [Function] and [Parameter] attributes, so the reflection work over
        /// all the entity classes is done once, not for each new context.
        /// </summary>
        private static readonly MappingSource mappingSource = new AttributeMappingSource();

        /// <summary>
        /// The string is handed to DataContext, which accepts either a connection string or a
        /// database file path. Each context has its own change tracker and identity cache, and
        /// DataContext instance members are not thread-safe, so one context should not be used from
        /// several threads at once.
        /// </summary>
        public PremisysDataContext(string connection) : base(connection, mappingSource) { }

        /// <summary>
        /// This constructor takes an existing connection instead of a string, so the context builds
        /// its commands on a connection created elsewhere. The same shared mapping source is used,
        /// so the model is identical to the one from the string constructor.
        /// </summary>
        public PremisysDataContext(IDbConnection connection) : base(connection, mappingSource) { }

        /// <summary>
        /// Each property calls GetTable on every access instead of holding a field. DataContext
        /// caches one Table&lt;T&gt; for each entity type, so repeated reads of a property return
        /// the same Table for this context. A Table is only a query source: nothing is read until a
        /// query over it is enumerated.
        /// </summary>
        public Table<_Client> _Clients { get { return GetTable<_Client>(); } }
        /// <summary>
        /// GetTable throws InvalidOperationException when the type has no [Table] mapping. An
        /// entity class listed here without that attribute therefore fails on first access, not at
        /// compile time.
        /// </summary>
        public Table<_Lookup> _Lookups { get { return GetTable<_Lookup>(); } }
        public Table<AccessArea> AccessAreas { get { return GetTable<AccessArea>(); } }
        /// <summary>
        /// The access group procedures in the other part of this class run directly on the
        /// database. Objects this context already loaded from AccessGroups keep their old values,
        /// because a later query returns the tracked object for a known key instead of the fresh
        /// row, until Refresh is called.
        /// </summary>
        public Table<AccessGroup> AccessGroups { get { return GetTable<AccessGroup>(); } }
        public Table<AccessGroupLevel> AccessGroupLevels { get { return GetTable<AccessGroupLevel>(); } }
        /// <summary>
        /// When the entity maps a primary key, objects loaded from AccessLevels are tracked by that
        /// key. A second query returning the same key yields the same object, so one context never
        /// hands out two copies of one row.
        /// </summary>
        public Table<AccessLevel> AccessLevels { get { return GetTable<AccessLevel>(); } }
        /// <summary>
        /// ID_AccessLevelTimeZoneCreate takes AccessLvl_ID, ACR_ID and TimeZone_ID as short?
        /// values, so an id above 32767 cannot be passed to it even if a row in this table could
        /// hold one.
        /// </summary>
        public Table<AccessLevelTimeZone> AccessLevelTimeZones { get { return GetTable<AccessLevelTimeZone>(); } }
        /// <summary>
        /// The alias in the using block makes AccessPointStatus here the TelmeVan.Cache type. The
        /// property shares the type's name, but inside GetTable&lt;...&gt; the name is looked up as
        /// a type, so it still means the aliased class.
        /// </summary>
        public Table<AccessPointStatus> AccessPointStatus { get { return GetTable<AccessPointStatus>(); } }
        public Table<AcrControlFlag> AcrControlFlags { get { return GetTable<AcrControlFlag>(); } }
        /// <summary>
        /// A query over AlarmAcks keeps a reference to its context. Enumerating it after the
        /// context is disposed throws ObjectDisposedException, even if the query was built before
        /// disposal.
        /// </summary>
        public Table<AlarmAck> AlarmAcks { get { return GetTable<AlarmAck>(); } }
        public Table<AlarmAckCleared> AlarmAckCleareds { get { return GetTable<AlarmAckCleared>(); } }
        public Table<AlarmAckInstruction> AlarmAckInstructions { get { return GetTable<AlarmAckInstruction>(); } }
        public Table<AlarmAckNote> AlarmAckNotes { get { return GetTable<AlarmAckNote>(); } }
        public Table<AlarmAckResponse> AlarmAckResponses { get { return GetTable<AlarmAckResponse>(); } }
        /// <summary>
        /// Results from these tables are tracked for changes by default. For read-only use, setting
        /// ObjectTrackingEnabled to false before the first query skips the identity cache and
        /// tracking. After that, SubmitChanges on the context throws.
        /// </summary>
        public Table<AppState> AppStates { get { return GetTable<AppState>(); } }
        public Table<BadgeLogic> BadgeLogics { get { return GetTable<BadgeLogic>(); } }
        public Table<BadgeLogicCondition> BadgeLogicConditions { get { return GetTable<BadgeLogicCondition>(); } }
        public Table<BadgeLogicExpression> BadgeLogicExpressions { get { return GetTable<BadgeLogicExpression>(); } }
        public Table<BitmapLogic> BitmapLogics { get { return GetTable<BitmapLogic>(); } }
        public Table<BitmapLogicCondition> BitmapLogicConditions { get { return GetTable<BitmapLogicCondition>(); } }
        public Table<BitmapLogicExpression> BitmapLogicExpressions { get { return GetTable<BitmapLogicExpression>(); } }
        /// <summary>
        /// Table&lt;Card&gt; supports Where, Select and the other LINQ operators, which are
        /// translated to SQL when the query runs. A method with no SQL translation in the
        /// expression throws NotSupportedException at that point, not when the query is built.
        /// </summary>
        public Table<Card> Cards { get { return GetTable<Card>(); } }
        /// <summary>
        /// ID_AccessGroupRemoveCardAccessGroup acts on the database directly. Any CardAccessGroup
        /// objects this context already tracks stay in its identity cache after that call.
        /// </summary>
        public Table<CardAccessGroup> CardAccessGroups { get { return GetTable<CardAccessGroup>(); } }
        public Table<CardConfig> CardConfigs { get { return GetTable<CardConfig>(); } }
        public Table<CardConfigKey> CardConfigKeys { get { return GetTable<CardConfigKey>(); } }
        /// <summary>
        /// No table property filters or limits rows by itself. A query over CardDatabases with no
        /// Where reads every row of the table when it is enumerated.
        /// </summary>
        public Table<CardDatabase> CardDatabases { get { return GetTable<CardDatabase>(); } }
        public Table<CardFormat> CardFormats { get { return GetTable<CardFormat>(); } }
        public Table<CardholderGrouping> CardholderGroupings { get { return GetTable<CardholderGrouping>(); } }
        public Table<CardPercisionAccessLevel> CardPercisionAccessLevels { get { return GetTable<CardPercisionAccessLevel>(); } }
        public Table<CardTemplate> CardTemplates { get { return GetTable<CardTemplate>(); } }
        public Table<CardUserLevel> CardUserLevels { get { return GetTable<CardUserLevel>(); } }
        public Table<ChangeOfStateDoor> ChangeOfStateDoors { get { return GetTable<ChangeOfStateDoor>(); } }
        public Table<ChangeOfStateFilter> ChangeOfStateFilters { get { return GetTable<ChangeOfStateFilter>(); } }
        /// <summary>
        /// ChangeOfStateStatus and CommunicationStatus keep the type's own singular name, unlike
        /// most properties here, which add a plural ending. C# allows a member to share its type's
        /// name.
        /// </summary>
        public Table<ChangeOfStateStatus> ChangeOfStateStatus { get { return GetTable<ChangeOfStateStatus>(); } }
        public Table<CommunicationStatus> CommunicationStatus { get { return GetTable<CommunicationStatus>(); } }
        public Table<CompoundLabel> CompoundLabels { get { return GetTable<CompoundLabel>(); } }
        public Table<ConfigurationSection> ConfigurationSections { get { return GetTable<ConfigurationSection>(); } }
        /// <summary>
        /// Table&lt;T&gt; here has no Find method. A single ConfigValue is read with a LINQ
        /// operator such as Single or FirstOrDefault, which runs the query at once instead of
        /// deferring it.
        /// </summary>
        public Table<ConfigValue> ConfigValues { get { return GetTable<ConfigValue>(); } }
        public Table<ControlPoint> ControlPoints { get { return GetTable<ControlPoint>(); } }
        public Table<DataType> DataTypes { get { return GetTable<DataType>(); } }
        public Table<DayFlag> DayFlags { get { return GetTable<DayFlag>(); } }
        public Table<Default_Icon_State> Default_Icon_States { get { return GetTable<Default_Icon_State>(); } }
        public Table<DefaultFileshare> DefaultFileshares { get { return GetTable<DefaultFileshare>(); } }
        public Table<Display_State> Display_States { get { return GetTable<Display_State>(); } }
        /// <summary>
        /// ID_ElevAccessLevelDelete runs outside DeleteOnSubmit and the change tracker. An
        /// ElevAccessLevel object loaded earlier stays in memory with its old values after the
        /// procedure call.
        /// </summary>
        public Table<ElevAccessLevel> ElevAccessLevels { get { return GetTable<ElevAccessLevel>(); } }
        public Table<EscortCode> EscortCodes { get { return GetTable<EscortCode>(); } }
        public Table<FieldSeqType> FieldSeqTypes { get { return GetTable<FieldSeqType>(); } }
        public Table<Fileshare> Fileshares { get { return GetTable<Fileshare>(); } }
        public Table<FileshareExtension> FileshareExtensions { get { return GetTable<FileshareExtension>(); } }
        public Table<FileshareName> FileshareNames { get { return GetTable<FileshareName>(); } }
        public Table<FileshareNameMap> FileshareNameMaps { get { return GetTable<FileshareNameMap>(); } }
        public Table<FileshareNameSeg> FileshareNameSegs { get { return GetTable<FileshareNameSeg>(); } }
        /// <summary>
        /// GroupLayouts, GroupRules and Groups sit beside the group procedures ID_AddGroup,
        /// ID_EditGroup, ClearGroupRulesById, ID_ClearGroupLayoutsById and ID_AddGroupLayoutById. A
        /// query here after such a call reads the database again, but objects already tracked are
        /// returned with their earlier values.
        /// </summary>
        public Table<GroupLayout> GroupLayouts { get { return GetTable<GroupLayout>(); } }
        public Table<GroupRule> GroupRules { get { return GetTable<GroupRule>(); } }
        public Table<Group> Groups { get { return GetTable<Group>(); } }
        public Table<Holiday> Holidays { get { return GetTable<Holiday>(); } }
        public Table<Icon> Icons { get { return GetTable<Icon>(); } }
        public Table<Icon_State> Icon_States { get { return GetTable<Icon_State>(); } }
        public Table<ICVT_Range> ICVT_Ranges { get { return GetTable<ICVT_Range>(); } }
        public Table<InputPoint> InputPoints { get { return GetTable<InputPoint>(); } }
        public Table<LabelFormatItem> LabelFormatItems { get { return GetTable<LabelFormatItem>(); } }
        /// <summary>
        /// Languages is the mapped table. ID_LanguageLookup returns its own result class,
        /// ID_LanguageLookupResult, so its rows are not Language objects and are not merged with
        /// objects loaded here.
        /// </summary>
        public Table<Language> Languages { get { return GetTable<Language>(); } }
        public Table<Layout> Layouts { get { return GetTable<Layout>(); } }
        public Table<MonitorPoint> MonitorPoints { get { return GetTable<MonitorPoint>(); } }
        public Table<MonitorPointGroup> MonitorPointGroups { get { return GetTable<MonitorPointGroup>(); } }
        public Table<MonitorPointGroupPoint> MonitorPointGroupPoints { get { return GetTable<MonitorPointGroupPoint>(); } }
        public Table<MonitorPointGroupValue> MonitorPointGroupValues { get { return GetTable<MonitorPointGroupValue>(); } }
        public Table<NameField> NameFields { get { return GetTable<NameField>(); } }
        /// <summary>
        /// Setting Log on the context to a TextWriter shows the SQL produced for queries over
        /// tables such as OutputPoints, and for the stored procedure calls made through Run.
        /// </summary>
        public Table<OutputPoint> OutputPoints { get { return GetTable<OutputPoint>(); } }
        public Table<PercisionAccessLevel> PercisionAccessLevels { get { return GetTable<PercisionAccessLevel>(); } }
        public Table<PhotoAdjustment> PhotoAdjustments { get { return GetTable<PhotoAdjustment>(); } }
        public Table<PriorityLevel> PriorityLevels { get { return GetTable<PriorityLevel>(); } }
        public Table<Reader> Readers { get { return GetTable<Reader>(); } }
        public Table<ReaderCardDataFormatFlag> ReaderCardDataFormatFlags { get { return GetTable<ReaderCardDataFormatFlag>(); } }
        public Table<ReportDefinition> ReportDefinitions { get { return GetTable<ReportDefinition>(); } }
        public Table<ReportSetting> ReportSettings { get { return GetTable<ReportSetting>(); } }
        public Table<SCPAccessArea> SCPAccessAreas { get { return GetTable<SCPAccessArea>(); } }
        public Table<SCPActionType> SCPActionTypes { get { return GetTable<SCPActionType>(); } }
        public Table<SCPCardFormat> SCPCardFormats { get { return GetTable<SCPCardFormat>(); } }
        public Table<SCPChannel> SCPChannels { get { return GetTable<SCPChannel>(); } }
        public Table<SCPHoliday> SCPHolidays { get { return GetTable<SCPHoliday>(); } }
        public Table<SCPMemory> SCPMemories { get { return GetTable<SCPMemory>(); } }
        public Table<SCPMemoryType> SCPMemoryTypes { get { return GetTable<SCPMemoryType>(); } }
        /// <summary>
        /// SCPTimeZones and TimeZones are different entity types, so GetTable keeps a separate
        /// cached table for each.
        /// </summary>
        public Table<SCPTimeZone> SCPTimeZones { get { return GetTable<SCPTimeZone>(); } }
        public Table<SCPType> SCPTypes { get { return GetTable<SCPType>(); } }
        public Table<ServicesChannelType> ServicesChannelTypes { get { return GetTable<ServicesChannelType>(); } }
        public Table<ServicesConstructorArg> ServicesConstructorArgs { get { return GetTable<ServicesConstructorArg>(); } }
        public Table<ServicesServer> ServicesServers { get { return GetTable<ServicesServer>(); } }
        public Table<ServicesServerChannel> ServicesServerChannels { get { return GetTable<ServicesServerChannel>(); } }
        public Table<ServicesServerService> ServicesServerServices { get { return GetTable<ServicesServerService>(); } }
        public Table<ServicesSpec> ServicesSpecs { get { return GetTable<ServicesSpec>(); } }
        public Table<SIOType> SIOTypes { get { return GetTable<SIOType>(); } }
        public Table<Site> Sites { get { return GetTable<Site>(); } }
        public Table<Status_Mask> Status_Masks { get { return GetTable<Status_Mask>(); } }
        public Table<StatusReportType> StatusReportTypes { get { return GetTable<StatusReportType>(); } }
        public Table<SubType> SubTypes { get { return GetTable<SubType>(); } }
        /// <summary>
        /// SystemLevelSpecifications can be queried directly. ID_SystemLevelSpecificationRead
        /// instead takes a name and returns a single Int through its ref parameter.
        /// </summary>
        public Table<SystemLevelSpecification> SystemLevelSpecifications { get { return GetTable<SystemLevelSpecification>(); } }
        public Table<Thumbnail> Thumbnails { get { return GetTable<Thumbnail>(); } }
        /// <summary>
        /// A TimeZone type declared in TelmeVan.Premisys or TelmeVan takes precedence over
        /// System.TimeZone here, because enclosing namespaces are searched before the file's using
        /// directives.
        /// </summary>
        public Table<TimeZone> TimeZones { get { return GetTable<TimeZone>(); } }
        public Table<TimeZoneInterval> TimeZoneIntervals { get { return GetTable<TimeZoneInterval>(); } }
        public Table<Transaction_DisplayState> Transaction_DisplayStates { get { return GetTable<Transaction_DisplayState>(); } }
        public Table<TransactionTypeSource> TransactionTypeSources { get { return GetTable<TransactionTypeSource>(); } }
        public Table<TSFieldAction> TSFieldActions { get { return GetTable<TSFieldAction>(); } }
        public Table<TypeACR> TypeACRs { get { return GetTable<TypeACR>(); } }
        public Table<TypeActivate> TypeActivates { get { return GetTable<TypeActivate>(); } }
        public Table<TypeArea> TypeAreas { get { return GetTable<TypeArea>(); } }
        public Table<TypeASCII> TypeASCIIs { get { return GetTable<TypeASCII>(); } }
        public Table<TypeAsset> TypeAssets { get { return GetTable<TypeAsset>(); } }
        public Table<TypeBio1> TypeBio1s { get { return GetTable<TypeBio1>(); } }
        public Table<TypeCardBcd> TypeCardBcds { get { return GetTable<TypeCardBcd>(); } }
        public Table<TypeCardBin> TypeCardBins { get { return GetTable<TypeCardBin>(); } }
        public Table<TypeCardFull> TypeCardFulls { get { return GetTable<TypeCardFull>(); } }
        public Table<TypeCardID> TypeCardIDs { get { return GetTable<TypeCardID>(); } }
        public Table<TypeCO> TypeCOs { get { return GetTable<TypeCO>(); } }
        public Table<TypeCosDoor> TypeCosDoors { get { return GetTable<TypeCosDoor>(); } }
        public Table<TypeDefault> TypeDefaults { get { return GetTable<TypeDefault>(); } }
        public Table<TypeMPG> TypeMPGs { get { return GetTable<TypeMPG>(); } }
        public Table<TypeProcedure> TypeProcedures { get { return GetTable<TypeProcedure>(); } }
        public Table<TypeREX> TypeREXes { get { return GetTable<TypeREX>(); } }
        public Table<TypeSioComm> TypeSioComms { get { return GetTable<TypeSioComm>(); } }
        public Table<TypeSioDiag> TypeSioDiags { get { return GetTable<TypeSioDiag>(); } }
        public Table<TypeSy> TypeSies { get { return GetTable<TypeSy>(); } }
        public Table<TypeSysComm> TypeSysComms { get { return GetTable<TypeSysComm>(); } }
        public Table<TypeUseLimit> TypeUseLimits { get { return GetTable<TypeUseLimit>(); } }
        public Table<TypeUserCmnd> TypeUserCmnds { get { return GetTable<TypeUserCmnd>(); } }
        public Table<TypeUserCmndX> TypeUserCmndXes { get { return GetTable<TypeUserCmndX>(); } }
        /// <summary>
        /// Changes made by this context's stored procedures are not reflected in tracked objects of
        /// any table, UserGroups included. Calling Refresh with RefreshMode.OverwriteCurrentValues
        /// on loaded objects, or using a new context, shows the database's current values.
        /// </summary>
        public Table<UserGroup> UserGroups { get { return GetTable<UserGroup>(); } }
        public Table<UserType> UserTypes { get { return GetTable<UserType>(); } }
        public Table<UserLevel> UserLevels { get { return GetTable<UserLevel>(); } }
        public Table<AlarmAckTrigger> AlarmAckTriggers { get { return GetTable<AlarmAckTrigger>(); } }
        public Table<PhotoRecallConfig> PhotoRecallConfigs { get { return GetTable<PhotoRecallConfig>(); } }
        public Table<PhotoRecallAdditionalInfo> PhotoRecallAdditionalInfos { get { return GetTable<PhotoRecallAdditionalInfo>(); } }
        public Table<PhotoRecallHardwareFilter> PhotoRecallHardwareFilters { get { return GetTable<PhotoRecallHardwareFilter>(); } }
        public Table<PhotoRecallTransType> PhotoRecallTransTypes { get { return GetTable<PhotoRecallTransType>(); } }
        public Table<AlarmAckPriorityLevel> AlarmAckPriorityLevels { get { return GetTable<AlarmAckPriorityLevel>(); } }
        public Table<TransactionColor> TransactionColors { get { return GetTable<TransactionColor>(); } }
        public Table<TransactionCodeDescription> TransactionCodeDescriptions { get { return GetTable<TransactionCodeDescription>(); } }
        /// <summary>
        /// Declaration order in this list carries no meaning. Each property is independent and
        /// finds its table by entity type alone.
        /// </summary>
        public Table<CardHolder> CardHolders { get { return GetTable<CardHolder>(); } }
        public Table<PrintQueue> PrintQueues { get { return GetTable<PrintQueue>(); } }
        public Table<CardholderFilter> CardholderFilters { get { return GetTable<CardholderFilter>(); } }
        public Table<GroupFilterCardholder> GroupFilterCardholders { get { return GetTable<GroupFilterCardholder>(); } }
        public Table<CardDesignPrintQueue> CardDesignPrintQueues { get { return GetTable<CardDesignPrintQueue>(); } }
        public Table<Map> Maps { get { return GetTable<Map>(); } }
        /// <summary>
        /// GlobalGroupPoints is named the same as its entity type. ID_GlobalGroupChildren and
        /// ID_GlobalGroupIsGlobal take a Node_ID and NameSpace_ID pair, not a GlobalGroup object.
        /// </summary>
        public Table<GlobalGroupPoints> GlobalGroupPoints { get { return GetTable<GlobalGroupPoints>(); } }
        public Table<GlobalActionController> GlobalActionControllers { get { return GetTable<GlobalActionController>(); } }
        public Table<GlobalActionGroup> GlobalActionGroups { get { return GetTable<GlobalActionGroup>(); } }
        public Table<GlobalGroup> GlobalGroups { get { return GetTable<GlobalGroup>(); } }
        /// <summary>
        /// HardwareTemplates can be queried here. The template procedures take a NameSpace_ID
        /// together with a Node_ID, an SIOTypeFlag Int, or both, instead of a HardwareTemplate
        /// object.
        /// </summary>
        public Table<HardwareTemplate> HardwareTemplates { get { return GetTable<HardwareTemplate>(); } }
        public Table<NodeViewState> NodeViewStates { get { return GetTable<NodeViewState>(); } }
        public Table<DhcpRange> DhcpRanges { get { return GetTable<DhcpRange>(); } }
        public Table<SIOIpAssignment> SIOIpAssignments { get { return GetTable<SIOIpAssignment>(); } }
        public Table<GlobalProcedure> GlobalProcedures { get { return GetTable<GlobalProcedure>(); } }
        public Table<GlobalProcedureActionGroup> GlobalProcedureActionGroups { get { return GetTable<GlobalProcedureActionGroup>(); } }
        /// <summary>
        /// A query that joins PrintJobs and PrintQueues from this same context is sent as one SQL
        /// statement. Joining tables from two different contexts fails when the query runs.
        /// </summary>
        public Table<PrintJob> PrintJobs { get { return GetTable<PrintJob>(); } }
        public Table<NameSpace> NameSpaces { get { return GetTable<NameSpace>(); } }
        public Table<GroupFilterHardware> GroupFilterHardwares { get { return GetTable<GroupFilterHardware>(); } }
        public Table<GlobalActionGroupAction> GlobalActionGroupActions { get { return GetTable<GlobalActionGroupAction>(); } }
        /// <summary>
        /// GetTable imposes no ordering. Rows from GlobalTriggers, or any other table here, come
        /// back in whatever order SQL Server returns unless the query adds OrderBy.
        /// </summary>
        public Table<GlobalTrigger> GlobalTriggers { get { return GetTable<GlobalTrigger>(); } }
        public Table<GlobalTriggerController> GlobalTriggerControllers { get { return GetTable<GlobalTriggerController>(); } }
        public Table<ListReportSetting> ListReportSettings { get { return GetTable<ListReportSetting>(); } }
        public Table<GlobalAction> GlobalActions { get { return GetTable<GlobalAction>(); } }
        public Table<PluginDevice> PluginDevices { get { return GetTable<PluginDevice>(); } }
        public Table<PluginVariable> PluginVariables { get { return GetTable<PluginVariable>(); } }
        public Table<TimePeriod> TimePeriods { get { return GetTable<TimePeriod>(); } }
        /// <summary>
        /// The link procedures take their keys in one fixed order: link id, point namespace and
        /// node, then device namespace and node. Rows inserted here through InsertOnSubmit go
        /// through the change tracker instead.
        /// </summary>
        public Table<PluginPointDeviceLink> PluginPointDeviceLinks { get { return GetTable<PluginPointDeviceLink>(); } }
        public Table<Map_Icon> Map_Icons { get { return GetTable<Map_Icon>(); } }
        /// <summary>
        /// MercuryCommandQueues rows can be read here. ID_MercuryCommandQueueDeleteByIndex and
        /// ID_MercuryCommandQueueDeleteByController take a BigInt QueueIndex or a SmallInt SCP_ID
        /// instead of an entity.
        /// </summary>
        public Table<MercuryCommandQueue> MercuryCommandQueues { get { return GetTable<MercuryCommandQueue>(); } }
        /// <summary>
        /// Node objects come both from this table and from ID_GlobalGroupChildren, which returns
        /// ISingleResult&lt;Node&gt;. Rows from either source are materialised as the same class.
        /// </summary>
        public Table<Node> Nodes { get { return GetTable<Node>(); } }
        public Table<TransactionHeader> TransactionHeaders { get { return GetTable<TransactionHeader>(); } }
        public Table<ElevatorFloor> ElevatorFloors { get { return GetTable<ElevatorFloor>(); } }
        public Table<ElevAccessLevelTimeZone> ElevAccessLevelTimeZones { get { return GetTable<ElevAccessLevelTimeZone>(); } }
        public Table<Channel> Channels { get { return GetTable<Channel>(); } }
        public Table<DownloadLog> DownloadLogs { get { return GetTable<DownloadLog>(); } }
        /// <summary>
        /// Changes made to SecurityRisk objects reach the database only through SubmitChanges.
        /// SubmitChanges wraps all pending inserts, updates and deletes of this context in one
        /// transaction when none is already active.
        /// </summary>
        public Table<SecurityRisk> SecurityRisks { get { return GetTable<SecurityRisk>(); } }
        public Table<DashboardUserSetting> DashboardUserSettings { get { return GetTable<DashboardUserSetting>(); } }
        public Table<PointStatus> PointStatus { get { return GetTable<PointStatus>(); } }
        public Table<TxStat> TxStats { get { return GetTable<TxStat>(); } }
        public Table<TransactionCode> TransactionCodes { get { return GetTable<TransactionCode>(); } }
        public Table<TypeUserAction> TypeUserActions { get { return GetTable<TypeUserAction>(); } }
        public Table<Indicator_Icon> Indicator_Icons { get { return GetTable<Indicator_Icon>(); } }
        /// <summary>
        /// SCPs is the table for the SCP type. ID_AccessLevelCreate and
        /// ID_MercuryCommandQueueDeleteByController take an SCP_ID as short?, so an id passed to
        /// them must fit a 16-bit signed value.
        /// </summary>
        public Table<SCP> SCPs { get { return GetTable<SCP>(); } }
        public Table<CardDesign> CardDesigns { get { return GetTable<CardDesign>(); } }
        public Table<MobileField> MobileFields { get { return GetTable<MobileField>(); } }
        public Table<MobileMPStatus> MobileMPStatus { get { return GetTable<MobileMPStatus>(); } }
        public Table<MobileMPStatusRequest> MobileMPStatusRequests { get { return GetTable<MobileMPStatusRequest>(); } }
        public Table<MobileSCPStatus> MobileSCPStatus { get { return GetTable<MobileSCPStatus>(); } }
        public Table<NdeSite> NdeSites { get { return GetTable<NdeSite>(); } }
        /// <summary>
        /// The Nde tables are ordinary mappings. If a row was changed in the database after it was
        /// loaded, SubmitChanges raises ChangeConflictException for it when its columns take part
        /// in update checks.
        /// </summary>
        public Table<NdeEventSchedule> NdeEventSchedules { get { return GetTable<NdeEventSchedule>(); } }
        public Table<NdeEventScheduleLockAssociation> NdeEventScheduleLockAssociations { get { return GetTable<NdeEventScheduleLockAssociation>(); } }
        public Table<NdeAccessGroupAssignment> NdeAccessGroupAssignments { get { return GetTable<NdeAccessGroupAssignment>(); } }
        public Table<CardAcrAssignment> CardAcrAssignments { get { return GetTable<CardAcrAssignment>(); } }
        public Table<NdeSiteDetail> NdeSiteDetails { get { return GetTable<NdeSiteDetail>(); } }
        public Table<NdeGatewayAssociation> NdeGatewayAssociations { get { return GetTable<NdeGatewayAssociation>(); } }
        public Table<TypeEngage> TypeEngages { get { return GetTable<TypeEngage>(); } }
        public Table<NdeGateway> NdeGateways { get { return GetTable<NdeGateway>(); } }
        public Table<MobileDeviceRegistration> MobileDeviceRegistrations { get { return GetTable<MobileDeviceRegistration>(); } }
        public Table<TransactionSourceType> TransactionSourceTypes { get { return GetTable<TransactionSourceType>(); } }
        public Table<TransactionType> TransactionTypes { get { return GetTable<TransactionType>(); } }
        /// <summary>
        /// SIOs and SIOTypes are separate tables. ID_HardwareTemplateRead and
        /// ID_HardwareTemplateCreateUpdate take an SIOTypeFlag as a plain Int, not an SIOType
        /// object.
        /// </summary>
        public Table<SIO> SIOs { get { return GetTable<SIO>(); } }
        public Table<GweLinkDetail> GweLinkDetails { get { return GetTable<GweLinkDetail>(); } }
        public Table<NdeDbMessage> NdeDbMessages { get { return GetTable<NdeDbMessage>(); } }
        public Table<SyderoBleSecurityToken> SyderoBleSecurityTokens { get { return GetTable<SyderoBleSecurityToken>(); } }
        /// <summary>
        /// The procedures that take a user, such as ID_UserNamespacePermission and the journal
        /// procedures, accept a User_Name string sent as NVarChar(256), a Guid User_ID, or both,
        /// never a SysUser object.
        /// </summary>
        public Table<SysUser> SysUsers { get { return GetTable<SysUser>(); } }
        public Table<Building> Buildings { get { return GetTable<Building>(); } }
        public Table<BuildingMember> BuildingMembers { get { return GetTable<BuildingMember>(); } }
        public Table<ReportFilterCondition> ReportFilterConditions { get { return GetTable<ReportFilterCondition>(); } }
        public Table<ResidentSchedule> ResidentSchedules { get { return GetTable<ResidentSchedule>(); } }
        /// <summary>
        /// A Table property never caches rows. BlockedCredentials and CredentialCommands reflect
        /// the database at query time, and only the identity cache keeps objects already loaded.
        /// </summary>
        public Table<BlockedCredential> BlockedCredentials { get { return GetTable<BlockedCredential>(); } }
        public Table<CredentialCommand> CredentialCommands { get { return GetTable<CredentialCommand>(); } }
        public Table<NdeAuditMessage> NdeAuditMessages { get { return GetTable<NdeAuditMessage>(); } }
        public Table<ResidentDoorGroup> ResidentDoorGroups { get { return GetTable<ResidentDoorGroup>(); } }
        public Table<GweGatewayInformation> GweGatewayInformations { get { return GetTable<GweGatewayInformation>(); } }
        public Table<EdgeDeviceInformation> EdgeDeviceInformations { get { return GetTable<EdgeDeviceInformation>(); } }
        public Table<AccessControlReader> AccessControlReaders { get { return GetTable<AccessControlReader>(); } }
        /// <summary>
        /// If IPremisysDataContext declares a table, the class fails to compile until a matching
        /// explicit member exists in the list below.
        /// </summary>
        public Table<NdeTransaction> NdeTransactions { get { return GetTable<NdeTransaction>(); } }

        /// <summary>
        /// These are explicit interface implementations. Code holding an IPremisysDataContext sees
        /// ITable&lt;T&gt;, while code holding the class sees Table&lt;T&gt;. Both go through
        /// GetTable for the same type, so on one context they return the same cached Table and
        /// share one change tracker.
        /// </summary>
        ITable<_Client> IPremisysDataContext._Clients { get { return GetTable<_Client>(); } }
        /// <summary>
        /// Because they are explicit, these members are reachable only through the interface. The
        /// public Table properties above therefore do not clash with them even though the names are
        /// the same.
        /// </summary>
        ITable<_Lookup> IPremisysDataContext._Lookups { get { return GetTable<_Lookup>(); } }
        ITable<AccessArea> IPremisysDataContext.AccessAreas { get { return GetTable<AccessArea>(); } }
        ITable<AccessGroup> IPremisysDataContext.AccessGroups { get { return GetTable<AccessGroup>(); } }
        ITable<AccessGroupLevel> IPremisysDataContext.AccessGroupLevels { get { return GetTable<AccessGroupLevel>(); } }
        ITable<AccessLevel> IPremisysDataContext.AccessLevels { get { return GetTable<AccessLevel>(); } }
        ITable<AccessLevelTimeZone> IPremisysDataContext.AccessLevelTimeZones { get { return GetTable<AccessLevelTimeZone>(); } }
        /// <summary>
        /// This member uses the same aliased AccessPointStatus type from TelmeVan.Cache. The
        /// interface member must be declared with that same type for this to implement it.
        /// </summary>
        ITable<AccessPointStatus> IPremisysDataContext.AccessPointStatus { get { return GetTable<AccessPointStatus>(); } }
        ITable<AcrControlFlag> IPremisysDataContext.AcrControlFlags { get { return GetTable<AcrControlFlag>(); } }
        ITable<AlarmAck> IPremisysDataContext.AlarmAcks { get { return GetTable<AlarmAck>(); } }
        ITable<AlarmAckCleared> IPremisysDataContext.AlarmAckCleareds { get { return GetTable<AlarmAckCleared>(); } }
        ITable<AlarmAckInstruction> IPremisysDataContext.AlarmAckInstructions { get { return GetTable<AlarmAckInstruction>(); } }
        ITable<AlarmAckNote> IPremisysDataContext.AlarmAckNotes { get { return GetTable<AlarmAckNote>(); } }
        ITable<AlarmAckResponse> IPremisysDataContext.AlarmAckResponses { get { return GetTable<AlarmAckResponse>(); } }
        ITable<AppState> IPremisysDataContext.AppStates { get { return GetTable<AppState>(); } }
        ITable<BadgeLogic> IPremisysDataContext.BadgeLogics { get { return GetTable<BadgeLogic>(); } }
        ITable<BadgeLogicCondition> IPremisysDataContext.BadgeLogicConditions { get { return GetTable<BadgeLogicCondition>(); } }
        ITable<BadgeLogicExpression> IPremisysDataContext.BadgeLogicExpressions { get { return GetTable<BadgeLogicExpression>(); } }
        ITable<BitmapLogic> IPremisysDataContext.BitmapLogics { get { return GetTable<BitmapLogic>(); } }
        ITable<BitmapLogicCondition> IPremisysDataContext.BitmapLogicConditions { get { return GetTable<BitmapLogicCondition>(); } }
        ITable<BitmapLogicExpression> IPremisysDataContext.BitmapLogicExpressions { get { return GetTable<BitmapLogicExpression>(); } }
        /// <summary>
        /// Through ITable&lt;Card&gt; a caller can still queue changes. InsertOnSubmit, Attach and
        /// DeleteOnSubmit are part of ITable&lt;T&gt;, and they take effect only when SubmitChanges
        /// runs on the context.
        /// </summary>
        ITable<Card> IPremisysDataContext.Cards { get { return GetTable<Card>(); } }
        ITable<CardAccessGroup> IPremisysDataContext.CardAccessGroups { get { return GetTable<CardAccessGroup>(); } }
        ITable<CardConfig> IPremisysDataContext.CardConfigs { get { return GetTable<CardConfig>(); } }
        ITable<CardConfigKey> IPremisysDataContext.CardConfigKeys { get { return GetTable<CardConfigKey>(); } }
        ITable<CardDatabase> IPremisysDataContext.CardDatabases { get { return GetTable<CardDatabase>(); } }
        ITable<CardFormat> IPremisysDataContext.CardFormats { get { return GetTable<CardFormat>(); } }
        ITable<CardholderGrouping> IPremisysDataContext.CardholderGroupings { get { return GetTable<CardholderGrouping>(); } }
        ITable<CardPercisionAccessLevel> IPremisysDataContext.CardPercisionAccessLevels { get { return GetTable<CardPercisionAccessLevel>(); } }
        /// <summary>
        /// Explicit members cache nothing of their own. Each call goes through GetTable, whose
        /// per-context cache is the only state this list shares with the public one.
        /// </summary>
        ITable<CardTemplate> IPremisysDataContext.CardTemplates { get { return GetTable<CardTemplate>(); } }
        ITable<CardUserLevel> IPremisysDataContext.CardUserLevels { get { return GetTable<CardUserLevel>(); } }
        ITable<ChangeOfStateDoor> IPremisysDataContext.ChangeOfStateDoors { get { return GetTable<ChangeOfStateDoor>(); } }
        ITable<ChangeOfStateFilter> IPremisysDataContext.ChangeOfStateFilters { get { return GetTable<ChangeOfStateFilter>(); } }
        ITable<ChangeOfStateStatus> IPremisysDataContext.ChangeOfStateStatus { get { return GetTable<ChangeOfStateStatus>(); } }
        ITable<CommunicationStatus> IPremisysDataContext.CommunicationStatus { get { return GetTable<CommunicationStatus>(); } }
        ITable<CompoundLabel> IPremisysDataContext.CompoundLabels { get { return GetTable<CompoundLabel>(); } }
        ITable<ConfigurationSection> IPremisysDataContext.ConfigurationSections { get { return GetTable<ConfigurationSection>(); } }
        ITable<ConfigValue> IPremisysDataContext.ConfigValues { get { return GetTable<ConfigValue>(); } }
        ITable<ControlPoint> IPremisysDataContext.ControlPoints { get { return GetTable<ControlPoint>(); } }
        ITable<DataType> IPremisysDataContext.DataTypes { get { return GetTable<DataType>(); } }
        ITable<DayFlag> IPremisysDataContext.DayFlags { get { return GetTable<DayFlag>(); } }
        ITable<Default_Icon_State> IPremisysDataContext.Default_Icon_States { get { return GetTable<Default_Icon_State>(); } }
        ITable<DefaultFileshare> IPremisysDataContext.DefaultFileshares { get { return GetTable<DefaultFileshare>(); } }
        ITable<Display_State> IPremisysDataContext.Display_States { get { return GetTable<Display_State>(); } }
        ITable<ElevAccessLevel> IPremisysDataContext.ElevAccessLevels { get { return GetTable<ElevAccessLevel>(); } }
        ITable<EscortCode> IPremisysDataContext.EscortCodes { get { return GetTable<EscortCode>(); } }
        ITable<FieldSeqType> IPremisysDataContext.FieldSeqTypes { get { return GetTable<FieldSeqType>(); } }
        ITable<Fileshare> IPremisysDataContext.Fileshares { get { return GetTable<Fileshare>(); } }
        ITable<FileshareExtension> IPremisysDataContext.FileshareExtensions { get { return GetTable<FileshareExtension>(); } }
        ITable<FileshareName> IPremisysDataContext.FileshareNames { get { return GetTable<FileshareName>(); } }
        ITable<FileshareNameMap> IPremisysDataContext.FileshareNameMaps { get { return GetTable<FileshareNameMap>(); } }
        ITable<FileshareNameSeg> IPremisysDataContext.FileshareNameSegs { get { return GetTable<FileshareNameSeg>(); } }
        ITable<GroupLayout> IPremisysDataContext.GroupLayouts { get { return GetTable<GroupLayout>(); } }
        ITable<GroupRule> IPremisysDataContext.GroupRules { get { return GetTable<GroupRule>(); } }
        /// <summary>
        /// The interface exposes Groups as an ITable, so code written against IPremisysDataContext
        /// does not depend on DataContext itself.
        /// </summary>
        ITable<Group> IPremisysDataContext.Groups { get { return GetTable<Group>(); } }
        ITable<Holiday> IPremisysDataContext.Holidays { get { return GetTable<Holiday>(); } }
        ITable<Icon> IPremisysDataContext.Icons { get { return GetTable<Icon>(); } }
        ITable<Icon_State> IPremisysDataContext.Icon_States { get { return GetTable<Icon_State>(); } }
        ITable<ICVT_Range> IPremisysDataContext.ICVT_Ranges { get { return GetTable<ICVT_Range>(); } }
        ITable<InputPoint> IPremisysDataContext.InputPoints { get { return GetTable<InputPoint>(); } }
        ITable<LabelFormatItem> IPremisysDataContext.LabelFormatItems { get { return GetTable<LabelFormatItem>(); } }
        ITable<Language> IPremisysDataContext.Languages { get { return GetTable<Language>(); } }
        /// <summary>
        /// ID_AddGroupLayoutById takes a layout_name string, not a Layout object. Whatever that
        /// procedure changes is not reflected in Layout objects this context already tracks.
        /// </summary>
        ITable<Layout> IPremisysDataContext.Layouts { get { return GetTable<Layout>(); } }
        ITable<MonitorPoint> IPremisysDataContext.MonitorPoints { get { return GetTable<MonitorPoint>(); } }
        ITable<MonitorPointGroup> IPremisysDataContext.MonitorPointGroups { get { return GetTable<MonitorPointGroup>(); } }
        ITable<MonitorPointGroupPoint> IPremisysDataContext.MonitorPointGroupPoints { get { return GetTable<MonitorPointGroupPoint>(); } }
        ITable<MonitorPointGroupValue> IPremisysDataContext.MonitorPointGroupValues { get { return GetTable<MonitorPointGroupValue>(); } }
        ITable<NameField> IPremisysDataContext.NameFields { get { return GetTable<NameField>(); } }
        ITable<OutputPoint> IPremisysDataContext.OutputPoints { get { return GetTable<OutputPoint>(); } }
        ITable<PercisionAccessLevel> IPremisysDataContext.PercisionAccessLevels { get { return GetTable<PercisionAccessLevel>(); } }
        ITable<PhotoAdjustment> IPremisysDataContext.PhotoAdjustments { get { return GetTable<PhotoAdjustment>(); } }
        ITable<PriorityLevel> IPremisysDataContext.PriorityLevels { get { return GetTable<PriorityLevel>(); } }
        ITable<Reader> IPremisysDataContext.Readers { get { return GetTable<Reader>(); } }
        ITable<ReaderCardDataFormatFlag> IPremisysDataContext.ReaderCardDataFormatFlags { get { return GetTable<ReaderCardDataFormatFlag>(); } }
        ITable<ReportDefinition> IPremisysDataContext.ReportDefinitions { get { return GetTable<ReportDefinition>(); } }
        ITable<ReportSetting> IPremisysDataContext.ReportSettings { get { return GetTable<ReportSetting>(); } }
        ITable<SCPAccessArea> IPremisysDataContext.SCPAccessAreas { get { return GetTable<SCPAccessArea>(); } }
        ITable<SCPActionType> IPremisysDataContext.SCPActionTypes { get { return GetTable<SCPActionType>(); } }
        ITable<SCPCardFormat> IPremisysDataContext.SCPCardFormats { get { return GetTable<SCPCardFormat>(); } }
        ITable<SCPChannel> IPremisysDataContext.SCPChannels { get { return GetTable<SCPChannel>(); } }
        ITable<SCPHoliday> IPremisysDataContext.SCPHolidays { get { return GetTable<SCPHoliday>(); } }
        ITable<SCPMemory> IPremisysDataContext.SCPMemories { get { return GetTable<SCPMemory>(); } }
        ITable<SCPMemoryType> IPremisysDataContext.SCPMemoryTypes { get { return GetTable<SCPMemoryType>(); } }
        ITable<SCPTimeZone> IPremisysDataContext.SCPTimeZones { get { return GetTable<SCPTimeZone>(); } }
        ITable<SCPType> IPremisysDataContext.SCPTypes { get { return GetTable<SCPType>(); } }
        ITable<ServicesChannelType> IPremisysDataContext.ServicesChannelTypes { get { return GetTable<ServicesChannelType>(); } }
        ITable<ServicesConstructorArg> IPremisysDataContext.ServicesConstructorArgs { get { return GetTable<ServicesConstructorArg>(); } }
        ITable<ServicesServer> IPremisysDataContext.ServicesServers { get { return GetTable<ServicesServer>(); } }
        ITable<ServicesServerChannel> IPremisysDataContext.ServicesServerChannels { get { return GetTable<ServicesServerChannel>(); } }
        ITable<ServicesServerService> IPremisysDataContext.ServicesServerServices { get { return GetTable<ServicesServerService>(); } }
        ITable<ServicesSpec> IPremisysDataContext.ServicesSpecs { get { return GetTable<ServicesSpec>(); } }
        ITable<SIOType> IPremisysDataContext.SIOTypes { get { return GetTable<SIOType>(); } }
        ITable<Site> IPremisysDataContext.Sites { get { return GetTable<Site>(); } }
        ITable<Status_Mask> IPremisysDataContext.Status_Masks { get { return GetTable<Status_Mask>(); } }
        ITable<StatusReportType> IPremisysDataContext.StatusReportTypes { get { return GetTable<StatusReportType>(); } }
        ITable<SubType> IPremisysDataContext.SubTypes { get { return GetTable<SubType>(); } }
        ITable<SystemLevelSpecification> IPremisysDataContext.SystemLevelSpecifications { get { return GetTable<SystemLevelSpecification>(); } }
        ITable<Thumbnail> IPremisysDataContext.Thumbnails { get { return GetTable<Thumbnail>(); } }
        /// <summary>
        /// TimeZone here resolves by the same namespace rule as in the public property above, so
        /// both members refer to the same type.
        /// </summary>
        ITable<TimeZone> IPremisysDataContext.TimeZones { get { return GetTable<TimeZone>(); } }
        ITable<TimeZoneInterval> IPremisysDataContext.TimeZoneIntervals { get { return GetTable<TimeZoneInterval>(); } }
        ITable<Transaction_DisplayState> IPremisysDataContext.Transaction_DisplayStates { get { return GetTable<Transaction_DisplayState>(); } }
        ITable<TransactionTypeSource> IPremisysDataContext.TransactionTypeSources { get { return GetTable<TransactionTypeSource>(); } }
        ITable<TSFieldAction> IPremisysDataContext.TSFieldActions { get { return GetTable<TSFieldAction>(); } }
        ITable<TypeACR> IPremisysDataContext.TypeACRs { get { return GetTable<TypeACR>(); } }
        ITable<TypeActivate> IPremisysDataContext.TypeActivates { get { return GetTable<TypeActivate>(); } }
        ITable<TypeArea> IPremisysDataContext.TypeAreas { get { return GetTable<TypeArea>(); } }
        ITable<TypeASCII> IPremisysDataContext.TypeASCIIs { get { return GetTable<TypeASCII>(); } }
        ITable<TypeAsset> IPremisysDataContext.TypeAssets { get { return GetTable<TypeAsset>(); } }
        ITable<TypeBio1> IPremisysDataContext.TypeBio1s { get { return GetTable<TypeBio1>(); } }
        ITable<TypeCardBcd> IPremisysDataContext.TypeCardBcds { get { return GetTable<TypeCardBcd>(); } }
        ITable<TypeCardBin> IPremisysDataContext.TypeCardBins { get { return GetTable<TypeCardBin>(); } }
        ITable<TypeCardFull> IPremisysDataContext.TypeCardFulls { get { return GetTable<TypeCardFull>(); } }
        ITable<TypeCardID> IPremisysDataContext.TypeCardIDs { get { return GetTable<TypeCardID>(); } }
        ITable<TypeCO> IPremisysDataContext.TypeCOs { get { return GetTable<TypeCO>(); } }
        ITable<TypeCosDoor> IPremisysDataContext.TypeCosDoors { get { return GetTable<TypeCosDoor>(); } }
        ITable<TypeDefault> IPremisysDataContext.TypeDefaults { get { return GetTable<TypeDefault>(); } }
        ITable<TypeMPG> IPremisysDataContext.TypeMPGs { get { return GetTable<TypeMPG>(); } }
        ITable<TypeProcedure> IPremisysDataContext.TypeProcedures { get { return GetTable<TypeProcedure>(); } }
        ITable<TypeREX> IPremisysDataContext.TypeREXes { get { return GetTable<TypeREX>(); } }
        ITable<TypeSioComm> IPremisysDataContext.TypeSioComms { get { return GetTable<TypeSioComm>(); } }
        ITable<TypeSioDiag> IPremisysDataContext.TypeSioDiags { get { return GetTable<TypeSioDiag>(); } }
        ITable<TypeSy> IPremisysDataContext.TypeSies { get { return GetTable<TypeSy>(); } }
        ITable<TypeSysComm> IPremisysDataContext.TypeSysComms { get { return GetTable<TypeSysComm>(); } }
        ITable<TypeUseLimit> IPremisysDataContext.TypeUseLimits { get { return GetTable<TypeUseLimit>(); } }
        ITable<TypeUserCmnd> IPremisysDataContext.TypeUserCmnds { get { return GetTable<TypeUserCmnd>(); } }
        ITable<TypeUserCmndX> IPremisysDataContext.TypeUserCmndXes { get { return GetTable<TypeUserCmndX>(); } }
        ITable<UserGroup> IPremisysDataContext.UserGroups { get { return GetTable<UserGroup>(); } }
        ITable<UserType> IPremisysDataContext.UserTypes { get { return GetTable<UserType>(); } }
        ITable<UserLevel> IPremisysDataContext.UserLevels { get { return GetTable<UserLevel>(); } }
        ITable<AlarmAckTrigger> IPremisysDataContext.AlarmAckTriggers { get { return GetTable<AlarmAckTrigger>(); } }
        ITable<PhotoRecallConfig> IPremisysDataContext.PhotoRecallConfigs { get { return GetTable<PhotoRecallConfig>(); } }
        ITable<PhotoRecallAdditionalInfo> IPremisysDataContext.PhotoRecallAdditionalInfos { get { return GetTable<PhotoRecallAdditionalInfo>(); } }
        ITable<PhotoRecallHardwareFilter> IPremisysDataContext.PhotoRecallHardwareFilters { get { return GetTable<PhotoRecallHardwareFilter>(); } }
        ITable<PhotoRecallTransType> IPremisysDataContext.PhotoRecallTransTypes { get { return GetTable<PhotoRecallTransType>(); } }
        ITable<AlarmAckPriorityLevel> IPremisysDataContext.AlarmAckPriorityLevels { get { return GetTable<AlarmAckPriorityLevel>(); } }
        ITable<TransactionColor> IPremisysDataContext.TransactionColors { get { return GetTable<TransactionColor>(); } }
        ITable<TransactionCodeDescription> IPremisysDataContext.TransactionCodeDescriptions { get { return GetTable<TransactionCodeDescription>(); } }
        /// <summary>
        /// CardHolders through the interface is the same Table&lt;CardHolder&gt; as the public
        /// property. An object inserted through either one is written by the same SubmitChanges.
        /// </summary>
        ITable<CardHolder> IPremisysDataContext.CardHolders { get { return GetTable<CardHolder>(); } }
        ITable<PrintQueue> IPremisysDataContext.PrintQueues { get { return GetTable<PrintQueue>(); } }
        ITable<CardholderFilter> IPremisysDataContext.CardholderFilters { get { return GetTable<CardholderFilter>(); } }
        ITable<GroupFilterCardholder> IPremisysDataContext.GroupFilterCardholders { get { return GetTable<GroupFilterCardholder>(); } }
        ITable<CardDesignPrintQueue> IPremisysDataContext.CardDesignPrintQueues { get { return GetTable<CardDesignPrintQueue>(); } }
        ITable<Map> IPremisysDataContext.Maps { get { return GetTable<Map>(); } }
        ITable<GlobalGroupPoints> IPremisysDataContext.GlobalGroupPoints { get { return GetTable<GlobalGroupPoints>(); } }
        ITable<GlobalActionController> IPremisysDataContext.GlobalActionControllers { get { return GetTable<GlobalActionController>(); } }
        ITable<GlobalActionGroup> IPremisysDataContext.GlobalActionGroups { get { return GetTable<GlobalActionGroup>(); } }
        ITable<GlobalGroup> IPremisysDataContext.GlobalGroups { get { return GetTable<GlobalGroup>(); } }
        ITable<HardwareTemplate> IPremisysDataContext.HardwareTemplates { get { return GetTable<HardwareTemplate>(); } }
        ITable<NodeViewState> IPremisysDataContext.NodeViewStates { get { return GetTable<NodeViewState>(); } }
        ITable<DhcpRange> IPremisysDataContext.DhcpRanges { get { return GetTable<DhcpRange>(); } }
        ITable<SIOIpAssignment> IPremisysDataContext.SIOIpAssignments { get { return GetTable<SIOIpAssignment>(); } }
        ITable<GlobalProcedure> IPremisysDataContext.GlobalProcedures { get { return GetTable<GlobalProcedure>(); } }
        ITable<GlobalProcedureActionGroup> IPremisysDataContext.GlobalProcedureActionGroups { get { return GetTable<GlobalProcedureActionGroup>(); } }
        ITable<PrintJob> IPremisysDataContext.PrintJobs { get { return GetTable<PrintJob>(); } }
        ITable<NameSpace> IPremisysDataContext.NameSpaces { get { return GetTable<NameSpace>(); } }
        ITable<GroupFilterHardware> IPremisysDataContext.GroupFilterHardwares { get { return GetTable<GroupFilterHardware>(); } }
        ITable<GlobalActionGroupAction> IPremisysDataContext.GlobalActionGroupActions { get { return GetTable<GlobalActionGroupAction>(); } }
        ITable<GlobalTrigger> IPremisysDataContext.GlobalTriggers { get { return GetTable<GlobalTrigger>(); } }
        ITable<GlobalTriggerController> IPremisysDataContext.GlobalTriggerControllers { get { return GetTable<GlobalTriggerController>(); } }
        ITable<ListReportSetting> IPremisysDataContext.ListReportSettings { get { return GetTable<ListReportSetting>(); } }
        ITable<GlobalAction> IPremisysDataContext.GlobalActions { get { return GetTable<GlobalAction>(); } }
        /// <summary>
        /// The link procedures name a plugin device by PluginDeviceNamespace_Id and
        /// PluginDeviceNode_Id, two SmallInt values, and never take a PluginDevice object.
        /// </summary>
        ITable<PluginDevice> IPremisysDataContext.PluginDevices { get { return GetTable<PluginDevice>(); } }
        ITable<PluginVariable> IPremisysDataContext.PluginVariables { get { return GetTable<PluginVariable>(); } }
        ITable<TimePeriod> IPremisysDataContext.TimePeriods { get { return GetTable<TimePeriod>(); } }
        ITable<PluginPointDeviceLink> IPremisysDataContext.PluginPointDeviceLinks { get { return GetTable<PluginPointDeviceLink>(); } }
        ITable<Map_Icon> IPremisysDataContext.Map_Icons { get { return GetTable<Map_Icon>(); } }
        /// <summary>
        /// Calling a queue procedure and then querying MercuryCommandQueues in the same context
        /// returns only rows still in the database. Objects a caller already holds are not removed
        /// from memory.
        /// </summary>
        ITable<MercuryCommandQueue> IPremisysDataContext.MercuryCommandQueues { get { return GetTable<MercuryCommandQueue>(); } }
        ITable<Node> IPremisysDataContext.Nodes { get { return GetTable<Node>(); } }
        ITable<TransactionHeader> IPremisysDataContext.TransactionHeaders { get { return GetTable<TransactionHeader>(); } }
        ITable<ElevatorFloor> IPremisysDataContext.ElevatorFloors { get { return GetTable<ElevatorFloor>(); } }
        ITable<ElevAccessLevelTimeZone> IPremisysDataContext.ElevAccessLevelTimeZones { get { return GetTable<ElevAccessLevelTimeZone>(); } }
        ITable<Channel> IPremisysDataContext.Channels { get { return GetTable<Channel>(); } }
        ITable<DownloadLog> IPremisysDataContext.DownloadLogs { get { return GetTable<DownloadLog>(); } }
        ITable<SecurityRisk> IPremisysDataContext.SecurityRisks { get { return GetTable<SecurityRisk>(); } }
        ITable<DashboardUserSetting> IPremisysDataContext.DashboardUserSettings { get { return GetTable<DashboardUserSetting>(); } }
        /// <summary>
        /// Explicit members cannot carry access modifiers and are never virtual. A class deriving
        /// from this one cannot override them; it can only re-implement the interface.
        /// </summary>
        ITable<PointStatus> IPremisysDataContext.PointStatus { get { return GetTable<PointStatus>(); } }
        ITable<TxStat> IPremisysDataContext.TxStats { get { return GetTable<TxStat>(); } }
        ITable<TransactionCode> IPremisysDataContext.TransactionCodes { get { return GetTable<TransactionCode>(); } }
        ITable<TypeUserAction> IPremisysDataContext.TypeUserActions { get { return GetTable<TypeUserAction>(); } }
        ITable<Indicator_Icon> IPremisysDataContext.Indicator_Icons { get { return GetTable<Indicator_Icon>(); } }
        /// <summary>
        /// ITable&lt;SCP&gt; is queryable like the public Table&lt;SCP&gt;. Queries built on it are
        /// still translated to SQL and deferred until enumerated.
        /// </summary>
        ITable<SCP> IPremisysDataContext.SCPs { get { return GetTable<SCP>(); } }
        ITable<CardDesign> IPremisysDataContext.CardDesigns { get { return GetTable<CardDesign>(); } }
        ITable<MobileField> IPremisysDataContext.MobileFields { get { return GetTable<MobileField>(); } }
        ITable<MobileMPStatus> IPremisysDataContext.MobileMPStatus { get { return GetTable<MobileMPStatus>(); } }
        ITable<MobileMPStatusRequest> IPremisysDataContext.MobileMPStatusRequests { get { return GetTable<MobileMPStatusRequest>(); } }
        ITable<MobileSCPStatus> IPremisysDataContext.MobileSCPStatus { get { return GetTable<MobileSCPStatus>(); } }
        /// <summary>
        /// NdeSites, NdeSiteDetails and the other Nde members are separate interface members, each
        /// backed by its own cached Table in a context.
        /// </summary>
        ITable<NdeSite> IPremisysDataContext.NdeSites { get { return GetTable<NdeSite>(); } }
        ITable<NdeEventSchedule> IPremisysDataContext.NdeEventSchedules { get { return GetTable<NdeEventSchedule>(); } }
        ITable<NdeEventScheduleLockAssociation> IPremisysDataContext.NdeEventScheduleLockAssociations { get { return GetTable<NdeEventScheduleLockAssociation>(); } }
        ITable<NdeAccessGroupAssignment> IPremisysDataContext.NdeAccessGroupAssignments { get { return GetTable<NdeAccessGroupAssignment>(); } }
        ITable<CardAcrAssignment> IPremisysDataContext.CardAcrAssignments { get { return GetTable<CardAcrAssignment>(); } }
        ITable<NdeSiteDetail> IPremisysDataContext.NdeSiteDetails { get { return GetTable<NdeSiteDetail>(); } }
        ITable<NdeGatewayAssociation> IPremisysDataContext.NdeGatewayAssociations { get { return GetTable<NdeGatewayAssociation>(); } }
        ITable<TypeEngage> IPremisysDataContext.TypeEngages { get { return GetTable<TypeEngage>(); } }
        ITable<NdeGateway> IPremisysDataContext.NdeGateways { get { return GetTable<NdeGateway>(); } }
        ITable<MobileDeviceRegistration> IPremisysDataContext.MobileDeviceRegistrations { get { return GetTable<MobileDeviceRegistration>(); } }
        ITable<TransactionSourceType> IPremisysDataContext.TransactionSourceTypes { get { return GetTable<TransactionSourceType>(); } }
        ITable<TransactionType> IPremisysDataContext.TransactionTypes { get { return GetTable<TransactionType>(); } }
        ITable<SIO> IPremisysDataContext.SIOs { get { return GetTable<SIO>(); } }
        ITable<GweLinkDetail> IPremisysDataContext.GweLinkDetails { get { return GetTable<GweLinkDetail>(); } }
        ITable<NdeDbMessage> IPremisysDataContext.NdeDbMessages { get { return GetTable<NdeDbMessage>(); } }
        ITable<SyderoBleSecurityToken> IPremisysDataContext.SyderoBleSecurityTokens { get { return GetTable<SyderoBleSecurityToken>(); } }
        /// <summary>
        /// Like every member in this list, SysUsers runs no query itself; it only returns the
        /// table.
        /// </summary>
        ITable<SysUser> IPremisysDataContext.SysUsers { get { return GetTable<SysUser>(); } }
        ITable<Building> IPremisysDataContext.Buildings { get { return GetTable<Building>(); } }
        ITable<BuildingMember> IPremisysDataContext.BuildingMembers { get { return GetTable<BuildingMember>(); } }
        ITable<ReportFilterCondition> IPremisysDataContext.ReportFilterConditions { get { return GetTable<ReportFilterCondition>(); } }
        ITable<ResidentSchedule> IPremisysDataContext.ResidentSchedules { get { return GetTable<ResidentSchedule>(); } }
        ITable<BlockedCredential> IPremisysDataContext.BlockedCredentials { get { return GetTable<BlockedCredential>(); } }
        ITable<CredentialCommand> IPremisysDataContext.CredentialCommands { get { return GetTable<CredentialCommand>(); } }
        /// <summary>
        /// A query over NdeAuditMessages runs only when enumerated, so building it does not open
        /// the connection.
        /// </summary>
        ITable<NdeAuditMessage> IPremisysDataContext.NdeAuditMessages { get { return GetTable<NdeAuditMessage>(); } }
        ITable<ResidentDoorGroup> IPremisysDataContext.ResidentDoorGroups { get { return GetTable<ResidentDoorGroup>(); } }
        ITable<GweGatewayInformation> IPremisysDataContext.GweGatewayInformations { get { return GetTable<GweGatewayInformation>(); } }
        ITable<EdgeDeviceInformation> IPremisysDataContext.EdgeDeviceInformations { get { return GetTable<EdgeDeviceInformation>(); } }
        ITable<AccessControlReader> IPremisysDataContext.AccessControlReaders { get { return GetTable<AccessControlReader>(); } }
        /// <summary>
        /// Each explicit member here has a public twin above with the same name and entity type, so
        /// adding a table usually means adding both.
        /// </summary>
        ITable<NdeTransaction> IPremisysDataContext.NdeTransactions { get { return GetTable<NdeTransaction>(); } }

        /// <summary>
        /// This method gives generic access to any entity type through IMockDataContext. It returns
        /// the same cached table as the named properties, so GetTable&lt;Card&gt;() and Cards are
        /// one object on a given context. An unmapped type throws InvalidOperationException. The
        /// explicit method takes its type constraints from the interface declaration, which must
        /// allow GetTable's class constraint.
        /// </summary>
        ITable<TEntity> IMockDataContext.GetTable<TEntity>() { return GetTable<TEntity>(); }
    }
}
