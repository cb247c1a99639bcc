/*
 * Abstract base for status reports that hold a DatabaseIdStatus. Subclasses build a SQL command on
 * a given connection and update the status icon, and Description returns null here.
 */
using System;
using System.Data.SqlClient;

namespace TelmeVan.Access.Common.ReplyClasses
{
	[Serializable]
	public abstract class SCPReplyStatusReportBase : SCPReplyStatusReplyBase
	{
		protected DatabaseIdStatus _databaseStatus;

		public override string Description
		{
			get
			{
				return null;
			}
		}

		public DatabaseIdStatus StatusObject
		{
			get
			{
				return _databaseStatus;
			}
			set
			{
				_databaseStatus = value;
			}
		}

		public abstract SqlCommand CreateCommandWithParameters(SqlConnection connection);

		public abstract void UpdateStatusIcon();

		/// <summary>
		/// The default sets both outputs to empty strings and does not use the argument.
		/// </summary>
		public virtual void RetrieveStatuses(DatabaseIdStatus databaseStatus, out string statusOne, out string statusTwo)
		{
			statusOne = string.Empty;
			statusTwo = string.Empty;
		}
	}
}
