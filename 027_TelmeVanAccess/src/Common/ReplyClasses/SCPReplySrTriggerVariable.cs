/*
 * Trigger variable status reply that leaves parsing and Description to the base class. It prepares
 * an ID_Status_409 call with no parameters and does nothing in UpdateStatusIcon.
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
	public class SCPReplySrTriggerVariable : SCPReplyAssetSrBase
	{
		public short[] TriggerVariableStatus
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

		public override string Description
		{
			get
			{
				return base.Description;
 			}
		}

		public SCPReplySrTriggerVariable() {}

		public SCPReplySrTriggerVariable(byte[] baRawData) : base(baRawData) {}

		public override SqlCommand CreateCommandWithParameters(SqlConnection connection)
		{
			SqlCommand readStatusCmd = new SqlCommand("ID_Status_409", connection);
			readStatusCmd.CommandType = CommandType.StoredProcedure;

			return readStatusCmd;
		}

		public override void UpdateStatusIcon()
		{
		}
	}
}
