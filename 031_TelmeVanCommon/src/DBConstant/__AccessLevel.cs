/*
 * Names the access level table and its four CRUD stored procedures. Each field has a parameter
 * name with a leading "@" and a column name without it, including the activation date,
 * deactivation date, escort code and a Mercury index.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __AccessLevel
    {
        #region AccessLevel

        public const string TableAccessLevel = "AccessLevel";
        public const string SPCreateAccessLevel = "ID_AccessLevelCreate";
        public const string SPReadAccessLevel = "ID_AccessLevelRead";
        public const string SPUpdateAccessLevel = "ID_AccessLevelUpdate";
        public const string SPDeleteAccessLevel = "ID_AccessLevelDelete";
        public const string SPParamAccessLvlID = "@AccessLvl_ID";
        /// <summary>
        /// The identifier is spelled "Id", while the class's other ID constants use "ID". The
        /// database text is still "SCP_ID", the same as in __AccessGroupLevel.
        /// </summary>
        public const string SPParamScpId = "@SCP_ID";
        public const string SPParamActivationDate = "@ActivationDate";
        public const string SPParamDeactivationDate = "@DeactivationDate";
        public const string SPParamEscortCodeID = "@EscortCode_ID";
        public const string SPParamMercuryAccessLevelIndex = "@Mercury_AccessLevel_Index";
        public const string ColumnAccessLvlID = "AccessLvl_ID";
        public const string ColumnScpId = "SCP_ID";
        public const string ColumnActivationDate = "ActivationDate";
        public const string ColumnDeactivationDate = "DeactivationDate";
        public const string ColumnEscortCodeID = "EscortCode_ID";
        public const string ColumnMercuryAccessLevelIndex = "Mercury_AccessLevel_Index";

        #endregion
    }
}
