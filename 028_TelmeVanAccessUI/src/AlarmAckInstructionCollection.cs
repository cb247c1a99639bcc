/*
 * Holds the alarm acknowledgement instruction records. It loads every row that the
 * ID_AlarmAckInstructionRead stored procedure returns and creates new records with the next free
 * database id. ReadCollectionObjects turns each row into an AlarmAckInstruction whose parent is
 * this collection, and AddChild does the same for a single new id. MenuMask combines the in-memory
 * count with a fresh query of the same procedure, so each read of it goes to the database.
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
   /// <see cref="TelmeVan.AccessUI.AlarmAckInstruction"/> objects.
   /// </summary>
   public class AlarmAckInstructionCollection : AccessBOCollection
   {
      /// <summary>
      /// Gets or sets the <see cref="TelmeVan.AccessUI.AlarmAckInstruction"/>
      /// at the specified index.
      /// </summary>
      public AlarmAckInstruction this[ int index ]
      {
         get
         {
            return (AlarmAckInstruction) ( List[index] );
         }
         set
         {
            List[index] = value;
         }
      }

      /// <summary>
      /// Gets the menu mask for this <see cref="TelmeVan.AccessUI.AlarmAckInstructionCollection"/>.
      /// </summary>
      public override int MenuMask
      {
         // Always includes IDDataNoPropertyMenu. New is added only while Count is below MaxIndex.
         // Delete depends on the database rows, not on the items held in memory. For example, with
         // MaxIndex 10, Count 10 and two stored rows, the result is NoProperty plus Delete.
         get
         {
            DataTable lTable = null;
            int lReturn = 0;

            lReturn = (int) TelmeVan.Common.tDataMenuMask.IDDataNoPropertyMenu;

            if ( Count < MaxIndex )
               lReturn = ( lReturn | (int) tDataMenuMask.IDDataNewMenu );

            //Check in the database also... so we get the exact count
            lTable = Lookup.GetDataTableLookup("ID_AlarmAckInstructionRead", "@AlarmAckInstruction_ID",
                                               (short) -1);
            // A null table is treated the same as an empty one, so Delete stays off in both cases.
            if ( lTable != null && lTable.Rows.Count > 0 )
            {
               lReturn = ( lReturn | (int) tDataMenuMask.IDDataDeleteMenu );
            }
            return lReturn;
         }
      }

      /// <summary>
      /// Initializes a new instance of the
      /// <see cref="AlarmAckInstructionCollection"/> class.
      /// </summary>
      public AlarmAckInstructionCollection(LinkNode nodeCurrent, int maxIndex)
         : base(nodeCurrent, maxIndex)
      {
         Read();
      }

      /// <summary>
      /// This constructor takes a parent object and id instead of a tree node, and loads through
      /// ReadCreateIfAbsent rather than Read.
      /// </summary>
      public AlarmAckInstructionCollection( int parentId, object parent ) :
         base( parentId, parent, "AlarmAckInstructions" )
      {
         ReadCreateIfAbsent();
      }

      /// <summary>
      /// Adds a new <see cref="TelmeVan.AccessUI.AlarmAckInstruction"/> object to the
      /// the collection.
      /// </summary>
      /// <returns>An AccessBO for the new child Alarm Get Detail instruction</returns>
      public override object AddChild()
      {
         AlarmAckInstruction lAlarmAckInstruction = null;

         try
         {
            int nextAlarmAckInstructionID = -1;
            
            // Takes the next id from AlarmAckInstruction.AlarmAckInstruction_ID. A result of -1
            // means no id is available, and null is returned without adding anything.
            nextAlarmAckInstructionID = FindNextDatabaseID( "AlarmAckInstruction",
                                                             "AlarmAckInstruction_ID" );
            if ( nextAlarmAckInstructionID != -1 )
            {
               lAlarmAckInstruction = new AlarmAckInstruction( nextAlarmAckInstructionID, this );
               Add( lAlarmAckInstruction );
            }
         }
         catch (TelmeVan.Data.IDDataException lex)
         {
            // An IDDataException reaches the handler unwrapped, while other exceptions are traced
            // and wrapped. When the handler returns false, the method returns whatever object was
            // created before the failure, or null.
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

         return lAlarmAckInstruction;
      }

      protected override void ReadCollectionObjects( SqlConnection connection )
      {
         // The caller opens the connection. -1 is passed as the instruction id, and each returned
         // row is added with this collection as its parent.
         SqlCommand lCommand = new SqlCommand( "ID_AlarmAckInstructionRead", connection );
         lCommand.CommandType = CommandType.StoredProcedure;

         SqlParameter lParam = new SqlParameter( "@AlarmAckInstruction_ID", SqlDbType.Int );
         SqlParamHelper.SetInt( lParam, -1 );
         lCommand.Parameters.Add( lParam );


         using ( SqlDataReader lReader = lCommand.ExecuteReader() )
         {
            while ( lReader.Read() )
            {
               Add( new AlarmAckInstruction( SqlParamHelper.GetInt( lReader["AlarmAckInstruction_ID"] ),
                          this ) );
            }
         }
      }
   }
}
