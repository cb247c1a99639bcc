/*
 * Holds a trigger variable set-or-clear command for one SCP and flattens it into a fixed 144-byte
 * array through unmanaged marshalling.
 */
namespace TelmeVan.Access.Common
{
    using System.ComponentModel;
    using TelmeVan;
    using TelmeVan.Extensions;
    using System;
    using System.Runtime.InteropServices;

    [Serializable, StructLayout(LayoutKind.Sequential, Pack=4)]
    public struct MERC_CMD_TRIGGER_VARABLE
    {
        public short SCP_Number;
        public short TriggerVariableNumber;
        /// <summary>
        /// The three shorts occupy offsets 0 to 5, so SetClear lands at array index 6 after the
        /// two-byte shift.
        /// </summary>
        public short SetClear;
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
                    // The copy starts at array index 2, leaving the first two bytes zero and
                    // taking 142 of the 144 unmanaged bytes.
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
