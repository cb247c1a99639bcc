/*
 * Manages the gateways under one site node. Reading loads every Node row in the Gateway namespace
 * whose parent is this collection's Node_ID. AddChild creates a new gateway only when the site key
 * exists and a free Gateway_ID is found. DeleteDialog first checks for related items through the
 * deletion form. If there are none, it warns about gateways that still have linked devices before
 * passing to the base delete dialog. Exceptions from both methods go to the application handler,
 * which decides whether they are rethrown.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.Common.Logging.Interfaces;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Common.Security;
using TelmeVan.AccessUI.Properties;

namespace TelmeVan.AccessUI
{
  using Resources = TelmeVan.AccessUI.Properties.Resources;
  /// <summary>
  /// Collection of GATs
  /// </summary>
  public class GatewayCollection : AccessBOCollection
  {
    #region Constructor Overloads

    /// <summary>
    /// Constructor Overload for Structure Tree
    /// </summary>
    /// <param name="nodeCurrent">Current LinkNode</param>
    /// <param name="maxIndex">Max Number of Gateways</param>
    public GatewayCollection(LinkNode nodeCurrent, int maxIndex)
      : base(nodeCurrent, maxIndex)
    {
      Read();
    }

    /// <summary>
    /// Constructor Overload for when created on the fly
    /// </summary>
    /// <param name="parent">Parent object</param>
    public GatewayCollection(object parent)
      : base((int) ((NdeSite) parent).Node_ID, parent, "MaxShort")
    {
      // The parent must be an NdeSite, because the base-constructor argument casts it to read
      // Node_ID. Any other type throws InvalidCastException before this line runs.
      ReadCreateIfAbsent();
    }
    #endregion

    public override int MenuMask
    {
      get
      {
        // The mask is the constant 7 whatever the Count, unlike the holiday and indicator
        // collections, whose masks change with Count.
        return 7;
      }
    }

    #region Structure Tree

    public Gateway this[int index]
    {
      get
      {
        return (Gateway) List[index];
      }
      set
      {
        List[index] = value;
      }
    }
    public override object AddChild()
    {
      Gateway gat = null;
      try
      {
        // Without a configured site key, no id is looked up and nothing is added. The user is
        // warned and the method returns null.
        if (EngageLock.NdeSiteKeyConfigured())
        {
          int nextId = FindNextDatabaseID("NdeGateway", "Gateway_ID");
          // -1 means no free Gateway_ID was found, so nothing is added and null is returned.
          if (nextId != -1)
          {
            gat = new Gateway(nextId, this);
            Add(gat);
          }
        }
        else
        {
          MessageBox.Show(Resources.GatewayCollection_AddChild_Unable_to_add_Gateway_because_PremiSys_ENGAGE_site_key_has_not_been_created_+ "\n\n" +
                                  Resources.GatewayCollection_AddChild_Please_contact_System_Administrator_and_use_Tools_option_NDE_Site_Generation_to_create_the_required_site_key_, 
                                  Resources.GatewayCollection_AddChild_Site_Key_Required, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
      }
      catch (IDDataException iddex)
      {
        // A true result from the handler rethrows the original exception with its stack. Otherwise
        // the exception is swallowed and the method returns gat.
        if (AppContext.One.ExHandler.Handle(iddex))
          throw;
      }
      catch (Exception ex)
      {
        // Other failures are traced and then wrapped in an AccessAddChildException so that the
        // handler sees one exception type for a failed add.
        ex.WriteToTrace();
        AccessAddChildException addEx = new AccessAddChildException(
          Constant.ExceptionFailAccessBoCollectionAddChild, ex);
        if (AppContext.One.ExHandler.Handle(addEx))
          throw (addEx);
      }

      return gat;
    }
    #endregion

    protected override void ReadCollectionObjects(SqlConnection connection)
    {
      using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
      {
        // Only direct children of this site node are read. Gateways under other sites are left
        // out.
        List<short> gatewayIds = db.Nodes.Where(s => s.NameSpace_ID == NameSpaceIdEnum.Gateway && s.Parent_Node_ID == Node_ID).Select(s => s.Node_ID).ToList();

        foreach (var id in gatewayIds)
        {
          Add(new Gateway(id, this));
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
          // When related items exist, the form lists them and the user decides. Children are
          // deleted only when the form returns OK.
          if (deleteForm.RelatedItemsView.Rows.Count > 0)
          {
            // Don't allow deletion.  Show related items.  Return;
            deleteForm.ShowDialog();
            result = deleteForm.DeleteDialogResult;

            if (result.Result == DialogResult.OK)
            {
              DeleteChildren();
            }
          }
          else
          {
            // Check to see if any Gateways have doors linked
            List<string> gatewaysWithDoorsLinked =
                          List.Cast<Gateway>().Where(s => s.CurrentLinkedDevices.Count > 0).Select(s => s.Name).ToList();

            // The linked-device warning is shown only when no related items were found.
            if (gatewaysWithDoorsLinked.Any())
            {
              // Sort by name
              gatewaysWithDoorsLinked.Sort();

              StringBuilder sb = new StringBuilder();
              // The singular or plural text is chosen from the count. The same choice is made for
              // the two messages below.
              sb.AppendLine(gatewaysWithDoorsLinked.Count > 1
                              ? ResUI.GatewayCollection_DeleteDialog_The_following_Gateways_have_doors_linked_ : ResUI.GatewayCollection_DeleteDialog_The_following_Gateway_has_doors_linked_);
              sb.Append(string.Join("\n", gatewaysWithDoorsLinked.Take(10)));

              // At most 10 names are listed. For example, with 13 linked gateways, 10 names are
              // shown, then the "more" text is formatted with 3 as argument 0 and a newline as
              // argument 1.
              if (gatewaysWithDoorsLinked.Count > 10)
              {
                sb.Append(string.Format(ResUI.GatewayCollection_DeleteDialog__1____0__more, gatewaysWithDoorsLinked.Count - 10, "\n"));
              }

              sb.Append("\n\n");
              sb.AppendLine(gatewaysWithDoorsLinked.Count > 1
                              ? ResUI.GatewayCollection_DeleteDialog_You_must_unlink_these_doors_before_the_Gateways_can_be_deleted__ : ResUI.GatewayCollection_DeleteDialog_You_must_unlink_these_doors_before_the_Gateway_can_be_deleted__);
              sb.Append(gatewaysWithDoorsLinked.Count > 1
                              ? ResUI.GatewayCollection_DeleteDialog_Do_you_want_to_unlink_all_doors_and_delete_the_Gateways_now_ : ResUI.GatewayCollection_DeleteDialog_Do_you_want_to_unlink_all_doors_and_delete_the_Gateway_now_);

              DialogResult deleteAll = MessageBox.Show(sb.ToString(),
                              TelmeVan.AccessUI.Properties.Resources.Gateway_Links,
                              MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);

              // Any answer other than Yes cancels, and the base dialog is not reached.
              if (deleteAll != DialogResult.Yes)
              {
                result.Result = DialogResult.Cancel;
                return result;
              }
            }
            
            // This line is reached when no gateway has linked devices or after the user answered
            // Yes. This method does no unlinking itself.
            result = base.DeleteDialog();            
          }
        }
      }
      catch (DeleteDataException ddex)
      {
        // A DeleteDataException is passed on unchanged. Any other exception is wrapped in a
        // DeleteDataException first, so that the handler always receives a delete failure.
        if (AppContext.One.ExHandler.Handle(ddex))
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
