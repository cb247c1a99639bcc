/*
 * Defines fixed-layout argument structs and a class that merges several command statuses into one.
 * Each struct with a ToByteArray method marshals its fields with Marshal.StructureToPtr into
 * unmanaged memory, then copies them into a 144-byte array starting at index 2, so the first two
 * bytes stay zero. The RMS structs have no serializer, only Initialize methods that put their
 * public and private fields into a starting state. PartialCommandStatusManager is built from a set
 * of tag numbers and gets statuses keyed by SequenceNumber through SetStatus. Once every tag has
 * one, SendCompleteStatus passes the last tag's status to the wrapped receiver, with its Status
 * changed if any tag failed.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Runtime.InteropServices;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common
{
    /// <summary>
    /// Three shorts marshal to offsets 0, 2 and 4 with no padding, because the widest field is 2
    /// bytes. After ToByteArray they sit at bytes 2-3, 4-5 and 6-7 of the result, in the machine's
    /// native byte order.
    /// </summary>
    [Serializable, StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_TIMEZONE_CONTROL
    {
        public short SCP_Number;
        public short TimeZoneNumber;
        public short Command;

        /// <summary>
        /// This is the length of both the returned array and the unmanaged scratch buffer. The
        /// literal 2 and 142 in the copy below assume this value: 2 + 142 = 144, so changing one
        /// without the others breaks the Marshal.Copy bounds.
        /// </summary>
        private const int ARG_ARRAY_SIZE = 144;

        #region Methods...

        /// <summary>
        /// Allocates a 144-byte unmanaged buffer and marshals this struct into it. It then copies
        /// the buffer's first 142 bytes into a new zero-filled array at index 2 and frees the
        /// buffer. The caller always gets a 144-byte array whose bytes 0-1 are zero and whose bytes
        /// 2 onward mirror the struct's marshaled layout.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        public Byte[] ToByteArray()
        {
            byte[] structBytes = new byte[ARG_ARRAY_SIZE];

            try
            {
                System.IntPtr ptr = System.IntPtr.Zero;
                ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(ARG_ARRAY_SIZE);
                if (!ptr.Equals(System.IntPtr.Zero))
                {
                    // Render struct to byte array
                    System.Runtime.InteropServices.Marshal.StructureToPtr(this, ptr, true);
                    // The offset of 2 applies to the destination, not the source: unmanaged byte 0
                    // lands at result index 2. Only 142 bytes are read, so a struct whose
                    // marshaled size exceeded 142 bytes would lose its tail.
                    System.Runtime.InteropServices.Marshal.Copy(ptr, structBytes, 2, 142);// Skip 2 bytes and use the rest of the struct.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);
                }
            }
            catch (System.Exception exc)
            {
                // The exception is traced and then rethrown with "throw;", so the caller sees the
                // original exception and stack trace.
                exc.WriteToTrace();
                throw;
            }

            return structBytes;
        }

        #endregion
    }

    /// <summary>
    /// Same layout as the time-zone struct: three shorts at offsets 0, 2 and 4, ending up at result
    /// bytes 2, 4 and 6 after the two-byte shift in ToByteArray.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_READER_LEDMODE_CONTROL
    {
        public short SCP_Number;
        public short ACRNumber;
        public short LEDMode;

        private const int ARG_ARRAY_SIZE = 144;

        #region Methods...

        [System.ComponentModel.Localizable(false)]
        public Byte[] ToByteArray()
        {
            byte[] structBytes = new byte[ARG_ARRAY_SIZE];

            try
            {
                System.IntPtr ptr = System.IntPtr.Zero;
                ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(ARG_ARRAY_SIZE);
                if (!ptr.Equals(System.IntPtr.Zero))
                {
                    // Render struct to byte array
                    System.Runtime.InteropServices.Marshal.StructureToPtr(this, ptr, true);
                    System.Runtime.InteropServices.Marshal.Copy(ptr, structBytes, 2, 142);// Skip 2 bytes and use the rest of the struct.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);
                }
            }
            catch (System.Exception exc)
            {
                exc.WriteToTrace();
                throw;
            }

            return structBytes;
        }

        #endregion
    }

    /// <summary>
    /// The int needs 4-byte alignment, so two padding bytes follow SCP_Number. The fields sit at
    /// offsets 0, 4 and 8 (size 12), which become result bytes 2-3, 6-9 and 10-11.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_ACTION_ANTIPASSBACK_FREEPASS
    {
        public short SCP_Number;
        public int CardNumber;
        public short AntipassbackArea;

        private const int ARG_ARRAY_SIZE = 144;

        #region Methods...

        [System.ComponentModel.Localizable(false)]
        public Byte[] ToByteArray()
        {
            byte[] structBytes = new byte[ARG_ARRAY_SIZE];

            try
            {
                System.IntPtr ptr = System.IntPtr.Zero;
                ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(ARG_ARRAY_SIZE);
                if (!ptr.Equals(System.IntPtr.Zero))
                {
                    // Render struct to byte array
                    System.Runtime.InteropServices.Marshal.StructureToPtr(this, ptr, true);
                    System.Runtime.InteropServices.Marshal.Copy(ptr, structBytes, 2, 142);// Skip 2 bytes and use the rest of the struct.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);
                }
            }
            catch (System.Exception exc)
            {
                exc.WriteToTrace();
                throw;
            }

            return structBytes;
        }

        #endregion
    }

    /// <summary>
    /// Holds only an inline character buffer. With the default ANSI character set it takes 24
    /// bytes, copied to result bytes 2 through 25.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_MODEM_DIAL_STRING
    {
        /// <summary>
        /// ByValTStr embeds the string in the struct rather than as a pointer. SizeConst counts the
        /// terminating null, so 23 characters is the visible maximum.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 24)]
        public string DialString;

        private const int ARG_ARRAY_SIZE = 144;

        #region Methods...

        [System.ComponentModel.Localizable(false)]
        public Byte[] ToByteArray()
        {
            byte[] structBytes = new byte[ARG_ARRAY_SIZE];

            try
            {
                System.IntPtr ptr = System.IntPtr.Zero;
                ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(ARG_ARRAY_SIZE);
                if (!ptr.Equals(System.IntPtr.Zero))
                {
                    // Render struct to byte array
                    System.Runtime.InteropServices.Marshal.StructureToPtr(this, ptr, true);
                    System.Runtime.InteropServices.Marshal.Copy(ptr, structBytes, 2, 142);// Skip 2 bytes and use the rest of the struct.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);
                }
            }
            catch (System.Exception exc)
            {
                exc.WriteToTrace();
                throw;
            }

            return structBytes;
        }

        #endregion
    }

    /// <summary>
    /// Trace of the layout: SCP_Number at 0, two padding bytes, BaudRate at 4, Port at 8, Channel
    /// at 10, then the 129-byte HexData buffer at 12 through 140. That is 141 bytes, rounded up to
    /// 144 by 4-byte alignment.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_RAWHEX
    {
        public short SCP_Number;
        public int BaudRate;
        public short Port;
        public short Channel;
        /// <summary>
        /// In the result, HexData occupies bytes 14 through 142. Because it ends at unmanaged
        /// offset 140, the 142-byte copy still takes all of it.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 129)]
        public string HexData;

        private const int ARG_ARRAY_SIZE = 144;

        #region Methods...

        [System.ComponentModel.Localizable(false)]
        public Byte[] ToByteArray()
        {
            byte[] structBytes = new byte[ARG_ARRAY_SIZE];

            try
            {
                System.IntPtr ptr = System.IntPtr.Zero;
                ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(ARG_ARRAY_SIZE);
                if (!ptr.Equals(System.IntPtr.Zero))
                {
                    // Render struct to byte array
                    System.Runtime.InteropServices.Marshal.StructureToPtr(this, ptr, true);
                    System.Runtime.InteropServices.Marshal.Copy(ptr, structBytes, 2, 142);// Skip 2 bytes and use the rest of the struct.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);
                }
            }
            catch (System.Exception exc)
            {
                exc.WriteToTrace();
                throw;
            }

            return structBytes;
        }

        #endregion
    }

    /// <summary>
    /// Four shorts at offsets 0, 2, 4 and 6, with no padding, which become result bytes 2 through
    /// 9. The meaning of CmdDependantArg varies with Command, as its name suggests, but nothing
    /// here checks the pair.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_MONITORPOINT_GROUP_SET
    {
        public short SCP_Number;
        public short MonitorPointGroup;
        public short Command;
        public short CmdDependantArg;

        private const int ARG_ARRAY_SIZE = 144;

        #region Methods...

        [System.ComponentModel.Localizable(false)]
        public Byte[] ToByteArray()
        {
            byte[] structBytes = new byte[ARG_ARRAY_SIZE];

            try
            {
                System.IntPtr ptr = System.IntPtr.Zero;
                ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(ARG_ARRAY_SIZE);
                if (!ptr.Equals(System.IntPtr.Zero))
                {
                    // Render struct to byte array
                    System.Runtime.InteropServices.Marshal.StructureToPtr(this, ptr, true);
                    System.Runtime.InteropServices.Marshal.Copy(ptr, structBytes, 2, 142);// Skip 2 bytes and use the rest of the struct.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);
                }
            }
            catch (System.Exception exc)
            {
                exc.WriteToTrace();
                throw;
            }

            return structBytes;
        }

        #endregion
    }

    /// <summary>
    /// Same four-short layout as the group-set struct. The two prefix values follow the group
    /// number at offsets 4 and 6, which are result bytes 6 and 8.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_MONITORPOINT_GROUP_TEST_MASK
    {
        public short SCP_Number;
        public short MonitorPointGroupNumber;
        public short Prefix_If_Masked_Zero;
        public short Prefix_If_Masked_NOT_Zero;

        private const int ARG_ARRAY_SIZE = 144;

        #region Methods...

        [System.ComponentModel.Localizable(false)]
        public Byte[] ToByteArray()
        {
            byte[] structBytes = new byte[ARG_ARRAY_SIZE];

            try
            {
                System.IntPtr ptr = System.IntPtr.Zero;
                ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(ARG_ARRAY_SIZE);
                if (!ptr.Equals(System.IntPtr.Zero))
                {
                    // Render struct to byte array
                    System.Runtime.InteropServices.Marshal.StructureToPtr(this, ptr, true);
                    System.Runtime.InteropServices.Marshal.Copy(ptr, structBytes, 2, 142);// Skip 2 bytes and use the rest of the struct.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);
                }
            }
            catch (System.Exception exc)
            {
                exc.WriteToTrace();
                throw;
            }

            return structBytes;
        }

        #endregion
    }

    /// <summary>
    /// Same four-short, 8-byte layout as the mask test; only the field names differ.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_MONITORPOINT_GROUP_TEST_ACTIVE
    {
        public short SCP_Number;
        public short MonitorPointGroupNumber;
        public short Prefix_If_Active_Zero;
        public short Prefix_If_Active_Not_Zero;

        private const int ARG_ARRAY_SIZE = 144;

        #region Methods...

        [System.ComponentModel.Localizable(false)]
        public Byte[] ToByteArray()
        {
            byte[] structBytes = new byte[ARG_ARRAY_SIZE];

            try
            {
                System.IntPtr ptr = System.IntPtr.Zero;
                ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(ARG_ARRAY_SIZE);
                if (!ptr.Equals(System.IntPtr.Zero))
                {
                    // Render struct to byte array
                    System.Runtime.InteropServices.Marshal.StructureToPtr(this, ptr, true);
                    System.Runtime.InteropServices.Marshal.Copy(ptr, structBytes, 2, 142);// Skip 2 bytes and use the rest of the struct.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);
                }
            }
            catch (System.Exception exc)
            {
                exc.WriteToTrace();
                throw;
            }

            return structBytes;
        }

        #endregion
    }

    /// <summary>
    /// OccupancyCount is a 4-byte int after three shorts, so it is aligned to offset 8 after two
    /// padding bytes. In the result it occupies bytes 10 through 13.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_AREASET
    {
        public short SCP_Number;
        public short AreaNumber;
        public short Command;
        public int OccupancyCount;

        private const int ARG_ARRAY_SIZE = 144;

        #region Methods...

        [System.ComponentModel.Localizable(false)]
        public Byte[] ToByteArray()
        {
            byte[] structBytes = new byte[ARG_ARRAY_SIZE];

            try
            {
                System.IntPtr ptr = System.IntPtr.Zero;
                ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(ARG_ARRAY_SIZE);
                if (!ptr.Equals(System.IntPtr.Zero))
                {
                    // Render struct to byte array
                    System.Runtime.InteropServices.Marshal.StructureToPtr(this, ptr, true);
                    System.Runtime.InteropServices.Marshal.Copy(ptr, structBytes, 2, 142);// Skip 2 bytes and use the rest of the struct.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);
                }
            }
            catch (System.Exception exc)
            {
                exc.WriteToTrace();
                throw;
            }

            return structBytes;
        }

        #endregion
    }

    /// <summary>
    /// Eight shorts fill offsets 0 through 15 with no padding. They land at result bytes 2 through
    /// 17, in declaration order.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_TEMP_READER_CONTROL
    {
        public short SCP_Number;
        public short ACRNumber;
        public short OnColor;
        public short OffColor;
        public short TicksOn;
        public short TicksOff;
        public short Repeat;
        public short Beeps;

        private const int ARG_ARRAY_SIZE = 144;

        #region Methods...

        [System.ComponentModel.Localizable(false)]
        public Byte[] ToByteArray()
        {
            byte[] structBytes = new byte[ARG_ARRAY_SIZE];

            try
            {
                System.IntPtr ptr = System.IntPtr.Zero;
                ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(ARG_ARRAY_SIZE);
                if (!ptr.Equals(System.IntPtr.Zero))
                {
                    // Render struct to byte array
                    System.Runtime.InteropServices.Marshal.StructureToPtr(this, ptr, true);
                    System.Runtime.InteropServices.Marshal.Copy(ptr, structBytes, 2, 142);// Skip 2 bytes and use the rest of the struct.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);
                }
            }
            catch (System.Exception exc)
            {
                exc.WriteToTrace();
                throw;
            }

            return structBytes;
        }

        #endregion
    }

    /// <summary>
    /// Eight shorts take offsets 0 through 15, and the 64-byte inline Text buffer follows at 16
    /// through 79. Text therefore occupies result bytes 18 through 81 and can hold 63 characters
    /// plus the null.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_READER_LCD_TEXT
    {
        public short SCP_Number;
        public short TerminalNumber;
        public short CommandType;
        public short TemporaryTime;
        public short Tone;
        public short ToneTime;
        public short Row;
        public short Column;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 64)]
        public string Text;

        private const int ARG_ARRAY_SIZE = 144;

        #region Methods...

        [System.ComponentModel.Localizable(false)]
        public Byte[] ToByteArray()
        {
            byte[] structBytes = new byte[ARG_ARRAY_SIZE];

            try
            {
                System.IntPtr ptr = System.IntPtr.Zero;
                ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(ARG_ARRAY_SIZE);
                if (!ptr.Equals(System.IntPtr.Zero))
                {
                    // Render struct to byte array
                    System.Runtime.InteropServices.Marshal.StructureToPtr(this, ptr, true);
                    System.Runtime.InteropServices.Marshal.Copy(ptr, structBytes, 2, 142);// Skip 2 bytes and use the rest of the struct.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);
                }
            }
            catch (System.Exception exc)
            {
                exc.WriteToTrace();
                throw;
            }

            return structBytes;
        }

        #endregion
    }

    /// <summary>
    /// With Pack = 4 the 8-byte long is aligned to 4, not 8. After three shorts (6 bytes) and two
    /// padding bytes, CardNumber sits at offset 8, the size is 16, and the card number fills result
    /// bytes 10 through 17.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_SEND_HOST_RESPONSE
    {
        public short SCP_Number;
        public short ACRNumber;
        public short Command;
        public long CardNumber;

        private const int ARG_ARRAY_SIZE = 144;

        #region Methods...

        [System.ComponentModel.Localizable(false)]
        public Byte[] ToByteArray()
        {
            byte[] structBytes = new byte[ARG_ARRAY_SIZE];

            try
            {
                System.IntPtr ptr = System.IntPtr.Zero;
                ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(ARG_ARRAY_SIZE);
                if (!ptr.Equals(System.IntPtr.Zero))
                {
                    // Render struct to byte array
                    System.Runtime.InteropServices.Marshal.StructureToPtr(this, ptr, true);
                    System.Runtime.InteropServices.Marshal.Copy(ptr, structBytes, 2, 142);// Skip 2 bytes and use the rest of the struct.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);
                }
            }
            catch (System.Exception exc)
            {
                exc.WriteToTrace();
                throw;
            }

            return structBytes;
        }

        #endregion
    }

    /// <summary>
    /// This struct carries no StructLayout or Serializable attribute, so the C# default of
    /// sequential layout applies. Its single short is marshaled to offset 0, so ToByteArray places
    /// Timeout at result bytes 2-3.
    /// </summary>
    public struct MERC_CMD_ACTION_DELAY
    {
        public short Timeout;

        private const int ARG_ARRAY_SIZE = 144;

        #region Methods...

        [System.ComponentModel.Localizable(false)]
        public Byte[] ToByteArray()
        {
            byte[] structBytes = new byte[ARG_ARRAY_SIZE];

            try
            {
                System.IntPtr ptr = System.IntPtr.Zero;
                ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(ARG_ARRAY_SIZE);
                if (!ptr.Equals(System.IntPtr.Zero))
                {
                    // Render struct to byte array
                    System.Runtime.InteropServices.Marshal.StructureToPtr(this, ptr, true);
                    System.Runtime.InteropServices.Marshal.Copy(ptr, structBytes, 2, 142);// Skip 2 bytes and use the rest of the struct.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);
                }
            }
            catch (System.Exception exc)
            {
                exc.WriteToTrace();
                throw;
            }

            return structBytes;
        }

        #endregion
    }

    /// <summary>
    /// This struct has no serializer; it only prepares fields. Under Pack = 4, SCP_Number sits at
    /// offset 0, StartingByteOffset at 4 and DataTypeToRead at 12, for a size of 16.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_RMS_READ
    {
        public short SCP_Number;
        public long StartingByteOffset;
        private short DataTypeToRead;

        /// <summary>
        /// Equivalent to Initialize(0): reading starts at byte offset 0.
        /// </summary>
        public void Initialize()
        {
            this.Initialize(0);
        }

        /// <summary>
        /// This is the only place the private DataTypeToRead gets a value. A default-constructed
        /// instance that skips Initialize keeps it at 0 instead of 1.
        /// </summary>
        public void Initialize(long nByteOffset)
        {
            this.SCP_Number = 0;
            this.StartingByteOffset = nByteOffset;
            this.DataTypeToRead = 1;
        }
    }

    /// <summary>
    /// Layout under Pack = 4: SCP_Number at 0, the size at 4, ByteOffset at 8, DataLength at 12 and
    /// the 64-byte DataArray at 14 through 77, padded to 80 bytes. The three private fields change
    /// only in Initialize.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_RMS_ALLOCATE
    {
        public short SCP_Number;
        public int RemoteMemoryStorageSize;
        private int ByteOffset; // used for allocation, set to 0
        private short DataLength; // used for allocation, set to 0
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 64)]
        private string DataArray;

        private const int ALLOCATE_OFFSET = 0;
        private const short ALLOCATE_DATALENGTH = 0;

        public void Initialize()
        {
            this.Initialize(0);
        }

        /// <summary>
        /// Stores the requested size and forces offset, length and data to their allocation values.
        /// Only SCP_Number and RemoteMemoryStorageSize remain for the caller to change, since the
        /// other fields are private.
        /// </summary>
        public void Initialize(int numberOfBytesToAllocate)
        {
            this.SCP_Number = 0;
            this.RemoteMemoryStorageSize = numberOfBytesToAllocate;
            this.ByteOffset = ALLOCATE_OFFSET;
            this.DataLength = ALLOCATE_DATALENGTH;
            // This gives the inline buffer an empty string instead of the null a default struct
            // would hold.
            this.DataArray = String.Empty;
        }
    }

    /// <summary>
    /// Field order and types match MERC_CMD_RMS_ALLOCATE, so both marshal to the same 80-byte
    /// layout. Here the size slot is private and pinned at zero, while offset, length and data are
    /// public for the caller to fill.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_RMS_WRITE
    {
        public short SCP_Number;
        private int RemoteMemoryStorageSize;
        public int ByteOffset;
        public short DataLength;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 64)]
        public string DataArray;

        private const int WRITE_REMOTE_MEMORY_SIZE = 0;

        /// <summary>
        /// Resets every field to zero or empty. A caller is expected to set ByteOffset, DataLength
        /// and DataArray afterwards, because this overload takes no arguments.
        /// </summary>
        public void Initialize()
        {
            this.SCP_Number = 0;
            this.RemoteMemoryStorageSize = WRITE_REMOTE_MEMORY_SIZE;
            this.ByteOffset = 0;
            this.DataLength = 0;
            this.DataArray = String.Empty;
        }
    }

    /// <summary>
    /// class-PartialCommandStatusManager to manage partial command test status 
    /// </summary>
    public class PartialCommandStatusManager
    {
        /// <summary>
        /// This is the only outlet for results. Each successful SendCompleteStatus call passes it
        /// exactly one status.
        /// </summary>
        private Wrapper_IMercuryCommandStatusReceiver _receiverWrapper;
        /// <summary>
        /// Maps each tag number to its reported status, or to null while the status is still
        /// pending. The constructor fixes the key set, and SetStatus fills in the values.
        /// </summary>
        private ListDictionary _statuses;
        /// <summary>
        /// This is the last element of the constructor's array; its status object is the one
        /// forwarded to the receiver.
        /// </summary>
        private ulong _primaryTagNumber;
        /// <summary>
        /// This holds the caller's array reference, not a copy, so later changes the caller makes
        /// to that array show through TagNumbers.
        /// </summary>
        private ulong[] _tagNums;

        /// <summary>
        /// Serializes SendCompleteStatus. That method then takes _statuses.SyncRoot inside
        /// HasCompleteStatus, so the lock order is this object first, then SyncRoot.
        /// </summary>
        private object _MethodLock;

        #region Properties...

        public ulong[] TagNumbers
        {
            get
            {
                return _tagNums;
            }
        }

        public ulong PrimaryTagNumber
        {
            get
            {
                return _primaryTagNumber;
            }
        }

        /// <summary>
        /// Returns null until the primary tag has reported.
        /// </summary>
        public SCPReplyCmndStatus PrimaryTagStatus
        {
            get
            {
                return (SCPReplyCmndStatus)_statuses[_primaryTagNumber];
            }
        }

        /// <summary>
        /// True only when no entry is still null. Example: with tags {5, 6, 7} and statuses set for
        /// 5 and 7, the loop meets 6's null and returns false.
        /// </summary>
        public bool HasCompleteStatus
        {
            get
            {
                bool complete = true;

                lock (_statuses.SyncRoot)
                {
                    foreach (DictionaryEntry s in _statuses)
                    {
                        if (s.Value == null)
                        {
                            complete = false;
                            break;
                        }
                    }
                }

                return complete;
            }
        }

        /// <summary>
        /// Counts entries that have a status. In the same example with tags 5 and 7 reported, it
        /// returns 2.
        /// </summary>
        public Int32 StatusCount
        {
            get
            {
                int cnt = 0;

                lock (_statuses.SyncRoot)
                {
                    foreach (DictionaryEntry s in _statuses)
                    {
                        if (s.Value != null)
                        {
                            cnt++;
                        }
                    }
                }

                return cnt;
            }
        }

        /// <summary>
        /// Starts as true, and only SetStatus changes it, only to false. A later Ok status for the
        /// same tag does not restore it.
        /// </summary>
        private bool _aggregateSucceeded = true;

        #endregion

        /// <summary>
        /// Each tag becomes a key with a null value. A repeated tag makes ListDictionary.Add throw
        /// ArgumentException, and an empty array makes the primary-tag lookup throw
        /// IndexOutOfRangeException.
        /// </summary>
        public PartialCommandStatusManager(ulong[] tagNums,
                                           IMercuryCmdStatusReciever receiver)
        {
            _MethodLock = new object();

            lock (_MethodLock)
            {
                _tagNums = tagNums;

                // The primary tag is the last entry: for {10, 11, 12} it is 12.
                _primaryTagNumber = tagNums[tagNums.Length - 1];

                _receiverWrapper = new Wrapper_IMercuryCommandStatusReceiver(receiver);

                _statuses = new ListDictionary();
                foreach (ulong n in tagNums)
                {
                    _statuses.Add(n, null); // null value will be set via SetStatus()
                }
            }
        }

        /// <summary>
        /// Stores the status under its SequenceNumber. The ListDictionary indexer replaces the
        /// value for an existing key, so a repeat report overwrites the earlier one. A key that
        /// matches no registered tag is added as a new entry.
        /// </summary>
        [Localizable(false)]
        public void SetStatus(SCPReplyCmndStatus status)
        {
            try
            {
                _statuses[status.SequenceNumber] = status;

                // check for failure of any test
                if (status.Status != CommandStatus.Ok)
                {
                    // Any single non-Ok status marks the whole group as failed for
                    // SendCompleteStatus.
                    _aggregateSucceeded = false;
                }

            }
            catch (Exception e)
            {
                // The failure is traced first, then rethrown only if the application handler
                // returns true; otherwise the status is silently not recorded.
                e.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(e))
                {
                    throw;
                }
            }

        }

        /// <summary>
        /// Must run after every tag has a status. Errors, including the incomplete case, are traced
        /// and then rethrown or swallowed according to AppContext.One.ExHandler, so the call can
        /// return without sending anything.
        /// </summary>
        [Localizable(false)]
        public void SendCompleteStatus()
        {
            try
            {
                lock (_MethodLock)
                {
                    if (!HasCompleteStatus)
                    {
                        // This throw is caught by the handler block below, so it reaches the
                        // caller only if ExHandler asks for a rethrow.
                        throw new Exception("PartialCommandStatusManager does not have complete statue");
                    }

                    // aggregate successfully, send ack to host
                    if (_aggregateSucceeded)
                    {
                        _receiverWrapper.HandleStatus(PrimaryTagStatus);
                    }

                    // if aggregate transaction failed, send the primary status
                    // with the aggregated command status
                    else
                    {
                        // The result reuses the primary tag's status object, so its other fields
                        // stay the primary's and only Status is replaced below.
                        SCPReplyCmndStatus aggStatus = PrimaryTagStatus;
                        CommandStatus aggCmdStatus = CommandStatus.Rejected;

                        List<NAKReasons> aggNackReasons = new List<NAKReasons>();

                        foreach (DictionaryEntry de in _statuses)
                        {
                            SCPReplyCmndStatus status = (SCPReplyCmndStatus)de.Value;

                            if (status.Status != CommandStatus.Ok)
                            {
                                // The aggregate starts as Rejected and takes each failing entry's
                                // Status in enumeration order while it is not the enum's zero
                                // value. Once a zero-valued status is assigned, later failures no
                                // longer change it.
                                if (aggCmdStatus != default(CommandStatus))
                                {
                                    aggCmdStatus = status.Status;
                                }

                                aggNackReasons.Add(status.NAK.Reason);
                            }
                        }

                        // Whatever value the loop left in aggCmdStatus becomes the Status sent in
                        // place of the primary's own.
                        aggStatus.Status = aggCmdStatus;
                        _receiverWrapper.HandleStatus(aggStatus);
                    }
                }
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(e))
                {
                    throw;
                }
            }
        }
    }
}
