/*
 * Holds a control point command for one SCP and flattens it into a fixed 144-byte array through
 * unmanaged marshalling. The sequential layout fixes where each short lands.
 */
namespace TelmeVan.Access.Common
{
    using System.ComponentModel;
    using TelmeVan;
    using TelmeVan.Extensions;
    using System;
    using System.Runtime.InteropServices;

    [Serializable, StructLayout(LayoutKind.Sequential, Pack=4)]
    public struct MERC_CMD_CP_CONTROL
    {
        public short SCP_Number;
        public short ControlPointNumber;
        /// <summary>
        /// The six shorts take offsets 0 to 10, so in the returned array SCP_Number is at index 2
        /// and RepeatCount at index 12.
        /// </summary>
        public short Command;
        public short OnTime;
        public short OffTime;
        public short RepeatCount;
        private const int ARG_ARRAY_SIZE = 144;

        /// <summary>
        /// ToByteArray converts the instance to a byte array
        /// </summary>
        /// <returns></returns>
        [Localizable(false)]
        public byte[] ToByteArray()
        {
            byte[] byteArray = new byte[ARG_ARRAY_SIZE];

            try
            {
                IntPtr unmanagedMemory = IntPtr.Zero;
                unmanagedMemory = Marshal.AllocHGlobal(ARG_ARRAY_SIZE);

                if (!unmanagedMemory.Equals(IntPtr.Zero))
                {
                    Marshal.StructureToPtr(this, unmanagedMemory, true);
                    // Copying starts at array index 2, leaving the first two bytes zero and taking
                    // 142 of the 144 unmanaged bytes.
                    Marshal.Copy(unmanagedMemory, byteArray, 2, ARG_ARRAY_SIZE - 2);

                    Marshal.FreeHGlobal(unmanagedMemory);
                }
            }
            catch (Exception ex)
            {
                // The exception is traced and then rethrown unchanged.
                ex.WriteToTrace();
                throw;
            }

            return byteArray;
        }

    }
}
