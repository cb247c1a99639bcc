using System;
using System.Runtime.InteropServices;

namespace Solrovia.GMS_API.GMS_Legacy
{
	/// <summary>
	/// Data structure to hold the configuration file header
	/// Used in implementing the legacy binary GMS config files:
	///		OPERATOR, ACCESS_CATEGORY, CARD_RESERVED, etc.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Pack=1), Serializable()]
	public class ConfigHeader
	{
		/// <summary>
		/// Config file header type.
		/// </summary>
		[MarshalAs (UnmanagedType.ByValTStr, SizeConst=8)]
		public string Header;

		/// <summary>
		/// Number of config entries in this config file.
		/// </summary>
		public short NumberOfEntries;

		/// <summary>
		/// Byte size of a single config item in the file.
		/// </summary>
		public short SizeOfEntry;

		/// <summary>
		/// Version of this config file.
		/// </summary>
		public byte Version;

		/// <summary>
		/// Spare bytes.
		/// </summary>
		[MarshalAs(UnmanagedType.ByValArray, SizeConst = 3)]
		public byte [] Others;
	}
}
