/*
 * Shows live hardware status for a collection of access objects in a ListView. GetControlListView
 * fills the list with the items the user may view and wires the service availability events. It
 * then marks items offline and, once the event service is available, subscribes to transactions
 * and hardware status events and requests statuses for a range of indexes. Transactions and status
 * events are marshalled to the UI thread, merged into the shared StatusCacheManager and turned
 * into icon and status-column updates. KillControlListViewUpdate sets _StopMonitoring, after which
 * every callback returns without work. Subclasses supply the filter specifications, the status
 * request and the accepted reply types.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using TelmeVan.Access.Caching;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.ReplyClasses.TransTypes;
using TelmeVan.Access.Common.Services;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.Access.Eventing.Transactions;
using TelmeVan.Common.Security;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using StatusReportType = TelmeVan.Access.Common.ReplyClasses.StatusReportType;
using SIOType = TelmeVan.Access.Common.SIOType;
using TypeSysComm = TelmeVan.Access.Common.ReplyClasses.TransTypes.TypeSysComm;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Implements IAccessTransactionConsumer so that the event client can deliver filtered
    /// transactions to HandleTransaction on this instance.
    /// </summary>
    public abstract class AccessMonitoringCollection : AccessBOCollection, IAccessTransactionConsumer
    {
        /// <summary>
        /// The list that all event-driven updates draw into. It is set only by the first
        /// GetControlListView call after creation or after KillControlListViewUpdate, and cleared
        /// by KillControlListViewUpdate.
        /// </summary>
        protected ListView _ControlListView;
        /// <summary>
        /// Taken from the MDI parent form. Every subscription, status request and panel query goes
        /// through it.
        /// </summary>
        protected IAsi _IAsi;
        /// <summary>
        /// Size of the last requested status range, computed as endingIndex - startIndex + 1 in
        /// SubscribeInterest.
        /// </summary>
        protected short _StatusesRequested;
        /// <summary>
        /// Checked first by every event handler and HandleTransaction. It is true after
        /// KillControlListViewUpdate, so callbacks that arrive late do nothing.
        /// </summary>
        protected bool _StopMonitoring;
        /// <summary>
        /// Node ids of the items the user may view, rebuilt on each GetControlListView.
        /// SubscribeInterest uses only the index range of the objects with these ids.
        /// </summary>
        protected List<short> _pointsToSubscribe;

        /// <summary>
        /// Passed to the stored procedure as the code-determined status when the offline icon is
        /// looked up.
        /// </summary>
        private const short STATUS_SERVICE_OFFLINE = 100;
        /// <summary>
        /// Static, so one reader-to-SIO-type map is shared by every instance. It is loaded on the
        /// first fill that yields at least one item.
        /// </summary>
        private static Dictionary<short, short?> _acrToSioTypeDict;
        /// <summary>
        /// Image index that marks polling as disabled. SetDefaultStatus and
        /// SetPollingDisabledStatus compare items against it to pick their status text.
        /// </summary>
        private const int iconIndexForPollingDisabled = 527;

        /// <summary>
        /// Report type used for the offline icon lookup and as the default cache report type.
        /// Communication and time zone reports are cached under their own types instead.
        /// </summary>
        protected StatusReportType _ReportType = StatusReportType.Device;
        /// <summary>
        /// Holds the latest status report for each report type, controller and database id.
        /// Transactions patch entries here, and the UI is then redrawn from the whole cached
        /// report.
        /// </summary>
        protected readonly StatusCacheManager _statusCacheManager = new StatusCacheManager();
        /// <summary>
        /// Maps a controller id to its last known online state. Code in this class only overwrites
        /// existing keys, refreshed from the ASI before subscribing and flipped by SysComm
        /// transactions.
        /// </summary>
        protected Dictionary<short, bool> _mapControllerToOnlineStatus = new Dictionary<short, bool>();
        /// <summary>
        /// Status column keys read from resources. Every SubItems write checks ContainsKey first,
        /// so lists without these columns are skipped silently.
        /// </summary>
        private readonly string _status1ColumnName;
        private readonly string _status2ColumnName;

        /// <summary>
        /// int.MinValue means the icon is not loaded yet. ReadOfflineStatusIconIndex fills it from
        /// the database once per instance.
        /// </summary>
        protected int _offlineStatusIcon = int.MinValue;

        /// <summary>
        /// Optional hook run after the icon of an item is changed, so that a caller can adjust the
        /// image index.
        /// </summary>
        public Action<ListViewItem> CorrectImageIndexDelegate;

        /// <summary>
        /// Always returns false.
        /// </summary>
        public bool IgnoreSpecialCases
        {
            get { return false; }
        }

        /// <summary>
        /// Both constructors differ only in how the base collection is built. Each one caches the
        /// two status column names.
        /// </summary>
        public AccessMonitoringCollection(LinkNode linkNode, int maxIndex)
            : base(linkNode, maxIndex)
        {
            _status1ColumnName = ResUI.Status_1;
            _status2ColumnName = ResUI.Status_2;
        }

        public AccessMonitoringCollection(int nodeId, object parent, string maxIndexLookupKey)
            : base(nodeId, parent, maxIndexLookupKey)
        {
            _status1ColumnName = ResUI.Status_1;
            _status2ColumnName = ResUI.Status_2;
        }

        /// <summary>
        /// Fills the list and starts monitoring, but only when the user has View permission on the
        /// collection; otherwise the list is left untouched. Any exception is traced and passed to
        /// the global handler instead of being thrown.
        /// </summary>
        public override void GetControlListView(ListView listView)
        {
            try
            {
                if (GroupSecurity.UserHasObjectPermission(MapGroupIdToSecurity, AccessPermissionType.View))
                {
                    // Re-enables the callbacks that an earlier KillControlListViewUpdate disabled.
                    _StopMonitoring = false;

                    // Only the first list passed in is stored. Later calls fill the list they are
                    // given, but events keep updating the stored one.
                    if (_ControlListView == null)
                    {
                        _ControlListView = listView;

                        Form listViewForm = listView.FindForm();
                        if (listViewForm != null)
                        {
                            Form parentForm = listViewForm.MdiParent;
                            // The cast requires the MDI parent to implement
                            // IMainFormAccessMethods. If the list has no form, _IAsi keeps
                            // whatever value it had.
                            _IAsi = ((IMainFormAccessMethods)parentForm).GetASI();
                        }
                    }

                    // The items are rebuilt from scratch, and each object that is kept adds its
                    // node id to the subscription list.
                    listView.Items.Clear();
                    _pointsToSubscribe = new List<short>();

                    foreach (AccessBO o in this)
                    {
                        // Objects the user cannot view are neither shown nor subscribed.
                        if (GroupSecurity.UserHasObjectPermission(o.MapGroupIdToSecurity, AccessPermissionType.View))
                        {
                            o.AddControlListViewItem(listView);
                            _pointsToSubscribe.Add(o.Node_ID);
                        }
                    }

                    // When no object passes the permission check, no events are wired and no
                    // statuses are requested.
                    if (_pointsToSubscribe.Count > 0)
                    {
                        if (_acrToSioTypeDict == null)
                        {
                            _acrToSioTypeDict = AccessControlReader.AcrToSioTypeList();
                        }

                        //Subscribe PAN-wide ServicesBecameAvailable/ServicesBecameUnavailable events.
                        _IAsi.EventClient.ServicesBecameAvailable -= EventClientServicesBecameAvailable;
                        // Removing the handler before adding it keeps a single copy attached when
                        // the list is filled again. The same pattern is used for every event
                        // below.
                        _IAsi.EventClient.ServicesBecameAvailable += EventClientServicesBecameAvailable;

                        _IAsi.EventClient.ServicesBecameUnavailable -= EventClientServicesBecameUnavailable;
                        _IAsi.EventClient.ServicesBecameUnavailable += EventClientServicesBecameUnavailable;

                        // Connects only when the client reports that a connection is required.
                        if (_IAsi.EventClient.IsConnectRequired)
                        {
                            _IAsi.EventClient.Connect(false);
                        }

                        // Elevator floor lists keep their icons. Every other list first shows its
                        // eligible items as offline until real statuses arrive.
                        if (!(this is ElevatorFloorCollection))
                        {
                            SetDefaultsForOffline();
                        }

                        // If the service is not available yet, subscription waits for
                        // EventClientServicesBecameAvailable, which calls the same method.
                        if (_IAsi != null && _IAsi.EventClient.IsAvailable)
                        {
                            SubscribeInterestForUpdates(_pointsToSubscribe);
                        }
                    }
                }
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                AppContext.One.ExHandler.Handle(e);
            }
        }

        /// <summary>
        /// Refreshes the online flag of every known controller from the ASI before subscribing, so
        /// that later SysComm transactions are compared against the current state. The keys are
        /// copied to a list first so the loop can assign entries without enumerating the dictionary
        /// it changes.
        /// </summary>
        private void SubscribeInterestForUpdates(List<short> pointsToSubscribeTo)
        {
            List<short> controllerIds = _mapControllerToOnlineStatus.Keys.ToList();
            foreach (short controllerId in controllerIds)
            {
                if (!_IAsi.IsPanelOnline(controllerId))
                {
                    _mapControllerToOnlineStatus[controllerId] = false;
                }
                else
                {
                    _mapControllerToOnlineStatus[controllerId] = true;
                }
            }

            SubscribeInterest(pointsToSubscribeTo);
        }

        /// <summary>
        /// Stops monitoring. It sets the flag first so that handlers already queued return early,
        /// then detaches the events and the transaction subscription and drops both references.
        /// Handlers are removed only while the event client reports that it is available.
        /// Exceptions are traced and passed to the global handler.
        /// </summary>
        public override void KillControlListViewUpdate()
        {
            try
            {
                _StopMonitoring = true;

                if (_IAsi != null)
                {
                    if (_IAsi.EventClient.IsAvailable)
                    {
                        _IAsi.EventClient.ServicesBecameAvailable -= EventClientServicesBecameAvailable;
                        _IAsi.EventClient.ServicesBecameUnavailable -= EventClientServicesBecameUnavailable;
                        _IAsi.EventClient.UnsubscribeToTransactionEvents(this);
                    }

                    // With both references cleared, the next GetControlListView stores its list
                    // and fetches the ASI again.
                    _IAsi = null;
                }

                _ControlListView = null;
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                AppContext.One.ExHandler.Handle(e);
            }
        }

        /// <summary>
        /// Finds the smallest and largest index among the subscribed objects, attaches the hardware
        /// status handler and registers the subclass filters. It then asks for statuses over the
        /// whole range between those indexes. Example: subscribed objects at indexes 4, 9 and 6
        /// give startIndex 4, endingIndex 9 and _StatusesRequested 6, so indexes 5, 7 and 8 are
        /// requested too.
        /// </summary>
        private void SubscribeInterest(List<short> pointsToSubscribeTo)
        {
            if (Count > 0)
            {
                // Sentinel values, so the first matching index replaces both bounds.
                short startIndex = short.MaxValue;
                short endingIndex = short.MinValue;

                foreach (AccessBO bo in this)
                {
                    if (pointsToSubscribeTo.Contains(bo.Node_ID))
                    {
                        if (bo.MercuryIndex < startIndex)
                        {
                            // Convert.ToInt16 throws OverflowException if an index falls outside
                            // the short range.
                            startIndex = Convert.ToInt16(bo.MercuryIndex);
                        }

                        if (bo.MercuryIndex > endingIndex)
                        {
                            endingIndex = Convert.ToInt16(bo.MercuryIndex);
                        }
                    }
                }

                _IAsi.EventClient.HardwareStatusEventReceived -= EventClientHardwareStatusEventReceived;
                _IAsi.EventClient.HardwareStatusEventReceived += EventClientHardwareStatusEventReceived;

                _IAsi.EventClient.SubscribeToTransactionEvents(
                    BuildTransactionFilterSpecification(),
                     this);

                _IAsi.EventClient.SubscribeToHardwareStatusEvents(
                    BuildHardwareStatusFilterSpecification());

                _StatusesRequested = Convert.ToInt16(endingIndex - startIndex + 1);
                // Elevator floors are requested with an empty computer name. All other lists pass
                // the computer name of the owning channel.
                if (this is ElevatorFloorCollection)
                {
                    IssueHardwareStatusRequest(startIndex, endingIndex, string.Empty);
                }
                else
                {
                    IssueHardwareStatusRequest(startIndex, endingIndex, RetrieveComputerName());
                }
            }
        }

        /// <summary>
        /// Transactions never change elevator floor items. For other lists the cache and status
        /// text are updated first, and then the icon is set from the transaction. The second step
        /// overwrites any offline icon the first one set, unless the transaction's icon index is
        /// -1.
        /// </summary>
        private void UpdateUi(SCPReplyTransaction transaction)
        {
            if (!(this is ElevatorFloorCollection))
            {
                UpdateCachedStatusInformation(transaction);
                SetIconForTransaction(transaction);
            }
        }

        /// <summary>
        /// Has two paths. If the transaction is not null and either this is an SCPCollection or the
        /// transaction is not a TypeSysComm, it patches or replaces the cached report, redraws from
        /// it and returns. Otherwise a non-SCP list that receives a TypeSysComm only tracks its
        /// controller's online state: trans code 2 marks an online controller offline, and any
        /// other code marks an offline controller online again.
        /// </summary>
        private void UpdateCachedStatusInformation(SCPReplyTransaction transaction)
        {
            if (transaction != null && (this is SCPCollection || !(transaction is TypeSysComm)))
            {
                bool shouldProcess = true;
                MercurySCPTransSrcType transactionSourceType = transaction.SourceType;
                MercurySCPTransType transType = transaction.TransType;
                // Communication transactions are cached under CommunicationStatus; all others use
                // _ReportType.
                StatusReportType reportType = SetCachingReportType(transType);
                StatusCacheKey statusCacheKey = new StatusCacheKey
                {
                    ReportType = reportType,
                    ControllerId = transaction.PanelNumber,
                    DatabaseId = transaction.SourceDatabaseId
                };

                // Gateway, controller and controller-id sources belong to controller-level lists.
                // An SCPCollection processes only those sources, and every other list processes
                // only the rest.
                bool isGateway = transactionSourceType == MercurySCPTransSrcType.Gateway || transactionSourceType == MercurySCPTransSrcType.Controller || transactionSourceType == MercurySCPTransSrcType.ControllerId;
                bool isScpCollection = this is SCPCollection;

                if ((isGateway && isScpCollection) || (!isGateway && !isScpCollection))
                {
                    // If a report is cached, only the field this transaction changes is patched,
                    // and the item is then redrawn from the whole report. If nothing is cached, a
                    // report is either built from the transaction or requested from the panel.
                    if (_statusCacheManager.IsStatusReportCached(statusCacheKey))
                    {
                        switch (transType)
                        {
                            case MercurySCPTransType.AcrDoorPoint:
                                TypeCoSDoor doorPoint = (TypeCoSDoor)transaction;
                                _statusCacheManager.UpdateStatusAcrDoorCos(statusCacheKey, (short)doorPoint.CurrentPointStatus,
                                    (short)doorPoint.CurrentDoorStatus);
                                break;

                            case MercurySCPTransType.AcrMode:
                                _statusCacheManager.UpdateStatusAcrMode(statusCacheKey, transaction.TransCode);
                                break;

                            case MercurySCPTransType.CoS:
                                byte currentStatus = ((TypeCoS)transaction).CurrentStatus;
                                // For change-of-state transactions, the source type picks which
                                // field of the cached report receives the new status byte.
                                switch (transactionSourceType)
                                {
                                    case MercurySCPTransSrcType.AcrRex0:
                                        _statusCacheManager.UpdateStatusAcrRex0(statusCacheKey, (short)currentStatus);
                                        break;

                                    case MercurySCPTransSrcType.AcrRex1:
                                        _statusCacheManager.UpdateStatusAcrRex1(statusCacheKey, (short)currentStatus);
                                        break;

                                    case MercurySCPTransSrcType.IoBoardCabinetTamper:
                                        _statusCacheManager.UpdateStatusIoBoardCabinetTamper(statusCacheKey, (short)currentStatus);
                                        break;

                                    case MercurySCPTransSrcType.AcrTamper:
                                        _statusCacheManager.UpdateStatusAcrTamper(statusCacheKey, (short) currentStatus);
                                        break;

                                    case MercurySCPTransSrcType.AcrAlternateTamper:
                                        _statusCacheManager.UpdateStatusAcrAlternateTamper(statusCacheKey, (short)currentStatus);
                                        break;

                                    case MercurySCPTransSrcType.IoBoardPowerMonitor:
                                        _statusCacheManager.UpdateStatusIoBoardPowerMonitor(statusCacheKey, (short)currentStatus);
                                        break;

                                    case MercurySCPTransSrcType.ControlPoint:
                                        _statusCacheManager.UpdateStatusControlPointCos(statusCacheKey, (short)currentStatus);
                                        break;

                                    case MercurySCPTransSrcType.MonitorPoint:
                                        _statusCacheManager.UpdateStatusMonitorPointCos(statusCacheKey, (short)currentStatus);
                                        break;

                                    case MercurySCPTransSrcType.ControllerId:
                                        // Source number 0 updates the tamper field; any other
                                        // source number updates the power field.
                                        if (transaction.SourceNum == 0)
                                        {
                                            _statusCacheManager.UpdateStatusControllerIdReportTamper(statusCacheKey, (short)currentStatus);
                                        }
                                        else
                                        {
                                            _statusCacheManager.UpdateStatusControllerIdReportPower(statusCacheKey, (short)currentStatus);
                                        }
                                        break;

                                    default:
                                        // Unlisted sources change nothing, so no redraw follows.
                                        shouldProcess = false;
                                        break;
                                }
                                break;

                            case MercurySCPTransType.Communication:
                                if (transactionSourceType == MercurySCPTransSrcType.Controller)
                                {
                                    // Only a TypeSysComm with trans code 2 or 3 updates the
                                    // communication entry. Other codes leave the cache and the UI
                                    // alone.
                                    if (transaction is TypeSysComm && (transaction.TransCode == 2 || transaction.TransCode == 3))
                                    {
                                        TypeSysComm comm = (TypeSysComm)transaction;
                                        _statusCacheManager.UpdateStatusControllerCommunication(statusCacheKey, comm);
                                    }
                                    else
                                    {
                                        shouldProcess = false;
                                    }
                                }
                                else
                                {
                                    shouldProcess = false;
                                }
                                break;

                            case MercurySCPTransType.IoBoardCommunications:
                                TypeSIOComm ioComm = (TypeSIOComm)transaction;
                                _statusCacheManager.UpdateStatusIoBoardCommunication(
                                    statusCacheKey, ioComm, transaction.TransCode);
                                break;

                            case MercurySCPTransType.MonitorPointGroup:
                                short maskCount = ((TypeMonitorPointGroup)transaction).MaskCount;
                                _statusCacheManager.UpdateStatusMpgArmed(statusCacheKey, maskCount);
                                break;

                            default:
                                shouldProcess = false;
                                break;
                        }

                        // The redraw passes fromTransaction true, so the status text changes but
                        // the icon changes only if the report reads offline. SetIconForTransaction
                        // sets the icon afterwards.
                        if (shouldProcess)
                        {
                            HandleHardwareStatusReceipt(
                                _statusCacheManager.GetStatusReportFromCache(reportType, transaction.PanelNumber,
                                    transaction.SourceDatabaseId),
                                transaction.PanelNumber,
                                fromTransaction: true);
                        }
                    }
                    else
                    {
                        // is it a communication status message from a controller?
                        if ((transactionSourceType == MercurySCPTransSrcType.Controller) &&
                            (transType == MercurySCPTransType.Communication))
                        {
                            // if non -comm status and the channel is in status "green" - just ignore this event
                            if ((transaction is TypeSysComm) && (transaction.TransCode == 2 || transaction.TransCode == 3))
                            {
                                // Builds a new comm status report from the transaction, caches it
                                // and redraws. The next communication transaction for this
                                // controller then finds it cached and takes the patch path.
                                TypeSysComm comm = (TypeSysComm)transaction;
                                SCPReplyCommStatus commStatus = new SCPReplyCommStatus();
                                commStatus.ErrorCode = (MercurySCPCommErr)comm.ErrorCode;
                                commStatus.PreviousPrimaryComm = comm.PreviousPrimaryComm;
                                commStatus.PreviousAlternateComm = comm.PreviousAlternateComm;
                                commStatus.CurrentPrimaryComm = comm.CurrentPrimaryComm;
                                commStatus.CurrentAlternateComm = comm.CurrentAlternateComm;
                                commStatus.StatusObject = new DatabaseIdStatus(transaction.SourceDatabaseId, transaction.SourceNum, string.Empty, 0);
                                _statusCacheManager.ReplaceCachedStatusReport(commStatus, reportType, transaction.PanelNumber, transaction.SourceDatabaseId);
                                HandleHardwareStatusReceipt(commStatus, transaction.PanelNumber, true);
                            }
                        }
                        else
                        {
                            // Any other uncached transaction requests the status of just its
                            // source number, as a range of one.
                            IssueHardwareStatusRequest(((short)transaction.SourceNum), ((short)transaction.SourceNum), RetrieveComputerName());
                        }
                    }

                    // Determine if we need to issue any other requests.
                    if (transactionSourceType == MercurySCPTransSrcType.Controller &&
                        transType == MercurySCPTransType.Communication &&
                        transaction is TypeSysComm &&
                         (transaction.TransCode == 2 || transaction.TransCode == 3))
                    {
                        // By this point either branch above has left a comm status report under
                        // statusCacheKey: it was already cached, or it was just replaced. That is
                        // what the cast relies on.
                        SCPReplyCommStatus commStatusFromCache = (SCPReplyCommStatus)_statusCacheManager.
                            GetStatusReportFromCache(statusCacheKey);

                        // If only current transitions occurred? Additional status request is needed to
                        // determine current controllers' status
                        if (commStatusFromCache.PreviousPrimaryComm == 0 &&
                            commStatusFromCache.PreviousAlternateComm == 0 &&
                            (commStatusFromCache.CurrentPrimaryComm == 1 || commStatusFromCache.CurrentAlternateComm == 1))
                        {
                            // Redraws from the controller's cached device report if there is one;
                            // otherwise requests that controller's status.
                            StatusCacheKey controllerCacheKey = new StatusCacheKey
                            {
                                ReportType = StatusReportType.Device,
                                ControllerId = transaction.PanelNumber,
                                DatabaseId = transaction.SourceDatabaseId
                            };

                            if (_statusCacheManager.IsStatusReportCached(controllerCacheKey))
                            {
                                HandleHardwareStatusReceipt(
                                    _statusCacheManager.GetStatusReportFromCache(controllerCacheKey),
                                    transaction.PanelNumber,
                                    fromTransaction: true);
                            }
                            else
                            {
                                IssueHardwareStatusRequest(((short)transaction.SourceNum), ((short)transaction.SourceNum), RetrieveComputerName());
                            }
                        }
                    }
                }

                // Returning here means the online tracking below runs only for transactions that
                // the first path rejected.
                return;
            }

            // Reached only with a null transaction, which does nothing, or with a TypeSysComm in a
            // non-SCP list; the second case is why the cast below holds.
            SCPCollection scpCollection = this as SCPCollection;
            if (scpCollection == null && transaction != null)
            {
                TypeSysComm transactionMessage = (TypeSysComm)transaction;
                if (transactionMessage.TransCode == 2)
                {
                    short controllerId = short.MinValue;
                    // A match requires the controller to be in the map and marked online. An
                    // unknown controller, or one already offline, leaves everything unchanged.
                    foreach (KeyValuePair<short, bool> controllerPair in _mapControllerToOnlineStatus.Where(controllerPair => controllerPair.Value && controllerPair.Key == transactionMessage.PanelNumber))
                    {
                        controllerId = controllerPair.Key;
                        break;
                    }

                    if (controllerId != short.MinValue)
                    {
                        _mapControllerToOnlineStatus[controllerId] = false;

                        // The subclass supplies offline reports for that controller, and each one
                        // is redrawn. The base version returns none.
                        List<SCPReplyStatusReportBase> reports = UpdateCacheForOfflineController(transactionMessage.PanelNumber);
                        reports.ForEach(report =>
                        {
                            HandleHardwareStatusReceipt(report, transactionMessage.PanelNumber, true);
                        });
                    }
                }
                else
                {
                    short controllerId = short.MinValue;
                    foreach (KeyValuePair<short, bool> controllerPair in _mapControllerToOnlineStatus.Where(controllerPair => !controllerPair.Value && controllerPair.Key == transactionMessage.PanelNumber))
                    {
                        controllerId = controllerPair.Key;
                        break;
                    }

                    if (controllerId != short.MinValue)
                    {
                        _mapControllerToOnlineStatus[controllerId] = true;
                        // When a controller comes back online, the subscriptions are renewed and
                        // the full status range is requested again.
                        SubscribeInterest(_pointsToSubscribe);
                    }
                }
            }
        }

        /// <summary>
        /// Maps a transaction type to the cache type: Communication goes to CommunicationStatus,
        /// and everything else to _ReportType.
        /// </summary>
        private StatusReportType SetCachingReportType(MercurySCPTransType transType)
        {
            StatusReportType reportType = _ReportType;
            if (transType == MercurySCPTransType.Communication)
            {
                reportType = StatusReportType.CommunicationStatus;
            }

            return reportType;
        }

        /// <summary>
        /// Maps a report to the cache type by its class: comm status reports to
        /// CommunicationStatus, time zone reports to TimeZone, and all others to _ReportType.
        /// </summary>
        private StatusReportType SetCachingReportType(SCPReplyStatusReportBase statusReport)
        {
            StatusReportType reportType = _ReportType;
            if (statusReport is SCPReplyCommStatus)
            {
                reportType = StatusReportType.CommunicationStatus;
            }
            else if (statusReport is SCPReplySrTimezone)
            {
                reportType = StatusReportType.TimeZone;
            }

            return reportType;
        }

        /// <summary>
        /// Routes a report by its shape. Asset reports carry a list of statuses, one per object;
        /// other reports carry a single StatusObject.
        /// </summary>
        private void HandleHardwareStatusReceipt(SCPReplyStatusReportBase statusReport, short controllerId, bool fromTransaction)
        {
            StatusReportType reportType = SetCachingReportType(statusReport);

            if (statusReport is SCPReplyAssetSrBase)
            {
                HandleMultipleStyleStatusReports((SCPReplyAssetSrBase)statusReport, reportType, controllerId, fromTransaction);
            }
            else
            {
                HandleSingleStyleStatusReports(statusReport, reportType, controllerId, fromTransaction);
            }
        }

        /// <summary>
        /// Updates the one list item whose node id matches the report's database id, then stops.
        /// For a status event (fromTransaction false) the icon comes from the report; for a
        /// transaction only an offline reading changes it. The report is then cached under that
        /// item's id, replacing any earlier entry; if no item matches, nothing is cached.
        /// </summary>
        private void HandleSingleStyleStatusReports(SCPReplyStatusReportBase statusReport, StatusReportType reportType,
            short controllerId, bool fromTransaction)
        {
            DatabaseIdStatus status = statusReport.StatusObject;
            foreach (ListViewItem item in _ControlListView.Items)
            {
                LinkNode link = (LinkNode)item.Tag;
                if (status.DatabaseId == link.Id)
                {
                    if (!fromTransaction)
                    {
                        item.ImageIndex = status.StatusIcon;
                        Rectangle rectangle = item.Bounds;
                        _ControlListView.Invalidate(rectangle);
                    }

                    bool offline = UpdateStatusText(item, link.Id, statusReport);
                    if (offline)
                    {
                        // An offline reading overrides the report's icon whether or not the update
                        // came from a transaction.
                        item.ImageIndex = ReadOfflineStatusIconIndex();
                        Rectangle rectangle = item.Bounds;
                        _ControlListView.Invalidate(rectangle);
                    }
                    else if (!fromTransaction)
                    {
                        item.ImageIndex = status.StatusIcon;
                        Rectangle rectangle = item.Bounds;
                        _ControlListView.Invalidate(rectangle);
                    }

                    if (CorrectImageIndexDelegate != null)
                    {
                        CorrectImageIndexDelegate.Invoke(item);
                    }

                    // Caching after the redraw keeps this report as the one the next transaction
                    // for the item will patch.
                    _statusCacheManager.ReplaceCachedStatusReport(statusReport, reportType, controllerId, link.Id);
                    break;
                }
            }
        }

        /// <summary>
        /// Does nothing when the report has no status list. Elevator floor lists compare the first
        /// status against each floor's override time zone. Other lists match each item to the entry
        /// with its database id, set text and icon as in the single-report case, and cache the
        /// whole asset report under every matched id.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        private void HandleMultipleStyleStatusReports(SCPReplyAssetSrBase assetStatusReport, StatusReportType reportType,
            short controllerId, bool fromTransaction)
        {
            if (assetStatusReport.StatusReturnList != null)
            {
                if (this is ElevatorFloorCollection)
                {
                    foreach (ListViewItem item in _ControlListView.Items)
                    {
                        LinkNode link = (LinkNode)item.Tag;

                        ElevatorFloor.OverrideTimezoneInfo overrideInfo = ElevatorFloor.GetOverrideTimezone(link.Id);

                        // Only the first entry of the list is compared, so one report updates
                        // every floor whose override time zone is that entry.
                        DatabaseIdStatus status = assetStatusReport.StatusReturnList.FirstOrDefault();
                        if (status != null && overrideInfo.OverRideTimeZone_ID == status.DatabaseId)
                        {
                            DatabaseIdStatus currentOverrideStatus = assetStatusReport.StatusReturnList.FirstOrDefault();
                            // A status of 3 selects image 189 and anything else selects 190. The
                            // status column then shows On for 189 and Off otherwise.
                            item.ImageIndex = (currentOverrideStatus != null && currentOverrideStatus.Status == 3) ? 189 : 190;

                            if (item.SubItems.ContainsKey(_status1ColumnName))
                            {
                                item.SubItems[_status1ColumnName].Text = item.ImageIndex == 189
                                    ? ResUI.AccessMonitoringCollection_On : ResUI.AccessMonitoringCollection_Off;
                            }
                        }

                        // Every floor item is invalidated, whether or not it matched.
                        _ControlListView.Invalidate(item.Bounds);
                    }
                }
                else
                {
                    foreach (ListViewItem item in _ControlListView.Items)
                    {
                        LinkNode link = (LinkNode)item.Tag;

                        DatabaseIdStatus status = assetStatusReport.StatusReturnList.FirstOrDefault(statusCurrent => statusCurrent.DatabaseId == link.Id);
                        if (status != null)
                        {
                            bool offline = UpdateStatusText(item, link.Id, assetStatusReport);
                            if (offline)
                            {
                                item.ImageIndex = ReadOfflineStatusIconIndex();
                                _ControlListView.Invalidate(item.Bounds);
                            }
                            else if (!fromTransaction)
                            {
                                item.ImageIndex = status.StatusIcon;
                                _ControlListView.Invalidate(item.Bounds);
                            }

                            if (CorrectImageIndexDelegate != null)
                            {
                                CorrectImageIndexDelegate.Invoke(item);
                            }

                            _statusCacheManager.ReplaceCachedStatusReport(assetStatusReport, reportType, controllerId, link.Id);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Applies the icon index carried by a transaction to the item with the transaction's
        /// source database id. It uses the same list/source filter as the cache update, and also
        /// skips time schedule sources for non-SCP lists. An icon index of -1 leaves the item
        /// untouched. Exceptions are traced, shown in a message box and passed to the global
        /// handler.
        /// </summary>
        private void SetIconForTransaction(SCPReplyTransaction transaction)
        {
            try
            {
                if (transaction != null && (this is SCPCollection || !(transaction is TypeSysComm)))
                {
                    MercurySCPTransSrcType transactionSourceType = transaction.SourceType;

                    bool isGateway = transactionSourceType == MercurySCPTransSrcType.Gateway ||
                                     transactionSourceType == MercurySCPTransSrcType.Controller ||
                                     transactionSourceType == MercurySCPTransSrcType.ControllerId;
                    bool isScpCollection = this is SCPCollection;

                    if ((isGateway && isScpCollection) || (!isGateway && !isScpCollection &&
                            transactionSourceType != MercurySCPTransSrcType.TimeSchedule))
                    {
                        int id = transaction.SourceDatabaseId;
                        int updatedIcon = transaction.IconIndex;

                        if (updatedIcon != -1)
                        {
                            foreach (ListViewItem item in _ControlListView.Items)
                            {
                                LinkNode link = (LinkNode)item.Tag;
                                if (link.Id == id)
                                {
                                    // For controller items, the polling-disabled icon replaces the
                                    // transaction's icon in two cases. One is a controller
                                    // transaction with code 7 and type value 190. The other is the
                                    // ASM client reporting that the panel is not attached for this
                                    // channel's computer.
                                    if (link.NamespaceId == NameSpaceIdEnum.SCP)
                                    {
                                        if (transaction.TransCode == 7 && ((int)transaction.TransType == 190) && (transaction.SourceType == MercurySCPTransSrcType.Controller) ||
                                            _IAsi.ASMClient.IsPanelAttached(link.Id,
                                                RetrieveComputerName()) == AttachStatus.AttachNo)
                                        {
                                            updatedIcon = iconIndexForPollingDisabled;
                                        }
                                    }

                                    item.ImageIndex = updatedIcon;

                                    if (CorrectImageIndexDelegate != null)
                                    {
                                        CorrectImageIndexDelegate.Invoke(item);
                                    }

                                    Rectangle rectangle = item.Bounds;
                                    rectangle.Height = rectangle.Height;
                                    // Must run after the icon is set, because it rewrites the
                                    // status columns only when the icon is the polling-disabled
                                    // one.
                                    SetPollingDisabledStatus(item);
                                    _ControlListView.Invalidate(rectangle);
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                MessageBox.Show(Constant.LabelDescription + e.Message,
                                Constant.LabelSource + e.Source,
                                MessageBoxButtons.OK, MessageBoxIcon.Hand);
                AppContext.One.ExHandler.Handle(e);
            }
        }

        /// <summary>
        /// Status 1 reads polling disabled when the item shows that icon, and offline otherwise;
        /// status 2 is cleared. Subclasses may override it to fill other defaults.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        protected virtual void SetDefaultStatus(ListViewItem item)
        {
            string status1 = (item.ImageIndex == iconIndexForPollingDisabled)
                ? ResUI.Polling_Manually_Disabled
                : TelmeVan.Access.Common.ResUI.StatusOffline;
            string status2 = string.Empty;

            if (item.SubItems.ContainsKey(_status1ColumnName))
            {
                item.SubItems[_status1ColumnName].Text = status1;
            }

            if (item.SubItems.ContainsKey(_status2ColumnName))
            {
                item.SubItems[_status2ColumnName].Text = status2;
            }
        }

        /// <summary>
        /// Does nothing unless the item shows the polling-disabled icon. Otherwise it sets the
        /// polling-disabled text and clears status 2.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        private void SetPollingDisabledStatus(ListViewItem item)
        {
            if (item.ImageIndex != iconIndexForPollingDisabled)
            {
                return;
            }

            if (item.SubItems.ContainsKey(_status1ColumnName))
            {
                item.SubItems[_status1ColumnName].Text = ResUI.Polling_Manually_Disabled;
            }

            if (item.SubItems.ContainsKey(_status2ColumnName))
            {
                item.SubItems[_status2ColumnName].Text = string.Empty;
            }
        }

        /// <summary>
        /// Marks items offline and fills in their default status text, re-invoking itself on the UI
        /// thread when called from another thread. Exceptions are traced and passed to the global
        /// handler.
        /// </summary>
        private void SetDefaultsForOffline()
        {
            try
            {
                if (_ControlListView.InvokeRequired)
                {
                    VoidVoidSignatureHandler delegateMethod = SetDefaultsForOffline;
                    _ControlListView.Invoke(delegateMethod);
                }
                else
                {
                    // loop each item and find the defaults
                    foreach (ListViewItem item in _ControlListView.Items.Cast<ListViewItem>().Where(s => (!(s.Tag is LinkNode)) ||
                                                  ((LinkNode)s.Tag).AccessObjectLink == null ||
                                                  ((!(((LinkNode)s.Tag).AccessObjectLink is SCP)) ||
                                                   ((SCP)((LinkNode)s.Tag).AccessObjectLink).SCPType != 128) &&
                                                  ((!(((LinkNode)s.Tag).AccessObjectLink is SIO)) ||
                                                   ((SIO)((LinkNode)s.Tag).AccessObjectLink).SIOType_ID != 32201)))
                    {
                        // The filter above skips items whose linked SCP has SCPType 128 or whose
                        // linked SIO has SIOType_ID 32201. Items with no LinkNode tag or no linked
                        // object are kept.
                        item.ImageIndex = ReadOfflineStatusIconIndex();

                        if (CorrectImageIndexDelegate != null)
                        {
                            CorrectImageIndexDelegate.Invoke(item);
                        }

                        SCP scp = ((LinkNode)item.Tag).AccessObjectLink as SCP;
                        // An SCP whose fresh read by SCP_ID is not polling gets the
                        // polling-disabled icon instead, and SetDefaultStatus turns that into
                        // matching text. The delegate above ran before this change, so it never
                        // sees this icon.
                        if (scp != null && scp.SCPType != 128 && !TelmeVan.Premisys.SCP.Read(scp.SCP_ID).IsPolling)
                        {
                            item.ImageIndex = iconIndexForPollingDisabled;
                        }

                        SetDefaultStatus(item);
                        _ControlListView.Invalidate(item.Bounds);
                    }
                }
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                AppContext.One.ExHandler.Handle(e);
            }
        }

        /// <summary>
        /// Looks the offline icon up through the stored procedure, passing _ReportType and
        /// STATUS_SERVICE_OFFLINE and reading the icon id from the output parameter. Later calls
        /// return the cached value, so the _ReportType in effect at the first call decides the icon
        /// for this instance.
        /// </summary>
        private int ReadOfflineStatusIconIndex()
        {
            if (_offlineStatusIcon == int.MinValue)
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    conn.Open();

                    SqlCommand cmd = new SqlCommand("ID_StatusIconRead_4xx", conn);
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;

                    SqlParameter reportTypeParam = new SqlParameter("@StatusReportType_ID", System.Data.SqlDbType.SmallInt);
                    reportTypeParam.SetShort(Convert.ToInt16(_ReportType));
                    cmd.Parameters.Add(reportTypeParam);

                    SqlParameter codeParam = new SqlParameter("@CodeDeterminedStatus", System.Data.SqlDbType.SmallInt);
                    codeParam.SetShort(STATUS_SERVICE_OFFLINE);
                    cmd.Parameters.Add(codeParam);

                    SqlParameter iconParam = new SqlParameter("@StatusIconId", System.Data.SqlDbType.SmallInt);
                    iconParam.Direction = System.Data.ParameterDirection.Output;
                    cmd.Parameters.Add(iconParam);

                    cmd.ExecuteNonQuery();

                    _offlineStatusIcon = iconParam.Value.GetShort();
                }
            }

            return _offlineStatusIcon;
        }

        /// <summary>
        /// Walks three levels up the link tree, creates that node's access object if it is missing,
        /// and returns its computer name trimmed. The cast requires the ancestor to be a Channel.
        /// </summary>
        protected virtual string RetrieveComputerName()
        {
            LinkNode link = Link.Parent.Parent.Parent;
            if (link.AccessObjectLink == null)
            {
                link.AccessObjectLink = LinkNodeManager.CreateAccessObject(link);
            }

            Channel channel = (Channel)link.AccessObjectLink;
            return channel.ComputerName.Trim();
        }

        /// <summary>
        /// Writes both status columns for one item and returns true when status 1 equals the
        /// offline resource text. Asset reports use the statuses of the entry matching nodeId; if
        /// no entry matches, both columns are written empty. Other reports use their own
        /// StatusObject.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        protected virtual bool UpdateStatusText(ListViewItem item, short nodeId, SCPReplyStatusReportBase statusReport)
        {
            string status1 = string.Empty;
            string status2 = string.Empty;

            SCPReplyAssetSrBase assetStatusReport = statusReport as SCPReplyAssetSrBase;
            if (assetStatusReport != null)
            {
                SCPReplyAssetSrBase assetReport = assetStatusReport;
                foreach (DatabaseIdStatus current in assetReport.StatusReturnList)
                {
                    if (current.DatabaseId == nodeId)
                    {
                        assetStatusReport.RetrieveStatuses(current, out status1, out status2);
                        if (item.SubItems.ContainsKey(_status1ColumnName))
                        {
                            item.SubItems[_status1ColumnName].Text = status1;
                        }

                        if (item.SubItems.ContainsKey(_status2ColumnName))
                        {
                            item.SubItems[_status2ColumnName].Text = status2;
                        }

                        break;
                    }
                }
            }
            else
            {
                statusReport.RetrieveStatuses(statusReport.StatusObject, out status1, out status2);
            }

            if (item.SubItems.ContainsKey(_status1ColumnName))
            {
                item.SubItems[_status1ColumnName].Text = status1;
            }

            // For reader reports, status 2 is replaced by lock-specific text when the reader's SIO
            // type is AADirectLock (reader statuses 0 to 6) or SHIPortalLock (reader status 2
            // only). Other values keep the text from RetrieveStatuses.
            SCPReplySrAcr acrStatusReport = statusReport as SCPReplySrAcr;
            if (acrStatusReport != null && _acrToSioTypeDict != null &&
                _acrToSioTypeDict.Any() && _acrToSioTypeDict.ContainsKey(nodeId))
            {
                //gets the sio type and assign to the variable

                SIOType selectedSIOType = SIOType.Invalid;

                // A null SIO type leaves SIOType.Invalid, which matches neither lock branch.
                if (_acrToSioTypeDict[nodeId].HasValue)
                {
                    selectedSIOType = (SIOType)_acrToSioTypeDict[nodeId].Value;
                }

                //checks if sio type is AADirectLock or SHIPortalLock to get the relevant status
                if (selectedSIOType == SIOType.AADirectLock)
                {
                    switch (acrStatusReport.ReaderStatus)
                    {
                        case 0:
                            status2 = ResUI.Inactive___Secure;
                            break;

                        case 1:
                            status2 = ResUI.Reader_Tamper_active;
                            break;

                        case 2:
                            status2 = ResUI.Low_battery;
                            break;

                        case 3:
                            status2 = ResUI.Lock_offline_with_communication_hub;
                            break;

                        case 4:
                            status2 = ResUI.Radio_Disturbance;
                            break;

                        case 5:
                            status2 = ResUI.Jammed;
                            break;

                        case 6:
                            status2 = ResUI.Unknown_fault_condition___Lock_not_paired_with_hub;
                            break;
                    }
                }
                else if (selectedSIOType == SIOType.SHIPortalLock)
                {
                    short readerStatus = acrStatusReport.ReaderStatus;
                    if (readerStatus == 2)
                    {
                        status2 = ResUI.AccessMonitoringCollection_LOW_BATTERY;
                    }
                }
            }

            if (item.SubItems.ContainsKey(_status2ColumnName))
            {
                item.SubItems[_status2ColumnName].Text = status2;
            }

            // The check is a string comparison, so it is true only when RetrieveStatuses produced
            // exactly the ResUI.Offline text.
            bool offline = status1 == ResUI.Offline;
            return offline;
        }

        /// <summary>
        /// Returns an empty list, so nothing is redrawn when a controller goes offline unless a
        /// subclass overrides this.
        /// </summary>
        protected virtual List<SCPReplyStatusReportBase> UpdateCacheForOfflineController(short controllerId)
        {
            return new List<SCPReplyStatusReportBase>();
        }

        /// <summary>
        /// Supplies the transaction filter that is registered together with this consumer.
        /// </summary>
        protected abstract AccessTransactionSubscriptionFilterSpec BuildTransactionFilterSpecification();

        /// <summary>
        /// Supplies the filter for hardware status events.
        /// </summary>
        protected abstract AccessHardwareStatusFilterSpec BuildHardwareStatusFilterSpecification();

        /// <summary>
        /// Asks for the statuses of indexes firstIndex through lastIndex. Elevator floor lists pass
        /// an empty computer name.
        /// </summary>
        protected abstract void IssueHardwareStatusRequest(short firstIndex, short lastIndex, string computerName);

        /// <summary>
        /// When the event service comes back, renews the subscriptions and requests statuses again,
        /// after marshalling to the UI thread. Ignored once monitoring has stopped.
        /// </summary>
        private void EventClientServicesBecameAvailable(object sender, EventArgs e)
        {
            if (!_StopMonitoring)
            {
                if (_ControlListView.InvokeRequired)
                {
                    EventHandler delegateMethod = EventClientServicesBecameAvailable;
                    _ControlListView.Invoke(delegateMethod, new object[] { sender, e });
                    return;
                }

                SubscribeInterestForUpdates(_pointsToSubscribe);
            }
        }

        /// <summary>
        /// When the service drops, marks items offline again, except in elevator floor lists.
        /// Ignored once monitoring has stopped.
        /// </summary>
        private void EventClientServicesBecameUnavailable(object sender, EventArgs e)
        {
            if (!_StopMonitoring)
            {
                if (_ControlListView.InvokeRequired)
                {
                    EventHandler delegateMethod = EventClientServicesBecameUnavailable;
                    _ControlListView.Invoke(delegateMethod, new object[] { sender, e });
                    return;
                }

                if (!(this is ElevatorFloorCollection))
                {
                    SetDefaultsForOffline();
                }
            }
        }

        /// <summary>
        /// Called by the event client for each filtered transaction. It re-invokes itself on the UI
        /// thread and then updates the cache and the icon. Errors are shown in a message box as
        /// well as traced and handled.
        /// </summary>
        public void HandleTransaction(SCPReplyTransaction transaction)
        {
            try
            {
                if (!_StopMonitoring)
                {
                    if (_ControlListView.InvokeRequired)
                    {
                        VoidTransactionSignatureHandler delegateMethod = HandleTransaction;
                        _ControlListView.Invoke(delegateMethod, new object[] { transaction });
                    }
                    else if (_ControlListView != null)
                    {
                        UpdateUi(transaction);
                    }
                }
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                MessageBox.Show(Constant.LabelDescription + e.Message,
                                Constant.LabelSource + e.Source,
                                MessageBoxButtons.OK, MessageBoxIcon.Hand);
                AppContext.One.ExHandler.Handle(e);
            }
        }

        /// <summary>
        /// Handler for status events. After marshalling, replies of a type the subclass accepts are
        /// redrawn with fromTransaction false, so the icon comes from the report. The reply data is
        /// cast to SCPReplyStatusReportBase and the panel number to short.
        /// </summary>
        private void EventClientHardwareStatusEventReceived(object sender,
            AccessHardwareStatusEventArgs args, AccessHardwareStatusEvent statusEvent)
        {
            if (!_StopMonitoring)
            {
                if (_ControlListView.InvokeRequired)
                {
                    AccessHardwareStatusEventHandler delegateMethod = EventClientHardwareStatusEventReceived;
                    _ControlListView.Invoke(delegateMethod, new object[] { sender, args, statusEvent });
                    return;
                }

                if (ValidReportType(statusEvent.ReplyType))
                {
                    HandleHardwareStatusReceipt((SCPReplyStatusReportBase)statusEvent.Reply.ReplyData, (short)statusEvent.Reply.PanelNumber, false);
                }
            }
        }

        /// <summary>
        /// Decides which reply types reach HandleHardwareStatusReceipt.
        /// </summary>
        protected abstract bool ValidReportType(MercurySCPReplyType replyType);
    }
}
