/*
 * Holds the alarm acknowledgement triggers. It reads all rows from ID_AlarmAckTriggerRead and
 * allocates new ids from the AlarmAckTrigger table. Construction loads immediately, through Read
 * for a tree node or ReadCreateIfAbsent for a parent object. Every loaded or added AlarmAckTrigger
 * has this collection as its parent. MenuMask runs the read procedure again each time it is
 * evaluated.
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
   /// Represents a collection of <see cref="TelmeVan.AccessUI.AlarmAckTrigger"/>
   /// objects.
   /// </summary>
   public class AlarmAckTriggerCollection : AccessBOCollection
   {
      /// <summary>
      /// Gets or sets the <see cref="TelmeVan.AccessUI.AlarmAckTrigger"/>
      /// at the specified index.
      /// </summary>
      public AlarmAckTrigger this[ int index ]
      {
         get
         {
            return (AlarmAckTrigger) ( List[index] );
         }
         set
         {
            List[index] = value;
         }
      }

      /// <summary>
      /// Gets the menu mask for this <see cref="TelmeVan.AccessUI.AlarmAckTrigger"/>.
      /// </summary>
      public override int MenuMask
      {
         // Starts from IDDataNoPropertyMenu, adds New when Count is under MaxIndex, and adds
         // Delete when the database holds any trigger rows. For example, Count 4 with MaxIndex 4
         // and no rows leaves only NoProperty.
         get
         {
            DataTable lTable = null;
            int lReturn = 0;

            lReturn = (int) TelmeVan.Common.tDataMenuMask.IDDataNoPropertyMenu;

            if ( Count < MaxIndex )
               lReturn = ( lReturn | (int) tDataMenuMask.IDDataNewMenu );

            //Check in the database also... so we get the exact count
            lTable = Lookup.GetDataTableLookup("ID_AlarmAckTriggerRead",
                                               "@AlarmAckTrigger_ID",
                                               (short) -1);
            // A null result is treated like an empty table.
            if ( lTable != null && lTable.Rows.Count > 0 )
            {
               lReturn = ( lReturn | (int) tDataMenuMask.IDDataDeleteMenu );
            }

            return lReturn;
         }
      }

      /// <summary>
      /// Initializes a new instance of the
      /// <see cref="AlarmAckTriggerCollection"/> class.
      /// </summary>
      public AlarmAckTriggerCollection(LinkNode nodeCurrent, int maxIndex)
         :base(nodeCurrent, maxIndex)
      {
         Read();
      }

      /// <summary>
      /// Parent-object constructor. It reads through ReadCreateIfAbsent instead of Read.
      /// </summary>
      public AlarmAckTriggerCollection( int parentId, object parent ) :
         base( parentId, parent, "AlarmAckTriggers" )
      {
         ReadCreateIfAbsent();
      }

      /// <summary>
      /// Creates a new instance of <see cref="TelmeVan.AccessUI.AlarmAckTrigger"/>.
      /// </summary>
      /// <returns>An AccessBO for the new child alarm acknowledgement trigger</returns>
      public override object AddChild()
      {
         AlarmAckTrigger lAlarmAckTrigger = null;

         try
         {
            int nextAlarmAckTriggerID = -1;
            // -1 from FindNextDatabaseID means no free AlarmAckTrigger_ID, and nothing is added.
            nextAlarmAckTriggerID = FindNextDatabaseID( "AlarmAckTrigger",
                                                         "AlarmAckTrigger_ID" );

            if ( nextAlarmAckTriggerID != -1 )
            {
               lAlarmAckTrigger = new AlarmAckTrigger( nextAlarmAckTriggerID, this );
               Add( lAlarmAckTrigger );
            }
         }
         catch (TelmeVan.Data.IDDataException lex)
         {
            // Data exceptions go straight to the handler, while other exceptions are traced and
            // wrapped. A true result from the handler rethrows.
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

         return lAlarmAckTrigger;
      }

      protected override void ReadCollectionObjects( SqlConnection connection )
      {
         // The connection must already be open.
         SqlCommand lCommand = new SqlCommand( "ID_AlarmAckTriggerRead", connection );
         lCommand.CommandType = CommandType.StoredProcedure;

         SqlParameter lParam = new SqlParameter( "@AlarmAckTrigger_ID", SqlDbType.Int );
         // -1 replaces a single trigger id, and every row returned is added as a trigger.
         SqlParamHelper.SetInt( lParam, -1 );
         lCommand.Parameters.Add( lParam );

         using ( SqlDataReader lReader = lCommand.ExecuteReader() )
         {
            while ( lReader.Read() )
            {
               Add( new AlarmAckTrigger(SqlParamHelper.GetInt( lReader["AlarmAckTrigger_ID"]),this));
            }
         }
      }
   }
}
