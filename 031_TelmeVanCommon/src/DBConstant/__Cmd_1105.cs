namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command for Card Database Specification
    /// </summary>
    public class __Cmd_1105
    {
        /// <summary>
        /// This class names a table alongside the procedure that uses the same column set.
        /// </summary>
        public const string TableMERC_CMD_CARDDATABASE = "MERC_CMD_CARDDATABASE";
        public const string SPCommandCardDatabase = "ID_Command_1105";
        public const string SPParamSCPID = "@SCP_ID";

        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnComputerName = "ComputerName";
        public const string ColumnNumberOfCards = "NumberOfCards";                          /* Number of cards in the Card Database                          */
        public const string ColumnAccessLevelsPerCard = "AccessLevelsPerCard";              /* Maximum number of Access Levels the SCP can handle per card   */
        /// <summary>
        /// The existing comment gives 0 to 8 as the range for PIN digits.
        /// </summary>
        public const string ColumnPinDigits = "PinDigits";                                  /* Number of digits to the Pin (0..8)                            */
        public const string ColumnStoreIssueCode = "StoreIssueCode";                        /* Is the CSC code stored with the card                          */
        public const string ColumnStoreAntipassbackLoc = "StoreAntipassbackLoc";            /* STore Antipassback Location with the card                     */
        public const string ColumnStoreActivationDate = "StoreActivationDate";              /* Is the Activation Date stored with the card                   */
        public const string ColumnStoreExpirationDate = "StoreExpirationDate";              /* Is the Expiration date stored with the card                   */
        public const string ColumnStoreVacationDate = "StoreVacationDate";                  /* Is the Vacation Date stored with the card                     */
        public const string ColumnStoreUpgradeDate = "StoreUpgradeDate";                    /* Is the Upgrade Date stored with the card                      */
        public const string ColumnNumberOfUserLevels = "NumberOfUserLevels";                /* Number of User Level Names                                    */
        public const string ColumnStoreUseLimit = "StoreUseLimit";                          /* Store is the card has a usage count                           */
        public const string ColumnSupportTimedAntipassback = "SupportTimedAntipassback";    /* TimedAntiPassback is Supported                                */
        public const string ColumnPrecisionAccessTimezones = "PrecisionAccessTimezones";    /* Precision Access Timezones are supported                      */
        public const string ColumnHostResponseTimeout = "HostResponseTimeout";              /* System Response Timeout                                       */
        /// <summary>
        /// The existing comment states the meaning of the value 0 and nothing more.
        /// </summary>
        public const string ColumnMxmUserType = "MxmUserType";                              /* MxmUserType = 0 : Enrollment station has 2 User level Names   */
        public const string ColumnStoreAssetGroups = "StoreAssetGroups";                    /*	Allow users to have assets		             */
        /// <summary>
        /// The existing comment gives the supported range of encoded card lengths as 26 to 56 bits.
        /// </summary>
        public const string ColumnEncodedCardLength = "EncodedCardLength";                  /* encoded card length to support 26 through 56 bit encoded cards*/
        public const string ColumnAccessExceptionList = "AccessExceptionList";              /* Access Exception List                                         */
    }
}
