using System;
using System.Data.SqlClient;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
	/// <summary>
	/// Class that handles all DEFAULT transactions.  This class does no validation to determine a valid transaction.
	/// Typically used during testing and briefly during an AccessServer startup when a missing transaction was
	/// detected.
	/// </summary>
	[Serializable]
	public class TypeDefault : SCPReplyTransaction
	{
		/// <summary>
		/// INDEX_TRANSACTION_ARG and INDEX_DIAG_MESSAGE both point at byte 16.
		/// </summary>
		private string m_sMessage;
		private const int INDEX_TRANSACTION_ARG = 16;
		private const int INDEX_DIAG_MESSAGE = 16;
		private const int MAX_MESSAGE_LENGTH = 300;

		#region Properties

		public string Message
		{
			get { return m_sMessage; }
			set { m_sMessage = value; }
		}

		public override string Description
		{
			get { return base.Description + Environment.NewLine + "\tMessage:" + Message; }
		}

		#endregion Properties

		#region Construction

		/// <summary>
		/// return a basic instance which will be dynamically instantiated inside the AccessServer
		/// </summary>
		public TypeDefault()
			: this(-1, new byte[120])
		{
		}

		/// <summary>
		/// Constructor for panel transaction.
		/// </summary>
		/// <param name="baRawData"></param>
		[System.ComponentModel.Localizable(false)]
		public TypeDefault(short Panel, byte[] baRawData)
			: base(Panel, baRawData)
		{
			try
			{
				// BitConverter.ToString gives hex pairs such as "0A-FF", so the message is a dump
				// of at most 300 bytes. A 120-byte buffer gives 104 bytes; a buffer shorter than
				// 16 bytes gives a negative count and throws.
				Message = System.BitConverter.ToString(
												baRawData,
												INDEX_DIAG_MESSAGE,
												Math.Min(MAX_MESSAGE_LENGTH, baRawData.Length - INDEX_DIAG_MESSAGE));
			}
			catch (Exception e)
			{
				e.WriteToTrace();
				throw;
			}
		}

		#endregion Construction

		#region Methods

		/// <summary>
		/// Creates a SqlCommand object with the parameters set.
		/// </summary>
		/// <param name="connection"></param>
		/// <returns></returns>
		protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
		{
			// No parameters are sent; the message text is not stored by this command.
			SqlCommand command = new SqlCommand("ID_TransDefaultCreate", connection);
			return command;
		}

		#endregion Methods
	}
}
