/*
 * Exposes a fixed set of static lookup arrays, each read through its own CultureCache field, and
 * helpers that feed such arrays into WinForms controls and DataTables. Every public property
 * forwards to Get on its paired readonly cache, so the property itself stores nothing.
 * AddLookupTableToDataTable joins a lookup array onto a DataTable by matching an integer link
 * column against entry IDs and writing each matched entry's Name into a new text column. The two
 * SetLookupTableToCombobox overloads bind an array as a combobox data source, showing Name or
 * Description with ID as the value. SetComboboxItem later selects the bound item whose ID equals a
 * given number.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.Data;
using System.ComponentModel;

namespace TelmeVan.LookupTables
{
    /// <summary>
    /// Static retrieval of lookup table values, cached for optimized retrieval.
    /// </summary>
    public static partial class LookupTable
    {
        #region Static Properties

        /// <summary>
        /// Each cache field is static readonly, so only a static field initializer or the static
        /// constructor of this class can assign it. A field left null makes its property throw
        /// NullReferenceException on first read.
        /// </summary>
        private static readonly CultureCache<IDNameDescriptionLookupTable> AccessAreaModeCache;
        /// <summary>
        /// The getter calls Get on every read instead of keeping a copy, so what callers receive
        /// depends wholly on the cache. The IDNameDescriptionLookupTable element type is what
        /// AddLookupTableToDataTable and the Name-displaying combobox overload take.
        /// </summary>
        public static IDNameDescriptionLookupTable[] AccessAreaMode { get { return AccessAreaModeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> AltReaderConfigurationCache;
        public static IDNameDescriptionLookupTable[] AltReaderConfiguration { get { return AltReaderConfigurationCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> AntipassbackModeCache;
        public static IDNameDescriptionLookupTable[] AntipassbackMode { get { return AntipassbackModeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> BaudRateCache;
        public static IDNameDescriptionLookupTable[] BaudRate { get { return BaudRateCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> CardFormatFunctionCache;
        public static IDNameDescriptionLookupTable[] CardFormatFunction { get { return CardFormatFunctionCache.Get(); } }

        private static readonly CultureCache<IDDescriptionLookupTable> CardIDSizeCache;
        /// <summary>
        /// This array has IDDescriptionLookupTable elements, so binding it with
        /// SetLookupTableToCombobox selects the overload that displays Description rather than
        /// Name.
        /// </summary>
        public static IDDescriptionLookupTable[] CardIDSize { get { return CardIDSizeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> CommTypeCache;
        public static IDNameDescriptionLookupTable[] CommType { get { return CommTypeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> DstLocationCache;
        public static IDNameDescriptionLookupTable[] DstLocation { get { return DstLocationCache.Get(); } }

        private static readonly CultureCache<IDDescriptionLookupTable> DateTypeCache;
        public static IDDescriptionLookupTable[] DateType { get { return DateTypeCache.Get(); } }

        private static readonly CultureCache<IDDescriptionLookupTable> IssueCodeCache;
        public static IDDescriptionLookupTable[] IssueCode { get { return IssueCodeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> KeypadModeCache;
        public static IDNameDescriptionLookupTable[] KeypadMode { get { return KeypadModeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> LedColorCache;
        public static IDNameDescriptionLookupTable[] LedColor { get { return LedColorCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> LedDriveModeCache;
        public static IDNameDescriptionLookupTable[] LedDriveMode { get { return LedDriveModeCache.Get(); } }
        
        private static readonly CultureCache<IDNameDescriptionLookupTable> ReaderTypeCache;
        public static IDNameDescriptionLookupTable[] ReaderType { get { return ReaderTypeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> OsdpBaudRateCache;
        public static IDNameDescriptionLookupTable[] OsdpBaudRate { get { return OsdpBaudRateCache.Get(); } }
        
        private static readonly CultureCache<IDNameDescriptionLookupTable> OsdpAddressCache;
        public static IDNameDescriptionLookupTable[] OsdpAddress { get { return OsdpAddressCache.Get(); } }
        
        private static readonly CultureCache<IDNameDescriptionLookupTable> LogFunctionCodeCache;
        public static IDNameDescriptionLookupTable[] LogFunctionCode { get { return LogFunctionCodeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> MonitorPointModeCache;
        public static IDNameDescriptionLookupTable[] MonitorPointMode { get { return MonitorPointModeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> RelayModeCache;
        public static IDNameDescriptionLookupTable[] RelayMode { get { return RelayModeCache.Get(); } }

        private static readonly CultureCache<IDDescriptionLookupTable> PinDuressModeCache;
        public static IDDescriptionLookupTable[] PinDuressMode { get { return PinDuressModeCache.Get(); } }

        private static readonly CultureCache<PluginVariablesTable> PluginVariablesCache;
        public static PluginVariablesTable[] PluginVariables { get { return PluginVariablesCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> RtsModeCache;
        public static IDNameDescriptionLookupTable[] RtsMode { get { return RtsModeCache.Get(); } }

        private static readonly CultureCache<SCPActionTypeTable> SCPActionTypeCache;
        public static SCPActionTypeTable[] SCPActionType { get { return SCPActionTypeCache.Get(); } }

        private static readonly CultureCache<SCPChannelTable> SCPChannelCache;
        public static SCPChannelTable[] SCPChannel { get { return SCPChannelCache.Get(); } }
        
        private static readonly CultureCache<IDNameDescriptionLookupTable> StrikeModeCache;
        public static IDNameDescriptionLookupTable[] StrikeMode { get { return StrikeModeCache.Get(); } }

        private static readonly CultureCache<SubTypeTable> SubTypeCache;
        public static SubTypeTable[] SubType { get { return SubTypeCache.Get(); } }

        private static readonly CultureCache<SysRoleTable> SysRoleCache;
        public static SysRoleTable[] SysRole { get { return SysRoleCache.Get(); } }

        private static readonly CultureCache<IDNameLookupTable> SysRoleCategoryCache;
        public static IDNameLookupTable[] SysRoleCategory { get { return SysRoleCategoryCache.Get(); } }

        private static readonly CultureCache<SystemLevelSpecificationTable> SystemLevelSpecificationCache;
        public static SystemLevelSpecificationTable[] SystemLevelSpecification { get { return SystemLevelSpecificationCache.Get(); } }

        private static readonly CultureCache<TaskMenuTable> TaskMenuCache;
        public static TaskMenuTable[] TaskMenu { get { return TaskMenuCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> TimeZoneModeCache;
        public static IDNameDescriptionLookupTable[] TimeZoneMode { get { return TimeZoneModeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> ToneSequenceCache;
        public static IDNameDescriptionLookupTable[] ToneSequence { get { return ToneSequenceCache.Get(); } }

        private static readonly CultureCache<IDDescriptionLookupTable> TimeZoneStatusCache;
        public static IDDescriptionLookupTable[] TimeZoneStatus { get { return TimeZoneStatusCache.Get(); } }

        private static readonly CultureCache<TransactionSourceTypeTable> TransactionSourceTypeCache;
        public static TransactionSourceTypeTable[] TransactionSourceType { get { return TransactionSourceTypeCache.Get(); } }

        private static readonly CultureCache<TransactionTypeTable> TransactionTypeCache;
        public static TransactionTypeTable[] TransactionType { get { return TransactionTypeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> TSActionCache;
        public static IDNameDescriptionLookupTable[] TSAction { get { return TSActionCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> ReaderConfigurationCache;
        public static IDNameDescriptionLookupTable[] ReaderConfiguration { get { return ReaderConfigurationCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> TimeFormatCache;
        public static IDNameDescriptionLookupTable[] TimeFormat { get { return TimeFormatCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> AcrModesCache;
        public static IDNameDescriptionLookupTable[] AcrModes { get { return AcrModesCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> ExtFeatureTypesCache;
        public static IDNameDescriptionLookupTable[] ExtFeatureTypes { get { return ExtFeatureTypesCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> BuildingModesCache;
        public static IDNameDescriptionLookupTable[] BuildingModes { get { return BuildingModesCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> EngageOnlineActionsCache;
        public static IDNameDescriptionLookupTable[] EngageOnlineActions { get { return EngageOnlineActionsCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> LedModesCache;
        public static IDNameDescriptionLookupTable[] LedModes { get { return LedModesCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> SeqModeCache;
        public static IDNameDescriptionLookupTable[] SeqMode { get { return SeqModeCache.Get(); } }

        private static readonly CultureCache<ServicesSpecTable> ServicesSpecCache;
        public static ServicesSpecTable[] ServicesSpec { get { return ServicesSpecCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> AcrLedStateCache;
        public static IDNameDescriptionLookupTable[] AcrLedState { get { return AcrLedStateCache.Get(); } }

        private static readonly CultureCache<SIOTypeTable> SIOTypeTableCache;
        public static SIOTypeTable[] SIOTypeTable { get { return SIOTypeTableCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> SLSConfigurationCache;
        public static IDNameDescriptionLookupTable[] SLSConfiguration { get { return SLSConfigurationCache.Get(); } }

        private static readonly CultureCache<StatusReportTypeTable> StatusReportTypeCache;
        public static StatusReportTypeTable[] StatusReportType { get { return StatusReportTypeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> StorageModeCache;
        public static IDNameDescriptionLookupTable[] StorageMode { get { return StorageModeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> AdbcFlagCache;
        public static IDNameDescriptionLookupTable[] AdbcFlag { get { return AdbcFlagCache.Get(); } }

        private static readonly CultureCache<IDDescriptionLookupTable> AccessPointStatusCache;
        public static IDDescriptionLookupTable[] AccessPointStatus { get { return AccessPointStatusCache.Get(); } }

        private static readonly CultureCache<AcrControlFlagLookUpTable> AcrControlFlagsCache;
        public static AcrControlFlagLookUpTable[] AcrControlFlags { get { return AcrControlFlagsCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> AreaSetCommandCache;
        public static IDNameDescriptionLookupTable[] AreaSetCommand { get { return AreaSetCommandCache.Get(); } }

        private static readonly CultureCache<IDDescriptionLookupTable> AreaStatusFlagCache;
        public static IDDescriptionLookupTable[] AreaStatusFlag { get { return AreaStatusFlagCache.Get(); } }

        private static readonly CultureCache<IDDescriptionLookupTable> CommunicationStatusCache;
        public static IDDescriptionLookupTable[] CommunicationStatus { get { return CommunicationStatusCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> ControlPointCommandCache;
        public static IDNameDescriptionLookupTable[] ControlPointCommand { get { return ControlPointCommandCache.Get(); } }

        private static readonly CultureCache<DataTypeTable> DataTypeCache;
        public static DataTypeTable[] DataType { get { return DataTypeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> DayFlagCache;
        public static IDNameDescriptionLookupTable[] DayFlag { get { return DayFlagCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> EscortCodeCache;
        public static IDNameDescriptionLookupTable[] EscortCode { get { return EscortCodeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> MonitorPointGroupCommandCache;
        public static IDNameDescriptionLookupTable[] MonitorPointGroupCommand { get { return MonitorPointGroupCommandCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> TimeZoneCommandCache;
        public static IDNameDescriptionLookupTable[] TimeZoneCommand { get { return TimeZoneCommandCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> AlarmAckPriorityFlagCache;
        public static IDNameDescriptionLookupTable[] AlarmAckPriorityFlag { get { return AlarmAckPriorityFlagCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> AlarmAckClearedCache;
        public static IDNameDescriptionLookupTable[] AlarmAckCleared { get { return AlarmAckClearedCache.Get(); } }

        private static readonly CultureCache<IDDescriptionLookupTable> ChangeOfStateFilterCache;
        public static IDDescriptionLookupTable[] ChangeOfStateFilter { get { return ChangeOfStateFilterCache.Get(); } }

        private static readonly CultureCache<IDDescriptionLookupTable> ChangeOfStateStatusCache;
        public static IDDescriptionLookupTable[] ChangeOfStateStatus { get { return ChangeOfStateStatusCache.Get(); } }

        private static readonly CultureCache<ChangeOfStateDoorTable> ChangeOfStateDoorCache;
        public static ChangeOfStateDoorTable[] ChangeOfStateDoor { get { return ChangeOfStateDoorCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> DisplayStateCache;
        public static IDNameDescriptionLookupTable[] DisplayState { get { return DisplayStateCache.Get(); } }

        private static readonly CultureCache<IDDescriptionLookupTable> FirmwareAdvisoryStatusCache;
        public static IDDescriptionLookupTable[] FirmwareAdvisoryStatus { get { return FirmwareAdvisoryStatusCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> MonitorPointGroupValueCache;
        public static IDNameDescriptionLookupTable[] MonitorPointGroupValue { get { return MonitorPointGroupValueCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> MT2ControlFlagCache;
        public static IDNameDescriptionLookupTable[] MT2ControlFlag { get { return MT2ControlFlagCache.Get(); } }

        private static readonly CultureCache<IDDescriptionLookupTable> OffLineStatusCache;
        public static IDDescriptionLookupTable[] OffLineStatus { get { return OffLineStatusCache.Get(); } }
        
        private static readonly CultureCache<IDNameDescriptionLookupTable> PrintJobActionCache;
        public static IDNameDescriptionLookupTable[] PrintJobAction { get { return PrintJobActionCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> ProductCache;
        public static IDNameDescriptionLookupTable[] Product { get { return ProductCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> ReaderCardDataFormatFlagCache;
        public static IDNameDescriptionLookupTable[] ReaderCardDataFormatFlag { get { return ReaderCardDataFormatFlagCache.Get(); } }
        private static readonly CultureCache<SCPTypeTable> SCPTypeCache;
        public static SCPTypeTable[] SCPType { get { return SCPTypeCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> WiegandControlFlagCache;
        public static IDNameDescriptionLookupTable[] WiegandControlFlag { get { return WiegandControlFlagCache.Get(); } }

        private static readonly CultureCache<IDNameDescriptionLookupTable> UserTypeCache;
        public static IDNameDescriptionLookupTable[] UserType { get { return UserTypeCache.Get(); } }

        private static readonly CultureCache<ConfigSectionsTable> ConfigurationSectionsCache;
        public static ConfigSectionsTable[] ConfigurationSections { get { return ConfigurationSectionsCache.Get(); } }

        private static readonly CultureCache<InputScannerConversionTable> InputScannerConversionCache;
        public static InputScannerConversionTable[] InputScannerConversion { get { return InputScannerConversionCache.Get(); } }
        
        private static readonly CultureCache<InputStatusTable> InputStatusCache;
        public static InputStatusTable[] InputStatus { get { return InputStatusCache.Get(); } }

        private static readonly CultureCache<IDDescriptionLookupTable> AddressingModeCache;
        /// <summary>
        /// New tables follow the same pair shape: a private readonly CultureCache of the element
        /// type, plus a public array property that returns its Get result.
        /// </summary>
        public static IDDescriptionLookupTable[] AddressingMode { get { return AddressingModeCache.Get(); } }
        #endregion

        /// <summary>
        /// Looks up the entity for a given ID in a named set of linking values and then adds the corresponding
        /// name to a DataTable object.
        /// </summary>
        /// <param name="dataTable">Data table to add</param>
        /// <param name="newColumn">New column name</param>
        /// <param name="linkIDColumn">Column name in existing DataTable to link to the ID of the lookup table</param>
        /// <param name="lookupTable">Lookup Table DataSet</param>
        public static void AddLookupTableToDataTable(
            DataTable dataTable, 
            [Localizable(false)]string newColumn, 
            [Localizable(false)]string linkIDColumn, 
            IDNameDescriptionLookupTable[] lookupTable
            )
        {
            // Columns.Add throws DuplicateNameException when newColumn already exists, so each
            // column name can be added only once per table. The new column starts as DBNull in
            // existing rows until the loop below fills it.
            var dataColumn = dataTable.Columns.Add(newColumn, typeof(String));
            // The indexer returns null when linkIDColumn is absent, so a wrong name fails here
            // with NullReferenceException before any row is changed. The ordinal is read once and
            // reused for every row.
            var dataColumnOrdinal = dataTable.Columns[linkIDColumn].Ordinal;
            // Rows are changed in place. Writing cell values neither adds nor removes rows, so
            // enumerating Rows stays valid through the loop.
            foreach (DataRow row in dataTable.Rows)
            {
                // The link cell is converted to text and parsed, so any cell whose text is an
                // integer works; an int 5 and a string "5" both give 5. DBNull becomes an empty
                // string, which makes int.Parse throw FormatException. A value beyond the Int32
                // range throws OverflowException.
                var rowId = int.Parse(row[dataColumnOrdinal].ToString());

                // This is a linear search per row, so the cost grows as rows times entries. If
                // several entries share an ID, the first one in array order is used.
                var image = lookupTable.FirstOrDefault(a => a.ID == rowId);
                // Null means no entry carries this row's ID. The row still receives text rather
                // than being left empty.
                if (image == null)
                {
                    // An unmatched ID, for example 7 when the array holds only IDs 1 to 3, gets
                    // this localized resource text in place of a name.
                    row[dataColumn.Ordinal] = TelmeVanResources.LookupTable_AddLookupTableToDataTable_Virtual;
                }
                else
                {
                    // A matched ID takes the entry's Name, never its Description. For example,
                    // link value 2 with an entry whose ID is 2 and Name is "Open" writes "Open"
                    // into the new column.
                    row[dataColumn.Ordinal] = image.Name;
                }
            }
        }

        /// <summary>
        /// Add a lookup table to be consumed by combobox to provide select indices
        /// </summary>
        /// <param name="box">ComboBox to add to</param>
        /// <param name="table">Table to add</param>
        public static void SetLookupTableToCombobox(ComboBox box, IDNameDescriptionLookupTable[] table)
        {
            // A fresh BindingContext gives this box its own currency manager. Two boxes bound to
            // the same shared cached array then keep separate selections instead of moving
            // together.
            box.BindingContext = new BindingContext();
            // DisplayMember and ValueMember are set before DataSource, so the list uses Name and
            // ID as soon as data is attached. Both strings must match public property names on the
            // element type.
            box.DisplayMember = @"Name";
            box.ValueMember = @"ID";

            // The array is bound directly, so the box lists entries in array order and
            // SelectedValue yields the chosen entry's ID.
            box.DataSource = table;
        }


        /// <summary>
        /// Add a lookup table to be consumed by combobox to provide select indices
        /// </summary>
        /// <param name="box">ComboBox to add to</param>
        /// <param name="table">Table to add</param>
        public static void SetLookupTableToCombobox(ComboBox box, IDDescriptionLookupTable[] table)
        {
            // This uses the same fresh-context step as the Name overload. The compiler picks this
            // overload when the argument is statically typed as IDDescriptionLookupTable[].
            box.BindingContext = new BindingContext();
            // This element type is displayed through its Description property, with ID as the
            // value, because it is bound by those property names.
            box.DisplayMember = @"Description";
            box.ValueMember = @"ID";

            // Once bound, SelectedValue returns the ID of the chosen entry, and the items appear
            // in the array's order.
            box.DataSource = table;
        }

        /// <summary>
        /// Locate an item in a combobox by index and set it as selected.
        /// </summary>
        /// <param name="box">ComboBox to set</param>
        /// <param name="acrProperty">Index to select</param>
        public static void SetComboboxItem(ComboBox box, int acrProperty)
        {
            // The explicit type in foreach casts each item, so the box must hold
            // IDNameDescriptionLookupTable items, such as after binding with the Name overload.
            // Any item not of that type throws InvalidCastException here.
            foreach (IDNameDescriptionLookupTable item in box.Items)
            {
                // Items are matched by ID, not by list position. Convert.ToInt16 narrows the ID,
                // so an ID outside -32768 to 32767 throws OverflowException. For example, with
                // items whose IDs are 10, 20 and 30, an acrProperty of 20 selects the second item.
                if (Convert.ToInt16(item.ID) != acrProperty) continue;
                // Setting SelectedItem raises SelectedIndexChanged when the selection actually
                // changes. If no ID matches, the loop ends without touching the current selection.
                box.SelectedItem = item;
                // The break stops at the first match, so when IDs repeat the earliest item in the
                // box is selected.
                break;
            }
        }
    }
}
