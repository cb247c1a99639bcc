/*
 * A record of five shorts and an explicit-layout struct that holds it at offset 0.
 */
namespace TelmeVan.Access.Common;

using System;
using System.Runtime.InteropServices;

[Serializable]
[StructLayout(LayoutKind.Sequential, Pack = 4)]
public struct IPBoverrides
{
    public short iIPB_sio;
    public short iIPB_number;
    public short iIPB_long_press;
    public short iIPB_out_sio;
    public short iIPB_out_num;
}

[Serializable]
[StructLayout(LayoutKind.Explicit, Pack = 4)]
public struct EXT_FEATURE_INFO
{
    [FieldOffset(0)]
    public IPBoverrides sIPBoverrides;
}
