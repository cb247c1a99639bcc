/*
 * Reports status for a range of time zones. The base class parses the raw reply, TimezoneStatus
 * passes through to its Status array, and CreateCommandWithParameters prepares an ID_Status_408
 * call from Count and First. UpdateStatusIcon runs no query.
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
	public class SCPReplySrTimezone : SCPReplyAssetSrBase
	{
		public short[] TimezoneStatus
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

		public SCPReplySrTimezone() {}

		public SCPReplySrTimezone(byte[] baRawData) : base(baRawData) {}

		public override SqlCommand CreateCommandWithParameters(SqlConnection connection)
		{
			SqlCommand readStatusCmd = new SqlCommand("ID_Status_408", connection);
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
			// Creates and disposes a connection without opening it, so no icon is set for any
			// entry.
			using (SqlConnection conn = new SqlConnection(TelmeVan.AppContext.One.Settings.SystemDBConnStr))
			{
			}
		}
	}
}
