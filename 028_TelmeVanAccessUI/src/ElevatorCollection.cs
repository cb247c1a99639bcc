/*
 * Holds the elevators of one controller as an ACRCollection, which does the reading and adding.
 * This class supplies the Elevator objects for new and stored rows, the elevator read procedure
 * and the elevator part of the status cache. Both constructors set the status report type to
 * Elevator.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;


namespace TelmeVan.AccessUI
{
	public class ElevatorCollection : ACRCollection
	{
		public ElevatorCollection(LinkNode nodeCurrent, int maxIndex)
			: base(nodeCurrent, maxIndex)
		{
			_ReportType = StatusReportType.Elevator;
		}

		public ElevatorCollection(object parent)
			: base(parent)
		{
			_ReportType = StatusReportType.Elevator;

		}

		protected override ACR CreateAcrObject(int databaseId, int mercuryIndex, object parent)
		{
			// Factory for a new elevator; the base class supplies the fresh database id and
			// Mercury index.
			return new Elevator(databaseId, mercuryIndex, parent);
		}

		protected override ACR CreateAcrObject(int databaseId, int scpId, int mercuryIndex, int readerConfigurationId, int pairedAcrId, int readerSioId, int readerId, int strikeSioId, int strikeOutputId, int strikeMinimumTime, int strikeMaximumTime, int strikeModeId, int doorSioId, int doorInputId, int doorHoldOpenTime, int rex0SioId, int rex0InputId, int rex1SioId, int rex1InputId, int alternateReaderSioId, int alternateReaderId, int alternateReaderConfigurationId, int cardDataFormatFlag, int antiPassbackModeId, int antiPassbackAreaInId, int antiPassbackAreaToId, int acrControlFlags, int offlineModeId, int defaultModeId, int ledModeId, int preHeldOpenAlarm, int antiPassbackDelay, int adaDoorStrikeTime, int adaDoorHoldOpenTime, int rexTimeZoneMask, int rexTimeZoneMaskLast, int readerFlags, object parent)
		{
			// Factory for a stored elevator, passing each column value to Elevator in the same
			// order as the door factory.
			return new Elevator(databaseId, scpId, mercuryIndex, readerConfigurationId, pairedAcrId, readerSioId, readerId, strikeSioId, strikeOutputId, strikeMinimumTime, strikeMaximumTime, strikeModeId, doorSioId, doorInputId, doorHoldOpenTime, rex0SioId, rex0InputId, rex1SioId, rex1InputId, alternateReaderSioId, alternateReaderId, alternateReaderConfigurationId, cardDataFormatFlag, antiPassbackModeId, antiPassbackAreaInId, antiPassbackAreaToId, acrControlFlags, offlineModeId, defaultModeId, ledModeId, preHeldOpenAlarm, antiPassbackDelay, adaDoorStrikeTime, adaDoorHoldOpenTime, rexTimeZoneMask, rexTimeZoneMaskLast, readerFlags, parent);
		}

		protected override SqlCommand CreateReadCommand(SqlConnection connection)
		{
			// Only the procedure name and type are set here; parameters come from the base class.
			SqlCommand command = new SqlCommand("ID_ACRElevatorRead", connection);
			command.CommandType = System.Data.CommandType.StoredProcedure;
			return command;
		}

		public override bool IsExposedForMonitorAndControl
		{
			get { return true; }
		}

		protected override List<SCPReplyStatusReportBase> UpdateCacheForOfflineController(Int16 controllerId)
		{
			// Offline handling uses the elevator part of the shared status cache.
			return _statusCacheManager.UpdateElevatorCacheForOfflineController(controllerId);
		}
	}
}
