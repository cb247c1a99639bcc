/*
 * Builds the cabinet tab in code and feeds its action and unlock-time lists from static name/value
 * arrays. The execute button passes the chosen RackTransCode and MomentaryUnlockTime to the
 * cabinet between PrepareCommandExecution and FinalizeCommandExecution. For status, the filter
 * admits only monitor point reports from the cabinet's controller. LoadControls records the rack's
 * monitor point indexes, and each report updates a sorted map of those points, from which the
 * status list is redrawn.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.AccessUI.Objects;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.LookupTables;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Actions dialog of a cabinet (rack): unlocks, locks, locks out or momentarily unlocks its
    /// front or back door through Cabinet.ExecuteRackAction, and shows the status of the rack's
    /// monitor points. A half rack has only a front door.
    /// </summary>
    [System.ComponentModel.Localizable(false)]
    public class CabinetActions : HardwareStatusBase
    {
        // The enums hold a second name for most values, so each item carries the name shown.
        private static readonly KeyValuePair<string, RackTransCode>[] FrontActions =
        {
            Item(nameof(RackTransCode.FrontMomentaryUnlock), RackTransCode.FrontMomentaryUnlock),
            Item(nameof(RackTransCode.FrontUnlock), RackTransCode.FrontUnlock),
            Item(nameof(RackTransCode.FrontLock), RackTransCode.FrontLock),
            Item(nameof(RackTransCode.FrontLockout), RackTransCode.FrontLockout)
        };

        /// <summary>
        /// LoadControls appends these after FrontActions only for a full rack, so front actions
        /// always come first in the list.
        /// </summary>
        private static readonly KeyValuePair<string, RackTransCode>[] BackActions =
        {
            Item(nameof(RackTransCode.BackMomentaryUnlock), RackTransCode.BackMomentaryUnlock),
            Item(nameof(RackTransCode.BackUnlock), RackTransCode.BackUnlock),
            Item(nameof(RackTransCode.BackLock), RackTransCode.BackLock),
            Item(nameof(RackTransCode.BackLockout), RackTransCode.BackLockout)
        };

        /// <summary>
        /// The chosen unlock time is passed to ExecuteRackAction whatever action is selected.
        /// </summary>
        private static readonly KeyValuePair<string, MomentaryUnlockTime>[] UnlockTimes =
        {
            Item(nameof(MomentaryUnlockTime.Default), MomentaryUnlockTime.Default),
            Item(nameof(MomentaryUnlockTime.FiveSeconds), MomentaryUnlockTime.FiveSeconds),
            Item(nameof(MomentaryUnlockTime.ThirtySeconds), MomentaryUnlockTime.ThirtySeconds),
            Item(nameof(MomentaryUnlockTime.TwoMinutes), MomentaryUnlockTime.TwoMinutes),
            Item(nameof(MomentaryUnlockTime.ThreeMinutes), MomentaryUnlockTime.ThreeMinutes),
            Item(nameof(MomentaryUnlockTime.FourMinutes), MomentaryUnlockTime.FourMinutes)
        };

        private Cabinet _cabinet;
        /// <summary>
        /// Filled in LoadControls; a reported point outside this set is dropped, so other points on
        /// the same controller never appear.
        /// </summary>
        private HashSet<short> _monitorPointIndexes = new HashSet<short>();
        /// <summary>
        /// Sorted by index so the list shows points in order. Entries persist across reports, so a
        /// report that covers only some points keeps the others' last status.
        /// </summary>
        private readonly SortedDictionary<short, short> _monitorPointStatus = new SortedDictionary<short, short>();
        private TabPage _tabPageCabinet;
        private Label _labelName;
        private Label _labelNameCabinet;
        private Label _labelAction;
        private ComboBox _comboBoxAction;
        private Label _labelUnlockTime;
        private ComboBox _comboBoxUnlockTime;
        private Button _buttonExecute;
        private ListBox _listBoxStatus;

        public CabinetActions(Cabinet cabinet, IMainFormAccessMethods methods) : base(methods)
        {
            InitializeComponent();

            _cabinet = cabinet;
            _ExecuteButtons.Add(_buttonExecute);
            _TabControlActions.TabPages.Remove(_TabPageStatus);
            // Removing and re-adding the status tab moves it after the cabinet tab that
            // InitializeComponent added.
            _TabControlActions.TabPages.Add(_TabPageStatus);
            _buttonExecute.Click += _ButtonExecute_Click;
        }

        protected override void SetActionImageIndex()
        {
            _LabelImage.ImageIndex = _cabinet.DefaultIcon;
        }

        protected override void LoadControls()
        {
            try
            {
                _labelNameCabinet.Text = _cabinet.Name;
                var actions = _cabinet.IsHalfRack() ? FrontActions : FrontActions.Concat(BackActions).ToArray();
                _comboBoxAction.DataSource = actions.ToList();
                _comboBoxAction.DisplayMember = "Key";
                _comboBoxAction.ValueMember = "Value";
                _comboBoxUnlockTime.DataSource = UnlockTimes.ToList();
                _comboBoxUnlockTime.DisplayMember = "Key";
                _comboBoxUnlockTime.ValueMember = "Value";
                // Stored as a set, so HandleHardwareStatusReport can check each reported point
                // quickly.
                _monitorPointIndexes = new HashSet<short>(_cabinet.GetAllMonitorPointMercuryIndexes());
            }
            catch (IDDataException exIDData)
            {
                if (AppContext.One.ExHandler.Handle(exIDData)) throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var exUI = new AccessUIException(Constant.ExceptionFailAccessBoActionLoad, ex);
                if (AppContext.One.ExHandler.Handle(exUI)) throw exUI;
            }
        }

        protected override AccessHardwareStatusFilterSpec BuildHardwareStatusRequestFilter()
        {
            var filter = new AccessHardwareStatusFilterSpec();
            filter.AddReplyType(MercurySCPReplyType.MercSCPReplySrMp);
            filter.AddPanelID((short)_cabinet.ScpId);
            return filter;
        }

        protected override void IssueHardwareStatusRequest()
        {
            _cabinet.RequestMonitorPointStatus(_Asi);
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            // Only monitor point reports are handled, which matches the single reply type the
            // filter requests.
            return replyType == MercurySCPReplyType.MercSCPReplySrMp;
        }

        /// <summary>
        /// Keeps the status of each of the rack's monitor points that the report covers and lists
        /// them all, named by the change-of-state lookup.
        /// </summary>
        protected override void HandleHardwareStatusReport(SCPReplyStatusReportBase report)
        {
            var monitorPointReport = (SCPReplySrMonitorPoint)report;
            for (int i = 0; i < monitorPointReport.Count; i++)
            {
                // Report entries are consecutive from First: with First 10 and Count 3, entries 0
                // to 2 are points 10, 11 and 12.
                var index = (short)(monitorPointReport.First + i);
                if (_monitorPointIndexes.Contains(index))
                {
                    _monitorPointStatus[index] = monitorPointReport.MonitorPointStatus[i];
                }
            }

            // The list is rebuilt from the whole map each time, not only from this report.
            _listBoxStatus.Items.Clear();
            foreach (var pair in _monitorPointStatus)
            {
                var state = LookupTable.ChangeOfStateStatus.FirstOrDefault(s => s.ID == pair.Value);
                // Points are shown one-based, so index 0 appears as 1; a status with no lookup
                // entry shows its raw number instead.
                _listBoxStatus.Items.Add(string.Format("{0}: {1}", pair.Key + 1, state != null ? state.Description : pair.Value.ToString()));
            }
        }

        private void _ButtonExecute_Click(object sender, EventArgs e)
        {
            try
            {
                PrepareCommandExecution();
                // SelectedValue yields the enum value because ValueMember is "Value" on the
                // KeyValuePair items.
                var action = (RackTransCode)_comboBoxAction.SelectedValue;
                var unlockTime = (MomentaryUnlockTime)_comboBoxUnlockTime.SelectedValue;
                // FinalizeCommandExecution receives ExecuteRackAction's result, and any exception
                // goes to the catch below.
                FinalizeCommandExecution(_cabinet.ExecuteRackAction(null, _Asi, AccessMethods, action, _ResultHandler, null, string.Empty, unlockTime));
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleCommandExecutionError();
            }
        }

        /// <summary>
        /// Lets each array's element type be inferred from the value passed.
        /// </summary>
        private static KeyValuePair<string, T> Item<T>(string name, T value)
        {
            return new KeyValuePair<string, T>(name, value);
        }

        /// <summary>
        /// The status list goes onto the inherited status tab and the other controls onto the
        /// cabinet tab; each resource key must match an entry in the resource file.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CabinetActions));
            _tabPageCabinet = new TabPage { Name = "_tabPageCabinet" };
            _labelName = new Label { Name = "_labelName" };
            _labelNameCabinet = new Label { Name = "_labelNameCabinet", UseMnemonic = false };
            _labelAction = new Label { Name = "_labelAction" };
            _comboBoxAction = new ComboBox { Name = "_comboBoxAction", DropDownStyle = ComboBoxStyle.DropDownList };
            _labelUnlockTime = new Label { Name = "_labelUnlockTime" };
            _comboBoxUnlockTime = new ComboBox { Name = "_comboBoxUnlockTime", DropDownStyle = ComboBoxStyle.DropDownList };
            _buttonExecute = new Button { Name = "_buttonExecute" };
            _listBoxStatus = new ListBox { Name = "_listBoxStatus" };
            SuspendLayout();
            resources.ApplyResources(_tabPageCabinet, "_tabPageCabinet");
            resources.ApplyResources(_labelName, "_labelName");
            resources.ApplyResources(_labelNameCabinet, "_labelNameCabinet");
            resources.ApplyResources(_labelAction, "_labelAction");
            resources.ApplyResources(_comboBoxAction, "_comboBoxAction");
            resources.ApplyResources(_labelUnlockTime, "_labelUnlockTime");
            resources.ApplyResources(_comboBoxUnlockTime, "_comboBoxUnlockTime");
            resources.ApplyResources(_buttonExecute, "_buttonExecute");
            resources.ApplyResources(_listBoxStatus, "_listBoxStatus");
            _tabPageCabinet.Controls.AddRange(new Control[] { _labelName, _labelNameCabinet, _labelAction, _comboBoxAction, _labelUnlockTime, _comboBoxUnlockTime, _buttonExecute });
            _TabPageStatus.Controls.Add(_listBoxStatus);
            _TabControlActions.TabPages.Add(_tabPageCabinet);
            resources.ApplyResources(this, "$this");
            Name = "CabinetActions";
            ResumeLayout(false);
        }
    }
}
