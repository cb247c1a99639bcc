/*
 * Reports status for a range of control points. CreateCommandWithParameters prepares a call to the
 * ID_Status_406 stored procedure from the base Count and First values. UpdateStatusIcon then walks
 * _StatusReturnList, reduces each entry's status word to a code with DetermineStatus, and asks
 * ID_StatusIconRead_4xx for the matching icon id. RetrieveStatuses applies the same bit tests to
 * produce display text instead of a code. The status array itself lives in the base class and is
 * reached through ControlPointStatus.
 */
using System;
using System.Data;
using System.Data.SqlClient;

using TelmeVan;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.ReplyClasses
{
	[Serializable]
	public class SCPReplySrControlPoint : SCPReplyAssetSrBase
	{
		/// Status bit constants
		private const short STATUS_DISCONNECT = 1;
		private const short STATUS_OFFLINE    = 2;
		private const short STATUS_SECURE     = 3;
		private const short STATUS_ALARM      = 4;

		/// <summary>
		/// Passes straight through to base.Status with no conversion of its own.
		/// </summary>
		public short[] ControlPointStatus
		{
			get
			{
				return base.Status;
			}
			set
			{
				base.Status = value;
			}
		}

		public SCPReplySrControlPoint() {}

		/// <summary>
		/// Hands the raw reply bytes to the base constructor, which does all parsing for this type.
		/// </summary>
		public SCPReplySrControlPoint(byte[] baRawData) : base(baRawData) {}

		/// <summary>
		/// Maps one entry's status word to a code. The SupervisoryFault value is used as a mask
		/// over the status, and the masked result is compared with the Active and Inactive values.
		/// Offline and NotAttached are tested as flags whose bits must all be set. If the point is
		/// attached, online and the masked value is neither Active nor Inactive, the default SECURE
		/// (3) is returned. For example, with NotAttached clear, m_nCount 5 and Offline set, the
		/// result is 2 (OFFLINE).
		/// </summary>
		private short DetermineStatus(DatabaseIdStatus status)
		{
			short nCodeDeterminedStatus = SCPReplySrControlPoint.STATUS_SECURE;

			// Convert the status into an integer for bitwise operations
			int nChangeStatus = Convert.ToInt32(status.Status);

			///////////////////
			// STATUS
			///////////////////
			bool bActive			= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nChangeStatus) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Active));
			bool bInactive			= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nChangeStatus) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Inactive));
			bool bOffline			= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Offline)  == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Offline) & nChangeStatus));
			bool bNotAttached		= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.NotAttached)  == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.NotAttached) & nChangeStatus));

			// The attached path needs a positive count as well. A zero count falls to the else
			// branch and gives OFFLINE even for an attached point. A count that is not attached
			// and not zero, negative included, gives DISCONNECT.
			if( ((!bNotAttached) && (m_nCount > 0)) )
			{
				if( !bOffline )
				{
					if( bInactive )
					{
						nCodeDeterminedStatus = SCPReplySrControlPoint.STATUS_SECURE;
					}
					else
					{
						if( bActive )
						{
							nCodeDeterminedStatus = SCPReplySrControlPoint.STATUS_ALARM;
						}
					}
				}
				else
				{
					nCodeDeterminedStatus = SCPReplySrControlPoint.STATUS_OFFLINE;
				}
			}
			else
			{
				if (m_nCount == 0)
				{
					nCodeDeterminedStatus = SCPReplySrControlPoint.STATUS_OFFLINE;
				}
				else
				{
					nCodeDeterminedStatus = SCPReplySrControlPoint.STATUS_DISCONNECT;
				}
			}

			return nCodeDeterminedStatus;
		}

		public override SqlCommand CreateCommandWithParameters(SqlConnection connection)
		{
            SqlCommand readStatusCmd = new SqlCommand("ID_Status_406", connection);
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
			SqlParameter param;

			// One opened connection is shared by every per-entry command. An empty list opens it
			// and runs nothing. An exception in any call ends the loop, leaving earlier entries
			// updated and later ones untouched.
			using (SqlConnection conn = new SqlConnection(TelmeVan.AppContext.One.Settings.SystemDBConnStr))
			{
				conn.Open();
				
				// Update the icon of each DatabaseIdStatus object
				foreach (DatabaseIdStatus status in _StatusReturnList)
				{
					short nCodeDeterminedStatus = DetermineStatus(status);

					SqlCommand cmd = new SqlCommand("ID_StatusIconRead_4xx", conn);
					cmd.CommandType = CommandType.StoredProcedure;

					// Report Type_ID
					param = new SqlParameter("@StatusReportType_ID", SqlDbType.SmallInt);
					param.Value  = Convert.ToInt16(StatusReportType.ControlPoint);

					// Determined Status
					SqlParameter param2 = new SqlParameter("@CodeDeterminedStatus", SqlDbType.SmallInt);
					param2.Value = nCodeDeterminedStatus;
							
					// StatusIcon_ID
					SqlParameter param3 = new SqlParameter("@StatusIconId", SqlDbType.SmallInt);
					param3.Direction = ParameterDirection.Output;

					// Add them all
					cmd.Parameters.Add(param );
					cmd.Parameters.Add(param2);
					cmd.Parameters.Add(param3);
					
					cmd.ExecuteNonQuery();

					// The output parameter holds the icon id only after ExecuteNonQuery returns. A
					// DBNull output would make Convert.ToInt16 throw.
					status.StatusIcon = Convert.ToInt16(param3.Value);
				}
			}
		}

		/// <summary>
		/// Gives display text from the same bit tests as DetermineStatus, but without the m_nCount
		/// check, so a not-attached entry always reads Disconnected. Only statusOne is ever
		/// assigned and statusTwo stays empty. If the masked value is neither Active nor Inactive
		/// on an online point, statusOne also stays empty.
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
			bool bActive		= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nInt) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Active));
			bool bInactive		= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFault) & nInt) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Inactive));
			bool bOffline		= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Offline)  == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Offline) & nInt));
			bool bNotAttached	= (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.NotAttached)  == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.NotAttached) & nInt));

			if( !bNotAttached)
			{
				if( !bOffline)				
				{
					if( bInactive)
					{
						statusOne = ResUI.StatusInactive;
					}
					else
					{
						if( bActive)
						{
							statusOne = ResUI.StatusActive;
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
				statusOne = ResUI.StatusDisconnected;
			}
		}
	}
}
