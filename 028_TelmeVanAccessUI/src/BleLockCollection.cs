/*
 * Lists the locks linked to one gateway node and lets the user add or delete them. Loading queries
 * the gateway's child nodes in five linked-lock namespaces and wraps each one in the lock class
 * picked by its numeric namespace id. AddChild opens the gateway's scan dialog, saves the gateway,
 * then compares its linked devices before and after to find the new one and wraps it the same way.
 * DeleteDialog shows related items before deleting children and passes failures to the application
 * exception handler.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Windows.Forms;

using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Collections;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Properties;
using TelmeVan.Data;
using TelmeVan.Premisys;
using System.Linq;
using TelmeVan.Common.Security;
using TelmeVan.BusinessObject;

namespace TelmeVan.AccessUI
{
   using Resources = TelmeVan.AccessUI.Properties.Resources;
   public class BleLockCollection : EngageMonitoringCollection
   {
      /// <summary>
      /// Loads the children at once with Read, so the collection is filled as soon as it is built.
      /// </summary>
      public BleLockCollection(LinkNode nodeCurrent, int maxIndex) : base(nodeCurrent, maxIndex) { Read(); }

      /// <summary>
      /// The parent must be a Gateway, or the cast throws InvalidCastException; its Node_ID becomes
      /// this collection's node id, and ReadCreateIfAbsent fills the collection.
      /// </summary>
      public BleLockCollection(object parent) : base((int) ((Gateway) parent).Node_ID, parent, "MaxNdeLocks") { ReadCreateIfAbsent(); }

      public override int MenuMask => 7;

      #region "Methods --------------------------------------"

      /// <summary>
      /// The getter casts, so an item that is not an EngageLock throws InvalidCastException on
      /// read; the setter stores any value unchecked.
      /// </summary>
      public EngageLock this[int index]
      {
         set => this.List[index] = value;
         get => (EngageLock) this.List[index];
      }

      /// <summary>
      /// Returns a new linked-lock object, or null when permission is missing, the link limit is
      /// reached, the dialog is cancelled, or no usable new device is found.
      /// </summary>
      public override object AddChild()
      {
         var gway = new Gateway((int) base.Node_ID);
         var gatewayLinkLimit = Gateway.GetGatewayLinkLimit();

         if(!gway.UserHasComponentPermission(AccessPermissionType.View))
         {
            string strMsg = string.Format(ResUI.BleLockCollection_AddChild_This_gateway_is_linked_to_doors_you_do_not_have_permission_to_view___0_Please_contact_your_Security_Administrator_, "\n\n");
            MessageBox.Show(strMsg, TelmeVan.Access.Common.ResUI.Permission_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
            return null;
         }
         else if(Count >= gatewayLinkLimit)
         {
            MessageBox.Show(string.Format(Resources.BleLockCollection_AddChild_, gatewayLinkLimit), Resources.BleLockCollection_AddChild_Unable_to_Add, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
         }
         else
         {
            PropertiesBase form = gway.GetDeviceScanDialog();

            if(form.ShowDialog() == DialogResult.OK)
            {
               // The gateway is saved before the comparison, which relies on CurrentLinkedDevices
               // and PreviousLinkedDevices differing after Update.
               gway.Update();

               // Find out which device was linked by the user
               var addedEngageDevice = gway.CurrentLinkedDevices.FirstOrDefault(s => !gway.PreviousLinkedDevices.Any(t => t.AcrId == s.AcrId));

               // An AcrId of -1 is treated as no device; if several devices are new, only the
               // first one is used.
               if(addedEngageDevice != null && addedEngageDevice.AcrId != -1)
               {
                  // A namespace id matching no case leaves the switch and ends at the final return
                  // null.
                  switch(addedEngageDevice.NamespaceId)
                  {
                     case 182:
                     {
                        return new LinkedEngageLockNde((int) addedEngageDevice.AcrId, addedEngageDevice.IsOldDevice);
                     }
                     case 184:
                     {
                        return new LinkedEngageLockSc((int) addedEngageDevice.AcrId, addedEngageDevice.IsOldDevice);
                     }
                     case 186:
                     {
                        return new LinkedEngageLockLe((int) addedEngageDevice.AcrId, addedEngageDevice.IsOldDevice);
                     }
                     case 210:
                     {
                        return new LinkedEngageLockRmru((int) addedEngageDevice.AcrId, addedEngageDevice.IsOldDevice);
                     }
                     case 212:
                     {
                        return new LinkedEngageLockCte((int) addedEngageDevice.AcrId, addedEngageDevice.IsOldDevice);
                     }
                  }
               }
            }
         }

         return null;
      }

      /// <summary>
      /// Opens its own data context from the system connection string rather than using the
      /// connection argument.
      /// </summary>
      protected override void ReadCollectionObjects(SqlConnection connection)
      {
         using(PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
         {
            var q = dc.Nodes.Where(s => (s.NameSpace_ID == NameSpaceIdEnum.LinkedNdeLock ||
                                         s.NameSpace_ID == NameSpaceIdEnum.LinkedSchlageControl ||
                                         s.NameSpace_ID == NameSpaceIdEnum.LinkedLELock ||
                                         s.NameSpace_ID == NameSpaceIdEnum.LinkedRmruLock ||
                                         s.NameSpace_ID == NameSpaceIdEnum.LinkedCteLock)
                                        && s.Parent_Node_ID == Node_ID);
            // ToList runs the query once and keeps only each node id and namespace id pair.
            var results = q.Select(s => new { s.Node_ID, s.NameSpace_ID }).ToList();

            foreach(var child in results)
            {
               // Nodes whose namespace id matches no case are skipped and never added.
               switch(child.NameSpace_ID)
               {
                  case 182:
                  {
                     Add(new LinkedEngageLockNde(child.Node_ID, this));
                     break;
                  }
                  case 184:
                  {
                     Add(new LinkedEngageLockSc(child.Node_ID, this));
                     break;
                  }
                  case 186:
                  {
                     Add(new LinkedEngageLockLe(child.Node_ID, this));
                     break;
                  }
                  case 210:
                  {
                     Add(new LinkedEngageLockRmru(child.Node_ID, this));
                     break;
                  }
                  case 212:
                  {
                     Add(new LinkedEngageLockCte(child.Node_ID, this));
                     break;
                  }
               }
            }
         }
      }

      public override DeleteDialogResult DeleteDialog()
      {
         DeleteDialogResult result = new DeleteDialogResult();

         try
         {
            using(ComponentCollectionDeletionForm dlgRelated = new ComponentCollectionDeletionForm(this))
            {
               // The related-items dialog appears only when it lists at least one row; otherwise
               // the base deletion dialog decides.
               if(dlgRelated.RelatedItemsView.Rows.Count > 0)
               {
                  dlgRelated.ShowDialog();
                  result = dlgRelated.DeleteDialogResult;

                  if(result.Result == DialogResult.OK)
                  {
                     // Children are deleted only when the user confirms with OK.
                     DeleteChildren();
                  }
               }
               else
               {
                  result = base.DeleteDialog();
               }
            }
         }
         catch(DeleteDataException deleteEx)
         {
            // used only to avoid wrapping the exception
            if(AppContext.One.ExHandler.Handle(deleteEx))
            {
               // A bare throw keeps the original stack trace; if the handler returns false, the
               // default result is returned.
               throw;
            }
         }
         catch(Exception ex)
         {
            // Any other failure is wrapped with the class name, so the handler can report which
            // collection failed.
            DeleteDataException dex = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete, this.GetType().Name);

            if(AppContext.One.ExHandler.Handle(dex))
            {
               throw dex;
            }
         }
         return result;
      }

      #endregion

   }
}
