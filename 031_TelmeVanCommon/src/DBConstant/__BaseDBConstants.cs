/*
 * Gathers the literal names that data-access code needs to reach the database: table names,
 * stored-procedure names, procedure parameter names with their leading @, and result-column names,
 * grouped into one class per table or transaction kind. None of the classes has logic or instance
 * state, so callers only read the const fields. A caller picks a procedure name, adds parameters
 * under the SPParam names, runs it, then pulls values from returned rows by the Column names. Each
 * __Type class from __TypeAcr on repeats the same nine header parameters and adds its own detail
 * fields. Because these are consts, each value is compiled into every caller, so a changed value
 * needs those callers rebuilt.
 */
using System;

namespace TelmeVan.Common.DBConstant
{
    public class __SysUser
    {
        public const string TableSysUser = "SysUser"; 
        public const string SPCreateSysUser = "ID_SysUserCreate"; 
        public const string SPReadSysUser = "ID_SysUserRead"; 
        public const string SPReadSysUserByName = "ID_SysUserReadByName";
        public const string SPUpdateSysUser = "ID_SysUserUpdate"; 
        public const string SPDeleteSysUser = "ID_SysUserDelete"; 
        public const string SPLookupSysUser = "ID_SysUserLookup";
        public const string SPLookupSysUserByType = "ID_SysUserLookupByType";
        /// <summary>
        /// The constant name and the procedure name are worded differently here (ReadUserProduct
        /// versus SysUserReadProduct). Search by the string value, not the constant name, when
        /// tracing which procedure a caller runs.
        /// </summary>
        public const string SPReadUserProduct = "ID_SysUserReadProduct";

        public const string SPParamUserID = "@User_ID";
        public const string SPParamName = "@Name";
        public const string SPParamFullName = "@FullName";
        public const string SPParamSalt = "@Salt";
        public const string SPParamPassword = "@Password";
        public const string SPParamEmail = "@Email";
        public const string SPParamActivation = "@Activation";
        public const string SPParamExpires = "@Expires";
        public const string SPParamScreenDesignID = "@ScreenDesign_ID";
        public const string SPParamUserTypeID = "@UserType_ID";

        /// <summary>
        /// Column names used to read values out of rows returned by the procedures above. The
        /// strings must match the returned column headers exactly, or a lookup by name will not
        /// find the column.
        /// </summary>
        public const string ColumnUserID = "User_ID"; 
        public const string ColumnName = "Name";
        public const string ColumnFullName = "FullName"; 
        public const string ColumnSalt = "Salt"; 
        public const string ColumnPassword = "Password"; 
        public const string ColumnEmail = "Email"; 
        public const string ColumnActivation = "Activation"; 
        public const string ColumnExpires = "Expires"; 
        public const string ColumnScreenDesignID = "ScreenDesign_ID"; 
        public const string ColumnUserTypeID = "UserType_ID"; 
    }

    /// <summary>
    /// Holds only the table name and its TimeFormat_ID key, as both a parameter and a column. No
    /// procedure names are kept for this table, so any procedure call that uses them gets its name
    /// from elsewhere.
    /// </summary>
    public class __TimeFormat
    {
        public const string TableTimeFormat = "TimeFormat"; 

        public const string SPParamTimeFormatID = "@TimeFormat_ID";
        public const string ColumnTimeFormatID = "TimeFormat_ID";
    }

    public class __TimePeriods
    {
        public const string TableTimePeriods = "TimePeriods"; 
        /// <summary>
        /// Create and update resolve to the same procedure, ID_TimePeriodsCreateUpdate, so a call
        /// through either constant runs the same database code. If one value is changed without the
        /// other, creates and updates would start going to different procedures.
        /// </summary>
        public const string SPCreateTimePeriods = "ID_TimePeriodsCreateUpdate"; 
        public const string SPReadTimePeriods = "ID_TimePeriodsRead"; 
        public const string SPUpdateTimePeriods = "ID_TimePeriodsCreateUpdate"; 
        public const string SPDeleteTimePeriods = "ID_TimePeriodsDelete";
        /// <summary>
        /// This procedure name uses the singular stem TimePeriod, unlike the TimePeriods stem of
        /// the other procedures in this class, so it cannot be built by pattern from the table
        /// name.
        /// </summary>
        public const string SPSerializedReadTimePeriods = "ID_TimePeriodReadSerialized";  

        public const string SPParamTimePeriodID = "@TimePeriod_ID"; 
        public const string SPParamName = "@Name"; 
        public const string SPParamDescription = "@Description";
        public const string SPParamData = "@Data"; 

        public const string ColumnTimePeriodID = "TimePeriod_ID"; 
        public const string ColumnName = "Name"; 
        public const string ColumnDescription = "Description";
        public const string ColumnData = "Data";
    }
    /// <summary>
    /// Holds procedure names for reading, creating and updating TS field actions and for reading
    /// and updating TS print fields, plus the columns those reads return. The class has no table
    /// name and no parameter constants, so callers that pass arguments to these procedures take the
    /// parameter names from elsewhere.
    /// </summary>
    public class __DateTimeStamp
    {
        public const string SPTSFieldActionRead = "ID_TSFieldActionRead";
        public const string SPTSFieldActionCreate = "ID_TSFieldActionCreate";
        public const string SPTSFieldActionUpdate = "ID_TSFieldActionUpdate";
        public const string SPTSPrintFieldUpdate = "ID_TSPrintFieldUpdate";
        public const string SPTSPrintFieldRead = "ID_TSPrintFieldRead";

        public const string ColumnTable = "TableName";
        public const string ColumnField = "FieldName";
        /// <summary>
        /// This column is spelled Format_id with a lower-case id, unlike the _ID columns elsewhere
        /// in this file. Read it through this constant rather than retyping the pattern.
        /// </summary>
        public const string ColumnFormatid = "Format_id";
        public const string ColumnTSActionsID = "TSAction_ID";
        public const string ColumnName = "Name";
        public const string ColumnDescription = "Description";
    }

    /// <summary>
    /// Names for the time-zone table: create, read, update and delete procedures, and a lookup
    /// keyed on access level. A time zone carries a mode through TimeZoneMode_ID and an override
    /// flag.
    /// </summary>
    public class __TimeZone
    {
        public const string TableTimeZone = "TimeZone"; 
        public const string SPCreateTimeZone = "ID_TimeZoneCreate"; 
        public const string SPReadTimeZone = "ID_TimeZoneRead"; 
        public const string SPUpdateTimeZone = "ID_TimeZoneUpdate"; 
        public const string SPDeleteTimeZone = "ID_TimeZoneDelete"; 
        public const string SPLookupTimeZoneAccessLevel = "ID_TimeZoneAccessLevelLookup";

        public const string SPParamTimeZoneID = "@TimeZone_ID"; 
        public const string SPParamTimeZoneModeID = "@TimeZoneMode_ID"; 
        public const string SPParamTimeZoneOverride = "@TimeZoneOverride"; 
    
        public const string ColumnTimeZoneID = "TimeZone_ID";
        public const string ColumnTimeZoneModeID = "TimeZoneMode_ID";
        public const string ColumnTimeZoneOverride = "IsOverride";
        public const string ColumnName = "Name";

        /// <summary>
        /// This is a text value, not a database identifier: a hyphen, a space, then OVR. Appended
        /// straight onto a name such as "Lobby", it gives "Lobby- OVR", with no space before the
        /// hyphen.
        /// </summary>
        public const string TimeZoneOverrideNameSuffix = "- OVR";
    }

    /// <summary>
    /// Names for time-zone intervals. The table is TimeZoneInterval, but the procedures use the
    /// shorter TimeInterval stem. Each interval row holds TimeZone_ID, the same name that
    /// __TimeZone uses for its key, together with a day mask, start and end times and an enable
    /// flag, each with a parameter and a column of the same stem.
    /// </summary>
    public class __TimeZoneInterval
    {
        public const string TableTimeZoneInterval = "TimeZoneInterval"; 
        public const string SPCreateTimeInterval = "ID_TimeIntervalCreate"; 
        public const string SPReadTimeInterval = "ID_TimeIntervalRead"; 
        public const string SPUpdateTimeInterval = "ID_TimeIntervalUpdate"; 
        public const string SPDeleteTimeInterval = "ID_TimeIntervalDelete"; 

        public const string SPParamIntervalID = "@Interval_ID"; 
        public const string SPParamTimeZoneID = "@TimeZone_ID"; 
        public const string SPParamDayMask = "@DayMask"; 
        public const string SPParamStartTime = "@StartTime"; 
        public const string SPParamEndTime = "@EndTime"; 
        public const string SPParamEnable = "@Enable"; 
    
        public const string ColumnIntervalID = "Interval_ID";
        public const string ColumnTimeZoneID = "TimeZone_ID";
        public const string ColumnDayMask = "DayMask"; 
        public const string ColumnStartTime = "StartTime"; 
        public const string ColumnEndTime = "EndTime"; 
        public const string ColumnEnable = "Enable"; 
    }
    /// <summary>
    /// Holds only the table name and the TimeZoneMode_ID key, which has the same value as
    /// __TimeZone.SPParamTimeZoneModeID and ColumnTimeZoneModeID.
    /// </summary>
    public class __TimeZoneMode
    {
        public const string TableTimeZoneMode = "TimeZoneMode";

        public const string SPParamTimeZoneModeID = "@TimeZoneMode_ID";
    
        public const string ColumnTimeZoneModeID = "TimeZoneMode_ID";
    }

    /// <summary>
    /// Holds only the table name and its ToneSequence_ID key, as a parameter and a column. No
    /// procedure names are kept for it.
    /// </summary>
    public class __ToneSequence
    {
        public const string TableToneSequence = "ToneSequence"; 

        public const string SPParamToneSequenceID = "@ToneSequence_ID";
        public const string ColumnToneSequenceID = "ToneSequence_ID"; 
    }

    /// <summary>
    /// Names for the transaction display-state table, which has one read procedure. A row is
    /// described by source type, transaction code and transaction type, along with a display-state
    /// ID. Each of these four has a parameter and a column whose values differ only by the leading
    /// @.
    /// </summary>
    public class __Transaction_DisplayState
    {
        public const string TableTtransaction_DisplayState = "Transaction_DisplayState"; 
        public const string SPReadTransactionDisplayState = "ID_TransactionDisplayStateRead";

        public const string SPParamSoureTypeID = "@SourceType_ID";
        public const string SPParamTranCode = "@Tran_Code";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamDisplayStateID = "@Display_State_ID";
        public const string ColumnSoureTypeID = "SourceType_ID";
        public const string ColumnTranCode = "Tran_Code";
        public const string ColumnTransactionTypeID = "TransactionType_ID";
        public const string ColumnDisplayStateID = "Display_State_ID"; 
    }

    /// <summary>
    /// Names for transaction codes. One procedure returns the codes for a given source type and
    /// transaction type, and another reads codes tied to SIO communication status. The parameters
    /// cover a code's description ID and whether it is a software code.
    /// </summary>
    public class __TransactionCode
    {
        public const string SPGetTransactionCodesGivenSourceAndTransactionType = "ID_GetTransactionCodesGivenSourceAndTransactionType";
        public const string SPReadSioCommTransactions = "ID_TransactionCodeReadSioCommStatus";

        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamSourceTypeID = "SourceType_ID";
        public const string SPParamTranCode = "@Tran_Code";
        public const string SPParamTransactionCodeDescriptionID = "@TransactionCodeDescription_ID";
        public const string SPParamIsSoftwareCode = "@IsSoftwareCode";
        public const string SPParamIncludeSoftwareTransactions = "@IncludeSoftwareTransactions";

        public const string ColumnSourceTypeID = "SourceType_ID";
        public const string ColumnTransactionTypeID = "TransactionType_ID";
        public const string ColumnTranCode = "Tran_Code";
        public const string ColumnTransactionCodeDescriptionID = "TransactionCodeDescription_ID";
        public const string ColumnIsSoftwareCode = "IsSoftwareCode";
        /// <summary>
        /// CodeMap has no matching parameter in this class, so it is only read from returned rows,
        /// never sent.
        /// </summary>
        public const string ColumnCodeMap = "CodeMap";
    }

    /// <summary>
    /// Names for the table that holds transaction-code descriptions, with its key and a Description
    /// column. The procedure constant is named SPReadTransactionCode and its value is
    /// ID_TransactionCodeRead, even though it lives in the description class.
    /// </summary>
    public class __TransactionCodeDescription
    {
        public const string TableTransactionCodeDescription = "TransactionCodeDescription"; 
        public const string SPReadTransactionCode = "ID_TransactionCodeRead";

        public const string SPParamTransactionCodeDescriptionID = "@TransactionCodeDescription_ID";
        public const string ColumnTransactionCodeDescriptionID = "TransactionCodeDescription_ID"; 
        public const string ColumnDescription = "Description";
    }

    /// <summary>
    /// Names for the transaction header. Its first nine parameters (SCP, serial number, transaction
    /// and GMT times, source type, source, transaction type, code and transaction ID) are the same
    /// set that each __Type class below repeats. It also has further parameters for site, channel,
    /// point, cardholder, icon, record and local time, and the description texts.
    /// </summary>
    public class __TransactionHeader
    {
        public const string TableTransactionHeader = "TransactionHeader";

        /// <summary>
        /// Two separate read procedures for transactions. Check which columns each returns before
        /// moving a caller from one to the other, because the column list below does not say which
        /// procedure supplies which column.
        /// </summary>
        public const string SPReadTransaction = "ID_TransRead"; 
        public const string SPReadTransFast = "ID_FastTransRead";

        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamPanelName = "@PanelName";
        public const string SPParamSerialNumber = "@Serial_Number";
        public const string SPParamTransTime = "@Trans_Time"; 
        public const string SPParamGMTTime = "@GMT_Time";
        public const string SPParamSourceTypeID = "@SourceType_ID"; 
        public const string SPParamSourceID = "@Source_ID"; 
        public const string SPParamTransactionTypeID = "@TransactionType_ID"; 
        public const string SPParamTranCode = "@Tran_Code"; 
        public const string SPParamSysUser = "@SysUser";
        public const string SParamSysMachine = "@SysMachine"; 
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string SPParamSiteId = "@siteID";
        public const string SPParamSiteName = "@SiteName";
        public const string SPParamChannelId = "@channelID";
        public const string SPParamChannelName = "@ChannelName";
        public const string SPParamNamespaceId = "@NameSpace_ID";
        public const string SPParamPointId = "@PointID";
        public const string SPParamPointName = "@PointName";
        public const string SPParamCardholderId = "@CardholderId";
        public const string SPParamCardholderName = "@CardholderName";
        public const string SPParamIconId = "@IconId";
        public const string SPParamRecordTime = "@RecordTime";
        public const string SPParamLocalTime = "@LocalTime";
        public const string SPParamTypeDescription = "@TypeDescription";
        public const string SPParamTranCodeDescription = "@TranCodeDescription";

        public const string ColumnTransactionID = "Transaction_ID";
        public const string ColumnSITEID = "SITE_ID";
        public const string ColumnSITEName = "SITE_Name";
        public const string ColumnChannelID = "Channel_ID";
        public const string ColumnChannelName = "Channel_Name";
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnSCPName = "SCP_Name";
        public const string ColumnSerialNumber = "Serial_Number";
        public const string ColumnTransTime = "Trans_Time";
        public const string ColumnGMTTime = "GMT_Time";
        public const string ColumnRecordTime = "Record_Time";
        public const string ColumnSourceTypeID = "SourceType_ID";
        public const string ColumnSourceDBID = "Source_DB_ID";
        public const string ColumnSourceName = "Source_Name";
        public const string ColumnSourceID = "Source_ID";
        public const string ColumnTransactionTypeID = "TransactionType_ID";
        /// <summary>
        /// The code column here is TranCode without an underscore, while __Transaction_DisplayState
        /// and __TransactionCode name it Tran_Code. A column constant from one class cannot stand
        /// in for the same-named one in another.
        /// </summary>
        public const string ColumnTranCode = "TranCode";
        public const string ColumnSourceDescription = "SourceDescription"; 
        public const string ColumnTypeDescription = "TypeDescription"; 
        public const string ColumnTranCodeDescription = "TranCodeDescription"; 
        public const string ColumnNameSpaceID = "NameSpace_ID";
        public const string ColumnCardHolderID = "CardHolder_ID";
        /// <summary>
        /// Card_Number, ElevatorFloor, UserDescription, Dept_Name and Company have no matching
        /// parameter in this class. Like SourceDescription and Source_Name above, they only come
        /// back in returned rows.
        /// </summary>
        public const string ColumnCardNumber = "Card_Number";
        public const string ColumnCardHolderName = "CardHolder_Name";
        public const string ColumnIconID = "Icon_ID";
        public const string ColumnElevatorFloor = "ElevatorFloor";
        public const string ColumnUserDescription = "UserDescription"; 
        public const string ColumnDepartmentName = "Dept_Name";
        public const string ColumnCompany = "Company";
    }

    /// <summary>
    /// Names for transaction source types: a lookup procedure and a read that filters by UI_ID. The
    /// rows carry a name, a description and a MonitorDefault column, which also appears in
    /// __TransactionType.
    /// </summary>
    public class __TransactionSourceType
    {
        public const string TableTransSourceType = "TransactionSourceType"; 
        public const string SPTransSourceTypeLookup = "ID_TransSourceTypeLookup"; 
        /// <summary>
        /// The constant keeps the underscore that appears in the procedure name,
        /// ID_TransactionSourceType_ReadForUIID.
        /// </summary>
        public const string SPTransactionSourceType_ReadForUIID = "ID_TransactionSourceType_ReadForUIID";

        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamUI_ID = "@UI_ID";
        public const string ColumnSourceTypeID = "SourceType_ID";    
        public const string ColumnName = "Name"; 
        public const string ColumnDescription = "Description"; 
        public const string ColumnMonitorDefault = "MonitorDefault"; 
        public const string ColumnUI_ID = "UI_ID";    
    }

    /// <summary>
    /// Names for transaction types: one lookup procedure, the TransactionType_ID key, and name,
    /// description and MonitorDefault columns.
    /// </summary>
    public class __TransactionType
    {
        public const string TableTransactionType = "TransactionType"; 
        public const string SPTransTypeLookup = "ID_TransTypeLookup"; 

        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string ColumnTransactionTypeID = "TransactionType_ID"; 
        public const string ColumnName = "Name"; 
        public const string ColumnDescription = "Description"; 
        public const string ColumnMonitorDefault = "MonitorDefault";
    }

    /// <summary>
    /// Names for the table that pairs transaction-type IDs with source-type IDs, and the lookup
    /// procedure that reads it.
    /// </summary>
    public class __TransactionTypeSource
    {
        public const string TableTransactionTypeSource = "TransactionTypeSource"; 
        /// <summary>
        /// This constant has the same name, SPTransTypeLookup, as the one in __TransactionType, but
        /// its value is ID_transactionSourcetypeLookup. Callers have to qualify it with the class
        /// name to get this procedure.
        /// </summary>
        public const string SPTransTypeLookup = "ID_transactionSourcetypeLookup"; 

        public const string ColumnTransactionTypeID = "TransactionType_ID";
        public const string ColumnSourceTypeID = "SourceType_ID";
        /// <summary>
        /// Both name constants hold "Name", so they select the same column in a returned row. The
        /// only other text column listed is Description.
        /// </summary>
        public const string ColumnTransactionSourceTypeName = "Name"; 
        public const string ColumnTransactionTypeName = "Name"; 
        public const string ColumnTransactionTypeDescription = "Description"; 
    }

    /// <summary>
    /// First of the transaction-type classes. Create takes the nine header parameters plus the ACR
    /// actl flags, prior flags and prior mode, and read returns them by the columns below. The
    /// columns list Transaction_ID and the three ACR fields but none of the header fields that were
    /// passed in.
    /// </summary>
    public class __TypeAcr
    {
        public const string TableTypeAcr = "TypeACR";

        public const string SPCreateTransAcr = "ID_TransAcrCreate";
        public const string SPReadTransAcr = "ID_TransAcrRead";

        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamSerialNumber = "@Serial_Number";
        public const string SPParamTransTime = "@Trans_Time";
        public const string SPParamGMTTime = "@GMT_Time";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamSourceID = "@Source_ID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamTranCode = "@Tran_Code";
        public const string SPParamTypeAcrActlFlags = "@Actl_Flags";
        public const string SPParamTypeAcrPriorFlags = "@Prior_Flags";
        public const string SPParamTypeAcrPriorMode = "@Prior_Mode";
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string ColumnTransactionID = "Transaction_ID";
        public const string ColumnTypeAcrActlFlags = "Actl_Flags";
        public const string ColumnTypeAcrPriorFlags = "Prior_Flags";
        public const string ColumnTypeAcrPriorMode = "Prior_Mode";
    }

    /// <summary>
    /// Same header parameters as __TypeAcr. The detail fields are the extended-feature type, the
    /// hardware type, the feature point, the current and prior status, a data field and a feature
    /// status. Each detail parameter has a column with the same stem.
    /// </summary>
    public class __TypeAcrExtFeatureCoS
    {
        public const string TableTypeAcrExtFeatureCoS = "TypeAcrExtFeatureCoS";

        public const string SPCreateTransAcrExtFeatureCoS = "ID_TransAcrExtFeatureCoSCreate";
        public const string SPReadTransAcrExtFeatureCoS = "ID_TransAcrExtFeatureCoSRead";

        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamSerialNumber = "@Serial_Number";
        public const string SPParamTransTime = "@Trans_Time";
        public const string SPParamGMTTime = "@GMT_Time";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamSourceID = "@Source_ID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamTranCode = "@Tran_Code";
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string SPParamExtFeatureType = "@ExtFeatureType";
        public const string SPParamHardwareType = "@HardwareType";
        public const string SPParamExtFeaturePoint = "@ExtFeaturePoint";
        public const string SPParamStatus = "@Status";
        public const string SPParamStatusPrior = "@StatusPrior";
        public const string SPParamExtFeatureData = "@ExtFeatureData";
        public const string SPParamExtFeatureStatus = "@ExtFeatureStatus";
        public const string ColumnTransactionID = "Transaction_ID";
        public const string ColumnExtFeatureType = "ExtFeatureType";
        public const string ColumnHardwareType = "HardwareType";
        public const string ColumnExtFeaturePoint = "ExtFeaturePoint";
        public const string ColumnStatus = "Status";
        public const string ColumnStatusPrior = "StatusPrior";
        public const string ColumnExtFeatureData = "ExtFeatureData";
        public const string ColumnExtFeatureStatus = "ExtFeatureStatus";
    }

    /// <summary>
    /// Like __TypeAcrExtFeatureCoS but without ExtFeaturePoint, Status and StatusPrior. It keeps
    /// only the feature type, hardware type, data and feature-status fields.
    /// </summary>
    public class __TypeAcrExtFeatureStls
    {
        public const string TableTypeAcrExtFeatureStls = "TypeAcrExtFeatureStls";

        public const string SPCreateTransAcrExtFeatureStls = "ID_TransAcrExtFeatureStlsCreate";
        public const string SPReadTransAcrExtFeatureStls = "ID_TransAcrExtFeatureStlsRead";

        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamSerialNumber = "@Serial_Number";
        public const string SPParamTransTime = "@Trans_Time";
        public const string SPParamGMTTime = "@GMT_Time";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamSourceID = "@Source_ID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamTranCode = "@Tran_Code";
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string SPParamExtFeatureType = "@ExtFeatureType";
        public const string SPParamHardwareType = "@HardwareType";
        public const string SPParamExtFeatureData = "@ExtFeatureData";
        public const string SPParamExtFeatureStatus = "@ExtFeatureStatus";
        public const string ColumnTransactionID = "Transaction_ID";
        public const string ColumnExtFeatureType = "ExtFeatureType";
        public const string ColumnHardwareType = "HardwareType";
        public const string ColumnExtFeatureData = "ExtFeatureData";
        public const string ColumnExtFeatureStatus = "ExtFeatureStatus";
    }

    public class __TypeActivate
    {
        public const string TableTypeActivate = "TypeActivate";

        public const string SPCreateTransActivate = "ID_TransActivateCreate";
        public const string SPReadTransActivate = "ID_TransActivateRead";

        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamSerialNumber = "@Serial_Number";
        public const string SPParamTransTime = "@Trans_Time";
        public const string SPParamGMTTime = "@GMT_Time";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamSourceID = "@Source_ID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamTranCode = "@Tran_Code";
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string SPParamIsGlobal = "@IsGlobal";
        public const string SPParamIgnoredByUser = "@IgnoredByUser";
        public const string ColumnTransactionID = "Transaction_ID";
    }

    /// <summary>
    /// A lone parameter name with no table, procedure or column. Its constant name starts with
    /// Param, not SPParam, and which procedures accept it is not fixed here.
    /// </summary>
    public class __SystemGenerated
    {
        public const string ParamSystemGeneratedFlag = "@SystemGeneratedFlag";
    }

    /// <summary>
    /// Area transactions add an area status flag, an occupancy count, a special occupancy count and
    /// a prior status flag to the header parameters.
    /// </summary>
    public class __TypeArea
    {
        public const string TableTypeArea = "TypeArea";

        public const string SPCreateTransArea = "ID_TransAreaCreate";
        public const string SPReadTransArea = "ID_TransAreaRead";

        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamSerialNumber = "@Serial_Number";
        public const string SPParamTransTime = "@Trans_Time";
        public const string SPParamGMTTime = "@GMT_Time";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamSourceID = "@Source_ID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamTranCode = "@Tran_Code";
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string SPParamAreaStatusFlag = "@AreaStatusFlag";
        public const string SPParamOccupancyCount = "@OccupancyCount";
        public const string SPParamOccupancyCountSpecial = "@OccupancyCountSpecial";
        public const string SPParamPriorStatusFlag = "@PriorStatusFlag";
        public const string ColumnTransactionID = "Transaction_ID";
        public const string ColumnOccupancyCount = "OccupancyCount";
        public const string ColumnOccupancyCountSpecial = "OccupancyCountSpecial";
        public const string ColumnPriorStatusFlag = "PriorStatusFlag";
    }

    public class __TypeASCII
    {
        public const string TableTypeASCII = "TypeASCII";

        public const string SPCreateTransASCII = "ID_TransASCIICreate";
        public const string SPReadTransASCII = "ID_TransASCIIRead";

        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamSerialNumber = "@Serial_Number";
        public const string SPParamTransTime = "@Trans_Time";
        public const string SPParamGMTTime = "@GMT_Time";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamSourceID = "@Source_ID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamTranCode = "@Tran_Code";
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string SPParamCharBuffer = "@CharBuffer";
        public const string ColumnTransactionID = "Transaction_ID";
        public const string ColumnCharBuffer = "CharBuffer";
    }

    public class __TypeAsset
    {
        public const string TableTypeAsset = "TypeAsset";

        public const string SPCreateTransAsset = "ID_TransAssetCreate";
        public const string SPReadTransAsset = "ID_TransAssetRead";

        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamSerialNumber = "@Serial_Number";
        public const string SPParamTransTime = "@Trans_Time";
        public const string SPParamGMTTime = "@GMT_Time";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamSourceID = "@Source_ID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamTranCode = "@Tran_Code";
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string SPParamAssetID = "@Asset_ID";
        public const string SPParamCardHolderTranType = "@CardHolder_Tran_Type";
        public const string SPParamCardHolderTranCode = "@CardHolder_Tran_Code";
        public const string SPParamCardHolderID = "@CardHolder_ID";
        public const string ColumnTransactionID = "Transaction_ID";
        public const string ColumnCardHolderTranType = "CardHolder_Tran_Type";
        public const string ColumnCardHolderTranCode = "CardHolder_Tran_Code";
        public const string ColumnCardHolderID = "CardHolder_ID";
    }

    /// <summary>
    /// The procedure names for this class contain Asset (ID_TransAssetBio1Create,
    /// ID_TransAssetBio1Read), so they cannot be built from the class or table name. The detail
    /// fields are a score, a template size, a template and a card number, each with a matching
    /// column.
    /// </summary>
    public class __TypeBio1
    {
        public const string TableTypeBio1 = "TypeBio1";

        public const string SPCreateTransBio1 = "ID_TransAssetBio1Create";
        public const string SPReadTransBio1 = "ID_TransAssetBio1Read";

        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamSerialNumber = "@Serial_Number";
        public const string SPParamTransTime = "@Trans_Time";
        public const string SPParamGMTTime = "@GMT_Time";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamSourceID = "@Source_ID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamTranCode = "@Tran_Code";
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string SPParamScore = "@Score";
        public const string SPParamTemplateSize = "@TemplateSize";
        public const string SPParamBioTemplate = "@BioTemplate";
        public const string SPParamCardNumber = "@CardNumber";
        public const string ColumnTransactionID = "Transaction_ID";
        public const string ColumnScore = "Score";
        public const string ColumnTemplateSize = "TemplateSize";
        public const string ColumnBioTemplate = "BioTemplate";
        public const string ColumnCardNumber = "CardNumber";
    }

    public class __TypeCardBcd
    {
        public const string TableTypeCardBcd = "TypeCardBcd";

        public const string SPCreateTypeCardBcd = "ID_TransCardBcdCreate";
        public const string SPReadTypeCardBcd = "ID_TransCardBcdRead";

        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamSerialNumber = "@Serial_Number";
        public const string SPParamTransTime = "@Trans_Time";
        public const string SPParamGMTTime = "@GMT_Time";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamSourceID = "@Source_ID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamTranCode = "@Tran_Code";
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string SPParamTypeCardBcdDigitCount = "@Digit_Count";
        public const string SPParamTypeCardBcdBcdArray = "@Bcd_Array";
        public const string ColumnTransactionID = "Transaction_ID";
        public const string ColumnTypeCardBcdDigitCount = "Digit_Count";
        public const string ColumnTypeCardBcdBcdArray = "Bcd_Array";
    }

    public class __TypeCardBin
    {
        public const string TableTypeCardBin = "TypeCardBin";

        public const string SPCreateTypeCardBin = "ID_TransCardBinCreate";
        public const string SPReadTypeCardBin = "ID_TransCardBinRead";

        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamSerialNumber = "@Serial_Number";
        public const string SPParamTransTime = "@Trans_Time";
        public const string SPParamGMTTime = "@GMT_Time";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamSourceID = "@Source_ID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamTranCode = "@Tran_Code";
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string SPParamTypeCardBinBitCount = "@Bit_Count";
        public const string SPParamTypeCardBinBitArray = "@Bit_Array";
        public const string ColumnTransactionID = "Transaction_ID";
        public const string ColumnTypeCardBinBitCount = "Bit_Count";
        public const string ColumnTypeCardBinBitArray = "Bit_Array";
    }

    /// <summary>
    /// Full card transactions add a format number, facility code, card number, issue code and floor
    /// number to the header parameters. Each of the five has a column with the same stem.
    /// </summary>
    public class __TypeCardFull
    {
        public const string TableTypeCardFull = "TypeCardFull";

        public const string SPCreateTypeCardFull = "ID_TransCardFullCreate";
        public const string SPReadTypeCardFull = "ID_TransCardFullRead";

        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamSerialNumber = "@Serial_Number";
        public const string SPParamTransTime = "@Trans_Time";
        public const string SPParamGMTTime = "@GMT_Time";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamSourceID = "@Source_ID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamTranCode = "@Tran_Code";
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string SPParamTypeCardFullFormatNumber = "@Format_Number";
        public const string SPParamTypeCardFullFacilityCode = "@Facility_Code";
        public const string SPParamTypeCardFullCardNumber = "@Card_Number";
        public const string SPParamTypeCardFullIssueCode = "@Issue_Code";
        public const string SPParamTypeCardFullFloorNumber = "@Floor_Number";
        public const string ColumnTransactionID = "Transaction_ID";
        public const string ColumnTypeCardFullFormatNumber = "Format_Number";
        public const string ColumnTypeCardFullFacilityCode = "Facility_Code";
        public const string ColumnTypeCardFullCardNumber = "Card_Number";
        public const string ColumnTypeCardFullIssueCode = "Issue_Code";
        public const string ColumnTypeFloorNumber = "Floor_Number";
    }

    /// <summary>
    /// Holds the same fields as __TypeCardFull minus the facility code and issue code: just the
    /// format number, card number and floor number.
    /// </summary>
    public class __TypeCardID
    {
        public const string TableTypeCardID = "TypeCardID";

        public const string SPCreateTypeCardID = "ID_TransCardIDCreate";
        public const string SPReadTypeCardID = "ID_TransCardIDRead";

        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamSerialNumber = "@Serial_Number";
        public const string SPParamTransTime = "@Trans_Time";
        public const string SPParamGMTTime = "@GMT_Time";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamSourceID = "@Source_ID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamTranCode = "@Tran_Code";
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string SPParamTypeCardIDFormatNumber = "@Format_Number";
        public const string SPParamTypeCardIDCardNumber = "@Card_Number";
        public const string SPParamTypeCardIDFloorNumber = "@Floor_Number";
        public const string ColumnTransactionID = "Transaction_ID";
        public const string ColumnTypeCardIDFormatNumber = "Format_Number";
        public const string ColumnTypeCardIDCardNumber = "Card_Number";
        public const string ColumnTypeCardIDFloorNumber = "Floor_Number";
    }

    public class __TypeCOS
    {
        public const string TableTypeCOS = "TypeCOS";

        public const string SPCreateTransCOS = "ID_TransCOSCreate";
        public const string SPReadTransCos = "ID_TransCOSRead";

        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamSerialNumber = "@Serial_Number";
        public const string SPParamTransTime = "@Trans_Time";
        public const string SPParamGMTTime = "@GMT_Time";
        public const string SPParamSourceTypeID = "@SourceType_ID";
        public const string SPParamSourceID = "@Source_ID";
        public const string SPParamTransactionTypeID = "@TransactionType_ID";
        public const string SPParamTranCode = "@Tran_Code";
        public const string SPParamInitialTransCode = "@InitialTransCode";
        public const string SPParamStatus = "@Status";
        public const string SPParamOldStatus = "@Old_Status";
        public const string SPParamTransactionID = "@Transaction_ID";
        public const string ColumnTransactionID = "Transaction_ID";
        public const string ColumnStatus = "Status";
        public const string ColumnOldStatus = "Old_Status";
    }
}
