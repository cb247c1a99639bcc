/*
 * Holds every ENGAGE holiday node, whatever its parent. The parameterless constructor uses
 * database id 0, no parent and the key "MaxShort". AddChild takes the next free Event_ID from
 * NdeEventSchedule. DeleteDialog runs its checks in order and returns Cancel at the first one that
 * fails. Those checks are: the user's add and edit permission on every holiday, then edit
 * permission on any associated locks together with a confirmation, then the related items shown by
 * the deletion form. Only after all of them does a delete happen.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.Common.Logging.Interfaces;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
  /// <summary>
  /// Collection of ENGAGE holidays
  /// </summary>
  public class NdeHolidayCollection : AccessBOCollection
  {
    #region Constructor Overloads

    /// <summary>
    /// Constructor Overload for Structure Tree
    /// </summary>
    /// <param name="nodeCurrent">Current LinkNode</param>
    /// <param name="maxIndex">Max Number of holidays</param>
    public NdeHolidayCollection(LinkNode nodeCurrent, int maxIndex)
        : base(nodeCurrent, maxIndex)
    {
      Read();
    }

    /// <summary>
    /// Constructor Overload for when created on the fly
    /// </summary>
    public NdeHolidayCollection()
        : base((int)0, null, "MaxShort")
    {
      ReadCreateIfAbsent();
    }
    #endregion

    public override int MenuMask
    {
      get
      {
        int menuMask = 6;
        // Bit 1 is added only while there is room below MaxIndex. For example, Count 4 with
        // MaxIndex 10 gives 7, and Count 10 gives 6.
        if (Count < MaxIndex)
        {
          menuMask |= 1;
        }
        return menuMask;
      }
    }

    public NdeHoliday this[int index]
    {
      get
      {
        return (NdeHoliday)List[index];
      }
      set
      {
        List[index] = value;
      }
    }
    public override object AddChild()
    {
      NdeHoliday holiday = null;
      try
      {
        // -1 means no free id was found, so no holiday is added and null is returned.
        int nextId = FindNextDatabaseID("NdeEventSchedule", "Event_ID");
        if (nextId != -1)
        {
          holiday = new NdeHoliday(nextId, this);
          Add(holiday);
        }
      }
      catch (IDDataException iddex)
      {
        if (AppContext.One.ExHandler.Handle(iddex))
          throw;
      }
      catch (Exception ex)
      {
        // The failure is traced before it is wrapped, so the original exception is recorded even
        // if the handler swallows the wrapper.
        ex.WriteToTrace();

        AccessAddChildException addEx = new AccessAddChildException(
          Constant.ExceptionFailAccessBoCollectionAddChild, ex);
        if (AppContext.One.ExHandler.Handle(addEx))
          throw (addEx);
      }

      return holiday;
    }

    protected override void ReadCollectionObjects(SqlConnection connection)
    {
      using (TelmeVan.Premisys.PremisysDataContext db = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
      {
        // Filters only on namespace, so all holiday nodes in the database are loaded whatever
        // their parent node.
        List<short> holidayIds = db.Nodes.Where(
          s => s.NameSpace_ID == NameSpaceIdEnum.NdeHoliday).Select(s => s.Node_ID).
          ToList();

        foreach (var id in holidayIds)
        {
          Add(new NdeHoliday(id, this));
        }
      }
    }

    public override DeleteDialogResult DeleteDialog()
    {
      DeleteDialogResult result = new DeleteDialogResult();
      try
      {
        using (ComponentCollectionDeletionForm deleteForm
                 = new ComponentCollectionDeletionForm(this))
        {
          // First check to see if the user has permission to delete
          // Check permission
          if (this.Cast<NdeHoliday>().Any(s =>
                                          !GroupSecurity.UserHasObjectPermission((int)s.Node_ID,
                                        typeof(NdeHoliday).ToString(),
                                     Common.Security.AccessPermissionType.Add) ||
                                          !GroupSecurity.UserHasObjectPermission((int)s.Node_ID,
                                        typeof(NdeHoliday).ToString(),
                                     Common.Security.AccessPermissionType.Edit)))
          {
            // Lacking either Add or Edit permission on any single holiday blocks the whole delete,
            // and nothing is deleted.
            MessageBox.Show(Properties.Resources.You_do_not_have_permission_to_delete_one_or_more_Holidays,
                            Properties.Resources.Delete,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation);
            result.Result = DialogResult.Cancel;
            return result;
          }

          // Check to see if the holiday is associated with any Locks that the user doesn't have permission to edit
          var ndeLockIds = EngageLock.GetAssociatedNdeLockIds(178, -1);
          // The lock check and the confirmation below are skipped when no associated lock ids come
          // back.
          if (ndeLockIds.Any())
          {
            // The user must be able to edit every associated lock. Otherwise the delete is
            // cancelled before the user is asked.
            bool isUserPermittedToEdit = EngageLock.HasAddEditPermissionForSpecifiedNdeLocks(ndeLockIds);
            if (!isUserPermittedToEdit)
            {
              MessageBox.Show(Properties.Resources.One_or_more_Holidays_is_currently_associated_with_one_or_more_NDE_Locks_you_do_not_have_permission_to_edit,
                              Properties.Resources.Delete, MessageBoxButtons.OK, 
                              MessageBoxIcon.Exclamation);
              result.Result = DialogResult.Cancel;
              return result;
            }

            // Any answer other than OK is returned as the result right away.
            result.Result = MessageBox.Show(Properties.Resources.You_are_about_to_delete_all_NDE_Holiday_items,
              Properties.Resources.Delete, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);

            // Return now if the user doesn't want to go forward.
            if (result.Result != DialogResult.OK) return result;
          }

          // Now check for form NDE deletion restrictions
          if (deleteForm.RelatedItemsView.Rows.Count > 0)
          {
            // Don't allow deletion.  Show related items.  Return;
            deleteForm.ShowDialog();
            // The form's result replaces the local one, and children are deleted only when it is
            // OK.
            result = deleteForm.DeleteDialogResult;

            if (result.Result == DialogResult.OK)
            {
              DeleteChildren();
            }
          }
          else
          {
            // With no related items, the base dialog decides the result.
            result = base.DeleteDialog();
          }
        }
      }
      catch (IDDataException iddex)
      {
        // Only IDDataException is rethrown as is. Other exceptions are wrapped in a
        // DeleteDataException before being passed to the handler.
        if (AppContext.One.ExHandler.Handle(iddex))
          throw;
      }
      catch (Exception ex)
      {
        DeleteDataException dde = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete,
                                                          GetType().Name);
        if (AppContext.One.ExHandler.Handle(dde))
          throw dde;
      }

      return result;
    }
  }
}
