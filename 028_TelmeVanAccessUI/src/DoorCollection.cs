/*
 * Holds the doors of one controller as an ACRCollection, supplying Door objects and the door read
 * procedure while the base class does the reading and adding. AddChild is the gatekeeper. It runs
 * limit, free-point and license checks in order, shows a warning box and returns null on the first
 * failure, and calls base.AddChild only when every check passes. The static license helpers
 * compare configured totals with counts from Lookup, and GetAvailableReaderCount sorts free
 * readers by SIO type for those checks.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Licensing;
using TelmeVan.AccessUI.Properties;

namespace TelmeVan.AccessUI
{
	using Resources = TelmeVan.AccessUI.Properties.Resources;
	public class DoorCollection : ACRCollection
	{
		public DoorCollection(LinkNode nodeCurrent, int maxIndex)
			: base(nodeCurrent, maxIndex)
		{
			_ReportType = StatusReportType.Door;
		}

		public DoorCollection(object parent)
			: base(parent)
		{
			_ReportType = StatusReportType.Door;

		}

		protected override ACR CreateAcrObject(int databaseId, int mercuryIndex, object parent)
		{
			// Factory for a new, empty door; the base class calls it with a fresh database id and
			// Mercury index.
			return new Door(databaseId, mercuryIndex, parent);
		}

		protected override ACR CreateAcrObject(int databaseId, int scpId, int mercuryIndex, int readerConfigurationId, int pairedAcrId, int readerSioId, int readerId, int strikeSioId, int strikeOutputId, int strikeMinimumTime, int strikeMaximumTime, int strikeModeId, int doorSioId, int doorInputId, int doorHoldOpenTime, int rex0SioId, int rex0InputId, int rex1SioId, int rex1InputId, int alternateReaderSioId, int alternateReaderId, int alternateReaderConfigurationId, int cardDataFormatFlag, int antiPassbackModeId, int antiPassbackAreaInId, int antiPassbackAreaToId, int acrControlFlags, int offlineModeId, int defaultModeId, int ledModeId, int preHeldOpenAlarm, int antiPassbackDelay, int adaDoorStrikeTime, int adaDoorHoldOpenTime, int rexTimeZoneMask, int rexTimeZoneMaskLast, int readerFlags, object parent)
		{
			// Factory for a door read from the database; every column value is passed to Door
			// unchanged and in the same order.
			return new Door(databaseId, scpId, mercuryIndex, readerConfigurationId, pairedAcrId, readerSioId, readerId, strikeSioId, strikeOutputId, strikeMinimumTime, strikeMaximumTime, strikeModeId, doorSioId, doorInputId, doorHoldOpenTime, rex0SioId, rex0InputId, rex1SioId, rex1InputId, alternateReaderSioId, alternateReaderId, alternateReaderConfigurationId, cardDataFormatFlag, antiPassbackModeId, antiPassbackAreaInId, antiPassbackAreaToId, acrControlFlags, offlineModeId, defaultModeId, ledModeId, preHeldOpenAlarm, antiPassbackDelay, adaDoorStrikeTime, adaDoorHoldOpenTime, rexTimeZoneMask, rexTimeZoneMaskLast, readerFlags, parent);
		}

		protected override SqlCommand CreateReadCommand(SqlConnection connection)
		{
			// The base class supplies the parameters and runs this procedure.
			var command = new SqlCommand("ID_ACRDoorRead", connection) { CommandType = CommandType.StoredProcedure };
			return command;
		}

		public override bool IsExposedForMonitorAndControl
		{
			get { return true; }
		}

		protected override List<SCPReplyStatusReportBase> UpdateCacheForOfflineController(Int16 controllerId)
		{
			// Offline handling uses the door part of the shared status cache.
			return _statusCacheManager.UpdateDoorCacheForOfflineController(controllerId);
		}

		public override object AddChild()
		{
			int acrCount = Lookup.GetTotalAcrCount();

			// Limits checked in turn are this collection's MaxIndex, the edition cap, the GCM
			// board cap, free points, and then reader licenses.
			if (Count >= MaxIndex)
			{
				DisplayAddErrorMessage(string.Format(Resources.DoorCollection_AddChild_The_maximum_door_count_of__0__has_been_met_, MaxIndex));
				return null;
			}

			// && binds tighter than ||, so both PremiSysIDAccess editions cap at 40 ACRs and
			// Entree at 8. Example: Entree with acrCount 8 is refused, and 7 passes.
			if ((AppContext.One.IsPremiSysIDAccess || AppContext.One.IsPremiSysIDAccessNoBadging) && acrCount >= 40 || AppContext.One.IsPremiSysIDAccessEntree && acrCount >= 8)
			{
				DisplayAddErrorMessage(string.Format(Resources.DoorCollection_AddChild_The_maximum_door_count_of__0__has_been_met_, AppContext.One.IsPremiSysIDAccessEntree ? 8 : 40));
				return null;
			}

			if (SCP.SCPType == (int)ScpType.GCM_IO1 || SCP.SCPType == (int)ScpType.GCM_IO2)
			{
				// On GCM_IO1/IO2, doors and elevators share one limit: 10 doors plus 7 elevators
				// already reaches 17.
				if (SCP.SCPDoors.Count + SCP.SCPElevators.Count >= 17)
				{
					DisplayAddErrorMessage(string.Format(Resources.DoorCollection_AddChild_The_maximum_door_count_of__0__has_been_met_, 17));
					return null;
				}
			}

			// Free readers, relays and inputs on this controller, each as a DataSet whose first
			// table is checked below.
			DataSet readersSioOne = Lookup.GetAvailablePoints(ScpId, (int)TelmeVan.Access.Common.Constant.AvailableResourceType.Reader, -1, true, true, true);
			DataSet relaysSioOne = Lookup.GetAvailablePoints(ScpId, (int)TelmeVan.Access.Common.Constant.AvailableResourceType.Relay, -1, true, true, true);
			DataSet inputsSioOne = Lookup.GetAvailablePoints(ScpId, (int)TelmeVan.Access.Common.Constant.AvailableResourceType.Input, -1, true, true, true);

			var scp = LinkNodeManager.GetSCP(Link);
			ScpType scpType = (ScpType)scp.SCPType;
			if (scpType == ScpType.GCM_IO1 || scpType == ScpType.GCM_IO2)
			{
				if (scp.IsDownstreamEnabled)
				{
					// With downstream enabled on a GCM board, the onboard reader port is dropped
					// from the input list before counting.
					inputsSioOne = Lookup.RemoveOnboardReaderPort(scp, inputsSioOne);
				}
			}


			// Each point table needs more than one row; one row or none refuses the add.
			if (readersSioOne.Tables[0].Rows.Count <= 1 || relaysSioOne.Tables[0].Rows.Count <= 1 || inputsSioOne.Tables[0].Rows.Count <= 1)
			{
				DisplayAddErrorMessage(Resources.DoorCollection_AddChild_Insufficient_number_of_available_points__such_as_readers__relays_or_inputs_);
				return null;
			}
			// With no standard reader free, each licensed reader type that still has free readers
			// but no licenses left adds its message, joined by spaces. If none applies, the add
			// goes on to the base class.
			if (GetAvailableReaderCount(inputsSioOne) == 0)
			{
				var gatewayLicenseLimitReached = GetAvailableReaderCount(inputsSioOne, SIOType.MercuryOneReader) > 0 && GatewayAvailableLicenseCount() == 0;
				var schlageLicenseLimitReached = GetAvailableReaderCount(inputsSioOne, SIOType.MercFourReaderInputsSchlage) > 0 && SchlageAvailableLicenseCount() == 0;
				var aperioLicenseLimitReached = GetAvailableReaderCount(inputsSioOne, SIOType.Olc) > 0 && AperioAvailableLicenseCount() == 0;

				var errorMsg = new StringBuilder();

				if (gatewayLicenseLimitReached)
				{
					errorMsg.Append(string.Format(Resources.DoorCollection_AddChild_The_maximum_ENGAGE_Lock_license_count_of__0__has_been_met_, ((IApplicationLicenseInfo)AppContext.One.Settings).TotalNdeLockLicenses));
				}
				if (schlageLicenseLimitReached)
				{
					if (errorMsg.Length > 0) errorMsg.Append(" ");
					errorMsg.Append(string.Format(Resources.DoorCollection_AddChild_The_maximum_Schlage_reader_license_count_of__0__has_been_met_, AppContext.One.TotalSchlageLicenses));
				}
				if (aperioLicenseLimitReached)
				{
					if (errorMsg.Length > 0) errorMsg.Append(" ");
					errorMsg.Append(string.Format(Resources.DoorCollection_AddChild_The_maximum_Aperio_reader_license_count_of__0__has_been_met_, AppContext.One.TotalAperioLicenses));
				}

				if (gatewayLicenseLimitReached || schlageLicenseLimitReached || aperioLicenseLimitReached)
				{
					DisplayAddErrorMessage(errorMsg.ToString());
					return null;
				}
			}
			return base.AddChild();
		}

		private static void DisplayAddErrorMessage(string message)
		{
			// The resource format gets a newline as {0} and the reason as {1}, shown as a modal,
			// OK-only warning.
			MessageBox.Show(string.Format(Resources.DoorCollection_DisplayAddErrorMessage_Unable_to_add_a_new_door__0__0__1_, "\n", message),
				Resources.DoorCollection_DisplayAddErrorMessage_Error_Adding_Door, MessageBoxButtons.OK, MessageBoxIcon.Warning);
		}

		public static int SchlageAvailableLicenseCount()
		{
			return AvailableLicenseCount(AppContext.One.TotalSchlageLicenses, Lookup.GetTotalSchlageDoorCount());
		}

		public static int GatewayAvailableLicenseCount()
		{
			return AvailableLicenseCount(AppContext.One.TotalNdeLockLicenses, Lookup.GetNdeLockCount());
		}

		public static int AperioAvailableLicenseCount()
		{
			return AvailableLicenseCount(AppContext.One.TotalAperioLicenses, Lookup.GetTotalAperioDoorCount());
		}

		/// <summary>
		/// Returns 0 when no licenses are configured or all are used. Example: 10 licenses and 7
		/// doors gives 3, and 10 and 12 gives 0.
		/// </summary>
		private static int AvailableLicenseCount(int totalLicCount, int totalDoorCount)
		{
			if (totalLicCount <= 0 || totalDoorCount >= totalLicCount)
			{
				return 0;
			}
			return totalLicCount - totalDoorCount;
		}

		private static int GetAvailableReaderCount(DataSet readers, SIOType sioType = SIOType.NotValid)
		{
			// Counts rows whose column 4 holds a SIO type other than -1. The NotValid default
			// counts types other than Schlage, ENGAGELockRev, MercuryOneReader and Olc. Passing
			// ENGAGELockRev or the Schlage type matches both of those, while MercuryOneReader and
			// Olc match only themselves.
			return readers.Tables[0].Rows.Cast<DataRow>().Count(s =>
				s.ItemArray[4] != null &&
				(int)s.ItemArray[4] != -1 &&
				((sioType == SIOType.NotValid && (int)s.ItemArray[4] != (int)SIOType.MercFourReaderInputsSchlage && (int)s.ItemArray[4] != (int)SIOType.ENGAGELockRev && (int)s.ItemArray[4] != (int)SIOType.MercuryOneReader && (int)s.ItemArray[4] != (int)SIOType.Olc) ||
				 (sioType == SIOType.MercuryOneReader && (int)s.ItemArray[4] == (int)SIOType.MercuryOneReader) ||
				 (((int)sioType == (int)SIOType.ENGAGELockRev || sioType == SIOType.MercFourReaderInputsSchlage) && ((int)s.ItemArray[4] == (int)SIOType.MercFourReaderInputsSchlage || (int)s.ItemArray[4] == (int)SIOType.ENGAGELockRev)) ||
				 (sioType == SIOType.Olc && (int)s.ItemArray[4] == (int)SIOType.Olc)));
		}
	}
}
