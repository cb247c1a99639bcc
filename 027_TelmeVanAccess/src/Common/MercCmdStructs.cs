namespace TelmeVan.Access.Common
{
	using System;
	using System.Xml.Serialization;
	using System.Runtime.InteropServices;
	using TelmeVan.Extensions;

	/// This structure holds the data for a MERC_BATCH command sent to the MFR.
	/// This structure is defined by the Command Protocol Definition Interface IDD.
	/// The integer representing the command command is saved to the database as
	/// an integer value.
	[StructLayout(LayoutKind.Sequential,Pack=4), Serializable()]
	public struct MERC_CMD_BATCH
	{
		/// Initializes the fields of the structure (do not edit)
		public void Initalize()
		{
			this.BatchFilename = String.Empty;
		}
		// Structure = 100 bytes
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst=100)]
		public string BatchFilename;
	};

	/// This structure holds the data for a MERC_CMD_SYS command sent to the MFR.
	/// This structure is defined by the Command Protocol Definition Interface IDD.
	/// The integer representing the command command is saved to the database as
	/// an integer value.
	[StructLayoutAttribute(LayoutKind.Sequential,Size=20,Pack=4), Serializable()]
	public struct MERC_CMD_SYS 
	{ 
		public Int16 MaxChannels; 
		public Int16 MaxPanels; 
		public Int16 MaxTimeZones; 
		public Int16 MaxHolidays; 
		public Int16 bDirectMode; 

		public const Int16 DebugRequest = 0; 
		[MarshalAs(UnmanagedType.ByValArray, SizeConst=4)]
		public static Int16[] DebugArgument = new Int16[4]; 
	};

	/// This structure holds the data for a MERC_CMD_CHANNEL command sent to the MFR.
	/// This structure is defined by the Command Protocol Definition Interface IDD.
	/// The integer representing the command command is saved to the database as
	/// an integer value.
	[StructLayout(LayoutKind.Sequential,Pack=4),Serializable()]
	public struct MERC_CMD_CHANNEL
	{
		/// Initializes the fields of the structure (do not edit)
		public void Initalize()
		{
			this.ChannelID = 0;
			this.ChannelCommType = 0;
			this.PhysicalPort = 0;
			this.Baud = 0;
			this.SCPReplyTimeout = 0;
			this.TCPReplyConnectInterval = 0;
			this.ModemName = string.Empty;
			this.RTSControlMode = 0;
		}

		[System.ComponentModel.Localizable(false)]
		public override string ToString()
		{
			return "ChannelID: " + this.ChannelID.ToString() + System.Environment.NewLine +
				"Channel Communications Type: " + ((CommType)this.ChannelCommType).ToString() + System.Environment.NewLine +
				"Physical Port: " + this.PhysicalPort.ToString() + System.Environment.NewLine +
				"Baud Rate: " + ((BaudRates)this.Baud).ToString() + System.Environment.NewLine +
				"SCP Reply Timeout: " + this.SCPReplyTimeout.ToString() + "ms" + System.Environment.NewLine +
				"TCP Reply Connect Interval: " + this.TCPReplyConnectInterval.ToString() + "ms" + System.Environment.NewLine +
				"Modem Name: " + this.ModemName + System.Environment.NewLine +
				"RTS Mode: " + ((RTSMode)this.RTSControlMode).ToString();
		}

		public Int16 ChannelID; 
		public Int16 ChannelCommType; 
		public Int16 PhysicalPort; 
		public Int32 Baud; 
		public Int32 SCPReplyTimeout; 
		public Int32 TCPReplyConnectInterval; 
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst=64)]
		public string ModemName;
		public Int16 RTSControlMode;
	};

	/// This structure holds the data for a MERC_CMD_NEWSCP command sent to the MFR.
	/// This structure is defined by the Command Protocol Definition Interface IDD.
	/// The integer representing the command command is saved to the database as
	/// an integer value.
	[StructLayout(LayoutKind.Sequential,Pack=4),Serializable()]
	public struct MERC_CMD_NEWSCP
	{
		/// Initializes the fields of the structure (do not edit)
		public void Initalize()
		{
			this.ScpNumber = 0;
			this.HardwareAddress = 0;
			this.CommAccess = 0;
			this.RetryCount = 0;
			this.PollDelay = 0;
			this.CommunicationsString = string.Empty;
			this.PasswordString = string.Empty;
			this.OfflineTime = 0;
			this.AltPortEnable = 0;
			this.AltPortCommAccess = 0;
			this.AltPortRetryCount = 0;
			this.AltPollDelay = 0;
			this.AltPortCommunicationsString = string.Empty;
		}

		[System.ComponentModel.Localizable(false)]
		public bool Equals(MERC_CMD_NEWSCP structToCompare)
		{
			bool boolEquals = false;

			try
			{
				if(this.ScpNumber == structToCompare.ScpNumber &&
				this.HardwareAddress == structToCompare.HardwareAddress && 
				this.CommAccess == structToCompare.CommAccess && 
				this.RetryCount == structToCompare.RetryCount && 
				this.PollDelay == structToCompare.PollDelay && 
				this.CommunicationsString == structToCompare.CommunicationsString && 
				this.PasswordString == structToCompare.PasswordString && 
				this.OfflineTime == structToCompare.OfflineTime &&
				this.AltPortEnable == structToCompare.AltPortEnable &&
				this.AltPortCommAccess == structToCompare.AltPortCommAccess &&
				this.AltPortRetryCount == structToCompare.AltPortRetryCount &&
				this.AltPollDelay == structToCompare.AltPollDelay &&
				this.AltPortCommunicationsString == structToCompare.AltPortCommunicationsString)
				{
					boolEquals = true;
				}
			}
			catch (System.Exception ex)
			{
				ex.WriteToTrace();
			}

			return boolEquals;
		}

		[System.ComponentModel.Localizable(false)]
		public override string ToString()
		{
			return "SCPID: " + this.ScpNumber.ToString() + System.Environment.NewLine +
				"Hardware Address: " + this.HardwareAddress.ToString() + System.Environment.NewLine +
				"Communications Access: " + ((CommType)this.CommAccess).ToString() + System.Environment.NewLine +
				"Retry Count: " + this.RetryCount.ToString() + System.Environment.NewLine +
				"Poll Delay: " + this.PollDelay.ToString() + "ms" + System.Environment.NewLine +
				"Communications String: " + this.CommunicationsString + System.Environment.NewLine +
				"Password String: " + this.PasswordString + System.Environment.NewLine +
				"Offline Time: " + this.OfflineTime.ToString() + "ms" + System.Environment.NewLine +
				"Alternate Port Enabled: " + Convert.ToBoolean(this.AltPortEnable).ToString() + System.Environment.NewLine +
				"Alternate Communications Access: " + ((CommType)this.AltPortCommAccess).ToString() + System.Environment.NewLine +
				"Alternate Retry Count: " + this.AltPortRetryCount.ToString() + System.Environment.NewLine +
				"Alternate Poll Delay: " + this.AltPollDelay.ToString() + "ms" + System.Environment.NewLine +
				"Alternate Communications String: " + this.AltPortCommunicationsString;
		}

		public Int16 ScpNumber; 
		public Int16 HardwareAddress; 
		public Int16 CommAccess; 
		public Int16 RetryCount; 
		public Int32 PollDelay; 
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst=32)]
		public string CommunicationsString;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst=16)]
		public string PasswordString;
		public Int32 OfflineTime; 
		public Int16 AltPortEnable; 
		public Int16 AltPortCommAccess; 
		public Int32 AltPortRetryCount; 
		public Int32 AltPollDelay; 
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst=32)]
		public string AltPortCommunicationsString;
	};

	/// This structure holds the data for a MERC_CMD_SCP_SCP command sent to the MFR.
	/// This structure is defined by the Command Protocol Definition Interface IDD.
	/// The integer representing the command command is saved to the database as
	/// an integer value.
	[StructLayout(LayoutKind.Sequential,Pack=4), Serializable()]
	public struct MERC_CMD_SCP_SCP
	{
		[System.ComponentModel.Localizable(false)]
		public override string ToString()
		{
			return "Last Modified: " + this.LastModified.ToString() + System.Environment.NewLine +
				"SCPID: " + this.SCPNumber.ToString() + System.Environment.NewLine +
				"Serial # Low: " + this.Serial_Number_Low.ToString() + System.Environment.NewLine +
				"Serial # High: " + this.Serial_Number_High.ToString() + System.Environment.NewLine +
				"Revision Major: " + this.Revision_Major.ToString() + System.Environment.NewLine +
				"Revision Minor: " + this.Revision_Minor.ToString() + System.Environment.NewLine +
				"# of MSP1 Ports: " + this.NumberMSP1Ports.ToString() + System.Environment.NewLine +
				"Maximum # of Transactions: " + this.MaxTransactions.ToString() + System.Environment.NewLine +
				"# of SIOs: " + this.NumberOfSios.ToString() + System.Environment.NewLine +
				"# of Monitor Points: " + this.NumberOfMonitorPoints.ToString() + System.Environment.NewLine +
				"# of Control Points: " + this.NumberOfControlPoints.ToString() + System.Environment.NewLine +
				"# of Access Control Readers: " + this.NumberOfAccessControlReaders.ToString() + System.Environment.NewLine +
				"# of Access Levels: " + this.NumberOfAccessLevels.ToString() + System.Environment.NewLine +
				"# of Triggers: " + this.NumberOfTriggers.ToString() + System.Environment.NewLine +
				"# of Procedures: " + this.NumberOfProcedures.ToString() + System.Environment.NewLine +
				"GMT Panel Offset: " + ((GMTOffset)this.GMT_PanelOffset).ToString() + System.Environment.NewLine +
				"Daylight Savings Time Enabled: " + this.EnableDaylightSavingsTime.ToString() + System.Environment.NewLine +
				"# of Timezones: " + this.NumberOfTimezones.ToString() + System.Environment.NewLine +
				"# of Holidays: " + this.NumberOfHolidays.ToString() + System.Environment.NewLine +
				"# of Monitor Point Groups: " + this.NumberOfMonitorPointGroups.ToString() + System.Environment.NewLine +
				"Unreported Transaction Limit: " + this.UnreportedTransactionLimit.ToString();
		}

		// Used to validate cache
		public Int32 LastModified;
		// Panel ID
		public Int16 SCPNumber; 
		// Serial Number (low)
		public Int32 Serial_Number_Low; 
		// Serial Number (High)
		public Int32 Serial_Number_High; 
		// Firmware Revision - Revision number to left of the decimal point in 1.123
		public Int16 Revision_Major; 
		// Firmware Revision - Revision number to right of the decimal point in 1.123
		public Int16 Revision_Minor; 
		// Number of MSP1 Ports
		public Int16 NumberMSP1Ports; 
		// Number of Transactions
		public Int32 MaxTransactions; 
		// Number of SIOs
		public Int16 NumberOfSios; 
		// Number of Monitor Points
		public Int16 NumberOfMonitorPoints; 
		// Number of Control Points
		public Int16 NumberOfControlPoints; 
		// Number of Readers
		public Int16 NumberOfAccessControlReaders; 
		// Number of Access Levels
		public Int16 NumberOfAccessLevels; 
		// Number of Triggers
		public Int16 NumberOfTriggers; 
		// Number of Procedures
		public Int16 NumberOfProcedures; 
		// GMT Panel Offset
		public Int32 GMT_PanelOffset; 
		// Daylight Savgings Flag
		public Int16 EnableDaylightSavingsTime; 
		// Number of Timezones
		public Int16 NumberOfTimezones; 
		// Number of Holidays
		public Int16 NumberOfHolidays; 
		// Number of Monitor Point Groups
		public Int16 NumberOfMonitorPointGroups;
		// Unreported Transaction Limit
		public Int32 UnreportedTransactionLimit;
		public Int16 authModeType;
		public Int16 nOperModes;
		public Int16 oper_type;
	};

	/// This structure holds the data for a MERC_CMD_MSP1 command sent to the MFR.
	/// This structure is defined by the Command Protocol Definition Interface IDD.
	/// The integer representing the command command is saved to the database as
	/// an integer value.
	[StructLayout(LayoutKind.Sequential,Pack=4), Serializable()]
	public struct MERC_CMD_MSP1
	{
		[System.ComponentModel.Localizable(false)]
		public string DebugDescription
		{
			get
			{
				System.Text.StringBuilder strBuild = new System.Text.StringBuilder();
				strBuild.Append("MERC_CMD_MSP1 {");
				strBuild.Append("LastModified: ");
				strBuild.Append(LastModified);
				strBuild.Append(", SCPNumber: ");
				strBuild.Append(this.SCPNumber);
				strBuild.Append(", MSP1_Driver_Number: ");
				strBuild.Append(this.MSP1_Driver_Number);
				strBuild.Append(", Port_Number: ");
				strBuild.Append(this.Port_Number);
				strBuild.Append(", Baud_Rate: ");
				strBuild.Append(this.Baud_Rate);
				strBuild.Append(", Reply_Time: ");
				strBuild.Append(this.Reply_Time);
				strBuild.Append(", Protocol: ");
				strBuild.Append(this.Protocol);
				strBuild.Append("}");

				return strBuild.ToString();
			}
		}

		// Used to validate cache
		public Int32 LastModified;
		public Int16 SCPNumber;
		public Int16 MSP1_Driver_Number;
		// the actual comm port number
		public Int16 Port_Number;
		// the actual baud rate of the port
		public Int32 Baud_Rate;
		// maximum time in milliseconds an SCP will hold a connection open waiting for a command on a TCP type connection
		public Int32 Reply_Time;
		// defines the type of protocol used
		public Int32 Protocol;
		// used for dialect support
		public Int32 nDialect;
		public Int16 Device_Type;
		public Int16 nDirection;
		public Int16 Poll_Addr;
	};

	/// This structure holds the data for a MERC_CMD_TRIGGER command sent to the MFR.
	/// This structure is defined by the Command Protocol Definition Interface IDD.
	/// The integer representing the command command is saved to the database as
	/// an integer value.
	[StructLayout(LayoutKind.Sequential,Pack=4), Serializable()]
	public struct MERC_CMD_TRIGGER
	{
		/// Initializes the fields of the structure (do not edit)
		public void Initalize()
		{
			// Used to validate cache when writing to Indentry Protocess Unit
			this.LastModified = 0;
			// The unique number of the Indentry Protocess Unit this item is associated with
			this.SCP_Number = (short)-1;
			// Firmware trigger number
			this.TriggerNumber = (short)-1;
			// Command (Stop = 0, Load = 1, Delete = 2)
			this.Command = (short)0;

			// Array index of the procedure being run
			this.ProcedureNumber = (short)-1;
			// Enumeration of the the type of item that has triggered this trigger
			// See EnumAppNotifyBySourceType
			this.SourceType = (short)-1;
			// Unique associated item type number
			this.SourceNumber = (short)-1;
			// Enumeration of the type of entry that has caused this trigger
			// See EnumAppNotifyByType
			this.TransactionType = (short)-1;
			// array of ints or shorts that indicates which read bits are associated with this trigger
			this.CodeMap = new long[2] { 0&0  ,0 } ;
			// If a programmer associated a timezone with this trigger
			// then when a trigger is checked against its associated
			// event, only triggers that are associated with a timezone
			// that is valid at the time of the event will execute
			this.Timezone = (short)-1;
			// Array of trigger variables associated with the trigger
			// (for example, trigger.m_trigVar.u.s.EntryCount
			this.TriggerVariables = new short[4] {0&0 ,0, 0, 0};
			// after a trigger is fired this structor holds the 4 arguments which are passed to the procedure.
			this.Arguments = new Int16[4] { (short)-1, (short)-1, (short)-1, (short)-1 };
		}

		public Int32 LastModified;
		// there will be a DB view whereas we can always get SCP_Number from the database
		public Int16 SCP_Number;
		// trigger number doesn't seem to be used, but is set by the Trig structure when creating a new trigger down below.
		public Int16 TriggerNumber;
		public Int16 Command;
		public Int16 ProcedureNumber;
		public Int16 SourceType;
		public Int16 SourceNumber;
		public Int16 TransactionType;
		[MarshalAs(UnmanagedType.ByValArray, SizeConst=2)]
		public Int64[] CodeMap; // Was U_REGS
		public Int16 Timezone;
		[MarshalAs(UnmanagedType.ByValArray, SizeConst=4)]
		public Int16[] TriggerVariables;
		[MarshalAs(UnmanagedType.ByValArray, SizeConst=4)]
		public Int16[] Arguments;
	};

	/// This structure holds the data for a MERC_CMD_ACTION command sent to the MFR.
	/// This structure is defined by the Command Protocol Definition Interface IDD.
	/// The integer representing the command command is saved to the database as
	/// an integer value.
	[StructLayout(LayoutKind.Sequential,Pack=4), Serializable()]
	public struct MERC_CMD_ACTION
	{
		/// Initializes the fields of the structure (do not edit)
		public void Initalize()
		{
			this.LastModified = 0;
			this.SCP_Number = 0;
			this.Procedure_Number = 0;
			// this is the Clear Procedure All action type.
			this.Action_Type = 127;
			this.ActionStructure = new byte[144];
		}

		// Used to validate cache
		public Int32 LastModified;
		// The SCP number of item we are loading procedure too
		public Int16 SCP_Number;
		// The procedure number we are loading too
		public Int16 Procedure_Number;
		// type of the action we are going to execute.  mostly used to identify the 
		// structure of the action and a value of 127 is only used to clear the procedure 
		// list.
		public Int16 Action_Type;
		// This handles all of differnt types of actions for a given action type.  The C 
		// structure this forms is huge, for processing of this structure in C beyond 
		// demonstration of knowledge about the structure should be done in the C codebase,
		// so we haven't taken the time to model the whole beast here, just pass it back to 
		// C to do the work.
		[MarshalAs(UnmanagedType.ByValArray, SizeConst=144)]
		public byte[] ActionStructure;
	};

	[StructLayout(LayoutKind.Sequential,Pack=4)]
	[Serializable()]
	public class MERC_CF_WIEGAND
	{
		public short Flags;
		public short Bits;
		public short ParityEvenLength;
		public short ParityEvenLocation;
		public short ParityOddLength;
		public short ParityOddLocation;
		public short FacilityCodeLength;
		public short FacilityCodeLocation;
		public short CardNumberLength;
		public short CardNumberLocation;
		public short IssueCodeLength;
		public short IssueCodeLocation;

		private const int ARG_ARRAY_SIZE = 24;

		[System.ComponentModel.Localizable(false)]
		public byte[] ToByteArray()
		{
			IntPtr memBlock = IntPtr.Zero;
			byte[] retBytes = new byte[ARG_ARRAY_SIZE];

			try
			{
				// Allocate Memory
				memBlock = Marshal.AllocHGlobal(ARG_ARRAY_SIZE);

				// Move our structure to un-managed memory
				if(!memBlock.Equals(IntPtr.Zero))
				{
					Marshal.StructureToPtr(this, memBlock, true);
					// copy our unmanaged memory to a byte array
					Marshal.Copy(memBlock, retBytes, 0, MERC_CF_WIEGAND.ARG_ARRAY_SIZE);
					// Free memory
					Marshal.FreeHGlobal(memBlock);
				}
			}
			catch(Exception e)
			{
                e.WriteToTrace();
				throw;
			}

			return retBytes;
		}
	}

	/// <summary>
	/// This structure holds the data for the MERC_CF_ABA_MAGSTRIPE message
	/// sent to the command server.
	/// </summary>
	[Serializable]
	[StructLayout(LayoutKind.Sequential,Pack=4)]
	public struct MERC_CF_ABA_MAGSTRIPE
	{
		public short Flags;
		public short MinimumDigits;
		public short MaximumDigits;
		public short FacilityCodeLength;
		public short FacilityCodeLocation;
		public short CardNumberLength;
		public short CardNumberLocation;
		public short IssueCodeLength;
		public short IssueCodeLocation;

		private const int ARG_ARRAY_SIZE = 24;

		[System.ComponentModel.Localizable(false)]
		public byte[] ToByteArray()
		{
			IntPtr memBlock = IntPtr.Zero;
			byte[] retBytes = new byte[ARG_ARRAY_SIZE];

			try
			{
				// Allocate Memory
				memBlock = Marshal.AllocHGlobal(ARG_ARRAY_SIZE);

				// Move our structure to un-managed memory
				if(!memBlock.Equals(IntPtr.Zero))
				{
					Marshal.StructureToPtr(this, memBlock, true);
					// copy our unmanaged memory to a byte array
					Marshal.Copy(memBlock, retBytes, 0, ARG_ARRAY_SIZE);
					// Free memory
					Marshal.FreeHGlobal(memBlock);
				}
			}
			catch(Exception e)
			{
                e.WriteToTrace();
				throw;
			}

			return retBytes;

		}
	}

	/// <summary>
	/// This structure holds the data for the MERC_TZ_INTERVAL message
	/// sent to the command server.
	/// </summary>
	[Serializable]
	[StructLayout(LayoutKind.Sequential,Pack=4)]
	public struct MERC_TZ_INTERVAL
	{
		public Int16 Days;
		public Int16 StartTime;
		public Int16 EndTime;

		private const int ARG_ARRAY_SIZE = 6;

		[System.ComponentModel.Localizable(false)]
		public byte[] ToByteArray()
		{
			IntPtr memBlock = IntPtr.Zero;
			byte[] retBytes = new byte[ARG_ARRAY_SIZE];

			try
			{
				// Allocate Memory
				memBlock = Marshal.AllocHGlobal(ARG_ARRAY_SIZE);

				// Move our structure to un-managed memory
				if(!memBlock.Equals(IntPtr.Zero))
				{
					Marshal.StructureToPtr(this, memBlock, true);
					// copy our unmanaged memory to a byte array
					Marshal.Copy(memBlock, retBytes, 0, ARG_ARRAY_SIZE);
					// Free memory
					Marshal.FreeHGlobal(memBlock);
				}
			}
			catch(Exception e)
			{
                e.WriteToTrace();
				throw;
			}

			return retBytes;
		}
	}
}
