namespace TelmeVan.APIClient
{
    /// <summary>
    /// Interface for Callback APIs
    /// </summary>
    interface ICallbackAPI
    {
        /// <summary>
        /// Credentials are passed at subscription time, not per callback.
        /// </summary>
        void Subscribe(string authUserName, string password);

        void Unsubscribe();
    }
}
