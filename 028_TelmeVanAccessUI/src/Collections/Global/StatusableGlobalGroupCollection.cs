/*
 * Abstract layer over GlobalGroupCollection that adds no members. Both constructors pass their
 * arguments straight to the base, so subclasses inherit its DeleteChildren and must still call
 * Read or ReadCreateIfAbsent themselves.
 */
using System.Windows.Forms;
using TelmeVan.Access.Common;
using LogHelper;
using TelmeVan.AccessUI.Exceptions;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Properties;
using TelmeVan.AccessUI.Shared.Properties;
using TelmeVan.Data;
using TelmeVan.DataAdapter.Shared;


namespace TelmeVan.AccessUI.Collections.Global
{
  public abstract class StatusableGlobalGroupCollection : GlobalGroupCollection
  {
    #region constructors

    public StatusableGlobalGroupCollection(LinkNode nodeCurrent, int maxIndex)
      : base(nodeCurrent, maxIndex)
    {

    }
    public StatusableGlobalGroupCollection(int databaseId, object parent, string maxIndexLookupKey)
      : base(databaseId, parent, maxIndexLookupKey)
    {
    }

    #endregion
  }
}
