/*
 * Tracks the live state of one cabinet and turns it into a tree icon ID and a tooltip. The state
 * covers the front and back doors, electrical and mechanical locks, side and top panels, "left
 * open" security risks, and whether its SCP and SIO boards are online. The constructor reads the
 * cabinet, loads the stored security-risk flags from the system database and builds the
 * SIO-to-monitor-point map with every SIO marked offline. Callers then feed it controller
 * transactions through UpdateWithTrans and status reports through UpdateStateUsingStatusReport;
 * both return true when the icon should be redrawn. After that, GetStateIconId and GetToolTipText
 * read the shared flag fields. Any change to a security-risk flag is written back to the database
 * at once, and GetMonitorPointNamespacePairs lists the namespace/source ID pairs of every node
 * whose transactions this helper can handle.
 */
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Services;
using TelmeVan.Access.Eventing.Transactions;
using TelmeVan.AccessUI.Objects;
using TelmeVan.Premisys;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Linq;
using Cabinet = TelmeVan.AccessUI.Objects.Cabinet;

namespace TelmeVan.AccessUI.Utilities
{
    /// <summary>
    /// One instance per cabinet. All flags start false, so before any transaction or report arrives
    /// a cabinet with SIOs shows the offline icon because _scpOnline is false. A cabinet without
    /// SIOs shows the default icon.
    /// </summary>
    internal class CabinetIconHelper
    {
        /// <summary>
        /// Returns the internal list itself, not a copy, so callers see later additions and
        /// removals, and any change a caller makes alters this helper's state.
        /// </summary>
        public List<TelmeVan.Access.Common.ReplyClasses.SCPReplyTransaction> AlarmTransactions
        {
            get { return _alarmTransactions; }
        }

        /// <summary>
        /// The cabinet given to the constructor, on which Read() has already been called.
        /// </summary>
        public Cabinet LinkedCabinet
        {
            get { return _cabinet; }
        }

        public List<string> AlarmStrings
        {
            get { return _alarmStrings; }
        }

        #region Const Fields

        /// <summary>
        /// Returned by GetStateIconId when no SIO with monitor points is tracked, ahead of every
        /// other check.
        /// </summary>
        private const int DefaultTreeIconId = 195;

        /// <summary>
        /// Icon IDs returned by GetStateIconId. The order of checks in that method decides which
        /// one wins when several conditions hold; the numeric values do not.
        /// </summary>
        private const int DoorSecureIconId = 500;
        private const int DoorOpenedIconId = 501;
        private const int DoorForcedIconId = 502;
        private const int ElecUnlockedDoorClosedIconId = 503;
        private const int ElecUnlockedDoorOpenIconId = 507;
        private const int MechUnlockedDoorClosedIconId = 505;
        private const int MechUnlockedDoorOpenIconId = 506;
        private const int KeyUsedIconId = 504;
        private const int PanelRemovedDoorClosedIconId = 508;
        private const int PanelRemovedDoorOpenIconId = 509;
        private const int SecurityRiskIconId = 524;
        private const int OfflineIconId = 525;

        /// <summary>
        /// Namespace IDs that tag each source ID in GetMonitorPointNamespacePairs: monitor-point
        /// inputs, the cabinet's security-risk node, the SCP and each SIO.
        /// </summary>
        private const short MonitorPointNamespaceId = 27;
        private const short SecurityRiskNamespaceId = 152;
        private const short ScpNamespaceId = 5;
        private const short SioNamespaceId = 7;

        /// <summary>
        /// Values of DatabaseIdStatus.Status tested by the Check*Status methods. A status matching
        /// none of them leaves the door, lock and latch flags unchanged, but the entry still counts
        /// as an update. Panels are the exception: any value other than fail means the panel is in
        /// place.
        /// </summary>
        private const int StatusFailStateCode = 1;
        private const int StatusAlarmStateCode = 17;
        private const int StatusNormalStateCode = 16;
        private const int StatusUnknownCode = 0;
        /// <summary>
        /// StatusIcon value in a status report that means the node is offline. Any other icon on an
        /// SIO's tracked monitor point marks that SIO and the SCP online.
        /// </summary>
        private const int NodeOfflineStatusIcon = 45;
        /// <summary>
        /// TransCode on a monitor-point transaction that does not count as proof that the SIO is
        /// online in UpdateBoardOnlineStateWithTransaction.
        /// </summary>
        private const int SioOfflineTransCode = 2;

        #endregion

        #region State Fields

        /// <summary>
        /// Its node IDs decide which transactions and report entries belong to this helper. A node
        /// ID of -1 marks an input the cabinet does not have.
        /// </summary>
        private Cabinet _cabinet;

        /// <summary>
        /// The door-open flags are set when the DPI opens while that side is unlocked electrically
        /// or by latch without a key. In every other case the forced flags are set instead.
        /// </summary>
        private bool _doorOpenFront;
        private bool _doorOpenBack;
        private bool _doorForcedFront;
        private bool _doorForcedBack;
        private bool _elecUnlockedFront;
        private bool _elecUnlockedBack;
        private bool _mechLatchOpenFront;
        private bool _mechLatchOpenBack;
        private bool _keyUsedFront;
        private bool _keyUsedBack;
        /// <summary>
        /// Set by panel transactions and by status reports. If any of the three is true,
        /// GetStateIconId returns a panel-removed icon.
        /// </summary>
        private bool _panelRemovedTop;
        private bool _panelRemovedRight;
        private bool _panelRemovedLeft;
        /// <summary>
        /// Loaded from the database at construction and set by security-risk transactions. A door
        /// flag clears when that door closes and a swing-handle flag clears when the latch returns
        /// to normal. Whenever they change they are written back by UpdateSecurityRiskState.
        /// </summary>
        private bool _secuirtyRiskFrontSwinghandle;
        private bool _secuirtyRiskBackSwinghandle;
        private bool _secuirtyRiskFrontDoor;
        private bool _secuirtyRiskBackDoor;
        private List<string> _alarmStrings = new List<string>();
        /// <summary>
        /// False until an SIO transaction, an SIO monitor-point transaction or a status report
        /// shows activity. An SCP transaction can set it either way.
        /// </summary>
        private bool _scpOnline;
        /// <summary>
        /// Maps each SIO ID to one monitor-point database ID on that SIO. That point's transactions
        /// and report entries serve as evidence that the SIO is online. Its keys define which SIOs
        /// are tracked.
        /// </summary>
        private ConcurrentDictionary<short, short> _monitorPointsOnSios = new ConcurrentDictionary<short, short>();
        /// <summary>
        /// Online flag per tracked SIO, with the same keys as _monitorPointsOnSios. If any value is
        /// false, both the icon and the tooltip show offline; an empty dictionary means the default
        /// icon.
        /// </summary>
        private ConcurrentDictionary<short, bool> _onlineSios = new ConcurrentDictionary<short, bool>();
        /// <summary>
        /// Alarm transactions still in effect: monitor-point alarms until their source returns to
        /// normal, and security-risk transactions until the matching flag clears.
        /// </summary>
        private List<TelmeVan.Access.Common.ReplyClasses.SCPReplyTransaction> _alarmTransactions = new List<TelmeVan.Access.Common.ReplyClasses.SCPReplyTransaction>();

        //lock monitor point
        private const int MonitorPointNormalStateCode = 3;
        /// <summary>
        /// Compared with InitialTransCode in UpdateTransactionList. The alarm code appends the
        /// transaction; the normal code removes the earliest stored entry from the same source.
        /// </summary>
        private const int MonitorPointAlarmStateCode = 4;
        #endregion

        #region Constructor
        /// <summary>
        /// The order matters: the cabinet is read first, then its stored security-risk flags are
        /// loaded, then the SIO map is built from the cabinet's own lookup. Database errors in
        /// ReadSecurityRiskState are not caught, so they propagate out of the constructor.
        /// </summary>
        public CabinetIconHelper(Cabinet cabinet)
        {
            _cabinet = cabinet;
            _cabinet.Read();

            ReadSecurityRiskState();
            GetSioStatusInfo();
        }

        /// <summary>
        /// Same sequence as the other constructor, but the SIO map comes from the supplied
        /// SioIdNodeId list through the list-taking GetMonitorPointSioDictionary overload.
        /// </summary>
        public CabinetIconHelper(Cabinet cabinet, List<Cabinet.SioIdNodeId> queryResults)
        {
            _cabinet = cabinet;
            _cabinet.Read();

            ReadSecurityRiskState();
            GetSioStatusInfo(queryResults);
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Replaces the SIO map and adds an offline entry for each of its SIOs. _onlineSios is
        /// still empty when the constructors call this, so TryAdd gives every key the value false.
        /// </summary>
        private void GetSioStatusInfo()
        {
                _monitorPointsOnSios = _cabinet.GetMonitorPointSioDictionary();
                foreach (short sioId in _monitorPointsOnSios.Keys)
                {
                    _onlineSios.TryAdd(sioId, false);
                }
        }

        /// <summary>
        /// Same as the parameterless overload, except that the map is built from the caller's query
        /// results.
        /// </summary>
        private void GetSioStatusInfo(List<Cabinet.SioIdNodeId> queryResults)
        {
            _monitorPointsOnSios = _cabinet.GetMonitorPointSioDictionary(queryResults);
            foreach (short sioId in _monitorPointsOnSios.Keys)
            {
                _onlineSios.TryAdd(sioId, false);
            }
        }

        /// <summary>
        /// Updates state fields based on transaction and returns whether or not the contained monitor point
        /// state has changed  from its last state.
        /// </summary>
        /// <param name="transaction">The transaction to use in updating.</param>
        /// <returns>Whether or not the cabinet icon requires an update.</returns>
        public bool UpdateWithTrans(TelmeVan.Access.Common.ReplyClasses.SCPReplyTransaction transaction)
        {
            // Monitor-point transactions update door, lock and panel flags. Security-risk, SCP and
            // SIO transactions each go to their own handler, matched by TransType; any other type
            // is ignored.
            if (transaction.SourceType == MercurySCPTransSrcType.SCPTransSrcMonitorPoint)
            {
                // Snapshot of the four risk flags so that, after processing, the database is
                // written only if one of them changed.
                bool initialFrontDoorState = _secuirtyRiskFrontDoor;
                bool initialBackDoorState = _secuirtyRiskBackDoor;
                bool initialFrontSwingHandleState = _secuirtyRiskFrontSwinghandle;
                bool initialBackSwingHandleState = _secuirtyRiskBackSwinghandle;

                // The first handler whose node ID matches the source claims the transaction, in
                // the order DPI, electrical, mechanical, panel. A handler returns true for any
                // code from its node, even one it does not act on. If none matches, the method
                // returns false before touching online state or the alarm list.
                bool wasProcessed = ProcessDpiInputTransaction(transaction);
                if (!wasProcessed)
                    wasProcessed = ProcessElectricalInputTransaction(transaction);
                if (!wasProcessed)
                    wasProcessed = ProcessMechanicalInputTransaction(transaction);
                if (!wasProcessed)
                    wasProcessed = ProcessPanelInputTransaction(transaction);

                if (!wasProcessed)
                    return false;

                // A transaction accepted from a cabinet input can also mark its SIO and the SCP
                // online, but only when that input is the monitor point mapped to the SIO.
                UpdateBoardOnlineStateWithTransaction(transaction);

                // Adds or removes this transaction's alarm entry according to its
                // InitialTransCode.
                UpdateTransactionList(transaction);

                // Drops stored security-risk transactions whose flag is now false, for example
                // after a DPI close cleared the door risk.
                UpdateSecurityRiskTransactionsInList();
                if (initialFrontDoorState != _secuirtyRiskFrontDoor ||
                    initialBackDoorState != _secuirtyRiskBackDoor ||
                    initialFrontSwingHandleState != _secuirtyRiskFrontSwinghandle ||
                    initialBackSwingHandleState != _secuirtyRiskBackSwinghandle)
                {
                    // Persists all four risk flags together, since at least one of them differs
                    // from the snapshot.
                    UpdateSecurityRiskState();
                }

                // Returns true whenever a handler claimed the transaction, whether or not any flag
                // actually changed.
                return true;
            }
            else if (transaction.TransType == MercurySCPTransType.SCPTransSecurityRisk)
            {
                return ProcessSecurityRiskTransaction(transaction);
            }
            else if (transaction.TransType == MercurySCPTransType.SCPTransScp)
            {
                return ProcessScpTransaction(transaction);
            }
            else if (transaction.TransType == MercurySCPTransType.SCPTransSio)
            {
                return ProcessSioTransaction(transaction);
            }

            return false;
        }

        /// <summary>
        /// Codes 8–10 belong to the front DPI and codes 11–13 to the back DPI. An open counts as a
        /// normal opening only when that side is unlocked electrically or by latch and no key was
        /// used. For example, front electrically unlocked and code 9 sets _doorOpenFront; with both
        /// locks shut, the same code sets _doorForcedFront. A close clears open, forced and the
        /// door risk for that side. An open does not clear an earlier forced flag.
        /// </summary>
        private bool ProcessDpiInputTransaction(TelmeVan.Access.Common.ReplyClasses.SCPReplyTransaction transaction)
        {
            if (transaction.SourceDatabaseId == _cabinet.FrontDpiNodeId)
            {
                if (transaction.TransCode == 9 /*DPI Open (Alarm)*/ || transaction.TransCode == 10 /*Forced DPI*/)
                {
                    if ((_elecUnlockedFront || _mechLatchOpenFront) && !_keyUsedFront)
                    {
                        _doorOpenFront = true;
                    }
                    else
                    {
                        _doorForcedFront = true;
                    }
                }
                if (transaction.TransCode == 8 /*DPI Close (Alarm Clear)*/)
                {
                    _doorOpenFront = false;
                    _doorForcedFront = false;
                    _secuirtyRiskFrontDoor = false;
                }
                return true;
            }
            else if (transaction.SourceDatabaseId == _cabinet.BackDpiNodeId)
            {
                if (transaction.TransCode == 12 /*DPI Open (Alarm)*/ || transaction.TransCode == 13 /*Forced DPI*/)
                {
                    if ((_elecUnlockedBack || _mechLatchOpenBack) && !_keyUsedBack)
                    {
                        _doorOpenBack = true;
                    }
                    else
                    {
                        _doorForcedBack = true;
                    }
                }
                if (transaction.TransCode == 11 /*DPI Close (Alarm Clear)*/)
                {
                    _doorOpenBack = false;
                    _doorForcedBack = false;
                    _secuirtyRiskBackDoor = false;
                }
                return true;
            }

            return false;
        }

        /// <summary>
        /// Codes 20/21 (front) and 22/23 (back) switch the strike state on and off. Any other code
        /// from these nodes leaves the state as it was but still counts as handled.
        /// </summary>
        private bool ProcessElectricalInputTransaction(TelmeVan.Access.Common.ReplyClasses.SCPReplyTransaction transaction)
        {
            if (transaction.SourceDatabaseId == _cabinet.FrontElecLockNodeId)
            {
                if (transaction.TransCode == 21 /*Open Strike Monitor*/)
                {
                    _elecUnlockedFront = true;
                }
                if (transaction.TransCode == 20 /*Close Strike Monitor*/)
                {
                    _elecUnlockedFront = false;
                }
                return true;
            }
            else if (transaction.SourceDatabaseId == _cabinet.BackElecLockNodeId)
            {
                if (transaction.TransCode == 23 /*Open Strike Monitor*/)
                {
                    _elecUnlockedBack = true;
                }
                if (transaction.TransCode == 22 /*Close Strike Monitor*/)
                {
                    _elecUnlockedBack = false;
                }
                return true;
            }

            return false;
        }

        /// <summary>
        /// A latch-open code while that side is electrically unlocked counts as an unlatched door.
        /// Without an electrical unlock it is recorded as key use, unless the mech node ID is -1.
        /// The clear code resets latch, key use and that side's swing-handle risk.
        /// </summary>
        private bool ProcessMechanicalInputTransaction(TelmeVan.Access.Common.ReplyClasses.SCPReplyTransaction transaction)
        {
            if (transaction.SourceDatabaseId == _cabinet.FrontMechLockNodeId)
            {
                if (transaction.TransCode == 15 /*Latch Unlock Open Input (Alarm)*/ || transaction.TransCode == 16 /*Latch Unlock Forced Input*/)
                {
                    if (_elecUnlockedFront)
                    {
                        _mechLatchOpenFront = true;
                    }
                    else if (_cabinet.FrontMechLockNodeId != -1)
                    {
                        _keyUsedFront = true;
                    }
                }
                if (transaction.TransCode == 14 /*Latch Unlock Open/Forced (Alarm Clear)*/)
                {
                    _mechLatchOpenFront = false;
                    _keyUsedFront = false;
                    _secuirtyRiskFrontSwinghandle = false;
                }

                return true;
            }
            else if (transaction.SourceDatabaseId == _cabinet.BackMechLockNodeId)
            {
                if (transaction.TransCode == 18 /*Latch Unlock Open Input (Alarm)*/ || transaction.TransCode == 19 /*Latch Unlock Forced Input*/)
                {
                    if (_elecUnlockedBack)
                    {
                        _mechLatchOpenBack = true;
                    }
                    else if (_cabinet.BackMechLockNodeId != -1)
                    {
                        _keyUsedBack = true;
                    }
                }
                if (transaction.TransCode == 17 /*Latch Unlock Open/Forced (Alarm Clear)*/)
                {
                    _mechLatchOpenBack = false;
                    _keyUsedBack = false;
                    _secuirtyRiskBackSwinghandle = false;
                }

                return true;
            }

            return false;
        }

        /// <summary>
        /// Unlike the other handlers, this one tests InitialTransCode rather than TransCode: 4
        /// marks a panel removed and 3 marks it placed. Top is checked before right and left, so if
        /// two panel node IDs are equal, Top takes the change.
        /// </summary>
        private bool ProcessPanelInputTransaction(TelmeVan.Access.Common.ReplyClasses.SCPReplyTransaction transaction)
        {
            if (transaction.SourceDatabaseId == _cabinet.TopMonitorPointNodeId ||
                transaction.SourceDatabaseId == _cabinet.LeftMonitorPointNodeId ||
                transaction.SourceDatabaseId == _cabinet.RightMonitorPointNodeId)
            {
                if (transaction.InitialTransCode == 4 /*Panel Removed*/)
                {
                    if (transaction.SourceDatabaseId == _cabinet.TopMonitorPointNodeId)
                        _panelRemovedTop = true;
                    else if (transaction.SourceDatabaseId == _cabinet.RightMonitorPointNodeId)
                        _panelRemovedRight = true;
                    else if (transaction.SourceDatabaseId == _cabinet.LeftMonitorPointNodeId)
                        _panelRemovedLeft = true;
                }

                if (transaction.InitialTransCode == 3 /*Panel Placed*/)
                {
                    if (transaction.SourceDatabaseId == _cabinet.TopMonitorPointNodeId)
                        _panelRemovedTop = false;
                    else if (transaction.SourceDatabaseId == _cabinet.RightMonitorPointNodeId)
                        _panelRemovedRight = false;
                    else if (transaction.SourceDatabaseId == _cabinet.LeftMonitorPointNodeId)
                        _panelRemovedLeft = false;
                }
                return true;
            }

            return false;
        }

        /// <summary>
        /// Only transactions whose source is the cabinet's own node are accepted. Codes 1–4 each
        /// set one risk flag and persist all flags at once. The transaction is appended to the
        /// alarm list for any code, so an unrecognised code still shows up in AlarmTransactions.
        /// </summary>
        private bool ProcessSecurityRiskTransaction(TelmeVan.Access.Common.ReplyClasses.SCPReplyTransaction transaction)
        {
            if (transaction.SourceDatabaseId == _cabinet.Node_ID)
            {
                if (transaction.TransCode == 2 /*Front Door Left Open*/)
                {
                    _secuirtyRiskFrontDoor = true;
                    UpdateSecurityRiskState();
                }
                else if (transaction.TransCode == 4 /*Back Door Left Open*/)
                {
                    _secuirtyRiskBackDoor = true;
                    UpdateSecurityRiskState();
                }
                else if (transaction.TransCode == 1 /*Front Swing Handle Left Open*/)
                {
                    _secuirtyRiskFrontSwinghandle = true;
                    UpdateSecurityRiskState();
                }
                else if (transaction.TransCode == 3 /*Back Swing Handle Left Open*/)
                {
                    _secuirtyRiskBackSwinghandle = true;
                    UpdateSecurityRiskState();
                }
                _alarmTransactions.Add(transaction);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Only SIOs already in the map are handled; unknown SIO IDs return false. Codes 1–3 mark
        /// the SIO offline and leave _scpOnline as it is. Any other code marks the SIO online and
        /// also marks the SCP online.
        /// </summary>
        private bool ProcessSioTransaction(TelmeVan.Access.Common.ReplyClasses.SCPReplyTransaction transaction)
        {
            if (_onlineSios.ContainsKey(transaction.SourceDatabaseId))
            {
                if (transaction.TransCode == 1 /*Node Unresponsive*/ ||
                    transaction.TransCode == 2 /*Node Unrecognized*/ ||
                    transaction.TransCode == 3 /*Node Polling Unknown Error*/)
                {
                    _onlineSios[transaction.SourceDatabaseId] = false;
                }
                else
                {
                    _onlineSios[transaction.SourceDatabaseId] = true;
                    _scpOnline = true;
                }

                return true;
            }

            return false;
        }

        /// <summary>
        /// Any code other than 2 marks the SCP online; code 2 marks it offline. The SIO flags are
        /// untouched, so the icon turns offline here because of _scpOnline alone.
        /// </summary>
        private bool ProcessScpTransaction(TelmeVan.Access.Common.ReplyClasses.SCPReplyTransaction transaction)
        {
            if (_cabinet.ScpId == transaction.SourceDatabaseId)
            {
                _scpOnline = transaction.TransCode != 2 /*No SCP Communication*/;

                return true;
            }

            return false;
        }

        /// <summary>
        /// Walks a fixed priority chain and returns the first match. The order is: no SIOs,
        /// offline, panel removed, forced, key used, security risk, door open with a latched mech
        /// lock, latch open, electrical unlock, secure. Because of this order, an offline board
        /// hides every door state, and a removed panel hides a forced door.
        /// </summary>
        public int GetStateIconId()
        {
            if (!_onlineSios.Any())
                return DefaultTreeIconId;

            if (!_scpOnline || _onlineSios.Values.Contains(false))
                return OfflineIconId;

            // most important
            if (_panelRemovedTop || _panelRemovedRight || _panelRemovedLeft)
            {
                return (_doorOpenFront || _doorOpenBack) ? PanelRemovedDoorOpenIconId : PanelRemovedDoorClosedIconId;
            }
            // && binds tighter than ||. Read it as: forced front AND (no front risk flags OR no
            // front mech lock), or the same for the back. So a forced door with a recorded
            // left-open risk falls through to the security-risk icon, unless that side has no
            // mechanical lock.
            if (_doorForcedFront && (!_secuirtyRiskFrontSwinghandle && !_secuirtyRiskFrontDoor || _cabinet.FrontMechLockNodeId == -1) ||
                _doorForcedBack && (!_secuirtyRiskBackSwinghandle && !_secuirtyRiskBackDoor || _cabinet.BackMechLockNodeId == -1))
            {
                return DoorForcedIconId;
            }
            if (_keyUsedFront || _keyUsedBack)
            {
                return KeyUsedIconId;
            }
            // Risk flags count only on a side that has a mechanical lock. With the lock's node ID
            // at -1 the flags are ignored here and in the tooltip.
            if ((_secuirtyRiskFrontDoor || _secuirtyRiskFrontSwinghandle) && _cabinet.FrontMechLockNodeId != -1 || (_secuirtyRiskBackDoor || _secuirtyRiskBackSwinghandle) && _cabinet.BackMechLockNodeId != -1)
            {
                return SecurityRiskIconId;
            }
            // A door opened with a mechanical lock fitted but the latch not open returns the
            // forced icon. For example: front electrically unlocked, front door open, mech node
            // configured, latch shut gives DoorForcedIconId. With the mech node at -1, the same
            // state reaches ElecUnlockedDoorOpenIconId.
            if (_doorOpenFront && _cabinet.FrontMechLockNodeId != -1 && !_mechLatchOpenFront ||
                _doorOpenBack && _cabinet.BackMechLockNodeId != -1 && !_mechLatchOpenBack)
            {
                return DoorForcedIconId;
            }

            // The open-door variant is chosen if either door is open, even when the unlocked latch
            // is on the other side.
            if (_mechLatchOpenFront || _mechLatchOpenBack)
            {
                return (_doorOpenFront || _doorOpenBack) ? MechUnlockedDoorOpenIconId : MechUnlockedDoorClosedIconId;
            }
            if (_elecUnlockedFront || _elecUnlockedBack)
            {
                return (_doorOpenFront || _doorOpenBack) ? ElecUnlockedDoorOpenIconId : ElecUnlockedDoorClosedIconId;
            }
            return DoorSecureIconId;
        }

        /// <summary>
        /// InitialTransCode 3 removes the first stored transaction from the same source, and only
        /// if one exists. Code 4 appends, so repeated alarms from one source add several entries
        /// and each normal removes one. Other codes change nothing.
        /// </summary>
        private void UpdateTransactionList(TelmeVan.Access.Common.ReplyClasses.SCPReplyTransaction transaction)
        {
            var transactionToRemoveMatchingNodeId =
                _alarmTransactions.FirstOrDefault(s => s.SourceDatabaseId == transaction.SourceDatabaseId);

            if (transactionToRemoveMatchingNodeId != null && transaction.InitialTransCode == MonitorPointNormalStateCode)
            {
                _alarmTransactions.Remove(transactionToRemoveMatchingNodeId);
            }
            else if (transaction.InitialTransCode == MonitorPointAlarmStateCode)
            {
                _alarmTransactions.Add(transaction);
            }
        }

        /// <summary>
        /// Removes at most one entry for each cleared flag, found by the same codes used in
        /// ProcessSecurityRiskTransaction. When nothing matches, FirstOrDefault yields null and
        /// List.Remove(null) finds nothing, so nothing is removed.
        /// </summary>
        private void UpdateSecurityRiskTransactionsInList()
        {
            // front door left open
            if (!_secuirtyRiskFrontDoor)
            {
                _alarmTransactions.Remove(_alarmTransactions.FirstOrDefault(s => s.TransType == MercurySCPTransType.SCPTransSecurityRisk && s.TransCode == 2));
            }

            // back door left open
            if (!_secuirtyRiskBackDoor)
            {
                _alarmTransactions.Remove(_alarmTransactions.FirstOrDefault(s => s.TransType == MercurySCPTransType.SCPTransSecurityRisk && s.TransCode == 4));
            }

            // front swing handle left open
            if (!_secuirtyRiskFrontSwinghandle)
            {
                _alarmTransactions.Remove(_alarmTransactions.FirstOrDefault(s => s.TransType == MercurySCPTransType.SCPTransSecurityRisk && s.TransCode == 1));
            }

            // back swing handle left open
            if(!_secuirtyRiskBackSwinghandle)
            {
                _alarmTransactions.Remove(_alarmTransactions.FirstOrDefault(s => s.TransType == MercurySCPTransType.SCPTransSecurityRisk && s.TransCode == 3));
            }
        }

        /// <summary>
        /// Lists every configured input (node IDs of -1 skipped), then the cabinet's security-risk
        /// node, the SCP and one entry per tracked SIO. For example, a cabinet with no back-door
        /// devices and two SIOs yields 6 + 1 + 1 + 2 = 10 pairs.
        /// </summary>
        public INamespaceIDSourceDBIDPair[] GetMonitorPointNamespacePairs()
        {
            List<INamespaceIDSourceDBIDPair> pairs = new List<INamespaceIDSourceDBIDPair>();

            AddMonitorPointPairToList(_cabinet.FrontDpiNodeId, pairs);
            AddMonitorPointPairToList(_cabinet.FrontElecLockNodeId, pairs);
            AddMonitorPointPairToList(_cabinet.FrontMechLockNodeId, pairs);
            AddMonitorPointPairToList(_cabinet.BackDpiNodeId, pairs);
            AddMonitorPointPairToList(_cabinet.BackElecLockNodeId, pairs);
            AddMonitorPointPairToList(_cabinet.BackMechLockNodeId, pairs);
            AddMonitorPointPairToList(_cabinet.TopMonitorPointNodeId, pairs);
            AddMonitorPointPairToList(_cabinet.RightMonitorPointNodeId, pairs);
            AddMonitorPointPairToList(_cabinet.LeftMonitorPointNodeId, pairs);

            pairs.Add(new NamespaceIDSourceDBIDPair(SecurityRiskNamespaceId, _cabinet.Node_ID));
            pairs.Add(new NamespaceIDSourceDBIDPair(ScpNamespaceId, (short) _cabinet.ScpId));
            pairs.AddRange(_monitorPointsOnSios.Keys.Select(sioId => new NamespaceIDSourceDBIDPair(SioNamespaceId, sioId)));

            return pairs.ToArray();
        }

        /// <summary>
        /// -1 marks an input the cabinet does not have, so it gets no pair.
        /// </summary>
        private static void AddMonitorPointPairToList(int nodeId, ICollection<INamespaceIDSourceDBIDPair> pairs)
        {
            if (nodeId != -1)
                pairs.Add(new NamespaceIDSourceDBIDPair(MonitorPointNamespaceId, (short) nodeId));
        }

        /// <summary>
        /// Unlike the icon, which shows only the highest-priority state, the tooltip lists every
        /// active condition, one per line, in a fixed order: front, back, panels, risks, then
        /// offline. Risk lines follow the same mech-lock rule as GetStateIconId, and the offline
        /// line appears only when SIOs are tracked. With nothing active the result is an empty
        /// string.
        /// </summary>
        public string GetToolTipText()
        {
            string toolTipText = "";
            if (_doorOpenFront)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Front_Door_Open);
            }
            if (_doorForcedFront)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Front_Door_Forced);
            }
            if (_mechLatchOpenFront)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Front_Latch_Open);
            }
            if (_keyUsedFront)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Front_Key_Used);
            }
            if (_elecUnlockedFront)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Front_Door_Unlocked);
            }
            if (_doorOpenBack)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Back_Door_Open);
            }
            if (_doorForcedBack)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Back_Door_Forced);
            }
            if (_mechLatchOpenBack)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Back_Latch_Open);
            }
            if (_keyUsedBack)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Back_Key_Used);
            }
            if (_elecUnlockedBack)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Back_Door_Unlocked);
            }
            if (_panelRemovedTop)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Top_Panel_Removed);
            }
            if (_panelRemovedLeft)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Left_Panel_Removed);
            }
            if (_panelRemovedRight)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Right_Panel_Removed);
            }
            if (_secuirtyRiskFrontDoor && _cabinet.FrontMechLockNodeId != -1)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Front_Door_Left_Open);
            }
            if (_secuirtyRiskBackDoor && _cabinet.BackMechLockNodeId != -1)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Back_Door_Left_Open);
            }
            if (_secuirtyRiskFrontSwinghandle && _cabinet.FrontMechLockNodeId != -1)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Front_Swinghandle_Left_Open);
            }
            if (_secuirtyRiskBackSwinghandle && _cabinet.BackMechLockNodeId != -1)
            {
                toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Back_Swinghandle_Left_Open);
            }
            if (_onlineSios.Any())
            {
                if (!_scpOnline || _onlineSios.Values.Contains(false))
                {
                    toolTipText = UpdateToolTipText(toolTipText, TelmeVan.Access.Common.ResUI.Offline);
                }
            }

            return toolTipText;
        }

        /// <summary>
        /// Each Check method returns 1 when the report has an entry for its node ID and 0
        /// otherwise. stateUpdates therefore counts matched nodes, not actual changes. For example,
        /// a report holding only the front DPI with status 17 gives 1, sets _doorOpenFront and
        /// returns true; a report matching no input returns false and leaves online state
        /// untouched. The alarm transaction list is never changed here.
        /// </summary>
        public bool UpdateStateUsingStatusReport(TelmeVan.Access.Common.ReplyClasses.SCPReplyAssetSrBase report)
        {
            bool initialFrontDoorState = _secuirtyRiskFrontDoor;
            bool initialBackDoorState = _secuirtyRiskBackDoor;
            bool initialFrontSwingHandleState = _secuirtyRiskFrontSwinghandle;
            bool initialBackSwingHandleState = _secuirtyRiskBackSwinghandle;

            int stateUpdates = 0;

            stateUpdates += CheckPanelStatus(report, _cabinet.TopMonitorPointNodeId, "Top");
            stateUpdates += CheckPanelStatus(report, _cabinet.LeftMonitorPointNodeId, "Left");
            stateUpdates += CheckPanelStatus(report, _cabinet.RightMonitorPointNodeId, "Right");

            stateUpdates += CheckDpiStatus(report, _cabinet.FrontDpiNodeId, "Front");
            stateUpdates += CheckDpiStatus(report, _cabinet.BackDpiNodeId, "Back");

            stateUpdates += CheckMechStatus(report, _cabinet.FrontMechLockNodeId, "Front");
            stateUpdates += CheckMechStatus(report, _cabinet.BackMechLockNodeId, "Back");

            stateUpdates += CheckElecStatus(report, _cabinet.FrontElecLockNodeId, "Front");
            stateUpdates += CheckElecStatus(report, _cabinet.BackElecLockNodeId, "Back");
            if (stateUpdates != 0)
            {
                if (initialFrontDoorState != _secuirtyRiskFrontDoor ||
                    initialBackDoorState != _secuirtyRiskBackDoor ||
                    initialFrontSwingHandleState != _secuirtyRiskFrontSwinghandle ||
                    initialBackSwingHandleState != _secuirtyRiskBackSwinghandle)
                {
                    UpdateSecurityRiskState();
                }

                UpdateBoardOnlineStateWithReport(report);

                return true;
            }
            else
                return false;
        }

        /// <summary>
        /// For each tracked SIO, looks up its mapped monitor point in the report. A present entry
        /// whose StatusIcon is not the offline icon marks the SIO and the SCP online. This method
        /// never sets anything offline, and missing entries leave the flags as they were.
        /// </summary>
        private void UpdateBoardOnlineStateWithReport(TelmeVan.Access.Common.ReplyClasses.SCPReplyAssetSrBase report)
        {
            foreach (short sioId in _monitorPointsOnSios.Keys)
            {
                TelmeVan.Access.Common.ReplyClasses.DatabaseIdStatus replyStatus = report.StatusReturnList.FirstOrDefault(s => s.DatabaseId == _monitorPointsOnSios[sioId]);
                if (replyStatus != null)
                {
                    if (replyStatus.StatusIcon != NodeOfflineStatusIcon)
                    {
                        _onlineSios[sioId] = true;
                        _scpOnline = true;
                    }
                }
            }
        }

        /// <summary>
        /// Marks an SIO and the SCP online when the transaction comes from that SIO's mapped
        /// monitor point and its code is not the SIO-offline code. It never sets anything offline.
        /// </summary>
        private void UpdateBoardOnlineStateWithTransaction(TelmeVan.Access.Common.ReplyClasses.SCPReplyTransaction transaction)
        {
            foreach (short sioId in _monitorPointsOnSios.Keys)
            {
                if (transaction.SourceDatabaseId == _monitorPointsOnSios[sioId]
                    && transaction.TransCode != SioOfflineTransCode)
                {
                    _onlineSios[sioId] = true;
                    _scpOnline = true;
                }
            }
        }

        /// <summary>
        /// A fail status means the panel is removed; every other status, including alarm, means it
        /// is in place. An unknown position string changes nothing but still returns 1.
        /// </summary>
        private int CheckPanelStatus(TelmeVan.Access.Common.ReplyClasses.SCPReplyAssetSrBase report, int panelNodeId, [Localizable(false)]string positionOnCabinet)
        {
            TelmeVan.Access.Common.ReplyClasses.DatabaseIdStatus replyStatus = report.StatusReturnList.FirstOrDefault(s => s.DatabaseId == panelNodeId);
            if (replyStatus == null)
                return 0;

            if (replyStatus.Status != StatusFailStateCode)
            {
                SetPanelRemovedState(positionOnCabinet, false);
            }
            else
            {
                SetPanelRemovedState(positionOnCabinet, true);
            }

            return 1;
        }

        /// <summary>
        /// The strings must match exactly the literals passed by UpdateStateUsingStatusReport; any
        /// other value is ignored.
        /// </summary>
        private void SetPanelRemovedState(string positionOnCabinet, bool isRemoved)
        {
            switch (positionOnCabinet)
            {
                case "Top":
                    _panelRemovedTop = isRemoved;
                    break;
                case "Left":
                    _panelRemovedLeft = isRemoved;
                    break;
                case "Right":
                    _panelRemovedRight = isRemoved;
                    break;
            }
        }

        /// <summary>
        /// Fail sets only the forced flag and alarm sets only the open flag, each leaving the other
        /// as it was. Normal or unknown clears both, and through SetDoorOpenState also clears that
        /// door's risk flag. Unlike the transaction path, alarm does not look at the lock state.
        /// </summary>
        private int CheckDpiStatus(TelmeVan.Access.Common.ReplyClasses.SCPReplyAssetSrBase report, int dpiNodeId, [Localizable(false)]string positionOnCabinet)
        {
            TelmeVan.Access.Common.ReplyClasses.DatabaseIdStatus replyStatus = report.StatusReturnList.FirstOrDefault(s => s.DatabaseId == dpiNodeId);
            if (replyStatus == null)
                return 0;

            if (replyStatus.Status == StatusFailStateCode)
            {
                SetDoorForcedState(positionOnCabinet, true);
            }
            else if (replyStatus.Status == StatusAlarmStateCode)
            {
                SetDoorOpenState(positionOnCabinet, true);
            }
            else if (replyStatus.Status == StatusNormalStateCode ||
                    replyStatus.Status == StatusUnknownCode)
            {
                SetDoorOpenState(positionOnCabinet, false);
                SetDoorForcedState(positionOnCabinet, false);
            }

            return 1;
        }

        /// <summary>
        /// Closing a door clears its left-open risk, matching what a DPI close does in
        /// ProcessDpiInputTransaction.
        /// </summary>
        private void SetDoorOpenState(string positionOnCabinet, bool isOpen)
        {
            switch (positionOnCabinet)
            {
                case "Front":
                    _doorOpenFront = isOpen;
                    if (!isOpen)
                        _secuirtyRiskFrontDoor = false;
                    break;
                case "Back":
                    _doorOpenBack = isOpen;
                    if (!isOpen)
                        _secuirtyRiskBackDoor = false;
                    break;
            }
        }

        /// <summary>
        /// The strings must match exactly the literals passed by UpdateStateUsingStatusReport; any
        /// other value is ignored.
        /// </summary>
        private void SetDoorForcedState(string positionOnCabinet, bool isForced)
        {
            switch (positionOnCabinet)
            {
                case "Front":
                    _doorForcedFront = isForced;
                    break;
                case "Back":
                    _doorForcedBack = isForced;
                    break;
            }
        }

        /// <summary>
        /// Fail means key used and alarm means the latch is open. Normal or unknown clears both,
        /// and through SetMechOpenState also clears that side's swing-handle risk.
        /// </summary>
        private int CheckMechStatus(TelmeVan.Access.Common.ReplyClasses.SCPReplyAssetSrBase report, int mechNodeId, [Localizable(false)]string positionOnCabinet)
        {
            var replyStatus = report.StatusReturnList.FirstOrDefault(s => s.DatabaseId == mechNodeId);

            if (replyStatus == null)
                return 0;

            if (replyStatus.Status == StatusFailStateCode)
            {
                SetKeyUsedState(positionOnCabinet, true);
            }
            else if (replyStatus.Status == StatusAlarmStateCode)
            {
                SetMechOpenState(positionOnCabinet, true);
            }
            else if (replyStatus.Status == StatusNormalStateCode ||
                     replyStatus.Status == StatusUnknownCode)
            {
                SetMechOpenState(positionOnCabinet, false);
                SetKeyUsedState(positionOnCabinet, false);
            }

            return 1;
        }

        /// <summary>
        /// Returning the latch to closed also clears that side's swing-handle risk flag.
        /// </summary>
        private void SetMechOpenState(string positionOnCabinet, bool isOpen)
        {
            switch (positionOnCabinet)
            {
                case "Front":
                    _mechLatchOpenFront = isOpen;
                    if (!isOpen)
                        _secuirtyRiskFrontSwinghandle = false;
                    break;
                case "Back":
                    _mechLatchOpenBack = isOpen;
                    if (!isOpen)
                        _secuirtyRiskBackSwinghandle = false;
                    break;
            }
        }

        /// <summary>
        /// The strings must match exactly the literals passed by UpdateStateUsingStatusReport; any
        /// other value is ignored.
        /// </summary>
        private void SetKeyUsedState(string positionOnCabinet, bool keyUsed)
        {
            switch (positionOnCabinet)
            {
                case "Front":
                    _keyUsedFront = keyUsed;
                    break;
                case "Back":
                    _keyUsedBack = keyUsed;
                    break;
            }
        }

        /// <summary>
        /// Fail and alarm both count as electrically unlocked; normal or unknown counts as locked.
        /// </summary>
        private int CheckElecStatus(TelmeVan.Access.Common.ReplyClasses.SCPReplyAssetSrBase report, int elecNodeId, [Localizable(false)]string positionOnCabinet)
        {
            var replyStatus = report.StatusReturnList.FirstOrDefault(s => s.DatabaseId == elecNodeId);

            if (replyStatus == null)
                return 0;

            if (replyStatus.Status == StatusFailStateCode ||
                replyStatus.Status == StatusAlarmStateCode)
            {
                SetElecUnlockedState(positionOnCabinet, true);
            }
            else if (replyStatus.Status == StatusNormalStateCode ||
                     replyStatus.Status == StatusUnknownCode)
            {
                SetElecUnlockedState(positionOnCabinet, false);
            }

            return 1;
        }

        /// <summary>
        /// The strings must match exactly the literals passed by UpdateStateUsingStatusReport; any
        /// other value is ignored.
        /// </summary>
        private void SetElecUnlockedState(string positionOnCabinet, bool isUnlocked)
        {
            switch (positionOnCabinet)
            {
                case "Front":
                    _elecUnlockedFront = isUnlocked;
                    break;
                case "Back":
                    _elecUnlockedBack = isUnlocked;
                    break;
            }
        }

        /// <summary>
        /// Puts a CRLF between entries but not before the first one or after the last. After two
        /// alarms the result is the first text, CRLF, then the second.
        /// </summary>
        [Localizable(false)]
        private static string UpdateToolTipText(string toolTipText, string alarmText)
        {
            if (toolTipText != "")
            {
                toolTipText += "\r\n" + alarmText;
            }
            else
            {
                toolTipText = alarmText;
            }
            return toolTipText;
        }

        /// <summary>
        /// Reads the cabinet's row through the LINQ-to-SQL data context. If the cabinet has no row,
        /// all four flags keep their false defaults.
        /// </summary>
        private void ReadSecurityRiskState()
        {
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var state = context.SecurityRisks.FirstOrDefault(s => s.Node_ID == _cabinet.Node_ID);

                if (state == null)
                    return;

                _secuirtyRiskFrontDoor = state.Front_Door;
                _secuirtyRiskBackDoor = state.Back_Door;
                _secuirtyRiskFrontSwinghandle = state.Front_Swing_Handle;
                _secuirtyRiskBackSwinghandle = state.Back_Swing_Handle;
            }
        }

        /// <summary>
        /// Writes all four flags to the cabinet's row with a parameterised UPDATE, synchronously on
        /// the caller's thread. If no row exists for the node, zero rows change and nothing is
        /// inserted. Connection or SQL errors are not caught.
        /// </summary>
        private void UpdateSecurityRiskState()
        {

            using (var connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                using (var command = new SqlCommand(@"UPDATE SEcurityRisk SET Front_Door = @frontDoor, Back_Door = @backDoor, 
                                                                 Front_Swing_Handle = @frontSwingHandle, Back_Swing_Handle = @backSwingHandle
                                                    WHERE Node_ID = @nodeId", connection))
                {
                    // Parameters are bound by name, so the order of these AddWithValue calls does
                    // not matter.
                    command.Parameters.AddWithValue("@nodeId", _cabinet.Node_ID);
                    command.Parameters.AddWithValue("@frontDoor", _secuirtyRiskFrontDoor);
                    command.Parameters.AddWithValue("@backDoor", _secuirtyRiskBackDoor);
                    command.Parameters.AddWithValue("@frontSwingHandle", _secuirtyRiskFrontSwinghandle);
                    command.Parameters.AddWithValue("@backSwingHandle", _secuirtyRiskBackSwinghandle);

                    connection.Open();
                    command.ExecuteNonQuery();
                }

                connection.Close();
            }
        }

        #endregion
    }
}
