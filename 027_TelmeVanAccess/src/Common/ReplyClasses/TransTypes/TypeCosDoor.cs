using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Threading;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
	/// <summary>
	/// Class that handles all cos_door transactions.  This class does no validation to determine a valid transaction.
	/// The Expected transaction types are listed below:
	/// 1 = START						, (cos_door)
	/// 2 = END CYCLE					, (cos_door)
	/// 3 = MERC_SECURE					, (cos_door)
	/// 4 = MERC_FORCED_HELD_BOTH		, (cos_door)
	/// 5 = MERC_INVALID				, (cos_door)
	/// 6 = FORCED_OPEN					, (cos_door)
	/// 7 = HELD_OPEN					, (cos_door)
	/// 8 = FORCED_HELD_BOTH			, (cos_door)
	/// 9 = HELD_OPEN_PREALARM			, (cos_door)
	/// 10 = FORCED_OPEN_HELD_OPEN_PREALARM, (cos_door)
	/// </summary>
	[Serializable]
	public class TypeCoSDoor: SCPReplyTransaction
	{
		/// <summary>
		/// Index 16 is used both as the transaction argument and as the current door status, so the
		/// two always read the same byte.
		/// </summary>
		private const int INDEX_TRANSACTION_ARG = 16;
		private const int INDEX_CUR_DOOR_STATUS = 16;
		private const int INDEX_PREV_DOOR_STATUS = 19;
		private const int INDEX_CUR_POINT_STATUS = 17;
		private const int INDEX_PREV_POINT_STATUS = 18;
		private const short TRANS_CODE_MERCURY_SECURE = 3;
		private const short TRANS_CODE_MERCURY_FORCED_HELD_BOTH = 4;
		private const short TRANS_CODE_FORCED_OPEN = 6;
		private const short TRANS_CODE_HELD_OPEN = 7;
		private const short TRANS_CODE_FORCED_HELD = 8;
		private const short TRANS_CODE_HELD_OPEN_PREALARM = 9;
		private const short TRANS_CODE_FORCED_HELD_PREALARM = 10;

		#region Properties
		private static class AcrControlFlagsCache
		{
			private static readonly ConcurrentDictionary<Tuple<short, short>, short> Cache = new ConcurrentDictionary<Tuple<short, short>, short>();
			/// <summary>
			/// The timer drops every cached flag once a minute, so a changed reader setting is
			/// picked up within about a minute; the static field only exists to keep the timer
			/// alive.
			/// </summary>
			private static readonly Timer Hack = new Timer(ClearCache, null, new TimeSpan(0, 0, 1, 0), new TimeSpan(0, 0, 1, 0));

			private static void ClearCache(object state)
			{
				ClearCache();
			}

			private static void ClearCache()
			{
				Cache.Clear();
			}

			public static short GetControlFlags(short acrIndex, short controllerId)
			{
				short flags;

				var key = Tuple.Create(acrIndex, controllerId);

				// On a miss, two threads may both query the database; TryAdd keeps the first value
				// and the second result is still returned to its caller.
				if (!Cache.TryGetValue(key, out flags))
				{
					using (PremisysDataContext dataCtxt = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
					{
						// When no reader matches, FirstOrDefault yields 0, which is cached like a
						// real value and means percussive mode is off.
						flags = dataCtxt.AccessControlReaders.Where(acrs => acrs.Mercury_ACR_Index == acrIndex && acrs.SCP_ID == controllerId)
													.Select(acrs => acrs.AcrControlFlags.Value).FirstOrDefault();

						Cache.TryAdd(key, flags);
					}
				}

				return flags;
			}
		}

		public byte CurrentDoorStatus { get; set; }
		public byte PreviousDoorStatus { get; set; }
		public byte CurrentPointStatus { get; set; }
		public byte PreviousPointStatus { get; set; }
		public bool IsIndicatingChange { get; set; }

		public override string Description
		{
			get
			{
				return base.Description + Environment.NewLine
					+ "\tCurrent Door Status:" + CurrentDoorStatus.ToString()
					+ "\tPrevious Door Status:" + PreviousDoorStatus.ToString() + Environment.NewLine
					+ "\tCurrent Point Status:" + CurrentPointStatus.ToString()
					+ "\tPrevious Point Status:" + PreviousPointStatus.ToString();
			}
		}

		#endregion Properties

		#region Construction

		/// <summary>
		/// return a basic instance which will be dynamically instantiated inside the AccessServer
		/// </summary>
		public TypeCoSDoor()
			: this(-1, new byte[120])
		{
		}

		/// <summary>
		/// Constructor for panel transaction.
		/// </summary>
		/// <param name="baRawData"></param>
		[System.ComponentModel.Localizable(false)]
		public TypeCoSDoor(short Panel, byte[] baRawData)
			: base(Panel, baRawData)
		{
			// Raw data shorter than 20 bytes makes one of these reads throw; the exception is
			// traced and rethrown, so no half-built object is returned.
			try
			{
				CurrentDoorStatus = baRawData[INDEX_CUR_DOOR_STATUS];
				PreviousDoorStatus = baRawData[INDEX_PREV_DOOR_STATUS];
				CurrentPointStatus = baRawData[INDEX_CUR_POINT_STATUS];
				PreviousPointStatus = baRawData[INDEX_PREV_POINT_STATUS];
				// only do this for MERC_SECURE and MERC_FORCED_HELD_BOTH
				if((TransCode == TRANS_CODE_MERCURY_FORCED_HELD_BOTH) || (TransCode == TRANS_CODE_MERCURY_SECURE))
				{
					TransCode = AnalyzeAccessPointStatus();
				}
			}
			catch (Exception e)
			{
				e.WriteToTrace();
				throw;
			}
		}

		#endregion Construction

		#region Methods
		/// <summary>
		/// Reports every transaction as a change unless the reader's control flags have bit 5
		/// (value 32) set; only then are the status bytes compared.
		/// </summary>
		public static bool IsTransactionIndicatingChange(short controllerId, short acrIndex, int currentPointStatus, int previousPointStatus, int currentDoorStatus, int previousDoorStatus)
		{
			bool retValue = true;

			//This transaction indicates a status change, unless it determines otherwise (below)
			short controlFlags = AcrControlFlagsCache.GetControlFlags(acrIndex, controllerId);
			bool percussiveMode = (controlFlags & 32) == 32; // 2^5 = 32 bitmask for 'Percussive mode'
			if (percussiveMode) // Proceed with evaluation if we're in percussive mode
			{
				retValue = IsTransactionIndicatingChange(currentPointStatus, previousPointStatus, currentDoorStatus, previousDoorStatus);
			}
			else
			{
				retValue = true;
			}

			return retValue;
		}

		/// <summary>
		/// Returns false only when the door status is unchanged and the point status, with its
		/// noisy bits removed, is also unchanged.
		/// </summary>
		private static bool IsTransactionIndicatingChange(int currentPointStatus, int previousPointStatus, int currentDoorStatus, int previousDoorStatus)
		{
			bool retValue = true;

			int bitmaskcurPointStatus = Convert.ToInt32(currentPointStatus);
			bool isCurrExitCycleInProgress = Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress) == (Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress) & bitmaskcurPointStatus);
			bool isCurrUnlocked = Convert.ToInt32(AccessPointStatusType.Unlocked) == (Convert.ToInt32(AccessPointStatusType.Unlocked) & bitmaskcurPointStatus);
			bool isCurrForcedOpenAndMasked = Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) == (Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) & bitmaskcurPointStatus);
			bool isCurrHeldOpenAndMasked = Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) == (Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) & bitmaskcurPointStatus);

			int bitmaskprevPointStatus = Convert.ToInt32(previousPointStatus);
			bool isPrevExitCycleInProgress = Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress) == (Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress) & bitmaskprevPointStatus);
			bool isPrevUnlocked = Convert.ToInt32(AccessPointStatusType.Unlocked) == (Convert.ToInt32(AccessPointStatusType.Unlocked) & bitmaskprevPointStatus);
			bool isPrevForcedOpenAndMasked = Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) == (Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) & bitmaskprevPointStatus);
			bool isPrevHeldOpenAndMasked = Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) == (Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) & bitmaskprevPointStatus);

			//If AP_ExitCycleInProgress flag is active on AP_Status, then disregard because we end up having a double transaction that also includes a wrong AP_Status
			if (isCurrExitCycleInProgress)
			{
				bitmaskcurPointStatus = bitmaskcurPointStatus - Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress);
			}
			if (isPrevExitCycleInProgress)
			{
				bitmaskprevPointStatus = bitmaskprevPointStatus - Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress);
			}

			//If AP_Unlocked flag is active on AP_Status for either, then disregard.
			if (isCurrUnlocked)
			{
				bitmaskcurPointStatus = bitmaskcurPointStatus - Convert.ToInt32(AccessPointStatusType.Unlocked);
			}
			if (isPrevUnlocked)
			{
				bitmaskprevPointStatus = bitmaskprevPointStatus - Convert.ToInt32(AccessPointStatusType.Unlocked);
			}

			// A masked forced or held alarm removes the plain ForcedOpen or HeldOpen bit rather
			// than the mask bit, so a masked alarm compares equal to no alarm.
			if (isCurrForcedOpenAndMasked)
			{
				bitmaskcurPointStatus = bitmaskcurPointStatus - Convert.ToInt32(AccessPointStatusType.ForcedOpen);
			}

			if (isCurrHeldOpenAndMasked)
			{
				bitmaskcurPointStatus = bitmaskcurPointStatus - Convert.ToInt32(AccessPointStatusType.HeldOpen);
			}

			if (isPrevForcedOpenAndMasked)
			{
				bitmaskprevPointStatus = bitmaskprevPointStatus - Convert.ToInt32(AccessPointStatusType.ForcedOpen);
			}

			if (isPrevHeldOpenAndMasked)
			{
				bitmaskprevPointStatus = bitmaskprevPointStatus - Convert.ToInt32(AccessPointStatusType.HeldOpen);
			}

			//If door status indicates a fault have cleared then transaction is indicating change
			bool becameUnFaulted = false;
			bool previouslyFaulted = IsStatusFaulted(previousDoorStatus);
			bool currentlyFaulted = IsStatusFaulted(currentDoorStatus);

			if ((previouslyFaulted && (!currentlyFaulted)) || ((!previouslyFaulted) && currentlyFaulted))
			{
				becameUnFaulted = true;
			}

			//If door status indicates and active then we will remove it. Active is a very ephemeral state.
			bool previouslyActive = IsStatusActive(previousDoorStatus);
			bool currentlyActive = IsStatusActive(currentDoorStatus);
			if (previouslyActive)
			{
				previousDoorStatus = previousDoorStatus - Convert.ToInt32(ChangeStatuses.Active);
			}

			if (currentlyActive)
			{
				currentDoorStatus = currentDoorStatus - Convert.ToInt32(ChangeStatuses.Active);
			}

			// While the door is faulted, a value change with no fault flip is not counted as a
			// change.
			bool doorStatusChanged = becameUnFaulted ||
									(!currentlyFaulted && !(previousDoorStatus == currentDoorStatus));

			if ((!doorStatusChanged) && (bitmaskprevPointStatus == bitmaskcurPointStatus))
			{
				retValue = false;
			}

			return retValue;
		}

		/// <summary>
		/// Rewrites the panel's combined codes 3 and 4 into the specific alarm code; without a
		/// matching bit pattern the incoming code is kept.
		/// </summary>
		private short AnalyzeAccessPointStatus()
		{
			//----------------------------------------
			// MERC_SECURE (3)
			// NEW
			//		1. IF AP_Status.BIT6 = 1 <HELD_OPEN_PREALARM>
			//				set Transcode = 9
			//		2. IF OTHERWISE
			//				don't change the transcode
			// -----------------------------------------
			// MERC_FORCED_HELD_BOTH (4)
			// NEW
			//		1. transcode = 6	IF AP_Status.BIT2 = 1 AND
			//										BIT3 = 0 AND
			//										(BIT5 =1 or  BIT6 =0)
			//						  
			//		2. transcode = 9	IF BIT5 = 0 AND BIT6 = 1 AND BIT2 = 0
			//		3. transcode = 10	IF BIT2 = 1 AND BIT5 = 0 AND BIT6 = 1 AND BIT3 = 0

			//		4. transcode = 7	IF BIT2 = 0 AND BIT5 = 1 AND BIT3 = 0

			//		5. transcode = 7	IF BIT4 = 1


			//		6. transcode = 8	IF BIT2 = 1 AND BIT5 = 1 AND BIT3 = 0


			short retValue = TransCode;
			int bitmask = Convert.ToInt32(CurrentPointStatus);
			bool ForcedOpenAndMasked = Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) == (Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) & bitmask);
			bool HeldOpenAndMasked = Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) == (Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) & bitmask);
			bool ForcedOpen = Convert.ToInt32(AccessPointStatusType.ForcedOpen) == (Convert.ToInt32(AccessPointStatusType.ForcedOpen) & bitmask);
			bool HeldOpen = Convert.ToInt32(AccessPointStatusType.HeldOpen) == (Convert.ToInt32(AccessPointStatusType.HeldOpen) & bitmask);
			bool PreAlarm = Convert.ToInt32(AccessPointStatusType.HeldOpenPreAlarm) == (Convert.ToInt32(AccessPointStatusType.HeldOpenPreAlarm) & bitmask);
			// For code 3, pre-alarm becomes code 9 unless held-open is masked.
			if (retValue == TRANS_CODE_MERCURY_SECURE)
			{
				if (PreAlarm)
				{
					if (!HeldOpenAndMasked)
					{
						retValue = TRANS_CODE_HELD_OPEN_PREALARM;
					}
				}
			}
			else
			{
				if (ForcedOpen)
				{
					if (!ForcedOpenAndMasked)
					{
						//HeldOpen should mask ForcedOpen -
						//and PreAlarm should mask ForcedOpen
						if (!HeldOpen || HeldOpenAndMasked)
						{
							//If the PreAlarm status exists, the HeldOpenAndMasked and ForcedOpen bits exist and the HeldOpen bit doesn't, it will treat the statis (wrongly) as FORCED_MASKED_AND_HELD_PRE_ALARM
							if (!PreAlarm || HeldOpenAndMasked)
							{
								retValue = TRANS_CODE_FORCED_OPEN;
							}
						}
					}
				}

				// The checks below run in order and later assignments win, so forced plus unmasked
				// held ends as 8 even when 6 was set above.
				if ((ForcedOpen && !(ForcedOpenAndMasked)) && (PreAlarm) && (!(HeldOpenAndMasked)))
				{
					retValue = TRANS_CODE_FORCED_HELD_PREALARM;
				}
				else
				{
					if (ForcedOpenAndMasked || !ForcedOpen)
					{
						if (!(HeldOpenAndMasked) && (HeldOpen))
						{
							retValue = TRANS_CODE_HELD_OPEN;
						}
					}

					if (ForcedOpen && !(ForcedOpenAndMasked))
					{
						if (!(HeldOpenAndMasked) && (HeldOpen))
						{
							retValue = TRANS_CODE_FORCED_HELD;
						}
					}
				}
			}

			return retValue;
		}

		/// <summary>
		/// Only the bits under the SupervisoryFault mask are used; the fault counts only when they
		/// equal one fault value exactly, not when several are combined.
		/// </summary>
		private static bool IsStatusFaulted(int doorStatus)
		{
			int bitmask = Convert.ToInt32(ChangeStatuses.SupervisoryFault) & doorStatus;
			bool isGroundFault = Convert.ToInt32(ChangeStatuses.GroundFault) == bitmask;
			bool isShort = Convert.ToInt32(ChangeStatuses.Short) == bitmask;
			bool isOpenCircuit = Convert.ToInt32(ChangeStatuses.OpenCircuit) == bitmask;
			bool isForeignVoltage = Convert.ToInt32(ChangeStatuses.ForeignVoltage) == bitmask;
			bool isNonSettlingError = Convert.ToInt32(ChangeStatuses.NonSettlingError) == bitmask;
			bool isSuperVisoryFault = Convert.ToInt32(ChangeStatuses.SupervisoryFault) == bitmask;

			bool retValue = (isGroundFault || isShort || isOpenCircuit || isForeignVoltage || isNonSettlingError || isSuperVisoryFault);

			return retValue;
		}

		/// <summary>
		/// Active is tested under the same mask as the faults, so a door with a fault value in that
		/// field is never Active.
		/// </summary>
		private static bool IsStatusActive(int doorStatus)
		{
			int bitmask = Convert.ToInt32(ChangeStatuses.SupervisoryFault) & doorStatus;
			bool isActive = Convert.ToInt32(ChangeStatuses.Active) == bitmask;

			return isActive;
		}

		/// <summary>
		/// Creates a SqlCommand object with the parameters set.
		/// </summary>
		/// <param name="connection"></param>
		/// <returns></returns>
		protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
		{
			// Parameters are added by name; the procedure name and parameter names must match the
			// stored procedure.
			SqlCommand command = new SqlCommand("ID_TransCosDoorCreate", connection);
			SqlParameter parameter = new SqlParameter("@InitialTransCode", System.Data.SqlDbType.SmallInt);
			// The pre-analysis code is stored, not the rewritten TransCode.
			SqlParamHelper.SetShort(parameter, InitialTransCode);
			command.Parameters.Add(parameter);
			parameter = new SqlParameter("@AP_Status", System.Data.SqlDbType.SmallInt);
			SqlParamHelper.SetShort(parameter, CurrentPointStatus);
			command.Parameters.Add(parameter);
			parameter = new SqlParameter("@Door_Status", System.Data.SqlDbType.SmallInt);
			SqlParamHelper.SetShort(parameter, CurrentDoorStatus);
			command.Parameters.Add(parameter);
			parameter = new SqlParameter("@AP_Prior", System.Data.SqlDbType.SmallInt);
			SqlParamHelper.SetShort(parameter, PreviousPointStatus);
			command.Parameters.Add(parameter);
			parameter = new SqlParameter("@Door_Prior", System.Data.SqlDbType.SmallInt);
			SqlParamHelper.SetShort(parameter, PreviousDoorStatus);
			command.Parameters.Add(parameter);
			parameter = new SqlParameter("@IgnoredByUser", System.Data.SqlDbType.Bit);
			SqlParamHelper.SetBool(parameter, _ignoredByUser);
			command.Parameters.Add(parameter);
			return command;
		}

		/// <summary>
		///     Find and evaluate the trigger conditions that exist for this transaction out of a list of trigger objects.
		///     <P>
		///         Based on its 'ActivationOption'.  At some future date, the analysis methods may be unique for each reply
		///         transaction
		///         type.  Currently all tnsaction types use a common list of condition analysis.
		///     </p>
		/// </summary>
		/// <param name="triggerList">
		///     set of triggers that are in scope for evaluation.  It may or may not have been pre-filtered by
		///     AccessPoint
		/// </param>
		/// <returns></returns>
		public override List<GlobalTrigger> EvaluateTriggerConditions(List<GlobalTrigger> triggerList)
		{
			// Triggers keep their list order; for codes other than 3 and 4 the caller gets back
			// its own list object, not a copy.
			List<GlobalTrigger> retList = new List<GlobalTrigger>();

			//Only for alarms and single point mode transactions a more complex logic is needed
			if ((InitialTransCode == TRANS_CODE_MERCURY_FORCED_HELD_BOTH) ||
				(InitialTransCode == TRANS_CODE_MERCURY_SECURE))
			{
				//Calculate current and previous door status at the beginning since it is common to any transaction trigger
				int bitmask = Convert.ToInt32(PreviousDoorStatus);
				int doorStatusflags = Convert.ToInt32(ChangeStatuses.SupervisoryFault) & bitmask;
				bool isPrevActiveDoorSts = (Convert.ToInt32(ChangeStatuses.Active) == doorStatusflags);
				bool isPrevInactiveDoorSts = (Convert.ToInt32(ChangeStatuses.Inactive) == doorStatusflags);

				bitmask = Convert.ToInt32(CurrentDoorStatus);
				doorStatusflags = Convert.ToInt32(ChangeStatuses.SupervisoryFault) & bitmask;
				bool isActiveDoorSts = (Convert.ToInt32(ChangeStatuses.Active) == doorStatusflags);
				bool isInactiveDoorSts = (Convert.ToInt32(ChangeStatuses.Inactive) == doorStatusflags);

				// Only previous point bits are computed here; current state comes in through the
				// rewritten TransCode.
				bitmask = Convert.ToInt32(PreviousPointStatus);
				bool isPrevForcedOpenAndMasked = Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) == (Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) & bitmask);
				bool isPrevHeldOpenAndMasked = Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) == (Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) & bitmask);

				bool isPrevForcedOpen = Convert.ToInt32(AccessPointStatusType.ForcedOpen) == (Convert.ToInt32(AccessPointStatusType.ForcedOpen) & bitmask);
				bool isPrevHeldOpen = Convert.ToInt32(AccessPointStatusType.HeldOpen) == (Convert.ToInt32(AccessPointStatusType.HeldOpen) & bitmask);

				bool isPrevUnlocked = Convert.ToInt32(AccessPointStatusType.Unlocked) == (Convert.ToInt32(AccessPointStatusType.Unlocked) & bitmask);
				bool isPrevPreAlarm = Convert.ToInt32(AccessPointStatusType.HeldOpenPreAlarm) == (Convert.ToInt32(AccessPointStatusType.HeldOpenPreAlarm) & bitmask);

				foreach (GlobalTrigger trigger in triggerList)
				{
					if (InitialTransCode == TRANS_CODE_MERCURY_SECURE)
					{

						if (EvaluateSecureTriggerCondition(trigger, isPrevHeldOpen, isPrevHeldOpenAndMasked, isPrevForcedOpen, isPrevForcedOpenAndMasked, isPrevPreAlarm, isPrevActiveDoorSts, isActiveDoorSts, isPrevInactiveDoorSts, isInactiveDoorSts))
						{
							retList.Add(trigger);
						}
					}
					else if (EvaluateAlarmTriggerCondition(trigger, isPrevHeldOpen, isPrevHeldOpenAndMasked, isPrevForcedOpen, isPrevForcedOpenAndMasked))
					{
						retList.Add(trigger);
					}

				}
			}
			else
			{
				retList = triggerList;
			}

			return retList;

		}

		/// <summary>
		/// Evaluate the condition of a Segment Of State Secure Trigger
		/// </summary>
		/// <param name="trigger"></param>
		/// <returns></returns>
		private bool EvaluateSecureTriggerCondition(GlobalTrigger trigger, bool prevHeldOpen, bool prevHeldOpenAndMasked, bool prevForcedOpen, bool prevForcedOpenAndMasked, bool prevPreAlarm, bool prevDoorActive, bool currentDoorActive, bool prevDoorInactive, bool currentDoorInactive)
		{
			bool retValue = false;
			// A null or -1 Argument1 marks a trigger with no condition; for code 3 it always
			// fires.
			if (trigger.Argument1 != null && trigger.Argument1 != -1)
			{
				//Pre-Alarm
				//The card was used to unlock the door, but the door
				//was not opened in the configured amount of Grace Time.
				//Note: In this coding, the trigger takes a segment of state
				//Generated by the panel.
				if ((trigger.Argument1 == 1) && (TransCode == TRANS_CODE_HELD_OPEN_PREALARM))
				{
					// Fires only on entering pre-alarm, so a repeated pre-alarm report with no
					// mask does not fire again.
					if (!prevPreAlarm || prevHeldOpenAndMasked)
					{
						retValue = true;
					}
				}

				//Forced Open
				//The card was used to unlock the door, but the door was
				//opened outside of the granted time.  
				//Note: The point and point mask both can generate this
				//The current state should be reported, if the previous state
				//Was masked, and the one reported is not
				//OR the "HELD_OPEN" is reported as well, in cuase the
				//state is reported as one message
				if ((trigger.Argument1 == 2) && (TransCode != TRANS_CODE_FORCED_HELD)
						&& (TransCode != TRANS_CODE_FORCED_HELD_PREALARM) && (TransCode != TRANS_CODE_FORCED_OPEN))
				{
					if (prevForcedOpen && !prevForcedOpenAndMasked)
					{
						retValue = true;
					}
				}

				//Held Open
				//The card was used to unlock the door, but the door was
				//not closed with in the configured amount of time.
				//Note: The point and point mask both can generate this
				//The current state should be reported, if the previous state
				//Was masked, and the one reported is not
				//OR the "FORCED_OPEN" is reported as well, in cuase the
				//state is reported as one message
				if ((trigger.Argument1 == 3) && (TransCode != TRANS_CODE_FORCED_HELD) &&
						(TransCode != TRANS_CODE_HELD_OPEN))
				{
					if (prevHeldOpen && !prevHeldOpenAndMasked)
					{
						retValue = true;
					}
				}

				//ANY
				//Any of the alarms
				if (trigger.Argument1 == 4)
				{
					if (prevForcedOpen && !prevForcedOpenAndMasked &&
							TransCode != TRANS_CODE_FORCED_HELD && TransCode != TRANS_CODE_FORCED_HELD_PREALARM && TransCode != TRANS_CODE_FORCED_OPEN)
					{
						retValue = true;
					}

					// The !retValue guard makes this also false when Argument1 4 was already
					// satisfied above.
					if (!retValue && prevHeldOpen && !prevHeldOpenAndMasked &&
							TransCode != TRANS_CODE_FORCED_HELD && TransCode != TRANS_CODE_HELD_OPEN)
					{
						retValue = true;
					}
				}

				//Door Closed
				//The door closed after it had opened (only occurs if the attachement
				//is being used
				if (trigger.Argument1 == 5)
				{
					if (prevDoorActive && currentDoorInactive)
					{
						retValue = true;
					}
				}

				//Door Opened
				//A door open reading after the door was closed.  (only occurs if the attachement
				//is being used
				if (trigger.Argument1 == 6)
				{
					if (prevDoorInactive && currentDoorActive)
					{
						retValue = true;
					}
				}
			}
			//Every transaction that hasn't any conditon associated will generate a change of state trigger
			else if (InitialTransCode == TRANS_CODE_MERCURY_SECURE)
			{
				retValue = true;
			}

			return retValue;
		}

		/// <summary>
		/// Evaluate the condition of a Segment Of State Alarm Trigger
		/// </summary>
		/// <param name="trigger"></param>
		/// <returns></returns>
		private bool EvaluateAlarmTriggerCondition(GlobalTrigger trigger, bool prevHeldOpen, bool prevHeldOpenAndMasked, bool prevForcedOpen, bool prevForcedOpenAndMasked)
		{
			bool retValue = false;

			// Conditions fire only on a new alarm: the bit was clear or masked before, so repeats
			// of the same alarm are suppressed.
			if (trigger.Argument1 != null && trigger.Argument1 != -1)
			{
				//Forced Open
				if ((trigger.Argument1 == 1) && (TransCode == TRANS_CODE_FORCED_OPEN))
				{
					if (!prevForcedOpen || prevForcedOpenAndMasked)
					{
						retValue = true;
					}
				}

				//Held Open
				if ((trigger.Argument1 == 2) && (TransCode == TRANS_CODE_HELD_OPEN))
				{
					if (!prevHeldOpen || prevHeldOpenAndMasked)
					{
						retValue = true;
					}
				}

				//Forced AND Held Open
				if ((trigger.Argument1 == 3) && (TransCode == TRANS_CODE_FORCED_HELD))
				{
					// Fires when either part is new, not only when both are.
					if (!prevHeldOpen || prevHeldOpenAndMasked || !prevForcedOpen || prevForcedOpenAndMasked)
					{
						retValue = true;
					}
				}

				//ANY
				//An alarm occurring, and the alarm was not
				//already active prior this state
				//NOTE: can only occur on held opens at this time.
				if (trigger.Argument1 == 4)
				{
					// Forced-only (code 6) never matches here; only codes 7 and 8 do.
					if ((TransCode == TRANS_CODE_HELD_OPEN || TransCode == TRANS_CODE_FORCED_HELD) && (!prevHeldOpen || prevHeldOpenAndMasked))
					{
						retValue = true;
					}
				}

				//Alarm Cleared
				if (trigger.Argument1 == 5)
				{
					if (TransCode == TRANS_CODE_HELD_OPEN)
					{
						if (!prevHeldOpen || prevHeldOpenAndMasked)
						{
							retValue = true;
						}
					}

					if (TransCode == TRANS_CODE_FORCED_OPEN)
					{
						if (!prevForcedOpen || prevForcedOpenAndMasked)
						{
							retValue = true;
						}
					}

				}
			}
			else if (InitialTransCode == TRANS_CODE_MERCURY_FORCED_HELD_BOTH)
			{
				retValue = true;
			}

			return retValue;
		}
		#endregion Methods
	}
}
