/*
 * Holds a monitor point mask command for one SCP and flattens it into a fixed 144-byte array
 * through unmanaged marshalling.
 */
namespace TelmeVan.Access.Common
{
    using System.ComponentModel;
    using TelmeVan;
    using TelmeVan.Extensions;
    using System;
    using System.Runtime.InteropServices;

    [Serializable, StructLayout(LayoutKind.Sequential, Pack=4)]
    public struct MERC_CMD_MP_MASK_CONTROL
    {
        public short SCP_Number;
        public short MonitorPointNumber;
        /// <summary>
        /// The three shorts sit at offsets 0 to 5, so in the returned array MonitorPointNumber
        /// starts at index 4 and MaskSetClear at index 6.
        /// </summary>
        public short MaskSetClear;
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
                    // The copy targets array index 2, so the first two bytes remain zero and 142
                    // of the 144 unmanaged bytes are used.
                    Marshal.Copy(unmanagedMemory, byteArray, 2, ARG_ARRAY_SIZE - 2);

                    Marshal.FreeHGlobal(unmanagedMemory);
                }
            }
            catch (Exception ex)
            {
                // Traced and then rethrown unchanged.
                ex.WriteToTrace();
                throw;
            }

            return byteArray;
        }

    }
}
