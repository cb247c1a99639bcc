/*
 * Names the table, the create, read, update and delete stored procedures, and the parameter and
 * column names for VGrid records. Those names cover the VGrid_ID key, a SITE_ID and the VGridRows
 * and VGridCols values, and each column equals its parameter text without the @.
 */
namespace TelmeVan.Common.DBConstant
{
   public class __VGrid
   {
      #region Table Constants
      /// <summary>
      /// The table text is VideoGrid, while every procedure and parameter name uses VGrid, so
      /// searches need both spellings.
      /// </summary>
      public const string TableVGrid = "VideoGrid";
      #endregion
      #region Stored Procedure Constants
      public const string SPCreateVGrid = "ID_VGridCreate";
      public const string SPReadVGrid = "ID_VGridRead";
      public const string SPUpdateVGrid = "ID_VGridUpdate";
      public const string SPDeleteVGrid = "ID_VGridDelete";
      #endregion
      #region Parameter Constants
      public const string SPParamVGridID = "@VGrid_ID";
      public const string SPParamSiteID = "@SITE_ID";
      public const string SPParamVGridRows = "@VGridRows";
      public const string SPParamVGridCols = "@VGridCols";
      #endregion
      #region Column Constants
      public const string ColumnVGridID = "VGrid_ID";
      public const string ColumnSiteID = "SITE_ID";
      public const string ColumnVGridRows = "VGridRows";
      public const string ColumnVGridCols = "VGridCols";
      #endregion
   }
}
