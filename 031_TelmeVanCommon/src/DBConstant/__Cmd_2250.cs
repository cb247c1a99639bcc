/*
 * Constant names for the web-services login configuration procedure, its @SCP_ID parameter and the
 * Overwatch columns it returns.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command for WebServices Login Configuration
    /// </summary>
    public class __Cmd_2250
    {
        public const string SPCommandWebServicesLoginConfig = "ID_Command_2250";
        public const string SPParamSCPID = "@SCP_ID";

        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnOverwatchEnabled = "Overwatch_Enabled";
        public const string ColumnOverwatchUsername = "Overwatch_Username";
        public const string ColumnOverwatchPassword = "Overwatch_Password";
        public const string ColumnOverwatchPasswordVector = "Overwatch_Password_Vector";
        /// <summary>
        /// The broker-address column is named CommString, so its value cannot be derived from the
        /// identifier, and lookups must use this exact string.
        /// </summary>
        public const string ColumnOverwatchBrokerAddress = "CommString";
        public const string ColumnOverwatchPort = "Overwatch_MQTT_Port";
        public const string ColumnComputerName = "ComputerName";
    }
}
