namespace TelmeVan.Settings
{
    /// <summary>The edition of the Expressions licence (user string 1 of its licence file).</summary>
    public enum ExpressionsLevel
    {
        Pro,
        Lite,
        ProNoPrint,
    }
}
