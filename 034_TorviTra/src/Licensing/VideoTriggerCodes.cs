/*
 * Licensing trigger codes with explicit values 1 to 5. No member has the value 0.
 */
namespace TorviTra.Licensing
{
    public enum VideoTriggerCodes
    {
        ActivateFromDemo = 1,
        IncreaseNumberOfLicenses = 2,
        DecreaseNumberOfLicenses = 3,
        SetNumberOfLicenses = 4,
        ExtendTrialPeriod = 5
    }
}
