/*
 * Holds driver status fields parsed from a fixed-layout reply and formats them for Description.
 * The byte constructor reads each field at its own offset, and the parameterless constructor
 * zeroes them. CreateCommandWithParameters prepares an ID_Status_403 call with no parameters.
 * UpdateStatusIcon runs no query.
 */
using System;
using System.Data;
using System.Data.SqlClient;

using TelmeVan;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.ReplyClasses
{
	[Serializable]
	public class SCPReplySrMsp1Drvr : SCPReplyStatusReportBase
	{
		private short	m_nMSP1DriverNumber;
		private short	m_nPhysicalPort;
		private short	m_nDriverMode;
		private int		m_nBaudRate;
		private short	m_nApproxThroughput;

		/// <summary>
		/// Byte offsets: 16-bit fields at 0, 2, 4 and 12, and a 32-bit baud rate at 8. Bytes 6 and
		/// 7 are not read, and the reply must be at least 14 bytes long.
		/// </summary>
		private const int INDEX_DRIVER_NUMBER	= 0;
		private const int INDEX_PHYSICAL_PORT	= 2;
		private const int INDEX_DRIVER_MODE		= 4;
		private const int INDEX_BAUD_RATE		= 8;
		private const int INDEX_THROUGHPUT		= 12;

		public short MSPDriverNumber
		{
			get
			{
				return m_nMSP1DriverNumber;
			}
			set
			{
				m_nMSP1DriverNumber = value;
			}
		}

		public short PhysicalPort
		{
			get
			{
				return m_nPhysicalPort;
			}
			set
			{
				m_nPhysicalPort = value;
			}
		}

		public short DriverMode
		{
			get
			{
				return m_nDriverMode;
			}
			set
			{
				m_nDriverMode = value;
			}
		}

		public int BaudRate
		{
			get
			{
				return m_nBaudRate;
			}
			set
			{
				m_nBaudRate = value;
			}
		}

		public short ApproxThroughput
		{
			get
			{
				return m_nApproxThroughput;
			}
			set
			{
				m_nApproxThroughput = value;
			}
		}

		[System.ComponentModel.Localizable(false)]
		public override string Description
		{
			get
			{
				return	"\tMSP Driver Number:" + MSPDriverNumber.ToString() +
					"\tPhysical Port:" + PhysicalPort.ToString() +
					Environment.NewLine + 
					"\tDriver Mode:" + DriverMode.ToString() + 
					"\tBaud Rate:" + BaudRate.ToString() +
					"\tAproxThroughput:" + ApproxThroughput.ToString();
			}
		}

		/// <summary>
		/// Sets every field to zero through the properties. The try/catch only traces and rethrows.
		/// </summary>
		[System.ComponentModel.Localizable(false)]
		public SCPReplySrMsp1Drvr()
		{
			try
			{
				MSPDriverNumber		= (short) 0;
				PhysicalPort		= (short) 0;
				DriverMode			= (short) 0;
				BaudRate			= 0;
				ApproxThroughput	= (short) 0;
			}
			catch (System.Exception ex)
			{
				ex.WriteToTrace();
				throw;
			}
		}

		/// <summary>
		/// Each field is read at its fixed offset; for example, bytes 8 to 11 form BaudRate as one
		/// Int32 in the machine's byte order, which BitConverter uses. A reply shorter than 14
		/// bytes throws, and the exception is traced and rethrown.
		/// </summary>
		[System.ComponentModel.Localizable(false)]
		public SCPReplySrMsp1Drvr(byte[] baRawData)
		{
			try
			{
				MSPDriverNumber    = BitConverter.ToInt16(baRawData, (int)INDEX_DRIVER_NUMBER);
				PhysicalPort       = BitConverter.ToInt16(baRawData, (int)INDEX_PHYSICAL_PORT);
				DriverMode         = BitConverter.ToInt16(baRawData, (int)INDEX_DRIVER_MODE);
				BaudRate           = BitConverter.ToInt32(baRawData, (int)INDEX_BAUD_RATE);
				ApproxThroughput   = BitConverter.ToInt16(baRawData, (int)INDEX_THROUGHPUT);
			}
			catch (System.Exception ex)
			{
				ex.WriteToTrace();
				throw;
			}
		}

		public override SqlCommand CreateCommandWithParameters(SqlConnection connection)
		{
            SqlCommand readStatusCmd = new SqlCommand("ID_Status_403", connection);

			readStatusCmd.CommandType = CommandType.StoredProcedure;

			return readStatusCmd;
		}

		/// <summary>
		/// Update each DatabaseIdStatus object in the StatusReplyList with a status icon.
		/// </summary>
		public override void UpdateStatusIcon()
		{
			// Creates and disposes a connection without opening it or running a command, so no
			// icon is assigned here.
			using (SqlConnection conn = new SqlConnection(TelmeVan.AppContext.One.Settings.SystemDBConnStr))
			{
			}
		}
	}
}
