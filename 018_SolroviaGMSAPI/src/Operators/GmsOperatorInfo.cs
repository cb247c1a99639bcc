using System;
using System.Runtime.InteropServices;

namespace Solrovia.GMS_API.Operators 
{
	
	/// <summary>
	///	Data structure to hold a 'legacy' GMS binary operator.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Pack=1, CharSet=CharSet.Unicode)]
	[Serializable()]
	public class GmsOperatorInfo
	{
		
		/// <summary>
		/// Operator id.
		/// </summary>
		public short OperatorNo;

		/// <summary>
		/// Operator's password.
		/// </summary>
		[MarshalAs (UnmanagedType.ByValTStr, SizeConst=25)]
		public string Password;

		/// <summary>
		/// Operator's login name.
		/// </summary>
		[MarshalAs (UnmanagedType.ByValTStr, SizeConst=33)]
		public string Login;

		/// <summary>
		/// Full name of the operator.
		/// </summary>
		[MarshalAs (UnmanagedType.ByValTStr, SizeConst=61)]
		public string ObjectName;

		/// <summary>
		/// Operator pin number.
		/// </summary>
		public int PinNum;

		/// <summary>
		/// Operator last name.
		/// </summary>
		[MarshalAs (UnmanagedType.ByValTStr, SizeConst=21)]
		public string LastName;

		/// <summary>
		/// Operator initial.
		/// </summary>
		[MarshalAs (UnmanagedType.ByValTStr, SizeConst=7)]
		public string Initial;

		/// <summary>
		/// Operator address.
		/// </summary>
		[MarshalAs (UnmanagedType.ByValTStr, SizeConst=51)]
		public string Address;

		/// <summary>
		/// Operator phone number.
		/// </summary>
		[MarshalAs (UnmanagedType.ByValTStr, SizeConst=21)]
		public string Phone;	

		/// <summary>
		/// Function access keys.
		/// A '1' on the bit pattern of each unsigned long variable means that 
		/// the corresponding systems function is granted for this operator.
		/// </summary>
		[MarshalAs(UnmanagedType.ByValArray, SizeConst=16)]
		public uint [] UserAccess;

		/// <summary>
		/// Lower limit of items which the operator can access.
		/// </summary>
		public short StartRange;

		/// <summary>
		/// Upper limit of items which the operator can access.
		/// </summary>
		public short EndRange;

		/// <summary>
		/// Operator`s expiry date in 'IGUANA 'date format.
		/// </summary>
		[MarshalAs(UnmanagedType.ByValArray, SizeConst = 3)]
		public byte [] XDate;

		/// <summary>
		/// Validity tag of the operator.
		/// </summary>
		public byte Valid;

		/// <summary>
		/// Operator type flag. Unused.
		/// </summary>
		public byte OperatorType;

		/// <summary>
		/// Operator status bit mapped here.
		/// </summary>
		public short Status;

		/// <summary>
		/// Operator idle timer value.
		/// </summary>
		public short Timer;

		/// <summary>
		/// Displayed operator name.
		/// </summary>
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
		public string DisplayName;

		/// <summary>
		/// Operator duress code digits.
		/// </summary>
		[MarshalAs (UnmanagedType.ByValArray, SizeConst=9)]
		public byte [] VoiceCode;	

		/// <summary>
		/// Operator access control functionality keys.
		/// </summary>
		[MarshalAs (UnmanagedType.ByValArray, SizeConst=16)]
		public uint [] UserAccess1;

		/// <summary>
		/// Operator profile name.
		/// </summary>
		[MarshalAs (UnmanagedType.ByValTStr, SizeConst=65)]
		public string ProfileName;

		/// <summary>
		/// Operator customised profile name.
		/// </summary>
		[MarshalAs (UnmanagedType.ByValTStr, SizeConst=65)]
		public string CustomizeName;

		/// <summary>
		/// Operator mobile phone value.
		/// </summary>
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst=21)]
		public string MobilePhone;

		/// <summary>
		/// Operator email value.
		/// </summary>
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst=51)]
		public string Email;

		/// <summary>
		/// Operator logon validity hours.
		/// </summary>
		public int LogonHours;

		/// <summary>
		/// Expiry date of operator's password expressed in -IGUANA- date format.
		/// </summary>
		[MarshalAs (UnmanagedType.ByValArray, SizeConst=3)]
		public byte [] PWXDate;

		/// <summary>
		/// Lower limit of cards the operator can access.
		/// </summary>
		public int StartCard;

		/// <summary>
		/// Upper limit of cards the operator can access.
		/// </summary>
		public int EndCard;

		/// <summary>
		/// Point Group cards the operator can access.
		/// </summary>
		public short GlobalPointGroup;

		/// <summary>
		/// # of the site the operator can access.
		/// </summary>
		public short SiteMapNum;

		/// <summary>
		/// # of the area map the operator can access.
		/// </summary>
		public byte AreaMapNum;

		/// <summary>
		/// Reserved.
		/// </summary>
		public byte Reserved1;

		/// <summary>
		/// Pointer to cardrange datastructure. Not used in the file.
		/// </summary>
		public int Reserved2;
	}
}
