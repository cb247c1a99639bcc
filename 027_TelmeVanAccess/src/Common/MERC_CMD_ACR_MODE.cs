/*
 * Holds the arguments of an ACR mode command for one SCP and flattens them into a fixed 144-byte
 * array through unmanaged marshalling. The sequential, 4-byte-packed layout decides where each
 * field lands in that array.
 */
namespace TelmeVan.Access.Common
{
    using TelmeVan;
    using TelmeVan.Extensions;
    using System;
    using System.Runtime.InteropServices;
    using System.Security.Permissions;

    [Serializable, StructLayout(LayoutKind.Sequential, Pack=4)]
    public struct MERC_CMD_ACR_MODE
    {
        public short SCP_Number;
        public short ACRNumber;
        public short ACRMode;
        /// <summary>
        /// Pack=4 puts this int at offset 8, after two padding bytes that follow the three shorts.
        /// In the array from ToByteArray it therefore starts at index 10.
        /// </summary>
        public int nAuthModFlags;
        public short nExtFeatureType;
        public EXT_FEATURE_INFO uExtFeatureInfo;

        private const int ARG_ARRAY_SIZE = 144;

        /// <summary>
        /// ToByteArray converts the instance to a byte array
        /// </summary>
        /// <returns></returns>
        [System.ComponentModel.Localizable(false)]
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
                    // Copying starts at array index 2, so the first two bytes stay zero and only
                    // 142 bytes of the 144-byte block are taken.
                    Marshal.Copy(unmanagedMemory, byteArray, 2, ARG_ARRAY_SIZE - 2);

                    Marshal.FreeHGlobal(unmanagedMemory);
                }
            }
            catch (Exception ex)
            {
                // Failures are traced and then rethrown unchanged.
                ex.WriteToTrace();
                throw;
            }

            return byteArray;
        }
    }
}
