using System.Data.SqlClient;
using TelmeVan.Access;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
  /// <summary>
  /// Collection of Global Elevators
  /// </summary>
  public class GlobalElevatorCollection : AccessBOCollection
  {
    private ElevatorFloorCollection _elevatorFloors;
    #region Constructor Overloads

    /// <summary>
    /// Constructor Overload for Structure Tree
    /// </summary>
    /// <param name="nodeCurrent">Current LinkNode</param>
    /// <param name="maxIndex">Max Number of GlobalElevators</param>
    public GlobalElevatorCollection(LinkNode nodeCurrent, int maxIndex)
      : base(nodeCurrent, maxIndex)
    {
      Read();
    }

    /// <summary>
    /// The sites argument is not used; this builds a global list with id 0 and no parent.
    /// </summary>
    public GlobalElevatorCollection(SiteCollection sites)
      : base(0, null, null)
    {
      ReadCreateIfAbsent();
      ChildrenInit();
    }
   #endregion

    #region Constructor Helpers

    private void ChildrenInit()
    {
      // Builds an on-the-fly floor collection with id 0 whose parent is this collection.
      _elevatorFloors = new ElevatorFloorCollection(0, this);
    }
    #endregion

    public override int MenuMask
    {
      get
      {
        // Only bit 2 is set, so this list offers neither add nor delete.
        return 2;
      }
    }
  }
}
