/*
 * Manages the global triggers below a node, capped at MaxIndex. The constructors read an existing
 * link node or call ReadCreateIfAbsent with the "MercuryTriggers" key. AddChild claims the first
 * unused GlobalTrigger_ID and appends a Trigger. DeleteDialog first shows the related-items form
 * and calls DeleteChildren only if the user confirms. DeleteChildren re-reads the stored children
 * and deletes every one that is not system generated, collecting the results in _changeResult.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.DownloadStatus;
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
  using Resources = TelmeVan.AccessUI.Properties.Resources;
  public class TriggerCollection : GlobalHWCollection
  {
    #region properties

    /// <summary>
    /// Paste always; AddNew while Count is below MaxIndex; DeleteAll and Copy once the collection
    /// holds anything. For example, Count 2 with MaxIndex 8 yields all four flags.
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

    /// <summary>
    /// Typed indexer over the base list; a slot holding something other than a Trigger makes the
    /// getter throw InvalidCastException.
    /// </summary>
    public new Trigger this[int index]
    {
      get
      {
        return (Trigger)List[index];
      }

      set
      {
        List[index] = value;
      }
    }

    #endregion

    #region private objects
    /// <summary>
    /// Starts at -1 and is exposed read-only through ControllerId.
    /// </summary>
    private int _controllerId = -1;
    #endregion

    #region constructors

    public TriggerCollection(LinkNode nodeCurrent, int maxIndex)
      : base(nodeCurrent, maxIndex)
    {
      Read();
    }

    public TriggerCollection(short databaseId, object parent)
      : base(databaseId, parent, "MercuryTriggers")
    {
      ReadCreateIfAbsent();
    }

    #endregion

    #region protected fucntions

    public override object AddChild()
    {
      // Checked before the try, so the limit exception goes straight to the caller rather than
      // through HandleAddChildException.
      if (Count >= MaxIndex)
      {
        var sText = Resources.TriggerLimitExceededMsg;
        throw new AddChildLimitExceededException(sText);
      }

      Trigger oTrigger = null;
      try
      {
        int nDatabaseId = FindNextDatabaseID("GlobalTrigger",
                                  "GlobalTrigger_ID");
        // -1 means no free ID, leaving the result null; exceptions from the lookup or constructor
        // go to HandleAddChildException, and null is returned if that call does not throw.
        if (nDatabaseId != -1)
        {
          oTrigger = new Trigger((short)nDatabaseId, this);
          Add(oTrigger);
        }
      }
      catch (Exception oEx)
      {
        HandleAddChildException(oEx);
      }

      return oTrigger;
    }

    #endregion

    #region public fucntions

    /// <summary>
    /// Calls the base Clear non-virtually, emptying the in-memory list through the base
    /// implementation.
    /// </summary>
    protected override void ReadCollectionObjectsAfter()
    {
      base.Clear();
    }

    /// <summary>
    /// Shows the deletion dialog when related items exist and deletes the collection.
    /// </summary>
    /// <returns>DeleteDialogResult</returns>
    public override DeleteDialogResult DeleteDialog()
    {
      // This default is what the method returns if an exception is handled without being rethrown.
      var oDeleteDialogResult = new DeleteDialogResult();
      try
      {
        using (var confirmDlg = new ComponentCollectionDeletionForm(this))
        {
          //If there are related items to delete, show this dialog.
          if ((confirmDlg.RelatedItemsView).Rows.Count > 0)
          {
            // ShowDialog blocks until the form closes. Its result is returned even when the user
            // cancels, but DeleteChildren runs only on OK.
            confirmDlg.ShowDialog();
            oDeleteDialogResult = confirmDlg.DeleteDialogResult;

            if (oDeleteDialogResult.Result == DialogResult.OK)
            {
              DeleteChildren();
            }
          }
          else
          {
            // With no related rows, the base dialog decides and performs the deletion.
            oDeleteDialogResult = base.DeleteDialog();
          }
        }
      }
      catch (DeleteDataException oEx)
      {
        // A DeleteDataException reaches the handler unchanged and is rethrown only when the
        // handler asks.
        if (AppContext.One.ExHandler.Handle(oEx))
          throw;
      }
      catch (Exception oEx)
      {
        // Other failures are wrapped in DeleteDataException with this type's name.
        var oExNew = new DeleteDataException(oEx, Constant.ExceptionFailAccessBoDelete, GetType().Name);
        if (AppContext.One.ExHandler.Handle(oExNew))
          throw oExNew;
      }
      return oDeleteDialogResult;
    }

    /// <summary>
    /// Detaches and clears the current child nodes, re-reads them, and merges Trigger.Delete for
    /// each child that is not system generated into a new _changeResult. System-generated triggers
    /// are left out of both the deletion and the result.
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
          _changeResult.MergeChangeResult(Trigger.Delete(child));
      }

      // Runs after the loop, once every eligible child has been deleted.
      RemoveLinkNodeReferences();
    }
    #endregion
  }
}
