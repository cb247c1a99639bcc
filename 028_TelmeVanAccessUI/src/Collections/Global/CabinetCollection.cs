/*
 * Keeps the cabinet link nodes of a global group and shows them in a WinForms ListView whose icons
 * and tooltips follow live hardware status and transactions. GetControlListView fills the view and
 * stores it, and RequestStatus then subscribes to status and transaction events and calls
 * RequestCabinetPointStatuses. That method builds one CabinetIconHelper per cabinet item, groups
 * monitor point indexes by SCP and requests their status in blocks of 100. Incoming status reports
 * and transactions are offered to the helper stack, and any helper that changes redraws its item
 * through UpdateIconWithHelper on the UI thread. The ListView, helper stack, image lists and
 * cached plugin device links are shared by all these paths.
 */
using System;
using System.Collections.Generic;
using System.Collections.Concurrent;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan;
using TelmeVan.Data;
using System.Windows.Forms;
using TelmeVan.AccessUI.Objects;
using TelmeVan.Access.Common;
using TelmeVan.Common.Security;
using TelmeVan.Access;
using TelmeVan.Access.Eventing.Transactions;
using TelmeVan.Premisys;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.AccessUI.Utilities;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.Services;
using Cabinet = TelmeVan.AccessUI.Objects.Cabinet;

namespace TelmeVan.AccessUI.Collections.Global
{
	/// <summary>
	/// Collection for <seealso cref="Cabinet" /> objects
	/// </summary>
	public class CabinetCollection : AccessBOCollection, IAccessTransactionConsumer
	{
		/// <summary>
		/// Compared with LinkNode.NamespaceId to pick out the list items that are cabinets.
		/// </summary>
		private const short CabinetNamespaceId = 152;

		/// <summary>
		/// Compared with the integer value of a transaction's TransType in HandleTransaction.
		/// </summary>
		private const int CabinetDoorStateTransactionType = 191;

		/// <summary>
		/// Replaced by the argument of RequestStatus; GetControlListView passes this same field, so
		/// the instance stays the one created here.
		/// </summary>
		private IAsi _asi = new AccessSystemInterface();

		/// <summary>
		/// Rebuilt on the UI thread and read through ToArray snapshots by the event handlers, so
		/// the two sides can run at once.
		/// </summary>
		private readonly ConcurrentStack<CabinetIconHelper> _cabinetIconHelpers
			= new ConcurrentStack<CabinetIconHelper>();

		private ListView _controlListView;

	    private ImageList _largeImageList = new ImageList();

	    private ImageList _smallImageList = new ImageList();

		private List<Premisys.PluginPointDeviceLink> _linkedDevices;


		/// <summary>
		/// Initializes a new instance of the <see cref="CabinetCollection" /> class instantiated from a database.
		/// </summary>
		/// <param name="nodeCurrent">Node with valid Id.</param>
		/// <param name="maxIndex">Maximum collection size.</param>
		public CabinetCollection(LinkNode nodeCurrent, int maxIndex)
			: base(nodeCurrent, maxIndex)
		{
			Read();
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="CabinetCollection" /> class.
		/// </summary>
		/// <param name="databaseId">id of the database to which the collection belong.</param>
		/// <param name="parent">parent node.</param>
		public CabinetCollection(short databaseId, object parent)
			: base(databaseId, parent, "GlobalGroups")
		{
			this.ReadCreateIfAbsent();
		}

	    public void ReadCollectionCabinets()
	    {
            ReadCollectionObjects(new SqlConnection(AppContext.One.Settings.SystemDBConnStr));
        }

        public static AccessHardwareStatusFilterSpec GetFilterSpec()
        {
            var filterSpec = new AccessHardwareStatusFilterSpec();
            filterSpec.AddReplyType(MercurySCPReplyType.StatusMp);
            return filterSpec;
        }
		private void RequestStatus(IAsi asi)
		{
		    _asi = asi;
            // The handler is removed before it is added so that filling the view again does not
            // attach it twice.
            _asi.EventClient.HardwareStatusEventReceived -= EventClient_HardwareStatusEventReceived;
		    _asi.EventClient.HardwareStatusEventReceived += EventClient_HardwareStatusEventReceived;
            _asi.EventClient.SubscribeToHardwareStatusEvents(GetFilterSpec());
		    // Registers this collection as the transaction consumer; the filter spec carries no
		    // criteria, so HandleTransaction does the filtering itself.
		    _asi.EventClient.SubscribeToTransactionEvents(BuildTransactionFilterSpecification(), this);
		    RequestCabinetPointStatuses();
		}

        private static AccessTransactionSubscriptionFilterSpec BuildTransactionFilterSpecification()
		{
			var filterSpec = new AccessTransactionSubscriptionFilterSpec();
			return filterSpec;
		}

		/// <summary>
		/// Runs only on the UI thread: a call from another thread is re-sent through Invoke, which
		/// blocks until the UI thread has finished it.
		/// </summary>
		private void RequestCabinetPointStatuses()
		{
			if (_controlListView.InvokeRequired)
			{
				var method = new VoidVoidSignatureHandler(RequestCabinetPointStatuses);
				_controlListView.Invoke(method);
				return;
			}

			List<Cabinet.SioIdNodeId> complementNodeIdsBySioId;
			using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				// Joins input points to monitor points on the input id, giving SIO id and monitor
				// point id pairs that every helper receives.
				complementNodeIdsBySioId = (from inputPoint in dataContext.InputPoints
											join monitorPoint in dataContext.MonitorPoints
												on inputPoint.Input_ID equals
												(short)monitorPoint.Input_ID
											select new Cabinet.SioIdNodeId
											{
												SioId = inputPoint.SIO_ID,
												NodeId = monitorPoint.MonitorPoint_ID
											}).ToList();
			}

			// Helpers from an earlier fill are dropped so that events reach only cabinets now in
			// the view.
			_cabinetIconHelpers.Clear();
			var monitorPointIdsByScp = new Dictionary<short, List<short>>();

			// Every item's Tag must be a LinkNode, as GetControlListView sets it; each cabinet is
			// re-read from its node id.
			foreach (var cabinet in _controlListView.Items
				.Cast<ListViewItem>()
				.Select(item => (LinkNode)item.Tag)
				.Where(cabinetNode => cabinetNode.NamespaceId
					== CabinetNamespaceId)
				.Select(cabinetNode => new Cabinet((int)cabinetNode.Id, null)))
			{
				cabinet.Read();
				GetMonitorPointIdsByScp(monitorPointIdsByScp, cabinet);
				_cabinetIconHelpers.Push(new CabinetIconHelper(cabinet, complementNodeIdsBySioId));
			}

			RequestMonitorPointStatusByScp(_asi, monitorPointIdsByScp);

			foreach (var helper in _cabinetIconHelpers)
			{
				UpdateIconWithHelper(helper);
			}
		}

		/// <summary>
		/// Merges cabinets that share an SCP: cabinets on SCP 3 with indexes [5, 6] and [6, 9]
		/// leave key 3 holding [5, 6, 6, 9].
		/// </summary>
		public static void GetMonitorPointIdsByScp(
			Dictionary<short, List<short>> monitorPointIdDictionary,
			Cabinet cabinet)
		{
			var cabinetPoints = cabinet.GetAllMonitorPointMercuryIndexes();

			if (monitorPointIdDictionary.ContainsKey((short)cabinet.ScpId))
			{
				monitorPointIdDictionary[(short)cabinet.ScpId].AddRange(cabinetPoints);
			}
			else
			{
				monitorPointIdDictionary.Add(
					(short)cabinet.ScpId,
					cabinetPoints);
			}
		}

		private static void RequestMonitorPointStatusByScp(IAsi asi,
			Dictionary<short, List<short>> monitorPointIdsByScp)
		{
			foreach (var pair in monitorPointIdsByScp)
			{
				// Duplicates are removed first, so [5, 6, 6, 9] is requested as [5, 6, 9].
				RequestMonitorRangeOnScp(
					asi,
					pair.Key,
					pair.Value.Distinct().ToList());
			}
		}

		private static void RequestMonitorRangeOnScp(
			IAsi asi,
			short scp,
			List<short> monitorPointIds)
		{
			if (!monitorPointIds.Any())
			{
				return;
			}
			// Requests fixed blocks of 100 starting at the lowest index. For indexes [5, 130, 250]
			// the blocks start at 5, 105 and 205; the loop stops when firstIndex reaches 305.
			// Indexes in the gaps are requested as well.
			var max = monitorPointIds.Max();
			var firstIndex = monitorPointIds.Min();
			// The reply callback does nothing, so status changes reach the helpers only through
			// EventClient_HardwareStatusEventReceived.
			asi.StatusRequestMonitorPoint(scp, firstIndex, 100, r => { return; });

			// Another block is requested while max lies beyond the current block's last index,
			// which is firstIndex plus 99.
			while (max >= firstIndex + 100)
			{
				firstIndex += 100;
				asi.StatusRequestMonitorPoint(scp, firstIndex, 100, r => { return; });
			}
		}

		protected static bool ValidReportType(MercurySCPReplyType replyType)
		{
			return replyType == MercurySCPReplyType.StatusMp;
		}

		protected bool CanUnsubscribe(MercurySCPReplyType replyType,
			SCPReplyStatusReportBase report)
		{
			return _asi.EventClient.IsAvailable;
		}

		/// <summary>
		/// Runs on the event client's thread. Each helper in the snapshot gets the report, and the
		/// cast to SCPReplyAssetSrBase throws if the report is not of that type.
		/// </summary>
		protected void EventClient_HardwareStatusEventReceived(
			object sender,
			AccessHardwareStatusEventArgs args,
			AccessHardwareStatusEvent statusEvent)
		{
			if (!ValidReportType(statusEvent.ReplyType))
			{
				return;
			}
			var report = (SCPReplyStatusReportBase)statusEvent.Reply.ReplyData;
			var helpers = _cabinetIconHelpers.ToArray();
			

			foreach (var helper in helpers)
			{
				var report2 = (SCPReplyAssetSrBase) report;
				var wasUpdated = helper.UpdateStateUsingStatusReport(report2);
				if (wasUpdated)
				{
					UpdateIconWithHelper(helper);
				}
			}
		}

		/// <summary>
		/// Transition the state of a cabinet point
		/// based on a transaction.
		/// </summary>
		/// <param name="transaction"><c>SCPReplyTransaction</c> to receive.</param>  
		public void HandleTransaction(SCPReplyTransaction transaction)
		{
			// A transaction is kept if it comes from an IdentiCAB source or has one of the three
			// cabinet transaction types.
			if (transaction.SourceType != MercurySCPTransSrcType.IdentiCAB &&
				(int)transaction.TransType != CabinetDoorStateTransactionType &&
				transaction.TransType != MercurySCPTransType.CabinetBusy &&
				transaction.TransType != MercurySCPTransType.CabinetUnlockTimerQueued)
			{
				return;
			}
			var helpers = _cabinetIconHelpers.ToArray();

			foreach (var helper in helpers)
			{
				var wasUpdated = helper.UpdateWithTrans(transaction);
				if (wasUpdated)
				{
					UpdateIconWithHelper(helper);

					// Busy and unlock-timer transactions go on to every helper. Any other
					// transaction stops at the first helper that accepts it.
					if (transaction.TransType != MercurySCPTransType.CabinetBusy &&
						transaction.TransType != MercurySCPTransType.CabinetUnlockTimerQueued)
					{
						break;
					}
				}
			}
		}

		/// <summary>
		/// Takes object so that it matches VoidObjectSignatureHandler when it is marshalled to the
		/// UI thread.
		/// </summary>
		private void UpdateIconWithHelper(object cabinetHelper)
		{
			if (_controlListView.InvokeRequired)
			{
				var method = new VoidObjectSignatureHandler(UpdateIconWithHelper);
                _controlListView.Invoke(method, new[] { cabinetHelper });
				return;
			}
			var helper = (CabinetIconHelper)cabinetHelper;

			var item = _controlListView.Items.Cast<ListViewItem>().FirstOrDefault(
				s => ((LinkNode)s.Tag).NamespaceId == CabinetNamespaceId &&
				     ((LinkNode)s.Tag).Id == helper.LinkedCabinet.Node_ID);
			// No item matches when the cabinet was left out of the view by the permission or
			// system-generated checks.
			if (item == null)
			{
				return;
			}	    

			item.ToolTipText = helper.GetToolTipText();
			item.ImageIndex = CorrectImageIndexWithPluginLink(helper);
		}

		private int CorrectImageIndexWithPluginLink(CabinetIconHelper helper)
		{
			var imageIndex = helper.GetStateIconId();

		    // While either image list is null or empty, as the lists created with the fields are,
		    // the helper's state icon is used without plugin correction.
		    if (_largeImageList == null ||
		        _largeImageList.Images.Count == 0 ||
		        _smallImageList == null ||
		        _smallImageList.Images.Count == 0)
		    {
		        return imageIndex;                
		    }

			// If cached devices are null, populate
			if (_linkedDevices == null)
			{
				_linkedDevices = PluginPointDeviceLink.LinkedDevices;
			}

			// Set plugin device image for the cabinet
			if (UIHelper.IsPointLinkedToPluginDevice(CabinetNamespaceId,
				helper.LinkedCabinet.Node_ID, _linkedDevices))
			{
				imageIndex = UIHelper.GetPluginPointDeviceLinkImageIndex(
					_largeImageList, _smallImageList, CabinetNamespaceId,
					helper.LinkedCabinet.Node_ID, imageIndex);
			}

			return imageIndex;
		}

        public bool IgnoreSpecialCases => false;

	    /// <summary>
		/// Create new CabinetRow Object place in the collection 
		/// </summary>
		/// <returns>CabinetRow</returns>
		public override object AddChild()
		{
			CabinetRow obj = null;

			try
			{
				obj = new CabinetRow((int)Cabinet.GetNextCabinetNodeId(), this);
				Add(obj);
			}
			catch (IDDataException e)
			{
				// If the handler does not ask for a rethrow, the exception is swallowed and null
				// is returned.
				if (AppContext.One.ExHandler.Handle(e))
				{
					throw;
				}
			}
			catch (Exception e)
			{
				// Other failures are wrapped in AccessAddChildException before going to the
				// handler.
				AccessAddChildException ex = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, e);
				if (AppContext.One.ExHandler.Handle(ex))
				{
					throw ex;
				}
			}

			return obj;
		}

		///<summary>
		/// For updating data connection string in derived class
		/// </summary>
		protected override void ReadCollectionObjects(SqlConnection connection)
		{
			// The children are cleared first so that a repeated read does not duplicate nodes.
			// Only cabinet-namespace nodes are kept, and each one is re-parented to Link.
			Link.Children.Clear();

			List<LinkNode> nodes = LinkNode.GetObjects(Link);

			List<LinkNode> retreived = nodes.Where(m => m.NamespaceId == NameSpaceIdEnum.Cabinet).ToList();

			Link.Children.AddRange(retreived);
			retreived.ForEach(childlinknode =>
					{
						childlinknode.Parent = Link;
					});

		}

		public void GetControlListView(ListView populateView, ImageList largeImageList,
            ImageList smallImageList )
		{
			populateView.Items.Clear();

			foreach (LinkNode childNode in Link.Children)
			{
				// Only nodes the user may ViewStatus that are not system generated become items.
				// Each item's Tag holds its LinkNode, which the status code depends on.
				if (GroupSecurity.UserHasObjectPermission((int)childNode.Id, childNode.UiId, AccessPermissionType.ViewStatus) &&
					!childNode.IsSystemGenerated)
				{
					ListViewItem lstVWItem = new ListViewItem(childNode.Name);
					lstVWItem.ImageIndex = childNode.IconId;
					lstVWItem.Tag = childNode;
					lstVWItem.Text = childNode.Name;

					// Add tooltips
					string description = string.Empty;
					// Uses the linked object's description when the node has none of its own and
					// is a single object. If that is still empty, the node's own description is
					// used, which may be null.
					if (childNode.Description == null && childNode.IsCollection == false
						 && childNode.AccessObjectLink != null)
					{
						description = childNode.AccessObjectLink.Description;  // This should be the actual object, not just its link.
					}
					if (string.IsNullOrEmpty(description))
					{
						description = childNode.Description;
					}
					lstVWItem.SubItems.Add(new ListViewItem.ListViewSubItem
					{
						Name = TelmeVan.Access.Common.ResUI.TextDescription,
						Text = description
					});

					populateView.Items.Add(lstVWItem);
				}
			}

			// Update the list with status requests
			_controlListView = populateView;
            RequestStatus(_asi);
		    this._largeImageList = largeImageList;
		    this._smallImageList = smallImageList;

			// Update from cached devices
			_linkedDevices = PluginPointDeviceLink.LinkedDevices;
		}
	}
}
