/*
 * Holds the saved alarm acknowledgement responses. It fills itself from the
 * ID_AlarmAckResponseRead stored procedure and adds new responses numbered from
 * AlarmAckResponse.AlarmAckResponse_ID. Both constructors read immediately. ReadCollectionObjects
 * and AddChild create AlarmAckSavedResponse objects that carry this collection as their parent.
 * MenuMask re-queries the stored procedure on each access to decide whether Delete is offered.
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
    /// Represents a collection of <see cref="TelmeVan.AccessUI.AlarmAckSavedResponse"/>
    /// objects.
    /// </summary>
    public class AlarmAckSavedResponseCollection : AccessBOCollection
    {
        /// <summary>
        /// Gets or sets the <see cref="TelmeVan.AccessUI.AlarmAckSavedResponse"/>
        /// at the specified index.
        /// </summary>
        public AlarmAckSavedResponse this[int index]
        {
            get
            {
                return (AlarmAckSavedResponse)(List[index]);
            }
            set
            {
                List[index] = value;
            }
        }

        /// <summary>
        /// Gets the menu mask for this <see cref="TelmeVan.AccessUI.AlarmAckSavedResponse"/>.
        /// </summary>
        public override int MenuMask
        {
            // The NoProperty flag is always present. New requires Count below MaxIndex. Delete
            // requires at least one stored row, regardless of what is loaded. For example, Count
            // 0, MaxIndex 3 and one stored row gives all three flags.
            get
            {
                DataTable lTable = null;
                int lReturn = 0;

                lReturn = (int)tDataMenuMask.IDDataNoPropertyMenu;

                if ( Count < MaxIndex )
                    lReturn = ( lReturn | (int) tDataMenuMask.IDDataNewMenu );

                //Check in the database also... so we get the exact count
                lTable = Lookup.GetDataTableLookup("ID_AlarmAckResponseRead", "@AlarmAckResponse_ID", (short) -1);
                // A null table is handled as if it had no rows, leaving Delete off.
                if ( lTable != null && lTable.Rows.Count > 0 )
                {
                    lReturn = (lReturn | (int)tDataMenuMask.IDDataDeleteMenu);
                }

                return lReturn;
            }
        }

      /// <summary>
      /// Initializes a new instance of the
      /// <see cref="AlarmAckSavedResponseCollection"/> class.
      /// </summary>
      public AlarmAckSavedResponseCollection( LinkNode nodeCurrent, int maxIndex )
         :base(nodeCurrent, maxIndex)
      {
         Read();
      }

      /// <summary>
      /// The parent-object form of the constructor, which loads through ReadCreateIfAbsent.
      /// </summary>
      public AlarmAckSavedResponseCollection( int parentId, object parent ) :
         base( parentId, parent, "AlarmAckResponses" )
      {
         ReadCreateIfAbsent();
      }

      /// <summary>
      /// Creates a new instance of <see cref="TelmeVan.AccessUI.AlarmAckSavedResponse"/>
      /// </summary>
      /// <returns>An AccessBO for the new child saved response</returns>
      public override object AddChild()
      {
         AlarmAckSavedResponse lAlarmAckSavedResponse = null;

         try
         {
            int nextAlarmAckSavedResponseIndex = -1;
            // The next free response id comes from the AlarmAckResponse table. A result of -1
            // skips creation, so null is returned.
            nextAlarmAckSavedResponseIndex = FindNextDatabaseID( "AlarmAckResponse",
                                                                  "AlarmAckResponse_ID" );

            if ( nextAlarmAckSavedResponseIndex != -1 )
            {
               lAlarmAckSavedResponse = new AlarmAckSavedResponse( nextAlarmAckSavedResponseIndex, this );
               Add( lAlarmAckSavedResponse );
            }
         }
         catch (TelmeVan.Data.IDDataException lex)
         {
            // Only non-data exceptions are traced and wrapped in AccessAddChildException. Both
            // kinds are rethrown just when the handler says so.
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

         return lAlarmAckSavedResponse;
      }

      protected override void ReadCollectionObjects( SqlConnection connection )
      {
         // Expects an open connection from the caller.
         SqlCommand lCommand = new SqlCommand( "ID_AlarmAckResponseRead", connection );
         lCommand.CommandType = CommandType.StoredProcedure;

         SqlParameter lParam = new SqlParameter( "@AlarmAckResponse_ID", SqlDbType.Int );
         // -1 is sent as the response id, and the loop adds one AlarmAckSavedResponse for each row
         // the procedure returns.
         SqlParamHelper.SetInt( lParam, -1 );
         lCommand.Parameters.Add( lParam );

         using ( SqlDataReader lReader = lCommand.ExecuteReader() )
         {
            while ( lReader.Read() )
            {
               Add( new AlarmAckSavedResponse( SqlParamHelper.GetInt( lReader["AlarmAckResponse_ID"] ),
                          this ) );
            }
         }
      }
    }
}
