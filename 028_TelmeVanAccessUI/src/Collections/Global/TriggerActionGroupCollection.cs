/*
 * Manages the global trigger action groups under a node, limited to MaxIndex entries. Construction
 * reads either an existing link node or, through ReadCreateIfAbsent, the "SCPActionGroups" node
 * under a parent. AddChild checks the limit, claims the first unused GlobalActionGroup_ID and
 * appends a TriggerActionGroup; exceptions go to HandleAddChildException. DeleteChildren re-reads
 * the stored children and deletes the ones that are not system generated.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.DownloadStatus;
using TelmeVan.Common;
using TelmeVan.Events;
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
  public class TriggerActionGroupCollection : GlobalHWCollection
  {
    #region properties

    /// <summary>
    /// Like the trigger collections but without Copy: Paste always, AddNew below MaxIndex, and
    /// DeleteAll when Count is above zero.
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
        }

        return mask;
      }
    }

    /// <summary>
    /// Just MaxIndex under another name. CanAddAnother compares Count against it, so Count 10 with
    /// MaxIndex 10 makes AddChild throw.
    /// </summary>
    private int MaxActionGroupCount
    {
      get
      {
        return MaxIndex;
      }
    }

    private bool CanAddAnother
    {
      get
      {
        return Count < MaxActionGroupCount;

      }
    }

    #endregion

    #region constructors

    public TriggerActionGroupCollection(LinkNode nodeCurrent, int maxIndex)
      : base(nodeCurrent, maxIndex)
    {
      Read();
    }

    public TriggerActionGroupCollection(short databaseId, object parent)
      : base(databaseId, parent, "SCPActionGroups")
    {
      ReadCreateIfAbsent();
    }

    #endregion

    #region public functions

    public override object AddChild()
    {
      // The limit exception is thrown before the try, so it does not go through
      // HandleAddChildException.
      if (!CanAddAnother)
      {
        var sText = Resources.ActionGroupLimitExceededMsg;
        throw new AddChildLimitExceededException(sText);
      }

      TriggerActionGroup oTriggerActionGroup = null;
      try
      {
        int nAvailableDatabaseId = FindNextDatabaseID("GlobalActionGroup",
                                  "GlobalActionGroup_ID");
        // On -1 nothing is added. Any exception goes to HandleAddChildException, and if that call
        // does not throw, the method returns null.
        if (nAvailableDatabaseId != -1)
        {
          oTriggerActionGroup = new TriggerActionGroup((short)nAvailableDatabaseId, this);
          Add(oTriggerActionGroup);
        }
      }
      catch (Exception oEx)
      {
        HandleAddChildException(oEx);
      }

      return oTriggerActionGroup;

    }

    /// <summary>
    /// Clears and re-reads the child nodes, merges TriggerActionGroup.Delete for each child that is
    /// not system generated into a fresh _changeResult, then calls RemoveLinkNodeReferences.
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
          _changeResult.MergeChangeResult(TriggerActionGroup.Delete(child));
      }

      RemoveLinkNodeReferences();
    }

    #endregion
  }
}
