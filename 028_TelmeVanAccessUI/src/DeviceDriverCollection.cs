using System.Data.SqlClient;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
  /// <summary>
  /// Collection of Devices using Device drivers
  /// </summary>
  public class DeviceDriverCollection : AccessBOCollection
  {
    #region Constructor Overloads

    /// <summary>
    /// Constructor Overload for Structure Tree
    /// </summary>
    /// <param name="nodeCurrent">Current LinkNode</param>
    /// <param name="maxIndex">Max Number of Devices</param>
    public DeviceDriverCollection(LinkNode nodeCurrent, int maxIndex)
      : base(nodeCurrent, maxIndex)
    {
      // The device list is read as soon as the collection is built.
      Read();
    }
    #endregion

    public override int MenuMask
    {
      get
      {
        // Only bit 2 is set, so add and delete actions are not offered here.
        return 2;
      }
    }

  }
}
