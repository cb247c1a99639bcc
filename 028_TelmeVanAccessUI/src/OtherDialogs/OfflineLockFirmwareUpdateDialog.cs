/*
 * Lets the user switch the firmware-update flag on or off for one lock, for every lock under a
 * site, or for every lock in the system. The constructor stores the namespace and node ids and
 * then calls LoadCurrentUpdateStatus, which reads the current UpdateFirmware values from the
 * database, sets the radio buttons and label text, and records the starting state in
 * _updateEnabledOnLoad. When Ok is pressed, SaveUpdateChanges compares the chosen radio button
 * with that recorded state and writes UpdateFirmware on the matching AccessControlReaders rows.
 * Loading and saving each open their own PremisysDataContext. Cancel closes the dialog without
 * writing anything.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.AccessUI.Properties;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.OtherDialogs
{
    using Resources = TelmeVan.AccessUI.Properties.Resources;
    public sealed partial class OfflineLockFirmwareUpdateDialog : Form
    {
        /// <summary>
        /// Chooses the load and save branch. A value outside the three handled namespaces loads
        /// nothing, shows counts of 0 and 0, and saves nothing.
        /// </summary>
        private readonly short _namespaceId;
        /// <summary>
        /// For a single lock this is the reader's ACR_ID, and for a site it is the parent node id.
        /// SitePc ignores it.
        /// </summary>
        private readonly short _nodeId;

        /// <summary>
        /// Example: 3 enabled and 2 disabled gives null, so any choice is saved. 0 enabled and 4
        /// disabled gives false. With no locks at all, both counts are 0, which also gives false.
        /// </summary>
        private bool? _updateEnabledOnLoad; //null means no state, because we updated multiple, not a single one / has some already enabled, some already disabled

        public OfflineLockFirmwareUpdateDialog(short namespaceId, short nodeId, string name)
        {
            InitializeComponent();
            // Removes the title-bar buttons, leaving Ok, Cancel and Escape (through CancelButton)
            // to end the dialog.
            ControlBox = false;

            _namespaceId = namespaceId;
            _nodeId = nodeId;

            // A whitespace-only name still replaces the text, but the next line hides the panel
            // anyway.
            if (!string.IsNullOrEmpty(name))
                _lTarget.Text = name;

            _pnlTargetInfo.Visible = !string.IsNullOrWhiteSpace(name);

            // This must run after the ids are assigned, because the queries read them.
            LoadCurrentUpdateStatus();
        }

        private void LoadCurrentUpdateStatus()
        {
            using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                //"Lock" untyped query (root node includes nameSpace + name)
                AccessControlReader lock_ = null; //hoist for checking this.UpdateFirmware below
                // Both counts stay 0 in the single-lock branch, where the label text comes from
                // lock_ instead.
                int enabledCount = 0;
                int disabledCount = 0;
                switch (_namespaceId)
                {
                    case (short) NameSpaceTypeEnum.AccessControlReader: //"Lock"
                    case (short) NameSpaceTypeEnum.OfflineLock:

                        // Unlike the group queries, this lookup does not filter on VirtualLock. If
                        // no row matches, lock_ stays null and the dialog shows the count text
                        // with 0 and 0.
                        lock_ = dc.AccessControlReaders.FirstOrDefault(s => s.ACR_ID == _nodeId);
                        break;

                    case (short) NameSpaceTypeEnum.SitePcSite:

                        // Only the group branches relabel the radio buttons. They also leave both
                        // unchecked, so the user must pick one before anything is saved.
                        _radioButtonEnable.Text = Resources.FirmwareUpdateScheduleDialog_LoadCurrentUpdateStatus_Enable_all_for_this_site;
                        _radioButtonDisable.Text = Resources.FirmwareUpdateScheduleDialog_LoadCurrentUpdateStatus_Disable_all_for_this_site;

                        // Matches readers configured as VirtualLock, whose node is in either lock
                        // namespace and whose parent is this site. Only the boolean flags are
                        // fetched.
                        var siteLockUpdateFirmwareEnabledSettings = (from node in dc.Nodes
                                                                     join acr in dc.AccessControlReaders on node.Node_ID equals acr.ACR_ID
                                                                     where
                                                                             acr.Reader_Cfg_ID == (int) AccessControlHardware.VirtualLock &&
                                                                             (node.NameSpace_ID == (int) NameSpaceTypeEnum.AccessControlReader || node.NameSpace_ID == (int) NameSpaceTypeEnum.OfflineLock) &&
                                                                             node.Parent_Node_ID == _nodeId
                                                                     select acr.UpdateFirmware).ToList();

                        // Example: flags [true, false, true] give enabledCount 2 and disabledCount
                        // 1.
                        enabledCount = siteLockUpdateFirmwareEnabledSettings.Count(s => s);
                        disabledCount = siteLockUpdateFirmwareEnabledSettings.Count(s => !s);
                        break;

                    case (short) NameSpaceTypeEnum.SitePc:

                        _radioButtonEnable.Text = Resources.FirmwareUpdateScheduleDialog_LoadCurrentUpdateStatus_Enable_All;
                        _radioButtonDisable.Text = Resources.FirmwareUpdateScheduleDialog_LoadCurrentUpdateStatus_Disable_All;

                        var allLockUpdateFirmwareEnabledSettings = (from node in dc.Nodes
                                                                    join acr in dc.AccessControlReaders on node.Node_ID equals acr.ACR_ID
                                                                    where
                                                                            acr.Reader_Cfg_ID == (int) AccessControlHardware.VirtualLock &&
                                                                            (node.NameSpace_ID == (int) NameSpaceTypeEnum.AccessControlReader || node.NameSpace_ID == (int) NameSpaceTypeEnum.OfflineLock)
                                                                    select acr.UpdateFirmware).ToList();

                        enabledCount = allLockUpdateFirmwareEnabledSettings.Count(s => s);
                        disabledCount = allLockUpdateFirmwareEnabledSettings.Count(s => !s);
                        break;
                }

                // For a single lock, exactly one radio button starts checked, so Ok with no change
                // hits the early return in SaveUpdateChanges.
                if (lock_ != null)
                {
                    _updateEnabledOnLoad = lock_.UpdateFirmware;
                    _radioButtonEnable.Checked = lock_.UpdateFirmware;
                    _radioButtonDisable.Checked = !lock_.UpdateFirmware;
                    _labelLockCounts.Text = string.Format(Resources.FirmwareUpdateScheduleDialog_LoadCurrentUpdateStatus_This_lock_currently_has_firmware_update__0_,
                                            lock_.UpdateFirmware ? ResUI.MaintenanceServiceLoggingEnabled : ResUI.MaintenanceServiceLoggingDisabled);
                }
                else
                {
                    // The "\n" fills placeholder {2}, which puts the disabled count on its own
                    // line.
                    _labelLockCounts.Text = string.Format(Resources.FirmwareUpdateScheduleDialog_LoadCurrentUpdateStatus__0__lock_s__have_firmware_update_enabled_and__2__1__lock_s__have_firmware_update_disabled,
                                                            enabledCount, disabledCount, "\n");

                    _updateEnabledOnLoad = (enabledCount > 0 && disabledCount > 0) ? null : (bool?)(enabledCount > 0);
                }
            }
        }

        private void _buttonOk_Click(object sender, EventArgs e)
        {
            SaveUpdateChanges();
            // If SaveUpdateChanges throws, these lines are skipped and the dialog stays open.
            DialogResult = DialogResult.OK;
            Close();
        }

        private void SaveUpdateChanges()
        {
            // Skips writing when nothing is chosen, or when the choice equals a known starting
            // state. Example: the state loaded as true and Enable is still checked, so nothing is
            // written. When the state is null because the locks were mixed, either choice is
            // written.
            if (        (!_radioButtonEnable.Checked && !_radioButtonDisable.Checked)                                           //User didn't set anything.
                     || (_updateEnabledOnLoad != null && (_radioButtonEnable.Checked == _updateEnabledOnLoad))  ) //User clicked the same setting as was there originally
            {
                return;
            }

            using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                //"Lock" untyped query (root node includes nameSpace + name)
                switch (_namespaceId)
                {
                    case (short) NameSpaceTypeEnum.AccessControlReader:  //"Lock"
                    case (short) NameSpaceTypeEnum.OfflineLock:

                        // The reader is read again in a new context so the change is tracked. A
                        // row deleted since loading means nothing is saved.
                        var reader = dc.AccessControlReaders.FirstOrDefault(s => s.ACR_ID == _nodeId);
                        if (reader != null)
                        {
                            reader.UpdateFirmware = _radioButtonEnable.Checked;
                            dc.SubmitChanges();
                        }
                        break;

                    case (short) NameSpaceTypeEnum.SitePcSite:

                        // Uses the same filter as the load query, but selects whole rows so that
                        // one SubmitChanges call writes every changed flag.
                        var siteLocks = (from node in dc.Nodes
                                 join acr in dc.AccessControlReaders on node.Node_ID equals acr.ACR_ID
                                 where
                                             acr.Reader_Cfg_ID == (int) AccessControlHardware.VirtualLock &&
                                             (node.NameSpace_ID == (int) NameSpaceTypeEnum.AccessControlReader || node.NameSpace_ID == (int) NameSpaceTypeEnum.OfflineLock) &&
                                             node.Parent_Node_ID == _nodeId
                                 select acr).ToList();

                        siteLocks.ForEach(s =>
                        {
                            s.UpdateFirmware = _radioButtonEnable.Checked;
                        });

                        dc.SubmitChanges();

                        break;

                    case (short) NameSpaceTypeEnum.SitePc:

                        // The node is projected with acr, but only acr is modified.
                        var allLocks = (from node in dc.Nodes
                                 join acr in dc.AccessControlReaders on node.Node_ID equals acr.ACR_ID
                                 where
                                             acr.Reader_Cfg_ID == (int) AccessControlHardware.VirtualLock &&
                                             (node.NameSpace_ID == (int) NameSpaceTypeEnum.AccessControlReader || node.NameSpace_ID == (int) NameSpaceTypeEnum.OfflineLock)
                                 select new { node, acr }).ToList();

                        allLocks.ForEach(s =>
                        {
                            s.acr.UpdateFirmware = _radioButtonEnable.Checked;
                        });

                        dc.SubmitChanges();

                        break;
                }
            }
        }

        private void _buttonCancel_Click(object sender, EventArgs e)
        {
            // Nothing is written on this path.
            DialogResult = DialogResult.Cancel;
            Close();
        }
    }
}
