using System;
using System.Runtime.InteropServices;

namespace Solrovia.GMS_API.ServerEnvironment
{
    /// <summary>
    /// System parameters internal class
    /// </summary>
    [Serializable()]
    [StructLayout(LayoutKind.Sequential, Pack=1)]    
    public class GmsSystemParameters
    {
        /// <summary>
        /// Value 512 is bit 9 of Flags1, which SystemParameters tests to decide partitioning.
        /// </summary>
        public const short  PARTIONTION_BIT = 512;

        /// <summary>
        /// With Pack=1 and sequential layout, field order and size must match the native record
        /// byte for byte. Adding, removing or reordering a field shifts every field after it.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst=32)]
        public string SystemName;   /// Reserved variables, CHAR          32 + NULL
        public byte CurMode;        /// Reserved variables, BYTE          CU
        public short MaxRtus;       /// Reserved variables, WORD          MU
        /// <summary>
        /// This is a one-byte field, even though the trailing note calls it a WORD. Widening it
        /// would shift the layout.
        /// </summary>
        public byte Flags;          /// Reserved variables, WORD          OF
        public byte CommId;         /// Reserved variables, BYTE          CI
        public byte Parity;         /// Reserved variables, BYTE          P5
        public short Baudrate;      /// Reserved variables, WORD          BA
        public short logoffTime;    /// The duration between the login handshaking message and the time that logon message is received, WORD       OT
        public short Flags1;        /// Additional operation flags that extend the flags in the previous word (WORD).  3OF
        public short hangupTime;    /// After sending the logon message, the IPS will wave until the Server logs its logon message. If this timer expires before the message is received, the IPS hangs up, WORD        H5
        public byte repFont;        /// This defines the font of displayed messages, the default is zero, BYTE  RF
        /// <summary>
        /// Bits with values 8 and 16 are read as the operator and service lockup flags.
        /// </summary>
        public byte logFlags;       /// Logon operation flags                                                   LE
        public byte logAttempts;    /// if multiple failed logon attempts are allowed.                          LA
        public short lockupTime;    /// This must have a value from 1 to 1NO even if multiple logon attempts are not allowed. WORD LT
	    public short	winFlags;
        public short cs;            /// System Checksum, WORD                                                   HV
	    public short StartRtu;
	    public short EndRtu;
	    /// <summary>
	    /// Time of lastchange
	    /// </summary>
        public byte dd;
        public byte mm;
        public byte yy;

	    /// <summary>
	    /// Following is Local licence and usage
	    /// </summary>
	    public byte nUsers;
	    public byte nConsoles;
	    public byte nPriorities;
	    public int SysFlags;
	    public short SysCheckTime;
	    public short LogBkupTime;
	    public short DBaseBkupTime;
	    public short wSites;
	    public int dwCards;
	    public byte TestConsole; 
        public byte spare;

        // v 6.40, following are new structure members
	    public short LocalRtuNo;
	    public short LowDiskCheck;
        public byte MinPWDigits;
        /// <summary>
        /// Fixed-length inline arrays must hold exactly SizeConst elements when marshaled.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        public byte[] Initial;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 8)]
        public byte[] Password;
        public byte UserFlags;
        public byte DeadmanTimer;
        // end of changes

        // v 6.40, following are new structure members
        public byte EventAlertPriority;
        public byte AutoSwitchTime;
        public byte cdd;
        public byte cmm;
        public byte cyy;
        public byte ConsoleNo;
        // end of changes

        // v 6.40, following are new structure members
        public byte CommId1;
        public byte Parity1;
        public short Baurdrate1;
        public byte Bits;
        public byte Bits1;
        public int LastEvent;
        public short AuthLogoffTime;
        // end of changes

        // v 6.50, following are new structure members
        public byte	EventFlags;
        public byte minReportChars;
        public byte DispatchSheme;
        public byte DefaultConsole;
        public byte DisableTask;
        public byte TraceConsole;
        // end of changes
        // Following value member and the others unused
        public byte SystemType;
        public byte SubServers;
        public short Data;
        public short Options;
        public short Options1;
        /// <summary>
        /// Nine characters: eight plus the terminator.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst=9)]
        public string SystemPassword;	/// Null terminated 8 characters + null
        // v 6.50, following are new structure members
        public byte	InformationalPrio;
        public byte NonConfiguredPrio;
        public byte UnsuspendPrio;
        public short Options2;
        public byte KeyHolders;
        public byte DisplayCard;
        // end of changes
        // v 7.00, following are new structure members
        public byte EscalationPrio;
        public int InternalOptions;
        /// <summary>
        /// Three inline bytes; the array must have a length of 3 when marshaled back.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst=3)]
        public byte[] CardOptions;
        public short Options3;
        // end of changes
    }
}
