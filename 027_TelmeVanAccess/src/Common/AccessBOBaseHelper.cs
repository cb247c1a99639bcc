using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using static TelmeVan.AppContext;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Premisys;
using Constant = TelmeVan.Access.Common.Constant;

namespace TelmeVan.Access.Common
{
   // This is a helper for managing common DB operations
   // Constrcutor takes the object to 'help' for performing the DB operations
   // The constructor asserts this object is not null, meaning the helpee is alive.
   public class AccessBOBaseHelper
   {
      // Securiy cache for all actions
      private static readonly CacheFunctionReturnValueWithTimeout<short, List<GroupHardwareSecurity>> SecurityCache = new(new TimeSpan( 0, 0, 5 ), 
                                                                                                                           ReadAllSecurityForNamespace);
      // Member variable of object's service to help
      // We add the 'I' because we are not a 'real' service
      private IAccessBOBase _iAccessBOBase;

      /// <summary>
      /// Read leaves Modified_TimeStamp at this value when no record exists, so ReadCreateIfAbsent
      /// compares against it to detect a missing record.
      /// </summary>
      public static readonly DateTime DefaultModified_TimeStamp = Constant.DefaultStartTimeDateTime;

      /// <summary>
      ///    Use this constructor to manage an object
      /// </summary>
      /// <param name="boBase">The object to 'help' performing operations with the DB (service)</param>

      public AccessBOBaseHelper(IAccessBOBase boBase)
      {
         // Reject null here so every member can use the helpee without its own null check.
         AssertArgumentNotNull(boBase, "boBase");
         _iAccessBOBase = boBase;
      }

      /// <summary>
      ///    Get a reference to the service being helped
      /// </summary>
      /// <value>The object that this helper is helping</value>
      #region Common DB Interface

      public IAccessBOBase Helpee
      {
         get { return _iAccessBOBase; }
      }

      /// <summary>
      ///    Checks to see that the specified object is not 'null'
      ///    If the specified object is 'null' it throws an 'ArgumentNullException'
      /// </summary>
      /// <param name="o">The object being asserted not null</param>
      /// <param name="objectParamName">Name of the object being asserted not null</param>
      /// <exception cref="ArgumentNullException">If 'o' is 'null'</exception>

      // Static method to assert that an object parameter is not null
      public static void AssertArgumentNotNull(object o, [System.ComponentModel.Localizable(false)] string objectParamName)
      {
         if (null == o)
         {
            throw new ArgumentNullException(objectParamName);
         }
      }

      /// <summary>
      ///    Read from the Db to populate this object, or reset for a new create
      /// </summary>
      ///
      // Read from the DB to populate this object, or reset for a new create

      public void ReadCreateIfAbsent()
      {
         // Try to read from the DB
         Helpee.Read();

         // If the result is the default timestamp reset (for create)
         if (DefaultModified_TimeStamp == Helpee.Modified_TimeStamp)
         {
            // Create must run after Read, because only Read tells us whether the record is absent;
            // a record that exists keeps the values Read loaded.
            Helpee.Create();
         }
      }

      /// <summary>
      ///    Reads the security using the Name Space ID and Node ID as a primary key
      /// </summary>
      /// <returns>Returns all of the security privileges of this object</returns>

      public Dictionary<int, GroupHardwareSecurity> ReadSecurity()
      {
         // Results come from a cache shared by all helpers and kept for 5 seconds, so changes made
         // in that window may not show yet.
         return ReadSecurity( _iAccessBOBase.NameSpaceID, _iAccessBOBase.Node_ID );
      }

      /// <summary>
      /// Reads the security rights of all groups for every node in the given namespace
      /// </summary>
      /// <param name="nameSpaceId">Id of the namespace</param>
      /// <returns>Security rights of all nodes in the namespace</returns>
      private static List<GroupHardwareSecurity> ReadAllSecurityForNamespace( short nameSpaceId )
      {
         // One query loads every node of the namespace, so the 5-second cache can serve all nodes
         // in it from a single DB round trip.
         using (PremisysDataContext dContext = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ))
         {
            // The inner join leaves out filter rows whose group no longer exists, and groups that
            // have no filter row in this namespace.
            var qSecurity = from groups in dContext.Groups
                            join groupHardwareFilters in dContext.GroupFilterHardwares
                                on groups.group_id equals groupHardwareFilters.Group_ID
                            where groupHardwareFilters.NameSpace_ID == nameSpaceId
                            select new GroupHardwareSecurity
                            {
                               Name = groups.display_name,
                               GroupId = groupHardwareFilters.Group_ID,
                               NameSpaceId = groupHardwareFilters.NameSpace_ID,
                               DatabaseId = groupHardwareFilters.Database_ID,
                               AddAllow = groupHardwareFilters.AddPermissionAllow,
                               AddDeny = groupHardwareFilters.AddPermissionDeny,
                               DeleteAllow = groupHardwareFilters.DeletePermissionAllow,
                               DeleteDeny = groupHardwareFilters.DeletePermissionDeny,
                               ViewActionsAllow = groupHardwareFilters.ViewActionsPermissionAllow,
                               ViewActionsDeny = groupHardwareFilters.ViewActionsPermissionDeny,
                               ViewAllow = groupHardwareFilters.ViewPermissionAllow,
                               ViewDeny = groupHardwareFilters.ViewPermissionDeny,
                               IsInherited = groupHardwareFilters.IsInherited,
                               IsBase = false
                            };

            // ToList runs the query before the context is disposed; a deferred query returned from
            // here would fail when it was enumerated later.
            return qSecurity.ToList();
         }
      }

      /// <summary>
      /// Searches the collection of pre-cached security info to retrieve the security rights for a particular
      /// groups for a given node in given namespace
      /// </summary>
      /// <param name="nameSpaceId">Id of the namespace to which the BO Node belongs</param>
      /// <param name="nodeId">Node id of the BO</param>
      /// <returns>Security rights of the provided node for list of groups</returns>
      private static Dictionary<int, GroupHardwareSecurity> ReadSecurity( short nameSpaceId, short nodeId )
      {
         // The cache is keyed by namespace only, so two nodes in one namespace share one entry and
         // one expiry time.
         List<GroupHardwareSecurity> allSecurityForNameSpace = SecurityCache.Get( nameSpaceId );
         // ToDictionary throws ArgumentException if one node has two rows for the same GroupId, so
         // the data must hold at most one row per group and node. A node with no rows gives an
         // empty dictionary.
         var groupSecurities = allSecurityForNameSpace
            .Where( i => i.DatabaseId == nodeId )
            .ToDictionary( groupSecurity => groupSecurity.GroupId );

         return groupSecurities;
      }

      /// <summary>
      ///    Deletes all security record associated to this object
      /// </summary>
      public void DeleteSecurity()
      {
         // The cached security is not cleared here, so ReadSecurity can still return the deleted
         // rows for up to 5 seconds.
         using (PremisysDataContext dContext = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ))
         {
            // The same join as the read query is used, so only rows whose group exists are
            // deleted. Rows for a group that no longer exists stay in the table.
            var qGroup = from groups in dContext.Groups
                         join groupHardwareFilters in dContext.GroupFilterHardwares 
                             on groups.group_id equals groupHardwareFilters.Group_ID                          
                         where groupHardwareFilters.NameSpace_ID == _iAccessBOBase.NameSpaceID && 
                                       groupHardwareFilters.Database_ID == _iAccessBOBase.Node_ID
                             select groupHardwareFilters;

            // AsEnumerable loads the rows through this context, so they are tracked and
            // DeleteAllOnSubmit can mark them for deletion. If no rows match, nothing is deleted.
            dContext.GroupFilterHardwares.DeleteAllOnSubmit( qGroup.AsEnumerable() );
            // All marked rows are deleted in a single SubmitChanges call.
            dContext.SubmitChanges();
         }
      }

      // Use this static method to handle exceptions originating from your service
      // so you have a central location for all your data access handling

      public static void HandleException(
         string origExSource, string origExMessage, Exception origExOrWrapped
         )
      {
         // The trace uses the source and message passed in, which the Handle*Exception methods
         // take from the original exception, not from the wrapper.
         System.Diagnostics.Trace.WriteLine(
            Constant.LabelSource + origExSource + ", " + Constant.LabelDescription + origExMessage
            );

         // If the handler returns false, this method returns normally and the caller goes on as if
         // nothing had failed.
         if (true == AppContext.One.ExHandler.Handle(origExOrWrapped))
         {
            // The Exception Handler may rethrow or not
            // You need to rethrow regardless
            throw origExOrWrapped;
         }
      }

      // Static method to handle create exceptions
      public static void HandleCreateException(Type exceptionHandlingType, Exception ex)
      {
         // If already wrapped, then just handle it as is, don't double wrap
         if (ex is CreateDataException)
         {
            // The exception is already a CreateDataException, so it is passed on as it is and not
            // wrapped again.
            if (true == AppContext.One.ExHandler.Handle(ex))
            {
               // The Exception Handler may rethrow or not
               // You need to rethrow regardless
               throw ex;
            }
         }
         else
         {
            // Wraps the original exception
            CreateDataException Ex = new CreateDataException(
               ex, TelmeVan.Access.Common.Constant.ExceptionFailAccessBoCreate,
               exceptionHandlingType.Name);

            // The wrapper carries the helped type's name, so the handler can tell which business
            // object failed.
            HandleException(ex.Source, ex.Message, Ex);
         }
      }

      // Static method to handle Read exceptions

      public static void HandleReadException(Type exceptionHandlingType, Exception ex)
      {
         // If already wrapped, then just handle it as is, don't double wrap
         if (ex is ReadDataException)
         {
            // The exception is already a ReadDataException, so it is passed on as it is and not
            // wrapped again.
            if (true == AppContext.One.ExHandler.Handle(ex))
            {
               // The Exception Handler may rethrow or not
               // You need to rethrow regardless
               throw ex;
            }
         }
         else
         {
            // Wraps the original exception
            ReadDataException Ex = new ReadDataException(
               ex, TelmeVan.Access.Common.Constant.ExceptionFailAccessBoActionLoad,
               exceptionHandlingType.Name);
            // If the handler returns false, the caller of HandleReadException carries on without
            // an exception.
            HandleException(ex.Source, ex.Message, Ex);
         }
      }

      // Static method to handle Update exceptions

      public static void HandleUpdateException(Type exceptionHandlingType, Exception ex)
      {
         // If already wrapped, then just handle it as is, don't double wrap
         if (ex is UpdateDataException)
         {
            // The exception is already an UpdateDataException, so it is passed on as it is and not
            // wrapped again.
            if (true == AppContext.One.ExHandler.Handle(ex))
            {
               // The Exception Handler may rethrow or not
               // You need to rethrow regardless
               throw ex;
            }
         }
         else
         {
            // Wraps the original exception
            UpdateDataException Ex = new UpdateDataException(
               ex, TelmeVan.Access.Common.Constant.ExceptionFailAccessBoUpdate,
               exceptionHandlingType.Name);

            HandleException(ex.Source, ex.Message, Ex);
         }
      }

      // Static method to handle Delete exceptions

      public static void HandleDeleteException(Type exceptionHandlingType, Exception ex)
      {
         // If already wrapped, then just handle it as is, don't double wrap
         if (ex is DeleteDataException)
         {
            // The exception is already a DeleteDataException, so it is passed on as it is and not
            // wrapped again.
            if (true == AppContext.One.ExHandler.Handle(ex))
            {
               // The Exception Handler may rethrow or not
               // You need to rethrow regardless
               throw ex;
            }
         }
         else
         {
            // Wraps the original exception
            DeleteDataException Ex = new DeleteDataException(
               ex, TelmeVan.Access.Common.Constant.ExceptionFailAccessBoDelete,
               exceptionHandlingType.Name);

            HandleException(ex.Source, ex.Message, Ex);
         }
      }

      /// <summary>
      /// Adds the helped object once per namespace and node, with three sub-item columns:
      /// description, online status and online fault status.
      /// </summary>
      public void AddListViewItem(ListView lv)
      {
         // Only add if not already in there, we can have only one item per unique node per lv
         if (false == ItemExist(lv.Items))
         {
            // Tag holds Helpee.Link, which ItemExist later reads as a LinkNode to find duplicates.
            var newItem = new ListViewItem(Helpee.Name)
            {
               ImageIndex = Helpee.DefaultIcon,
               Tag = Helpee.Link,
               Text = Helpee.Name
            };
            // Add description
            newItem.SubItems.Add(new ListViewItem.ListViewSubItem {
               Name = ResUI.TextDescription, Text = Helpee.Description
            });
            // Add online status
            newItem.SubItems.Add(new ListViewItem.ListViewSubItem
            {
               Name = TelmeVan.Access.Common.Properties.Resources.Status_1,
               Text = string.Empty
            });
            // Add online fault status
            newItem.SubItems.Add(new ListViewItem.ListViewSubItem
            {
               Name = TelmeVan.Access.Common.Properties.Resources.Status_2,
               Text = string.Empty
            });
            // The sub-items are added in a fixed order, so they must match the order of the list
            // view's columns.
            lv.Items.Add( newItem );
         }
      }


      /// <summary>
      /// Matches items on namespace and node id together, because node ids alone can repeat across
      /// namespaces.
      /// </summary>
      private bool ItemExist(
         System.Windows.Forms.ListView.ListViewItemCollection listViewItemCollection)
      {
         bool blnExist = false;

         foreach (ListViewItem lvi in listViewItemCollection)
         {
            // Items whose Tag is not a LinkNode never count as a match, so they cannot block
            // adding this object.
            if (lvi.Tag is LinkNode myNode &&
                  myNode.NamespaceId == Helpee.NameSpaceID &&
                  myNode.Id == Helpee.Node_ID)
            {
               blnExist = true;
               break;
            }
         }

         return blnExist;
      }

      #endregion
   }
}
