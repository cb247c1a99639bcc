/*
 * Event handlers and validators for the SCP properties dialog: the memory budget tab, IP address
 * entry helpers, holiday assignment, per-field CustomValidator checks, the DHCP IP range grid, the
 * downstream and addressing-mode toggles, and network discovery. Most handlers read and write form
 * controls directly and consult the shared _controller for the SCP's ID, its SIOs and its stored
 * addressing mode. ParseIp is the common IP parser behind the IP validator, the range editor and
 * discovery. Validators start from e.Valid = true and only set it false. Exceptions in validators
 * go to AppContext.One.ExHandler and then HandleValidationDialogError; other handlers call
 * HandlePropertiesDialogError instead.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Net;
using System.Drawing;
using System.Windows.Forms;
using TelmeVan;
using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.Extensions;
using TelmeVan.Common;
using TelmeVan.CustomValidation;
namespace TelmeVan.AccessUI
{
	public partial class SCPProperties : TelmeVan.Access.Common.PropertiesBase
	{
		/// <summary>
		/// Recomputes the memory budget whenever the tab is entered, and also when the memory size
		/// combo changes. Free memory is total minus configuration, transaction and card memory.
		/// </summary>
		private void _tabPageMemory_Enter(object sender, System.EventArgs e)
		{
			// The combo value is scaled by 1024, so a selected value of 2 gives a total of 2048.
			int intTotal = Convert.ToInt32(_comboBoxScpMemory.SelectedValue) * 1024;
			_labelConfigurationMemoryValue.Text = _scpSummary.ConfMemory.ToString();

			// Each kept transaction costs 16 units, so 100 transactions give 1600. Blank or
			// non-numeric text counts as 0.
			int transSize = 0;
			if (_textBoxTransactionsToKeep.Text!=string.Empty)
			{
				int transactions;
				if (int.TryParse(_textBoxTransactionsToKeep.Text, out transactions))
					transSize = transactions*16;
			}
			_labelTransactionMemoryValue.Text = transSize.ToString();
			
			_labelCardMemoryValue.Text = _cardDatabaseSummary.CardMemory.ToString();
			// Example: 2048 total, 300 configuration, 1600 transactions and 200 card memory leave
			// -52. A negative value is shown in red and anything else in green.
			int intFree = intTotal - _scpSummary.ConfMemory - transSize - _cardDatabaseSummary.CardMemory;
			if (intFree < 0)
			{
				_labelFreeMemoryValue.ForeColor = Color.Red;
				_labelFreeMemoryValue.Text = intFree.ToString();
			}
			else
			{
				_labelFreeMemoryValue.ForeColor = Color.Green;
				_labelFreeMemoryValue.Text = intFree.ToString();
			}

		}


		/// <summary>
		/// Reuses the tab-enter logic so the free-memory figure follows the newly chosen memory
		/// size.
		/// </summary>
		private void _comboBoxScpMemory_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			_tabPageMemory_Enter(sender, e);
		}




		/// <summary>
		/// While the box still holds the untouched default, a click selects the first three
		/// characters so typing replaces the first octet.
		/// </summary>
		private void _maskedTextBoxIpAddress_MouseClick(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			try
			{
				MaskedTextBox textBox = (MaskedTextBox)sender;
				// Any other text leaves the caret where the user clicked.
				if (textBox.Text == IpDefault)
				{
					textBox.Select(0, 3);	// Select the first octet.
				}
			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandlePropertiesDialogError();
			}
		}

		/// <summary>
		/// Pressing '.' jumps the caret to the next dot in the masked text, so a short octet can be
		/// ended early. The handler does not set e.Handled.
		/// </summary>
		private void _maskedTextBoxIpAddress_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			try
			{
				const char cDot = '.';
				if (e.KeyChar == cDot)
				{
					MaskedTextBox textBox = (MaskedTextBox)sender;
					// A caret at or past the end of the text has nothing after it, and the caret
					// is left alone.
					int startSel = textBox.SelectionStart;
					if (startSel <= textBox.Text.Length - 1)
					{
						// The search starts at the caret, so a dot directly under the caret is
						// found at offset 0.
						string emptySegment = textBox.Text.Substring(startSel);
						int indexDot = emptySegment.IndexOf(cDot);
						if (indexDot != -1)
						{
							// The offset is relative to the substring, so the caret position is
							// added back. Example: caret at 1 with the next dot at offset 2 moves
							// the caret to index 3.
							int index = indexDot + startSel;
							textBox.SelectionStart = index;
						}
					}
				}
			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandlePropertiesDialogError();
			}
		}

				/// <summary>
				/// Assigns a holiday to this SCP by writing the SCP's ID into the selected row's
				/// SCP_ID. Both list boxes are then repainted to reflect the change.
				/// </summary>
				private void _buttonAddHoliday_Click(object sender, EventArgs e)
		{
			DataRowView rowView = (DataRowView)_listBoxAvailHolidays.SelectedItem;
			if (rowView != null)
			{
				// The selection is cleared before the row's SCP_ID changes.
				_listBoxAvailHolidays.SelectedIndex = -1;
				rowView["SCP_ID"] = _controller.SCP_ID;
				_listBoxAvailHolidays.Invalidate();
				_listBoxAssignedHoliday.Invalidate();
			}
		}

		/// <summary>
		/// Unassigns a holiday by writing -1 to the row's SCP_ID, the reverse of
		/// _buttonAddHoliday_Click.
		/// </summary>
		private void _buttonRemoveHoliday_Click(object sender, EventArgs e)
		{
			DataRowView rowView = (DataRowView)_listBoxAssignedHoliday.SelectedItem;
			if (rowView != null)
			{
				_listBoxAssignedHoliday.SelectedIndex = -1;
				rowView["SCP_ID"] = -1;
				_listBoxAvailHolidays.Invalidate();
				_listBoxAssignedHoliday.Invalidate();
			}
		}

		/// <summary>
		/// Checks the alternate retry count, but only for ScpType.S300_Two_Readers_Four_Aux with
		/// the alternate port enabled. Otherwise the field passes.
		/// </summary>
		private void _customValidatorAltRetryCount_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
				ScpType scpType = (ScpType)Convert.ToInt16(_comboBoxScpType.SelectedValue);
				if (scpType == ScpType.S300_Two_Readers_Four_Aux && _checkBoxAltPortEnable.Checked)
				{
					string text = _textBoxAltRetryCount.Text.Trim();
					if (text.Length != 0)
					{
						int intRetryCount = -1;
						try
						{
							// Convert.ToInt16 throws on non-numeric text or values beyond 32767.
							// Both cases map to -1, which then fails the range test.
							intRetryCount = Convert.ToInt16(_textBoxAltRetryCount.Text);
						}
						catch
						{
							intRetryCount = -1;
						}
		
					
						// Comparer.Default.Compare(0, x) > 0 means x < 0, so the accepted range is
						// 0 to 32767 inclusive.
						if ((Comparer.Default.Compare(0, intRetryCount) > 0) || (Comparer.Default.Compare(intRetryCount, 32767) > 0))
						{
							e.Valid = false;
							((CustomValidator)sender).ErrorMessage = ResConstants.ValidateScpRetryCount;
				
						}
					}
					else
					{
						// A blank field fails without setting ErrorMessage, so whatever message
						// the validator already holds is shown.
						e.Valid = false;
					}
				}
			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		// Alternate poll delay must be in the range [500, 9999]
		private void _customValidatorAltPollDelay_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
				// The range check runs only for the listed S300 and S3030 types, and only when the
				// alternate port checkbox is ticked.
				ScpType scpType = (ScpType)Convert.ToInt16(_comboBoxScpType.SelectedValue);
                if (scpType == ScpType.S300_Two_Readers_Four_Aux || 
					scpType == ScpType.S300_Two_Readers || 
					scpType == ScpType.S300_One_Reader || 
					scpType == ScpType.S300_Two_Readers_Eight_Aux || 
					scpType == ScpType.S300_One_Reader_Ten_Aux || 
					scpType == ScpType.S300_Two_Readers_Ten_Aux ||
					scpType == ScpType.S3030)
				{
					if (_checkBoxAltPortEnable.Checked)
					{
						string text = _textBoxAltPollDelay.Text.Trim();
						if (text.Length != 0)
						{
							int intAltPollDelay = -1;
							try
							{
								intAltPollDelay = Convert.ToInt32(_textBoxAltPollDelay.Text);
							}
							catch
							{
								intAltPollDelay = -1;
							}

							// Accepts 500 to 9999 inclusive. Unparsable text becomes -1 and is
							// rejected.
							if ((Comparer.Default.Compare(500, intAltPollDelay) > 0) || (Comparer.Default.Compare(intAltPollDelay, 9999) > 0))
							{
								e.Valid = false;
								((CustomValidator)sender).ErrorMessage = ResConstants.ValidateScpAltPollDelay;
							}
						}
						else
						{
							e.Valid = false;
						}
					}
				}
			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		// Alternate comm string may be blank
		private void _customValidatorAltCommString_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
				ScpType scpType = (ScpType)Convert.ToInt16(_comboBoxScpType.SelectedValue);
				// Only ScpType.S300_Two_Readers_Four_Aux with the alternate port enabled is
				// examined, and a blank string is accepted. No path here sets e.Valid to false.
				if (scpType == ScpType.S300_Two_Readers_Four_Aux)
				{
					if (_checkBoxAltPortEnable.Checked)
					{
						string strCommString = _textBoxAltCommString.Text.Trim();
						if (strCommString.Length == 0)
						{
							e.Valid = true;
						}
					}
				}

			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		/// <summary>
		/// Checks the alternate port number for ScpType.S300_Two_Readers_Four_Aux when the
		/// alternate port is enabled. A blank field is rejected.
		/// </summary>
		private void _customValidatorAltPortNumber_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
				ScpType scpType = (ScpType)Convert.ToInt16(_comboBoxScpType.SelectedValue);
				if (scpType == ScpType.S300_Two_Readers_Four_Aux)
				{
					if (_checkBoxAltPortEnable.Checked)
					{
						string strPortNumber = _textBoxAltPortNumber.Text.Trim();
						if (strPortNumber.Length !=0)
						{
							int intPortNumber = -1;
							try
							{
								intPortNumber = Convert.ToInt16(_textBoxAltPortNumber.Text);
							}
							catch
							{
								intPortNumber = -1;
							}
		
					
							// Accepts 0 to 32767. Anything Int16 cannot hold has already become -1
							// through the catch.
							if ((Comparer.Default.Compare(0, intPortNumber) > 0) || (Comparer.Default.Compare(intPortNumber, 32767) > 0))
							{
								e.Valid = false;
								((CustomValidator)sender).ErrorMessage = ResConstants.ValidateScpAltPortNumber;
							}
				
						}
						else
						{
							e.Valid = false;
						}

					}
				}

			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		/// <summary>
		/// Checks the primary retry count for every SCP type. It is required and must fall within 0
		/// to 32767.
		/// </summary>
		private void _customValidatorRetryCount_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
								string text = _textBoxRetryCount.Text.Trim();
								if (text.Length !=0)
								{
									int intRetryCount = -1;
									try{
											// Int16 parsing means "40000" overflows, becomes -1
											// and is reported with the retry-count message.
											intRetryCount = Convert.ToInt16(_textBoxRetryCount.Text);
									}
									catch
									{
										intRetryCount = -1;
									}


									if ((Comparer.Default.Compare(0, intRetryCount) > 0) || (Comparer.Default.Compare(intRetryCount, 32767) > 0))
									{
										e.Valid = false;
										((CustomValidator)sender).ErrorMessage = ResConstants.ValidateScpRetryCount;
									}
								}
								else
									{
										e.Valid = false;
									}

			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		// Poll delay must be in the range [500, 9999]
		private void _customValidatorPollDelay_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
								string text = _textBoxPollDelay.Text.Trim();
								if (text.Length !=0)
								{
									int intPollDelay = -1;
									try{
											intPollDelay = Convert.ToInt32(_textBoxPollDelay.Text);
									}
									catch
									{
										intPollDelay = -1;
									}


									// Int32 parsing is used, so large numbers reach this
									// comparison and are rejected by the 9999 upper bound.
									if ((Comparer.Default.Compare(500, intPollDelay) > 0) || (Comparer.Default.Compare(intPollDelay, 9999) > 0))
									{
										e.Valid = false;
										((CustomValidator)sender).ErrorMessage = ResConstants.ValidateScpPollDelay;
									}
								}
								else
								{
									e.Valid = false;
								}

			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		// Offline time must be in the range [10000, 65000]
		private void _customValidatorOfflineTime_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
								string text = _textBoxOfflineTime.Text.Trim();
								if (text.Length !=0)
								{
									int intOfflineTime = -1;
									try{
											intOfflineTime = Convert.ToInt32(_textBoxOfflineTime.Text);
									}
									catch
									{
										intOfflineTime = -1;
									}


									// Accepts 10000 to 65000. For example, 9999 and 65001 both
									// fail with the offline-time message.
									if ((Comparer.Default.Compare(10000, intOfflineTime) > 0) || (Comparer.Default.Compare(intOfflineTime, 65000) > 0))
									{
										e.Valid = false;
										((CustomValidator)sender).ErrorMessage = ResConstants.ValidateScpOfflineTime;
									}
								}
								else
								{
									e.Valid = false;
								}

			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		/// <summary>
		/// Checks the physical address: required, 0 to 7, and unique among the SCPs under the same
		/// parent link node. DynaLock_1211X is exempt.
		/// </summary>
		private void _customValidatorPhysicalAddr_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;

				//Ignore this DynaLock_1211
				if (Convert.ToInt32(_comboBoxScpType.SelectedValue) == (int)ScpType.DynaLock_1211X) 
					return;


				// A blank address fails without changing the error message. A non-numeric one
				// becomes -1 and fails the range test.
				string text = _textBoxPhysicalAddress.Text.Trim();
				if (text.Length !=0)
				{
					int intPhysicalAddr = -1;
					try{
						intPhysicalAddr = Convert.ToInt32(_textBoxPhysicalAddress.Text);
					}
					catch
					{
						intPhysicalAddr = -1;
					}

					// The uniqueness scan runs only after the 0 to 7 range check passes.
					if ((Comparer.Default.Compare(0, intPhysicalAddr) > 0) || (Comparer.Default.Compare(intPhysicalAddr, 7) > 0))
					{
						e.Valid = false;
						((CustomValidator)sender).ErrorMessage = ResConstants.ValidateScpPhysicalAddressRange;
					}
					else
					{
						/*
						 Validate that the physical address doesn't equal another Scp's. When we're editing
						 an SCP property, the physical address hasn't been saved to the data store, thus is
						 the old one. To accommodate this, use the entered physical address
						 if we're on the Scp in question.
						 */

						List<int> addrList = new List<int>();
						// The address typed for this SCP is substituted for its stored value
						// during the scan.
						int modifiedPhysicalAddressOfScpInQuestion = intPhysicalAddr;
						// Every sibling SCP, this one included, adds its address to addrList. The
						// first repeat marks the field invalid and stops the loop. Example:
						// siblings at 1 and 2 with 2 typed for this SCP fail on the second 2 seen.
						foreach (LinkNode node in _controller.Link.Parent.Children)
						{
							//The access object must exist. Create it from the node's data if it is missing.
							if (node.AccessObjectLink == null)
							{
								// The created access object is stored back on the node, so later
								// scans reuse it.
								node.AccessObjectLink = LinkNodeManager.CreateAccessObject(node);
							}
							
							SCP scp = (SCP)node.AccessObjectLink;
							int physicalAddr = -1;

							// SCPs are matched by SCP_ID, so this SCP's stale stored address is
							// never compared against its own new value.
							if (scp.SCP_ID == _controller.SCP_ID)
							{
								physicalAddr = modifiedPhysicalAddressOfScpInQuestion;
							}
							else
							{
								physicalAddr = scp.PhysicalAddress;
							}

							if (!addrList.Contains(physicalAddr))
								addrList.Add(physicalAddr);
							else
							{
								e.Valid = false;
								((CustomValidator)sender).ErrorMessage = ResConstants.ValidateScpPhysicalAddressUnique;
								break;
							}
						}


					}
				}
				else
				{
					e.Valid = false;
				}
			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		/// <summary>
		/// The communication string may be blank. No path in this method sets e.Valid to false.
		/// </summary>
		private void _customValidatorCommString_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
				string strCommString = _textBoxCommString.Text.Trim();
				if (strCommString.Length == 0)
				{
					e.Valid = true;
				}


			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		/// <summary>
		/// Fails the IP field only when ParseIp throws. A disabled or hidden box is always valid.
		/// </summary>
		private void _customValidatorIpAddress_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
				MaskedTextBox control = (MaskedTextBox)e.ControlToValidate;
				// Hidden or disabled boxes are skipped, so an IP field not in use for the current
				// settings cannot block saving.
				if (control.Enabled && control.Visible)
				{
					IPAddress ipAddress = null;
					try
					{
						// Only the exception matters; the parsed address itself is not kept.
						ipAddress = this.ParseIp(control.Text.Trim());
					}
					catch
					{
						e.Valid = false;
					}
				}
			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}


		/// <summary>
		/// The modem name is required only while its text box is visible.
		/// </summary>
		private void _customValidatorModem_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
				if (_textBoxModemName.Visible)
				{
					string strModemName = _textBoxModemName.Text.Trim();
					if (strModemName.Length == 0)
					{
						e.Valid = false;
					}
				}
			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		/// <summary>
		/// Validates the redundant channel port while its box is visible. The allowed range depends
		/// on the alternate comm type.
		/// </summary>
		private void _customValidatorPort_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
				if (_textBoxRedundantChannelPort.Visible)
				{
					// The comm type comes from the alternate comm type combo, not from the primary
					// channel.
					CommType commType = (CommType)Convert.ToInt16(_comboBoxAltCommType.SelectedValue);
					string strPortNumber = _textBoxRedundantChannelPort.Text.Trim();
					if (strPortNumber.Length !=0)
					{
						int portNumber = -1;
						try
						{
							portNumber = Convert.ToInt32(strPortNumber);
						}
						catch
						{
							portNumber = -1;
						}
					
						//if serial, 1 to 255, if TCP 0 to 65535
						if (commType == CommType.Serial)
						{
							// A serial port must be 1 to 255, so the -1 from unparsable text fails
							// here.
							if(portNumber < 1 || portNumber > 255)
							{
								e.Valid = false;
								((CustomValidator)sender).ErrorMessage = ResConstants.ValidateChannelComPortNumber;
							}
						}
						// A network port must be 0 to 65535. Comm types other than Serial and
						// Network get no range check, so any non-blank text passes for them.
						if (commType == CommType.Network)
						{
							if(portNumber < 0 || portNumber > 65535)
							{
								e.Valid = false;
								((CustomValidator)sender).ErrorMessage = ResConstants.ValidateChannelTcpPortNumber;
							}
						}
					}
					else
					{
						e.Valid = false;
					}

				}
			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		/// <summary>
		/// Validates the SCP reply timeout while visible. Serial channels use the 200 to 400 range
		/// and all other comm types use 600 to 5000.
		/// </summary>
		private void _customValidatorScpReply_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
				if (_textBoxScpReplyTimeout.Visible)
				{
					string strScpReplyTimeout = _textBoxScpReplyTimeout.Text.Trim();
					if (strScpReplyTimeout.Length !=0)
					{

						int scpReplyValue = -1;
						try
						{
							scpReplyValue = Convert.ToInt32(strScpReplyTimeout);
						}
						catch
						{
							scpReplyValue = -1;
						}
						// The defaults and the "other" message apply unless the comm type turns
						// out to be Serial.
						int minValue = 600;
						int maxValue = 5000;
						string validationMessage = ResConstants.ValidateChannelReplyTimeoutOther;
						// Example: 300 passes for Serial but fails for Network, because it is
						// below 600.
						CommType commType = (CommType)Convert.ToInt16(_comboBoxAltCommType.SelectedValue);
						if (commType == CommType.Serial)
						{
							minValue = 200;
							maxValue = 400;
							validationMessage = ResConstants.ValidateChannelReplyTimeoutSerial;
						}

						if ((Comparer.Default.Compare(minValue, scpReplyValue) > 0) || (Comparer.Default.Compare(scpReplyValue, maxValue) > 0))
						{
							e.Valid = false;
							((CustomValidator)sender).ErrorMessage = validationMessage;
						}
					}
					else
					{
						e.Valid = false;
					}
				}
			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		/// <summary>
		/// Validates the TCP/IP retry-connect value while its box is visible. It is required and
		/// must be 10000 to 20000.
		/// </summary>
		private void _customValidatorTcpReply_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;
				if (_textBoxTcpIpRetryConnect.Visible)
				{
					string text = _textBoxTcpIpRetryConnect.Text.Trim();
					if (text.Length !=0)
					{

						int scpReplyValue = -1;
						try
						{
							scpReplyValue = Convert.ToInt32(text);
						}
						catch
						{
							scpReplyValue = -1;
						}
						const int minValue = 10000;
						const int maxValue = 20000;

						if ((Comparer.Default.Compare(minValue, scpReplyValue) > 0) || (Comparer.Default.Compare(scpReplyValue, maxValue) > 0))
						{
							e.Valid = false;
							((CustomValidator)sender).ErrorMessage = ResConstants.ValidateChannelRetryConnect;
						}
					}
					else
					{
						e.Valid = false;
					}
				}
			}
			catch(Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}



		#region General Settings

		/// <summary>
		/// Splits the text on '.', trims each piece and converts it to a byte. A piece that is not
		/// a number throws FormatException, and one above 255 throws OverflowException.
		/// </summary>
		public IPAddress ParseIp(String maskedText)
		{
			//Go thru and strip whitespace from each octet. This is because the user wouldn't have 
			//filled the entire Masked edit box.
			var ipOctets = maskedText.Split('.');
			// Trimming lets a partly filled mask such as "10 " parse as 10.
			var numericIpOctets = ipOctets.Select(octet => Convert.ToByte(octet.Trim()));
			var addressBytes = numericIpOctets.ToArray();

			// IPAddress accepts only 4 or 16 bytes, so a dotted string with another count of parts
			// throws here.
			return new IPAddress(addressBytes);
		}

		#endregion

		#region Other

		/// <summary>
		/// Adds a start/end range to the IP range grid after checking format, reserved end octets,
		/// ordering, and overlap with ranges of other controllers and of this one.
		/// </summary>
		private void _buttonAddRange_Click(object sender, EventArgs e)
		{
			// Earlier errors on both boxes are cleared first, so only problems from this attempt
			// are shown.
			_errorProvider.SetError(_maskedTextBoxStartAddress, string.Empty);
			_errorProvider.SetError(_maskedTextBoxEndAddress, string.Empty);
			try
			{
				var valid = true;
				IPAddress startAddress = null;
				IPAddress endAddress = null;
				try
				{
					startAddress = ParseIp(_maskedTextBoxStartAddress.Text);
					// A first octet of 0, or a last octet of 0 or 255, is rejected as an unusable
					// host address.
					if (startAddress.GetAddressBytes()[0] == 0 || startAddress.GetAddressBytes()[3] == 0 ||
					    startAddress.GetAddressBytes()[3] == 255)
					{
						_errorProvider.SetError(_maskedTextBoxStartAddress, ResUI.ScpIPRangeAddressInvalid);
						valid = false;
					}
				}
				catch
				{
					_errorProvider.SetError(_maskedTextBoxStartAddress, ResUI.ScpIpRangeNotFormattedCorrectly);
					valid = false;
				}
				try
				{
					endAddress = ParseIp(_maskedTextBoxEndAddress.Text);
					if (endAddress.GetAddressBytes()[0] == 0 || endAddress.GetAddressBytes()[3] == 0 ||
					    endAddress.GetAddressBytes()[3] == 255)
					{
						_errorProvider.SetError(_maskedTextBoxEndAddress, ResUI.ScpIPRangeAddressInvalid);
						valid = false;
					}
				}
				catch
				{
					_errorProvider.SetError(_maskedTextBoxEndAddress, ResUI.ScpIpRangeNotFormattedCorrectly);
					valid = false;
				}
				if (valid)
				{
					// The ordering check runs only when both ends parsed and passed the octet
					// checks.
					if (startAddress.CompareTo(endAddress) > 0)
					{
						_errorProvider.SetError(_maskedTextBoxStartAddress, ResUI.ScpIpRangeStartAddressNotBeforeEndAddress);
						_errorProvider.SetError(_maskedTextBoxEndAddress, ResUI.ScpIpRangeStartAddressNotBeforeEndAddress);
					}
					else
					{
						var range = new IpAddressRange(startAddress, endAddress);

						// Ranges already saved for this SCP are excluded here. This SCP's own
						// ranges are checked against the grid instead, which reflects unsaved
						// edits.
						var dhcpRangesExcludingCurrentSCP = SCP.GetAllDhcpRangesExcluding(_controller.SCP_ID);

						foreach (var rangeExisting in dhcpRangesExcludingCurrentSCP)
						{
							// An overlap is found when one of the new range's ends lies inside an
							// existing range, or the new range encloses an existing one.
							if (rangeExisting.IsIpAddressInRange(range.StartAddress) ||
							    rangeExisting.IsIpAddressInRange(range.EndAddress) ||
							    range.IsIpAddressInRange(rangeExisting.StartAddress))
							{
								_errorProvider.SetError(_maskedTextBoxStartAddress,
								                        ResUI.ScpIpRangeOverlapsAnotherController);
								_errorProvider.SetError(_maskedTextBoxEndAddress, ResUI.ScpIpRangeOverlapsAnotherController);
								valid = false;
								break;
							}
						}
						if (valid)
						{
							foreach (DataGridViewRow existingRow in _dataGridViewIpRanges.Rows)
							{
								var existingRange = (IpAddressRange) existingRow.Tag;
								if (existingRange.IsIpAddressInRange(range.StartAddress) ||
								    existingRange.IsIpAddressInRange(range.EndAddress) ||
								    range.IsIpAddressInRange(existingRange.StartAddress))
								{
									_errorProvider.SetError(_maskedTextBoxStartAddress,
									                        ResUI.ScpIpRangeOverlapsRangeOnThisController);
									_errorProvider.SetError(_maskedTextBoxEndAddress,
									                        ResUI.ScpIpRangeOverlapsRangeOnThisController);
									valid = false;
									break;
								}
							}
							if (valid)
							{
								var rowValues = new List<object> {startAddress.ToString(), endAddress.ToString()};

								// The row shows the two address strings.
								int row = _dataGridViewIpRanges.Rows.Add(rowValues.ToArray());
								// The IpAddressRange object is stored in the row's Tag. Removal
								// and _customValidatorIpRanges_Validating read it back from there.
								_dataGridViewIpRanges.Rows[row].Tag = range;
								_maskedTextBoxStartAddress.Text = string.Empty;
								_maskedTextBoxEndAddress.Text = string.Empty;
								_maskedTextBoxStartAddress.Focus();
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandlePropertiesDialogError();
			}
		}

		/// <summary>
		/// Handles the remove-button column. A range with used addresses cannot be removed, and any
		/// other range needs a Yes confirmation.
		/// </summary>
		private void _dataGridViewIpRanges_CellContentClick(object sender, DataGridViewCellEventArgs e)
		{
			try
			{
				if ((e.ColumnIndex != -1) && (e.RowIndex != -1))
				{
					if (e.ColumnIndex == _dataGridViewButtonRemoveRange.Index)
					{
						var row = _dataGridViewIpRanges.Rows[e.RowIndex];
						var range = (IpAddressRange) row.Tag;
						// A null Tag skips the in-use check and goes straight to confirmation.
						if ((range != null )&& (range.UsedAddresses().Count > 0))
						{
							MessageBox.Show(ResUI.ScpIpRangeInUse, ResUI.ScpIpRangeInUseHeader, MessageBoxButtons.OK,
							                MessageBoxIcon.Error);
						}
						else
						{
							var result = MessageBox.Show(ResUI.ScpIpRangeRemovalConfirmation, ResUI.GeneralAreYouSureHeader,
							                             MessageBoxButtons.YesNo,
							                             MessageBoxIcon.Question);
							if (result == DialogResult.Yes)
							{
								_dataGridViewIpRanges.Rows.Remove(row);
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandlePropertiesDialogError();
			}
		}

		/// <summary>
		/// A click where both hit-test indices are -1, the empty grid area, clears the row
		/// selection.
		/// </summary>
		private void _dataGridViewIpRanges_MouseClick(object sender, MouseEventArgs e)
		{
			try
			{
				var hitTestInfo = _dataGridViewIpRanges.HitTest(e.X, e.Y);
				if (hitTestInfo.ColumnIndex == -1 && hitTestInfo.RowIndex == -1)
				{
					_dataGridViewIpRanges.ClearSelection();
				}
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandlePropertiesDialogError();
			}
		}

		/// <summary>
		/// Asks the user to confirm enabling or disabling downstream communication. On No, the
		/// checkbox is returned to its previous state.
		/// </summary>
		private void _checkBoxEnableDownstream_CheckedChanged(object sender, EventArgs e)
		{
			//These maintypes will not be deleted when disabling downstream
			string message;
			// When enabling, the first ScpOutboardIo SIO is looked up. If an ACR uses its reader
			// port, the warning names that ACR.
			if (_checkBoxEnableDownstream.Checked)
			{
				SIO outboardIo = null;
				foreach (SIO sio in _controller.SCPSios)
				{
					if (sio.SIOType_ID == (short)SIOType.ScpOutboardIo)
					{
						outboardIo = sio;
						break;
					}
				}
				// outboardIo stays null when the SCP has no ScpOutboardIo SIO.
				var acr = FindAcrUsingReaderPort(outboardIo);
				if (acr != null)
				{
					message = string.Format(TelmeVan.Access.Common.ResUI.The_Reader_1_port_on_the_onboard_IO_will_be_disabled_in_order_to_enable_downstream_communication_This_will_disable_,
					                        acr.Name);
				}
				else
				{
					message = TelmeVan.Access.Common.ResUI.The_Reader_1_port_on_the_onboard_IO_will_be_disabled_in_order_to_enable_downstream_communication_Continue_;
				}
			}
			else
			{
				// When disabling, any SIO whose type is not one of the three outboard types counts
				// as a downstream board and selects the stronger warning.
				bool downStreamBoardsArePresentOnController = false;
				//No need to edit if there are no downstream boards on the controller
				foreach (SIO sio in _controller.SCPSios)
				{
					var sioType = (SIOType)sio.SIOType_ID;
					switch (sioType)
					{
					case SIOType.ScpOldOutboardIo:
					case SIOType.ScpOutboardIo:
					case SIOType.Ccms400OutboardIo:
						{
							break;
						}
					default:
						{
							downStreamBoardsArePresentOnController = true;
							break;
						}
					}
					// The scan stops at the first downstream board found.
					if (downStreamBoardsArePresentOnController)
						break;
				}
				message = downStreamBoardsArePresentOnController? TelmeVan.Access.Common.ResUI.Disabling_downstream_communication_removes_the_ability_to_add_downstream_boards_: TelmeVan.Access.Common.ResUI.Disabling_downstream_communication_removes_the_ability_to_add_downstream_boards___Continue_;
			}

			if (MessageBox.Show(message, ResUI.GeneralAreYouSureHeader, MessageBoxButtons.YesNo,
			                    MessageBoxIcon.Question) == DialogResult.No)
			{
				// The handler is detached while the checkbox is flipped back, so reverting does
				// not raise a second prompt. It is then re-attached.
				_checkBoxEnableDownstream.CheckedChanged -= _checkBoxEnableDownstream_CheckedChanged;
				_checkBoxEnableDownstream.Checked = !_checkBoxEnableDownstream.Checked;
				_checkBoxEnableDownstream.CheckedChanged += _checkBoxEnableDownstream_CheckedChanged;
			}
		}

		/// <summary>
		/// Updates the DHCP-related UI for the chosen mode. When the mode differs from the
		/// controller's stored one, it offers a dialog to update the configured SIOs.
		/// </summary>
		private void _comboBoxAddressingMode_SelectedIndexChanged(object sender, EventArgs e)
		{
			// SelectedValue holds a boxed int, so it must be unboxed to int before narrowing to
			// short for the enum.
			var newMode = (AddressingMode)(short)(int)_comboBoxAddressingMode.SelectedValue;
			SetDhcpUiVisible(newMode);

			// Choosing the stored mode again needs no SIO update.
			if (_controller.IpAddressingMode == newMode)
				return;

			var configuredSiosUpdateDialog = new TelmeVan.AccessUI.OtherDialogs.SioAddressingUpdateDialog(_controller,newMode);
			if (!configuredSiosUpdateDialog.NoSiosToUpdate)
			{
				//SCP addressing mode has been changed
				//Prompt the user to configure the SIOs below
				//When they hit OK, or overwrite, the SIO configuration will be saved later to DB
				var result = configuredSiosUpdateDialog.ShowDialog(this);
				// Cancelling restores the stored mode in the combo. That change runs this handler
				// again, which stops at the equality check above.
				if (result != DialogResult.OK)
					_comboBoxAddressingMode.SelectedValue = (int)_controller.IpAddressingMode;
			}
		}

		/// <summary>
		/// Under Static addressing, except for DynaLock_1211X, there must be enough addresses in
		/// the grid ranges for the SCP's old-outboard and Ccms400 outboard SIOs.
		/// </summary>
		private void _customValidatorIpRanges_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				e.Valid = true;

				if (Convert.ToInt32(_comboBoxAddressingMode.SelectedValue) != (int)AddressingMode.Static || 
						Convert.ToInt32(_comboBoxScpType.SelectedValue) == (int)ScpType.DynaLock_1211X)
					return;


                var rangesList = (from DataGridViewRow rowCurrent in _dataGridViewIpRanges.Rows select (IpAddressRange) rowCurrent.Tag).ToList();

                // Only ScpOldOutboardIo and Ccms400OutboardIo SIOs count toward the addresses
                // required.
                var numControllerRequired = _controller.SCPSios.Cast<SIO>().Count(s => s.SIOType_ID == (short)SIOType.ScpOldOutboardIo || s.SIOType_ID == (short)SIOType.Ccms400OutboardIo);
                // Example: three such SIOs and a single range holding two addresses give 3 > 2, so
                // the field fails.
                var numAvailable = rangesList.Sum(s => (int)s.Count);
                if (numControllerRequired > numAvailable)
                    e.Valid = false;
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleValidationDialogError();
			}
		}

		#endregion

		#region Network Discovery

		/// <summary>
		/// Opens network discovery, seeded with the entered IP when it parses. On success, the
		/// found address and port are copied back into the form.
		/// </summary>
		private void buttonDiscover_Click(object sender, EventArgs e)
		{
			IPAddress ipAddress = null;
			// Use the entered address, if any, as the starting point for discovery
			try
			{
				string textboxIpAddress = _maskedTextBoxIpAddress.Text.Trim();
				// The untouched default mask text is not used as a seed, so discovery starts with
				// no address.
				if (textboxIpAddress != IpDefault)
				{
					ipAddress = ParseIp(textboxIpAddress);
				}
			}
			catch (FormatException)
			{
			}
			catch (OverflowException)
			{
			}
			// The port text is parsed by NetworkHelper.ParsePort.
			int port = TelmeVan.Access.Common.Helper.NetworkHelper.ParsePort(_textBoxPort.Text.Trim());

			//startAddress and endAddress are not being used, which is why the NetworkDeviceType has to default to Mercury.
			var discoveryDialog = new OtherDialogs.NetworkDiscoveryDialog(NetworkDeviceType.Mercury,
			                                                              ipAddress, port, null, false);

			discoveryDialog.ShowDialog();

            // The form is changed only when the dialog reports that authentication was started.
            if (discoveryDialog.ResultSuccessfullyInitiatedAuthentication)
            {
                _maskedTextBoxIpAddress.Text = GatewayProperties.GetPaddedIpAddressString(discoveryDialog.ResultIpAddress.ToString());
                _textBoxPort.Text = discoveryDialog.ResultPort.ToString();
                // Revalidating at once refreshes the IP error indicator for the filled-in address.
                _customValidatorIpAddress.Validate();
            }
        }


		#endregion
	}
}
