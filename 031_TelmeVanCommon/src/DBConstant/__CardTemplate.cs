/*
 * Names the CardTemplates table, a save procedure, a procedure that reads all templates and one
 * that reads a label count, along with the fourteen parameters and fourteen columns they use.
 * Every column except Rotation has the Card_Def_ prefix, and each parameter is its column name
 * with @ in front.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __CardTemplate
    {
        #region Retrieve Data
        /// <summary>
        /// The table string is the plural CardTemplates, while the class and constant names are
        /// singular, so search the database by this value.
        /// </summary>
        public const string TableCardTemplate = "CardTemplates";
        public const string SPSaveCardTemplate = "ID_SaveCardTemplate";
        public const string SPReadCardTemplate = "ID_GetAllTemplates";
        public const string SPReadCardTemplateLabelCount = "ID_GetLabelCount";
        #region Parameter
        public const string SPParamCardTemplateID = "@Card_Def_ID";
        public const string SPParamName = "@Card_Def_Name";
        public const string SPParamDescription = "@Card_Def_Desc";
        public const string SPParamPrinter = "@Card_Def_Printer";
        public const string SPParamWidth = "@Card_Def_Width";
        public const string SPParamHeight = "@Card_Def_Height";
        public const string SPParamOrient = "@Card_Def_Orient";
        public const string SPParamXOffset = "@Card_Def_XOffset";
        public const string SPParamYOffset = "@Card_Def_YOffset";
        public const string SPParamRows = "@Card_Def_Rows";
        public const string SPParamCols = "@Card_Def_Cols";
        public const string SPParamInnerX = "@Card_Def_InnerX";
        public const string SPParamInnerY = "@Card_Def_InnerY";
        public const string SPParamRotation = "@Rotation";

        #endregion
        #region Column Names
        public const string ColumnCardTemplateID = "Card_Def_ID";
        public const string ColumnName = "Card_Def_Name";
        public const string ColumnDescription = "Card_Def_Desc";
        public const string ColumnPrinter = "Card_Def_Printer";
        public const string ColumnWidth = "Card_Def_Width";
        public const string ColumnHeight = "Card_Def_Height";
        public const string ColumnOrient = "Card_Def_Orient";
        public const string ColumnXOffset = "Card_Def_XOffset";
        public const string ColumnYOffset = "Card_Def_YOffset";
        public const string ColumnRows = "Card_Def_Rows";
        public const string ColumnCols = "Card_Def_Cols";
        public const string ColumnInnerX = "Card_Def_InnerX";
        public const string ColumnInnerY = "Card_Def_InnerY";
        public const string ColumnRotation = "Rotation";
        #endregion
        #endregion
    }
}
