/*
 * Builds a wizard page that edits a trigger and returns it as the page's result. The constructor
 * stores the caller's trigger collection, image list and new-or-existing flag. It then disables
 * the editing fields unless the current user has Edit permission on the trigger's security group.
 * The loader methods read controller and I/O board nodes through the page's database context, keep
 * only those the user may view, and pass them through AppendTheAnyNode before returning them as
 * queries. The controller loader also records each visible controller in a shared list.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;
using TelmeVan.AccessUI.Collections.Global;
using TelmeVan.AccessUI.Model;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Tools.Global;
using TelmeVan.AccessUI.ViewModels;
using TelmeVan.AccessUI.Wpf.Helper;
using TelmeVan.AccessUI.Wpf.Page;
using TelmeVan.Access.Engage.Common;
using TelmeVan.AxWMPLib;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;
using TelmeVan.Premisys.EntityFrameworks;
using TelmeVan.PremiSys.System;
using System.ComponentModel;
using TelmeVan.AccessUI.Wpf.Controls;
using Trigger = TelmeVan.AccessUI.Objects.Global.Trigger;

namespace TelmeVan.AccessUI.Wizards
{
    public partial class TriggerWizardPageFunction : PageFunction<Trigger>
    {
        #region Fields

        private const int ChangeOfStateSecure = 3;
        private const short InactiveValue = (short) -1;
        private const short UserCommandPadDigit = 15;
        private const short UserCommandMultiplier = 16;
        private const short UserCommandMaxDigit = 9;
        private const short UserCommandPadTwoDigit = 255;
        private const short WiQUserLevelManagerMode = 1;
        private const short WiQUserLevelProgrammerMode = 2;

        /// <summary>
        /// Filled by LoadControllers with one unselected ControllerListItem for each controller the
        /// user may view.
        /// </summary>
        private readonly List<ControllerListItem> _allControllers = new List<ControllerListItem>();
        /// <summary>
        /// Each page instance gets its own data context, built from the system database connection
        /// string in the application settings; both loaders query through it.
        /// </summary>
        private readonly PremisysDataContext _context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr);
        private readonly global::System.Windows.Forms.ImageList _imageList;
        private readonly bool _isNew;
        private readonly GlobalTriggerCollection _globalTriggerCollection;
        private readonly System.Windows.Forms.NumericUpDown _numericUpDownUserLevelHost;
        private AssetCollection _assetCollection;
        private bool _initialLoadComplete;
        private Trigger _trigger;

        private NavigationService _navigationService;

        private Window _hostingWindow;

        private bool _timezoneChanged;
        private IQueryable<Node> _queryController;
        private IQueryable<Node> _queryIoBoard;
        private IQueryable<Node> _queryMonitorPoint;
        private IQueryable<Node> _queryAlarmPointGroup;
        private IQueryable<Node> _queryControlPoint;
        private IQueryable<Node> _queryAccessControlReader;
        private IQueryable<Node> _queryTrigger;
        private IQueryable<Node> _queryProcedure;
        private IQueryable<Node> _queryTimeZone;
        private IQueryable<Node> _queryAccessArea;
        private IQueryable<Node> _queryCabinet;
        private IQueryable<Node> _queryBuilding;
        private IQueryable<Node> _queryResidentDoor;
        private IQueryable<Node> _queryEngageDoor;
        private IQueryable<Node> _queryEngageGateway;
        private IQueryable<Group> _queryGroup;
        private IQueryable<ChangeOfStateFilter> _queryCosMonitorPoint;
        private IQueryable<ChangeOfStateFilter> _queryCosControlPoint;

        #endregion

        #region Constructors

        /// <summary>
        ///     Constructor
        /// </summary>
        [Localizable(false)]
        public TriggerWizardPageFunction(GlobalTriggerCollection globalTriggerCollection, Trigger trigger, global::System.Windows.Forms.ImageList imageList,
                                         bool isNew)
        {
            InitializeComponent();

            _imageList = imageList;
            _globalTriggerCollection = globalTriggerCollection;

            _isNew = isNew;

            _trigger = trigger;

            // FindName returns null when no element has that name, which leaves this field null;
            // an element of any other type makes the cast throw.
            _numericUpDownUserLevelHost =
                (System.Windows.Forms.NumericUpDown) FindName("_numericUpDownUserLevel");

            // The trigger must not be null here, because its MapGroupIdToSecurity is read. When
            // the check returns true, the configuration tab content and the name and description
            // boxes stay enabled. When it returns false they are disabled, so a user without Edit
            // permission can see the trigger but not change it.
            var disable = GroupSecurity.UserHasObjectPermission(_trigger.MapGroupIdToSecurity,
                                                                AccessPermissionType.Edit);
            (_configurationTab.Content as UIElement).IsEnabled = disable;
            _textBoxName.IsEnabled = disable;
            _textBoxDescription.IsEnabled = disable;
        }

        #endregion

        #region Methods

        private IQueryable<Node> LoadControllers()
        {
            // Joins nodes to controller rows by id and keeps the nodes whose UI_ID equals the full
            // type name of SCP, excluding controller type 128.
            var controllers = from nodes in _context.Nodes
                              join controllersTable in _context.SCPs on nodes.Node_ID equals controllersTable.SCP_ID
                              where nodes.UI_ID == typeof(SCP).ToString() &&
                                    controllersTable.SCPType_ID != 128
                              select nodes;

            // ToList runs the database query once, and the permission check then filters the
            // in-memory list. Because Where is deferred, the check runs again each time the result
            // is enumerated, including by the foreach below.
            controllers = controllers.ToList().AsQueryable()
                                     .Where(nodeCurrent => GroupSecurity.UserHasObjectPermission(nodeCurrent.Node_ID, nodeCurrent.UI_ID,
                                                                                                 AccessPermissionType.View));

            // The list is not cleared first, so calling this method again adds the same
            // controllers a second time.
            foreach (var controller in controllers)
            {
                _allControllers.Add(new ControllerListItem(false, controller));
            }

            controllers = AppendTheAnyNode(controllers);

            return controllers;
        }

        private IQueryable<Node> LoadIoBoards()
        {
            // Same shape as LoadControllers but over I/O board rows, excluding board type 32201,
            // and without recording entries in _allControllers.
            var ioBoards = from nodes in _context.Nodes
                           join ioBoardsTable in _context.SIOs on nodes.Node_ID equals ioBoardsTable.SIO_ID
                           where nodes.UI_ID == typeof(SIO).ToString() &&
                                 ioBoardsTable.SIOType_ID != 32201
                           select nodes;

            ioBoards = ioBoards.ToList().AsQueryable()
                               .Where(nodeCurrent => GroupSecurity.UserHasObjectPermission(nodeCurrent.Node_ID, nodeCurrent.UI_ID,
                                                                                           AccessPermissionType.View));

            ioBoards = AppendTheAnyNode(ioBoards);

            return ioBoards;
        }

        #endregion
    }
}
