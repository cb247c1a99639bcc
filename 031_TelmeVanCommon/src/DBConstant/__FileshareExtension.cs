/*
 * Holds the table and read-procedure names for fileshare extensions, plus the single @Fileshare_ID
 * parameter.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __FileshareExtension
    {
        public const string TableFileshareExtension = "FileshareExtension";

        public const string SPReadFileshareExtension = "ID_FileshareExtensionRead";

        public const string SPParamFileshareID = "@Fileshare_ID";
    }
}
