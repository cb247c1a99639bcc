/*
 * Turns caller requests into Mercury panel commands for readers, control points, doors, elevators
 * and cards, and starts sending them without waiting for the panels to answer. Most command
 * methods resolve the computer that serves a panel through GetPanelServiceComputer, fill a
 * MERC_CMD_* structure, wrap it in a MercuryCmd with a command code, queue it on a new
 * MercuryCmdManager and call SendCommandsGetResultsAsync, whose outcome reaches the caller's
 * AsyncCallback. Group methods queue one command per panel and member and then make a single send.
 * Exceptions are traced and passed to AppContext.One.ExHandler, which decides between rethrowing
 * and returning false. The simulated card read takes its format index, facility code and computer
 * name from a stored procedure instead.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization.Formatters;
using System.Security.Permissions;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.DTO;
using TelmeVan.Access.Common.Helper;
using TelmeVan.Core;
using TelmeVan.Extensions;

namespace TelmeVan.Access
{
	/// <summary>
	/// Interface to the Access classes, used over AppDomain boundaries.
	/// NOTE: messages will be thrown as exceptions
	///       log messages will be trace messages
	/// </summary>
	public partial class AccessSystemInterface : MarshalByRefObject, IAsi
	{
		#region ACRs

		/// <summary>
		/// Unlocks one reader for a single pass, with floorNumber and the three times sent as
		/// given. ElevatorGroupMomentaryUnlockCommand fills FloorNumber per floor in the same way.
		/// Returns true once the command is handed to the manager. That is not the panel's answer,
		/// which arrives later through resultHandler.
		/// </summary>
		public bool AcrMomentaryUnlockCommand(short scpId, short acrMercuryIndex, short floorNumber, short strikeTime, short heldOpenTime, short heldOpenPreAlarmTime, AsyncCallback resultHandler)
		{
			// Stays false unless every step up to the send call finishes, and a swallowed
			// exception leaves it false.
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				// The panel's computer is resolved first, so if the lookup throws, nothing is
				// built, queued or sent.
				GetPanelServiceComputer(scpId, out computerName);

				// Every parameter is copied into the structure as given, and no range checks
				// happen on this side.
				MERC_CMD_UNLOCK structCmdData = new MERC_CMD_UNLOCK
				{
					SCP_Number = scpId, 
					ACRNumber = acrMercuryIndex,
					FloorNumber = floorNumber, 
					HeldOpenTime = heldOpenTime,
					PreHeldOpenTime = heldOpenPreAlarmTime,
					StrikeTime = strikeTime
				};

				// The panel number comes from the structure itself, so the command and its payload
				// always name the same panel.
				MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_ACR_UNLOCK, structCmdData, computerName);

				// A fresh manager per call keeps this command out of any other batch, and this
				// method keeps no reference to it after returning.
				MercuryCmdManager cmdMgr = new MercuryCmdManager();
				cmdMgr.Add(cmdStats);
				// Starts sending and returns without waiting. 30000 is the wait passed to every
				// send call in this file, and resultHandler receives the outcome.
				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				// Tracing comes before the handler, so the exception is recorded even when the
				// handler then swallows it.
				ex.WriteToTrace();

				// When the handler returns true, the bare throw rethrows with the original stack.
				// Otherwise the method falls through and returns false.
				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		/// <summary>
		/// Sets a reader's LED mode, copying ledMode as given with no range check here.
		/// </summary>
		public bool AcrLedModeSetCommand(short scpId, short acrMercuryIndex, short ledMode, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				GetPanelServiceComputer(scpId, out computerName);

				MERC_CMD_READER_LEDMODE_CONTROL structCmdData = new MERC_CMD_READER_LEDMODE_CONTROL
				{
					SCP_Number = scpId,
					ACRNumber = acrMercuryIndex,
					LEDMode = ledMode
				};

				// MERC_CMD_CODE_ACR_READER_CONTROL is the same code the door and elevator LED mode
				// methods pair with MERC_CMD_READER_LEDMODE_CONTROL.
				MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_ACR_READER_CONTROL, structCmdData, computerName);

				MercuryCmdManager cmdMgr = new MercuryCmdManager();
				cmdMgr.Add(cmdStats);

				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}
		
		/// <summary>
		/// Sends a temporary LED and beep pattern to one reader. The parameter order differs from
		/// the structure's field order, so each value is matched to its field by name, and none is
		/// checked.
		/// </summary>
		public bool AcrTemporaryLedControlCommand(short scpId, short acrMercuryIndex, short colorOn, short colorOff, short ticksOn, short ticksOff, short repeatCount, short beepCount, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				GetPanelServiceComputer(scpId, out computerName);

				MERC_CMD_TEMP_READER_CONTROL structCmdData = new MERC_CMD_TEMP_READER_CONTROL
				{
					SCP_Number = scpId,
					ACRNumber = acrMercuryIndex,
					Beeps = beepCount,
					OffColor = colorOff,
					OnColor = colorOn,
					Repeat = repeatCount,
					TicksOff = ticksOff,
					TicksOn = ticksOn
				};

				MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_TEMP_READER_CONTROL, structCmdData, computerName);

				MercuryCmdManager cmdMgr = new MercuryCmdManager();
				cmdMgr.Add(cmdStats);
				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		#endregion

		#region Control Points

		/// <summary>
		/// Applies one command and one timing to many control points, keyed by panel id with that
		/// panel's control point numbers as values. Every command is queued before the single send,
		/// so an exception on any panel, for example in the computer lookup, means none of them is
		/// sent.
		/// </summary>
		public bool ControlPointGlobalModeSetCommand(Dictionary<short, List<short>> mapControllerToControlPoints, ControlPointCommands controlPointCommand, int onTime, int offTime, int repeatCount, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{

				MercuryCmdManager cmdMgr = new MercuryCmdManager();

				// An empty dictionary queues nothing, yet the send is still called and the method
				// returns true.
				foreach (KeyValuePair<short, List<short>> kvp in mapControllerToControlPoints)
				{
					short scpId = kvp.Key;

					// One lookup per panel, and the name is reused for all of that panel's control
					// points.
					GetPanelServiceComputer(scpId, out computerName);

					// Duplicate numbers in a list are not removed, so the same control point is
					// queued twice.
					foreach (short controlPointNumber in kvp.Value)
					{

						// The enum goes out as its short value, and the int timings are narrowed
						// to short. In the default unchecked context, a value above 32767 wraps,
						// so onTime 40000 becomes -25536.
						MERC_CMD_CP_CONTROL structCmdData = new MERC_CMD_CP_CONTROL
						{
							SCP_Number = scpId,
							ControlPointNumber = controlPointNumber,
							Command = (short)controlPointCommand,
							OffTime = (short)offTime,
							OnTime = (short)onTime,
							RepeatCount = (short)repeatCount
						};

						MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_CONTROL_POINT, structCmdData, computerName);

						cmdMgr.Add(cmdStats);
					}
				}


				// One call covers the whole batch, and resultHandler is given once for all panels
				// together.
				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		#endregion

		#region Doors (ACRs)

		/// <summary>
		/// Sets the same acrMode on every door in the map without checking it.
		/// ElevatorGroupModeSetCommand builds the identical command.
		/// </summary>
		public bool DoorGroupModeSetCommand(Dictionary<short, List<short>> mapControllerToDoors, short acrMode, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				MercuryCmdManager cmdMgr = new MercuryCmdManager();

				foreach (KeyValuePair<short, List<short>> kvp in mapControllerToDoors)
				{
					short scpId = kvp.Key;

					// computerName is overwritten per panel, so each queued command carries the
					// name resolved for its own panel.
					GetPanelServiceComputer(scpId, out computerName);

					foreach (short acrMercuryIndex in kvp.Value)
					{
						MERC_CMD_ACR_MODE structCmdData = new MERC_CMD_ACR_MODE
						{
							SCP_Number = scpId,
							ACRNumber = acrMercuryIndex,
							ACRMode = acrMode
						};

						MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_ACR_MODE, structCmdData, computerName);

						cmdMgr.Add(cmdStats);
					}
				}

				// Nothing reaches any panel before this call, so a failure while building the
				// batch leaves every door unchanged.
				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		/// <summary>
		/// Sends one mask value to each door. It lands in MaskSetClear unchanged, and its meaning
		/// is left to the panel.
		/// </summary>
		public bool DoorGroupForcedOpenMaskControlCommand(Dictionary<short, List<short>> mapControllerToDoors, short mask, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				MercuryCmdManager cmdMgr = new MercuryCmdManager();

				foreach (KeyValuePair<short, List<short>> kvp in mapControllerToDoors)
				{
					short scpId = kvp.Key;

					GetPanelServiceComputer(scpId, out computerName);

					foreach (short acrMercuryIndex in kvp.Value)
					{

						MERC_CMD_FORCEDOPEN_MASK structCmdData = new MERC_CMD_FORCEDOPEN_MASK
																	 {
																		 SCP_Number = scpId,
																		 ACRNumber = acrMercuryIndex,
																		 MaskSetClear = mask
																	 };

						// MERC_CMD_CODE_ACR_MASK_FORCEDOPEN selects the forced-open mask. The
						// held-open method has the same shape with its own structure and code.
						MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_ACR_MASK_FORCEDOPEN, structCmdData, computerName);

						cmdMgr.Add(cmdStats);
					}
				}

				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		/// <summary>
		/// Same flow as the forced-open mask method, but the value goes into HeldOpenSetClear of
		/// MERC_CMD_HELDOPEN_MASK.
		/// </summary>
		public bool DoorGroupHeldOpenMaskControlCommand(Dictionary<short, List<short>> mapControllerToDoors, short mask, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				MercuryCmdManager cmdMgr = new MercuryCmdManager();

				foreach (KeyValuePair<short, List<short>> kvp in mapControllerToDoors)
				{
					short scpId = kvp.Key;

					GetPanelServiceComputer(scpId, out computerName);

					foreach (short acrMercuryIndex in kvp.Value)
					{

						MERC_CMD_HELDOPEN_MASK structCmdData = new MERC_CMD_HELDOPEN_MASK
																	 {
																		 SCP_Number = scpId,
																		 ACRNumber = acrMercuryIndex,
																		 HeldOpenSetClear = mask
																	 };

						MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_ACR_MASK_HELDOPEN, structCmdData, computerName);

						cmdMgr.Add(cmdStats);
					}

				}

				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		/// <summary>
		/// Group form of AcrMomentaryUnlockCommand, in which one floorNumber and one set of times
		/// apply to every door. ElevatorGroupMomentaryUnlockCommand takes a floor per entry
		/// instead.
		/// </summary>
		public bool DoorGroupMomentaryUnlockCommand(Dictionary<short, List<short>> mapControllerToDoors, short floorNumber, short strikeTime, short heldOpenTime, short heldOpenPreAlarmTime, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				MercuryCmdManager cmdMgr = new MercuryCmdManager();

				foreach (KeyValuePair<short, List<short>> kvp in mapControllerToDoors)
				{
					short scpId = kvp.Key;

					GetPanelServiceComputer(scpId, out computerName);

					foreach (short acrMercuryIndex in kvp.Value)
					{

						MERC_CMD_UNLOCK structCmdData = new MERC_CMD_UNLOCK
															{
																SCP_Number = scpId,
																ACRNumber = acrMercuryIndex,
																FloorNumber = floorNumber,
																HeldOpenTime = heldOpenTime,
																PreHeldOpenTime = heldOpenPreAlarmTime,
																StrikeTime = strikeTime
															};

						MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_ACR_UNLOCK, structCmdData, computerName);

						cmdMgr.Add(cmdStats);
					}
				}

				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}


		/// <summary>
		/// Group form of AcrLedModeSetCommand, and ElevatorGroupLedModeSetCommand builds the same
		/// command.
		/// </summary>
		public bool DoorGroupLedModeSetCommand(Dictionary<short, List<short>> mapControllerToDoors, short ledMode, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				MercuryCmdManager cmdMgr = new MercuryCmdManager();

				foreach (KeyValuePair<short, List<short>> kvp in mapControllerToDoors)
				{
					short scpId = kvp.Key;

					GetPanelServiceComputer(scpId, out computerName);

					foreach (short acrMercuryIndex in kvp.Value)
					{

						MERC_CMD_READER_LEDMODE_CONTROL structCmdData = new MERC_CMD_READER_LEDMODE_CONTROL
																			{
																				SCP_Number = scpId,
																				ACRNumber = acrMercuryIndex,
																				LEDMode = ledMode
																			};

						MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_ACR_READER_CONTROL, structCmdData, computerName);

						cmdMgr.Add(cmdStats);

					}
				}

				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		/// <summary>
		/// Group form of AcrTemporaryLedControlCommand, with one pattern for all doors.
		/// </summary>
		public bool DoorGroupTemporaryLedControlCommand(Dictionary<short, List<short>> mapControllerToDoors, short colorOn, short colorOff, short ticksOn, short ticksOff, short repeatCount, short beepCount, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				MercuryCmdManager cmdMgr = new MercuryCmdManager();

				foreach (KeyValuePair<short, List<short>> kvp in mapControllerToDoors)
				{
					short scpId = kvp.Key;

					GetPanelServiceComputer(scpId, out computerName);

					foreach (short acrMercuryIndex in kvp.Value)
					{

						MERC_CMD_TEMP_READER_CONTROL structCmdData = new MERC_CMD_TEMP_READER_CONTROL
                        {
                            SCP_Number = scpId,
							ACRNumber = acrMercuryIndex, 
							Beeps = beepCount,
							OffColor = colorOff,
							OnColor = colorOn,
							Repeat = repeatCount,
							TicksOff = ticksOff,
							TicksOn = ticksOn
						};

						MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_TEMP_READER_CONTROL, structCmdData, computerName);

						cmdMgr.Add(cmdStats);

					}
				}

				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}


		#endregion

		#region Elevators (ACRs)

		/// <summary>
		/// Builds exactly the commands of DoorGroupModeSetCommand, and only the parameter name
		/// differs.
		/// </summary>
		public bool ElevatorGroupModeSetCommand(Dictionary<short, List<short>> mapControllerToElevators, short acrMode, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				MercuryCmdManager cmdMgr = new MercuryCmdManager();

				foreach (KeyValuePair<short, List<short>> kvp in mapControllerToElevators)
				{
					short scpId = kvp.Key;

					GetPanelServiceComputer(scpId, out computerName);

					foreach (short acrMercuryIndex in kvp.Value)
					{
						MERC_CMD_ACR_MODE structCmdData = new MERC_CMD_ACR_MODE
						{
							SCP_Number = scpId,
							ACRNumber = acrMercuryIndex,
							ACRMode = acrMode
						};

						MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_ACR_MODE, structCmdData, computerName);

						cmdMgr.Add(cmdStats);

					}
				}

				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		/// <summary>
		/// Takes a flat list instead of a map because each entry carries its own panel, elevator
		/// index and floor, while the three times are shared by all entries.
		/// </summary>
		public bool ElevatorGroupMomentaryUnlockCommand(List<ElevatorGroupFloor> elevatorFloors, short strikeTime, short heldOpenTime, short heldOpenPreAlarmTime, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				MercuryCmdManager cmdMgr = new MercuryCmdManager();

				foreach (ElevatorGroupFloor elevatorFloor in elevatorFloors)
				{
					short scpId = elevatorFloor.ScpId;

					// The lookup runs for every entry, so several floors on one panel repeat it.
					GetPanelServiceComputer(scpId, out computerName);

                    // For example, two entries for elevator index 3 with floors 1 and 5 queue two
                    // unlock commands on the same ACR, each with its own FloorNumber.
                    MERC_CMD_UNLOCK structCmdData = new MERC_CMD_UNLOCK
					{
						SCP_Number = scpId,
						ACRNumber = elevatorFloor.ElevatorMercuryIndex,
						FloorNumber = elevatorFloor.FloorNumber,
						HeldOpenTime = heldOpenTime,
						PreHeldOpenTime = heldOpenPreAlarmTime,
						StrikeTime = strikeTime
					};

					MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_ACR_UNLOCK, structCmdData, computerName);

					cmdMgr.Add(cmdStats);
				}

				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		/// <summary>
		/// Same command as DoorGroupLedModeSetCommand, applied to elevators.
		/// </summary>
		public bool ElevatorGroupLedModeSetCommand(Dictionary<short, List<short>> mapControllerToElevators, short ledMode, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				MercuryCmdManager cmdMgr = new MercuryCmdManager();

				foreach (KeyValuePair<short, List<short>> kvp in mapControllerToElevators)
				{
					short scpId = kvp.Key;

					GetPanelServiceComputer(scpId, out computerName);

					foreach (short acrMercuryIndex in kvp.Value)
					{
						MERC_CMD_READER_LEDMODE_CONTROL structCmdData = new MERC_CMD_READER_LEDMODE_CONTROL
						{
							SCP_Number = scpId,
							ACRNumber = acrMercuryIndex,
							LEDMode = ledMode
						};

						MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_ACR_READER_CONTROL, structCmdData, computerName);

						cmdMgr.Add(cmdStats);

					}
				}

				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		/// <summary>
		/// Same command as DoorGroupTemporaryLedControlCommand, applied to elevators.
		/// </summary>
		public bool ElevatorGroupTemporaryLedControlCommand(Dictionary<short, List<short>> mapControllerToElevators, short colorOn, short colorOff, short ticksOn, short ticksOff, short repeatCount, short beepCount, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				MercuryCmdManager cmdMgr = new MercuryCmdManager();

				foreach (KeyValuePair<short, List<short>> kvp in mapControllerToElevators)
				{
					short scpId = kvp.Key;

					GetPanelServiceComputer(scpId, out computerName);

					foreach (short acrMercuryIndex in kvp.Value)
					{
						MERC_CMD_TEMP_READER_CONTROL structCmdData = new MERC_CMD_TEMP_READER_CONTROL
						{
                            SCP_Number = scpId,
							ACRNumber = acrMercuryIndex,
							Beeps = beepCount,
							OffColor = colorOff,
							OnColor = colorOn,
							Repeat = repeatCount,
							TicksOff = ticksOff,
							TicksOn = ticksOn
						};

						MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_TEMP_READER_CONTROL, structCmdData, computerName);

						cmdMgr.Add(cmdStats);

					}
				}

				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}

			return bReturnVal;
		}

		#endregion

		#region Cards

		/// <summary>
		/// Removes one card from a panel by number. The structure is built before the computer
		/// lookup, which makes no difference because both happen before the send.
		/// </summary>
		public bool CardDeleteCommand(short scpId, long cardNumber, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				// This structure spells the panel field SCPNumber rather than SCP_Number, and the
				// MercuryCmd below reads that same field.
				MERC_CMD_CARD_DELETE structCmdData = new MERC_CMD_CARD_DELETE
				{
					SCPNumber = scpId, 
					CardNumber = cardNumber
				};

				GetPanelServiceComputer(scpId, out computerName);

				MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCPNumber, MercuryCfgCmnd.MERC_CMD_CODE_CARD_FILE_DELETE, structCmdData, computerName);

				MercuryCmdManager cmdMgr = new MercuryCmdManager();
				cmdMgr.Add(cmdStats);
				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		/// <summary>
		/// Gives one card a free pass in one antipassback area, with areaMercuryIndex going into
		/// AntipassbackArea unchanged.
		/// </summary>
		public bool CardAntipassbackFreePassCommand(short scpId, long cardNumber, short areaMercuryIndex, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				MERC_CMD_ANTIPASSBACK_FREEPASS structCmdData = new MERC_CMD_ANTIPASSBACK_FREEPASS
				{
					SCP_Number = scpId, 
					CardNumber = cardNumber,
					AntipassbackArea = areaMercuryIndex 
				};

				GetPanelServiceComputer(scpId, out computerName);

				MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_CARD_FILE_ANTIPASSBACK_FREEPASS, structCmdData, computerName);

				MercuryCmdManager cmdMgr = new MercuryCmdManager();
				cmdMgr.Add(cmdStats);
				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
				
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		/// <summary>
		/// Sends useCount as the card's new limit as given, so zero or negative values are not
		/// rejected here.
		/// </summary>
		public bool CardSetUseLimitCommand(short scpId, long cardNumber, short useCount, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				MERC_CMD_USE_LIMIT structCmdData = new MERC_CMD_USE_LIMIT
				{
					SCPNumber = scpId,
					CardNumber = cardNumber,
					NewLimit = useCount 
				};
                
				GetPanelServiceComputer(scpId, out computerName);

				MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCPNumber, MercuryCfgCmnd.MERC_CMD_CODE_CARD_FILE_USE_LIMIT_UPDATE, structCmdData, computerName);

				MercuryCmdManager cmdMgr = new MercuryCmdManager();
				cmdMgr.Add(cmdStats);
				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
				
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		/// <summary>
		/// Sends a host response for one card at one reader. mercuryIndex fills ACRNumber and
		/// cardCommand fills Command, and neither is checked.
		/// </summary>
		public bool CardSendHostResponseCommand(short scpId, short mercuryIndex, short cardCommand, long cardNumber, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				MERC_CMD_SEND_HOST_RESPONSE structCmdData = new MERC_CMD_SEND_HOST_RESPONSE
				{
					SCP_Number = scpId, 
					ACRNumber = mercuryIndex,
					CardNumber = cardNumber,
					Command = cardCommand
				};

				GetPanelServiceComputer(scpId, out computerName);

				MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCP_Number, MercuryCfgCmnd.MERC_CMD_CODE_ACR_SEND_HOST_RESPONSE, structCmdData, computerName);

				MercuryCmdManager cmdMgr = new MercuryCmdManager();
				cmdMgr.Add(cmdStats);
				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		/// <summary>
		/// Reads the panel's computer name, the panel-side card format index and the facility code
		/// through stored procedure ID_Command_331, keyed by panel id and card format database id.
		/// When the procedure returns no row, the method returns false without an exception and
		/// nothing is sent.
		/// </summary>
		public bool CardSimulateReadCommand(short scpId, short acrMercuryIndex, short simulateCommand, int time, short cardFormatDbId, long cardNumber, int issueCode, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;

			try
			{
				// The connection stays open while the command is queued and the send starts. It is
				// closed when the using block ends, also on exceptions.
				using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
				{
					SqlCommand cmd = new SqlCommand("ID_Command_331", conn);
					cmd.CommandType = CommandType.StoredProcedure;
					SqlParameter param = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
					param.Value= scpId;
					cmd.Parameters.Add(param);
					param = new SqlParameter("@CardFormat_ID", SqlDbType.SmallInt);
					param.Value = cardFormatDbId;
					cmd.Parameters.Add(param);
					conn.Open();

					using (SqlDataReader dr = cmd.ExecuteReader())
					{
						// Only the first row is used, and any further rows are ignored.
						if (dr.HasRows && dr.Read())
						{
							MercuryCmdManager cmdMgr = new MercuryCmdManager();
							// FacilityCode falls back to -1 when its column is NULL. A NULL
							// Mercury_CardFormat_Index makes Convert.ToInt16 throw an
							// InvalidCastException, which ends up in the catch below.
							MERC_CMD_SIMULATE_READ structCmdData = new MERC_CMD_SIMULATE_READ
							{
								SCPNumber = scpId,
								Command = simulateCommand, 
								ACRNumber = acrMercuryIndex,
								ElapsedTime = time, 
								FormatNumber = Convert.ToInt16(dr["Mercury_CardFormat_Index"]),
								FacilityCode = dr["FacilityCode"] != DBNull.Value ? Convert.ToInt32(dr["FacilityCode"]) : -1, 
								CardNumber = cardNumber,
								IssueCode = issueCode 
							};

						// The name comes from the same row, so GetPanelServiceComputer is not
						// called here. A NULL value becomes an empty string through
						// Convert.ToString.
						string computerName = Convert.ToString(dr["ComputerName"]);

							MercuryCmd cmdStats = new MercuryCmd(structCmdData.SCPNumber, MercuryCfgCmnd.MERC_CMD_CODE_ACR_SIMULATE_HOST_READ, structCmdData, computerName);
							cmdMgr = new MercuryCmdManager();
							cmdMgr.Add(cmdStats);
							cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);
							// Set only after the send starts, so true means a row was found and
							// the command was handed over.
							bReturnVal = true;
						}
					}
				}
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		/// <summary>
		/// Single-card shortcut that wraps one structure in a list and uses the batch sender, so its
		/// results also arrive through resultHandler.
		/// </summary>
		public bool CardAccessExceptionListCommand(short scpId, long cardNumber, List<short> entryList, AsyncCallback resultHandler)
		{
			// Runs outside any try block, so a null entryList throws straight to the caller
			// without being traced or passed to the exception handler.
			var cmdStruct = BuildCardAccessExceptionListMercuryStructure(scpId, cardNumber, entryList);

			return SendCardAccessExceptionListCommands(new List<MERC_CMD_CARD_ACCESS_EXCEPTION_LIST> {cmdStruct}, resultHandler);

		}

		/// <summary>
		/// entryList is counted in pairs, so numberOfEntries is half its count. Six values give 3
		/// entries, and five values give 2 while the fifth value is still copied. lastModified is
		/// always 0.
		/// </summary>
		public MERC_CMD_CARD_ACCESS_EXCEPTION_LIST BuildCardAccessExceptionListMercuryStructure(short scpId, long cardNumber, List<short> entryList)
		{

			MERC_CMD_CARD_ACCESS_EXCEPTION_LIST structCmdData = new MERC_CMD_CARD_ACCESS_EXCEPTION_LIST
				{
					lastModified = 0, 
					scpNumber = scpId,
					cardNumber = cardNumber,
					numberOfEntries = (short)(entryList.Count / 2),
					entryList = entryList.ToArray()
				};

			// Array.Resize fixes the array at 128 values: a shorter list is padded with zeros and
			// a longer one keeps only its first 128. numberOfEntries was already computed from the
			// full list.
			Array.Resize(ref structCmdData.entryList, 128);

			return structCmdData;
		}

		/// <summary>
		/// Sends the card access exception list command.
		/// </summary>
		/// <param name="cmdStructs">The command structs.</param>
		/// <returns>were the commands successfully sent</returns>
		public bool SendCardAccessExceptionListCommands(List<MERC_CMD_CARD_ACCESS_EXCEPTION_LIST> cmdStructs, AsyncCallback resultHandler)
		{
			bool bReturnVal = false;
			string computerName = string.Empty;

			try
			{
				MercuryCmdManager cmdMgr = new MercuryCmdManager();

				// Each structure carries its own panel number, so one batch may mix panels, and
				// the lookup runs once per structure.
				foreach (MERC_CMD_CARD_ACCESS_EXCEPTION_LIST cmdStruct in cmdStructs)
				{
					// If the lookup throws for any structure, the loop stops before the send and
					// none of the batch goes out.
					GetPanelServiceComputer(cmdStruct.scpNumber, out computerName);

					MercuryCmd cmdStats = new MercuryCmd(cmdStruct.scpNumber, MercuryCfgCmnd.MERC_CMD_CODE_CARD_FILE_ACCESS_EXCEPTION_LIST, cmdStruct, computerName);

					cmdMgr.Add(cmdStats);
				}

				// Like the other commands this returns once sending starts; results arrive later
				// through resultHandler, with a 30000 ms wait.
				cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

				bReturnVal = true;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				if (AppContext.One.ExHandler.Handle(ex))
					throw;
			}
			return bReturnVal;
		}

		#endregion


		#region MISC

        /// <summary>
        /// Sends a firmware upgrade command for the given scp without a result callback.
        /// </summary>
        /// <param name="scpId">ID of the scp to upgrade</param>
        /// <param name="filename">name of the firmware file</param>
        /// <param name="computerName">name of computer to send command</param>
        public bool ScpFirmwareCommand(short scpId, string filename, string computerName)
		{
			return ScpFirmwareCommand(scpId, filename, computerName, null);
		}

		#endregion
	
	}
}
