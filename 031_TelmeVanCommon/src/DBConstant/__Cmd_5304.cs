namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command for Credential Send
    /// </summary>
    public class __Cmd_5304
    {
        /// <summary>
        /// The constant name refers to creating cards, while the procedure it names is command
        /// 5304.
        /// </summary>
        public const string SPCommandCreateCards = "ID_Command_5304";        /* Send Credential Command  */
        public const string SPParamSCPID = "@SCP_ID";

        public const string ColumnSCPID = "SCP_ID";        /* Device for message to go  */
        public const string ColumnFlags = "Flags";         /* Credential information    */
        public const string ColumnCardNumber = "Card_Number";  /* CardNumber                */
        /* encoded card data         */
        public const string ColumnCardEncodedData = "EncodedData";
        public const string ColumnIssueCode = "Issue_Code";    /* Issue Code                */
        public const string ColumnPinNumber = "PinNumber";    /* PinNumber                 */
        public const string ColumnAccessLevels = "AccessLevels"; /* AccessLevels              */
        public const string ColumnAPBLocation = "APB_Location";  /* Antipassback Location     */
        public const string ColumnAccessAreaID = "AccessArea_ID"; /* AccessArea ID             */
        public const string ColumnUseCount = "Use_Count";      /* Use Count                 */
        /// <summary>
        /// Activation and deactivation times are held as seconds values, not as separate date
        /// parts.
        /// </summary>
        public const string ColumnActivationTimeSeconds = "ActTimeSecs";    /* Activation TimeSeconds    */
        /* Deactivation Time Seconds */
        public const string ColumnDeactivationTimeSeconds = "DeActTimeSecs";
        /// <summary>
        /// The column is VacDayOffset, which holds an offset in days. The constant's spelling,
        /// Vaction, has to stay as it is for callers.
        /// </summary>
        public const string ColumnVactionDate = "VacDayOffset";          /* Vacation Date             */
        public const string ColumnVacationDays = "Vacation_Days";       /* Vacation in Days          */
        /* temporary upgrade Date    */
        public const string ColumnTemporaryUpgradeDate = "TempDayOffset";
        public const string ColumnTemporaryUpdateDays = "TemporaryUpgrade_Days"; /* temporary upgrade in days */
        /// <summary>
        /// These columns are in lower case, and they are spelled exactly as shown.
        /// </summary>
        public const string ColumnUserLevel = "userlevel";     /* User Level                */
        public const string ColumnAlvlPrec = "alvlprec";      /* Alvlprec                  */
        public const string ColumnAssetGroup = "Asset_Group";   /* Asset Group               */
        public const string ColumnComputerName = "ComputerName";/* ComputerName              */
    }
}
