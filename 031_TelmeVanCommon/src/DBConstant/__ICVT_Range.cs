/*
 * Holds the table, create, read, update and delete procedure names, parameters and columns for
 * ICVT ranges.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __ICVT_Range
    {
        public const string TableICVTRange = "ICVT_Range";

        public const string SPCreateICVTRange = "ID_ICVT_RangeCreate";
        public const string SPReadICVTRange = "ID_ICVT_RangeRead";
        public const string SPUpdateICVTRange = "ID_ICVT_RangeUpdate";
        public const string SPDeleteICVTRange = "ID_ICVT_RangeDelete";

        /// <summary>
        /// Each of the six parameters is its column name with an @ prefix, so the two lists pair
        /// one to one from Range_ID through Resistance_Code_2.
        /// </summary>
        public const string SPParamRangeID = "@Range_ID";
        /// <summary>
        /// ICVT_ID matches the ICVT_ID column string in __InputPoint.
        /// </summary>
        public const string SPParamICVTID = "@ICVT_ID";
        public const string SPParamStatusCodeID = "@StatusCode_ID";
        public const string SPParamPriority = "@Priority";
        public const string SPParamResistanceCode1 = "@Resistance_Code_1";
        public const string SPParamResistanceCode2 = "@Resistance_Code_2";

        public const string ColumnRangeID = "Range_ID";
        public const string ColumnICVTID = "ICVT_ID";
        public const string ColumnStatusCodeID = "StatusCode_ID";
        public const string ColumnPriority = "Priority";
        public const string ColumnResistanceCode1 = "Resistance_Code_1";
        public const string ColumnResistanceCode2 = "Resistance_Code_2";
    }
}
