/*
 * License action codes numbered 1 to 5; the default value 0 matches no member.
 */
namespace MilestonePlugin.Licensing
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
