using System.Data.SqlClient;
using TelmeVan.Access;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
  /// <summary>
  /// Collection of Global Cabinets
  /// </summary>
  public class GlobalCabinetCollection : AccessBOCollection
  {
    #region Constructor Overloads

    /// <summary>
    /// Constructor Overload for Structure Tree
    /// </summary>
    /// <param name="nodeCurrent">Current LinkNode</param>
    /// <param name="maxIndex">Max Number of GlobalCabinets</param>
    public GlobalCabinetCollection(LinkNode nodeCurrent, int maxIndex)
      : base(nodeCurrent, maxIndex)
    {
      Read();
    }

    /// <summary>
    /// The sites argument is not used; the base is built with id 0, no parent and no table name.
    /// </summary>
    public GlobalCabinetCollection(SiteCollection sites)
      : base(0, null, null)
    {
      ReadCreateIfAbsent();
      // ChildrenInit is empty, so this call currently has no effect.
      ChildrenInit();
    }
   #endregion

    #region Constructor Helpers

    private static void ChildrenInit()
    {
    }
    #endregion

    public override int MenuMask
    {
      get
      {
        // Only bit 2 is set, so cabinets cannot be added or deleted from this menu.
        return 2;
      }
    }
  }
}
