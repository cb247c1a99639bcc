namespace TelmeVan.Resources
{
    /// <summary>A string table looked up by name.</summary>
    public interface IResourceManager
    {
        string GetString(string name);
    }
}
