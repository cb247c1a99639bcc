using System.Data;
using System.Data.SqlClient;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
	/// <summary>
	/// Partner readers; the limit per channel comes from the "RalvariaControllersPerChannel"
	/// setting, which replaces the maxIndex passed in.
	/// </summary>
	public class RalvariaReaderCollection : ACRCollection
	{
		public override int MenuMask
		{
			get
			{
				// 0x02 is always set; 0x04 is added whenever any reader exists.
				const int menues = 0x02;
				var points = Lookup.GetAvailablePoints(SCPId, Lookup.IoBoardType.ACR, -1, false, false, false);
				// Add (0x01) requires more than one available reader point and room below
				// MaxIndex.
				if (points.Tables[0].Rows.Count > 1 &&
					 Count < MaxIndex)
				{
					int menus = menues | 0x01;
					if (Count > 0)
					{
						menus = menus | 0x04;
					}
					return menus;
				}
				if (Count > 0)
				{
					return menues | 0x04;
				}
				return menues;
			}
		}

		public RalvariaReaderCollection(LinkNode nodeCurrent, int maxIndex)
			: base(nodeCurrent, maxIndex)
		{
			MaxIndex = AccessCommonLookup.ReadMaxCount("RalvariaControllersPerChannel");
		}

		public RalvariaReaderCollection(object parent) : base(parent)
		{
			MaxIndex = AccessCommonLookup.ReadMaxCount("RalvariaControllersPerChannel");
		}

		protected override ACR CreateAcrObject(int databaseId, int mercuryIndex, object parent)
		{
			return new RalvariaReader(databaseId, mercuryIndex, parent);
		}

		/// <summary>
		/// Only the ID, SCP, Mercury index, configuration, pairing, reader and antipassback area values
		/// reach the reader; the strike, door, REX and mode arguments are dropped.
		/// </summary>
		protected override ACR CreateAcrObject(int databaseId, int scpId, int mercuryIndex, int readerConfigurationId, int pairedAcrId, int readerSioId,
			int readerId, int strikeSioId, int strikeOutputId, int strikeMinimumTime, int strikeMaximumTime, int strikeModeId, int doorSioId, int doorInputId, int doorHoldOpenTime,
			int rex0SioId, int rex0InputId, int rex1SioId, int rex1InputId, int alternateReaderSioId, int alternateReaderId, int alternateReaderConfigurationId,
			int cardDataFormatFlag, int antiPassbackModeId, int antiPassbackAreaInId, int antiPassbackAreaToId, int acrControlFlags, int offlineModeId, int defaultModeId,
			int ledModeId, int preHeldOpenAlarm, int antiPassbackDelay, int adaDoorStrikeTime, int adaDoorHoldOpenTime, int rexTimeZoneMask, int rexTimeZoneMaskLast,
			int readerFlags, object parent)
		{
			return new RalvariaReader(
				databaseId, scpId, mercuryIndex, readerConfigurationId, pairedAcrId, readerId, antiPassbackAreaInId, antiPassbackAreaToId, parent);
		}

		/// <summary>
		/// Rows are read by the ID_ACRRalvariaReaderRead stored procedure, not by the base read
		/// command.
		/// </summary>
		protected override SqlCommand CreateReadCommand(SqlConnection connection)
		{
			return new SqlCommand("ID_ACRRalvariaReaderRead", connection) { CommandType = CommandType.StoredProcedure };
		}

	}
}
