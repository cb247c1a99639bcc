/*
 * Holds a temporary ACR mode command for one SCP and flattens it into a fixed 144-byte array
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
    public struct MERC_CMD_TEMP_ACR_MODE
    {
        public short SCP_Number;
        public short ACRNumber;
        public short ACRMode;
        public short time;
        /// <summary>
        /// The four shorts fill offsets 0 to 7, so this int needs no padding and starts at offset
        /// 8, which is index 10 of the returned array.
        /// </summary>
        public int nAuthModFlags;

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
                    // Copying into array index 2 leaves the first two bytes zero and takes 142 of
                    // the 144 unmanaged bytes.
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
