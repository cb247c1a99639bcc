/*
 * Feature point codes numbered 0 to 10 with no gaps, one for each member.
 */
namespace TelmeVan.Access.Common;

public enum ExtFeaturePoint
{
    InteriorPushButton = 0,
    Deadbolt = 1,
    RequestToEnter = 2,
    MotorStall = 3,
    LockClutch = 4,
    LowBattery = 5,
    CriticalBattery = 6,
    BezelTamper = 7,
    Keyswitch = 8,
    RfLoss = 9,
    MagneticTamper = 10
}
