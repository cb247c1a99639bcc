/*
 *  PLEASE DO NOT USE DATETIME TYPE IN THIS CONTEXT.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Names the ControlPoint table, its create, read, update, delete and lookup procedures, and
    /// five parameters that mirror five columns. Each parameter is its column name with @ in front.
    /// </summary>
    public class __ControlPoint
    {
        #region Retrieve Data
        public const string TableControlPoint = "ControlPoint";
        public const string SPCreateControlPoint = "ID_ControlPointCreate";
        public const string SPReadControlPoint = "ID_ControlPointRead";
        public const string SPUpdateControlPoint = "ID_ControlPointUpdate";
        public const string SPDeleteControlPoint = "ID_ControlPointDelete";
        public const string SPLookupControlPoint = "ID_ControlPointLookup";
        #region Parameter
        public const string SPParamControlPointID = "@ControlPoint_ID";
        public const string SPParamOutputID = "@Output_ID";
        public const string SPParamSCPID = "@SCP_ID";
        /// <summary>
        /// The parameter and column values keep underscores that the constant names drop, so copy
        /// the value exactly rather than rebuilding it from the member name.
        /// </summary>
        public const string SPParamMercuryControlPointIndex = "@Mercury_ControlPoint_Index";
        public const string SPParamDefaultPulse = "@DefaultPulse";
        #endregion
        #region Column Names
        public const string ColumnControlPointID = "ControlPoint_ID";
        public const string ColumnOutputID = "Output_ID";
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnMercuryControlPointIndex = "Mercury_ControlPoint_Index";
        public const string ColumnDefaultPulse = "DefaultPulse";


        #endregion
        #endregion
    }
}
