namespace TelmeVan.Licensing
{
    /// <summary>
    /// Callbacks implemented by the LicensingClient class
    /// </summary>
    public interface ILicensingClientCallbacks
    {
        /// <summary>
        /// Handles the event of the user being forced off
        /// </summary>
        void HandleForcedLogoff();

        /// <summary>
        /// Test connection
        /// </summary>
        void TestConnection();
    }
}
