namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command for SCP Specification
    /// </summary>
    public class __Cmd_1107
    {
        /// <summary>
        /// The column names here are mostly upper case with underscores, and they must be spelled
        /// exactly as shown.
        /// </summary>
        public const string TableMERC_CMD_SCP_SCP = "MERC_CMD_SCP_SCP";
        public const string SPCommandSCPDeviceSpecification = "ID_Command_1107";
        public const string SPParamSCPID = "@SCP_ID";

        /// <summary>
        /// GMT offset, DST ID and time zone region come back together with the capacity counts.
        /// </summary>
        public const string ColumnGMTOffset = "GMT_Offset";
        public const string ColumnDSTId = "DSTId";
        public const string ColumnSCPID = "SCP_ID";
        /// <summary>
        /// The serial number is split into a low part and a high part, and a reader has to
        /// recombine the two.
        /// </summary>
        public const string ColumnSerNumLow = "SER_NUM_LOW";          /* Low part of SER_NUM       */
        public const string ColumnSerNumHigh = "SER_NUM_HIGH";         /* High part of SER_NUM      */
        public const string ColumnRevMajor = "REV_MAJOR";            /* Major Rev no. of code     */
        public const string ColumnRevMinor = "REV_MINOR";            /* Minor Rev no. of code     */
        public const string ColumnMSPPorts = "MSP_PORTS";            /* MSP Ports in the panel    */
        public const string ColumnTransactions = "TRANSACTIONS";        /* The Number of Transactions */
        public const string ColumnNumOfSIOs = "NUM_OF_SIOS";          /* Number of SIOs            */
        public const string ColumnNumOfInput = "NUM_OF_INPUTS";        /* Number of Inputs          */
        public const string ColumnNumOfOutput = "NUM_OF_OUTPUTS";       /* Number of Outputs         */
        public const string ColumnNumOfReader = "NUM_OF_READERS";       /* Number of Readers         */
        public const string ColumnNumOfMonitorPoint = "NUM_OF_MONITORPOINTS"; /* Number of MonitorPoints  */
        public const string ColumnNumOfControlPoints = "NUM_OF_CONTROLPOINTS";/* Number of ControlPoints  */
        public const string ColumnNumOfACRs = "NUM_OF_ACRS";          /* Number of ACRs            */
        /* The total Number of Access Levels available in this system */
        public const string ColumnNumOfAccessLevels = "NUM_OF_ACCESSLEVELS";
        /* The total number of Access Level timezones available      */
        public const string ColumnNumOfAccessLevelTimezones = "NUM_ACCESSLEVELTIMEZONES";
        public const string ColumnTimeZoneRegionId = "TimeZoneRegionId";
        public const string ColumnNumOfTriggers = "NUM_OF_TRIGGERS"; /* Number of Triggers        */
        /* Number of Procedures      */
        public const string ColumnNumOfProcedures = "NUM_OF_PROCEDURES";
        public const string ColumnNumOfTimeZones = "NUM_OF_TIMEZONES";  /* Number of TimeZones       */
        public const string ColumnNumOfHolidays = "NUM_OF_HOLIDAYS";   /* Number of Holidays        */
        /* Number of Monitor Point Groups */
        public const string ColumnNumOfMonitorPointGroups = "NUM_OF_MONITORGROUPS";
        public const string ColumnTransLimit = "TRANSLIMIT";          /* Number of transactions    */
        /* Number of Control Point Groups */
        public const string ColumnNumOfControlPointGroups = "NUM_OF_CONTROLPOINTGROUPS";
        public const string ColumnNumOfAccessArea = "NUM_OF_ACCESSAREA"; /* Number of Access Areas    */
        public const string ColumnNumOfAction = "NUM_OF_ACTION";/* Number of Actions        */
        public const string ColumnNumOfCardDataBase = "NUM_OF_CARDDATABASE";/* Number of CardDataBase    */
        public const string ColumnNumOfCardFormat = "NUM_OF_CARDFORMAT";  /* Number of Card Formats    */
        /* Number of Elevator Access Levels */
        public const string ColumnNumOfElevAccessLevel = "NUM_OF_ELEVACCESSLEVEL";
        /* Tot number of Elev Alvl Tz available. */
        public const string ColumnNumOfElevAccessLevelTimeZone = "NUM_ELEVACCESSLEVELTIMEZONES";
        public const string ColumnNumOfCards = "NUM_OF_CARDS";
        public const string ColumnComputerName = "ComputerName";
    }
}
