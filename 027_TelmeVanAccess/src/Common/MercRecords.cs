namespace TelmeVan.Access.Common
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The field order and types give the byte layout for marshalling at 4-byte packing, so fields
    /// must not be reordered or retyped. Up to nAuthModFlags there are one Int32 and 38 Int16
    /// fields, which put nAuthModFlags at offset 80 with no padding. Adding one more Int16 before
    /// it would insert 2 padding bytes.
    /// </summary>
    [Serializable(), StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_ACR
    {
        public Int32 LastModified;
        public Int16 SCP_Number;          //               Scp Number. Not required on a save (397 only).
        public Int16 AccessControlReaderNumber;           //               Access Control Reader number.
        public Int16 AccessConfig;        //               Reader Config 
        public Int16 PairACRNumber;
        public Int16 ReaderSIONumber;     //               Reader SIO number.
        public Int16 ReaderPointNumber;   //               Reader point knumber pair (0 to 11)
        public Int16 StrikeSIONumber;     //               1 to 32 SIO number of door strike
        public Int16 StrikePointNumber;   //               Strike point number + 1
        public Int16 StrikeMinTime; //               Minimum time to hold strike open
        public Int16 StrikeMaxTime; //               Maximum time to hold strike open
        public Int16 StrikeMode;    //               0 - Active Momentary
        //                  1 - Active Continuous
        //                  2 - Passive Momentary
        //                  3 - Passive Continuous
        public Int16 DoorContactSIO;      //               Door contact SIO number
        public Int16 DoorContactPointNumber;    //               Door contact point number
        public Int16 DelayToClose;        //               Delay after Held Open, before Forced Open issued
                                          //                     
        public Int16 RequestToExit0_SIO;                // Request to Exit 0  SIO number
        public Int16 RequestToExit0_PointNumber;        // Request to Exit 0  point number
        public Int16 RequestToExit1_SIO;                // Request to Exit 1  SIO number
        public Int16 RequestToExit1_PointNumber;        // Request to Exit 1  point number
        /// <summary>
        /// The marshaller expects exactly 2 elements here. A null or shorter array cannot be
        /// marshalled into the fixed-size slot.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
        public short[] RequestToExitTimeZoneMask;  // Timezone mask for REX.  Default is zero (TZ0)
                                          // 
                                          // The speifcation block defines how strikes,  REX and lock system
                                          // attributes are handeled based on the card specification.
        public Int16 AltReaderSIO;        // ALTERNATE READER SIO #
        public Int16 AltReaderPointNumber;
        public Int16 AltReaderSpecification;
        public Int16 CardDataFormatTableMask;
        public Int16 AntipassbackMode;  //                                0 No AntipassBack, 1 Timed AntipassBack 2 Ouside-Inside-Area-based AntipassBack 3 UncertaintyArea-based AntipassBack 4 Outside-UncertaintyArea-based AntipassBack 5 DualSeperatedArea-based AntipassBack 6 HardTimed AntipassBack, allows offline readers to enforce an Antipassback lockout 7 InOut Antipassback
        public Int16 AreaNumberIn;        // Area for In Side of reader.
        public Int16 AreaNumberTo;        // Area for Out Side of reader.
        public Int16 Spare;
        public Int16 AccessControlFlags;
        public Int16 OfflineMode;         // (1 = Lock door when scp is offline, 0 = leave unlocked)
        public Int16 DefaultMode;         // mode reader operates in when not modified by timezone
        public Int16 DefaultLEDMode;      // mode reader operates in when not modified by timezone
        public Int16 PreAlarm;            // time (sec) of prealarm (0 = no) Note. This is time in seconds after the strike has been released.
        public Int16 AntipassbackDelay;       // time (sec) to wait until card can reenter. (0 = none).
        public Int16 ADAStrikeTime;       //               ADA Strike Time in seconds.
        public Int16 ADAHeldOpenTime;     //               ADA Door Held Open Time in seconds.
        public Int16 StrikeFollowerPulse; // time (100ms) of strike follow Pulse (0=use strike time)
        public Int16 StrikeFollowerDelay; // time (10ms) after the drive was released to pulse respond.
        public Int32 nAuthModFlags;       //         Authentication mode flags. 0x0001 =  Badge Plus Pin OR Badge - Knox
        /// <summary>
        /// This identifies how uExtFeatureInfo should be read, so the two fields have to be set
        /// together.
        /// </summary>
        public Int16 nExtFeatureType;     // Specifies the type of the structure
        public EXT_FEATURE_INFO uExtFeatureInfo;
    }

    /// <summary>
    /// The activation and deactivation date and time are held as separate Int16 parts, for example
    /// year 2024 as 2024 and month as 1 to 12.
    /// </summary>
    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_ALVL_SPEC_BLOCK_CONFIG
    {
        public Int16 ScpNumber;
        public Int16 Alvlnumber;
        public Int16 ActYear;
        public Int16 ActMonth;
        public Int16 ActDay;
        public Int16 ActHour;
        public Int16 ActMin;
        public Int16 ActSec;
        public Int16 DactYear;
        public Int16 DactMonth;
        public Int16 DactDay;
        public Int16 DactHour;
        public Int16 DactMin;
        public Int16 DactSec;
        public Int16 EscortCode;
        public Int16 oper_mode;
    }

    /// <summary>
    /// The layout is LastModified 0-3, SCP_Number 4-5, TableNumber 6-7, FacilityCode 8-11,
    /// CardNumberOffset 12-15, CardFormatFunction 16-17 and CardFormatArg 18-41, which is 42 bytes
    /// rounded up to 44 by the 4-byte packing.
    /// </summary>
    [Serializable(), StructLayout(LayoutKind.Sequential, Pack = 4, Size = 44)]
    public struct MERC_CMD_CARDFORMAT
    {
        public Int32 LastModified;
        public Int16 SCP_Number;
        public Int16 TableNumber;               //               Unit number (1 - 16).
        public Int32 FacilityCode;
        public Int32 CardNumberOffset;
        public Int16 CardFormatFunction;
        //
        // byte array up to 24 bytes that can be any number of formats:
        // NOTE: This was marked with unsafe, and public fixed, which caused problems when
        // retrieved from an array
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 24)]
        public byte[] CardFormatArg;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_EXTTIMEZONE
    {
        public Int32 LastModified;
        public Int16 SCP_Number;                  //                      Scp number                                                  
        public Int16 TimeZoneNumber;              // Time Zone number.
        public Int16 Mode;                  // Mode   when and ValidSpecial will also be used for the access level index fields
        public Int16 ValidIntervals;               // Valid Intervals
        /// <summary>
        /// The marshaller expects exactly 72 bytes here. ValidIntervals says how many of the
        /// interval slots in this buffer are in use.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 72)]
        public byte[] Intervals;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 32)]
        public char[] expTest;
    }
    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4, Size = 104)]
    public struct MERC_CMD_SCP_FIRMWARE
    {
        public Int16 SCPNumber;
        /// <summary>
        /// A ByValTStr of 200 holds at most 199 characters plus the terminator. Longer file names
        /// are cut short when marshalled.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 200)]
        public string FirmwareFilename;
    }

    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_SIO
    {
        // scp count = number of controllers connected on the "line" 
        // whereas points can only belong to >> entity types <<
        public Int32 LastModified;               //    Time stamp (cluster date & time)
        public Int16 SCPNumber;                //    Primary-Secondary controller, 0 - 64                                           
        public Int16 SIO_Number;               //    Input circuit board number, 1 - 100
        public Int16 NumOfInputs;             //    Numer of Sio Inputs, 0, 4 - 16, 20, 24, 28, 32, 36, 40, 44, 48
        public Int16 NumOfOutputs;            //    Number of Sio Outputs,0 - 32
        public Int16 NumOfReaders;            //    Exclusive Readers 0 - 8
        public Int16 Model;                   //    Model Number, 590, 500, 300, 200
        public Int16 Revision;                //    Revision Number, 1 - 32767
        public Int32 SerialNumberLow;         //    SIO Serial number
        public Int32 SerialNumberHigh;         //    SIO Serial number
        public Int16 EnableComm;              //    Port enabled for host communication, 0 = false, 1 = true
        public Int16 Port;                    //    Communication, 1 or 2, Primary Controller
        public Int16 Channel_out;             //    Channel(Reader bus), 1 or 2, Primary Controller
        public Int16 Channel_in;              //    Channel used be SCP to communicate with this controller, 1 or 2, Primary Controller
        //                                         // Next 4 optional if SCP not configured yet.
        public Int16 PhysicalAddress;              //  Physical Address of Sio. Range: 1 to 100. This is the 3SP chip address.  Same for primary address.   
                                                   // Fields: MaxErrors, Flags , SioNumberNextInputs, SioNumberNextOutputs and SioNumberNextReaders are valid for read command only
        public Int16 MaxErrors;                    // NOT valid for eE3000.                  
        public Int16 Flags;                        // Sio flags. enBeSupported    = ((Int16)(0x0001))// Backup entity supported. Entity number field will be set to the backup number.
                                                   //                 				  lock   	   = ((Int16)(0x0100))
                                                   //                 				  permLock     = ((Int16)(0x0200))
        public Int16 SioNumberNextInputs;          // For dynamic external monitor point number caclulation.
        public Int16 SioNumberNextOutputs;         // For dynamic external control point number caclulation.
        public Int16 SioNumberNextReaders;         // For dynamic external access control reader number caclulation.
    }

    /// <summary>
    /// With single-byte characters the natural size is 2 + 2 + 200 = 204, which matches the
    /// declared Size.
    /// </summary>
    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4, Size = 204)]
    public struct MERC_CMD_SIO_FIRMWARE
    {
        public Int16 SCPNumber;
        public Int16 SIONumber;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 200)]
        public string FirmwareFilename;
    }


    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_SIO_NETWORK
    {
        public Int16 SCPNumber;                 //  Primary is 1 to 32, Backup is 33 to 64;
        public Int16 SIONumber;                 //  Lenel SIO number, 1 to 64
        /// <summary>
        /// As a ByValTStr of 22 this holds at most 21 characters. The 18-character MAC field below
        /// likewise holds 17, which is enough for the six pairs and five separators, for example
        /// 00-11-22-33-44-55.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 22)]
        public string IpAddr;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 18)]
        public string MacAddr;

        public Int16 nMode;    		            //   Bool flags to be used in nMode
        /// <summary>
        /// This holds at most 63 characters of host name after the terminator.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 64)]
        public string cHostname;
    }

    /// <summary>
    /// The order of the fields determines the marshalled layout, so it must not change. The string
    /// fields reserve a fixed number of bytes each.
    /// </summary>
    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_WEB_SERVICES_LOGIN_CONFIG
    {
        //
        // SCPNumber
        // This field contains SCP number.
        //
        public Int16 SCPNumber;

        //
        // LoginNumber
        // This field contains login number for login credentials on SCP.  
        //
        public Int16 LoginNumber;

        //
        // LoginType
        // This field specifies the login type to be enabled on the SCP.
        //  0 - Login is disabled
        //  1 - Aero broker login
        //  2 - Client SDK login
        //  3 - Honeywell azure login
        public Int16 LoginType;

        //
        // LoginInfo
        // This field contains additional login credentials. It is Aeroscout device ID for Aero broker
        // login and Client ID for Honeywell Azure login.
        //
        public Int16 LoginInfo;

        //
        //LoginName
        //This field contains login name
        //
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 17)]
        public string LoginName;

        //
        // LoginPassword
        // This field contains login password.
        //

        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 17)]
        public string LoginPassword;
        /// <summary>
        /// At SizeConst 16 the address holds at most 15 characters, which is exactly a dotted IPv4
        /// address such as 255.255.255.255. Host names longer than that are cut short.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 16)]
        public string BrokerAddress;
        //
        // Port
        // This field is the remote TCP port to connect to the server.
        //
        public Int16 Port;

        //
        // Flags
        // This field contains flag bits. 
        // Bit Enumeration:
        //   Reserved_0  = ((short)(0x0001)),
        //   Reserved_1  = ((short)(0x0002)),
        //   Reserved_2  = ((short)(0x0004)),
        //   Reserved_3  = ((short)(0x0008)),
        //   Reserved_4  = ((short)(0x0010)),
        //   Reserved_5  = ((short)(0x0020)),
        //   Reserved_6  = ((short)(0x0040)),
        //   Reserved_7  = ((short)(0x0080)),
        //   SEND_TLS    = ((short)(0x0100)) --SEND_TLS is only to be sent from extended command, never saved in config cache or displayed in EMC
        public Int16 Flags;
    }
}
