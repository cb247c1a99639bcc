/*
 * Defines four permission values, 0 to 3, each with a display Description; every later name is an
 * alias sharing one of those values, so an alias compares equal to its base.
 */
using System.ComponentModel;

namespace TelmeVan.Common.Security
{
  public enum AccessPermissionType
  {
    [Description("View")]
    View = 0,
    [Description("Delete")]
    Delete = 1,
    [Description("Add/Edit")]
    Add = 2,
    [Description("Actions")]
    ViewActions = 3,

    // The names the access UI checks for the four permissions above.
    Read = View,
    ReadAccess = View,
    ViewObject = View,
    ViewStatus = View,
    Select = View,
    None = View,
    User = View,
    DevicePlugin = View,
    Logging = View,
    AddEdit = Add,
    Create = Add,
    Edit = Add,
    Change = Add,
    Modify = Add,
    Update = Add,
    Write = Add,
    ReadWrite = Add,
    OpenForChange = Add,
    EditAccessAo = Add,
    FullControl = Add,
    Download = Add,
    Execute = ViewActions,
    Operator = ViewActions,
    Manage = ViewActions,
    /// <summary>
    /// Access shares value 1 with Delete, not View; converting 1 back to a name may yield either.
    /// </summary>
    Access = Delete,
  }
}
