/*
 * Holds the table, read and update procedure names, parameters and columns for fileshares, with
 * each parameter being its column name plus an @ prefix.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Fileshare
    {
        public const string TableFileshare = "Fileshare";

        /// <summary>
        /// Read and update are the only procedures named, and none creates or deletes a fileshare.
        /// </summary>
        public const string SPReadFileshare = "ID_FileshareRead";
        public const string SPUpdateFileshare = "ID_FileshareUpdate";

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
