/*
 * Manages the global trigger actions below a node, capped at MaxIndex. The constructors load
 * either from an existing link node or through ReadCreateIfAbsent with the "MercuryActions" key.
 * MenuMask tells the tree which commands suit the current count. AddChild refuses once the cap is
 * reached; otherwise it claims the first unused GlobalAction_ID and appends a new TriggerAction.
 * DeleteChildren re-reads the stored children and deletes each one that is not system generated.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.DownloadStatus;
using TelmeVan.Macs;
using LogHelper;
using TelmeVan.AccessUI.Exceptions;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Properties;
using TelmeVan.AccessUI.Shared.Properties;
using TelmeVan.Data;
using TelmeVan.DataAdapter.Shared;


namespace TelmeVan.AccessUI.Collections.Global
{
  using Resources = TelmeVan.AccessUI.Properties.Resources;
  public class TriggerActionCollection : GlobalHWCollection
  {
    #region private objects

    /// <summary>
    /// Starts at -1 and is read only through ControllerId.
    /// </summary>
    private int _controllerId = -1;

    #endregion

    #region constructors

    public TriggerActionCollection(LinkNode nodeCurrent, int maxIndex)
      : base(nodeCurrent, maxIndex)
    {
      Read();
    }

    public TriggerActionCollection(short databaseId, object parent)
      : base(databaseId, parent, "MercuryActions")
    {
      ReadCreateIfAbsent();
    }

    #endregion

    #region properties

    /// <summary>
    /// Paste is always set. AddNew is added while Count is below MaxIndex, and DeleteAll and Copy
    /// are added once any item exists. With MaxIndex 4 and Count 4 the mask is Paste, DeleteAll and
    /// Copy; with Count 0 it is Paste and AddNew.
    /// </summary>
    public override int MenuMask
    {
      get
      {
        int mask = (int)NodeMenuItems.Paste;

        if (Count < MaxIndex)
        {
          mask |= (int)NodeMenuItems.AddNew;
        }

        if (Count > 0)
        {
          mask |= (int)NodeMenuItems.DeleteAll;
          mask |= (int)NodeMenuItems.Copy;
        }
        return mask;
      }
    }

    public int ControllerId
    {
      get
      {
        return _controllerId;
      }
    }



    public new TriggerAction this[int index]
    {
      get
      {
        return (TriggerAction)List[index];
      }

      set
      {
        List[index] = value;
      }
    }

    #endregion

    #region public functions

    public override object AddChild()
    {
      // This check sits outside the try, so AddChildLimitExceededException reaches the caller
      // unwrapped and never passes through the exception handler.
      if (Count >= MaxIndex)
      {
        string sText = Resources.ActionsLimitExceededMsg;
        throw new AddChildLimitExceededException(sText);
      }

      TriggerAction oTriggerAction = null;
      try
      {
        // The index is left at -1 and handed to the new TriggerAction as is.
        Int16 nIndex = -1;
        Int16 nDatabaseId = -1;

        // access is a global database search designed to return the first unclaimed ID.
        nDatabaseId = Convert.ToInt16(FindNextDatabaseID("GlobalAction", "GlobalAction_ID"));

        // Convert.ToInt16 throws OverflowException for an ID above 32767, and the general catch
        // wraps it; a result of -1 means no ID was found, and null is returned.
        if (nDatabaseId != -1)
        {
          oTriggerAction = new TriggerAction((short)nDatabaseId, nIndex, this);
          Add(oTriggerAction);
        }
      }
      catch (IDDataException oEx)
      {
        // Rethrown only when the handler asks, and then with its original stack.
        if (AppContext.One.ExHandler.Handle(oEx))
          throw;
      }
      catch (Exception oEx)
      {
        // Other failures are wrapped in AccessAddChildException; if not rethrown, the method
        // returns null.
        var oExNew = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, oEx);
        if (AppContext.One.ExHandler.Handle(oExNew))
          throw oExNew;
      }

      return oTriggerAction;
    }

    /// <summary>
    /// Clears the current child nodes and re-reads them. The Delete result of every child that is
    /// not system generated is merged into a new _changeResult, and RemoveLinkNodeReferences runs
    /// last. System-generated children are neither deleted nor counted in the result.
    /// </summary>
    protected override void DeleteChildren()
    {
      //Assume that parent handles all underlying xml deletion.
      //Children are cleared without device side effect.
      Link.Children.ForEach(delegate (LinkNode linkNode)
      {
        linkNode.Parent = null;
      });

      Link.Children.Clear();

      ReadCollectionObjects(null);

      _changeResult = new DownloadChangeResult();

      //Iterate the retrieved collection of children and delete the AccessBO's device ID
      foreach (LinkNode child in Link.Children)
      {
        if (!child.IsSystemGenerated)
          _changeResult.MergeChangeResult(TriggerAction.Delete(child));
      }

      RemoveLinkNodeReferences();
    }

    #endregion
  }
}
