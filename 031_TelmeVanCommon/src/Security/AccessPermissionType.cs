using System.ComponentModel;

namespace TelmeVan.Common.Security
{
  public enum AccessPermissionType
  {
    /// <summary>
    /// Description text is the label for display; the numeric values stay fixed.
    /// </summary>
    [Description("View")]
    View = 0,
    [Description("Delete")]
    Delete = 1,
    [Description("Add/Edit")]
    Add = 2,
    [Description("Actions")]
    ViewActions = 3
  }
}
