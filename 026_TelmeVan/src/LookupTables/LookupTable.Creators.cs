// The part of LookupTable that fills its caches: each list is read from the table of the same
// name in the lookup database (Settings.LookupDBConnStr) when it is first read for a culture, one
// entry a row, built through the entry type's constructor.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Reflection;

namespace TelmeVan.LookupTables
{
    public static partial class LookupTable
    {
        /// <summary>
        /// Runs once, before LookupTable is first used, and sets every cache. Each cache is given
        /// only a delegate, so no database is read here. The entry type chosen decides which
        /// columns a row supplies, through its constructor parameters.
        /// </summary>
        static LookupTable()
        {
            AccessAreaModeCache = Lookup<IDNameDescriptionLookupTable>("AccessAreaMode");
            AltReaderConfigurationCache = Lookup<IDNameDescriptionLookupTable>("AltReaderConfiguration");
            AntipassbackModeCache = Lookup<IDNameDescriptionLookupTable>("AntipassbackMode");
            BaudRateCache = Lookup<IDNameDescriptionLookupTable>("BaudRate");
            CardFormatFunctionCache = Lookup<IDNameDescriptionLookupTable>("CardFormatFunction");
            CardIDSizeCache = Lookup<IDDescriptionLookupTable>("CardIDSize");
            CommTypeCache = Lookup<IDNameDescriptionLookupTable>("CommType");
            DstLocationCache = Lookup<IDNameDescriptionLookupTable>("DstLocation");
            DateTypeCache = Lookup<IDDescriptionLookupTable>("DateType");
            IssueCodeCache = Lookup<IDDescriptionLookupTable>("IssueCode");
            KeypadModeCache = Lookup<IDNameDescriptionLookupTable>("KeypadMode");
            LedColorCache = Lookup<IDNameDescriptionLookupTable>("LedColor");
            LedDriveModeCache = Lookup<IDNameDescriptionLookupTable>("LedDriveMode");
            ReaderTypeCache = Lookup<IDNameDescriptionLookupTable>("ReaderType");
            OsdpBaudRateCache = Lookup<IDNameDescriptionLookupTable>("OsdpBaudRate");
            OsdpAddressCache = Lookup<IDNameDescriptionLookupTable>("OsdpAddress");
            LogFunctionCodeCache = Lookup<IDNameDescriptionLookupTable>("LogFunctionCode");
            MonitorPointModeCache = Lookup<IDNameDescriptionLookupTable>("MonitorPointMode");
            RelayModeCache = Lookup<IDNameDescriptionLookupTable>("RelayMode");
            PinDuressModeCache = Lookup<IDDescriptionLookupTable>("PinDuressMode");
            PluginVariablesCache = Lookup<PluginVariablesTable>("PluginVariables");
            RtsModeCache = Lookup<IDNameDescriptionLookupTable>("RtsMode");
            SCPActionTypeCache = Lookup<SCPActionTypeTable>("SCPActionType");
            SCPChannelCache = Lookup<SCPChannelTable>("SCPChannel");
            StrikeModeCache = Lookup<IDNameDescriptionLookupTable>("StrikeMode");
            SubTypeCache = Lookup<SubTypeTable>("SubType");
            SysRoleCache = Lookup<SysRoleTable>("SysRole");
            SysRoleCategoryCache = Lookup<IDNameLookupTable>("SysRoleCategory");
            SystemLevelSpecificationCache = Lookup<SystemLevelSpecificationTable>("SystemLevelSpecification");
            TaskMenuCache = Lookup<TaskMenuTable>("TaskMenu");
            TimeZoneModeCache = Lookup<IDNameDescriptionLookupTable>("TimeZoneMode");
            ToneSequenceCache = Lookup<IDNameDescriptionLookupTable>("ToneSequence");
            TimeZoneStatusCache = Lookup<IDDescriptionLookupTable>("TimeZoneStatus");
            TransactionSourceTypeCache = Lookup<TransactionSourceTypeTable>("TransactionSourceType");
            TransactionTypeCache = Lookup<TransactionTypeTable>("TransactionType");
            TSActionCache = Lookup<IDNameDescriptionLookupTable>("TSAction");
            ReaderConfigurationCache = Lookup<IDNameDescriptionLookupTable>("ReaderConfiguration");
            TimeFormatCache = Lookup<IDNameDescriptionLookupTable>("TimeFormat");
            AcrModesCache = Lookup<IDNameDescriptionLookupTable>("AcrModes");
            ExtFeatureTypesCache = Lookup<IDNameDescriptionLookupTable>("ExtFeatureTypes");
            BuildingModesCache = Lookup<IDNameDescriptionLookupTable>("BuildingModes");
            EngageOnlineActionsCache = Lookup<IDNameDescriptionLookupTable>("EngageOnlineActions");
            LedModesCache = Lookup<IDNameDescriptionLookupTable>("LedModes");
            SeqModeCache = Lookup<IDNameDescriptionLookupTable>("SeqMode");
            ServicesSpecCache = Lookup<ServicesSpecTable>("ServicesSpec");
            AcrLedStateCache = Lookup<IDNameDescriptionLookupTable>("AcrLedState");
            // This cache's name does not match its table: SIOTypeTableCache reads the table
            // SIOType.
            SIOTypeTableCache = Lookup<SIOTypeTable>("SIOType");
            SLSConfigurationCache = Lookup<IDNameDescriptionLookupTable>("SLSConfiguration");
            StatusReportTypeCache = Lookup<StatusReportTypeTable>("StatusReportType");
            StorageModeCache = Lookup<IDNameDescriptionLookupTable>("StorageMode");
            AdbcFlagCache = Lookup<IDNameDescriptionLookupTable>("AdbcFlag");
            AccessPointStatusCache = Lookup<IDDescriptionLookupTable>("AccessPointStatus");
            // The cache name is plural but the table is singular: AcrControlFlag.
            AcrControlFlagsCache = Lookup<AcrControlFlagLookUpTable>("AcrControlFlag");
            AreaSetCommandCache = Lookup<IDNameDescriptionLookupTable>("AreaSetCommand");
            AreaStatusFlagCache = Lookup<IDDescriptionLookupTable>("AreaStatusFlag");
            CommunicationStatusCache = Lookup<IDDescriptionLookupTable>("CommunicationStatus");
            ControlPointCommandCache = Lookup<IDNameDescriptionLookupTable>("ControlPointCommand");
            DataTypeCache = Lookup<DataTypeTable>("DataType");
            DayFlagCache = Lookup<IDNameDescriptionLookupTable>("DayFlag");
            EscortCodeCache = Lookup<IDNameDescriptionLookupTable>("EscortCode");
            MonitorPointGroupCommandCache = Lookup<IDNameDescriptionLookupTable>("MonitorPointGroupCommand");
            TimeZoneCommandCache = Lookup<IDNameDescriptionLookupTable>("TimeZoneCommand");
            AlarmAckPriorityFlagCache = Lookup<IDNameDescriptionLookupTable>("AlarmAckPriorityFlag");
            AlarmAckClearedCache = Lookup<IDNameDescriptionLookupTable>("AlarmAckCleared");
            ChangeOfStateFilterCache = Lookup<IDDescriptionLookupTable>("ChangeOfStateFilter");
            ChangeOfStateStatusCache = Lookup<IDDescriptionLookupTable>("ChangeOfStateStatus");
            // The table name has a Lookup suffix that the cache name lacks:
            // ChangeOfStateDoorLookup.
            ChangeOfStateDoorCache = Lookup<ChangeOfStateDoorTable>("ChangeOfStateDoorLookup");
            DisplayStateCache = Lookup<IDNameDescriptionLookupTable>("DisplayState");
            FirmwareAdvisoryStatusCache = Lookup<IDDescriptionLookupTable>("FirmwareAdvisoryStatus");
            MonitorPointGroupValueCache = Lookup<IDNameDescriptionLookupTable>("MonitorPointGroupValue");
            MT2ControlFlagCache = Lookup<IDNameDescriptionLookupTable>("MT2ControlFlag");
            OffLineStatusCache = Lookup<IDDescriptionLookupTable>("OffLineStatus");
            PrintJobActionCache = Lookup<IDNameDescriptionLookupTable>("PrintJobAction");
            ProductCache = Lookup<IDNameDescriptionLookupTable>("Product");
            ReaderCardDataFormatFlagCache = Lookup<IDNameDescriptionLookupTable>("ReaderCardDataFormatFlag");
            SCPTypeCache = Lookup<SCPTypeTable>("SCPType");
            WiegandControlFlagCache = Lookup<IDNameDescriptionLookupTable>("WiegandControlFlag");
            UserTypeCache = Lookup<IDNameDescriptionLookupTable>("UserType");
            ConfigurationSectionsCache = Lookup<ConfigSectionsTable>("ConfigurationSections");
            InputScannerConversionCache = Lookup<InputScannerConversionTable>("InputScannerConversion");
            InputStatusCache = Lookup<InputStatusTable>("InputStatus");
            // This is the last cache set. Any cache added to the partial class must also be
            // assigned here, or it stays null.
            AddressingModeCache = Lookup<IDDescriptionLookupTable>("AddressingMode");
        }

        private static CultureCache<T> Lookup<T>(string tableName)
        {
            // The lambda captures tableName, so each cache's delegate reads its own table each
            // time the cache calls it.
            return new CultureCache<T>(() => ReadLookupTable<T>(tableName));
        }

        private static T[] ReadLookupTable<T>(string tableName)
        {
            // Every read opens a new connection to the lookup database. The using blocks close the
            // connection, command and reader even when a row fails to convert.
            using (var connection = new SqlConnection(global::TelmeVan.AppContext.One.Settings.LookupDBConnStr))
            using (var command = new SqlCommand("SELECT * FROM [" + tableName.Replace("]", "]]") + "]", connection))
            {
                // The name is wrapped in brackets with any "]" doubled, so "Baud]Rate" becomes
                // "[Baud]]Rate]" and is read as one identifier. Rows come back in whatever order
                // the server returns, because there is no ORDER BY.
                connection.Open();
                using (var reader = command.ExecuteReader())
                {
                    var rows = new List<T>();
                    while (reader.Read())
                        rows.Add(CreateEntry<T>(reader));
                    // An empty table gives an empty array, not null.
                    return rows.ToArray();
                }
            }
        }

        /// <summary>
        /// Builds one entry from a row: each constructor parameter takes the column of the same
        /// name, compared without case and underscores; an "id" parameter with no such column
        /// takes the first column.
        /// </summary>
        internal static T CreateEntry<T>(IDataRecord record)
        {
            // Column names are normalized to dictionary keys. Two columns that normalize the same,
            // such as "Sub_Type" and "SubType", make ToDictionary throw an ArgumentException.
            var columns = Enumerable.Range(0, record.FieldCount).ToDictionary(i => Normalize(record.GetName(i)), i => i);
            // Uses the public constructor with the most parameters; First throws when the type has
            // none. When two constructors have the same count, the one GetConstructors lists first
            // is used.
            var constructor = typeof(T).GetConstructors().OrderByDescending(c => c.GetParameters().Length).First();
            var arguments = constructor.GetParameters().Select(p =>
            {
                int ordinal;
                // A parameter named description matches a column "Description", "DESCRIPTION" or
                // "Descrip_tion".
                if (!columns.TryGetValue(Normalize(p.Name), out ordinal))
                {
                    // Only the first parameter can fall back, and only when its name ends in "id".
                    // For example, parameter id with key column "BaudRate_ID" (normalized
                    // "baudrateid") finds no match and reads column 0. Every other unmatched
                    // parameter gets its type's default: 0 for int, null for string.
                    if (!p.Name.EndsWith("id", StringComparison.OrdinalIgnoreCase) || p.Position != 0)
                        return DefaultOf(p.ParameterType);
                    ordinal = 0;
                }
                // The value is converted to the parameter's type, so a smallint column value of 5
                // becomes int 5 for an int parameter.
                return ConvertValue(record.GetValue(ordinal), p.ParameterType);
            }).ToArray();
            // An exception thrown inside the constructor reaches the caller wrapped in a
            // TargetInvocationException.
            return (T)constructor.Invoke(arguments);
        }

        private static string Normalize(string name)
        {
            // Underscores are removed and letters lowered without regard to culture:
            // "Access_Area_ID" becomes "accessareaid".
            return name.Replace("_", "").ToLowerInvariant();
        }

        private static object DefaultOf(Type type)
        {
            // For a value type this gives the boxed zero value. For Nullable types, boxing that
            // default gives null, the same as for reference types.
            return type.IsValueType ? Activator.CreateInstance(type) : null;
        }

        private static object ConvertValue(object value, Type type)
        {
            // A database NULL arrives as DBNull.Value, and it becomes the parameter's default
            // rather than being passed to ChangeType.
            if (value == null || value == DBNull.Value)
                return DefaultOf(type);
            // Convert.ChangeType cannot target Nullable, so int? is converted as int. A value that
            // cannot be converted, such as "abc" into int, throws a FormatException or an
            // InvalidCastException.
            var target = Nullable.GetUnderlyingType(type) ?? type;
            return Convert.ChangeType(value, target);
        }
    }
}
