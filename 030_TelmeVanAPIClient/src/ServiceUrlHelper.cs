/*
 * Builds service endpoint addresses from one host fixed at construction and a port given per call.
 * Five public methods produce net.tcp addresses, each with its own fixed API path, and the data
 * method alone produces an http address; each goes through one of two private string.Format
 * helpers.
 */
using System.ComponentModel;

namespace TelmeVan.APIClient
{
    /// <summary>
    /// Create urls based on hostAddress and tcpPort for services
    /// </summary>
    public class ServiceUrlHelper
    {
        #region Fields
        /// <summary>
        /// Inserted as given into every address; a null host formats as an empty string.
        /// </summary>
        private string _hostAddress;
        #endregion

        #region Constructors
        public ServiceUrlHelper(string hostAddress)
        {
            _hostAddress = hostAddress;
        }
        #endregion

        #region Url Generators
        /// <summary>
        /// Generates HTTP Url in the form: http://[hostName]:port/apiLocation
        /// </summary>
        [Localizable(false)]
        private string GenerateHTTPUrl(int tcpPort, string apiLocation)
        {
            return string.Format("http://{0}:{1}/{2}", _hostAddress, tcpPort, apiLocation);
        }

        [Localizable(false)]
        private string GenerateUrl(int tcpPort, string apiLocation)
        {
            return string.Format("net.tcp://{0}:{1}/{2}", _hostAddress, tcpPort, apiLocation);
        }

        public string TransactionApiUrl(int tcpPort)
        {
            return GenerateUrl(tcpPort, "TransactionAPI");
        }

        public string QueryApiUrl(int tcpPort)
        {
            return GenerateUrl(tcpPort, "QueryAPI");
        }

        public string ActionApiUrl(int tcpPort)
        {
            return GenerateUrl(tcpPort, "ActionAPI");
        }

        public string StatusApiUrl(int tcpPort)
        {
            return GenerateUrl(tcpPort, "StatusAPI");
        }

        public string AlarmAckApiUrl(int tcpPort)
        {
            return GenerateUrl(tcpPort, "AlarmAckAPI");
        }

        public string DataApiUrl(int tcpPort)
        {
            // Only this endpoint uses the http scheme rather than net.tcp.
            return GenerateHTTPUrl(tcpPort, "PremiSysWcfService");
        }
        #endregion
    }
}
