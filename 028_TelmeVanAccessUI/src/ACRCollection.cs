/*
 * Holds the access control readers that belong to one controller (SCP), loads them from the
 * database and supplies them to access monitoring. Both constructors store the parent controller's
 * id in SCPId and add that id to _mapControllerToOnlineStatus with the value false before reading,
 * and every later query, filter and status request is keyed on that id. ReadCollectionObjects runs
 * the subclass's CreateReadCommand and passes each result row to the long CreateAcrObject
 * overload. AddChild reserves a free hardware index and database id, then calls the short
 * overload. The monitoring overrides build their filters and status requests from the readers held
 * at the moment they are called.
 */
using Ionic.Zip;
using TelmeVan.Access.Common;
using TelmeVan.Extensions;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.BusinessObject;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Premisys;
using TelmeVan.Common;
using TelmeVan.Scheduling;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Constant = TelmeVan.Access.Common.Constant;
using TelmeVan.Access.Eventing.Transactions;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.Common.Security;
using TelmeVan.PluginManager;
using System.Data;
using System.Data.SqlClient;
namespace TelmeVan.AccessUI
{
   public abstract class ACRCollection : AccessMonitoringCollection
   {
      protected short SCPId;

      #region Patch Verion 14894

      /// <summary>
      /// Subclasses choose the concrete ACR type here. AddChild calls this overload with only the
      /// new database id and hardware index, and passes this collection as the parent.
      /// </summary>
      protected abstract ACR CreateAcrObject(int databaseId, int mercuryIndex, object parent);

      /// <summary>
      /// ReadCollectionObjects passes the row's columns positionally in exactly this parameter
      /// order, so any parameter that is added, removed or reordered needs the same change at that
      /// call site.
      /// </summary>
      protected abstract ACR CreateAcrObject(int databaseId, int scpId, int mercuryIndex, int readerConfigurationId,
                                             int pairedAcrId, int readerSioId, int readerId, int strikeSioId,
                                             int strikeOutputId, int strikeMinimumTime, int strikeMaximumTime,
                                             int strikeModeId, int doorSioId, int doorInputId, int doorHoldOpenTime,
                                             int rex0SioId, int rex0InputId, int rex1SioId, int rex1InputId,
                                             int alternateReaderSioId, int alternateReaderId,
                                             int alternateReaderConfigurationId, int cardDataFormatFlag,
                                             int antiPassbackModeId, int antiPassbackAreaInId, int antiPassbackAreaToId,
                                             int acrControlFlags, int offlineModeId, int defaultModeId, int ledModeId,
                                             int preHeldOpenAlarm, int antiPassbackDelay, int adaDoorStrikeTime,
                                             int adaDoorHoldOpenTime, int rexTimeZoneMask, int rexTimeZoneMaskLast,
                                             int readerFlags, object parent);

      protected abstract SqlCommand CreateReadCommand(SqlConnection connection);
      #endregion

      /// <summary>
      /// Constructor...
      /// </summary>
      /// <param name="nodeCurrent"></param>
      /// <param name="maxIndex"></param>
      public ACRCollection( LinkNode nodeCurrent, int maxIndex)
         : base( nodeCurrent, maxIndex )
      {
         // The controller is the parent of this collection's tree node. The cast to short keeps
         // the same width as the SmallInt database parameter.
         SCPId = (short)nodeCurrent.Parent.Id;
         // Adds this controller to the online-status map with the value false before any reader is
         // loaded.
         _mapControllerToOnlineStatus.Add((short)nodeCurrent.Parent.Id, false);
         // Loads the readers during construction, so the collection is filled by the time the
         // constructor returns.
         Read();
      }
      #region Patch Verion 14894
      /// <summary>
      /// This constructor takes a business-object parent instead of a tree node. The parent must be
      /// an SCP, otherwise the casts throw InvalidCastException.
      /// </summary>
      public ACRCollection( object parent )
         : base( ((SCP) parent).SCP_ID, parent, "ACR_PER_SCP" )
      {
         // Reads the id through the Parent property that the base constructor has just set, so the
         // value is the same SCP_ID that was handed to base.
         SCPId = (short) ( (SCP) Parent ).SCP_ID;
         _mapControllerToOnlineStatus.Add(SCPId, false);
         ReadCreateIfAbsent();
      }


      /// <summary>
      /// The result starts at 10 (bits 2 and 8). Bit 1 is added only when the conditions below
      /// allow it, and bit 4 is added whenever readers are present. For example, a non-elevator
      /// collection holding 3 readers returns 10|1|4 = 15, while an elevator collection with no
      /// spare relays and no items returns 10.
      /// </summary>
      public override int MenuMask
      {
         get
         {
            int lReturn = 10;

            // Only elevator collections check hardware availability and license limits. Every
            // other ACR collection gets bit 1 unconditionally.
            if ( this is ElevatorCollection )
            {
               // Each lookup returns the available points of one type on this controller. Only the
               // row count of each first table is used below.
               DataSet lDsMercurySioBoards = Lookup.GetAvailablePoints( SCPId, (int) AssetDataTypes.SCPSioBoard,     -1, false, false, false );
               var lDsMercuryRelay         = Lookup.GetAvailablePoints( SCPId, (int) AssetDataTypes.SCPRelay,        -1, false, false, false );
               var lDsMercuryInput         = Lookup.GetAvailablePoints( SCPId, (int) AssetDataTypes.SCPInput,        -1, false, false, false );

               var lAcrCount = Lookup.GetTotalAcrCount();
               bool lIsWithinLimit;
               // For these two controller types the limit covers doors and elevators together, and
               // the sum must be under 17. For example, 10 doors plus 6 elevators gives 16, which
               // passes, while 10 plus 7 gives 17, which fails.
               if ( SCP.SCPType == (int) SCPTypes.PC8000MTCPU || SCP.SCPType == (int) SCPTypes.PC8000 )
               {
                  lIsWithinLimit = ( SCP.SCPDoors.Count + SCP.SCPElevators.Count ) < 17; //16 Door/ Elevator Points

                  // filter the inputs for the onboard downstream reader port
                  if ( SCP.IsDownstreamEnabled )
                  {
                     // When downstream is enabled, the onboard reader port's inputs are removed
                     // from the input set before its rows are counted.
                     lDsMercuryInput = Lookup.RemoveOnboardReaderPort(SCP, lDsMercuryInput);
                  }
               }
               else
               {
                  // Other controller types compare only this collection's own Count against the
                  // MaxIndex given at construction.
                  lIsWithinLimit = Count < MaxIndex;
               }

               // All five conditions must hold. Each table needs more than one row, so a table
               // with exactly one available row still keeps bit 1 off.
               if ( lDsMercurySioBoards.Tables[0].Rows.Count > 1 && lDsMercuryRelay.Tables[0].Rows.Count > 1 && lDsMercuryInput.Tables[0].Rows.Count > 1 && IsAcrCountBelowLimit(lAcrCount) && lIsWithinLimit)
               {
                  lReturn = ( lReturn | 1 );

               }
            }
            else
            {
               lReturn = ( lReturn | 1 );
            }

            if ( Count > 0 )
            {
               lReturn = ( lReturn | 4 );
            }

            return lReturn;
         }
      }

      /// <summary>
      /// Each edition flag adds its own cap. With IsPremiSysIDAccessEntree set, the count must be
      /// under 8. With IsPremiSysIDAccess or IsPremiSysIDAccessNoBadging set, it must be under 40.
      /// With none of these flags set, the result is true. For example, with only the Entree flag
      /// set, 7 gives true and 8 gives false; if the Entree and IDAccess flags are both set, both
      /// caps apply.
      /// </summary>
      private static bool IsAcrCountBelowLimit(int acrCount)
      {
         return (!AppContext.One.IsPremiSysIDAccessEntree || acrCount < 8) && (!AppContext.One.IsPremiSysIDAccess && !AppContext.One.IsPremiSysIDAccessNoBadging || acrCount < 40);
      }

      public int ScpId
      {
         get { return SCPId; }
         // Values outside the short range are narrowed by the cast.
         set { SCPId = (short) value; }
      }

      public SCP SCP
      {
         // Looked up from Link on every access rather than cached, so it follows whatever
         // LinkNodeManager currently maps to this link.
         get { return LinkNodeManager.GetSCP(Link); }
      }

      public ACR this[int index]
      {
         // Throws InvalidCastException if the stored item is not an ACR.
         get { return (ACR) List[index]; }
         set { List[index] = value; }
      }
      #endregion
      /// <summary>
      /// Reserves the hardware index first and the database id from AccessControlReader.ACR_ID
      /// second. A -1 from either step means none is free, and the method returns null without
      /// adding anything. An IDDataException goes to the handler unchanged; any other exception is
      /// traced and wrapped in AccessAddChildException. Each is rethrown only when the handler
      /// returns true, and otherwise the method returns whatever reader was created before the
      /// failure.
      /// </summary>
      public override object AddChild()
      {
         ACR lReaderACR = null;
         try
         {
            int nextMercuryIndex = FindNextMercuryIndex();
            if (nextMercuryIndex != -1)
            {
               int nextACRIndex = FindNextDatabaseID( "AccessControlReader",
                                                    "ACR_ID" );
               if ( nextACRIndex != -1 )
               {
                  // CreateAcrObject should be overriden here.
                  lReaderACR = CreateAcrObject(nextACRIndex, nextMercuryIndex, this);
                  Add( lReaderACR );
               }
            }
         }
         catch (IDDataException lex)
         {
            if (AppContext.One.ExHandler.Handle(lex))
               throw;
         }
         catch( Exception lException )
         {
            lException.WriteToTrace();
            AccessAddChildException lFinalEx = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, lException);
            if ( AppContext.One.ExHandler.Handle( lFinalEx ) )
               throw lFinalEx;
         }
         return lReaderACR;
      }

      /// <summary>
      /// Same steps as the parameterless AddChild, but the reader is renamed from the IO board name
      /// and point index before it is added.
      /// </summary>
      public object AddChild( string sioName, int pointIndex)
      {
         ACR lReaderACR = null;
         try
         {
            int nextMercuryIndex = FindNextMercuryIndex();
            if (nextMercuryIndex != -1)
            {
               int nextACRIndex = FindNextDatabaseID("AccessControlReader",
                                                     "ACR_ID");

               if (nextACRIndex != -1)
               {
                  // CreateAcrObject should be overriden here.
                  lReaderACR = CreateAcrObject(nextACRIndex, nextMercuryIndex, this);
                  // Renaming happens before Add, so the reader already has its board-based name
                  // when it joins the collection.
                  lReaderACR.UpdateNameBasedOnIoBoard(sioName, pointIndex);
                  Add(lReaderACR);
               }
            }
         }
         catch (IDDataException lex)
         {
            if (AppContext.One.ExHandler.Handle(lex))
               throw;
         }
         catch (Exception lException)
         {
            lException.WriteToTrace();
            AccessAddChildException lFinalEx = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, lException);
            if (AppContext.One.ExHandler.Handle(lFinalEx))
               throw lFinalEx;
         }
         return lReaderACR;
      }
      /// <summary>
      /// Determines if a Refresh is Needed for the Add Child operation of the PanelMonitor.
      /// </summary>
      /// <returns>True if the SCP is not pending add, or if the SCP itself needs a refresh</returns>
      public override bool IsRefreshNeededForAddChild()
      {
         // We may not already have an AccessObjectLink set... so we check to ensure and create if necessary
         if (_linkNode.Parent.AccessObjectLink == null)
         {
            // Creates the access object and stores it on the parent link node, so later calls
            // reuse the same SCP instance.
            _linkNode.Parent.AccessObjectLink = LinkNodeManager.CreateAccessObject(_linkNode.Parent);
         }
         SCP scp = (SCP)_linkNode.Parent.AccessObjectLink;
         // Any SCP state other than PendingAdd needs a refresh. For a pending-add SCP, the answer
         // comes from the SCP's own check.
         bool addChildRefreshNeeded = scp.DataChanged != (int)AccessObjectStatus.PendingAdd ||
                                       scp.IsRefreshNeededForAddChild();
         return addChildRefreshNeeded;
      }

      /// <summary>
      /// The caller supplies the connection and must have opened it. Each returned row becomes an
      /// ACR whose parent is this collection, and the reader is disposed when the loop ends.
      /// </summary>
      protected override void ReadCollectionObjects( SqlConnection connection )
      {
         var aCommand = CreateReadCommand( connection );

         SqlParameter aParameter = new SqlParameter( "@ACR_ID", SqlDbType.SmallInt );
         // -1 is passed in place of a single reader id, and the controller id is added next. The
         // loop then adds every row the command returns.
         SqlParamHelper.SetInt( aParameter, -1 );
         aCommand.Parameters.Add( aParameter );

         aParameter = new SqlParameter( "@SCP_ID", SqlDbType.SmallInt );
         SqlParamHelper.SetInt( aParameter, SCPId );
         aCommand.Parameters.Add( aParameter );

         using ( SqlDataReader aReader = aCommand.ExecuteReader() )
         {
            while ( aReader.Read() )
            {
               // The column reads map one to one, in order, onto the factory's parameters, and
               // each value goes through SqlParamHelper.GetInt.
               ACR aACR = CreateAcrObject( SqlParamHelper.GetInt( aReader["ACR_ID"] ),
                                           SqlParamHelper.GetInt( aReader["SCP_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Mercury_ACR_Index"] ),
                                           SqlParamHelper.GetInt( aReader["Reader_Cfg_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Pair_ACR_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Reader_SIO_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Reader_Reader_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Strike_SIO_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Strike_Output_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Strike_Min_Time"] ),
                                           SqlParamHelper.GetInt( aReader["Strike_Max_Time"] ),
                                           SqlParamHelper.GetInt( aReader["StrikeMode_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Door_SIO_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Door_Input_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Door_Hold_Open_Time"] ),
                                           SqlParamHelper.GetInt( aReader["REX0_SIO_ID"] ),
                                           SqlParamHelper.GetInt( aReader["REX0_Input_ID"] ),
                                           SqlParamHelper.GetInt( aReader["REX1_SIO_ID"] ),
                                           SqlParamHelper.GetInt( aReader["REX1_Input_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Alt_Reader_SIO_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Alt_Reader_Reader_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Alt_Reader_Cfg_ID"] ),
                                           SqlParamHelper.GetInt( aReader["CDFormatFlag"] ),
                                           SqlParamHelper.GetInt( aReader["Anti_Passback_Mode_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Anti_Passback_Area_In_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Anti_Passback_Area_to_ID"] ),
                                           SqlParamHelper.GetInt( aReader["AcrControlFlags"] ),
                                           SqlParamHelper.GetInt( aReader["Offline_Mode_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Default_Mode_ID"] ),
                                           SqlParamHelper.GetInt( aReader["LEDMode_ID"] ),
                                           SqlParamHelper.GetInt( aReader["Pre_Held_Open_Alarm"] ),
                                           SqlParamHelper.GetInt( aReader["Anti_Passback_Delay"] ),
                                           SqlParamHelper.GetInt( aReader["ADA_Door_Strike_Time"] ),
                                           SqlParamHelper.GetInt( aReader["ADA_Door_Hold_Open_Time"] ),
                                           SqlParamHelper.GetInt( aReader["RexTimeZoneMask"] ),
                                           SqlParamHelper.GetInt( aReader["RexTimeZoneMaskLast"] ),
                                           SqlParamHelper.GetInt( aReader["ReaderFlags"] ),
                                           this );
               Add( aACR );
            }
         }
      }

      /// <summary>
      /// Returns the hardware indexes used on this controller in ascending order, skipping rows
      /// whose index is null. The filter uses _linkNode.Parent.Id rather than SCPId. ToList
      /// materializes the results before the data context is disposed.
      /// </summary>
      protected override List<short> GetMercuryIndexes( )
      {
         List<short> mercuryIndexes = null;
         using ( var dc = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
         {
            mercuryIndexes = (from acr in dc.AccessControlReaders
                                            where acr.Mercury_ACR_Index != null && acr.SCP_ID == _linkNode.Parent.Id
                                            orderby acr.Mercury_ACR_Index
                                            select acr.Mercury_ACR_Index.Value).ToList();
         }
         return mercuryIndexes;
      }

      /// <summary>
      /// If the deletion form lists related items, it is shown, and the children are deleted only
      /// when the user confirms with OK. If the form lists nothing, the base dialog is used
      /// instead. A DeleteDataException goes to the handler unchanged; any other exception is
      /// wrapped with the type name, and each is rethrown only when the handler returns true.
      /// </summary>
      public override DeleteDialogResult DeleteDialog()
      {
         DeleteDialogResult lReturn = new DeleteDialogResult();
         try
         {
            using ( ComponentCollectionDeletionForm lDlgComponentCollectionDeletion =
               new ComponentCollectionDeletionForm( this ) )
            {
               if ( lDlgComponentCollectionDeletion.RelatedItemsView.Rows.Count > 0 )
               {
                  lDlgComponentCollectionDeletion.ShowDialog();
                  lReturn = lDlgComponentCollectionDeletion.DeleteDialogResult;
                  if ( lReturn.Result == DialogResult.OK )
                  {
                     DeleteChildren();
                  }
               }
               else
               {
                  lReturn = base.DeleteDialog();
               }
            }
         }
         catch (DeleteDataException lex)
         {
            if (AppContext.One.ExHandler.Handle(lex))
               throw;
         }
         catch( Exception lException )
         {
            DeleteDataException lFinalException =
               new DeleteDataException( lException, Constant.ExceptionFailAccessBoDelete, GetType().Name );
            if ( AppContext.One.ExHandler.Handle( lFinalException ) )
               throw lFinalException;
         }
         return lReturn;
      }

      /// <summary>
      /// Builds the transaction filter specification to be used when subscribing to hardware status events.
      /// </summary>
      /// <returns>The transaction filter specification to be used when subscribing to hardware status events.</returns>
      /// <seealso cref="TelmeVan.Access.Eventing.Transactions.AccessTransactionSubscriptionFilterSpec"/>
      protected override AccessTransactionSubscriptionFilterSpec BuildTransactionFilterSpecification()
      {
         var lTransactionFilterSpec = new AccessTransactionSubscriptionFilterSpec();
         lTransactionFilterSpec.AddPanelID(SCPId);
         // Adds one namespace and source pair per reader held now. A reader added later is not
         // covered until the specification is built again.
         foreach (ACR lACR in this)
         {
            lTransactionFilterSpec.AddNamespaceIDSourceDBIDPair(lACR.NameSpaceID, lACR.Node_ID);
         }
         // Also, accept any firmware update messages.
         lTransactionFilterSpec.AddNamespaceIDSourceDBIDPair((short)AccessTransactionNamespaceEntries.ControllerFirmwareUpdateStatus, SCPId);
         return lTransactionFilterSpec;
      }

      /// <summary>
      /// Builds the hardware status filter specification to be used when subscribing to hardware status events.
      /// </summary>
      /// <returns>The hardware filter specification to be used when subscribing to hardware status events.</returns>
      /// <seealso cref="TelmeVan.Access.Eventing.HardwareStatusing.AccessHardwareStatusFilterSpec"/>
      protected override AccessHardwareStatusFilterSpec BuildHardwareStatusFilterSpecification()
      {
         var
            lACwHwStatusFilterSpec
               = new TelmeVan.Access.Eventing.HardwareStatusing.AccessHardwareStatusFilterSpec();
         // Accepts only the reply type that ValidReportType also accepts, so the filter and the
         // report check agree.
         lACwHwStatusFilterSpec.AddReplyType(MercurySCPReplyType.EngageCardReaderStatusRequestReply);

         lACwHwStatusFilterSpec.AddPanelID(SCPId);
         foreach (ACR lACR in this)
         {
            // Source ids are the readers' hardware indexes, not their database ids.
            lACwHwStatusFilterSpec.AddSourceID((short)lACR.MercuryIndex);
         }

         return lACwHwStatusFilterSpec;
      }

      /// <summary>
      /// Issues a request for hardware status.
      /// </summary>
      /// <param name="firstIndex">The first mercury index for request.</param>
      /// <param name="lastIndex">The last mercury index for request.</param>
      /// <param name="computerName">The name of the computer to accept the solicited reply.</param>
      protected override void IssueHardwareStatusRequest(short firstIndex, short lastIndex, string computerName)
      {
         // The pending counter is set to the collection's Count, not to the size of the requested
         // range.
         _StatusesRequested = (short)Count;
         AsyncCallback lCommandResultHandler = HandleStatusRequestCommandResult;

         // The count argument is the inclusive size of the range. For example, firstIndex 2 and
         // lastIndex 5 gives 5 - 2 + 1 = 4 readers.
         _IAsi.StatusRequestAcr(Convert.ToInt16(SCPId), firstIndex,
                                (short)(lastIndex - firstIndex + 1), computerName, lCommandResultHandler);
      }

      /// <summary>
      /// Handles the status request command result.
      /// </summary>
      /// <param name="cmdResult">The CMD result.</param>
      private static void HandleStatusRequestCommandResult(IAsyncResult cmdResult)
      {
      }

      protected override bool ValidReportType(MercurySCPReplyType replyType)
      {
         // Only this one reply type counts as a valid report for reader collections.
         return replyType == MercurySCPReplyType.EngageCardReaderStatusRequestReply;
      }
   }
}
