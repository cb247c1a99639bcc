/*
 * Groups four trigger-related global collections under one node: triggers, procedures, action
 * groups and actions. The sites constructor reads or creates this node with database ID 0 and no
 * parent, then builds the four children with this collection as their parent. The properties fetch
 * each child back by type from the link node's children, not from the private fields.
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
  public class GlobalTriggerCollection : AccessBOCollection
  {
    private TriggerCollection _triggers;
    private TriggerActionCollection _actions;
    private TriggerProcedureCollection _procedures;
    private TriggerActionGroupCollection _actionGroups;

    #region constructors

    public GlobalTriggerCollection(LinkNode nodeCurrent, int maxIndex)
      : base(nodeCurrent, maxIndex)
    {
      Read();
    }

    public GlobalTriggerCollection(SiteCollection sites) :
      base(0, null, null)
    {
      ReadCreateIfAbsent();
      ChildrenInit();
    }

    #endregion
    /// <summary>
    /// Only Paste is combined in, whatever the contents; AddNew, DeleteAll and Copy are never
    /// offered on this node.
    /// </summary>
    public override int MenuMask
    {
      get { return (int)(NodeMenuItems.None | NodeMenuItems.Paste); }
    }

    #region properites
    /// <summary>
    /// Resolved from the children of _linkNode on every get, so it returns whatever
    /// TriggerCollection is attached there.
    /// </summary>
    public TriggerCollection Triggers
    {
      get
      {
        return LinkNodeManager.GetCollectionFromChildren<TriggerCollection>(_linkNode);
      }
    }


    public TriggerProcedureCollection Procedures
    {
      get
      {
        return LinkNodeManager.GetCollectionFromChildren<TriggerProcedureCollection>(_linkNode);
      }
    }


    public TriggerActionGroupCollection ActionGroups
    {
      get
      {
        return LinkNodeManager.GetCollectionFromChildren<TriggerActionGroupCollection>(_linkNode);
      }
    }

    public TriggerActionCollection Actions
    {
      get
      {
        return LinkNodeManager.GetCollectionFromChildren<TriggerActionCollection>(_linkNode);
      }
    }


    #endregion

    #region private functions

    /// <summary>
    /// Called after ReadCreateIfAbsent, so this node exists when each child is built with database
    /// ID 0 and this collection as parent.
    /// </summary>
    private void ChildrenInit()
    {
      _triggers = new TriggerCollection(0, this);
      _procedures = new TriggerProcedureCollection(0, this);
      _actionGroups = new TriggerActionGroupCollection(0, this);
      _actions = new TriggerActionCollection(0, this);
    }

    #endregion
  }
}
