/*
 * Reader mode command codes stored as shorts. From 16 to 25, each even code clears a setting and
 * the next odd code sets it: 18 disables bio verify and 19 enables it.
 */
namespace TelmeVan.Access.Common;

public enum AccessReaderModes : short
{
    DisabledNoRex = 1,
    Unlocked = 2,
    Locked = 3,
    FacilityCodeOnly = 4,
    CardOnly = 5,
    PINOnly = 6,
    CardAndPin = 7,
    CardOrPin = 8,
    Disable2CardMode = 16,
    Enable2CardMode = 17,
    DisableBioVerify = 18,
    EnableBioVerify = 19,
    DisableBioEnroll = 20,
    EnableBioEnroll = 21,
    DisableCipherMode = 22,
    EnableCipherMode = 23,
    Clear_ACRFMODETRIG_Flag = 24,
    Set_ACRFMODETRIG_Flag = 25,
    LinkStart = 29,
    LinkStop = 30
}
