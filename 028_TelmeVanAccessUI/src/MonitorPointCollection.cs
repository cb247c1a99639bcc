using System;
using System.Collections.Generic;

using System.Data;
using System.Data.SqlClient;
using System.Linq;

using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.Access.Eventing.Transactions;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.List;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Data.Exceptions;
using TelmeVan.Extensions;
using TelmeVan.Utility.Communications;

using IOC = TelmeVan.Resources.Greenwich.AccessClientRes.ImageObjectCollection;
using ID = TelmeVan.Resources.Greenwich.AccessClientRes.IDDatabase;
	
namespace TelmeVan.AccessUI
{
	/// <summary>
	/// Strongly typed <see cref="AccessBOCollection"/>
	/// that contains MonitorPoint objects.
	/// </summary>
	public class MonitorPointCollection : AccessMonitoringCollection
	{
		/// <summary>
		/// Controller index.
		/// </summary>
		short _controllerId = -1;

		/// <summary>
		/// Initializes a new instance of the <see cref="MonitorPointCollection"/> class from an
		/// <see cref="LinkNode"/> where the PkID in the <see cref="LinkNode"/> identifies
		/// the rows to load. This constructor is used when first loading a view of the
		/// collections in containers or lists.
		/// </summary>
		/// <param name="nodeCurrent">Used to get data for initialization.</param>
		/// <param name="maxIndex"><see cref="AccessBOCollection.MaxIndex"/>.</param>
		public MonitorPointCollection(LinkNode nodeCurrent, int maxIndex)
			: base(nodeCurrent, maxIndex)
		{
			_controllerId = nodeCurrent.Parent.Id;
			// Each controller is entered as offline until status says otherwise; Add throws if
			// this key is already in the map.
			_mapControllerToOnlineStatus.Add (_controllerId, false);
			Read();

			// The report type is set after Read, so it holds its previous value while reading.
			_ReportType = StatusReportType.MonitorPoint;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="MonitorPointCollection"/> class from the parent object
		/// in order to construct <see cref="AccessBOCollection.DatabaseId"/> from the
		/// <see cref="SCP.SCP_ID"/> in the parent. This constructor is used
		/// internally by <see cref="AccessBO"/> classes in order to maintain
		/// underlying <see cref="AccessBO"/> state.
		/// </summary>
		/// <param name="Parent">The containing controller.</param>
		public MonitorPointCollection (object Parent) : base(((SCP) Parent).SCP_ID, Parent, "MonitorPoints")
		{
			// Controller ids are narrowed to short; an id over 32767 would not survive the cast.
			_controllerId = (short) ((SCP) Parent).SCP_ID;
			_mapControllerToOnlineStatus.Add (_controllerId, false);
			ReadCreateIfAbsent();

			_ReportType = StatusReportType.MonitorPoint;
		}

		/// <summary>
		/// <see cref="AccessBOCollection.MenuMask"/>.
		/// </summary>
		public override int MenuMask
		{
			get
			{
				int retVal = 0; 
				DataSet dsAvailable = null;

				// Bits 0x02 and 0x08 are always on; add and delete-all are added below.
				retVal = 0x0A;

				// This runs a database lookup every time the mask is read.
				dsAvailable = Lookup.GetAvailablePoints((int) _controllerId, 0, -1);
				// Add needs more than one available-point row and room below MaxIndex; a table
				// with a single row leaves add off.
				if(dsAvailable.Tables[0].Rows.Count > 1 && Count < MaxIndex)
					retVal |= 0x01; // add
				if(Count > 0)
					retVal |= 0x04; // delete all
				return retVal;
			}
		}

		/// <summary>
		/// Refer to <see cref="_controllerId" />.
		/// </summary>
		/// <value>Controller ID.</value>
		public int SCP_ID
		{
			get {return _controllerId;}
		}

		/// <summary>
		/// Indicates whether or not <see cref="MonitorPointCollection"/> 
		/// is managed in controlling client monitoring views.
		/// </summary>
		public override bool IsExposedForMonitorAndControl
		{ 
			get
			{
				return true; 
			}
		}

		/// <summary>
		/// Provides access to members of the collection.
		/// </summary>
		/// <param name="index">index into the collection.</param>
		public MonitorPoint this[int index]
		{
			get {return (MonitorPoint) List[index];}				
			set {List[index] = value;}
		}

		/// <summary>
		/// Determines if the <see cref="MonitorPointCollection"/> requires a refresh
		/// for a successful <see cref="AddChild"/>.
		/// </summary>
		/// <returns>True if the <see cref="MonitorPointCollection"/> requires 
		/// a refresh for a successful <see cref="AddChild"/>, false otherwise.</returns>
		public override bool IsRefreshNeededForAddChild()
		{
			bool retVal = false;

			// Creates the controller object on demand so its sync state can be checked.
			if (_linkNode.Parent.AccessObjectLink == null)
			{
				_linkNode.Parent.AccessObjectLink = LinkNodeManager.CreateAccessObject (_linkNode.Parent);
			}

			SCP scp = (SCP) _linkNode.Parent.AccessObjectLink;

			// New Controller must be synced before any points can be added.
			// Once the controller data is synced, the point objects will be ready for updates.
			if (scp.DataChanged != 3)
			{
				retVal = true;
			}
			else
			{
				// With the controller synced, the controller itself decides whether a refresh is
				// needed.
				retVal = scp.IsRefreshNeededForAddChild();
			}

			return retVal;
		}

		/// <summary>
		/// Creates new <see cref="MonitorPoint"/> object. This new object
		/// is added as a child of this <see cref="AccessBOCollection"/>.
		/// After construction the <see cref="AccessBO.Read"/>
		/// method is called to create the new row in the database.
		/// </summary>
		/// <returns><see cref="MonitorPoint"/> child that was just created.</returns>
		public override object AddChild()
		{
			int nextScpIndex = -1, nextDatabaseId = -1;
			MonitorPoint newMonitorPoint = null;

			try
			{
				// get the next available scp index from the server.
				nextScpIndex = FindNextMercuryIndex ();
				// A result of -1 means the controller has no free point index, so no database id
				// is reserved.
				if (nextScpIndex != -1)
				{
					nextDatabaseId = AccessBOCollection.FindNextDatabaseID("MonitorPoint",
																			"MonitorPoint_ID");
					if(nextDatabaseId != -1)
					{
						// Construct a new MonitorPoint object with the next sequential
						// Mercury Point Index
						newMonitorPoint = new MonitorPoint(nextDatabaseId,
															nextScpIndex,
															this);
						Add(newMonitorPoint);
					}
				}
			}
			catch (IDDataException ex)
			{
				if (AppContext.One.ExHandler.Handle(ex)) throw;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				AccessAddChildException addChildEx = new AccessAddChildException 
					(Constant.ExceptionFailAccessBoCollectionAddChild, ex);
				// The wrapped exception is rethrown only when the handler asks; otherwise null is
				// returned.
				if (AppContext.One.ExHandler.Handle(addChildEx))
				{
					throw addChildEx;
				}
			}

			return newMonitorPoint;
		}

		/// <summary>
		/// Gets a list of indexes from the server that are currently in use by children in the collection.
		/// </summary>
		/// <returns></returns>
		protected override List<short> GetMercuryIndexes()
		{
			List<short> indexesFromServer = new List<short>();

			using (Premisys.PremisysDataContext dbContext = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{

				// Rows with a null hardware index are left out, so the next-index search sees only
				// assigned indexes for this controller.
				indexesFromServer = (from mp in dbContext.MonitorPoints
									where mp.Mercury_MonitorPoint_Index != null && mp.SCP_ID == SCP_ID
									orderby mp.Mercury_MonitorPoint_Index
									select mp.Mercury_MonitorPoint_Index.Value).ToList();
			}

			return indexesFromServer;
		}

		/// <summary>
		/// Calls database to retrieve children for given <see cref="ID.SqlConn"/>
		/// Then populates <see cref="AccessBOCollection"/> with the possible children.
		/// </summary>
		/// <param name="connection">Database to call for children information.</param>
		protected override void ReadCollectionObjects(SqlConnection connection)
		{
			SqlCommand cmd = new SqlCommand("ID_MonitorPointRead", connection);
			cmd.CommandType = CommandType.StoredProcedure;

			SqlParameter monitorPointID = new SqlParameter("@MonitorPoint_ID", SqlDbType.SmallInt);
			// An id of -1 together with the controller id loads every monitor point of that
			// controller.
			SqlParamHelper.SetInt(monitorPointID, -1);
			cmd.Parameters.Add(monitorPointID);

			SqlParameter scpID = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
			SqlParamHelper.SetInt(scpID, _controllerId);
			cmd.Parameters.Add(scpID);
			
			using (SqlDataReader Reader = cmd.ExecuteReader())
			{
				while (Reader.Read())
				{
					Add(new MonitorPoint( SqlParamHelper.GetInt(Reader["MonitorPoint_ID"]),
 						SqlParamHelper.GetInt(Reader["Input_ID"]),
 						SqlParamHelper.GetInt(Reader["SCP_ID"]),
 						SqlParamHelper.GetInt(Reader["Mercury_MonitorPoint_Index"]),
 						SqlParamHelper.GetInt(Reader["MonitorPointMode_ID"]),
 						SqlParamHelper.GetInt(Reader["LogFunctionCode_ID"]),
 						SqlParamHelper.GetInt(Reader["Entry_Delay"]),
 						SqlParamHelper.GetInt(Reader["Exit_Delay"]),
						this));
				}
			}
		}

		/// <summary>Throws up the Delete Dialog Box.
		/// <p/>Returns a <see cref="DeleteDialogResult"/> to indicate what was selected by the user.
		/// <p/>Falls back to <see cref="AccessBOCollection.DeleteDialog"/> when no related items exist.
		/// </summary>
		/// 	<returns><see cref="DeleteDialogResult"/>.</returns>
		public override DeleteDialogResult DeleteDialog()
		{
			DeleteDialogResult deleteResult = new DeleteDialogResult();
			try
			{
				using (ComponentCollectionDeletionForm box = new ComponentCollectionDeletionForm(this))
				{
					// The custom form is shown only when related items exist; otherwise the base
					// dialog is used.
					if (box.RelatedItemsView.Rows.Count > 0)
					{
						box.ShowDialog();

						deleteResult = box.DeleteDialogResult;

						if (deleteResult.Result == System.Windows.Forms.DialogResult.OK)
						{
							// Children are deleted only when the user confirms with OK.
							DeleteChildren();
						}
					}
					else
					{
						deleteResult = base.DeleteDialog();
					}
				}
			}
			catch (DeleteDataException ex)
			{
				if (AppContext.One.ExHandler.Handle(ex)) throw;
			}
			catch (Exception ex)
			{
				DeleteDataException deleteEx = new DeleteDataException (ex,
					Constant.ExceptionFailAccessBoDelete, this.GetType().Name);
				if (AppContext.One.ExHandler.Handle(deleteEx)) throw deleteEx;
			}

			return deleteResult;
		}

		/// <summary>
		/// Builds the transaction filter specification for this class.
		/// </summary>
		protected override AccessTransactionSubscriptionFilterSpec BuildTransactionFilterSpecification()
		{
			AccessTransactionSubscriptionFilterSpec filterSpec = new AccessTransactionSubscriptionFilterSpec();

			//need to add the panel for the panel itself
			filterSpec.AddPanelID(_controllerId);
			foreach (AccessBO tp in this)
			{
				filterSpec.AddNamespaceIDSourceDBIDPair(tp.NameSpaceID, tp.Node_ID);
			}

			//for lock-down
			filterSpec.AddNamespaceIDSourceDBIDPair(
				(short) 5, _controllerId); 
			return filterSpec;
		}

		/// <summary>
		/// Builds the hardware status filter specification for this class.
		/// </summary>
		protected override AccessHardwareStatusFilterSpec BuildHardwareStatusFilterSpecification()
		{
			AccessHardwareStatusFilterSpec filterSpec = new AccessHardwareStatusFilterSpec();
			filterSpec.AddReplyType(MercurySCPReplyType.ReportStatus2);
			
			//need to add the panel for the panel itself
			filterSpec.AddPanelID(_controllerId);					
			foreach (AccessBO tp in this)
			{
				// Status is filtered by each point's hardware index, not its database id.
				filterSpec.AddSourceID((short) tp.MercuryIndex);
			}
			return filterSpec;

		}

		/// <summary>
		/// Issues the hardware status request for this collection and child class.
		/// </summary>
		protected override void IssueHardwareStatusRequest(short firstIndex, short lastIndex, string computerName)
		{
			// Only the first index reaches the request; the last index is not passed on.
			_IAsi.StatusRequestMonitorPoint(Convert.ToInt16(_controllerId), firstIndex, 
				_StatusesRequested, computerName);

		}

		/// <summary>
		/// Tests to see whether the incoming reply type should be processed.
		/// </summary>
		protected override bool ValidReportType(MercurySCPReplyType replyType)
		{
			// Replies of any other type are ignored by this collection.
			return (replyType == MercurySCPReplyType.ReportStatus2);
		}

		/// <summary>Updates the cache for offline controller.</summary>
		/// <param name="controllerId">The controller id.</param>
		/// <returns>List of synthesized status messages</returns>
		protected override List<SCPReplyStatusReportBase> UpdateCacheForOfflineController(short controllerId)
		{
			return _statusCacheManager.UpdateMonitorPointCacheForOfflineController (controllerId);
		}
	}
}
