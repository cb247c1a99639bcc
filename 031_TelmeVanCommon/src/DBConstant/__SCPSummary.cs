namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// SCP Summary
    /// </summary>
    public class __SCPSummary
    {
        /// <summary>
        /// Its columns match the ones in __Cmd_1107, apart from the GMT offset and the DST ID.
        /// Changing a shared column name means editing both classes.
        /// </summary>
        public const string SPCommandSCPSummary = "ID_SCPSummary";
        public const string SPParamSCPID = "@SCP_ID";

        public const string ColumnSCPID = "SCP_ID";
        /* Low part of SER_NUM       */
        public const string ColumnSerNumLow = "SER_NUM_LOW";
        public const string ColumnSerNumHigh = "SER_NUM_HIGH";         /* High part of SER_NUM      */
        public const string ColumnRevMajor = "REV_MAJOR";            /* Major Rev no. of code     */
        public const string ColumnRevMinor = "REV_MINOR";            /* Minor Rev no. of code     */
        public const string ColumnMSPPorts = "MSP_PORTS";            /* MSP Ports in the panel    */
        public const string ColumnTransactions = "TRANSACTIONS";       /* The Number of Transactions */
        public const string ColumnNumOfSIOs = "NUM_OF_SIOS";         /* Number of SIOs            */
        public const string ColumnNumOfInput = "NUM_OF_INPUTS";       /* Number of Inputs          */
        public const string ColumnNumOfOutput = "NUM_OF_OUTPUTS";      /* Number of Outputs         */
        public const string ColumnNumOfReader = "NUM_OF_READERS";      /* Number of Readers         */
        /* Number of Monitor Points  */
        public const string ColumnNumOfMonitorPoint = "NUM_OF_MONITORPOINTS";
        /* Number of Control Points  */
        public const string ColumnNumOfControlPoints = "NUM_OF_CONTROLPOINTS";
        public const string ColumnNumOfACRs = "NUM_OF_ACRS";          /* Number of ACRs            */
        /* Number of Access Levels   */
        public const string ColumnNumOfAccessLevels = "NUM_OF_ACCESSLEVELS";
        /* # of Access Level TZs     */
        public const string ColumnNumOfAccessLevelTimezones = "NUM_ACCESSLEVELTIMEZONES";
        public const string ColumnTimeZoneRegionId = "TimeZoneRegionId";
        public const string ColumnNumOfTriggers = "NUM_OF_TRIGGERS"; /* Number of Triggers        */
        /* Number of Procedures      */
        public const string ColumnNumOfProcedures = "NUM_OF_PROCEDURES";
        public const string ColumnNumOfTimeZones = "NUM_OF_TIMEZONES";  /* Number of TimeZones       */
        public const string ColumnNumOfHolidays = "NUM_OF_HOLIDAYS";   /* Number of Holidays        */
        /* Number of Monitor Pt Groups    */
        public const string ColumnNumOfMonitorPointGroups = "NUM_OF_MONITORGROUPS";
        public const string ColumnTransLimit = "TRANSLIMIT";          /* Number of transactions    */
        /* Number of Control Pt Groups    */
        public const string ColumnNumOfControlPointGroups = "NUM_OF_CONTROLPOINTGROUPS";
        public const string ColumnNumOfAccessArea = "NUM_OF_ACCESSAREA"; /* Number of Access Areas    */
        public const string ColumnNumOfAction = "NUM_OF_ACTION";       /* Number of Actions         */
        /* Number of CardDataBase    */
        public const string ColumnNumOfCardDataBase = "NUM_OF_CARDDATABASE";
        public const string ColumnNumOfCardFormat = "NUM_OF_CARDFORMAT";  /* Number of Card Formats    */
        /* Number of Elev Access Lvls */
        public const string ColumnNumOfElevAccessLevel = "NUM_OF_ELEVACCESSLEVEL";
        /* Tot # of Elev Alvl TZ    */
        public const string ColumnNumOfElevAccessLevelTimeZone = "NUM_ELEVACCESSLEVELTIMEZONES";
        public const string ColumnNumOfCards = "NUM_OF_CARDS";        /* Number of cards in SCP     */
        public const string ColumnComputerName = "ComputerName";
    }
}
