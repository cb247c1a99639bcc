/*
 * Holds the indicators of one map. The tree constructor reads; the on-the-fly constructor passes
 * the key "Maps" and calls ReadCreateIfAbsent. Reading only rebuilds the child link nodes of the
 * tree node and adds no IndicatorIcon to the list. AddChild creates an indicator with the next
 * node id that IndicatorIcon supplies.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Properties;
using TelmeVan.Common.Logging.Interfaces;
using TelmeVan.Data;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
  public class IndicatorIconCollection : AccessBOCollection
  {
    #region Constructor Overloads

    /// <summary>
    /// Constructor Overload for Structure Tree
    /// </summary>
    /// <param name="nodeCurrent">Current LinkNode</param>
    /// <param name="maxIndex">Max Number of Map Indicators</param>
    public IndicatorIconCollection(LinkNode nodeCurrent, int maxIndex)
      : base(nodeCurrent, maxIndex)
    {
      Read();
    }

    /// <summary>
    /// Constructor Overload for when created on the fly
    /// </summary>
    /// <param name="databaseId">Database Id of the Map Id</param>
    /// <param name="parent">Parent object</param>
    public IndicatorIconCollection(int databaseId, object parent)
      : base(databaseId, parent, "Maps")
    {
      ReadCreateIfAbsent();
    }
    #endregion

    public override int MenuMask
    {
      get
      {
        // Starts from 3 and adds 4 once the collection holds any item. For example, Count 0 gives
        // 3 and Count 2 gives 7.
        int menuMask = 3;
        if (Count > 0)
        {
          menuMask |= 4;
        }
        return menuMask;
      }
    }

    public override object AddChild()
    {
      IndicatorIcon indicator = null;

      try
      {
        // The id comes from IndicatorIcon.GetNextIndicatorIconNodeId, not from FindNextDatabaseID,
        // so there is no -1 check here.
        indicator = new IndicatorIcon((int) IndicatorIcon.GetNextIndicatorIconNodeId(), this);
        Add(indicator);
      }
      catch (IDDataException iddex)
      {
        if (AppContext.One.ExHandler.Handle(iddex))
          throw;
      }
      catch (Exception ex)
      {
        AccessAddChildException addEx = new AccessAddChildException(
          Constant.ExceptionFailAccessBoCollectionAddChild, ex);
        if (AppContext.One.ExHandler.Handle(addEx))
          throw (addEx);
      }

      return indicator;
    }

    protected override void ReadCollectionObjects(SqlConnection connection)
    {
      // The children are cleared before reloading so that a second read does not duplicate them.
      // Each reloaded child then gets this node as its Parent.
      Link.Children.Clear();
      List<LinkNode> indicatorLinks = LinkNode.GetObjects(Link);
      Link.Children.AddRange(indicatorLinks);
      indicatorLinks.ForEach(childlinknode => childlinknode.Parent = Link);
    }
  }
}
