using System;
using System.Text;

namespace TelmeVan.Services
{
    /// <summary>
    /// Summary description for ServicesUrl.
    /// </summary>
    [Serializable]
    public class ServicesUrl : ServicesServerUrl, IServicesUrl, IServicesServerUrl, IServicesUrlReadOnly, IServicesServerUrlReadOnly
    {
        #region Data

        private String _servicesName;

        public const string ServicesUrlFormat = @"{0}://{1}:{2}/{3}";

        /// <summary>
        /// Suffix used to find remoting name based on the services name.
        /// </summary>
        public const string ServicesNameSuffixToGetRemotingName = "rem";

        #endregion

        #region Ctors

        /// <summary>
        /// Constructs a new service URL from the specified parameters.
        /// </summary>
        /// <param name="prefix">Prefix</param>
        /// <param name="host">Host</param>
        /// <param name="port">Port</param>
        /// <param name="servicesName">Services name</param>
        public ServicesUrl(
            [System.ComponentModel.Localizable(false)] string prefix,
            String host,
            Int32 port,
            String servicesName)
            : base(prefix, host, port)
        {
            // ServicesName is stored as given. The ".rem" suffix is added only when the URL string
            // is built.
            ServicesName = servicesName;
        }

        /// <summary>
        /// Constructs a new service URL from the specified parameters.
        /// </summary>
        /// <param name="prefix">Prefix</param>
        /// <param name="host">Host</param>
        /// <param name="port">Port (as a string)</param>
        /// <param name="servicesName">Services name</param>
        public ServicesUrl(
            String prefix,
            String host,
            String port,
            String servicesName)
            : base(prefix, host, port)
        {
            ServicesName = servicesName;
        }

        /// <summary>
        /// Overload resolution picks this constructor over the interface one whenever the
        /// argument's static type is ServicesServerUrl, including a ServicesUrl. Only prefix, host
        /// and port are copied, and any services name on url is ignored.
        /// </summary>
        public ServicesUrl(ServicesServerUrl url, string servicesName)
            : base(url.Prefix, url.Host, url.Port)
        {
            ServicesName = servicesName;
        }

        public ServicesUrl(IServicesServerUrlReadOnly reference,
            string servicesName)
            : base(reference)
        {
            ServicesName = servicesName;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Get or set the services name.
        /// </summary>
        public String ServicesName
        {
            get { return _servicesName; }
            set { _servicesName = value; }
        }

        /// <summary>
        /// Get the services remoting name.
        /// </summary>
        public String ServicesRemotingName
        {
            // Recomputed on every read. A null ServicesName yields ".rem" because string
            // concatenation treats null as empty.
            get { return CreateServicesRemotingName(ServicesName); }
        }

        /// <summary>
        /// Get a read-only server URL interface to this URL.
        /// </summary>
        public IServicesServerUrlReadOnly ServerUrl
        {
            get
            {
                // Returns a fresh copy each time, so changes made through it never affect this
                // URL.
                return new ServicesServerUrl(Prefix, Host, Port);
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Return the string representation of the services
        /// URL (as returned by the ToServicesUrlString method).
        /// </summary>
        /// <returns>The service URL string.</returns>
        public override String ToString()
        {
            // Overrides the base ToString so that a ServicesUrl prints with its remoting path, not
            // just the server part.
            return ToServicesUrlString();
        }

        /// <summary>
        /// Constructs a new service URL from this object's state.
        /// </summary>
        /// <returns>The service URL.</returns>
        public String ToServicesUrlString()
        {
            // The path uses the remoting name, not the raw ServicesName: "Foo" becomes "Foo.rem".
            return CreateServicesUrlString(
                Prefix,
                Host,
                Port,
                ServicesRemotingName);
        }

        /// <summary>
        /// Create a services URL string from the specified
        /// parameters.
        /// </summary>
        /// <param name="prefix">Services prefix.</param>
        /// <param name="host">Services host.</param>
        /// <param name="port">Services port.</param>
        /// <param name="servicesRemotingName">Services remoting name.</param>
        /// <returns>A services URL string.</returns>
        public static String CreateServicesUrlString(
            String prefix,
            String host,
            Int32 port,
            String servicesRemotingName)
        {
            return String.Format(
                ServicesUrlFormat,
                prefix,
                host,
                port,
                servicesRemotingName);
        }

        /// <summary>
        /// Create a services URL string from the specified
        /// parameters.
        /// </summary>
        /// <param name="prefix">Services prefix.</param>
        /// <param name="host">Services host.</param>
        /// <param name="port">Services port (as a string).</param>
        /// <param name="servicesRemotingName">Services remoting name.</param>
        /// <returns>A services URL string.</returns>
        public static String CreateServicesUrlString(
            String prefix,
            String host,
            String port,
            String servicesRemotingName)
        {
            // The port text is inserted verbatim without parsing, unlike the string-port
            // constructors, which reject non-numeric text.
            return String.Format(
                ServicesUrlFormat,
                prefix,
                host,
                port,
                servicesRemotingName);
        }

        [System.ComponentModel.Localizable(false)]
        public static String CreateServicesUrlString(
            ServicesUrl url)
        {
            // A null url returns the text "unspecified" instead of throwing.
            if (null != url)
            {
                return url.ToServicesUrlString();
            }
            else
            {
                return "unspecified";
            }
        }

        /// <summary>
        /// Create a string containing the suffix used for services remoting URLs.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        public static string CreateServicesRemotingName(string servicesName)
        {
            // Example: "AccessEventServices" gives "AccessEventServices.rem".
            return servicesName + "." + ServicesNameSuffixToGetRemotingName;
        }

        [System.ComponentModel.Localizable(false)]
        public static String Describe(
            String prefix,
            ServicesUrl url)
        {
            // Example: Describe("Panel", null) gives "Panel: unspecified", and a set url gives
            // "Panel: " followed by its full services URL.
            var output = new StringBuilder();

            output.Append(prefix);
            output.Append(": ");

            if (null != url)
            {
                output.Append(url.ToServicesUrlString());
            }
            else
            {
                output.Append("unspecified");
            }

            return output.ToString();
        }

        #endregion
    }
}
