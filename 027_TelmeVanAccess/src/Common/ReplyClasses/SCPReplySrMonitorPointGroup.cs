/*
 * Parses and reports the status of one monitor point group. The constructor reads the group
 * number, mask count and active-point count, followed by a fixed table of 128 type/source pairs
 * from the raw reply. BuildActiveNameLists resolves the first NumberOfActiveMonitorPoints pairs to
 * names through ID_Status_411_Names and sorts them into monitor point, held-open and forced-open
 * lists; Description reads the monitor point list. Armed or disarmed, for both the icon and the
 * text, depends only on whether the mask count is zero.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Generic;

using TelmeVan;
using static TelmeVan.AppContext;
using TelmeVan.Text;
using TelmeVan.Extensions;
using TelmeVan.Data.SqlClient;

namespace TelmeVan.Access.Common.ReplyClasses
{
	[Serializable]
	public class SCPReplySrMonitorPointGroup : SCPReplyStatusReportBase
	{
		//Local constants
		// Actual point constants
		private const int INDEX_MP_NUMBER			= 0;
		/// <summary>
		/// Byte offsets of three consecutive 16-bit header fields at 0, 2 and 4, with the pair
		/// table starting at byte 6.
		/// </summary>
		private const int INDEX_MASK_COUNT			= 2;
		private const int INDEX_NUM_ACTIVE_POINTS	= 4;
		private const int INDEX_ACTIVE_MP_LIST		= 6;
		/// <summary>
		/// The table is MAX_MP_PER_MPG*SHORT_SIZE = 256 shorts, holding a type and a source per
		/// entry, so 512 bytes follow the header.
		/// </summary>
		private const int MAX_MP_PER_MPG			= 128;	// max MPs per MPG: 128
		private const int SHORT_SIZE				= 2;

		// Monitor Point Types
		private const int TYPE_MONITOR				= 1;
		/// <summary>
		/// BuildActiveNameLists files type 1 as a monitor point and type 3 as held open. Any other
		/// value, not only 2, goes into the forced-open list.
		/// </summary>
		private const int TYPE_ACR_FORCED_OPEN		= 2;
		private const int TYPE_ACR_HELD_OPEN		= 3;

		private const short STATUS_ARMED			= 1;
		private const short STATUS_DISARMED			= 2;

		private short					_MpgNumber;
		private short					_MaskCount;
		private short					_NumActivePoints;
		private short[]					_ActiveMonitorPointList;
		/// <summary>
		/// These three lists are null until BuildActiveNameLists runs, and each call replaces them
		/// with new lists.
		/// </summary>
		private List<string>			_ActiveMonitorPoints;
		private List<string>			_ActiveHeldOpenAcrs;
		private List<string>			_ActiveForcedOpenAcrs;
		private short					_controllerId;

		public short MonitorPointGroupNumber
		{
			get
			{
				return _MpgNumber;
			}
			set
			{
				_MpgNumber = value;
			}
		}

		public short MaskCount
		{
			get
			{
				return _MaskCount;
			}
			set
			{
				_MaskCount = value;
			}
		}

		public short NumberOfActiveMonitorPoints
		{
			get
			{
				return _NumActivePoints;
			}
			set
			{
				_NumActivePoints = value;
			}
		}

		public short[] ActiveMonitorPointList
		{
			get
			{
				return _ActiveMonitorPointList;
			}
			set
			{
				_ActiveMonitorPointList = value;
			}
		}

		/// <summary>
		/// Reads ActiveMonitorPoints, which is null until BuildActiveNameLists has run. Held-open
		/// and forced-open names are not part of this text.
		/// </summary>
		[System.ComponentModel.Localizable(false)]
		public override string Description
		{
			get
			{
				return

                "\tMonitor Point Group #:" + MonitorPointGroupNumber.ToString() +
				"\tMask Count:" + MaskCount.ToString() +
				"\t# of Active Points:" + NumberOfActiveMonitorPoints.ToString() +
					Environment.NewLine + 
				"\tActive Monitor Points:" + 
				TextHelper.Instance.Delimit(ActiveMonitorPoints);
			}
		}

		public List<string> ActiveMonitorPoints 
		{
			 get
			{
				return this._ActiveMonitorPoints;
			}
		}

		public List<string> ActiveHeldOpenAcrs 
		{
			get
			{
				return this._ActiveHeldOpenAcrs;
			}
		}

		public List<string> ActiveForcedOpenAcrs 
		{		
			get
			{
				return this._ActiveForcedOpenAcrs;
			}
		}

		/// <summary>
		/// Needs at least 518 bytes: 6 header bytes plus 256 shorts. A shorter array makes
		/// BitConverter throw, and the exception is traced and rethrown, so construction fails
		/// instead of returning a partly filled object.
		/// </summary>
		[System.ComponentModel.Localizable(false)]
		public SCPReplySrMonitorPointGroup(byte[] bRawStatus, short controllerId)
		{
			try
			{
				int nCount = 0;

				MonitorPointGroupNumber  = BitConverter.ToInt16(bRawStatus, INDEX_MP_NUMBER);
				MaskCount				 = BitConverter.ToInt16(bRawStatus, INDEX_MASK_COUNT);
				NumberOfActiveMonitorPoints = BitConverter.ToInt16(bRawStatus, INDEX_NUM_ACTIVE_POINTS);

				ActiveMonitorPointList	 = new short[MAX_MP_PER_MPG*SHORT_SIZE];

				this._controllerId = controllerId;
				
				// nCount is now a byte offset into the raw reply, advanced by 2 for each short
				// copied into the table.
				nCount = INDEX_ACTIVE_MP_LIST;
				// Fill ActivePointList list
				for( int i = 0; i < MAX_MP_PER_MPG*SHORT_SIZE; i++)
				{
					ActiveMonitorPointList[i] = BitConverter.ToInt16(bRawStatus, nCount);
					nCount += 2;
				}

			}
			catch (System.Exception ex)
			{
				ex.WriteToTrace();
				throw;
			}
		}

		/// <summary>
		/// Runs one ID_Status_411_Names lookup per active pair on a shared connection. The loop
		/// index steps by two per pass, once in the type read and once in the for header. With 3
		/// active points, i takes the values 0, 2 and 4, reading types from slots 0, 2 and 4 and
		/// sources from 1, 3 and 5. A count above 128 runs past the 256-slot table and throws
		/// IndexOutOfRangeException. A pair whose lookup returns no row adds no name, and only the
		/// first row's Name is used.
		/// </summary>
		public void BuildActiveNameLists()
		{
			this._ActiveMonitorPoints = new List<string>();
			this._ActiveForcedOpenAcrs = new List<string>();
			this._ActiveHeldOpenAcrs = new List<string>();

			using (SqlConnection conn = new SqlConnection(TelmeVan.AppContext.One.Settings.SystemDBConnStr))
			{
				conn.Open();
				for (int i = 0; i < this._NumActivePoints*SHORT_SIZE; i++)
				{
					SqlCommand command = new SqlCommand("ID_Status_411_Names", conn);
					command.CommandType = CommandType.StoredProcedure;

					// Type
                                        SqlParameter param;
					short nType = this._ActiveMonitorPointList[i++];
					param = new SqlParameter("@Type_ID", SqlDbType.SmallInt);
                    param.Value = nType;
                    command.Parameters.Add(param);

					// Source
					short nSource = this._ActiveMonitorPointList[i];
					param = new SqlParameter("@Source_ID", SqlDbType.SmallInt);
					param.Value = nSource;
					command.Parameters.Add(param);
					
					// SCP ID
					param = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
					param.Value = this._controllerId;
					command.Parameters.Add(param);
					
					using (SqlDataReader reader = command.ExecuteReader())
					{
						if (reader.Read())
						{
							// Get the name from the database
							string name = Convert.ToString(reader["Name"]);
							// Determine if the device is a monitor point or an ACR and put it in the 
							// appropriate List
							if (nType == TYPE_MONITOR)
							{
								this._ActiveMonitorPoints.Add(name);
							}
							else if (nType == TYPE_ACR_HELD_OPEN)
							{
								this._ActiveHeldOpenAcrs.Add(name);
							}
							else
							{
								// forced open ACR
								this._ActiveForcedOpenAcrs.Add(name);
							}
						}

					}	// using Reader

				}	// for loop
				
			}	// using conn
		}

		public override SqlCommand CreateCommandWithParameters(SqlConnection connection)
		{
			SqlCommand readStatusCmd = new SqlCommand("ID_Status_411", connection);
			readStatusCmd.CommandType = CommandType.StoredProcedure;

			// Count - MPG Number (one per SCP)
			SqlParameter parameter = new SqlParameter("@Source_ID", SqlDbType.SmallInt);
			parameter.SetShort(_MpgNumber); 
			readStatusCmd.Parameters.Add(parameter);

			return readStatusCmd;
		}

		/// <summary>
		/// Update each DatabaseIdStatus object in the StatusReplyList with a status icon.
		/// </summary>
		public override void UpdateStatusIcon()
		{
			// Looks up a single icon for the whole group and stores it in the base _databaseStatus
			// rather than in a list. For example, a mask count of 3 sends code 2 (disarmed), and a
			// count of 0 sends 1 (armed).
			short nStatus = 0;
			
			// Armed requires no masks; anything else maps to
			// disarmed.
			if( _MaskCount == 0)
			{
				nStatus = STATUS_ARMED;	// Armed
			}
			else
			{
				nStatus = STATUS_DISARMED;	// Disarmed
			}

			using (SqlConnection conn = new SqlConnection(TelmeVan.AppContext.One.Settings.SystemDBConnStr))
			{
				conn.Open();
				
				SqlCommand cmd = new SqlCommand("ID_StatusIconRead_4xx", conn);
				cmd.CommandType = CommandType.StoredProcedure;

                SqlParameter param;

				// Report Type_ID
				param = new SqlParameter("@StatusReportType_ID", SqlDbType.SmallInt);
				param.SetShort(Convert.ToInt16(StatusReportType.MonitorPointGroup));
				cmd.Parameters.Add(param);

				// Determined Status
				param = new SqlParameter("@CodeDeterminedStatus", SqlDbType.SmallInt);
				param.SetShort(nStatus);
				cmd.Parameters.Add(param);
						
				// StatusIcon_ID
				param = new SqlParameter("@StatusIconId", SqlDbType.SmallInt);
				param.Direction = ParameterDirection.Output;
				cmd.Parameters.Add(param);
				
				// The output parameter holds the icon id only after this call returns.
				cmd.ExecuteNonQuery();

				_databaseStatus.StatusIcon = param.Value.GetShort();
			}
		}
		/// <summary>
		/// databaseStatus is not consulted, and statusTwo is always empty.
		/// </summary>
		public override void RetrieveStatuses(DatabaseIdStatus databaseStatus, out string statusOne, out string statusTwo)
		{
			statusOne = string.Empty;
			statusTwo = string.Empty;

			// The text checks only the mask count, as the icon does.
			if( _MaskCount == 0)
			{
				statusOne = ResUI.StatusMpgArmed;
			}
			else
			{
				statusOne = ResUI.StatusMpgDisarmed;
			}

		}
	}
}
