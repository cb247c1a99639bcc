/*
 * Edits a single trigger action on a wizard page whose result type is TriggerAction. The main
 * constructor resolves the action to edit from the global trigger collection when the action has
 * no link, records whether it is new, merges the caller's breadcrumb position, and limits the
 * Finish button by role and object permission. The page keeps one PremisysDataContext for its
 * lifetime. Lookup queries such as the monitor point query are built on first use and cached in
 * fields, so later calls reuse them.
 */
using TelmeVan.AccessUI.Collections.Global;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Wpf;
using TelmeVan.AccessUI.Wpf.Controls;
using TelmeVan.AccessUI.Wpf.Helper;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;
using System.Windows.Media.Effects;
using System.Windows.Navigation;
using WinForms = System.Windows.Forms;
using TriggerAction = TelmeVan.AccessUI.Objects.Global.TriggerAction;

namespace TelmeVan.AccessUI.Wizards
{
	/// <summary>
	/// Class for the Action Wizard Return PageFunction.
	/// This creates a return page for two pages.
	/// </summary>
	public partial class ActionWizardPageFunction : PageFunction<TriggerAction>
	{
	#region Constants
		private const Int32 INACTIVE_VALUE = 0;

		private const Int32 DEFAULT_CARD_NUMBER = -1;

		private const Int32 ONE_FREE_PASS_VALUE = 0;

		private const String PREFIX_FILTER_HELPER = "{0} = DatabaseId AND {1} = NamespaceId";
		private const String PREFIX_COLUMN_PARENT_DATABASE_ID = "TopLevelDatabaseId";
		private const String PREFIX_STORED_PROCEDURE = "ID_NodeReadParentName";
		private const String PREFIX_COLUMN_NAME = "Name";
		private const String PREFIX_PARAM_PARENT_NAMESPACE_ID = "@parentNamespaceId";
	#endregion Constants

	#region Member Variables
		private AssetCollection _assetCollection;
		private ImageList _imageList;

		private TriggerAction _action;
		private GlobalTriggerCollection _globalTriggerCollection;

		/// <summary>Used for tracking if this action is being added to a group or if it is being called directly</summary>
		private Boolean _isNew = true;
		/// <summary>
		/// Starts at Action, and the constructor ORs the caller's positions into it instead of
		/// replacing it, so the Action flag stays set.
		/// </summary>
		private TriggerStartingPosition _breadcrumbPositions = TriggerStartingPosition.Action;

		private NavigationService _navigationService;

		private System.Windows.Controls.GridViewColumnHeader _lastSortHeader;
		private System.ComponentModel.ListSortDirection _lastSortDirection;
		private List<ControllerListItem> _allControllers = new List<ControllerListItem>();

		private Window _hostingWindow;
		private ActionMaskControl _maskControl = new ActionMaskControl();
		private ActionLookupControl _lookupAcrModeControl;
		private ActionLookupControl _lookupLedReaderControl;
		private ActionLookupControl _lookupTimeZoneControl;
		private ActionLookupControl _lookupBuildingModeControl;
		private ActionLookupControl _lookupEngageOnlineDoorControl;
		private ActionControlPoint _controlPointControl = new ActionControlPoint();
		private ActionAccessAreaControl _accessAreaControl = new ActionAccessAreaControl();
		private ActionMonitorPointGroupControl _alarmPointGroupControl = new ActionMonitorPointGroupControl();
		private ActionProcedureControl _procedureControl = new ActionProcedureControl();
		private ActionMomentaryUnlock _momentaryUnlockControl = new ActionMomentaryUnlock();

		private IQueryable<Node> _queryMonitorPoint;
		private IQueryable<Node> _queryControlPoint;
		private IQueryable<Node> _queryAccessControlReader;
		private IQueryable<Node> _queryDoor;
		private IQueryable<Node> _queryAlarmPointGroup;
		private IQueryable<Node> _queryProcedure;
		private IQueryable<Node> _queryTimeZone;
		private IQueryable<Node> _queryAccessArea;
		private IQueryable<Node> _queryControllers;

		private IList<ActionTypeWrapper> _listActionType;

		private Dictionary<Int16, List<Int16>> _mapProcedureIdToActionGroupIdList = new Dictionary<Int16, List<Int16>>();
		private Dictionary<Int16, Node> _mapActionGroupIdToActionGroup = new Dictionary<Int16, Node>();
		/// <summary>
		/// Created with the field initializers, using the system connection string from settings,
		/// and shared by every query this page builds.
		/// </summary>
		private PremisysDataContext _context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr);

		private TelmeVan.Access.Common.Clients.TransactionHandlingClient _transactionHandlingClient;

		private IDictionary<String, IList<Node>> _mapPluginUiIdToNode = new Dictionary<String, IList<Node>>();

		private string _fileCallUpFullSourcePath = string.Empty;
	#endregion Member Variables
	
	#region Constructor(s)
		/// <summary>
		/// A Constructor for this class.
		/// </summary>
		public ActionWizardPageFunction(ImageList imageList)
		{
			_imageList = imageList;
			// Every constructor chains to this one, so XAML controls such as _buttonFinish exist
			// before the main constructor changes their visibility or enabled state.
			this.InitializeComponent();
		}

		/// <summary>
		/// A Constructor for this class.
		/// </summary>
		public ActionWizardPageFunction(GlobalTriggerCollection globalTriggerCollection, TriggerAction action, ImageList imageList, Boolean isNew) : this(globalTriggerCollection, action, TriggerStartingPosition.Action, imageList, isNew)
		{
		}

		/// <summary>
		/// A Constructor for this class.
		/// </summary>
		public ActionWizardPageFunction(GlobalTriggerCollection globalTriggerCollection, TriggerAction action, TriggerStartingPosition positions, ImageList imageList, Boolean isNew) : this(imageList)
		{
			// Setup the linkNodes if you are entering this with a search page.
			// Just set the refId's and load the other info
			if (action.Link == null)
			{
				// Runs only when the action has no link. It scans the action link children for the
				// child whose Id matches the action's Node_ID.
				foreach (TelmeVan.Access.Common.LinkNode linkNode in globalTriggerCollection.Actions.Link.Children)
				{
					// Find the correct action that matched the action to edit.
					if (linkNode.Id == action.Node_ID)
					{
						if (linkNode.AccessObjectLink == null)
						{
							// The access object is created only when missing and stored on the
							// link node, so later lookups of the same child reuse it.
							linkNode.AccessObjectLink = LinkNodeManager.CreateAccessObject(linkNode);
						}

						// Swaps the parameter for the linked access object. If no child matches,
						// the action passed in is kept unchanged.
						action = (TriggerAction)linkNode.AccessObjectLink;

						break;
					}
				}
			}

			_action = action;

			_isNew = isNew;
			_breadcrumbPositions |= positions;

			_globalTriggerCollection = globalTriggerCollection;

			// Existing actions opened by a user without the EditHardware role lose the Finish
			// button entirely. New actions keep it visible whatever the role.
			if (!_isNew && !System.Threading.Thread.CurrentPrincipal.IsInRole(RoleName.EditHardware))
			{
				_buttonFinish.Visibility = Visibility.Collapsed;
			}
			// Lacking edit permission on the action's groups only disables Finish rather than
			// hiding it, and this check applies to new and existing actions alike.
			if (!GroupSecurity.UserHasObjectPermission(_action.MapGroupIdToSecurity, Common.Security.AccessPermissionType.EditAccessAo))
			{
				_buttonFinish.IsEnabled = false;
			}
		}
	#endregion Constructor(s)

	#region Data Retrieval
		/// <summary>
		/// A method used to populate the monitor point query and return the results.
		/// </summary>
		/// <returns>A filled IQueryable of Nodes filled with MonitorPoint data.</returns>
		private IQueryable<Node> LoadMonitorPoints()
		{
			// Null only until the first call, so the joins and the permission filter below are
			// built once per page instance.
			if (_queryMonitorPoint == null)
			{
				// Selects top-level monitor points, meaning nodes whose UI_ID is the MonitorPoint
				// type name, that have a matching MonitorPoints row and no parent namespace.
				_queryMonitorPoint =
					from nodes in _context.Nodes
					join monitorPoints in _context.MonitorPoints on nodes.Node_ID equals monitorPoints.MonitorPoint_ID
					where nodes.UI_ID == typeof(MonitorPoint).ToString() && nodes.Parent_NameSpace_ID == null
					select nodes;

				// Adds monitor point group nodes whose namespace equals their global group's
				// namespace. Union also drops any node that appears in both sets.
				_queryMonitorPoint = _queryMonitorPoint.Union(
					from nodeGroup in _context.Nodes
					join monitorGroup in _context.GlobalGroups on nodeGroup.Node_ID equals monitorGroup.GlobalGroup_ID
					where nodeGroup.UI_ID == typeof(MonitorPointGlobal).ToString() && ((Int32?)nodeGroup.NameSpace_ID == monitorGroup.NameSpace_ID)
					select nodeGroup);

				// Filter the list that we have by permissions	
				_queryMonitorPoint = (from nodeCurrent in _queryMonitorPoint.ToList().AsQueryable()
									 where GroupSecurity.UserHasObjectPermission(nodeCurrent.Node_ID, nodeCurrent.UI_ID, Common.Security.AccessPermissionType.ViewObject)
									 select nodeCurrent);
			}

			// ToList runs the database query once, on the first call. The cached result is an
			// in-memory query whose permission where clause is evaluated again on each
			// enumeration, so permission checks repeat but the database is not queried again.
			return _queryMonitorPoint;
		}
	#endregion Data Retrieval
	}
}
