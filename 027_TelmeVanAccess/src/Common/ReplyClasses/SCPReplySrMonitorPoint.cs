/*
 * Reports status for a range of monitor points. CreateCommandWithParameters prepares an
 * ID_Status_405 call from the base Count and First. UpdateStatusIcon turns each _StatusReturnList
 * entry's status word into one of seven codes with DetermineStatus, then fetches its icon id from
 * ID_StatusIconRead_405, passing the entry's database id as well. RetrieveStatuses decodes the
 * same bits into one or two localized strings. In both, offline and not-attached outrank faults,
 * and faults outrank the active and inactive reading.
 */
using System;
using System.Data;
using System.Data.SqlClient;

using TelmeVan;
using TelmeVan.Text;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.ReplyClasses
{
	[Serializable]
	public class SCPReplySrMonitorPoint : SCPReplyAssetSrBase
	{
		/// Status bit constants
		private const short STATUS_DISCONNECT	= 1;
		private const short STATUS_OFFLINE		= 2;
		private const short STATUS_SECURE		= 3;
		private const short STATUS_ALARM		= 4;
		private const short STATUS_FAULT		= 5;
		private const short STATUS_EXIT_DELAY	= 6;
		private const short STATUS_ENTRY_DELAY	= 7;

		/// <summary>
		/// Passes straight through to the base Status array.
		/// </summary>
		public short[] MonitorPointStatus
		{
			get
			{
				return Status;
			}
			set
			{
				base.Status = value;
			}
		}

		public SCPReplySrMonitorPoint() {}

		public SCPReplySrMonitorPoint(byte[] baRawData) : base(baRawData) {}

		/// <summary>
		/// Active, inactive and each fault kind are true when the status ANDed with
		/// SupervisoryFault equals that one value. Offline, Mask, EntryExitDelay, EntryDelay and
		/// NotAttached are tested as flags with all their bits set. The code is chosen by branch
		/// priority rather than by combining these results.
		/// </summary>
		private short DetermineStatus(DatabaseIdStatus status)
		{
			short nCodeDeterminedStatus = SCPReplySrMonitorPoint.STATUS_SECURE;

			// Convert the status into an integer for bitwise operations
			int nChangeStatus = Convert.ToInt32(status.Status);

			///////////////////
			// STATUS
			///////////////////
			bool bActive				= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nChangeStatus) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Active));
			bool bInactive				= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nChangeStatus) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Inactive));
			bool bGroundFault			= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nChangeStatus) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.GroundFault));
			bool bShort					= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nChangeStatus) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Short));
			bool bOpenCircuit			= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nChangeStatus) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.OpenCircuit));
			bool bForeignVoltage		= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nChangeStatus) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.ForeignVoltage));
			bool bNSettling				= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nChangeStatus) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.NonSettlingError));
			bool bSupervisoryFault		= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nChangeStatus) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault));
			bool bOffline				= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Offline)  == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Offline) & nChangeStatus));
			bool bMask					= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Mask)  == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Mask) & nChangeStatus));
			bool bEntryExitDelay		= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.EntryExitDelay)  == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.EntryExitDelay) & nChangeStatus));
			bool bEntryDelay			= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.EntryDelay)  == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.EntryDelay) & nChangeStatus));
			bool bNotAttached			= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.NotAttached)  == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.NotAttached) & nChangeStatus));

			// check ID_Status for descriptions
			if( ((!bNotAttached) && (m_nCount > 0)) )
			{
				if( !bOffline )
				{
					// Any fault kind wins over the delay and active tests. After it, in order,
					// come EntryExitDelay (6), EntryDelay (7), secure (3) and alarm (4).
					if (bGroundFault || bShort || bOpenCircuit || bForeignVoltage || bNSettling || bSupervisoryFault)
					{
						nCodeDeterminedStatus = SCPReplySrMonitorPoint.STATUS_FAULT;
					}
					else
					{
						if( bEntryExitDelay )
						{
							nCodeDeterminedStatus = SCPReplySrMonitorPoint.STATUS_EXIT_DELAY;
						}
						else if( bEntryDelay )
						{
							nCodeDeterminedStatus = SCPReplySrMonitorPoint.STATUS_ENTRY_DELAY;
						}
						else if( (bActive && bMask) || bInactive)
						{
							// A masked active point reads as secure, like an inactive one. For
							// example, if bActive is true and no fault or delay test holds, the
							// code is 4, or 3 when bMask is also true. This test must stay ahead
							// of the plain bActive branch, or masked points would report ALARM.
							nCodeDeterminedStatus = SCPReplySrMonitorPoint.STATUS_SECURE;
						}
						else if( bActive )
						{
							// If no branch matches, for example when the masked value is neither
							// active nor inactive, the default SECURE (3) set at the top is
							// returned.
							nCodeDeterminedStatus = SCPReplySrMonitorPoint.STATUS_ALARM;
						}
					}
				}
				else
				{
					nCodeDeterminedStatus = SCPReplySrMonitorPoint.STATUS_OFFLINE;
				}
			}
			else
			{
				if (m_nCount == 0)
				{
					nCodeDeterminedStatus = SCPReplySrMonitorPoint.STATUS_OFFLINE;
				}
				else
				{
					nCodeDeterminedStatus = SCPReplySrMonitorPoint.STATUS_DISCONNECT;
				}
			}

			return nCodeDeterminedStatus;
		}

        public override SqlCommand CreateCommandWithParameters(SqlConnection connection)
		{
            SqlCommand readStatusCmd = new SqlCommand("ID_Status_405", connection);
            readStatusCmd.CommandType = CommandType.StoredProcedure;

			SqlParameter parameter = new SqlParameter("@Count", SqlDbType.SmallInt);
			parameter.SetShort(Count);

			readStatusCmd.Parameters.Add(parameter);

			parameter = new SqlParameter("@Source_ID", SqlDbType.SmallInt);
			parameter.SetShort(First);
			
			readStatusCmd.Parameters.Add(parameter);
			
			return readStatusCmd;
		}

		/// <summary>
		/// Update each DatabaseIdStatus object in the StatusReplyList with a status icon.
		/// </summary>
		public override void UpdateStatusIcon()
		{
			SqlParameter statusParam;

			// One connection serves every per-entry call, and an empty _StatusReturnList opens it
			// and runs nothing. A failure in any call stops the loop with earlier entries already
			// updated.
			using (SqlConnection conn = new SqlConnection(TelmeVan.AppContext.One.Settings.SystemDBConnStr))
			{
				conn.Open();
				
				// Update the icon of each DatabaseIdStatus object
				foreach (DatabaseIdStatus status in _StatusReturnList)
				{
					short nCodeDeterminedStatus = DetermineStatus(status);

					SqlCommand cmd = new SqlCommand("ID_StatusIconRead_405", conn);
					cmd.CommandType = CommandType.StoredProcedure;

					// Record ID
					SqlParameter recordIdParam = new SqlParameter("@DatabaseId", SqlDbType.SmallInt);
					// This lookup also sends the entry's database id, in addition to the report
					// type and code that the control point lookup sends.
					recordIdParam.Value = status.DatabaseId;
					
					// Report Type_ID
					SqlParameter reportTypeIdParam = new SqlParameter("@StatusReportType_ID", SqlDbType.SmallInt);
					reportTypeIdParam.Value = Convert.ToInt16(StatusReportType.MonitorPoint);

					// Determined Status
					SqlParameter determinedStatusParam = new SqlParameter("@CodeDeterminedStatus", SqlDbType.SmallInt);
					determinedStatusParam.Value = nCodeDeterminedStatus;
							
					// StatusIcon_ID
					statusParam = new SqlParameter("@StatusIconId", SqlDbType.SmallInt);
					statusParam.Direction = ParameterDirection.Output;

					// Add them all
					cmd.Parameters.Add(recordIdParam);
					cmd.Parameters.Add(reportTypeIdParam);
					cmd.Parameters.Add(determinedStatusParam);
					cmd.Parameters.Add(statusParam);
					
					cmd.ExecuteNonQuery();

					// Read only after ExecuteNonQuery. A DBNull output would make Convert.ToInt16
					// throw.
					status.StatusIcon = Convert.ToInt16(statusParam.Value);
				}
			}
		}

		/// <summary>
		/// Text counterpart of DetermineStatus, but it skips the m_nCount check and reports a
		/// not-attached point as Offline rather than Disconnected. Faults are named in the order
		/// short, open circuit, foreign voltage, and any other fault kind shows as the general
		/// fault condition. statusTwo is only ever set to Masked, for an inactive or active point
		/// with Mask set. In the masked active case, statusOne becomes Secure instead of Alarm.
		/// </summary>
		public override void RetrieveStatuses(DatabaseIdStatus databaseStatus, out string statusOne, out string statusTwo)
		{
			// Set the returns to empty strings to indicate to the caller that no returned strings
			statusOne = string.Empty;
			statusTwo = string.Empty;

			// Retrieve the full status collection of this querried device
			short nStatus = databaseStatus.Status;

			// Convert the status into an integer for bitwise operations
			int nInt = Convert.ToInt32(nStatus);

			///////////////////
			// STATUS
			///////////////////
			bool bActive				= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nInt) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Active));
			bool bInactive				= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nInt) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Inactive));
			bool bGroundFault			= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nInt) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.GroundFault));
			bool bShort					= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nInt) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Short));
			bool bOpenCircuit			= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nInt) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.OpenCircuit));
			bool bForeignVoltage		= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nInt) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.ForeignVoltage));
			bool bNSettling				= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nInt) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.NonSettlingError));
			bool bSupervisoryFault		= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nInt) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault));
			bool bOffline				= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Offline)  == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Offline) & nInt));
			bool bMask					= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Mask)  == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Mask) & nInt));
			bool bEntryExitDelay		= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.EntryExitDelay)  == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.EntryExitDelay) & nInt));
			bool bEntryDelay			= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.EntryDelay)  == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.EntryDelay) & nInt));
			bool bNotAttached			= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.NotAttached)  == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.NotAttached) & nInt));

			if( !bNotAttached)
			{
				if( !bOffline)
				{
					if (bGroundFault || bShort || bOpenCircuit || bForeignVoltage || bNSettling || bSupervisoryFault)
					{
						if( bShort)
						{
							statusOne = ResUI.StatusShort;
						}
						else if( bOpenCircuit)
						{
							statusOne = ResUI.StatusOpen;
						}
						else if( bForeignVoltage)
						{
							statusOne = ResUI.StatusForeignVoltage;
						}
						else
						{
							statusOne = ResUI.StatusFaultCondition;
						}
					}
					else
					{
						if( bInactive)
						{
							statusOne = ResUI.StatusSecure;
							if( bMask)
							{
								statusTwo = ResUI.StatusMasked;
							}
						}
						else
						{
							if( bActive)
							{
								if( bMask)
								{
									statusOne = ResUI.StatusSecure;
									statusTwo = ResUI.StatusMasked;
								}
								else
								{
									statusOne = ResUI.StatusAlarm;
								}
							}
						}
					}
				}
				else
				{
					statusOne = ResUI.StatusOffline;
				}
			}
			else
			{
				statusOne = ResUI.StatusOffline;
			}			
		}
	}
}
