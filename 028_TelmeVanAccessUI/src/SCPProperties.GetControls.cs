using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Utilities;

namespace TelmeVan.AccessUI {
	/// <include file='Access.uixml' path='docs/type[@Name="SCPProperties"]/*' />
	public partial class SCPProperties : TelmeVan.Access.Common.PropertiesBase {

		/// <include file='Access.uixml' path='docs/method[@name="PropertiesBase.GetControls"]/*' />
		protected override void GetControls() {
			try {
				// if on an invisible tab, switch to visible (more importantly: valid) tab
				if (_TabControlProperties.SelectedTab != _TabPageMain) {
					_TabControlProperties.SelectedTab = _TabPageMain;

					_FormValidator.Validate();

					if (!_FormValidator.IsValid)
						return;
				}

				//validation
				//zero validation errors assumed
				bool save = true;

				ScpType scpType = (ScpType)Convert.ToInt32(_comboBoxScpType.SelectedValue);

				var pmType = _controller.SCPType == (int) Access.Common.ScpType.RalvariaEnergyManager && scpType != ScpType.RalvariaEnergyManager;
				var inputBlockType = _controller.SCPType != (int) Access.Common.ScpType.RalvariaEnergyManager && _controller.SCPType != -1 && scpType == ScpType.RalvariaEnergyManager;

				if (inputBlockType && _controller.SCPSios != null) {
					if (_controller.SCPSios.Cast<SIO>().Any(s => s.SIOType_ID != (int) SIOType.OnboardReaders &&
																 s.SIOType_ID != (int) SIOType.ODIN &&
																 s.SIOType_ID != (int) SIOType.RE104 &&
																 s.SIOType_ID != (int) SIOType.RE104_RACKARMOR_RA104)) {
						DeleteDialogResult result = _controller.SCPSios.DeleteDialog();
						if (result.Result != DialogResult.OK) {
							return;
						}
					}
				}

				var hasCelsius = DoesIoBoardTypeExist(SIOType.Celsius) || DoesIoBoardTypeExist(SIOType.Celsius8Int) || DoesIoBoardTypeExist(SIOType.CelsiusV2);

				var controllerHasCelsius = scpType == ScpType.Standard ||
										   scpType == ScpType.Keypad ||
										   scpType == ScpType.Duplex ||
										   scpType == ScpType.RalvariaEnergyManager;

				var mustDeleteCelsius = hasCelsius && controllerHasCelsius;

				var controllerIsOldInputOrOutBoard = _controller.SCPType == (int)Access.Common.ScpType.Type20Controller ||
													 _controller.SCPType == (int)Access.Common.ScpType.Type20ControllerV2;
				var scpTypeIsOldInputOrOutBoard = scpType == ScpType.Type20Controller || scpType == ScpType.Type20ControllerV2;

				var controllerIsOldOutputBoard = _controller.SCPType == (int)Access.Common.ScpType.S3000_E4 ||
												 _controller.SCPType == (int)Access.Common.ScpType.Other;
				var scpTypeIsOldOutputBoard = scpType == ScpType.S3000_E4 || scpType == ScpType.Other;

				var controllerIsOldInputBoard = _controller.SCPType == (int)Access.Common.ScpType.S3000_E8 ||
												_controller.SCPType == (int)Access.Common.ScpType.OSDPLector2;
				var scpTypeIsOldInputBoard = scpType == ScpType.S3000_E8 || scpType == ScpType.OSDPLector2;

				var hasOldSilverBoardSelected = (controllerIsOldInputOrOutBoard && !scpTypeIsOldInputOrOutBoard) ||
											   (controllerIsOldInputBoard && !scpTypeIsOldInputBoard) ||
											   (controllerIsOldOutputBoard && !scpTypeIsOldOutputBoard);

				var hasOldSilverBoardNewlySelected = (!controllerIsOldInputOrOutBoard && scpTypeIsOldInputOrOutBoard) ||
													(!controllerIsOldOutputBoard && scpTypeIsOldOutputBoard) ||
													(!controllerIsOldInputBoard && scpTypeIsOldInputBoard);

				if (hasOldSilverBoardNewlySelected || mustDeleteCelsius) {
					StringBuilder query = new StringBuilder();
					var promptForACO = false;
					var promptForSydero = false;

					if (mustDeleteCelsius && hasOldSilverBoardNewlySelected && hasOldSilverBoardSelected) {
						query.Append(Access.Common.ResUI.This_controller_has_Sydero_IO_attached_to_it__It_must_be_deleted_to_save_the_controller_changes_);
						query.AppendLine();
						query.AppendLine();
						query.Append(Access.Common.ResUI.Additionally__this_controller_has_an_onboard_I_O_board_attached_to_it___It_must_be_deleted_to_save_the_controller_changes_);
						query.AppendLine();
						query.AppendLine();
						query.Append(Access.Common.ResUI.Delete_all_Sydero_IO_and_the_integrated_I_O_board_);

						promptForACO = true;
						promptForSydero = true;
					}
					else if (!mustDeleteCelsius && hasOldSilverBoardSelected) {
						query.Append(ResUI.WarningDeleteOnboardSio);

						promptForACO = true;
					}
					else if (mustDeleteCelsius && !hasOldSilverBoardNewlySelected) {
						query.Append(Access.Common.ResUI.This_controller_has_Sydero_IO_attached_to_it__It_must_be_deleted_to_save_the_controller_changes_);
						query.AppendLine();
						query.AppendLine();
						query.Append(Access.Common.ResUI.Delete_all_Sydero_IO);

						promptForSydero = true;
					}

					if (promptForACO || promptForSydero) {
						DialogResult result = MessageBox.Show(this, query.ToString(), ResUI.QuestionAreYouSure, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1);
						if (result == DialogResult.Yes) {
							if (promptForACO) {
								DeleteIoBoardForController(GetOnBoardSioType(), true);
							}
							if (promptForSydero) {
								DeleteIoBoardForController(SIOType.Celsius, false);
								DeleteIoBoardForController(SIOType.Celsius8Int, false);
								DeleteIoBoardForController(SIOType.CelsiusV2, false);
							}
						}
						else {
							save = false;
						}
					}
				}
				else if (hasOldSilverBoardSelected || pmType) {
					SIOType? silverBoard = GetOnBoardSioType();

					if (DoesIoBoardTypeExist(silverBoard)) {
						DialogResult result = MessageBox.Show(this, ResUI.WarningDeleteOnboardSio, ResUI.QuestionAreYouSure, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1);
						if (result == DialogResult.Yes) {
							DeleteIoBoardForController(silverBoard, true);
						}
						else {
							save = false;
						}
					}
				}

				if (save) {
					//if something changes, set the underlying object property
					_controller.Name = _TextBoxName.Text.Trim();
					_controller.Description = _TextBoxDescription.Text.Trim();

					_controller.SCPType = ((int)scpType);
					ScpType actualScpType = (ScpType)_controller.SCPType;
					_controller.TimeZoneRegionId = _comboBoxGmtRegion.SelectedValue.ToString();

					_controller.UnassignHolidays =
						new List<int>(_listBoxAvailHolidays.Items.Count);
					for (int i = 0; i < _listBoxAvailHolidays.Items.Count; ++i) {
						DataRowView rowView = (DataRowView)_listBoxAvailHolidays.Items[i];
						_controller.UnassignHolidays.Add(Convert.ToInt32(rowView["Holiday_ID"]));
					}

					_controller.AssignHolidays =
						new List<int>(_listBoxAssignedHoliday.Items.Count);
					for (int i = 0; i < _listBoxAssignedHoliday.Items.Count; ++i) {
						DataRowView rowView = (DataRowView)_listBoxAssignedHoliday.Items[i];
						_controller.AssignHolidays.Add(Convert.ToInt32(rowView["Holiday_ID"]));
					}

					if (actualScpType == ScpType.RalvariaEnergyManager) {
						if (inputBlockType) {
							_controller.AddRalvariaCollection();
						}
						return;
					}

					// overwatch and ip addressing settings for controller types that support them
					if (actualScpType == ScpType.S3000_E4 ||
						actualScpType == ScpType.Other ||
						actualScpType == ScpType.MercuryV2 ||
						actualScpType == ScpType.HoneywellVision ||
						actualScpType == ScpType.Type20Controller ||
						actualScpType == ScpType.Type20ControllerV2 ||
						actualScpType == ScpType.RackArmor ||
						actualScpType == ScpType.OSDPLector ||
						actualScpType == ScpType.OSDPLector2) {

						if (actualScpType == ScpType.OSDPLector2) {
							try {
								if (_chbxOverwatch.Checked) {
									var (password, salt) = MicrosoftDataProtectionAPIHelper.EncryptString(_txtbxOverwatchPW.Text);
									_controller.OverwatchEnabled = true;
									_controller.OverwatchUsername = _txtbxOverwatchLogin.Text;
									_controller.OverwatchPassword = password;
									_controller.OverwatchPasswordVector = salt;
									_controller.OverwatchMqtt = Convert.ToInt32(_txtbxOverwatchMQTT.Text);
								}
								else {
									_controller.OverwatchEnabled = false;
								}
							}
							catch (Exception e) {
								e.WriteToTrace();
								throw;
							}
						}

						AddressingMode addressingMode =
							(AddressingMode)(short)(int)_comboBoxAddressingMode.SelectedValue;
						if (addressingMode == AddressingMode.IpDhcp) {
							var ipRanges =
								(from DataGridViewRow rowCurrent in _dataGridViewIpRanges.Rows
								 select (IpAddressRange)rowCurrent.Tag).ToList();
							_controller.IpRanges = ipRanges;
						}
						else {
							//clear out the list
							_controller.IpRanges.Clear();
						}

						//if there is a change in addressing mode, update the boards that are ip-capable
						if (_controller.IpAddressingMode != addressingMode) {
							if (addressingMode != AddressingMode.IpManual) {
								var ipBoards = from SIO s in _controller.SCPSios
											   where (s.SIOType_ID ==
													  (int)SIOType.Ctana2IpReader) ||
													 (s.SIOType_ID ==
													  (int)
													  SIOType.
														  CtanaHidSeceraReaderModule)
											   select s;
								foreach (SIO sb in ipBoards) {
									sb.IpAddress = null;
									sb.Update();
								}
							}

							if (addressingMode != AddressingMode.IpFixed) {
								var ipBoards = from SIO s in _controller.SCPSios
											   where (s.SIOType_ID ==
													  (int)SIOType.Ctana2IpReader) ||
													 (s.SIOType_ID ==
													  (int)
													  SIOType.
														  CtanaHidSeceraReaderModule)
											   select s;
								foreach (SIO sb in ipBoards) {
									if (addressingMode == AddressingMode.IpDhcp) {
										//if we have a list of IpAddressRanges
										if (_controller.IpRanges != null && _controller.IpRanges.Any()) {
											//for each IpAddressRange, loop through all the IpAddressRangeItems and check if an address is available
											foreach (var range in _controller.IpRanges) {
												foreach (var ipRange in range.AvailableIpAddressRanges()) {
													//if the address has been found, stop
													sb.IpAddress = ipRange.StartAddress;
													if (sb.IpAddress != null)
														break;
												}

												//if the address has been found, stop
												if (sb.IpAddress != null)
													break;
											}
										}
									}
									sb.Update();
								}
							}
							_controller.IpAddressingMode = addressingMode;

						}
					}

					//transactions to keep
					_controller.TransBuffer = Convert.ToInt32(_textBoxTransactionsToKeep.Text.Trim());

					//physical address
					_controller.PhysicalAddress = Convert.ToInt16(_textBoxPhysicalAddress.Text.Trim());

					//retry count
					_controller.RetryCount = Convert.ToInt16(_textBoxRetryCount.Text.Trim());

					//offline time
					_controller.OfflineTime = Convert.ToInt32(_textBoxOfflineTime.Text.Trim());

					//poll delay
					_controller.PollDelay = Convert.ToInt32(_textBoxPollDelay.Text.Trim());

					//comm string aka number
					if ((_channelCommType == CommType.TCPIP) || (_channelCommType == CommType.Virtual)) {
						string ipAddress = ParseIp(_maskedTextBoxIpAddress.Text.Trim())?.ToString() + ".";
						_controller.CommString = ipAddress + _textBoxPort.Text.Trim();
					}
					else {
						_controller.CommString = _textBoxCommString.Text.Trim();
					}

					//password
					_controller.Password = _textBoxPassword.Text.Trim();

					//alternate port stuff
					if (_checkBoxAltPortEnable.Checked) {
						_controller.AltPortEnable = 1;
					}
					else {
						_controller.AltPortEnable = 0;
					}

					_controller.AltRetryCount = Convert.ToInt16(_textBoxAltRetryCount.Text.Trim());
					_controller.AltCommType = Convert.ToInt16(_comboBoxAltCommType.SelectedValue);
					_controller.AltPollDelay = Convert.ToInt32(_textBoxAltPollDelay.Text.Trim());

					if (_controller.AltCommType == (int)CommType.TCPIP ||
						_controller.AltCommType == (int)CommType.Virtual) {
						if (_checkBoxAltPortEnable.Checked) {
							string ipAddressAlt =
								ParseIp(_maskedTextBoxIpAddressAlt.Text.Trim())?.ToString() + ".";
							_controller.AltCommString =
								ipAddressAlt + _textBoxAltPortNumber.Text.Trim();
						}
					}
					else {
						_controller.AltCommString = _textBoxAltCommString.Text;
					}

					_controller.AltPortNumber = Convert.ToInt16(_textBoxAltPortNumber.Text.Trim());

					var oldIsDownstreamEnabled = _controller.IsDownstreamEnabled;
					_controller.IsDownstreamEnabled = _checkBoxEnableDownstream.Checked;

					if (oldIsDownstreamEnabled != _controller.IsDownstreamEnabled) {
						if (actualScpType == ScpType.Type20Controller || actualScpType == ScpType.Type20ControllerV2) {
							HandleDownstreamCommunicationEnabledChange(_controller.IsDownstreamEnabled);
						}
					}

					//baud rate
					_controller.MSPBaudRate = Convert.ToInt32(_comboBoxMspBaudRate.SelectedValue);

					//msp reply time out
					_controller.MSPReplyTimeOut = Convert.ToInt16(_textBoxMspReplyTimeOut.Text.Trim());

					//card database
					_controller.CardDatabase_ID =
						Convert.ToInt16(_comboBoxCardDatabase.SelectedValue);

					if (_checkBoxAltPortEnable.Checked) {
						LinkNode site = _controller.Link.Parent.Parent;

						if (site.AccessObjectLink == null) {
							site.AccessObjectLink = LinkNodeManager.CreateAccessObject(site);
						}

						LinkNode channels = site.Parent;
						if (channels.AccessCollectionLink == null) {
							channels.AccessCollectionLink =
								LinkNodeManager.CreateAccessCollection(channels);
						}

						Channel channel = (Channel)site.AccessObjectLink;
						ChannelCollection channelCollection =
							(ChannelCollection)channels.AccessCollectionLink;

						if (_controller.RedundantChannel.ChannelId == -1) {
							int nextChannelId =
								AccessCommonLookup.FindNextSmallintDatabaseID("Channel",
																			  "Channel_ID");

							if (nextChannelId != -1) {
								_controller.RedundantChannel =
									new Channel(nextChannelId, channel.SiteId, true, channelCollection);
							}
						}

						_controller.RedundantChannel.Name = channel.Name +
															ResConstants.ScpPropertiesRedundant;
						_controller.RedundantChannel.Description = channel.Description +
																   ResConstants
																	   .ScpPropertiesRedundant;
						_controller.RedundantChannel.ComputerName = channel.ComputerName;
						_controller.RedundantChannel.BaudRateId = 38400;
						_controller.RedundantChannel.CommTypeId =
							Convert.ToInt32(_comboBoxAltCommType.SelectedValue);

						_controller.RedundantChannel.ModemName =
							_textBoxModemName.Text.Trim();

						_controller.RedundantChannel.PortNumber =
							_textBoxRedundantChannelPort.Text.Trim();

						_controller.RedundantChannel.RtsModeId =
							Convert.ToInt32(_comboBoxRtsMode.SelectedValue);

						_controller.RedundantChannel.ScpReplyTimeout =
							_textBoxScpReplyTimeout.Text.Trim();

						_controller.RedundantChannel.TcpRetryConnectInterval =
							_textBoxTcpIpRetryConnect.Text.Trim();
					}
					_controller.EnablePolling = (actualScpType != ScpType.RalvariaEnergyManager) && chkEnablePolling.Checked;

					_controller.EnablePollingHasChanged = !(_controller.EnablePolling ==
						Premisys.SCP.Read(_controller.SCP_ID).IsPolling);

					if (_controller.SCPType == (short)ScpType.RackArmor) {
						_controller.GenerateFullRack = _comboBoxGenerateRackType.SelectedIndex == 1;
						_controller.GenerateHalfRack = _comboBoxGenerateRackType.SelectedIndex == 2;
					}
				}
			}

			catch (Exception exception) {
				exception.WriteToTrace();
				AccessUIException propertySaveException =
					new AccessUIException(Access.Common.Constant.ExceptionFailAccessBoPropertySave,
										  exception);
				if (AppContext.One.ExHandler.Handle(propertySaveException)) {
					throw propertySaveException;
				}
			}
		}

		/// <include file='Access.uixml' path='docs/method[@name="PropertiesBase.SelectTabInError"]/*' />
		protected override void SelectTabInError() {
			if (!_requiredFieldValidatorMspReplyTimeOut.IsValid ||
				!_rangeValidatorMspReplyTimeOut.IsValid) {
				_TabControlProperties.SelectedTab = _tabPageMsp;
			}
			else if (!_customValidatorIpRanges.IsValid) {
				_TabControlProperties.SelectedTab = _tabPageDhcp;
			}
			else {
				base.SelectTabInError();
			}
		}

		/// <summary> Handles SelectedIndexChanged Event for ScpType combo box </summary>
		/// <include file='Access.uixml' path='docs/event[@name="comboBoxScpType_SelectedIndexChanged"]/*' />
		private void _comboBoxScpType_SelectedIndexChanged(object sender, EventArgs e) {
			try {
				_groupBaudRateAlert.Visible = false;

				//populate memory combo box if selected controller is not ralvariaEnergyManager
				DataRowView rowView = (DataRowView)_comboBoxScpType.SelectedItem;
				if (rowView != null) {
					short scpTypeId = Convert.ToInt16(rowView["SCPType_ID"]);
					ScpType scpType = (ScpType)scpTypeId;

					if (scpType != ScpType.RalvariaEnergyManager) {
						DataSet memories = LoadMemoryCombo(scpTypeId);

						_comboBoxScpMemory.DisplayMember = "Name";
						_comboBoxScpMemory.ValueMember = "Memory_ID";
						_comboBoxScpMemory.DataSource = memories.Tables[0].DefaultView;

						if (_controller.Memory_ID != -1) {
							_comboBoxScpMemory.SelectedValue = _controller.Memory_ID;
						}
						else {
							_comboBoxScpMemory.SelectedIndex = 0;
						}
					}

					SetUiVisibilityForRalvaria(true);
					SetUiVisibilityForRackArmor(true);
					_checkBoxEnableDownstream.Visible = (scpType == ScpType.Type20Controller || scpType == ScpType.Type20ControllerV2);

					LoadComboBoxMspBaudRate(scpType);

					if (scpType == ScpType.Type20Controller ||
						scpType == ScpType.Type20ControllerV2 ||
						scpType == ScpType.S3000_E4 ||
						scpType == ScpType.Other ||
						scpType == ScpType.MercuryV2 ||
						scpType == ScpType.HoneywellVision ||
						scpType == ScpType.OSDPLector ||
						scpType == ScpType.OSDPLector2) {
						//add Dhcp tab
						if (!_TabControlProperties.TabPages.Contains(_tabPageDhcp)) {
							if (_TabControlProperties.TabPages.Contains(_tabPagePermissions)) {
								int index = _TabControlProperties.TabPages.IndexOf(_tabPagePermissions);
								_TabControlProperties.TabPages.Insert(index, _tabPageDhcp);
							}
							else {
								_TabControlProperties.TabPages.Add(_tabPageDhcp);
							}
						}
					}
					else if (scpType == ScpType.RackArmor) {
						if (!_TabControlProperties.TabPages.Contains(_tabPageDhcp)) {
							if (_TabControlProperties.TabPages.Contains(_tabPagePermissions))
							{
								int index = _TabControlProperties.TabPages.IndexOf(_tabPagePermissions);
								_TabControlProperties.TabPages.Insert(index, _tabPageDhcp);
							}
							else
							{
								_TabControlProperties.TabPages.Add(_tabPageDhcp);
							}
						}

						//configure additional rack armor UI components
						SetUiVisibilityForRackArmor(false);
					}
					else if (scpType == ScpType.RalvariaEnergyManager) {
						//configure additional ralvaria UI components
						SetUiVisibilityForRalvaria(false);
					}
					else {
						//remove dhcp tab
						if (_TabControlProperties.TabPages.Contains(_tabPageDhcp)) {
							_TabControlProperties.TabPages.Remove(_tabPageDhcp);
						}
					}

					//alt communications
					if (scpType == ScpType.Duplex ||
						scpType == ScpType.S3000_E4 ||
						scpType == ScpType.Other ||
						scpType == ScpType.MercuryV2 ||
						scpType == ScpType.HoneywellVision ||
						scpType == ScpType.OSDPLector ||
						scpType == ScpType.OSDPLector2) {
						if (AppContext.One.IsPremiSysIDAccessPro ||
							AppContext.One.IsPremiSysIDAccessProNoBadging) {
							_groupBoxAltPort.Visible = true;
						}
						else {
							_groupBoxAltPort.Visible = false;
						}
					}
					else {
						_groupBoxAltPort.Visible = false;
					}

					FilterRedundantPortChannelTypes(scpType);

					if (scpType == ScpType.MercuryV2 ||		//v7.04 (2010) and higher will not support v5.46 or earlier controllers.
						scpType == ScpType.HoneywellVision) { //v7.50(2011) and higher will not support these
						_groupBaudRateAlert.Visible = true;
					}

					chkEnablePolling.Visible = scpType != ScpType.RalvariaEnergyManager;

					if (scpType == ScpType.OSDPLector2) {
						_chbxOverwatch.Enabled = true;
						_chbxOverwatch.Visible = true;
						_pnlOverwatch.Visible = true;
						if (_chbxOverwatch.Checked) {
							_pnlOverwatch.Enabled = true;
						}
						else {
							_pnlOverwatch.Enabled = false;
							_txtbxOverwatchMQTT.Text = OverWatchPort;
						}
					}
					else {
						_chbxOverwatch.Enabled = false;
						_chbxOverwatch.Visible = false;
						_pnlOverwatch.Enabled = false;
						_pnlOverwatch.Visible = false;
					}
				}
			}
			catch (Exception exception) {
				AppContext.One.ExHandler.Handle(exception);
				HandlePropertiesDialogError();
			}
		}

		/// <summary> Swaps IP Address field between enabled and disabled and visa versa</summary>
		/// <include file='Access.uixml' path='docs/event[@name="checkBoxAltPortEnable_CheckedChanged"]/*' />
		private void _checkBoxAltPortEnable_CheckedChanged(object sender, EventArgs e) {
			try {
				//if alt port is enabled, allow editing of all of its fields
				if (_checkBoxAltPortEnable.Checked) {
					_textBoxAltCommString.Enabled = true;
					_textBoxAltPollDelay.Enabled = true;
					_textBoxAltPortNumber.Enabled = true;
					_textBoxAltRetryCount.Enabled = true;
					_comboBoxAltCommType.Enabled = true;

					_maskedTextBoxIpAddressAlt.Enabled = true;
					_textBoxRedundantChannelPort.Enabled = true;
					_labelRedundantChannelPort.Enabled = true;
					_textBoxScpReplyTimeout.Enabled = true;
					_labelReplyTimeout.Enabled = true;
					_textBoxTcpIpRetryConnect.Enabled = true;
					_labelTcpIpRetryConnect.Enabled = true;
					_textBoxModemName.Enabled = true;
					_labelModemName.Enabled = true;
					_comboBoxRtsMode.Enabled = true;
					_labelRtsMode.Enabled = true;
				}
				else {
					_textBoxAltCommString.Enabled = false;
					_textBoxAltPollDelay.Enabled = false;
					_textBoxAltPortNumber.Enabled = false;
					_textBoxAltRetryCount.Enabled = false;
					_comboBoxAltCommType.Enabled = false;
					_maskedTextBoxIpAddressAlt.Enabled = false;
					_textBoxRedundantChannelPort.Enabled = false;
					_labelRedundantChannelPort.Enabled = false;
					_textBoxScpReplyTimeout.Enabled = false;
					_labelReplyTimeout.Enabled = false;
					_textBoxTcpIpRetryConnect.Enabled = false;
					_labelTcpIpRetryConnect.Enabled = false;
					_textBoxModemName.Enabled = false;
					_labelModemName.Enabled = false;
					_comboBoxRtsMode.Enabled = false;
					_labelRtsMode.Enabled = false;
				}
			}
			catch (Exception exception) {
				AppContext.One.ExHandler.Handle(exception);
				HandlePropertiesDialogError();
			}
		}

		/// <summary> Handles Changes to Comboboxes Selected Value</summary>
		/// <include file='Access.uixml' path='docs/event[@name="comboBoxAltPortCommType_SelectedIndexChanged"]/*' />
		[Localizable(false)]
		private void _comboBoxAltCommType_SelectedIndexChanged(object sender, EventArgs e) {
			try {
				CommType commType = (CommType)Convert.ToInt16(_comboBoxAltCommType.SelectedValue);

				if ((commType == CommType.TCPIP) || (commType == CommType.Virtual)) {
					_labelAltPollDelay.Visible = true;
					_textBoxAltPollDelay.Visible = true;
					_labelAltPortNumber.Visible = true;
					_textBoxAltPortNumber.Visible = true;
					_labelAltCommString.Text = Access.Common.ResUI.IP;
					_textBoxAltCommString.Visible = false;
					_maskedTextBoxIpAddressAlt.Visible = true;
					_labelTcpIpRetryConnect.Visible = true;
					_textBoxTcpIpRetryConnect.Visible = true;

				}
				else {
					_labelAltPollDelay.Visible = false;
					_textBoxAltPollDelay.Visible = false;
					_labelAltPortNumber.Visible = false;
					_textBoxAltPortNumber.Visible = false;
					_labelAltCommString.Text = Access.Common.ResUI.CommString;
					_textBoxAltCommString.Visible = true;
					_maskedTextBoxIpAddressAlt.Visible = false;
					_labelTcpIpRetryConnect.Visible = false;
					_textBoxTcpIpRetryConnect.Visible = false;
				}

				if ((commType == CommType.DialIn) || (commType == CommType.DialOutOnly) ||
					(commType == CommType.DialInOut)) {
					_labelModemName.Visible = true;
					_textBoxModemName.Visible = true;
				}
				else {
					_labelModemName.Visible = false;
					_textBoxModemName.Visible = false;
					_textBoxModemName.Text = "0";
				}

				if (commType == CommType.Serial ||
					commType == CommType.DialIn ||
					commType == CommType.DialOutOnly ||
					commType == CommType.DialInOut) {
					_labelRtsMode.Visible = true;
					_comboBoxRtsMode.Visible = true;
				}
				else {
					_labelRtsMode.Visible = false;
					_comboBoxRtsMode.Visible = false;
				}

				//ScpReplyTimeout - Base value is changes based on Comm Type.
				//user can change value in multiples of 100s within their comm type and it remains saved while they are in the dialog
				int scpReplyTimeOut = 0;

				var scpReplyTimeOutTextBoxResult = int.TryParse(_textBoxScpReplyTimeout.Text ?? "0", out scpReplyTimeOut);

				if (commType == CommType.Serial) {
					if (scpReplyTimeOutTextBoxResult == false ||
						(Convert.ToInt32(_textBoxScpReplyTimeout.Text) > 400 ||
						Convert.ToInt32(_textBoxScpReplyTimeout.Text) < 200)) {
						_textBoxScpReplyTimeout.Text = 200.ToString(CultureInfo.InvariantCulture);
					}
				}
				else {
					if (scpReplyTimeOutTextBoxResult == false ||
						(Convert.ToInt32(_textBoxScpReplyTimeout.Text) < 600 ||
						Convert.ToInt32(_textBoxScpReplyTimeout.Text) > 5000)) {
						_textBoxScpReplyTimeout.Text = 2500.ToString(CultureInfo.InvariantCulture);
					}
				}

				//RedundantChannel Port -  Stores either comm port or tcp ipport but still stores it as chanel.portnumber regardless
				if (commType == CommType.Serial || commType == CommType.Virtual) {
					_labelRedundantChannelPort.Visible = true;
					_textBoxRedundantChannelPort.Visible = true;

					if (commType == CommType.Serial) {
						_labelRedundantChannelPort.Text = Access.Common.ResUI.CommPort;

						if (!string.IsNullOrEmpty(_textBoxRedundantChannelPort.Text)) {
							int commPort = 1;
							int.TryParse(_textBoxRedundantChannelPort.Text, out commPort);

							if ((commPort < 1 || commPort > 255)) {
								commPort = 1;
							}

							_textBoxRedundantChannelPort.Text = commPort.ToString(CultureInfo.InvariantCulture);
						}
					}
					else {
						_labelRedundantChannelPort.Text = Access.Common.ResUI.TCPIPPort;

						if (!string.IsNullOrEmpty(_textBoxRedundantChannelPort.Text)) {
							int tcpIpPort;
							int.TryParse(_textBoxRedundantChannelPort.Text, out tcpIpPort);

							if ((tcpIpPort < 0 || tcpIpPort > 65535)) {
								tcpIpPort = 6004;
							}

							_textBoxRedundantChannelPort.Text = tcpIpPort.ToString(CultureInfo.InvariantCulture);
						}
					}
				}
				else if (commType == CommType.DialIn || commType == CommType.DialOutOnly ||
						 commType == CommType.DialInOut || commType == CommType.TCPIP) {
					_labelRedundantChannelPort.Visible = false;
					_textBoxRedundantChannelPort.Visible = false;
					_textBoxRedundantChannelPort.Text = "0";
				}

				//populate textbox with the redundantChannel's TcpRetryConnectInterval value.
				_textBoxTcpIpRetryConnect.Text =
					_controller.RedundantChannel.TcpRetryConnectInterval ??
					string.Empty;

				if (commType == CommType.TCPIP) {
					if (bool.Parse(AppContext.One.Settings.ShowAdvancedUI)) {
						_labelTcpIpRetryConnect.Visible = true;
						_textBoxTcpIpRetryConnect.Visible = true;
					}

				}
				else {
					//hide the span of teh label and texbox for TcpRetryConnect if the commType is not TCPIP
					_labelTcpIpRetryConnect.Visible = false;
					_textBoxTcpIpRetryConnect.Visible = false;
					_textBoxTcpIpRetryConnect.Text = "0";
				}
			}
			catch (Exception exception) {
				AppContext.One.ExHandler.Handle(exception);
				HandlePropertiesDialogError();
			}
		}

		/// <summary> Handles Changes to Comboboxes Selected Value</summary>
		/// <include file='Access.uixml' path='docs/event[@name="comboBoxCardDatabase_SelectedIndexChanged"]/*' />
		private void _comboBoxCardDatabase_SelectedIndexChanged(object sender, EventArgs e) {
			_cardDatabaseSummary.CardDBId =
				Convert.ToInt16(_comboBoxCardDatabase.SelectedValue);
		}

	}

}
