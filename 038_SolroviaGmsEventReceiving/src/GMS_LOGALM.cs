/*
 * Fixed-length binary alarm messages. GMS_ALMDATAMSG holds a 22-byte alarm record and can stamp it
 * with a time of day, with the day of month packed into spare high bits. GMS_LOGALM wraps one
 * record and appends nine bytes, for 31 in all. GMS_ALMDATAMSG_USERDEFINED presets the function
 * code and message type. Each ToByteArray and its matching byte[] constructor use the same
 * offsets, so a round trip restores every field.
 */
using System;

namespace Solrovia.Gms.EventReceiving
{

	// OLD GMS alarm structure.
	[Serializable]
	public class GMS_ALMDATAMSG: BytesArray
	{
		/// <summary>
		/// Sixteen single bytes plus the six-byte tail at offsets 16 to 21.
		/// </summary>
		public static int MessageLen = 22;

		public byte m_FC;
		public byte m_D1;
		public byte m_D2;
		public byte m_BC;
		public byte m_A1;
		public byte m_A2;
		public byte m_Port;
		public byte m_D3;
		public byte m_hh;
		public byte m_mm;
		public byte m_ss;
		public byte m_D7;
		public byte m_D8;
		public byte m_D9;
		public byte m_D10;
		public byte m_D11;
		public byte[] m_D12_17 = new byte[6];

		public byte FunctionCode
		{
			get{return m_FC;}
		}
		public byte MessageType
		{
			get{return m_D1;}
		}
		public byte AlarmType
		{
			get{return m_D2;}
		}
		public void SetTime()
		{
			System.DateTime d = DateTime.Now;
			// Keeps the top three bits of the hour byte, which can hold a day-of-month bit, and
			// ORs the hour into the low five; minute and second are overwritten whole.
			m_hh &= 0xE0;
			m_hh |= (byte)d.Hour;

			m_mm = (byte)d.Minute;
			m_ss = (byte)d.Second;
		}

		public void SetTime(int DayOfMonth,int Hour,int Minute,int Second)
		{
			m_hh &= 0xC0;
			m_hh |= (byte)Hour;
			m_mm = (byte)Minute;
			m_ss = (byte)Second;

			// Day bits go to spare high bits: bit 0 to second bit 6, bit 1 to second bit 7, bit 2
			// to minute bit 6, bit 3 to minute bit 7, bit 4 to hour bit 5. From a zeroed hour
			// byte, day 21 at 14:30:05 gives 0x2E, 0x5E, 0x45.
			byte b0 = (byte)(DayOfMonth & 0x01);
			byte b1 = (byte)((DayOfMonth & 0x02) >> 1);
			byte b2 = (byte)((DayOfMonth & 0x04) >> 2);
			byte b3 = (byte)((DayOfMonth & 0x08) >> 3);
			byte b4 = (byte)((DayOfMonth & 0x10) >> 4);

			b0 <<= 6;
			b1 <<= 7;
			b2 <<= 6;
			b3 <<= 7;
			b4 <<= 5;

			m_hh |= b4;
			m_mm |= (byte)(b3 | b2);
			m_ss |= (byte)(b1 | b0);
		}

		public byte[] ToByteArray()
		{
			byte[] buffer = new byte[MessageLen];

			// Wire order puts BC, FC, A1, A2 and port ahead of D1 and D2; the byte[] constructor
			// reads the same offsets.
			buffer[0] = m_BC;
			buffer[1] = m_FC;
			buffer[2] = m_A1;
			buffer[3] = m_A2;
			buffer[4] = m_Port;
			buffer[5] = m_D1;
			buffer[6] = m_D2;
			buffer[7] = m_D3;
			buffer[8] = m_hh;
			buffer[9] = m_mm;
			buffer[10] = m_ss;
			buffer[11] = m_D7;
			buffer[12] = m_D8;
			buffer[13] = m_D9;
			buffer[14] = m_D10;
			buffer[15] = m_D11;
			for(int i=0; i<6; i++)
				buffer[16+i] = m_D12_17[i];
			return buffer;
		}

		public GMS_ALMDATAMSG(byte[] buffer)
		{
			m_BC = buffer[0];
			m_FC = buffer[1];
			m_A1 = buffer[2];
			m_A2 = buffer[3];
			m_Port = buffer[4];
			m_D1 = buffer[5];
			m_D2 = buffer[6];
			m_D3 = buffer[7];
			m_hh = buffer[8];
			m_mm = buffer[9];
			m_ss = buffer[10];
			m_D7 = buffer[11];
			m_D8 = buffer[12];
			m_D9 = buffer[13];
			m_D10 = buffer[14];
			m_D11 = buffer[15];
			for(int i=0; i<6; i++)
				m_D12_17[i] = buffer[16+i];
		}

		public GMS_ALMDATAMSG(){ }
	}


	[Serializable]
	public class GMS_LOGALM: BytesArray
	{
		public GMS_ALMDATAMSG m_almMsg;
		public byte m_ConsoleNo;
		public UInt32 m_EventNo;
		public byte m_Priority;
		public byte m_User1;
		public byte m_User2;
		public byte m_Spare;

		/// <summary>
		/// 22 alarm bytes plus console, four event-number bytes, priority, two user bytes and
		/// spare, giving 31.
		/// </summary>
		public static int MessageLen = GMS_ALMDATAMSG.MessageLen + 1 + 4 + 1 + 1 + 1 + 1;

		public void SetTime()
		{
			m_almMsg.SetTime();
		}

		public byte[] ToByteArray()
		{
			byte[] buffer = new byte[MessageLen];
			Array.Copy(m_almMsg.ToByteArray(),0,buffer,0,GMS_ALMDATAMSG.MessageLen);
			int count = GMS_ALMDATAMSG.MessageLen;
			buffer[count++] = m_ConsoleNo;
			// Event number is written big-endian at offsets 23 to 26, so 0x01020304 becomes 01 02
			// 03 04.
			buffer[count++] = (byte)(m_EventNo >> 24);
			buffer[count++] = (byte)(m_EventNo >> 16);
			buffer[count++] = (byte)(m_EventNo >> 8);
			buffer[count++] = (byte)m_EventNo;
			buffer[count++] = m_Priority;
			buffer[count++] = m_User1;
			buffer[count++] = m_User2;
			buffer[count++] = m_Spare;
			return buffer;
		}

		/// <summary>
		/// Needs at least 31 bytes; a shorter buffer throws.
		/// </summary>
		public GMS_LOGALM(byte[] buffer)
		{
			byte[] almMsg = new byte[GMS_ALMDATAMSG.MessageLen];
			Array.Copy(buffer, 0, almMsg, 0, GMS_ALMDATAMSG.MessageLen);
			m_almMsg = new GMS_ALMDATAMSG(almMsg);
			m_ConsoleNo = buffer[GMS_ALMDATAMSG.MessageLen];
			m_EventNo = (UInt32)(((UInt32)buffer[GMS_ALMDATAMSG.MessageLen+1] << 24)
								 + ((UInt32)buffer[GMS_ALMDATAMSG.MessageLen+2] << 16)
								 + ((UInt32)buffer[GMS_ALMDATAMSG.MessageLen+3] << 8)
								 + buffer[GMS_ALMDATAMSG.MessageLen+4]);
			m_Priority = buffer[GMS_ALMDATAMSG.MessageLen+5];
			m_User1    = buffer[GMS_ALMDATAMSG.MessageLen+6];
			m_User2	   = buffer[GMS_ALMDATAMSG.MessageLen+7];
			m_Spare    = buffer[GMS_ALMDATAMSG.MessageLen+8];
		}

		/// <summary>
		/// Only the alarm record is set; the trailing fields stay zero until assigned.
		/// </summary>
		public GMS_LOGALM(GMS_ALMDATAMSG_USERDEFINED logalm)
		{
			m_almMsg = logalm;
		}

		public GMS_LOGALM(GMS_ALMDATAMSG logalm)
		{
			m_almMsg = logalm;
		}

		public byte Priority
		{
			get{return m_Priority;}
			set{ m_Priority = value;}
		}

		public byte FunctionCode
		{
			get{return m_almMsg.FunctionCode;}
		}
	}

	public class GMS_ALMDATAMSG_USERDEFINED: GMS_ALMDATAMSG
	{
		private const byte GMS_FC = 0xFF;
		private const byte GMS_SYSALM_STS = 0x05;

		public GMS_ALMDATAMSG_USERDEFINED(byte AlarmType)
		{
			// Every other alarm byte stays zero.
			m_FC = GMS_FC;
			m_D1 = GMS_SYSALM_STS;
			m_D2 = AlarmType;
		}
	}
}
