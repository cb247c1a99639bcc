/*
 * Names the table that links an access level, an ACR and a time zone by their three IDs, with the
 * usual CRUD procedures. The read procedure also comes in door and elevator variants. Each ID
 * serves as both a parameter and a column name.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __AccessLevelTimeZone
    {
        #region AccessLevelTimeZone

        public const string TableAccessLevelTimeZone = "AccessLevelTimeZone";
        public const string SPCreateAccessLevelTimeZone = "ID_AccessLevelTimeZoneCreate";
        public const string SPReadAccessLevelTimeZone = "ID_AccessLevelTimeZoneRead";
        public const string SPUpdateAccessLevelTimeZone = "ID_AccessLevelTimeZoneUpdate";
        public const string SPDeleteAccessLevelTimeZone = "ID_AccessLevelTimeZoneDelete";
        public const string SPReadAccessLevelTimeZoneDoor = "ID_AccessLevelTimeZoneDoorRead";
        public const string SPReadAccessLevelTimeZoneElev = "ID_AccessLevelTimeZoneElevRead";
        /// <summary>
        /// These values equal the access level and ACR IDs in __AccessLevel and
        /// __AccessControlReader.
        /// </summary>
        public const string SPParamAccessLvlID = "@AccessLvl_ID";
        public const string SPParamACRID = "@ACR_ID";
        public const string SPParamTimeZoneID = "@TimeZone_ID";
        public const string ColumnAccessLvlID = "AccessLvl_ID";
        public const string ColumnACRID = "ACR_ID";
        public const string ColumnTimeZoneID = "TimeZone_ID";

        #endregion
    }
}
