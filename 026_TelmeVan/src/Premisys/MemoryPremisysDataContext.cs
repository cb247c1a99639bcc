/*
 * Implements IPremisysDataContext entirely in memory. Every table property and both GetTable
 * overloads go through one dictionary that maps an entity type to a MemoryTable of that type, so
 * each entity type gets exactly one table per context instance. A table is created only when it is
 * first asked for, whether through a property, GetTable<TEntity> or GetTable(Type), and it starts
 * empty. SubmitChanges later walks only the tables created so far and forwards the call to each
 * one, so pending work stays inside the individual tables until then. Mapping exposes a metadata
 * model built from the attributes on the IPremisysDataContext interface, and Dispose releases
 * nothing.
 */
using AccessPointStatus = TelmeVan.Cache.AccessPointStatus;
using System;
using System.Collections.Generic;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    /// <summary>
    /// Each instance owns its own table dictionary, so two contexts hold separate, independent data
    /// for the same entity type. Only the mapping source further down is static and shared by all
    /// instances.
    /// </summary>
    public class MemoryPremisysDataContext : IPremisysDataContext
    {
        /// <summary>
        /// Cache of tables keyed by the entity's CLR type. The values are MemoryTable&lt;T&gt;
        /// instances stored as the non-generic ITable so that tables of every entity type fit in
        /// one dictionary. Entries are only ever added, never removed or replaced, so the table
        /// handed out for a type stays the one this context uses for its whole life. Dictionary is
        /// not safe for concurrent writes, so callers that may create tables from several threads
        /// at once must synchronize access themselves.
        /// </summary>
        Dictionary<Type, ITable> _tables = new Dictionary<Type, ITable>();

        /// <summary>
        /// Every property below follows the same pattern: it calls GetTable&lt;T&gt;(), so the
        /// first read creates and caches an empty table and each later read returns that same
        /// instance. Reading a property therefore also adds an entry that SubmitChanges will visit,
        /// even if no rows are ever inserted.
        /// </summary>
        public ITable<_Client> _Clients { get { return GetTable<_Client>(); } }
        public ITable<_Lookup> _Lookups { get { return GetTable<_Lookup>(); } }
        public ITable<AccessArea> AccessAreas { get { return GetTable<AccessArea>(); } }
        public ITable<AccessGroup> AccessGroups { get { return GetTable<AccessGroup>(); } }
        public ITable<AccessGroupLevel> AccessGroupLevels { get { return GetTable<AccessGroupLevel>(); } }
        public ITable<AccessLevel> AccessLevels { get { return GetTable<AccessLevel>(); } }
        public ITable<AccessLevelTimeZone> AccessLevelTimeZones { get { return GetTable<AccessLevelTimeZone>(); } }
        /// <summary>
        /// The alias on the first using line makes AccessPointStatus name
        /// TelmeVan.Cache.AccessPointStatus here. A type of that name declared in TelmeVan.Premisys
        /// or TelmeVan would be found before the alias, because enclosing namespaces are searched
        /// first, so adding such a type silently changes what this table holds.
        /// </summary>
        public ITable<AccessPointStatus> AccessPointStatus { get { return GetTable<AccessPointStatus>(); } }
        public ITable<AcrControlFlag> AcrControlFlags { get { return GetTable<AcrControlFlag>(); } }
        public ITable<AlarmAck> AlarmAcks { get { return GetTable<AlarmAck>(); } }
        public ITable<AlarmAckCleared> AlarmAckCleareds { get { return GetTable<AlarmAckCleared>(); } }
        public ITable<AlarmAckInstruction> AlarmAckInstructions { get { return GetTable<AlarmAckInstruction>(); } }
        public ITable<AlarmAckNote> AlarmAckNotes { get { return GetTable<AlarmAckNote>(); } }
        public ITable<AlarmAckResponse> AlarmAckResponses { get { return GetTable<AlarmAckResponse>(); } }
        public ITable<AppState> AppStates { get { return GetTable<AppState>(); } }
        public ITable<BadgeLogic> BadgeLogics { get { return GetTable<BadgeLogic>(); } }
        public ITable<BadgeLogicCondition> BadgeLogicConditions { get { return GetTable<BadgeLogicCondition>(); } }
        public ITable<BadgeLogicExpression> BadgeLogicExpressions { get { return GetTable<BadgeLogicExpression>(); } }
        public ITable<BitmapLogic> BitmapLogics { get { return GetTable<BitmapLogic>(); } }
        public ITable<BitmapLogicCondition> BitmapLogicConditions { get { return GetTable<BitmapLogicCondition>(); } }
        public ITable<BitmapLogicExpression> BitmapLogicExpressions { get { return GetTable<BitmapLogicExpression>(); } }
        public ITable<Card> Cards { get { return GetTable<Card>(); } }
        public ITable<CardAccessGroup> CardAccessGroups { get { return GetTable<CardAccessGroup>(); } }
        public ITable<CardConfig> CardConfigs { get { return GetTable<CardConfig>(); } }
        public ITable<CardConfigKey> CardConfigKeys { get { return GetTable<CardConfigKey>(); } }
        public ITable<CardDatabase> CardDatabases { get { return GetTable<CardDatabase>(); } }
        public ITable<CardFormat> CardFormats { get { return GetTable<CardFormat>(); } }
        public ITable<CardholderGrouping> CardholderGroupings { get { return GetTable<CardholderGrouping>(); } }
        public ITable<CardPercisionAccessLevel> CardPercisionAccessLevels { get { return GetTable<CardPercisionAccessLevel>(); } }
        public ITable<CardTemplate> CardTemplates { get { return GetTable<CardTemplate>(); } }
        public ITable<CardUserLevel> CardUserLevels { get { return GetTable<CardUserLevel>(); } }
        public ITable<ChangeOfStateDoor> ChangeOfStateDoors { get { return GetTable<ChangeOfStateDoor>(); } }
        public ITable<ChangeOfStateFilter> ChangeOfStateFilters { get { return GetTable<ChangeOfStateFilter>(); } }
        /// <summary>
        /// The property shares its name with its element type, but inside the type argument C#
        /// looks only for types, so ITable&lt;ChangeOfStateStatus&gt; still names the entity type.
        /// The same holds for CommunicationStatus, GlobalGroupPoints, PointStatus, MobileMPStatus
        /// and MobileSCPStatus further down.
        /// </summary>
        public ITable<ChangeOfStateStatus> ChangeOfStateStatus { get { return GetTable<ChangeOfStateStatus>(); } }
        public ITable<CommunicationStatus> CommunicationStatus { get { return GetTable<CommunicationStatus>(); } }
        public ITable<CompoundLabel> CompoundLabels { get { return GetTable<CompoundLabel>(); } }
        public ITable<ConfigurationSection> ConfigurationSections { get { return GetTable<ConfigurationSection>(); } }
        public ITable<ConfigValue> ConfigValues { get { return GetTable<ConfigValue>(); } }
        public ITable<ControlPoint> ControlPoints { get { return GetTable<ControlPoint>(); } }
        public ITable<DataType> DataTypes { get { return GetTable<DataType>(); } }
        public ITable<DayFlag> DayFlags { get { return GetTable<DayFlag>(); } }
        public ITable<Default_Icon_State> Default_Icon_States { get { return GetTable<Default_Icon_State>(); } }
        public ITable<DefaultFileshare> DefaultFileshares { get { return GetTable<DefaultFileshare>(); } }
        public ITable<Display_State> Display_States { get { return GetTable<Display_State>(); } }
        public ITable<ElevAccessLevel> ElevAccessLevels { get { return GetTable<ElevAccessLevel>(); } }
        public ITable<EscortCode> EscortCodes { get { return GetTable<EscortCode>(); } }
        public ITable<FieldSeqType> FieldSeqTypes { get { return GetTable<FieldSeqType>(); } }
        public ITable<Fileshare> Fileshares { get { return GetTable<Fileshare>(); } }
        public ITable<FileshareExtension> FileshareExtensions { get { return GetTable<FileshareExtension>(); } }
        public ITable<FileshareName> FileshareNames { get { return GetTable<FileshareName>(); } }
        public ITable<FileshareNameMap> FileshareNameMaps { get { return GetTable<FileshareNameMap>(); } }
        public ITable<FileshareNameSeg> FileshareNameSegs { get { return GetTable<FileshareNameSeg>(); } }
        public ITable<GroupLayout> GroupLayouts { get { return GetTable<GroupLayout>(); } }
        public ITable<GroupRule> GroupRules { get { return GetTable<GroupRule>(); } }
        public ITable<Group> Groups { get { return GetTable<Group>(); } }
        public ITable<Holiday> Holidays { get { return GetTable<Holiday>(); } }
        public ITable<Icon> Icons { get { return GetTable<Icon>(); } }
        public ITable<Icon_State> Icon_States { get { return GetTable<Icon_State>(); } }
        public ITable<ICVT_Range> ICVT_Ranges { get { return GetTable<ICVT_Range>(); } }
        public ITable<InputPoint> InputPoints { get { return GetTable<InputPoint>(); } }
        public ITable<LabelFormatItem> LabelFormatItems { get { return GetTable<LabelFormatItem>(); } }
        public ITable<Language> Languages { get { return GetTable<Language>(); } }
        public ITable<Layout> Layouts { get { return GetTable<Layout>(); } }
        public ITable<MonitorPoint> MonitorPoints { get { return GetTable<MonitorPoint>(); } }
        public ITable<MonitorPointGroup> MonitorPointGroups { get { return GetTable<MonitorPointGroup>(); } }
        public ITable<MonitorPointGroupPoint> MonitorPointGroupPoints { get { return GetTable<MonitorPointGroupPoint>(); } }
        public ITable<MonitorPointGroupValue> MonitorPointGroupValues { get { return GetTable<MonitorPointGroupValue>(); } }
        public ITable<NameField> NameFields { get { return GetTable<NameField>(); } }
        public ITable<OutputPoint> OutputPoints { get { return GetTable<OutputPoint>(); } }
        public ITable<PercisionAccessLevel> PercisionAccessLevels { get { return GetTable<PercisionAccessLevel>(); } }
        public ITable<PhotoAdjustment> PhotoAdjustments { get { return GetTable<PhotoAdjustment>(); } }
        public ITable<PriorityLevel> PriorityLevels { get { return GetTable<PriorityLevel>(); } }
        public ITable<Reader> Readers { get { return GetTable<Reader>(); } }
        public ITable<ReaderCardDataFormatFlag> ReaderCardDataFormatFlags { get { return GetTable<ReaderCardDataFormatFlag>(); } }
        public ITable<ReportDefinition> ReportDefinitions { get { return GetTable<ReportDefinition>(); } }
        public ITable<ReportSetting> ReportSettings { get { return GetTable<ReportSetting>(); } }
        public ITable<SCPAccessArea> SCPAccessAreas { get { return GetTable<SCPAccessArea>(); } }
        public ITable<SCPActionType> SCPActionTypes { get { return GetTable<SCPActionType>(); } }
        public ITable<SCPCardFormat> SCPCardFormats { get { return GetTable<SCPCardFormat>(); } }
        public ITable<SCPChannel> SCPChannels { get { return GetTable<SCPChannel>(); } }
        public ITable<SCPHoliday> SCPHolidays { get { return GetTable<SCPHoliday>(); } }
        public ITable<SCPMemory> SCPMemories { get { return GetTable<SCPMemory>(); } }
        public ITable<SCPMemoryType> SCPMemoryTypes { get { return GetTable<SCPMemoryType>(); } }
        public ITable<SCPTimeZone> SCPTimeZones { get { return GetTable<SCPTimeZone>(); } }
        public ITable<SCPType> SCPTypes { get { return GetTable<SCPType>(); } }
        public ITable<ServicesChannelType> ServicesChannelTypes { get { return GetTable<ServicesChannelType>(); } }
        public ITable<ServicesConstructorArg> ServicesConstructorArgs { get { return GetTable<ServicesConstructorArg>(); } }
        public ITable<ServicesServer> ServicesServers { get { return GetTable<ServicesServer>(); } }
        public ITable<ServicesServerChannel> ServicesServerChannels { get { return GetTable<ServicesServerChannel>(); } }
        public ITable<ServicesServerService> ServicesServerServices { get { return GetTable<ServicesServerService>(); } }
        public ITable<ServicesSpec> ServicesSpecs { get { return GetTable<ServicesSpec>(); } }
        public ITable<SIOType> SIOTypes { get { return GetTable<SIOType>(); } }
        public ITable<Site> Sites { get { return GetTable<Site>(); } }
        public ITable<Status_Mask> Status_Masks { get { return GetTable<Status_Mask>(); } }
        public ITable<StatusReportType> StatusReportTypes { get { return GetTable<StatusReportType>(); } }
        public ITable<SubType> SubTypes { get { return GetTable<SubType>(); } }
        public ITable<SystemLevelSpecification> SystemLevelSpecifications { get { return GetTable<SystemLevelSpecification>(); } }
        public ITable<Thumbnail> Thumbnails { get { return GetTable<Thumbnail>(); } }
        /// <summary>
        /// A TimeZone type declared in TelmeVan.Premisys takes precedence over System.TimeZone from
        /// the using directive, because the enclosing namespace is searched first. Moving this
        /// class to another namespace can change which type this names.
        /// </summary>
        public ITable<TimeZone> TimeZones { get { return GetTable<TimeZone>(); } }
        public ITable<TimeZoneInterval> TimeZoneIntervals { get { return GetTable<TimeZoneInterval>(); } }
        public ITable<Transaction_DisplayState> Transaction_DisplayStates { get { return GetTable<Transaction_DisplayState>(); } }
        public ITable<TransactionTypeSource> TransactionTypeSources { get { return GetTable<TransactionTypeSource>(); } }
        public ITable<TSFieldAction> TSFieldActions { get { return GetTable<TSFieldAction>(); } }
        public ITable<TypeACR> TypeACRs { get { return GetTable<TypeACR>(); } }
        public ITable<TypeActivate> TypeActivates { get { return GetTable<TypeActivate>(); } }
        public ITable<TypeArea> TypeAreas { get { return GetTable<TypeArea>(); } }
        public ITable<TypeASCII> TypeASCIIs { get { return GetTable<TypeASCII>(); } }
        public ITable<TypeAsset> TypeAssets { get { return GetTable<TypeAsset>(); } }
        public ITable<TypeBio1> TypeBio1s { get { return GetTable<TypeBio1>(); } }
        public ITable<TypeCardBcd> TypeCardBcds { get { return GetTable<TypeCardBcd>(); } }
        public ITable<TypeCardBin> TypeCardBins { get { return GetTable<TypeCardBin>(); } }
        public ITable<TypeCardFull> TypeCardFulls { get { return GetTable<TypeCardFull>(); } }
        public ITable<TypeCardID> TypeCardIDs { get { return GetTable<TypeCardID>(); } }
        public ITable<TypeCO> TypeCOs { get { return GetTable<TypeCO>(); } }
        public ITable<TypeCosDoor> TypeCosDoors { get { return GetTable<TypeCosDoor>(); } }
        public ITable<TypeDefault> TypeDefaults { get { return GetTable<TypeDefault>(); } }
        public ITable<TypeMPG> TypeMPGs { get { return GetTable<TypeMPG>(); } }
        public ITable<TypeProcedure> TypeProcedures { get { return GetTable<TypeProcedure>(); } }
        public ITable<TypeREX> TypeREXes { get { return GetTable<TypeREX>(); } }
        public ITable<TypeSioComm> TypeSioComms { get { return GetTable<TypeSioComm>(); } }
        public ITable<TypeSioDiag> TypeSioDiags { get { return GetTable<TypeSioDiag>(); } }
        public ITable<TypeSy> TypeSies { get { return GetTable<TypeSy>(); } }
        public ITable<TypeSysComm> TypeSysComms { get { return GetTable<TypeSysComm>(); } }
        public ITable<TypeUseLimit> TypeUseLimits { get { return GetTable<TypeUseLimit>(); } }
        public ITable<TypeUserCmnd> TypeUserCmnds { get { return GetTable<TypeUserCmnd>(); } }
        public ITable<TypeUserCmndX> TypeUserCmndXes { get { return GetTable<TypeUserCmndX>(); } }
        public ITable<UserGroup> UserGroups { get { return GetTable<UserGroup>(); } }
        public ITable<UserType> UserTypes { get { return GetTable<UserType>(); } }
        public ITable<UserLevel> UserLevels { get { return GetTable<UserLevel>(); } }
        public ITable<AlarmAckTrigger> AlarmAckTriggers { get { return GetTable<AlarmAckTrigger>(); } }
        public ITable<PhotoRecallConfig> PhotoRecallConfigs { get { return GetTable<PhotoRecallConfig>(); } }
        public ITable<PhotoRecallAdditionalInfo> PhotoRecallAdditionalInfos { get { return GetTable<PhotoRecallAdditionalInfo>(); } }
        public ITable<PhotoRecallHardwareFilter> PhotoRecallHardwareFilters { get { return GetTable<PhotoRecallHardwareFilter>(); } }
        public ITable<PhotoRecallTransType> PhotoRecallTransTypes { get { return GetTable<PhotoRecallTransType>(); } }
        public ITable<AlarmAckPriorityLevel> AlarmAckPriorityLevels { get { return GetTable<AlarmAckPriorityLevel>(); } }
        public ITable<TransactionColor> TransactionColors { get { return GetTable<TransactionColor>(); } }
        public ITable<TransactionCodeDescription> TransactionCodeDescriptions { get { return GetTable<TransactionCodeDescription>(); } }
        public ITable<CardHolder> CardHolders { get { return GetTable<CardHolder>(); } }
        public ITable<PrintQueue> PrintQueues { get { return GetTable<PrintQueue>(); } }
        public ITable<CardholderFilter> CardholderFilters { get { return GetTable<CardholderFilter>(); } }
        public ITable<GroupFilterCardholder> GroupFilterCardholders { get { return GetTable<GroupFilterCardholder>(); } }
        public ITable<CardDesignPrintQueue> CardDesignPrintQueues { get { return GetTable<CardDesignPrintQueue>(); } }
        public ITable<Map> Maps { get { return GetTable<Map>(); } }
        public ITable<GlobalGroupPoints> GlobalGroupPoints { get { return GetTable<GlobalGroupPoints>(); } }
        public ITable<GlobalActionController> GlobalActionControllers { get { return GetTable<GlobalActionController>(); } }
        public ITable<GlobalActionGroup> GlobalActionGroups { get { return GetTable<GlobalActionGroup>(); } }
        public ITable<GlobalGroup> GlobalGroups { get { return GetTable<GlobalGroup>(); } }
        public ITable<HardwareTemplate> HardwareTemplates { get { return GetTable<HardwareTemplate>(); } }
        public ITable<NodeViewState> NodeViewStates { get { return GetTable<NodeViewState>(); } }
        public ITable<DhcpRange> DhcpRanges { get { return GetTable<DhcpRange>(); } }
        public ITable<SIOIpAssignment> SIOIpAssignments { get { return GetTable<SIOIpAssignment>(); } }
        public ITable<GlobalProcedure> GlobalProcedures { get { return GetTable<GlobalProcedure>(); } }
        public ITable<GlobalProcedureActionGroup> GlobalProcedureActionGroups { get { return GetTable<GlobalProcedureActionGroup>(); } }
        public ITable<PrintJob> PrintJobs { get { return GetTable<PrintJob>(); } }
        public ITable<NameSpace> NameSpaces { get { return GetTable<NameSpace>(); } }
        public ITable<GroupFilterHardware> GroupFilterHardwares { get { return GetTable<GroupFilterHardware>(); } }
        public ITable<GlobalActionGroupAction> GlobalActionGroupActions { get { return GetTable<GlobalActionGroupAction>(); } }
        public ITable<GlobalTrigger> GlobalTriggers { get { return GetTable<GlobalTrigger>(); } }
        public ITable<GlobalTriggerController> GlobalTriggerControllers { get { return GetTable<GlobalTriggerController>(); } }
        public ITable<ListReportSetting> ListReportSettings { get { return GetTable<ListReportSetting>(); } }
        public ITable<GlobalAction> GlobalActions { get { return GetTable<GlobalAction>(); } }
        public ITable<PluginDevice> PluginDevices { get { return GetTable<PluginDevice>(); } }
        public ITable<PluginVariable> PluginVariables { get { return GetTable<PluginVariable>(); } }
        public ITable<TimePeriod> TimePeriods { get { return GetTable<TimePeriod>(); } }
        public ITable<PluginPointDeviceLink> PluginPointDeviceLinks { get { return GetTable<PluginPointDeviceLink>(); } }
        public ITable<Map_Icon> Map_Icons { get { return GetTable<Map_Icon>(); } }
        public ITable<MercuryCommandQueue> MercuryCommandQueues { get { return GetTable<MercuryCommandQueue>(); } }
        public ITable<Node> Nodes { get { return GetTable<Node>(); } }
        public ITable<TransactionHeader> TransactionHeaders { get { return GetTable<TransactionHeader>(); } }
        public ITable<ElevatorFloor> ElevatorFloors { get { return GetTable<ElevatorFloor>(); } }
        public ITable<ElevAccessLevelTimeZone> ElevAccessLevelTimeZones { get { return GetTable<ElevAccessLevelTimeZone>(); } }
        public ITable<Channel> Channels { get { return GetTable<Channel>(); } }
        public ITable<DownloadLog> DownloadLogs { get { return GetTable<DownloadLog>(); } }
        public ITable<SecurityRisk> SecurityRisks { get { return GetTable<SecurityRisk>(); } }
        public ITable<DashboardUserSetting> DashboardUserSettings { get { return GetTable<DashboardUserSetting>(); } }
        public ITable<PointStatus> PointStatus { get { return GetTable<PointStatus>(); } }
        public ITable<TxStat> TxStats { get { return GetTable<TxStat>(); } }
        public ITable<TransactionCode> TransactionCodes { get { return GetTable<TransactionCode>(); } }
        public ITable<TypeUserAction> TypeUserActions { get { return GetTable<TypeUserAction>(); } }
        public ITable<Indicator_Icon> Indicator_Icons { get { return GetTable<Indicator_Icon>(); } }
        public ITable<SCP> SCPs { get { return GetTable<SCP>(); } }
        public ITable<CardDesign> CardDesigns { get { return GetTable<CardDesign>(); } }
        public ITable<MobileField> MobileFields { get { return GetTable<MobileField>(); } }
        public ITable<MobileMPStatus> MobileMPStatus { get { return GetTable<MobileMPStatus>(); } }
        public ITable<MobileMPStatusRequest> MobileMPStatusRequests { get { return GetTable<MobileMPStatusRequest>(); } }
        public ITable<MobileSCPStatus> MobileSCPStatus { get { return GetTable<MobileSCPStatus>(); } }
        public ITable<NdeSite> NdeSites { get { return GetTable<NdeSite>(); } }
        public ITable<NdeEventSchedule> NdeEventSchedules { get { return GetTable<NdeEventSchedule>(); } }
        public ITable<NdeEventScheduleLockAssociation> NdeEventScheduleLockAssociations { get { return GetTable<NdeEventScheduleLockAssociation>(); } }
        public ITable<NdeAccessGroupAssignment> NdeAccessGroupAssignments { get { return GetTable<NdeAccessGroupAssignment>(); } }
        public ITable<CardAcrAssignment> CardAcrAssignments { get { return GetTable<CardAcrAssignment>(); } }
        public ITable<NdeSiteDetail> NdeSiteDetails { get { return GetTable<NdeSiteDetail>(); } }
        public ITable<NdeGatewayAssociation> NdeGatewayAssociations { get { return GetTable<NdeGatewayAssociation>(); } }
        public ITable<TypeEngage> TypeEngages { get { return GetTable<TypeEngage>(); } }
        public ITable<NdeGateway> NdeGateways { get { return GetTable<NdeGateway>(); } }
        public ITable<MobileDeviceRegistration> MobileDeviceRegistrations { get { return GetTable<MobileDeviceRegistration>(); } }
        public ITable<TransactionSourceType> TransactionSourceTypes { get { return GetTable<TransactionSourceType>(); } }
        public ITable<TransactionType> TransactionTypes { get { return GetTable<TransactionType>(); } }
        public ITable<SIO> SIOs { get { return GetTable<SIO>(); } }
        public ITable<GweLinkDetail> GweLinkDetails { get { return GetTable<GweLinkDetail>(); } }
        public ITable<NdeDbMessage> NdeDbMessages { get { return GetTable<NdeDbMessage>(); } }
        public ITable<SyderoBleSecurityToken> SyderoBleSecurityTokens { get { return GetTable<SyderoBleSecurityToken>(); } }
        public ITable<SysUser> SysUsers { get { return GetTable<SysUser>(); } }
        public ITable<Building> Buildings { get { return GetTable<Building>(); } }
        public ITable<BuildingMember> BuildingMembers { get { return GetTable<BuildingMember>(); } }
        public ITable<ReportFilterCondition> ReportFilterConditions { get { return GetTable<ReportFilterCondition>(); } }
        public ITable<ResidentSchedule> ResidentSchedules { get { return GetTable<ResidentSchedule>(); } }
        public ITable<BlockedCredential> BlockedCredentials { get { return GetTable<BlockedCredential>(); } }
        public ITable<CredentialCommand> CredentialCommands { get { return GetTable<CredentialCommand>(); } }
        public ITable<NdeAuditMessage> NdeAuditMessages { get { return GetTable<NdeAuditMessage>(); } }
        public ITable<ResidentDoorGroup> ResidentDoorGroups { get { return GetTable<ResidentDoorGroup>(); } }
        public ITable<GweGatewayInformation> GweGatewayInformations { get { return GetTable<GweGatewayInformation>(); } }
        public ITable<EdgeDeviceInformation> EdgeDeviceInformations { get { return GetTable<EdgeDeviceInformation>(); } }
        public ITable<AccessControlReader> AccessControlReaders { get { return GetTable<AccessControlReader>(); } }
        /// <summary>
        /// Adding another entity type to this context needs only one more property of this shape.
        /// No registration step exists, because GetTable&lt;T&gt; builds the table the first time
        /// it is requested.
        /// </summary>
        public ITable<NdeTransaction> NdeTransactions { get { return GetTable<NdeTransaction>(); } }

        /// <summary>
        /// Non-generic overload for callers that know the entity type only at run time. It uses the
        /// same dictionary as GetTable&lt;TEntity&gt;, so both overloads always return the same
        /// table object for a given type, whichever of them created it.
        /// </summary>
        public ITable GetTable(Type type)
        {
            ITable t;
            // On a hit the cached table is returned as is. On a miss the Add below cannot collide
            // with an existing key, because the lookup just failed and nothing else in this class
            // writes the dictionary in between.
            if (!_tables.TryGetValue(type, out t))
            {
                var tableType = typeof(MemoryTable<>).MakeGenericType(type);
                t = Activator.CreateInstance(tableType, this) as ITable;
                _tables.Add(type, t);
            }
            return t;
        }
        /// <summary>
        /// The class constraint limits entities to reference types. The first call for a given
        /// TEntity creates and caches its table, and every later call, including
        /// GetTable(typeof(TEntity)), returns that same instance.
        /// </summary>
        public ITable<TEntity> GetTable<TEntity>() where TEntity : class
        {
            var key = typeof(TEntity);
            ITable o;
            if (!_tables.TryGetValue(key, out o))
            {
                o = new MemoryTable<TEntity>(this);
                _tables.Add(key, o);
            }
            // The as cast returns null instead of throwing when the cached object does not
            // implement ITable<TEntity>. Callers therefore receive a typed view of the one shared
            // table rather than a copy, and rows added through it are visible through every other
            // path.
            return o as ITable<TEntity>;
        }
        /// <summary>
        /// Commits each table's pending changes by delegating to it. If no table has been requested
        /// yet, the dictionary is empty and the call does nothing.
        /// </summary>
        public void SubmitChanges() 
        {
            // Only tables already created are visited. Each one must implement IMockTable, because
            // the cast throws InvalidCastException otherwise. Dictionary enumeration order is not
            // defined by contract, so no ordering between tables should be relied on when they
            // commit. If a table's SubmitChanges requested a table that did not exist yet, the
            // dictionary would change during this loop and enumeration would throw.
            foreach (ITable t in _tables.Values)
            {
                ((IMockTable)t).SubmitChanges();
            }
        }
        /// <summary>
        /// Static, so one AttributeMappingSource serves every context instance, and all Mapping
        /// reads go through the same source object.
        /// </summary>
        private static MappingSource mappingSource = new AttributeMappingSource();
        /// <summary>
        /// Lets code that inspects LINQ to SQL metadata work against this in-memory context without
        /// a database connection.
        /// </summary>
        public MetaModel Mapping
        {
            // Builds the model from the mapping attributes on the IPremisysDataContext interface
            // type rather than on this class. Any attributes added to MemoryPremisysDataContext
            // itself therefore never reach this model. The model is requested from the shared
            // source on every read of the property.
            get { return mappingSource.GetModel(typeof(IPremisysDataContext)); }
        }

        #region IDisposable Members

        /// <summary>
        /// Follows the standard dispose pattern: the call forwards to Dispose(true) and then
        /// suppresses finalization. That way a subclass that adds a finalizer will not run it again
        /// after an explicit Dispose.
        /// </summary>
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Empty here, so disposing neither clears _tables nor makes the context unusable; the
        /// in-memory data stays reachable through this instance afterwards. Subclasses override
        /// this to release their own resources, and disposing is true when the call comes from
        /// Dispose().
        /// </summary>
        protected virtual void Dispose(bool disposing) { }

        #endregion
    }
}
