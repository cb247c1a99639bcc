/*
 *  PLEASE DO NOT USE DATETIME TYPE IN THIS CONTEXT.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Names the Default_Icon_State table and four ID fields. Each field is given as a parameter
    /// and as a column that is the parameter without its @. No procedure names are defined in this
    /// class.
    /// </summary>
    public class __Default_Icon_State
    {
        #region Retrieve Data
        public const string TableDefault_Icon_State = "Default_Icon_State";

        #region Parameter
        public const string SPParamDisplayStateID = "@Display_State_ID";
        public const string SPParamNameSpaceID = "@NameSpace_ID";
        public const string SPParamSubTypeID = "@SubType_ID";
        public const string SPParamIconID = "@Icon_ID";
        #endregion
        #region Column Names
        public const string ColumnDisplayStateID = "Display_State_ID";
        public const string ColumnNameSpaceID = "NameSpace_ID";
        public const string ColumnSubTypeID = "SubType_ID";
        public const string ColumnIconID = "Icon_ID";


        #endregion
        #endregion
    }
}
