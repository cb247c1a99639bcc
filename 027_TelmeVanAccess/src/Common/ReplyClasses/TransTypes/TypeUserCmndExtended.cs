using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Runtime.InteropServices;
using TelmeVan.Data.SqlClient;
using TelmeVan.Text;
using TelmeVan.Premisys;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
	#region class TypeUserCmndExtended
	/// <summary>
	/// Class to store Extended User Command Transaction.
	/// </summary>
	[Serializable]
	public class TypeUserCmndExtended : SCPReplyTransaction
	{
		// Constants for marshalling
		private const Int32 INDEX_TRANSACTION_ARG = 16;
		// Offset to 2 byte USERCOMMANDID in raw marshalled data
		private const Int32 INDEX_USERCOMMAND_ID = 16;
		// Offset to 8 byte CARD NUMBER in raw marshalled data
		private const Int32 INDEX_CARD_NUMBER = 20;		
		// Offset to 2 byte ARGUMENT COUNT in raw marshalled data
		private const Int32 INDEX_ARG_COUNT = 28;				
		// Offset to 4 arguments of data
		private const Int32 INDEX_ARGUMENTS = 32;
		// Always 4 arguments per specifications
		private const Int32 ARGUMENT_ARRAY_SIZE = 4;

		#region private variables
		private Int16		_UserCommandID;
		private Int64		_CardNumber;
		private Int16		_ArgumentCount;
		// array for 4 arguments
		private Int32[]		_Arguments;
		#endregion 

		#region constructors
		/// <summary>
		/// Default Constructor
		/// </summary>
		public TypeUserCmndExtended()
			: this(-1, new byte[104])
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="Panel">Panel</param>
		/// <param name="baRawData">Raw Data for transaction</param>
		[Localizable(false)]
		public TypeUserCmndExtended(Int16 Panel, Byte[] baRawData)
			: base(Panel, baRawData)
		{
			try
			{
				Int32 argOffset = 0;

				// The two-byte command ID sits at offset 16. Bytes 18-19 are skipped, and the card
				// number starts at offset 20.
				this.UserCommandID = BitConverter.ToInt16(baRawData, INDEX_USERCOMMAND_ID);
				// Reads eight little-endian bytes at offsets 20-27.
				this.CardNumber = BitConverter.ToInt64(baRawData, INDEX_CARD_NUMBER);
				// The count is read as two bytes at offset 28. The arguments then start at offset
				// 32, four bytes each.
				this.ArgumentCount = BitConverter.ToInt16(baRawData, INDEX_ARG_COUNT);
				this.Arguments = new int[ARGUMENT_ARRAY_SIZE];

				for (int i = 0; i < ARGUMENT_ARRAY_SIZE; i++)
				{
					// Slots at or past ArgumentCount are set to -1, so all four @Arg parameters
					// always have a value. A negative or zero count gives four -1 values.
					if (i < this.ArgumentCount)
					{
						// Worked example: argument i=2 is read from offset 32 + 2 * 4 = 40. The
						// last argument occupies bytes 44-47.
						argOffset = INDEX_ARGUMENTS + (i * Marshal.SizeOf(typeof(Int32)));
						// Argument count should be <= 4
						this.Arguments[i] = BitConverter.ToInt32(baRawData, argOffset);
					}
					else
					{
						this.Arguments[i] = -1;
					}
				}	// end for loop
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				throw;
			}
		}
		#endregion constructors

		#region properties
		/// <summary>
		/// User command identifier.
		/// </summary>
		public Int16 UserCommandID
		{
			get { return this._UserCommandID; }
			set { this._UserCommandID = value; }
		}

		/// <summary>
		/// Card number.
		/// </summary>
		public Int64 CardNumber
		{
			get { return this._CardNumber; }
			set { this._CardNumber = value; }
		}

		/// <summary>
		/// Number of arguments sent.
		/// </summary>
		public Int16 ArgumentCount
		{
			get { return this._ArgumentCount; }
			set { this._ArgumentCount = value; }
		}

		/// <summary>
		/// Argument values.
		/// </summary>
		public int[] Arguments
		{
			get { return this._Arguments; }
			set { this._Arguments = value; }
		}

		/// <summary>
		/// Returns a description of this transaction.
		/// </summary>
		public override string Description
		{
			get
			{
				return (base.Description + Environment.NewLine + "\tUser Command ID:"
					+ this.UserCommandID.ToString() + "\tCard #:" + this.CardNumber.ToString() + "\tArgument Count:"
					+ this.ArgumentCount.ToString() + Environment.NewLine + "\tArguments:" + TextHelper.Instance.Delimit((ICollection)this.Arguments, ","));
			}
		}
		#endregion properties

		#region delegate overrides
		/// <summary>
/// Creates a SQL command object for this transaction.
/// </summary>
/// <param name="connection">Sql connection to use for command.</param>
/// <returns>SQL command object to submit transaction to database.</returns>
protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
{
    // Create command object
    SqlCommand cmd = new SqlCommand("ID_TransUserCmndXCreate", connection);

    // Add the parameters
    SqlParameter param = new SqlParameter("@UserCommandID", System.Data.SqlDbType.SmallInt);
    TelmeVan.Data.SqlClient.SqlParamHelper.SetShort(param, this.UserCommandID);
    cmd.Parameters.Add(param);
    param = new SqlParameter("@UserID", System.Data.SqlDbType.BigInt);
    // The card number is sent as the @UserID parameter.
    TelmeVan.Data.SqlClient.SqlParamHelper.SetLong(param, this.CardNumber);
    cmd.Parameters.Add(param);
    param = new SqlParameter("@ArgCount", System.Data.SqlDbType.SmallInt);
    TelmeVan.Data.SqlClient.SqlParamHelper.SetShort(param, this.ArgumentCount);
    cmd.Parameters.Add(param);
    param = new SqlParameter("@Arg1", System.Data.SqlDbType.Int);
    // These indexes assume the four-element array built in the constructor. If Arguments is
    // replaced with a shorter array, this line throws.
    TelmeVan.Data.SqlClient.SqlParamHelper.SetInt(param, this.Arguments[0]);
    cmd.Parameters.Add(param);
    param = new SqlParameter("@Arg2", System.Data.SqlDbType.Int);
    TelmeVan.Data.SqlClient.SqlParamHelper.SetInt(param, this.Arguments[1]);
    cmd.Parameters.Add(param);
    param = new SqlParameter("@Arg3", System.Data.SqlDbType.Int);
    TelmeVan.Data.SqlClient.SqlParamHelper.SetInt(param, this.Arguments[2]);
    cmd.Parameters.Add(param);
    param = new SqlParameter("@Arg4", System.Data.SqlDbType.Int);
    TelmeVan.Data.SqlClient.SqlParamHelper.SetInt(param, this.Arguments[3]);
    cmd.Parameters.Add(param);

    // Return command object to caller for execution
    return cmd;
}
		#endregion delegate overrides
	}
	#endregion class TypeUserCmndExtended
}
