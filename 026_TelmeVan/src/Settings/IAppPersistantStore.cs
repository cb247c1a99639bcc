namespace TelmeVan.Settings
{
    /// <summary>A store of configuration values by section; AppPersistantStore is the one the settings use.</summary>
    public interface IAppPersistantStore
    {
    }
}
