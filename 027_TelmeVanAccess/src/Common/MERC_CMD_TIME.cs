/*
 * Holds only an SCP number; its static factory returns a new instance with that number set and
 * nothing else.
 */
namespace TelmeVan.Access.Common
{
    using TelmeVan;
    using System;
    using System.Runtime.InteropServices;

    [Serializable, StructLayout(LayoutKind.Sequential, Pack=4)]
    public struct MERC_CMD_TIME
    {
        public short SCP_Number;

        public static MERC_CMD_TIME CreateTransIndex(short nPanelId)
        {
            MERC_CMD_TIME time = new MERC_CMD_TIME();
            time.SCP_Number = nPanelId;
            return time;
        }
    }
}
