/*
 * Names the VideoGridCell table, its create, read, update and delete stored procedures, and five
 * parameters whose matching column names follow them.
 */
namespace TelmeVan.Common.DBConstant;

public class __VideoGridCell
{
    public const string TableVideoGridCell = "VideoGridCell";
    public const string SPCreateVideoGridCell = "ID_VideoGridCellCreate";
    public const string SPReadVideoGridCell = "ID_VideoGridCellRead";    
    public const string SPUpdateVideoGridCell = "ID_VideoGridCellUpdate";
    public const string SPDeleteVideoGridCell = "ID_VideoGridCellDelete";
    public const string SPParamVGridID = "@VGrid_ID";
    public const string SPParamCell = "@Cell";
    public const string SPParamCameraID = "@Camera_ID";
    public const string SPParamRowSpan = "@RowSpan";
    public const string SPParamColSpan = "@ColSpan";

    public const string ColumnVGridID = "VGrid_ID";
    public const string ColumnCell = "Cell";
    public const string ColumnCameraID = "Camera_ID";
    public const string ColumnRowSpan = "RowSpan";
    public const string ColumnColSpan = "ColSpan";
}
