namespace TelmeVan.Licensing
{
    /// <summary>
    /// Starts at 1, so a default 0 is not an upgrade type.
    /// </summary>
    public enum LicenseUpgradeType
    {
        /// <summary>
        /// Upgrade for feature sets
        /// </summary>
        FeatureSet = 1,

        /// <summary>
        /// Upgrade for number of clients
        /// </summary>
        NumberClients = 2,

        /// <summary>
        /// Upgrade for a specific feature
        /// </summary>
        EnableFeature = 3
    }
}
