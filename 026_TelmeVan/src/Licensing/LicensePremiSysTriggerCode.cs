/*
 * PremiSys trigger codes; unlike the Expressions set there is no Enterprise, and 6 selects the
 * ProNoPrint version.
 */
namespace TelmeVan.Licensing
{
    public enum LicensePremiSysTriggerCode
    {
        SetNumberOfClients = 1,
        SetVersionToLite = 2,
        SetVersionToPro = 3,
        IncreaseUsersBy = 4,
        DecreaseUsersBy = 5,
        SetVersionToProNoPrint = 6
    }
}
