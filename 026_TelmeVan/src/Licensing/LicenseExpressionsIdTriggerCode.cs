/*
 * Expressions licensing trigger codes 1 to 6: client count, version level, and user increases or
 * decreases.
 */
namespace TelmeVan.Licensing
{
    public enum LicenseExpressionsIdTriggerCode
    {
        SetNumberOfClients = 1,
        SetVersionToLite = 2,
        SetVersionToPro = 3,
        SetVersionToEnterprise = 4, 
        IncreaseUsersBy = 5,
        DecreaseUsersBy = 6
    }
}
