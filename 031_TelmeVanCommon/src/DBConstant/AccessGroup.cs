/*
 * Names the database objects for access groups and for the access levels held in each group. Each
 * class gives one table name, its stored procedure names, the parameter names with a leading "@",
 * and the column names without it. All members are const strings, so every value is compiled into
 * each assembly that uses it. Renaming a procedure or column in the database means changing the
 * value here and rebuilding those callers.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __AccessGroup
    {
        #region AccessGroup

        public const string TableAccessGroup = "AccessGroup";
        public const string SPCreateAccessGroup = "ID_AccessGroupCreate";
        public const string SPReadAccessGroup = "ID_AccessGroupRead";
        public const string SPUpdateAccessGroup = "ID_AccessGroupUpdate";
        public const string SPDeleteAccessGroup = "ID_AccessGroupDelete";
        public const string SPLookupAssignedAccessGroup = "ID_AccessGroupAssignedLookup";
        public const string SPLookupAvailableAccessGroup = "ID_AccessGroupAvailableLookup";
        /// <summary>
        /// The identifier says validate access group, but the value names a card access group
        /// procedure. Code reaches the database by the value, so match against that.
        /// </summary>
        public const string SPValidateAccessGroup = "ID_CardAccessGroupRetrieveValidationInfo";
        public const string SPParamAccessGroupId = "@AccessGroup_ID";
        public const string SPParamSiteId = "@SITE_ID";
        public const string ColumnAccessGroupId = "AccessGroup_ID";
        public const string ColumnSiteId = "SITE_ID";

        #endregion
    }

    public class __AccessGroupLevel
    {
        #region AccessGroupLevel

        public const string TableAccessGroupLevel = "AccessGroupLevel";
        public const string SPCreateAccessGroupLevel = "ID_AccessGroupLevelCreate";
        public const string SPReadAccessGroupLevel = "ID_AccessGroupLevelRead";
        public const string SPUpdateAccessGroupLevel = "ID_AccessGroupLevelUpdate";
        public const string SPDeleteAccessGroupLevel = "ID_AccessGroupLevelDelete";
        /// <summary>
        /// These three IDs match, character for character, the values of the same fields in
        /// __AccessGroup and __AccessLevel, so either class's constant produces the same parameter
        /// text.
        /// </summary>
        public const string SPParamAccessGroupId = "@AccessGroup_ID";
        public const string SPParamScpId = "@SCP_ID";
        public const string SPParamAccessLvlId = "@AccessLvl_ID";
        public const string ColumnAccessGroupId = "AccessGroup_ID";
        public const string ColumnScpId = "SCP_ID";
        public const string ColumnAccessLvlId = "AccessLvl_ID";

        #endregion
    }
}
