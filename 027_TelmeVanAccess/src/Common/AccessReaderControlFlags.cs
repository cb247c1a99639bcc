/*
 * Reader control bit flags stored in a ushort, with one bit for each member.
 */
namespace TelmeVan.Access.Common;

using System;

[Flags]
public enum AccessReaderControlFlags : ushort
{
    /// <summary>
    /// NotInFile has all 16 bits set, so HasFlag on this value returns true for every other member.
    /// </summary>
    NotInFile = 0xFFFF,
    DecrementUseLimit = 0x0001,
    NonZero = 0x0002,
    DenyAccessUnderDuress = 0x0004,
    LogAll = 0x0008,
    QuietExit = 0x0010,
    Filter = 0x0020,
    TwoCard = 0x0040,
    NoPipe = 0x0080,
    BioVerify = 0x0100,
    BioEnroll = 0x0200,
    HostCheck = 0x0400,
    HostNotAvailable = 0x0800,
    Cipher = 0x1000,
    TriggerMode = 0x2000,
    LogEarly = 0x4000
}
