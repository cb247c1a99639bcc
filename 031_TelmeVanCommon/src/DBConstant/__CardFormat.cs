/*
 * Names the CardFormat table, its create, read, update, delete and lookup procedures, the eighteen
 * parameters they bind and the eighteen result columns. Each parameter is its column name with @
 * in front, so the two regions pair one for one. All members are const strings compiled into
 * callers, so a change here needs those callers rebuilt.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __CardFormat
    {
        #region Retrieve Data

        public const string TableCardFormat = "CardFormat";
        public const string SPCreateCardFormat = "ID_CardFormatCreate";
        public const string SPReadCardFormat = "ID_CardFormatRead";
        public const string SPUpdateCardFormat = "ID_CardFormatUpdate";
        public const string SPDeleteCardFormat = "ID_CardFormatDelete";
        public const string SPLookupCardFormat = "ID_CardFormatLookup";
        #region Parameter
        public const string SPParamCardFormatID = "@CardFormat_ID";
        public const string SPParamFacilityCode = "@FacilityCode";
        public const string SPParamCardholderIDOffset = "@CardholderIDOffset";
        public const string SPParamFunctionID = "@Function_ID";
        /// <summary>
        /// Value8 through Value19 are twelve numbered fields with no further meaning given here.
        /// The numbering starts at 8 in both the parameter list and the column list.
        /// </summary>
        public const string SPParamValue8 = "@Value8";
        public const string SPParamValue9 = "@Value9";
        public const string SPParamValue10 = "@Value10";
        public const string SPParamValue11 = "@Value11";
        public const string SPParamValue12 = "@Value12";
        public const string SPParamValue13 = "@Value13";
        public const string SPParamValue14 = "@Value14";
        public const string SPParamValue15 = "@Value15";
        public const string SPParamValue16 = "@Value16";
        public const string SPParamValue17 = "@Value17";
        public const string SPParamValue18 = "@Value18";
        public const string SPParamValue19 = "@Value19";
        public const string SPParamActive = "@Active";
        /// <summary>
        /// The string spells the name Controlflag with a lowercase f in both the parameter and the
        /// column, whatever casing the constant name uses.
        /// </summary>
        public const string SPParamControlFlag = "@Controlflag";
        #endregion
        #region Column Names
        public const string ColumnCardFormatID = "CardFormat_ID";
        public const string ColumnFacilityCode = "FacilityCode";
        public const string ColumnCardholderIDOffset = "CardholderIDOffset";
        public const string ColumnFunctionID = "Function_ID";
        public const string ColumnValue8 = "Value8";
        public const string ColumnValue9 = "Value9";
        public const string ColumnValue10 = "Value10";
        public const string ColumnValue11 = "Value11";
        public const string ColumnValue12 = "Value12";
        public const string ColumnValue13 = "Value13";
        public const string ColumnValue14 = "Value14";
        public const string ColumnValue15 = "Value15";
        public const string ColumnValue16 = "Value16";
        public const string ColumnValue17 = "Value17";
        public const string ColumnValue18 = "Value18";
        public const string ColumnValue19 = "Value19";
        public const string ColumnActive = "Active";
        public const string ColumnControlFlag = "Controlflag";
        #endregion
        #endregion
    }
}
