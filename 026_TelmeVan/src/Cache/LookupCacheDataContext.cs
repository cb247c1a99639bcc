/*
 * Gives typed access to the PremiSys database: a Table<T> property for each lookup table and two
 * methods that call stored procedures. Table and column mappings are read from attributes on the
 * entity classes through a single shared AttributeMappingSource, unless a caller passes its own. A
 * caller creates a context, queries the table properties, or calls ID_StatusIconRead_4xx or
 * ID_AcrControlFlagLookup. Each of those methods locates its procedure through the attributes on
 * its own declaration.
 */
using TelmeVan.Premisys;
using System.Data;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Reflection;
using TelmeVan.Properties;

namespace TelmeVan.Cache {
    [global::System.Data.Linq.Mapping.DatabaseAttribute(Name="PremiSys")]
	public class LookupCacheDataContext : global::System.Data.Linq.DataContext
	{
		/// <summary>
		/// Static, so every context built without an explicit mapping source shares one instance.
		/// The model it derives from the entity attributes can then be reused instead of rebuilt
		/// for each context.
		/// </summary>
		private static global::System.Data.Linq.Mapping.MappingSource mappingSource = new AttributeMappingSource();

        /// <summary>
        /// Takes its connection string from the PremiSysConnectionString application setting.
        /// Changing that setting changes which database every parameterless context uses.
        /// </summary>
        public LookupCacheDataContext() : 
                base(Properties.Settings.Default.PremiSysConnectionString, mappingSource)
		{
		}
		/// <summary>
		/// Uses a caller-given connection string with the shared attribute mapping.
		/// </summary>
		public LookupCacheDataContext(string connection) : 
				base(connection, mappingSource)
		{
		}
		/// <summary>
		/// Runs over a connection object the caller already holds, still with the shared mapping.
		/// </summary>
		public LookupCacheDataContext(global::System.Data.IDbConnection connection) : 
				base(connection, mappingSource)
		{
		}
		/// <summary>
		/// The mapping source parameter hides the static field, so the caller's mapping is used
		/// instead of the shared one.
		/// </summary>
		public LookupCacheDataContext(string connection, global::System.Data.Linq.Mapping.MappingSource mappingSource) : 
				base(connection, mappingSource)
		{
		}
		public LookupCacheDataContext(global::System.Data.IDbConnection connection, global::System.Data.Linq.Mapping.MappingSource mappingSource) : 
				base(connection, mappingSource)
		{
		}
		/// <summary>
		/// GetTable returns a queryable table. No SQL runs until a query over it is enumerated. The
		/// property shares its type's name, which C# allows.
		/// </summary>
		public global::System.Data.Linq.Table<AccessPointStatus> AccessPointStatus
		{
			get
			{
				return this.GetTable<AccessPointStatus>();
			}
		}
		
		public global::System.Data.Linq.Table<AlarmAckCleared> AlarmAckCleareds
		{
			get
			{
				return this.GetTable<AlarmAckCleared>();
			}
		}
		
		public global::System.Data.Linq.Table<ChangeOfStateDoor> ChangeOfStateDoors
		{
			get
			{
				return this.GetTable<ChangeOfStateDoor>();
			}
		}
		
		public global::System.Data.Linq.Table<ChangeOfStateFilter> ChangeOfStateFilters
		{
			get
			{
				return this.GetTable<ChangeOfStateFilter>();
			}
		}
		
		public global::System.Data.Linq.Table<ChangeOfStateStatus> ChangeOfStateStatus
		{
			get
			{
				return this.GetTable<ChangeOfStateStatus>();
			}
		}
		
		public global::System.Data.Linq.Table<CommunicationStatus> CommunicationStatus
		{
			get
			{
				return this.GetTable<CommunicationStatus>();
			}
		}
		
		public global::System.Data.Linq.Table<ConfigurationSection> ConfigurationSections
		{
			get
			{
				return this.GetTable<ConfigurationSection>();
			}
		}
		
		public global::System.Data.Linq.Table<DataType> DataTypes
		{
			get
			{
				return this.GetTable<DataType>();
			}
		}
		
		public global::System.Data.Linq.Table<DayFlag> DayFlags
		{
			get
			{
				return this.GetTable<DayFlag>();
			}
		}
		
		public global::System.Data.Linq.Table<Default_Icon_State> Default_Icon_States
		{
			get
			{
				return this.GetTable<Default_Icon_State>();
			}
		}
		
		public global::System.Data.Linq.Table<DefaultFileshare> DefaultFileshares
		{
			get
			{
				return this.GetTable<DefaultFileshare>();
			}
		}
		
		public global::System.Data.Linq.Table<Display_State> Display_States
		{
			get
			{
				return this.GetTable<Display_State>();
			}
		}
		
		public global::System.Data.Linq.Table<EscortCode> EscortCodes
		{
			get
			{
				return this.GetTable<EscortCode>();
			}
		}
		
		public global::System.Data.Linq.Table<Language> Languages
		{
			get
			{
				return this.GetTable<Language>();
			}
		}
		
		public global::System.Data.Linq.Table<MonitorPointGroupValue> MonitorPointGroupValues
		{
			get
			{
				return this.GetTable<MonitorPointGroupValue>();
			}
		}
		
		public global::System.Data.Linq.Table<NameSpace> NameSpaces
		{
			get
			{
				return this.GetTable<NameSpace>();
			}
		}
		
		public global::System.Data.Linq.Table<PriorityLevel> PriorityLevels
		{
			get
			{
				return this.GetTable<PriorityLevel>();
			}
		}
		
		public global::System.Data.Linq.Table<ReaderCardDataFormatFlag> ReaderCardDataFormatFlags
		{
			get
			{
				return this.GetTable<ReaderCardDataFormatFlag>();
			}
		}
		
		public global::System.Data.Linq.Table<SCPActionType> SCPActionTypes
		{
			get
			{
				return this.GetTable<SCPActionType>();
			}
		}
		
		public global::System.Data.Linq.Table<SCPChannel> SCPChannels
		{
			get
			{
				return this.GetTable<SCPChannel>();
			}
		}
		
		public global::System.Data.Linq.Table<SCPMemory> SCPMemories
		{
			get
			{
				return this.GetTable<SCPMemory>();
			}
		}
		
		public global::System.Data.Linq.Table<SCPMemoryType> SCPMemoryTypes
		{
			get
			{
				return this.GetTable<SCPMemoryType>();
			}
		}
		
		public global::System.Data.Linq.Table<SCPType> SCPTypes
		{
			get
			{
				return this.GetTable<SCPType>();
			}
		}
		
		public global::System.Data.Linq.Table<ServicesChannelType> ServicesChannelTypes
		{
			get
			{
				return this.GetTable<ServicesChannelType>();
			}
		}
		
		public global::System.Data.Linq.Table<ServicesConstructorArg> ServicesConstructorArgs
		{
			get
			{
				return this.GetTable<ServicesConstructorArg>();
			}
		}
		
		public global::System.Data.Linq.Table<ServicesServer> ServicesServers
		{
			get
			{
				return this.GetTable<ServicesServer>();
			}
		}
		
		public global::System.Data.Linq.Table<ServicesServerChannel> ServicesServerChannels
		{
			get
			{
				return this.GetTable<ServicesServerChannel>();
			}
		}
		
		public global::System.Data.Linq.Table<ServicesServerService> ServicesServerServices
		{
			get
			{
				return this.GetTable<ServicesServerService>();
			}
		}
		
		public global::System.Data.Linq.Table<ServicesSpec> ServicesSpecs
		{
			get
			{
				return this.GetTable<ServicesSpec>();
			}
		}
		
		public global::System.Data.Linq.Table<SIOType> SIOTypes
		{
			get
			{
				return this.GetTable<SIOType>();
			}
		}
		
		public global::System.Data.Linq.Table<Status_Mask> Status_Masks
		{
			get
			{
				return this.GetTable<Status_Mask>();
			}
		}
		
		public global::System.Data.Linq.Table<StatusReportDisplayState> StatusReportDisplayStates
		{
			get
			{
				return this.GetTable<StatusReportDisplayState>();
			}
		}
		
		public global::System.Data.Linq.Table<StatusReportType> StatusReportTypes
		{
			get
			{
				return this.GetTable<StatusReportType>();
			}
		}
		
		public global::System.Data.Linq.Table<SubType> SubTypes
		{
			get
			{
				return this.GetTable<SubType>();
			}
		}
		
		public global::System.Data.Linq.Table<SystemLevelSpecification> SystemLevelSpecifications
		{
			get
			{
				return this.GetTable<SystemLevelSpecification>();
			}
		}
		
		public global::System.Data.Linq.Table<Transaction_DisplayState> Transaction_DisplayStates
		{
			get
			{
				return this.GetTable<Transaction_DisplayState>();
			}
		}
		
		public global::System.Data.Linq.Table<TransactionCode> TransactionCodes
		{
			get
			{
				return this.GetTable<TransactionCode>();
			}
		}
		
		public global::System.Data.Linq.Table<TransactionSourceType> TransactionSourceTypes
		{
			get
			{
				return this.GetTable<TransactionSourceType>();
			}
		}
		
		public global::System.Data.Linq.Table<TransactionType> TransactionTypes
		{
			get
			{
				return this.GetTable<TransactionType>();
			}
		}
		
		public global::System.Data.Linq.Table<TransactionTypeSource> TransactionTypeSources
		{
			get
			{
				return this.GetTable<TransactionTypeSource>();
			}
		}
		
		public global::System.Data.Linq.Table<UserType> UserTypes
		{
			get
			{
				return this.GetTable<UserType>();
			}
		}
		
		/// <summary>
		/// Rows come back as AcrControlFlag objects, whose ToString returns Name. This makes them
		/// usable directly as display items.
		/// </summary>
		public global::System.Data.Linq.Table<AcrControlFlag> AcrControlFlags
		{
			get
			{
				return this.GetTable<AcrControlFlag>();
			}
		}
		
		/// <summary>
		/// The method maps to the stored procedure dbo.ID_StatusIconRead_4xx. The
		/// ParameterAttribute names and types must match the procedure's parameters, because the
		/// call is built from these attributes.
		/// </summary>
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_StatusIconRead_4xx")]
		public int ID_StatusIconRead_4xx([global::System.Data.Linq.Mapping.ParameterAttribute(Name="StatusReportType_ID", DbType="SmallInt")] short? statusReportType_ID, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="CodeDeterminedStatus", DbType="SmallInt")] short? codeDeterminedStatus, [global::System.Data.Linq.Mapping.ParameterAttribute(Name="StatusIconId", DbType="SmallInt")] ref short? statusIconId)
		{
			// GetCurrentMethod supplies this method's own MethodInfo, and ExecuteMethodCall reads
			// its attributes from it. The arguments must follow the declared parameter order.
			// statusIconId's current value is sent as input for the in/out parameter.
			global::System.Data.Linq.IExecuteResult result = this.ExecuteMethodCall(
                    this, 
                    (global::System.Reflection.MethodInfo)(MethodBase.GetCurrentMethod()),
                    statusReportType_ID, 
                    codeDeterminedStatus, 
                    statusIconId
            );

			// Index 2 is zero-based and points at the third parameter, statusIconId. Reordering
			// the parameters requires changing this index. The procedure's output overwrites the
			// caller's ref variable.
			statusIconId = ((short?)(result.GetParameterValue(2)));
		    // The procedure's return value is handed back as an int, separate from the icon id
		    // written through the ref parameter.
		    return ((int)(result.ReturnValue));
        }
		
		/// <summary>
		/// The method calls dbo.ID_AcrControlFlagLookup with no arguments and returns its rows as
		/// ID_AcrControlFlagLookupResult objects.
		/// </summary>
		[global::System.Data.Linq.Mapping.FunctionAttribute(Name="dbo.ID_AcrControlFlagLookup")]
		public global::System.Data.Linq.ISingleResult<ID_AcrControlFlagLookupResult> ID_AcrControlFlagLookup()
		{
			global::System.Data.Linq.IExecuteResult result = this.ExecuteMethodCall(
                this, 
                (global::System.Reflection.MethodInfo)(MethodBase.GetCurrentMethod()));

            // An ISingleResult can be enumerated only once. Callers that need the rows more than
            // once should copy them into a list first.
            return ((global::System.Data.Linq.ISingleResult<ID_AcrControlFlagLookupResult>)(result.ReturnValue));
		}
	}
}
