/*
 * Holds the table, parameter and column names for global actions, and defines no procedure names.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __GlobalAction
    {
        public const string TableGlobalAction = "GlobalAction";

        public const string SPParamActionID = "@Action_ID";
        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamSCPActionTypeID = "@SCPActionType_ID";
        /// <summary>
        /// Eight numbered arguments and one string argument are defined, and each has both a
        /// parameter and a column.
        /// </summary>
        public const string SPParamArgument1 = "@Arg1";
        public const string SPParamArgument2 = "@Arg2";
        public const string SPParamArgument3 = "@Arg3";
        public const string SPParamArgument4 = "@Arg4";
        public const string SPParamArgument5 = "@Arg5";
        public const string SPParamArgument6 = "@Arg6";
        public const string SPParamArgument7 = "@Arg7";
        public const string SPParamArgument8 = "@Arg8";
        public const string SPParamStringArgument = "@StrArg";

        public const string ColumnGlobalActionID = "GlobalAction_ID";
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnSCPActionTypeID = "SCPActionType_ID";
        public const string ColumnArgument1 = "Argument1";
        public const string ColumnArgument2 = "Argument2";
        public const string ColumnArgument3 = "Argument3";
        public const string ColumnArgument4 = "Argument4";
        public const string ColumnArgument5 = "Argument5";
        public const string ColumnArgument6 = "Argument6";
        public const string ColumnArgument7 = "Argument7";
        public const string ColumnArgument8 = "Argument8";
        public const string ColumnStringArgument = "StringArgument";
    }
}
