/*
 * Holds the table, read-procedure, parameter and column names for default fileshares, each
 * parameter being its column name with an @ prefix.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __DefaultFileshare
    {
        public const string TableDefaultFileshare = "DefaultFileshare";

        public const string SPReadDefaultFileshare = "ID_DefaultFileshareRead";

        /// <summary>
        /// These parameter and column strings are the same as those in __Fileshare.
        /// </summary>
        public const string SPParamFileshareID = "@Fileshare_ID";
        public const string SPParamName = "@Name";
        public const string SPParamDescription = "@Description";
        public const string SPParamDirectory = "@Directory";

        public const string ColumnFileshareID = "Fileshare_ID";
        public const string ColumnName = "Name";
        public const string ColumnDescription = "Description";
        public const string ColumnDirectory = "Directory";
    }
}
