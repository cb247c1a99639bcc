namespace TelmeVan.Logging
{
    /// <summary>
    /// Values are 1, 5 and 10, so a default 0 is none of them.
    /// </summary>
    public enum Priority
    {
        Low = 1,
        Information = Low,
        Medium = 5,
        // The name the access UI logs its ordinary messages under.
        Normal = Medium,
        High = 10
    }
}
