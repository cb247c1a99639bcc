/*
 * Builds the list of control points (relay outputs) under one controller, reading them from SQL
 * Server and adding new ones, and feeds the monitoring base class what it needs for this
 * controller. Both constructors store the controller id, mark that controller offline, load the
 * children and set the status report type to ControlPoint. That id is the shared state behind the
 * menu query, the database reads, both subscription filter specs and every hardware status
 * request. AddChild takes a free Mercury index and a free database id before it creates a child.
 * DeleteDialog routes through a related-items form when other records depend on these points.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.Access.Eventing.Transactions;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Data.SqlClient.Extensions;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using StatusReportType = TelmeVan.Access.Common.ReplyClasses.StatusReportType;

namespace TelmeVan.AccessUI
{
	public class ControlPointCollection : AccessMonitoringCollection
	{
		/// <summary>
		/// Stays -1 until a constructor assigns the parent controller's id; the queries, filter
		/// specs and status requests below are all keyed by it.
		/// </summary>
		private Int16 _controllerId = -1;

		public ControlPointCollection(LinkNode nodeCurrent, int maxIndex): base(nodeCurrent, maxIndex)
		{
			// The id is set before Read() because ReadCollectionObjects and GetMercuryIndexes
			// filter by _controllerId; the controller starts out marked offline.
			_controllerId = nodeCurrent.Parent.Id;
			_mapControllerToOnlineStatus.Add(_controllerId, false);
			Read();
			_ReportType = StatusReportType.ControlPoint;
		}

		public ControlPointCollection(object Parent): base(((SCP)Parent).SCP_ID,Parent,"ControlPoints")
		{
			// Parent must be an SCP, or the cast throws; this path uses ReadCreateIfAbsent instead
			// of Read.
			_controllerId = Convert.ToInt16(((SCP)Parent).SCP_ID);
			_mapControllerToOnlineStatus.Add(_controllerId, false);
			ReadCreateIfAbsent();
			_ReportType = StatusReportType.ControlPoint;
		}

		public override int MenuMask
		{
			get
			{
				// Monitor and Control are always on. New needs more than one row of available
				// relays on this controller and Count below MaxIndex; Delete needs at least one
				// child. Example: 3 relay rows, Count 2, MaxIndex 4 gives
				// Monitor|Control|New|Delete. The lookup hits the database on each get.
				int iMenuMask = 0;
				System.Data.DataSet dsSiteCode;

				iMenuMask = ((int)AccessBOCollection.MenuValue.Monitor | (int)AccessBOCollection.MenuValue.Control);

				dsSiteCode = Lookup.GetAvailablePoints(Convert.ToInt32(_controllerId), (int)TelmeVan.Access.Common.Constant.AvailableResourceType.Relay,-1);
				if((dsSiteCode.Tables[0].Rows.Count > 1) && (Count < MaxIndex))
					iMenuMask = iMenuMask | (int) AccessBOCollection.MenuValue.New;
				if(Count > 0)
					iMenuMask = iMenuMask | (int)AccessBOCollection.MenuValue.Delete;

				return iMenuMask;
			}
		}

		public int SCP_ID
		{
			get
			{
				return _controllerId;
			}
		}

		public override bool IsExposedForMonitorAndControl
		{
			get { return true; }
		}

		// Typed accessor
		public new ControlPoint this[int index]
		{
			get{return (ControlPoint)List[index];}
			set { List[index] = value; }
		}

		public override bool IsRefreshNeededForAddChild()
		{
			var controllerRefreshNeeded = false;

			// The parent's access object is created on demand and cached on the link node, so
			// later calls reuse it.
			if (_linkNode.Parent.AccessObjectLink == null)
			{
				_linkNode.Parent.AccessObjectLink = LinkNodeManager.CreateAccessObject(_linkNode.Parent);
			}
			var controller = (SCP)_linkNode.Parent.AccessObjectLink;

			// Any controller not in the Existing state forces a refresh; otherwise the
			// controller's own check decides.
			if (controller.DataChanged != (int)ObjectChangedState.Existing)
			{
				controllerRefreshNeeded = true;
			}
			else
			{
				controllerRefreshNeeded = controller.IsRefreshNeededForAddChild();
			}
			return controllerRefreshNeeded;
		}

		public override object AddChild()
		{
			// A -1 from either finder means no free slot, so nothing is added and null is
			// returned. IDDataException is rethrown only when the handler asks; other exceptions
			// are traced, wrapped and rethrown on the same condition, otherwise newAcp is returned
			// as it stands.
			int mercuryIndex= -1;
			int id = -1;
			ControlPoint newAcp = null;

			try
			{
				mercuryIndex = FindNextMercuryIndex();
				if(mercuryIndex != -1)
				{
					id = FindNextDatabaseID("ControlPoint", "ControlPoint_ID");
					if(id != -1)
					{                        
						newAcp = new ControlPoint(id, mercuryIndex, this);
						Add(newAcp);
					}
				}
			}
            catch (IDDataException idEx)
			{
				if (AppContext.One.ExHandler.Handle(idEx))
				{
					throw;
				}
			}
			catch(Exception ex)
			{
                ex.WriteToTrace();
				AccessAddChildException idOpEx = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, ex);
				if (AppContext.One.ExHandler.Handle(idOpEx))
				{
					throw idOpEx;
				}
			}
			return newAcp;

		}

		protected override List<Int16> GetMercuryIndexes()
		{
			var indexes = new List<Int16>();

			using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				// Only indexes already used on this controller, in ascending order, with null
				// indexes skipped; a data context is opened and disposed on each call.
				indexes =
					(from controlPoints in dc.ControlPoints
					 where
						 controlPoints.Mercury_ControlPoint_Index != null &&
						 controlPoints.SCP_ID == SCP_ID
					 orderby controlPoints.Mercury_ControlPoint_Index
					 select controlPoints.Mercury_ControlPoint_Index.Value).ToList();
			}

			return indexes;
		}

		protected override void ReadCollectionObjects(SqlConnection connection)
		{
			// ExecuteReader needs the connection already open; @ControlPoint_ID goes as -1
			// alongside this controller's @SCP_ID.
			SqlCommand command = new SqlCommand("ID_ControlPointRead", connection);
			command.CommandType = System.Data.CommandType.StoredProcedure;

			System.Data.SqlClient.SqlParameter parameterId = new System.Data.SqlClient.SqlParameter("@ControlPoint_ID", System.Data.SqlDbType.SmallInt);
			SqlParamHelper.SetInt(parameterId,-1);
			command.Parameters.Add(parameterId);

			parameterId = new System.Data.SqlClient.SqlParameter("@SCP_ID", System.Data.SqlDbType.SmallInt);
			SqlParamHelper.SetInt(parameterId, _controllerId);
			command.Parameters.Add(parameterId);

			using (SqlDataReader dataReader = command.ExecuteReader())
			{
				while (dataReader.Read())
				{
					// Each row becomes a ControlPoint parented to this collection, with Add called
					// as it is read.
					Add(new ControlPoint(
						SqlParamHelper.GetInt(dataReader["ControlPoint_ID"]),
						SqlParamHelper.GetInt(dataReader["Output_ID"]),
						SqlParamHelper.GetInt(dataReader["SCP_ID"]),
						SqlParamHelper.GetInt(dataReader["Mercury_ControlPoint_Index"]),
						SqlParamHelper.GetInt(dataReader["DefaultPulse"]),
						this));
				}
			}
		}

		public override DeleteDialogResult DeleteDialog()
		{
			var dialogResult = new DeleteDialogResult();

			try
			{
				using (var comDlg = new ComponentCollectionDeletionForm(this))
				{
					// The form is shown only when it lists related items, and children are deleted
					// only on OK; with no related items the base dialog handles deletion.
					if (comDlg.RelatedItemsView.Rows.Count > 0)
					{
						comDlg.ShowDialog();
						dialogResult = comDlg.DeleteDialogResult;
						if (dialogResult.Result == System.Windows.Forms.DialogResult.OK)
						{
							DeleteChildren();
						}
					}
					else
					{
						dialogResult = base.DeleteDialog();
					}
				}
			}
			catch (DeleteDataException ex)
			{
				if (AppContext.One.ExHandler.Handle(ex))
				{
					throw;
				}
			}
			catch (Exception ex)
			{
				// Unexpected failures are wrapped with this type's name before the handler decides
				// whether to rethrow.
				var idEx = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete, GetType().Name);
				if (AppContext.One.ExHandler.Handle(idEx))
				{
					throw idEx;
				}
			}
			return dialogResult;
		}

		protected override AccessTransactionSubscriptionFilterSpec BuildTransactionFilterSpecification()
		{
			var spec = new AccessTransactionSubscriptionFilterSpec();
			// The filter holds the panel, one namespace/node pair per child, and a pair for the
			// collection itself so its own changes also arrive.
			spec.AddPanelID(_controllerId);
			foreach (AccessBO accessBO in this)
			{
				spec.AddNamespaceIDSourceDBIDPair(accessBO.NameSpaceID, accessBO.Node_ID);
			}
			// So that we also get transactions related to control point collection's modification/deletion.
			// When the controlpoints change, we need to update anything previously obtained from control point
			spec.AddNamespaceIDSourceDBIDPair(NameSpace.ControlPoint, _controllerId);
			return spec;
		}

		protected override AccessHardwareStatusFilterSpec BuildHardwareStatusFilterSpecification()
		{
			var spec = new AccessHardwareStatusFilterSpec();

			// Only ControlPointStatus replies from this panel, for the Mercury indexes of the
			// current children.
			spec.AddReplyType(MercurySCPReplyType.ControlPointStatus);
			spec.AddPanelID(_controllerId);

			foreach (AccessBO controlPoint in this)
			{
				spec.AddSourceID(Convert.ToInt16(controlPoint.MercuryIndex));
			}
			return spec;
		}

		protected override void IssueHardwareStatusRequest(Int16 firstIndex, Int16 lastIndex, string computerName)
		{
			// The request carries the controller id, firstIndex and _StatusesRequested; lastIndex
			// is not passed on.
			_IAsi.StatusRequestControlPoint(Convert.ToInt16(SCP_ID), firstIndex, _StatusesRequested, computerName);
		}

		protected override bool ValidReportType(MercurySCPReplyType replyType)
		{
			return replyType == MercurySCPReplyType.ControlPointStatus;
		}

		protected override List<SCPReplyStatusReportBase> UpdateCacheForOfflineController(Int16 controllerId)
		{
			// Offline handling uses the control point part of the shared status cache.
			return _statusCacheManager.UpdateControlPointCacheForOfflineController(controllerId);
		}
	}
}
