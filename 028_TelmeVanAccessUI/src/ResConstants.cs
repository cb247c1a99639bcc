namespace TelmeVan.AccessUI
{
  /// <summary>
  /// String tables of UI resources 
  /// </summary>
  public static class ResConstants
  {
    ///<summary>Resource assembly.</summary>
    ///<remarks>Inline to allow IL_DASM to find strings.</remarks>
    private const string ResFile = "TelmeVan.AccessUI.ResUI";

    /// <summary>Resource assembly</summary>
    private const string ResAssembly = "TelmeVan.AccessUI";

    /// <summary>Resource key of the card delete confirmation message</summary>
    public const string DelCardMsg = "ConfirmCardDelete";

    /// <summary>Resource key of the card delete confirmation header</summary>
    public const string DelCardHeader = "ConfirmCardDeleteHeader";

    /// <summary>Resource manager</summary>
    private static readonly System.Resources.ResourceManager ResourceManager = new System.Resources.ResourceManager(ResFile, System.Reflection.Assembly.Load(ResAssembly));

    #region Validation
    ///<summary>Multiple door format validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ValidateAccessAreaOccMaxMulti { get { return ResourceManager.GetString("ValidateAccessAreaOccMaxMulti"); } }

    ///<summary>Non-multiple door format validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ValidateAccessAreaOccMaxNonMulti { get { return ResourceManager.GetString("ValidateAccessAreaOccMaxNonMulti"); } }

    ///<summary>Card Database not set validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ValidateAccessGroupCardDatabase { get { return ResourceManager.GetString("ValidateAccessGroupCardDatabase"); } }

    ///<summary>Exceed maximum number of Access Levels validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:MAX_ACCESS_LEVELS_PER_ACCESS_GROUP</remarks>
    public static string ValidateAccessGroupExceedAccessLevels { get { return ResourceManager.GetString("ValidateAccessGroupExceedAccessLevels"); } }

    ///<summary>No Access Levels 'Selected' validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ValidateAccessGroupNoAccessLevels { get { return ResourceManager.GetString("ValidateAccessGroupNoAccessLevels"); } }

    ///<summary>Too few card formats validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ValidateAcrCardFormatsTooFew { get { return ResourceManager.GetString("ValidateAcrCardFormatsTooFew"); } }

    ///<summary>Too many card formats validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:MAX_SCP_CARD_FORMATS_PER_ACR</remarks>
    public static string ValidateAcrCardFormatsTooMany { get { return ResourceManager.GetString("ValidateAcrCardFormatsTooMany"); } }

    ///<summary>Duress PIN add mode validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ValidateCardDatabaseDuressPinAdd { get { return ResourceManager.GetString("ValidateCardDatabaseDuressPinAdd"); } }

    ///<summary>Duress PIN append mode validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ValidateCardDatabaseDuressPinAppend { get { return ResourceManager.GetString("ValidateCardDatabaseDuressPinAppend"); } }
      
    ///<summary>Default card field range validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:"H'FFFFFFFF'"</remarks>
    public static string ValidateCardFormatRangeDefault { get { return ResourceManager.GetString("ValidateCardFormatRangeDefault"); } }

    ///<summary>Wrong COM port number validation message.</summary>
    ///<value>Resource string</value>
    ///<remarks>params:MAX_SCP_COM_PORT_NUMBER</remarks>
    public static string ValidateChannelComPortNumber { get { return ResourceManager.GetString("ValidateChannelComPortNumber"); } }

    ///<summary>Wrong TCP port number validation message.</summary>
    ///<value>Resource string</value>
    ///<remarks>params:MAX_SCP_TCP_PORT_NUMBER</remarks>
    public static string ValidateChannelTcpPortNumber { get { return ResourceManager.GetString("ValidateChannelTcpPortNumber"); } }
      
    ///<summary>Wrong reply timeout for a serial channel validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:"0.5 sec"</remarks>
    public static string ValidateChannelReplyTimeoutSerial { get { return ResourceManager.GetString("ValidateChannelReplyTimeoutSerial"); } }
    
    ///<summary>Wrong reply timeout for a network channel validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:"1 sec"</remarks>
    public static string ValidateChannelReplyTimeoutOther { get { return ResourceManager.GetString("ValidateChannelReplyTimeoutOther"); } }
    
    ///<summary>Wrong number of retries for a connection attempt validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:MAX_SCP_RETRY_INTERVAL_COUNT</remarks>
    public static string ValidateChannelRetryConnect { get { return ResourceManager.GetString("ValidateChannelRetryConnect"); } }

    ///<summary>On time equals off time validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:"'On Time' = 'Off Time'"</remarks>
    public static string ValidateControlPointOnTimeSingle { get { return ResourceManager.GetString("ValidateControlPointOnTimeSingle"); } }
    
    ///<summary>Repeating output off when on validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:"'Off Time' <= 'On Time'"</remarks>
    public static string ValidateControlPointOnTimeRepeat { get { return ResourceManager.GetString("ValidateControlPointOnTimeRepeat"); } }
    
    ///<summary>System defined occupancy validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ValidateDoorApbAreaInNoSelection { get { return ResourceManager.GetString("ValidateDoorApbAreaInNoSelection"); } }
    
    ///<summary>Control-control APB message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ValidateDoorApbAreaSameSelection { get { return ResourceManager.GetString("ValidateDoorApbAreaSameSelection"); } }
    
    ///<summary>System defined occupancy not valid for outgoing occupancy validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ValidateDoorApbAreaToNoSelection { get { return ResourceManager.GetString("ValidateDoorApbAreaToNoSelection"); } }

    ///<summary>Wrong SCP alarm mode retry count validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:MAX_ALARM_MODE_RETRY_COUNT</remarks>
    public static string ValidateScpRetryCount { get { return ResourceManager.GetString("ValidateScpRetryCount"); } }
      
    ///<summary>Wrong SCP alternate poll delay validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:MAX_ALT_POLL_DELAY</remarks>
    public static string ValidateScpAltPollDelay { get { return ResourceManager.GetString("ValidateScpAltPollDelay"); } }

    ///<summary>Wrong SCP alternate port number validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:MAX_ALT_PORT_NUMBER</remarks>
    public static string ValidateScpAltPortNumber { get { return ResourceManager.GetString("ValidateScpAltPortNumber"); } }

    ///<summary>Wrong SCP polling interval validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:MAX_SCP_POLL_INTERVAL</remarks>
    public static string ValidateScpPollDelay { get { return ResourceManager.GetString("ValidateScpPollDelay"); } }

    ///<summary>Wrong SCP offline time validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:MAX_SCP_OFFLINE_TIME</remarks>
    public static string ValidateScpOfflineTime { get { return ResourceManager.GetString("ValidateScpOfflineTime"); } }
      
    ///<summary>Wrong SCP physical address range validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:MinPhysicalAddress, MaxPhysicalAddress</remarks>
    public static string ValidateScpPhysicalAddressRange { get { return ResourceManager.GetString("ValidateScpPhysicalAddressRange"); } }

    ///<summary>Wrong SCP physical address normalized validation message.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ValidateScpPhysicalAddressUnique { get { return ResourceManager.GetString("ValidateScpPhysicalAddressUnique"); } }
    #endregion

    #region Elevator tool tips
    ///<summary>Tool tip for no floors selected.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipElevatorRelayNoFloorSelect { get { return ResourceManager.GetString("ToolTipElevatorRelayNoFloorSelect"); } }

    ///<summary>Tool tip showing floor selection.</summary>
    ///<value>Resource string</value>
    /// <remarks>params:"{sel}, {total}, {rel}"</remarks>
    public static string ToolTipElevatorRelayFloorSelect { get { return ResourceManager.GetString("ToolTipElevatorRelayFloorSelect"); } }
    #endregion

    #region Card format tool tips
    /// <summary>
    /// tool tip for FacilityCode in Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatWiegandCFValue9 { get { return ResourceManager.GetString("ToolTipCardFormatWiegandCFValue9"); } }

    /// <summary>
    /// tool tip for ElectronicSerialNumber in Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatWiegandCFValue10 { get { return ResourceManager.GetString("ToolTipCardFormatWiegandCFValue10"); } }

    /// <summary>
    /// tool tip for UserLevel in Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatWiegandCFValue11 { get { return ResourceManager.GetString("ToolTipCardFormatWiegandCFValue11"); } }

    /// <summary>
    /// tool tip for UserLevel in Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatWiegandCFValue12 { get { return ResourceManager.GetString("ToolTipCardFormatWiegandCFValue12"); } }

    /// <summary>
    /// tool tip for UserLevel in Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatWiegandCFValue13 { get { return ResourceManager.GetString("ToolTipCardFormatWiegandCFValue13"); } }

    /// <summary>
    /// tool tip for UserLevel in Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatWiegandCFValue14 { get { return ResourceManager.GetString("ToolTipCardFormatWiegandCFValue14"); } }

    /// <summary>
    /// tool tip for UserLevel in Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatWiegandCFValue15 { get { return ResourceManager.GetString("ToolTipCardFormatWiegandCFValue15"); } }

    /// <summary>
    /// tool tip for UserLevel in Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatWiegandCFValue16 { get { return ResourceManager.GetString("ToolTipCardFormatWiegandCFValue16"); } }

    /// <summary>
    /// tool tip for UserLevel in Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatWiegandCFValue17 { get { return ResourceManager.GetString("ToolTipCardFormatWiegandCFValue17"); } }

    /// <summary>
    /// tool tip for UserLevel in Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatWiegandCFValue18 { get { return ResourceManager.GetString("ToolTipCardFormatWiegandCFValue18"); } }

    /// <summary>
    /// tool tip for UserLevel in Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatWiegandCFValue19 { get { return ResourceManager.GetString("ToolTipCardFormatWiegandCFValue19"); } }

    /// <summary>
    /// tool tip for FacilityCode in MT2 Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatMT2CFValue9 { get { return ResourceManager.GetString("ToolTipCardFormatMT2CFValue9"); } }

    /// <summary>
    /// tool tip for ElectronicSerialNumber in MT2 Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatMT2CFValue10 { get { return ResourceManager.GetString("ToolTipCardFormatMT2CFValue10"); } }

    /// <summary>
    /// tool tip for UserLevel in MT2 Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatMT2CFValue11 { get { return ResourceManager.GetString("ToolTipCardFormatMT2CFValue11"); } }

    /// <summary>
    /// tool tip for UserLevel in MT2 Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatMT2CFValue12 { get { return ResourceManager.GetString("ToolTipCardFormatMT2CFValue12"); } }

    /// <summary>
    /// tool tip for UserLevel in MT2 Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatMT2CFValue13 { get { return ResourceManager.GetString("ToolTipCardFormatMT2CFValue13"); } }

    /// <summary>
    /// tool tip for UserLevel in MT2 Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatMT2CFValue14 { get { return ResourceManager.GetString("ToolTipCardFormatMT2CFValue14"); } }

    /// <summary>
    /// tool tip for UserLevel in MT2 Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatMT2CFValue15 { get { return ResourceManager.GetString("ToolTipCardFormatMT2CFValue15"); } }

    /// <summary>
    /// tool tip for UserLevel in MT2 Wiegand card format field value
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ToolTipCardFormatMT2CFValue16 { get { return ResourceManager.GetString("ToolTipCardFormatMT2CFValue16"); } }
    #endregion

    #region Card format properties  
    /// <summary>
    /// columns for data items shown in Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesWiegandCFValue9 { get { return ResourceManager.GetString("CardFormatPropertiesWiegandCFValue9"); } }

    /// <summary>
    /// columns for data items shown in Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesWiegandCFValue10 { get { return ResourceManager.GetString("CardFormatPropertiesWiegandCFValue10"); } }

    /// <summary>
    /// columns for data items shown in Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesWiegandCFValue11 { get { return ResourceManager.GetString("CardFormatPropertiesWiegandCFValue11"); } }

    /// <summary>
    /// columns for data items shown in Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesWiegandCFValue12 { get { return ResourceManager.GetString("CardFormatPropertiesWiegandCFValue12"); } }

    /// <summary>
    /// columns for data items shown in Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesWiegandCFValue13 { get { return ResourceManager.GetString("CardFormatPropertiesWiegandCFValue13"); } }

    /// <summary>
    /// columns for data items shown in Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesWiegandCFValue14 { get { return ResourceManager.GetString("CardFormatPropertiesWiegandCFValue14"); } }

    /// <summary>
    /// columns for data items shown in Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesWiegandCFValue15 { get { return ResourceManager.GetString("CardFormatPropertiesWiegandCFValue15"); } }

    /// <summary>
    /// columns for data items shown in Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesWiegandCFValue16 { get { return ResourceManager.GetString("CardFormatPropertiesWiegandCFValue16"); } }

    /// <summary>
    /// columns for data items shown in Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesWiegandCFValue17 { get { return ResourceManager.GetString("CardFormatPropertiesWiegandCFValue17"); } }

    /// <summary>
    /// columns for data items shown in Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesWiegandCFValue18 { get { return ResourceManager.GetString("CardFormatPropertiesWiegandCFValue18"); } }

    /// <summary>
    /// columns for data items shown in Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesWiegandCFValue19 { get { return ResourceManager.GetString("CardFormatPropertiesWiegandCFValue19"); } }

    /// <summary>
    /// columns for data items shown in Mt2 Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesMT2CFValue9 { get { return ResourceManager.GetString("CardFormatPropertiesMT2CFValue9"); } }

    /// <summary>
    /// columns for data items shown in Mt2 Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesMT2CFValue10 { get { return ResourceManager.GetString("CardFormatPropertiesMT2CFValue10"); } }

    /// <summary>
    /// columns for data items shown in Mt2 Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesMT2CFValue11 { get { return ResourceManager.GetString("CardFormatPropertiesMT2CFValue11"); } }

    /// <summary>
    /// columns for data items shown in Mt2 Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesMT2CFValue12 { get { return ResourceManager.GetString("CardFormatPropertiesMT2CFValue12"); } }

    /// <summary>
    /// columns for data items shown in Mt2 Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesMT2CFValue13 { get { return ResourceManager.GetString("CardFormatPropertiesMT2CFValue13"); } }

    /// <summary>
    /// columns for data items shown in Mt2 Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesMT2CFValue14 { get { return ResourceManager.GetString("CardFormatPropertiesMT2CFValue14"); } }

    /// <summary>
    /// columns for data items shown in Mt2 Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesMT2CFValue15 { get { return ResourceManager.GetString("CardFormatPropertiesMT2CFValue15"); } }

    /// <summary>
    /// columns for data items shown in Mt2 Wiegand card format fields
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardFormatPropertiesMT2CFValue16 { get { return ResourceManager.GetString("CardFormatPropertiesMT2CFValue16"); } }
    #endregion

    #region Card Properties
    ///<summary>deactivation date corrupted</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardPropertiesDeactivationDateCorrupt { get { return ResourceManager.GetString("CardPropertiesDeactivationDateCorrupt"); } }

    ///<summary>Allow cards to be deactivated today</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardPropertiesDeactivationDateTooSmall { get { return ResourceManager.GetString("CardPropertiesDeactivationDateTooSmall"); } }

    ///<summary>Date as deactivated Fri, 13 July 2007 will not allow access</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string CardPropertiesDeactivationDateWarning { get { return ResourceManager.GetString("CardPropertiesDeactivationDateWarning"); } }
    #endregion 

    #region Holiday String

    /// <summary>
    /// Each holiday label is read on every access, so the culture current at that moment picks the
    /// text; a key missing from the table makes GetString return null rather than throw.
    /// </summary>
    public static string HolidayPropertiesAshWednesday { get { return ResourceManager.GetString("HolidayPropertiesAshWednesday"); } }
    public static string HolidayPropertiesEasterSunday { get { return ResourceManager.GetString("HolidayPropertiesEasterSunday"); } }
    public static string HolidayPropertiesChristmasDay { get { return ResourceManager.GetString("HolidayPropertiesChristmasDay"); } }
    public static string HolidayPropertiesChristmasDayCelebrated { get { return ResourceManager.GetString("HolidayPropertiesChristmasDayCelebrated"); } }
    public static string HolidayPropertiesThanksgivingDayAfter { get { return ResourceManager.GetString("HolidayPropertiesThanksgivingDayAfter"); } }
    public static string HolidayPropertiesThanksgivingDay { get { return ResourceManager.GetString("HolidayPropertiesThanksgivingDay"); } }
    public static string HolidayPropertiesVeterensDay { get { return ResourceManager.GetString("HolidayPropertiesVeterensDay"); } }
    public static string HolidayPropertiesVeterensDayCelebrated { get { return ResourceManager.GetString("HolidayPropertiesVeterensDayCelebrated"); } }
    public static string HolidayPropertiesColumbusDay { get { return ResourceManager.GetString("HolidayPropertiesColumbusDay"); } }
    public static string HolidayPropertiesLaborDay { get { return ResourceManager.GetString("HolidayPropertiesLaborDay"); } }
    public static string HolidayPropertiesIndependenceDay { get { return ResourceManager.GetString("HolidayPropertiesIndependenceDay"); } }
    public static string HolidayPropertiesIndependenceDayCelebrated { get { return ResourceManager.GetString("HolidayPropertiesIndependenceDayCelebrated"); } }
    public static string HolidayPropertiesMemorialDay { get { return ResourceManager.GetString("HolidayPropertiesMemorialDay"); } }
    public static string HolidayPropertiesPresidentsDay { get { return ResourceManager.GetString("HolidayPropertiesPresidentsDay"); } }
    public static string HolidayPropertiesMartinLutherKingJr { get { return ResourceManager.GetString("HolidayPropertiesMartinLutherKingJr"); } }
    public static string HolidayPropertiesNewYearsDay { get { return ResourceManager.GetString("HolidayPropertiesNewYearsDay"); } }
    public static string HolidayPropertiesNewYearsDayCelebrated { get { return ResourceManager.GetString("HolidayPropertiesNewYearsDayCelebrated"); } }
    /// <summary>
    /// Label for the automatic holiday generation option, kept in the same table as the holiday
    /// names.
    /// </summary>
    public static string HolidayPropertiesAutoGenerate { get { return ResourceManager.GetString("HolidayPropertiesAutoGenerate"); } }
    #endregion

    #region Scp Action String
    /// <summary>
    /// Read on each access; the text follows the current UI culture at call time.
    /// </summary>
    public static string ScpActionGroupDeleteAll { get { return ResourceManager.GetString("ScpActionGroupDeleteAll"); } }

    public static string ScpActionGroupDeleteSelected { get { return ResourceManager.GetString("ScpActionGroupDeleteSelected"); } }
    #endregion

    #region SCP String
    ///<summary>Redundant file path string</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string ScpPropertiesRedundant { get { return ResourceManager.GetString("ScpPropertiesRedundant"); } }
    #endregion


    #region Time Zone Strings
    /// <summary>
    /// Heading for the interval index column of the time-zone grid; read on each access, so a
    /// culture switch shows on the next redraw.
    /// </summary>
    public static string TimeZonePropertiesIntervalIndex { get { return ResourceManager.GetString("TimeZonePropertiesIntervalIndex"); } }

    public static string TimeZonePropertiesName { get { return ResourceManager.GetString("TimeZonePropertiesName"); } }

    public static string TimeZonePropertiesStartTime { get { return ResourceManager.GetString("TimeZonePropertiesStartTime"); } }

    public static string TimeZonePropertiesEndTime { get { return ResourceManager.GetString("TimeZonePropertiesEndTime"); } }

    public static string TimeZonePropertiesEnabled { get { return ResourceManager.GetString("TimeZonePropertiesEnabled"); } }

    /// <summary>
    /// Text shown for an enabled interval; the matching "no" text is not read through this class.
    /// </summary>
    public static string TimeZonePropertiesYes { get { return ResourceManager.GetString("TimeZonePropertiesYes"); } }
    #endregion

    #region Upload and Download

    /// <summary>
    /// These four titles are read by key on each access, like every other property here.
    /// </summary>
    public static string SiteProperties { get { return ResourceManager.GetString("SiteProperties"); } }
    public static string ControllerProperties { get { return ResourceManager.GetString("ControllerProperties"); } }
    public static string DoorProperties { get { return ResourceManager.GetString("DoorProperties"); } }
    public static string Properties { get { return ResourceManager.GetString("Properties"); } }
    #endregion

    #region Mpg actions
    /// <summary>
    /// Shown when an arm request targets a group that is already armed.
    /// </summary>
    public static string MpgActionsAlreadyArmed { get { return ResourceManager.GetString("MpgActionsAlreadyArmed"); } }
    #endregion
    #region CardDb

    /// <summary>
    /// Unit text for byte counts in the card database summary.
    /// </summary>
    public static string CardDbSummaryBytes { get { return ResourceManager.GetString("CardDbSummaryBytes"); } }
    /// <summary>
    /// Shown in place of a size when a field does not apply to the chosen record layout.
    /// </summary>
    public static string CardDbSummaryNotApplicable { get { return ResourceManager.GetString("CardDbSummaryNotApplicable"); } }
    
    public static string CardDbSummaryBasicRecord { get { return ResourceManager.GetString("CardDbSummaryBasicRecord"); } }
    public static string CardDbSummaryIdField { get { return ResourceManager.GetString("CardDbSummaryIdField"); } }
    public static string CardDbSummaryAccessLevel { get { return ResourceManager.GetString("CardDbSummaryAccessLevel"); } }
    public static string CardDbSummaryPinDigit { get { return ResourceManager.GetString("CardDbSummaryPinDigit"); } }
    public static string CardDbSummaryIssueCode { get { return ResourceManager.GetString("CardDbSummaryIssueCode"); } }
    public static string CardDbSummaryAntipassback { get { return ResourceManager.GetString("CardDbSummaryAntipassback"); } }
    public static string CardDbSummaryActivationDate { get { return ResourceManager.GetString("CardDbSummaryActivationDate"); } }
    public static string CardDbSummaryExpirationDate { get { return ResourceManager.GetString("CardDbSummaryExpirationDate"); } }
    public static string CardDbSummaryVacationDate { get { return ResourceManager.GetString("CardDbSummaryVacationDate"); } }
    public static string CardDbSummaryUpgradeDate { get { return ResourceManager.GetString("CardDbSummaryUpgradeDate"); } }
    public static string CardDbSummaryUserLevel { get { return ResourceManager.GetString("CardDbSummaryUserLevel"); } }
    public static string CardDbSummaryUseLimit { get { return ResourceManager.GetString("CardDbSummaryUseLimit"); } }
    public static string CardDbSummaryTimedAntipassback { get { return ResourceManager.GetString("CardDbSummaryTimedAntipassback"); } }
    public static string CardDbSummaryTimeZone { get { return ResourceManager.GetString("CardDbSummaryTimeZone"); } }
    
    /// <summary>
    /// The last three labels head the totals that close the card database summary.
    /// </summary>
    public static string CardDbSummaryBytesPerCard { get { return ResourceManager.GetString("CardDbSummaryBytesPerCard"); } }
    public static string CardDbSummaryMaxCards { get { return ResourceManager.GetString("CardDbSummaryMaxCards"); } }
    public static string CardDbSummaryTotalCardMemory { get { return ResourceManager.GetString("CardDbSummaryTotalCardMemory"); } }
    #endregion

    #region Scp summary 

    /// <summary>
    /// The trailing comments on these lines name the column headings or controller memory items
    /// that each label stands for.
    /// </summary>
    public static string ScpSummaryModeMemory { get { return ResourceManager.GetString("ScpSummaryModeMemory"); } }		// Mode			Memory
    public static string ScpSummaryModeCount { get { return ResourceManager.GetString("ScpSummaryModeCount"); } }		// Mode			Count
    public static string ScpSummaryNotApplicable { get { return ResourceManager.GetString("ScpSummaryNotApplicable"); } }		// N/A
    public static string ScpSummaryBytes { get { return ResourceManager.GetString("ScpSummaryBytes"); } }		// bytes
    public static string ScpSummaryDefined { get { return ResourceManager.GetString("ScpSummaryDefined"); } }

    public static string ScpSummaryLabelMspPort { get { return ResourceManager.GetString("ScpSummaryLabelMspPort"); } }		// MSP_S01_INDEX
    public static string ScpSummaryLabelIo { get { return ResourceManager.GetString("ScpSummaryLabelIo"); } }		// MSP_IO
    public static string ScpSummaryLabelInput { get { return ResourceManager.GetString("ScpSummaryLabelInput"); } }		// MSP_INPUT
    public static string ScpSummaryLabelOutput { get { return ResourceManager.GetString("ScpSummaryLabelOutput"); } }		// MSP_OUTPUT
    public static string ScpSummaryLabelReader { get { return ResourceManager.GetString("ScpSummaryLabelReader"); } }		// MSP_READER
    public static string ScpSummaryLabelMonitorPoint { get { return ResourceManager.GetString("ScpSummaryLabelMonitorPoint"); } }		// MSP_MONITOR_POINT
    public static string ScpSummaryLabelControlPoint { get { return ResourceManager.GetString("ScpSummaryLabelControlPoint"); } }		// MSP_CONTROL_POINT
    public static string ScpSummaryLabelDoorElev { get { return ResourceManager.GetString("ScpSummaryLabelDoorElev"); } }		// MSP_DOOR_ELE
    public static string ScpSummaryLabelAccessLevel { get { return ResourceManager.GetString("ScpSummaryLabelAccessLevel"); } }		// MSP_ACCESS_LEVEL
    public static string ScpSummaryLabelAccessLevelTimeZone { get { return ResourceManager.GetString("ScpSummaryLabelAccessLevelTimeZone"); } }		// MSP_ACCESS_LEVEL_TIME_ZONE
    public static string ScpSummaryLabelTrigger { get { return ResourceManager.GetString("ScpSummaryLabelTrigger"); } }		// MSP_TRIGGER
    public static string ScpSummaryLabelProcedure { get { return ResourceManager.GetString("ScpSummaryLabelProcedure"); } }		// MSP_PROCEDURE
    public static string ScpSummaryLabelTimeZone { get { return ResourceManager.GetString("ScpSummaryLabelTimeZone"); } }		// MSP_TIME_ZONE
    public static string ScpSummaryLabelHoliday { get { return ResourceManager.GetString("ScpSummaryLabelHoliday"); } }		// MSP_HOLIDAY
    public static string ScpSummaryLabelMonitorGroup { get { return ResourceManager.GetString("ScpSummaryLabelMonitorGroup"); } }		// MSP_MONITOR_GROUP
    public static string ScpSummaryLabelControlGroup { get { return ResourceManager.GetString("ScpSummaryLabelControlGroup"); } }		// MSP_CONTROL_GROUP
    public static string ScpSummaryLabelAccessArea { get { return ResourceManager.GetString("ScpSummaryLabelAccessArea"); } }		// MSP_ACCESS_AREA
    public static string ScpSummaryLabelAction { get { return ResourceManager.GetString("ScpSummaryLabelAction"); } }		// MSP_ACTION_GROUP_DIRECTORY_ENTRY
    public static string ScpSummaryLabelCardDatabase { get { return ResourceManager.GetString("ScpSummaryLabelCardDatabase"); } }		// MSP_CARD_DATABASE
    public static string ScpSummaryLabelCardFormat { get { return ResourceManager.GetString("ScpSummaryLabelCardFormat"); } }		// MSP_CARD_FORMAT
    public static string ScpSummaryLabelElevatorAccessLevel { get { return ResourceManager.GetString("ScpSummaryLabelElevatorAccessLevel"); } }		// MSP_ELEVATOR_ACCESS_LEVEL
    public static string ScpSummaryLabelElevatorAccessLevelTimeZone { get { return ResourceManager.GetString("ScpSummaryLabelElevatorAccessLevelTimeZone"); } }		// MSP_ELEVATOR_ACCESS_LEVEL_TIME_ZONE
    public static string ScpSummaryLabelCardRecord { get { return ResourceManager.GetString("ScpSummaryLabelCardRecord"); } }		// MSP_EMPLOYEE


    #endregion

    #region Window Control Strings
    /// <summary>
    /// Seconds for display member
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string DisplayMemberSeconds
    {
      // Display member text for lists of seconds values.
      get { return ResourceManager.GetString("DisplayMemberSeconds"); }
    }
    #endregion

    #region Dialog String
    // Messages used for put ConfirmationDialog
    /// <summary>
    /// Descriptions for SCP database will download
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string PanelWillDownloadInfo
    {
      // Body text for the confirmation dialog shown before a controller database download.
      get { return ResourceManager.GetString("PanelWillDownloadInfo"); }
    }


    /// <summary>
    /// Description for the question to reset the panel
    /// </summary>
    ///  <value>Resource string</value>
    ///  <remarks>Params: None</remarks>
    public static string QuestionResetPanel
    {
      // Question text for the panel reset dialog; HeaderResetPanel holds its caption.
      get { return ResourceManager.GetString("QuestionResetPanel"); }
    }

    /// <summary>
    /// Warning for configuration changed
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string WarningPanelConfigurationChanged
    {
      // Warning body text; HeaderPanelConfiguration or HeaderWarning can serve as its caption.
      get { return ResourceManager.GetString("WarningPanelConfigurationChanged"); }
    }

    /// <summary>
    /// Map Icon Delete Confirmation
    /// </summary>
    /// <value></value>
    /// <remarks>params:none</remarks>
    public static string ConfirmMapIconDelete
    {
      // The key differs from the property name, so a search of the resource table for
      // "ConfirmMapIconDelete" finds nothing; the entry is stored as "ConfirmDelMapIcon".
      get { return ResourceManager.GetString("ConfirmDelMapIcon"); }
    }
    #endregion

    #region Monitor Transaction String

    /// <summary>
    /// Name and description shown for the transaction monitor in its property window.
    /// </summary>
    public static string MonitorTransPropWindowName
    {
      get { return ResourceManager.GetString("MonitorTransPropWindowName"); }
    }

    public static string MonitorTransPropWindowDescription
    {
      get { return ResourceManager.GetString("MonitorTransPropWindowDescription"); }
    }

    /// <summary>
    /// The six communication type labels, read by key on each access.
    /// </summary>
    public static string MonitorTransPropCommTypeSerial
    { 
      get { return ResourceManager.GetString("MonitorTransPropCommTypeSerial"); }
    }

    public static string MonitorTransPropCommTypeModemOut
    
    {
      get { return ResourceManager.GetString("MonitorTransPropCommTypeModemOut"); }
    }

    public static string MonitorTransPropCommTypeModemIn
    
    {
      get { return ResourceManager.GetString("MonitorTransPropCommTypeModemIn"); }
    }

    public static string MonitorTransPropCommTypeModemDual
    
    {
      get { return ResourceManager.GetString("MonitorTransPropCommTypeModemDual"); }
    }

    public static string MonitorTransPropCommTypeNetworkOut
    
    {
      get { return ResourceManager.GetString("MonitorTransPropCommTypeNetworkOut"); }
    }

    public static string MonitorTransPropCommTypeNetworkIn
    
    {
      get { return ResourceManager.GetString("MonitorTransPropCommTypeNetworkIn"); }
    }

    /// <summary>
    /// Controller type labels shown in the transaction monitor properties.
    /// </summary>
    public static string MonitorTransPropSCPTypeSCP
    
    {
      get { return ResourceManager.GetString("MonitorTransPropSCPTypeSCP"); }
    }

    public static string MonitorTransPropSCPTypeSCPC
    
    {
      get { return ResourceManager.GetString("MonitorTransPropSCPTypeSCPC"); }
    }

    public static string MonitorTransPropSCPTypeSCPE
    
    {
      get { return ResourceManager.GetString("MonitorTransPropSCPTypeSCPE"); }
    }

    /// <summary>
    /// Property-grid column headings; several column lists below and the alarm views return these
    /// same values.
    /// </summary>
    public static string MonitorTransPropColumnCardHolder
    { get { return ResourceManager.GetString("MonitorTransPropColumnCardHolder"); } }

    public static string MonitorTransPropColumnCardNumber
    { get { return ResourceManager.GetString("MonitorTransPropColumnCardNumber"); } }

    public static string MonitorTransPropColumnChannel
    { get { return ResourceManager.GetString("MonitorTransPropColumnChannel"); } }

    public static string MonitorTransPropColumnDate
    { get { return ResourceManager.GetString("MonitorTransPropColumnDate"); } }

    public static string MonitorTransPropColumnGMTTime
    { get { return ResourceManager.GetString("MonitorTransPropColumnGMTTime"); } }

    public static string MonitorTransPropColumnPanel
    { get { return ResourceManager.GetString("MonitorTransPropColumnPanel"); } }

    public static string MonitorTransPropColumnRecordTime
    { get { return ResourceManager.GetString("MonitorTransPropColumnRecordTime"); } }

    public static string MonitorTransPropColumnSite
    { get { return ResourceManager.GetString("MonitorTransPropColumnSite"); } }

    public static string MonitorTransPropColumnTransCode
    { get { return ResourceManager.GetString("MonitorTransPropColumnTransCode"); } }

    public static string MonitorTransPropColumnTransSource
    { get { return ResourceManager.GetString("MonitorTransPropColumnTransSource"); } }

    public static string MonitorTransPropColumnTransTime
    { get { return ResourceManager.GetString("MonitorTransPropColumnTransTime"); } }

    public static string MonitorTransPropColumnTransType
    { get { return ResourceManager.GetString("MonitorTransPropColumnTransType"); } }

    public static string MonitorTransPropColumnFloor
    { get { return ResourceManager.GetString("MonitorTransPropColumnFloor"); } }

    /// <summary>
    /// Title of the transaction monitor window.
    /// </summary>
    public static string MonitorTransWindowName
    {
      get { return ResourceManager.GetString("MonitorTransWindowName"); }
    }

    /// <summary>
    /// Status text while transactions are being requested from the controllers.
    /// </summary>
    public static string MonitorTransRequestingTransactions
    {
      get { return ResourceManager.GetString("MonitorTransRequestingTransactions"); }
    }

    public static string MonitorTransOperationFinished
    {
      get { return ResourceManager.GetString("MonitorTransOperationFinished"); }
    }

    public static string MonitorTransOperationCanceled
    {
      get { return ResourceManager.GetString("MonitorTransOperationCanceled"); }
    }

    /// <summary>
    /// Status text while the monitor has no connection; MonitorTransConnectionRestored follows when
    /// it returns.
    /// </summary>
    public static string MonitorTransWindowNotConnected
    {
      get { return ResourceManager.GetString("MonitorTransWindowNotConnected"); }
    }

    public static string MonitorTransConnectionRestored
    {
      get { return ResourceManager.GetString("MonitorTransConnectionRestored"); }
    }

    /// <summary>
    /// The "Unknown" texts stand in for a namespace, channel, panel, site, type or gateway name
    /// that cannot be resolved for a transaction.
    /// </summary>
    public static string MonitorTransUnknownNamespace
    {
      get { return ResourceManager.GetString("MonitorTransUnknownNamespace"); }
    }

    public static string MonitorTransUnknownChannel
    {
      get { return ResourceManager.GetString("MonitorTransUnknownChannel"); }
    }

    public static string MonitorTransUnknownPanel
    {
      get { return ResourceManager.GetString("MonitorTransUnknownPanel"); }
    }

    public static string MonitorTransUnknownSite
    {
      get { return ResourceManager.GetString("MonitorTransUnknownSite"); }
    }

    public static string MonitorTransUnknownType
    {
      get { return ResourceManager.GetString("MonitorTransUnknownType"); }
    }

    public static string MonitorTransUnknownGateway
    {
      get { return ResourceManager.GetString("MonitorTransUnknownGateway"); }
    }

    /// <summary>
    /// This column reuses the property-grid heading, so both views always show the same text and
    /// editing the "MonitorTransPropColumnCardHolder" entry changes both.
    /// </summary>
    public static string MonitorTransColumnCardHolder
    { get { return MonitorTransPropColumnCardHolder; } }

    public static string MonitorTransColumnCardNumber
    { get { return MonitorTransPropColumnCardNumber; } }

    public static string MonitorTransColumnChannel
    { get { return MonitorTransPropColumnChannel; } }

    public static string MonitorTransColumnDate
    { get { return MonitorTransPropColumnDate; } }

    public static string MonitorTransColumnGMTTime
    { get { return MonitorTransPropColumnGMTTime; } }

    public static string MonitorTransColumnPanel
    { get { return MonitorTransPropColumnPanel; } }

    public static string MonitorTransColumnRecordTime
    { get { return MonitorTransPropColumnRecordTime; } }

    public static string MonitorTransColumnSite
    { get { return MonitorTransPropColumnSite; } }

    /// <summary>
    /// Unlike the columns above, this one reads its own key, so its text can differ from
    /// MonitorTransPropColumnTransCode; the alarm view's column heading follows this one.
    /// </summary>
    public static string MonitorTransColumnTransCode
    { get { return ResourceManager.GetString("MonitorTransColumnTransCode"); } }

    /// <summary>
    /// Reads its own key rather than the property-grid entry; AlarmAckColumnTransSource follows
    /// this value.
    /// </summary>
    public static string MonitorTransColumnTransSource
    { get { return ResourceManager.GetString("MonitorTransColumnTransSource"); } }

    /// <summary>
    /// Reads its own key rather than the property-grid entry; AlarmAckColumnTransTime follows this
    /// value.
    /// </summary>
    public static string MonitorTransColumnTransTime
    { get { return ResourceManager.GetString("MonitorTransColumnTransTime"); } }

    /// <summary>
    /// Reads its own key rather than the property-grid entry; AlarmAckColumnTransType follows this
    /// value.
    /// </summary>
    public static string MonitorTransColumnTransType
    { get { return ResourceManager.GetString("MonitorTransColumnTransType"); } }

    /// <summary>
    /// The id columns read their own keys; the alarm list reuses them through AlarmAckColumnSiteId,
    /// AlarmAckColumnScpId and AlarmAckColumnCardholderId.
    /// </summary>
    public static string MonitorTransColumnSiteId
    { get { return ResourceManager.GetString("MonitorTransColumnSiteId"); } }

    public static string MonitorTransColumnScpId
    { get { return ResourceManager.GetString("MonitorTransColumnScpId"); } }

    public static string MonitorTransColumnCardholderId
    { get { return ResourceManager.GetString("MonitorTransColumnCardholderId"); } }

    public static string MonitorTransColumnFloor
    { get { return ResourceManager.GetString("MonitorTransColumnFloor"); } }
    /// <summary>
    /// Heading for the direction column of the transaction list.
    /// </summary>
    public static string MonitorTransDirection
    { get { return ResourceManager.GetString("MonitorTransDirection"); } }

    /// <summary>
    /// Label for the row count of the transaction list.
    /// </summary>
    public static string MonitorTransRows
    {
      get { return ResourceManager.GetString("MonitorTransRows"); }
    }

    #region Monitor Transaction Toolbar Buttons
    /// <summary>
    /// Pause and resume captions for the same toolbar toggle.
    /// </summary>
    public static string MonitorTransMenuPause
    {
      get { return ResourceManager.GetString("MonitorTransMenuPause"); }
    }

    public static string MonitorTransMenuResume
    {
      get { return ResourceManager.GetString("MonitorTransMenuResume"); }
    }

    public static string MonitorTransMenuFilterOptions
    {
      get { return ResourceManager.GetString("MonitorTransMenuFilterOptions"); }
    }
    #endregion

    #region Add message to indicate panel configuration status
    /// <summary>
    /// Panel status messages shown in the transaction monitor when the stored configuration and the
    /// controller disagree.
    /// </summary>
    public static string MonitorTransPanelResetRequired
    {
      get { return ResourceManager.GetString("MonitorTransPanelResetRequired"); }
    }

    public static string MonitorTransPanelConfigDifferent
    {
      get { return ResourceManager.GetString("MonitorTransPanelConfigDifferent"); }
    }
    #endregion

    #region Communicate Message
    /// <summary>
    /// Status text while the monitor starts communicating.
    /// </summary>
    public static string MonitorTransStatusInitializing
    {
      get { return ResourceManager.GetString("MonitorTransStatusInitializing"); }
    }
    #endregion
    
    public static string MonitorTransNumberOfTransactions
    { 
      // The key has no "MonitorTrans" prefix, unlike the property, so renaming either side must
      // keep the bare "NumberOfTransactions" entry in the table.
      get { return ResourceManager.GetString("NumberOfTransactions"); }
    }
    public static string MonitorTransCapturingTransactions
    { 
      // The key is the bare "CapturingTransactions", not the property name.
      get { return ResourceManager.GetString("CapturingTransactions"); }
    }
    public static string MonitorTransNotCapturingTransactions
    {
      // The key is the bare "NotCapturingTransactions", not the property name.
      get { return ResourceManager.GetString("NotCapturingTransactions"); }
    }
    #endregion Monitor Transaction String

    #region Alarm Ack Trans String

    /// <summary>
    /// Name and description shown for the alarm acknowledgement window in its property window.
    /// </summary>
    public static string AlarmAckPropWindowName
    {
      get { return ResourceManager.GetString("AlarmAckPropWindowName"); }
    }

    public static string AlarmAckPropWindowDescription
    {
      get { return ResourceManager.GetString("AlarmAckPropWindowDescription"); }
    }

    /// <summary>
    /// The alarm-only columns read their own "AlarmAckProp" keys; the shared columns below return
    /// the transaction headings.
    /// </summary>
    public static string AlarmAckPropColumnPriority
    { get { return ResourceManager.GetString("AlarmAckPropColumnPriority"); } }

    public static string AlarmAckPropColumnAcknowledgedBy
    { get { return ResourceManager.GetString("AlarmAckPropColumnAcknowledgedBy"); } }

    public static string AlarmAckPropColumnAcknowledgedDate
    { get { return ResourceManager.GetString("AlarmAckPropColumnAcknowledgedDate"); } }

    public static string AlarmAckPropColumnAcknowledgedGMTTime
    { get { return ResourceManager.GetString("AlarmAckPropColumnAcknowledgedGMTTime"); } }

    /// <summary>
    /// The alarm property grid reuses the transaction property-grid heading, so one resource entry
    /// drives the transaction and alarm grids and the two column lists that delegate to it.
    /// </summary>
    public static string AlarmAckPropColumnCardHolder
    { get { return MonitorTransPropColumnCardHolder; } }

    public static string AlarmAckPropColumnCardNumber
    { get { return MonitorTransPropColumnCardNumber; } }

    public static string AlarmAckPropColumnChannel
    { get { return MonitorTransPropColumnChannel; } }

    public static string AlarmAckPropColumnDate
    { get { return MonitorTransPropColumnDate; } }

    public static string AlarmAckPropColumnGMTTime
    { get { return MonitorTransPropColumnGMTTime; } }

    public static string AlarmAckPropColumnPanel
    { get { return MonitorTransPropColumnPanel; } }

    public static string AlarmAckPropColumnRecordTime
    { get { return MonitorTransPropColumnRecordTime; } }

    public static string AlarmAckPropColumnSite
    { get { return MonitorTransPropColumnSite; } }

    /// <summary>
    /// Follows the transaction property-grid entry, not MonitorTransColumnTransCode, so the alarm
    /// grid and the alarm column list can show different text for the same field.
    /// </summary>
    public static string AlarmAckPropColumnTransCode
    { get { return MonitorTransPropColumnTransCode; } }

    public static string AlarmAckPropColumnTransSource
    { get { return MonitorTransPropColumnTransSource; } }

    /// <summary>
    /// The key uses the "AlarmAckTrans" prefix, not "AlarmAckProp", and AlarmAckColumnFloorNumber
    /// reads this property, so both headings change together.
    /// </summary>
    public static string AlarmAckPropColumnFloorNumber
    { get { return ResourceManager.GetString("AlarmAckTransFloorNumber"); } }

    /// <summary>
    /// The key uses the "AlarmAckTrans" prefix, and AlarmAckColumnFloorName reads this property, so
    /// both headings share this one entry.
    /// </summary>
    public static string AlarmAckPropColumnFloorName
    { get { return ResourceManager.GetString("AlarmAckTransFloorName"); } }

    public static string AlarmAckPropColumnTransTime
    { get { return MonitorTransPropColumnTransTime; } }

    public static string AlarmAckPropColumnTransType
    { get { return MonitorTransPropColumnTransType; } }

    /// <summary>
    /// Title of the alarm acknowledgement window.
    /// </summary>
    public static string AlarmAckWindowName
    {
      get { return ResourceManager.GetString("AlarmAckWindowName"); }
    }

    /// <summary>
    /// The key is "AlarmAckTransPriority", a different entry from the one
    /// AlarmAckPropColumnPriority reads, so the two priority headings can differ per culture.
    /// </summary>
    public static string AlarmAckColumnPriority
    { get { return ResourceManager.GetString("AlarmAckTransPriority"); } }

    /// <summary>
    /// The key is "AlarmAckTransAcknowledgedBy", separate from the property-grid entry.
    /// </summary>
    public static string AlarmAckColumnAcknowledgedBy
    { get { return ResourceManager.GetString("AlarmAckTransAcknowledgedBy"); } }

    /// <summary>
    /// The key is "AlarmAckTransAcknowledgedDate", separate from the property-grid entry.
    /// </summary>
    public static string AlarmAckColumnAcknowledgedDate
    { get { return ResourceManager.GetString("AlarmAckTransAcknowledgedDate"); } }

    /// <summary>
    /// The key is "AlarmAckTransAcknowledgedTime"; there is no property-grid counterpart for this
    /// heading.
    /// </summary>
    public static string AlarmAckColumnAcknowledgedTime
    { get { return ResourceManager.GetString("AlarmAckTransAcknowledgedTime"); } }

    /// <summary>
    /// The key is "AlarmAckTransAcknowledgedGMTTime", separate from the property-grid entry.
    /// </summary>
    public static string AlarmAckColumnAcknowledgedGMTTime
    { get { return ResourceManager.GetString("AlarmAckTransAcknowledgedGMTTime"); } }

    public static string AlarmAckColumnCardHolder
    { get { return MonitorTransPropColumnCardHolder; } }

    public static string AlarmAckColumnCardNumber
    { get { return MonitorTransPropColumnCardNumber; } }

    public static string AlarmAckColumnChannel
    { get { return MonitorTransPropColumnChannel; } }

    public static string AlarmAckColumnDate
    { get { return MonitorTransPropColumnDate; } }

    public static string AlarmAckColumnGMTTime
    { get { return MonitorTransPropColumnGMTTime; } }

    public static string AlarmAckColumnPanel
    { get { return MonitorTransPropColumnPanel; } }

    public static string AlarmAckColumnRecordTime
    { get { return MonitorTransPropColumnRecordTime; } }

    public static string AlarmAckColumnSite
    { get { return MonitorTransPropColumnSite; } }

    /// <summary>
    /// Follows MonitorTransColumnTransCode, which reads its own key, so this heading and
    /// AlarmAckPropColumnTransCode can differ.
    /// </summary>
    public static string AlarmAckColumnTransCode
    { get { return MonitorTransColumnTransCode; } }

    public static string AlarmAckColumnTransSource
    { get { return MonitorTransColumnTransSource; } }

    public static string AlarmAckColumnTransTime
    { get { return MonitorTransColumnTransTime; } }

    public static string AlarmAckColumnTransType
    { get { return MonitorTransColumnTransType; } }

    public static string AlarmAckColumnSiteId
    { get { return MonitorTransColumnSiteId; } }

    public static string AlarmAckColumnScpId
    { get { return MonitorTransColumnScpId; } }

    public static string AlarmAckColumnCardholderId
    { get { return MonitorTransColumnCardholderId; } }

    /// <summary>
    /// Chained through AlarmAckPropColumnFloorNumber, so the "AlarmAckTransFloorNumber" entry is
    /// the only text for both floor-number headings.
    /// </summary>
    public static string AlarmAckColumnFloorNumber
    { get { return AlarmAckPropColumnFloorNumber; } }

    public static string AlarmAckColumnFloorName
    { get { return AlarmAckPropColumnFloorName; } }
    #endregion Alarm Ack Trans String

    #region Acknowladge
    public static string AlarmAckMessageRequiresNotes
    {
      // The key is the bare "AlarmRequiresNotes", without the "AlarmAck" prefix of the property.
      get { return ResourceManager.GetString("AlarmRequiresNotes"); }
    }

    /// <summary>
    /// Text telling the operator that a number of alarms still await attention.
    /// </summary>
    public static string AlarmAckANumberOfAlarmsRequireAttention
    {
      get { return ResourceManager.GetString("AlarmAckANumberOfAlarmsRequireAttention"); }
    }

    /// <summary>
    /// Shown when an action needs the alarm acknowledged first.
    /// </summary>
    public static string MustAcknowledgeFirst
    {
      get { return ResourceManager.GetString("MustAcknowledgeFirst"); }
    }

    /// <summary>
    /// Warning shown when the user lacks permission to acknowledge alarms.
    /// </summary>
    public static string WarningAlarmAckUserPermission
    {
      get { return ResourceManager.GetString("WarningAlarmAckUserPermission"); }
    }
    #endregion

    #region Headers
    ///<summary>Headline 'Warning'</summary>
    ///<value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string HeaderWarning
    {
      // Caption text for warning dialogs.
      get { return ResourceManager.GetString("HeaderWarning"); }
    }

    /// <summary>
    /// Headline for dialog to delete any selected item (Usually used later)
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string HeaderDelete
    {
      // Caption for delete confirmation dialogs.
      get { return ResourceManager.GetString("HeaderDelete"); }
    }

    /// <summary>
    /// Headline for dialog to reset the panel
    /// </summary>
    /// <value></value>
    /// <remarks>params:none</remarks>
    public static string HeaderResetPanel
    {
      get { return ResourceManager.GetString("HeaderResetPanel"); }
    }

    /// <summary>
    /// Dialog headline for panel configuration
    /// </summary>
    /// <value>Resource string</value>
    /// <remarks>params:none</remarks>
    public static string HeaderPanelConfiguration
    {
      get { return ResourceManager.GetString("HeaderPanelConfiguration"); }
    }

    /// <summary>
    /// Caption or prompt for panel initialization.
    /// </summary>
    public static string InitializePanel
    {
      get { return ResourceManager.GetString("InitializePanel"); }
    }

    #endregion

    #region User
    /// <summary>
    /// Prompt asking for sign-in credentials.
    /// </summary>
    public static string EnterCredentials
    {
      get { return ResourceManager.GetString("EnterCredentials"); }
    }

    /// <summary>
    /// Shown when the user name or password is left out.
    /// </summary>
    public static string RequiresUserAndPassword
    {
      get { return ResourceManager.GetString("RequiresUserAndPassword"); }
    }
    #endregion

    #region Transaction Code Allocation
    /// <summary>
    /// Shown when no transaction code remains free to allocate.
    /// </summary>
    public static string AllTranscationCodeAllocated
    {
      get { return ResourceManager.GetString("AllTranscationCodeAllocated"); }
    }

    /// <summary>
    /// Text shown where a list has no entries defined.
    /// </summary>
    public static string NoneDefined
    {
      get { return ResourceManager.GetString("NoneDefined"); }
    }
    #endregion

    #region Aces Utility Error Message

    /// <summary>
    /// Error text for a virtual method that a derived class is expected to override.
    /// </summary>
    public static string VirtualMethodOverrideErrorText
    {
      get { return ResourceManager.GetString("VirtualMethodOverrideErrorText"); }
    }

    /// <summary>
    /// Card number has already been in used text
    /// </summary>
    /// <value></value>
    /// <remarks>params:none</remarks>
    public static string CardNumberAlreadyInUse
    {
      // Message shown when a card number is already assigned; CardAlreadyInUseCaption holds its
      // caption.
      get { return ResourceManager.GetString("CardNumberAlreadyInUse"); }
    }

    public static string CardAlreadyInUseCaption
    {
      // The key is "CardInUseCaption", shorter than the property name.
      get { return ResourceManager.GetString("CardInUseCaption"); }
    }

    /// <summary>
    /// Message shown when card data is already assigned to another card.
    /// </summary>
    public static string CardDataAlreadyInUse
    {
      get { return ResourceManager.GetString("CardDataAlreadyInUse"); }
    }

    /// <summary>
    /// Shown when the current user lacks the rights for an action.
    /// </summary>
    public static string InsufficientRights
    {
      get { return ResourceManager.GetString("InsufficientRights"); }
    }

    /// <summary>
    /// Shown when authentication does not succeed.
    /// </summary>
    public static string DidNotAuthenticate
    {
      get { return ResourceManager.GetString("DidNotAuthenticate"); }
    }
    #endregion
  }
}
