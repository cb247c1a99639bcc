/*
 * Holds the DST_Location table name and the parameter and column strings for its Location_ID key.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __DST_Location
    {
        public const string TableDSTLocation = "DST_Location";


        public const string SPParamLocationID = "@Location_ID";


        public const string ColumnLocationID = "Location_ID";
    }
}
