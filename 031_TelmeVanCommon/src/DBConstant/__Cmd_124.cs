/*
 * Constant names for the access-level block configuration procedure, its @SCP_ID parameter and its
 * columns, in which the activation and deactivation moments are each split into six parts.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command for ALVL Block Configuration
    /// </summary>
    public class __Cmd_124
    {
        public const string SPCommandALVLBlockConfiguration = "ID_Command_124";
        public const string SPParamSCPID = "@SCP_ID";

        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnAccessLvlID = "AccessLvl_ID";
        public const string ColumnMercuryAccessLevelIndex = "Mercury_AccessLevel_Index";
        /// <summary>
        /// Year, month, day, hour, minute and second each have their own column, so a full
        /// activation moment takes all six names.
        /// </summary>
        public const string ColumnActivationYear = "ActivationYear";
        public const string ColumnActivationMonth = "ActivationMonth";
        public const string ColumnActivationDay = "ActivationDay";
        public const string ColumnActivationHour = "ActivationHour";
        public const string ColumnActivationMinute = "ActivationMinute";
        public const string ColumnActivationSecond = "ActivationSecond";
        /// <summary>
        /// The deactivation set mirrors the activation set field for field.
        /// </summary>
        public const string ColumnDeactivationYear = "DeactivationYear";
        public const string ColumnDeactivationMonth = "DeactivationMonth";
        public const string ColumnDeactivationDay = "DeactivationDay";
        public const string ColumnDeactivationHour = "DeactivationHour";
        public const string ColumnDeactivationMinute = "DeactivationMinute";
        public const string ColumnDeactivationSecond = "DeactivationSecond";
        /// <summary>
        /// The identifier ends in EscortCode, but the value ends in _ID.
        /// </summary>
        public const string ColumnEscortCode = "EscortCode_ID";

        public const string ColumnComputerName = "ComputerName";
    }
}
