/*
 * Holds the table, parameter and column names for encoder types, and its only procedure name is a
 * lookup.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __EncoderType
    {
        public const string TableEncoderType = "EncoderType";

        public const string SPLookupEncoderType = "ID_EncoderTypeLookup";

        public const string SPParamEncoderTypeID = "@EncoderType_ID";

        public const string ColumnEncoderTypeID = "EncoderType_ID";
        public const string ColumnName = "Name";
        public const string ColumnDescription = "Description";
    }
}
