using System;
using System.Text;

namespace TelmeVan.Access.Common.ReplyClasses
{
	/// <summary>
	/// Summary description for SCPReplyNAK.
	/// </summary>
	[Serializable]
    public class SCPReplyNAK : SCPReplyStatusReplyBase
	{
		// Private Constants Declaration for the indexes for the raw hex string array
		// Used to parse raw data into variables.
		private const int INDEX_REASON = 0;
		/// <summary>
		/// The reason takes four bytes but only its low 16 bits are used. Data is the next four
		/// bytes.
		/// </summary>
		private const int INDEX_DATA = 4;
		private const int INDEX_CMD_PREFIX = 8;
		/// <summary>
		/// The command is copied as exactly 20 ASCII bytes starting at offset 8. A raw buffer must
		/// therefore hold at least 28 bytes, or GetString throws ArgumentOutOfRangeException.
		/// </summary>
		private const int MAX_CMD_LENGTH = 20;

		/// <summary>
		/// Declare private variables
		/// These are not initialized here. That is done instead in the Constructor.
		/// </summary>
		private NAKReasons m_nReason;
		private Int32 m_nData;
		private string m_sCommandBytes;

		#region Properties
		public NAKReasons Reason
		{
			get{ return m_nReason; }
			set{ m_nReason = value; }
		}

		public Int32 Data
		{
			get{ return m_nData; }
			set{ m_nData = value; }
		}

		public String Command
		{
			get{ return m_sCommandBytes; }
			set{ m_sCommandBytes = value; }
		}

		#endregion

		#region Member Functions

		[System.ComponentModel.Localizable(false)]
		public override string Description
		{
			get
			{
				return "\tReason:" + Reason.ToString() +
					"\tData:" + Data.ToString() +
					"\tCommand:" + Command;
			}
		}

		#endregion

		/// <summary>
		/// This gives a reason with the enum's default value, empty data and an empty command.
		/// </summary>
		public SCPReplyNAK(): this(default(NAKReasons))
		{}

		/// <summary>
		/// This is a constructor that is not given a related ReqCmdCode. It will initialize some of
		/// its properties with default values and is only for special cases.
		/// </summary>
		/// <param name="nakReason"></param>
		[System.ComponentModel.Localizable(false)]
		public SCPReplyNAK(NAKReasons nakReason)
		{
			try
			{
				Reason = nakReason;
				Data = 0;
				Command = "";
			}
			catch(Exception e)
			{
                TelmeVan.Extensions.ExceptionExtensions.WriteToTrace(e);
                throw;
			}
		}

		/// <summary>
		/// Constructor for creating a SCP Poll response object from raw data.
		/// </summary>
		/// <param name="baRawData"></param>
		[System.ComponentModel.Localizable(false)]
		public SCPReplyNAK(byte[] baRawData)
		{
			try
			{
				ASCIIEncoding encoding = new ASCIIEncoding();

				// Casting to Int16 drops the upper two bytes before the enum cast. For example,
				// 0x00010005 becomes reason 5.
				Reason = (NAKReasons)(Int16)BitConverter.ToInt32(baRawData, INDEX_REASON);
				Data = BitConverter.ToInt32(baRawData, INDEX_DATA);
				// Trailing zero bytes in the 20-byte field stay in the string as null characters,
				// and non-ASCII bytes decode as '?'.
				Command = encoding.GetString(baRawData, INDEX_CMD_PREFIX, MAX_CMD_LENGTH);
			}
			catch(Exception e)
			{
                TelmeVan.Extensions.ExceptionExtensions.WriteToTrace(e);
                throw;
			}
		}

	}
}
