/*
 * Fills the controller properties dialog from `_controller` and narrows which controller types the
 * user may pick. It counts the attached SIOs by type and builds a DataView row-filter string over
 * the SCP-type lookup table in stages. First comes a type-specific filter based on the SIO counts.
 * That filter is then replaced or extended by controller counts read from the system database, and
 * finally ANDed with exclusions for channel type, licence flags, edit mode and ICS. The method
 * then binds the combos and text boxes and sets control visibility from the channel communication
 * type, edit mode and app settings. `ReadParentChannelType` must run before any `_channelCommType`
 * test, and exceptions go to `AppContext.One.ExHandler`, which decides whether they are rethrown.
 * `LoadFilterableControls` binds the card database combo and both holiday lists to
 * permission-filtered views.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Security;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.LookupTables;
using TelmeVan.Utilities;

namespace TelmeVan.AccessUI;

public partial class SCPProperties : PropertiesBase
{
    /// <summary>
    /// Loading stops at the first exception, so any control after that point keeps whatever value
    /// it already had.
    /// </summary>
    [Localizable(false)] protected override void LoadControls()
    {
        try
        {
            // These flags record whether the type list was forced down to a single Telsaris or ICS
            // entry; later steps use them to hide UI the same way as for a controller of that
            // type.
            var isRackArmor = false;
            var isRalvaria = false;
            _TextBoxName.Text = _controller.Name;
            _TextBoxDescription.Text = _controller.Description;

            var controllerType = (ScpType)_controller.SCPType;

            var dataTableScptypeLookup = Lookup.GetDataTableLookup("ID_SCPTypeRead");
            // SIOs with SIOType_ID 87 or 143 go into pcProNetSioCount and every other SIO into
            // ethernetSioOrMbusIpCount. When SCPSios is null both stay zero, and none of the type
            // branches below then adds anything to the filter.
            var pcProNetSioCount = 0;
            var ethernetSioOrMbusIpCount = 0;
            if (_controller.SCPSios is not null)
            {
                foreach (SIO mSio in _controller.SCPSios)
                {
                    if (mSio.SIOType_ID is 87 or 143)
                    {
                        pcProNetSioCount++;
                    }
                    else
                    {
                        ethernetSioOrMbusIpCount++;
                    }
                }
            }

            // Holds a DataView RowFilter expression on SCPType_ID; while it stays empty, no row of
            // the lookup is excluded.
            var filter = new StringBuilder();
            if (controllerType is ScpType.DualReaderUpgradableToQuadReader or ScpType.TripleReader)
            {
                // Do nothing, hic sunt leones
            }
            else if (controllerType == ScpType.DualReader)
            {
                // For a DualReader, 8 or fewer SIOs add nothing. With 10 SIOs, M5 and M5PoE are
                // excluded. With 40 SIOs, the list is limited to DualReader, QuadReader, Mercury
                // and Network.
                if (ethernetSioOrMbusIpCount > 8)
                {
                    if (ethernetSioOrMbusIpCount <= 32)
                    {
                        filter.AppendFormat("{0} <> {1} AND {2} <> {3}", "SCPType_ID", (int)ScpType.M5, "SCPType_ID", (int)ScpType.M5PoE);
                    }
                    else
                    {
                        filter.AppendFormat("{0} = {1} OR {0} = {2} OR {0} = {3} OR {0} = {4}", "SCPType_ID", (int)ScpType.DualReader, (int)ScpType.QuadReader, (int)ScpType.Mercury, (int)ScpType.Network);
                    }
                }
            }
            else if (controllerType is ScpType.M5 or ScpType.M5PoE)
            {
                // Do nothing
            }
            else if (controllerType is ScpType.M2FourReader or ScpType.EightDoorIO or ScpType.Undefined or ScpType.PC)
            {
                // Taken only when at least one SIO has type 87 or 143 and no more than 33 others
                // are attached. For example, 2 and 20 limit the list to M2FourReader, QuadReader,
                // Mercury, Network and EightDoorIO, which fill placeholders {1} to {5}.
                if ((ethernetSioOrMbusIpCount > 33 || pcProNetSioCount != 0) && ethernetSioOrMbusIpCount <= 33 && pcProNetSioCount > 0)
                {
                    filter.AppendFormat("{0} = {1} OR {0} = {2} OR {0} = {3} OR {0} = {4} OR {0} = {5}", "SCPType_ID", (int)ScpType.M2FourReader, (int)ScpType.QuadReader, (int)ScpType.Mercury, (int)ScpType.Network, (int)ScpType.EightDoorIO, (int)ScpType.Undefined, (int)ScpType.PC);
                }
            }
            else if (controllerType is ScpType.QuadReader or ScpType.Mercury or ScpType.Network)
            {
                // Nothing is added when there are at most 32 other SIOs and no 87/143 SIO. Exactly
                // 32 others with 1 to 63 of type 87/143, or fewer than 32 with any, give the
                // five-type list. For example, 40 others with none gives four types, and 40 with
                // some gives three.
                if (ethernetSioOrMbusIpCount > 32 || pcProNetSioCount != 0)
                {
                    if (ethernetSioOrMbusIpCount == 32 && pcProNetSioCount > 0 && pcProNetSioCount < 64)
                    {
                        filter.AppendFormat("{0} = {1} OR {0} = {2} OR {0} = {3} OR {0} = {4} OR {0} = {5}", "SCPType_ID", (int)ScpType.M2FourReader, (int)ScpType.QuadReader, (int)ScpType.Mercury, (int)ScpType.Network, (int)ScpType.EightDoorIO, (int)ScpType.Undefined, (int)ScpType.PC);
                    }
                    else if (ethernetSioOrMbusIpCount < 32 && pcProNetSioCount > 0)
                    {
                        filter.AppendFormat("{0} = {1} OR {0} = {2} OR {0} = {3} OR {0} = {4} OR {0} = {5}", "SCPType_ID", (int)ScpType.M2FourReader, (int)ScpType.QuadReader, (int)ScpType.Mercury, (int)ScpType.Network, (int)ScpType.EightDoorIO, (int)ScpType.Undefined, (int)ScpType.PC);
                    }
                    else if (ethernetSioOrMbusIpCount > 32 && pcProNetSioCount == 0)
                    {
                        filter.AppendFormat("{0} = {1} OR {0} = {2} OR {0} = {3} OR {0} = {4}", "SCPType_ID", (int)ScpType.DualReader, (int)ScpType.QuadReader, (int)ScpType.Mercury, (int)ScpType.Network);
                    }
                    else if (ethernetSioOrMbusIpCount > 32 && pcProNetSioCount > 0)
                    {
                        filter.AppendFormat("{0} = {1} OR {0} = {2} OR {0} = {3}", "SCPType_ID", (int)ScpType.QuadReader, (int)ScpType.Mercury, (int)ScpType.Network);
                    }
                }
            }

            var telsarisCount = 0;
            var m5Count = 0;
            var telsarisCountOriginal = 0;
            var m5CountOriginal = 0;
            // The context is opened on the system database connection string and disposed once the
            // four counts are read. The counts that test SCP_ID leave the controller being edited
            // out of the total.
            using (var controllers = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Get how many Ralvaria is added to channel.
                telsarisCount = controllers.SCPs.Count(s => s.Channel_ID == _controller.ChannelId && s.SCPType_ID == (int)ScpType.Telsaris &&
                                                            s.SCP_ID != _controller.SCP_ID);

                // Counts every controller on this channel, of any type, including the one being
                // edited.
                telsarisCountOriginal = controllers.SCPs.Count(s => s.Channel_ID == _controller.ChannelId);

                // Counts non-Telsaris controllers across the whole SCPs table, not just this
                // channel; it is compared with the "SCPS" maximum when adding a new controller.
                m5Count = controllers.SCPs.Count(s => s.SCPType_ID != (int)ScpType.Telsaris);

                // Counts the other ICS controllers on this channel.
                m5CountOriginal = controllers.SCPs.Count(s => s.Channel_ID == _controller.ChannelId && s.SCPType_ID == (int)ScpType.ICS && s.SCP_ID != _controller.SCP_ID);
            }
            // If there is a Ralvaria controller added to Channel, the only item 
            // that is available in the UI is Ralvaria.
            if (telsarisCount > 0 || (IsEditMode && _controller.SCPType == (int)ScpType.Telsaris) || (!IsEditMode && m5Count >= AccessCommonLookup.ReadMaxCount("SCPS")))
            {
                // Clear discards the SIO-based filter so that only Telsaris remains. Example:
                // adding a new controller once m5Count reaches ReadMaxCount("SCPS") leaves
                // Telsaris as the only choice.
                filter.Clear();
                filter.AppendFormat("{0} = {1}", "SCPType_ID", (int)ScpType.Telsaris);
                isRalvaria = true;
            }
            else if (m5CountOriginal > 0 || (IsEditMode && _controller.SCPType == (int)ScpType.ICS))
            {
                // Same pattern for ICS: triggered when the channel already has another ICS
                // controller or the edited controller is ICS.
                filter.Clear();
                filter.AppendFormat("{0} = {1}", "SCPType_ID", (int)ScpType.ICS);
                isRackArmor = true;
            }
            else if ((telsarisCountOriginal > 1 && (telsarisCount == 0 || m5CountOriginal == 0)) || (IsEditMode && _controller.SCPType != -1 && _controller.SCPType is not ((int)ScpType.Telsaris or (int)ScpType.ICS)))
            {
                // This branch keeps the SIO-based filter and adds exclusions for Telsaris and ICS.
                // Starting from empty, it yields "SCPType_ID <> x AND SCPType_ID <> y".
                if (filter.Length > 0)
                {
                    // AppendFormat with an empty argument array appends the literal text. The
                    // length check prevents a leading " AND ", which would make the RowFilter
                    // expression fail to parse.
                    filter.AppendFormat(" AND ", []);
                }

                filter.AppendFormat("{0} <> {1}", "SCPType_ID", (int)ScpType.Telsaris);
                if (filter.Length > 0)
                {
                    filter.AppendFormat(" AND ", []);
                }

                filter.AppendFormat("{0} <> {1}", "SCPType_ID", (int)ScpType.ICS);
            }

            // Get channel type
            ReadParentChannelType();

            // Filter again if channel type is not serial or network.
            if (_channelCommType != CommType.ModemSerial && _channelCommType != CommType.TcpIp)
            {
                // Only the first AND needs the guard: once the ICS term is written the filter is
                // non-empty, so the later separators are appended unconditionally.
                if (filter.Length > 0)
                {
                    filter.AppendFormat(" AND ", []);
                }

                filter.AppendFormat("{0} <> {1}", "SCPType_ID", (int)ScpType.ICS);

                filter.AppendFormat(" AND ", []);
                filter.AppendFormat("{0} <> {1}", "SCPType_ID", (int)ScpType.Network);
                filter.AppendFormat(" AND ", []);
                filter.AppendFormat("{0} <> {1}", "SCPType_ID", (int)ScpType.EightDoorIO);
                filter.AppendFormat(" AND ", []);
                filter.AppendFormat("{0} <> {1}", "SCPType_ID", (int)ScpType.M5PoE);
                filter.AppendFormat(" AND ", []);
                filter.AppendFormat("{0} <> {1}", "SCPType_ID", (int)ScpType.Undefined);
            }

            // ModemSerial channels pass the check above but still land here, so Mercury is removed
            // for them too.
            if (_channelCommType != CommType.TcpIp)
            {
                if (filter.Length > 0)
                {
                    filter.AppendFormat(" AND ", []);
                }

                // filter Mercury because it only supports TCP/IP
                filter.AppendFormat("{0} <> {1}", "SCPType_ID", (int)ScpType.Mercury);
            }

            // filter Mercury is PremiSys ID is not on
            if (!AppContext.One.IsPremiSysIDAccessPro && !AppContext.One.IsPremiSysIDAccessProNoBadging)
            {
                // Mercury can be excluded by several of these steps; repeated "<>" terms on the
                // same value leave the result unchanged.
                if (filter.Length > 0)
                {
                    filter.AppendFormat(" AND ", []);
                }

                filter.AppendFormat("{0} <> {1}", "SCPType_ID", (int)ScpType.Mercury);
            }

            // Always filter Mercury controller if it is edit mode and controller's type isn't Mercury
            if (IsEditMode && controllerType != ScpType.Mercury)
            {
                // When editing, a non-Mercury controller cannot be switched to Mercury. A Mercury
                // controller gets "= Mercury" ANDed on, so at most that one type can remain in the
                // list.
                if (filter.Length > 0)
                {
                    filter.AppendFormat(" AND ", []);
                }

                filter.AppendFormat("{0} <> {1}", "SCPType_ID", (int)ScpType.Mercury);
            }
            else if (IsEditMode && controllerType == ScpType.Mercury)
            {
                if (filter.Length > 0)
                {
                    filter.AppendFormat(" AND ", []);
                }

                filter.AppendFormat("{0} = {1}", "SCPType_ID", (int)ScpType.Mercury);
            }

            if (filter.Length > 0)
            {
                filter.AppendFormat(" AND ", []);
            }

            // ICS is excluded unconditionally here, after all the branches above.
            filter.AppendFormat("{0} <> {1}", "SCPType_ID", (int)ScpType.ICS);

            var dv = dataTableScptypeLookup.DefaultView;
            if (filter.Length > 0)
            {
                // Builds a separate view with the row filter, no sort and current rows only,
                // leaving the lookup table and its DefaultView unchanged.
                dv = new DataView(dataTableScptypeLookup, filter.ToString(), string.Empty, DataViewRowState.CurrentRows);
            }

            // The display and value members are set before DataSource so the binding uses them as
            // soon as the list is attached.
            _comboBoxScpType.DisplayMember = "Name";
            _comboBoxScpType.ValueMember = "SCPType_ID";
            _comboBoxScpType.DataSource = dv;

            // The time-zone list comes from the operating system; the stored region id is selected
            // at 238, after the list is bound.
            var timeZoneInfos = TimeZoneInfo.GetSystemTimeZones();
            _comboBoxGmtRegion.DisplayMember = "DisplayName";
            _comboBoxGmtRegion.ValueMember = "Id";
            _comboBoxGmtRegion.DataSource = timeZoneInfos;

            // The baud-rate list is bound here, before the stored MSPBaudRate is selected further
            // down.
            LoadComboBoxMspBaudRate(controllerType);

            _comboBoxGmtRegion.SelectedValue = _controller.TimeZoneRegionId;

            // A new controller (SCPType -1) gets the second entry preselected when the list has at
            // least two rows; index 0 is skipped.
            if (_controller.SCPType == -1)
            {
                if (_comboBoxScpType.Items.Count > 1)
                {
                    _comboBoxScpType.SelectedIndex = 1;
                }
            }
            else
            {
                _comboBoxScpType.SelectedValue = _controller.SCPType;
            }

            // Invariant culture keeps these numbers independent of the user's locale settings.
            _textBoxPhysicalAddress.Text = _controller.PhysicalAddress.ToString(CultureInfo.InvariantCulture);

            _textBoxRetryCount.Text = _controller.RetryCount.ToString(CultureInfo.InvariantCulture);

            _textBoxOfflineTime.Text = _controller.OfflineTime.ToString(CultureInfo.InvariantCulture);

            _textBoxPollDelay.Text = _controller.PollDelay.ToString(CultureInfo.InvariantCulture);

            if (_channelCommType != CommType.ModemSerial && _channelCommType != CommType.TcpIp)
            {
                _labelPortDelay.Visible = false;
                _textBoxPollDelay.Visible = false;
            }

            // Channels that are neither ModemSerial nor TcpIp show the raw comm string. The other
            // two split it into IP and port fields, and Discover is enabled only when adding a
            // controller.
            if (_channelCommType != CommType.ModemSerial && _channelCommType != CommType.TcpIp)
            {
                _textBoxCommString.Text = _controller.CommString;
                _textBoxCommString.Visible = true;
                _maskedTextBoxIpAddress.Visible = false;
                _textBoxPort.Visible = false;
                _buttonDiscover.Visible = false;
            }
            else
            {
                _textBoxCommString.Visible = false;
                _labelCommString.Text = Access.Common.ResUI._IP___Port_;
                _maskedTextBoxIpAddress.Visible = true;
                _textBoxPort.Visible = true;
                _buttonDiscover.Visible = true;
                _buttonDiscover.Enabled = !IsEditMode;

                var ipAddress = string.Empty;
                var ipPort = string.Empty;
                // The empty initial values are replaced by the out parameters.
                GetIpAddressAndPort(_controller.CommString, out ipAddress, out ipPort);
                _maskedTextBoxIpAddress.Text = ipAddress;
                _textBoxPort.Text = ipPort;
            }

            _textBoxPassword.Text = _controller.Password;

            // The alternate comm-type list is prepared here because its SelectedValue is read at
            // 300. The handler is called directly because assigning Checked raises CheckedChanged
            // only when the value actually changes.
            FilterRedundantPortChannelTypes(controllerType);
            _checkBoxAltPortEnable.Checked = Convert.ToBoolean(_controller.AltPortEnable);
            _checkBoxAltPortEnable_CheckedChanged(null, null);

            _textBoxAltRetryCount.Text = Convert.ToString(_controller.AltRetryCount);

            _textBoxAltPollDelay.Text = Convert.ToString(_controller.AltPollDelay);

            // Convert.ToInt16 returns 0 when nothing is selected, so that case follows whichever
            // branch a CommType value of 0 selects.
            if (Convert.ToInt16(_comboBoxAltCommType.SelectedValue) != (int)CommType.TcpIp &&
                Convert.ToInt16(_comboBoxAltCommType.SelectedValue) != (int)CommType.ModemSerial)
            {
                _labelAltPollDelay.Visible = false;
                _textBoxAltPollDelay.Visible = false;
                _textBoxAltCommString.Text = _controller.AltCommString;
                _textBoxAltCommString.Visible = true;
                _maskedTextBoxIpAddressAlt.Visible = false;
            }
            else
            {
                _textBoxAltCommString.Visible = false;
                _maskedTextBoxIpAddressAlt.Visible = true;
                _labelAltCommString.Text = Access.Common.ResUI._IP___Port_;

                var ipAddress = string.Empty;
                var ipPort = string.Empty;
                GetIpAddressAndPort(_controller.AltCommString, out ipAddress, out ipPort);
                // Only the address is used here; the alternate port comes from AltPortNumber at
                // 321.
                _maskedTextBoxIpAddressAlt.Text = ipAddress;
            }

            _textBoxAltPortNumber.Text = Convert.ToString(_controller.AltPortNumber);

            _checkBoxEnableDownstream.Visible = controllerType is ScpType.M5 or ScpType.M5PoE;
            // The handler is detached while the stored value is assigned, so loading does not run
            // the user-change logic; it is reattached immediately afterwards.
            _checkBoxEnableDownstream.CheckedChanged -= _checkBoxEnableDownstream_CheckedChanged;
            _checkBoxEnableDownstream.Checked = _controller.IsDownstreamEnabled;
            _checkBoxEnableDownstream.CheckedChanged += _checkBoxEnableDownstream_CheckedChanged;

            _comboBoxMspBaudRate.SelectedValue = _controller.MSPBaudRate;

            _textBoxMspReplyTimeOut.Text = Convert.ToString(_controller.MSPReplyTimeOut);

            // -1 selects the row whose CardDatabase_ID is -1, if the bound list contains one.
            if (_controller.CardDatabase_ID == -1)
            {
                _comboBoxCardDatabase.SelectedValue = -1;
            }
            else
            {
                _comboBoxCardDatabase.SelectedValue = _controller.CardDatabase_ID;
            }

            // The summary takes the id from the combo, not from `_controller`; with nothing
            // selected, Convert.ToInt16 yields 0.
            _cardDatabaseSummary.CardDBId = Convert.ToInt16(_comboBoxCardDatabase.SelectedValue);

            // A TransBuffer of -1 means "not set", so DefaultTransBuffer is shown instead.
            _textBoxTransactionsToKeep.Text = _controller.TransBuffer == -1 ? DefaultTransBuffer : _controller.TransBuffer.ToString(CultureInfo.InvariantCulture);

            _scpSummary.ScpId = _controller.SCP_ID;

            // The memory and summary tabs are removed every time this method runs.
            _TabControlProperties.Controls.Remove(_tabPageMemory);
            _TabControlProperties.Controls.Remove(_tabPageSummary);

            // Every control on the card database tab is hidden first, then only the combo and its
            // label are shown again.
            foreach (Control control in _tabPageCardDatabase.Controls)
            {
                control.Visible = false;
            }

            _comboBoxCardDatabase.Visible = true;
            _labelCardDatabase.Visible = true;

            if (AppContext.One.IsPremiSysIDAccess || AppContext.One.IsPremiSysIDAccessNoBadging)
            {
                _groupBoxAltPort.Visible = false;
            }

            // bool.Parse throws on any text other than true or false (in any casing). The general
            // catch below then handles it, and the remaining controls are not loaded.
            if (!bool.Parse(AppContext.One.Settings.ShowAdvancedUI))
            {
                _labelReplyTimeout.Visible = false;
                _labelTcpIpRetryConnect.Visible = false;
                _textBoxScpReplyTimeout.Visible = false;
                _textBoxTcpIpRetryConnect.Visible = false;
            }
            else
            {
                _labelReplyTimeout.Visible = true;

                // In advanced mode, a TcpIp alternate comm type shows the retry-connect pair; any
                // other type shows the reply-timeout box instead.
                if (Convert.ToInt16(_comboBoxAltCommType.SelectedValue) == (int)CommType.TcpIp)
                {
                    _labelTcpIpRetryConnect.Visible = true;
                    _textBoxTcpIpRetryConnect.Visible = true;
                }
                else
                {
                    _textBoxScpReplyTimeout.Visible = true;
                    _textBoxTcpIpRetryConnect.Visible = false;
                }
            }

            LookupTable.SetLookupTableToCombobox(_comboBoxRtsMode, LookupTable.RtsMode);

            // These fields come from the controller's RedundantChannel values, after the RTS mode
            // list has been bound.
            _comboBoxRtsMode.SelectedValue = _controller.RedundantChannel.RtsModeId;

            _textBoxModemName.Text = _controller.RedundantChannel.ModemName;

            _textBoxRedundantChannelPort.Text = _controller.RedundantChannel.PortNumber;

            _textBoxScpReplyTimeout.Text = _controller.RedundantChannel.ScpReplyTimeout;

            _textBoxTcpIpRetryConnect.Text = _controller.RedundantChannel.TcpRetryConnectInterval;

            BuildIpAddressRangeGridView();

            // True only when some SIO has type 143. A null SCPSios yields null, and "== true"
            // turns that into false. When true, the addressing-mode entry with ID 0 is left out.
            var hideMercuryDhcp = _controller.SCPSios?.Cast<SIO>().Any(sio => sio.SIOType_ID == 143) == true;
            // The handler is detached during rebinding so that changing the data source does not
            // run it. It is reattached before the stored mode is selected, and SetDhcpUiVisible is
            // called directly in case the selection did not change.
            _comboBoxAddressingMode.SelectedIndexChanged -= _comboBoxAddressingMode_SelectedIndexChanged;
            LookupTable.SetLookupTableToCombobox(_comboBoxAddressingMode,
                LookupTable.AddressingMode.Where(s => s.ID != 0 || (s.ID == 0 && !hideMercuryDhcp))
                    .ToArray());
            _comboBoxAddressingMode.SelectedIndexChanged += _comboBoxAddressingMode_SelectedIndexChanged;
            _comboBoxAddressingMode.SelectedValue = (int)_controller.IpAddressingMode;
            SetDhcpUiVisible(_controller.IpAddressingMode);

            // The listed IP-based types get their range grid populated. Every other type loses the
            // DHCP tab; the Contains check makes removal happen only while the tab is present.
            switch (controllerType)
            {
                case ScpType.M2FourReader:
                case ScpType.QuadReader:
                case ScpType.M5:
                case ScpType.Mercury:
                case ScpType.Network:
                case ScpType.EightDoorIO:
                case ScpType.M5PoE:
                case ScpType.ICS:
                    PopulateIpAddressRangeGridView();
                    break;
                default:
                    if (_TabControlProperties.TabPages.Contains(_tabPageDhcp))
                    {
                        _TabControlProperties.TabPages.Remove(_tabPageDhcp);
                    }

                    break;
            }

            // A list forced to Telsaris hides the same UI as a controller that already has the
            // Telsaris type.
            if (controllerType == ScpType.Telsaris || isRalvaria)
            {
                SetUiVisibilityForRalvaria(false);
            }

            if (controllerType == ScpType.ICS || isRackArmor)
            {
                SetUiVisibilityForRackArmor(false);
                if (IsEditMode)
                {
                    _labelGenerateRacks.Visible = false;
                    _comboBoxGenerateRackType.Visible = false;
                }
            }

            // Only users in the DisableControllerPolling role can change polling. New controllers
            // start checked unless their type is Telsaris; edited ones show the stored flag.
            chkEnablePolling.Enabled = Thread.CurrentPrincipal.IsInRole(RoleName.DisableControllerPolling);
            chkEnablePolling.Text = ResUI.EnablePolling;
            chkEnablePolling.Visible = controllerType != ScpType.Telsaris && !isRalvaria;
            chkEnablePolling.Checked = !IsEditMode ? _controller.SCPType != (int)ScpType.Telsaris : _controller.EnablePolling;

            // With Overwatch enabled, decryption has its own try block. Otherwise a decryption
            // failure reaches the outer catch. Both paths trace the error and wrap it with the
            // same exception constant.
            if (controllerType == ScpType.Undefined && _controller.OverwatchEnabled)
            {
                _chbxOverwatch.Checked = true;
                _chbxOverwatch.Visible = true;
                try
                {
                    _txtbxOverwatchLogin.Text = _controller.OverwatchUsername;
                    _txtbxOverwatchPW.Text = MicrosoftDataProtectionAPIHelper.DecryptToString(_controller.OverwatchPassword, _controller.OverwatchPasswordVector);
                    _txtbxOverwatchMQTT.Text = _controller.OverwatchMqtt.ToString();
                }
                catch (Exception ex)
                {
                    ex.WriteToTrace();
                    var exAccessUi = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);

                    if (AppContext.One.ExHandler.Handle(exAccessUi))
                    {
                        throw exAccessUi;
                    }
                }
            }
            else if (controllerType == ScpType.Undefined)
            {
                _chbxOverwatch.Visible = true;
                _txtbxOverwatchLogin.Text = _controller.OverwatchUsername;
                _txtbxOverwatchPW.Text = MicrosoftDataProtectionAPIHelper
                    .DecryptToString(_controller.OverwatchPassword, _controller.OverwatchPasswordVector);
                _txtbxOverwatchMQTT.Text = _controller.OverwatchMqtt.ToString();
            }
        }
        catch (IDDataException ex)
        {
            if (AppContext.One.ExHandler.Handle(ex))
            {
                throw;
            }
        }
        catch (Exception ex)
        {
            ex.WriteToTrace();
            var exAccessUi = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);

            if (AppContext.One.ExHandler.Handle(exAccessUi))
            {
                throw exAccessUi;
            }
        }
    }

    /// <summary>
    /// Rows of the card database and holiday lookups are filtered by the permission helper, keyed
    /// on the entity type names below.
    /// </summary>
    [Localizable(false)] protected override void LoadFilterableControls()
    {
        var cardDatabaseType = typeof(CardDatabase).ToString();
        var holidayType = typeof(Holiday).ToString();

        _comboBoxCardDatabase.DisplayMember = "Name";
        _comboBoxCardDatabase.ValueMember = "CardDatabase_ID";
        _comboBoxCardDatabase.DataSource =
            SecurityPermissionHelper.CreateFilteredView(Lookup.GetDataTableLookup("ID_CardDatabaseLookup"),
                "CardDatabase_ID", cardDatabaseType);

        if (_controller.CardDatabase_ID == -1)
        {
            _comboBoxCardDatabase.SelectedValue = -1;
        }
        else
        {
            _comboBoxCardDatabase.SelectedValue = _controller.CardDatabase_ID;
        }

        // In the GetScpAssigned result, holidays with SCP_ID -1 are unassigned and those above -1
        // are assigned. Both views read the same table.
        var filterUnassigned = $"{"SCP_ID"} = -1";
        var filterAssigned = $"{"SCP_ID"} > -1";
        var dataSet = Lookup.GetScpAssigned(_controller.SCP_ID, "ID_HolidayLookup");

        var unassignDefaultView = SecurityPermissionHelper.CreateFilteredView(dataSet.Tables[0], "Holiday_ID", holidayType, filterUnassigned);

        var assignDefaultView = SecurityPermissionHelper.CreateFilteredView(dataSet.Tables[0], "Holiday_ID", holidayType, filterAssigned);

        _listBoxAvailHolidays.DisplayMember = "Name";
        _listBoxAvailHolidays.ValueMember = "SCP_ID";

        // Holiday lists already held on the controller take precedence over the database views;
        // with none present, the views are bound.
        if (_controller.DefaultAvailableHolidays != null)
        {
            _listBoxAvailHolidays.DataSource = _controller.DefaultAvailableHolidays;
        }
        else
        {
            _listBoxAvailHolidays.DataSource = unassignDefaultView;
        }

        _listBoxAssignedHoliday.DisplayMember = "Name";
        _listBoxAssignedHoliday.ValueMember = "SCP_ID";

        if (_controller.DefaultAssignHolidays != null)
        {
            _listBoxAssignedHoliday.DataSource = _controller.DefaultAssignHolidays;
        }
        else
        {
            _listBoxAssignedHoliday.DataSource = assignDefaultView;
        }
    }
}
