/*
 * Holds the alarm acknowledgement priority levels. It reads every row from
 * ID_AlarmAckPriorityLevelRead and creates new levels with ids from the AlarmAckPriorityLevel
 * table. Each constructor loads at once, the tree-node one through Read and the parent-object one
 * through ReadCreateIfAbsent. ReadCollectionObjects and AddChild both build AlarmAckPriority
 * objects owned by this collection. MenuMask queries the same stored procedure every time it is
 * read.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using TelmeVan.Access.Common;
using TelmeVan.Common;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
   /// <summary>
   /// Represents a collection of
   /// <see cref="TelmeVan.AccessUI.AlarmAckPriority"/> objects.
   /// </summary>
   public class AlarmAckPriorityCollection : AccessBOCollection
   {
      /// <summary>
      /// Gets or sets the <see cref="TelmeVan.AccessUI.AlarmAckPriority"/>
      /// at the specified index.
      /// </summary>
      public AlarmAckPriority this[ int index ]
      {
         get
         {
            return (AlarmAckPriority) ( List[index] );
         }
         set
         {
            List[index] = value;
         }
      }

      /// <summary>
      /// Gets the menu mask for this <see cref="TelmeVan.AccessUI.AlarmAckPriorityCollection"/>.
      /// </summary>
      public override int MenuMask
      {
         // NoProperty is always set, and New is set while Count is below MaxIndex. Delete follows
         // the stored rows, so it can be on even when nothing is loaded in memory. For example,
         // MaxIndex 5, Count 2 and no stored rows gives NoProperty plus New.
         get
         {
            DataTable lTable = null;
            int lReturn = 0;

            lReturn = (int) TelmeVan.Common.tDataMenuMask.IDDataNoPropertyMenu;

            if ( Count < MaxIndex )
               lReturn = ( lReturn | (int) tDataMenuMask.IDDataNewMenu );

            //Check in the database also... so we get the exact count
            lTable = Lookup.GetDataTableLookup("ID_AlarmAckPriorityLevelRead",
                                               "@AlarmAckPriorityLevel_ID",
                                               (short) -1);
            // A null lookup result counts as zero rows.
            if ( lTable != null && lTable.Rows.Count > 0 )
            {
               lReturn = ( lReturn | (int) tDataMenuMask.IDDataDeleteMenu );
            }

            return lReturn;
         }
      }

      /// <summary>
      /// Initializes a new instance of the
      /// <see cref="AlarmAckPriorityCollection"/> class.
      /// </summary>
      public AlarmAckPriorityCollection(LinkNode nodeCurrent, int maxIndex)
         :base(nodeCurrent, maxIndex)
      {
         Read();
      }

      /// <summary>
      /// Used when the collection hangs off a parent object. It reads through ReadCreateIfAbsent.
      /// </summary>
      public AlarmAckPriorityCollection(int parentId, object parent) :
         base( parentId, parent, "AlarmAckPriority" )
      {
         ReadCreateIfAbsent();
      }

      /// <summary>
      /// Creates a default <see cref="TelmeVan.AccessUI.AlarmAckPriority"/> object.
      /// </summary>
      /// <returns>An AccessBO for the new child alarm acknowledgement priority</returns>
      public override object AddChild()
      {
         AlarmAckPriority lAlarmAckPriority = null;

         try
         {
            int nextAlarmAckPriorityID = -1;
            // Asks for the next free AlarmAckPriorityLevel_ID. -1 means none, and the method then
            // returns null with the collection unchanged.
            nextAlarmAckPriorityID = FindNextDatabaseID( "AlarmAckPriorityLevel",
                                                          "AlarmAckPriorityLevel_ID" );

            if ( nextAlarmAckPriorityID != -1 )
            {
               lAlarmAckPriority = new AlarmAckPriority( nextAlarmAckPriorityID, this );
               Add( lAlarmAckPriority );
            }
         }
         catch (TelmeVan.Data.IDDataException lex)
         {
            // Data exceptions are passed to the handler as they are, and anything else is traced
            // and wrapped first. In either case, a handler returning true causes a rethrow.
            if (AppContext.One.ExHandler.Handle(lex))
               throw;
         }
         catch( Exception lException )
         {
            lException.WriteToTrace();
            AccessAddChildException lFinalEx = new AccessAddChildException( Constant.ExceptionFailAccessBoCollectionAddChild, lException );
            if ( AppContext.One.ExHandler.Handle( lFinalEx ) )
               throw lFinalEx;
         }

         return lAlarmAckPriority;
      }

      protected override void ReadCollectionObjects( SqlConnection connection )
      {
         // Runs on a connection the caller has already opened.
         SqlCommand lCommand = new SqlCommand( "ID_AlarmAckPriorityLevelRead", connection );
         lCommand.CommandType = CommandType.StoredProcedure;

         SqlParameter lParam = new SqlParameter( "@AlarmAckPriorityLevel_ID", SqlDbType.Int );
         // -1 stands in for a single level id. Every returned row is then added as an
         // AlarmAckPriority parented to this collection.
         SqlParamHelper.SetInt( lParam, -1 );
         lCommand.Parameters.Add( lParam );

         using ( SqlDataReader lReader = lCommand.ExecuteReader() )
         {
            while ( lReader.Read() )
            {
               Add( new AlarmAckPriority( SqlParamHelper.GetInt( lReader["AlarmAckPriorityLevel_ID"] ),
                          this ) );
            }
         }
      }
   }
}
