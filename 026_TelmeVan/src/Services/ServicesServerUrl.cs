using System;

namespace TelmeVan.Services
{
    /// <summary>
    /// Summary description for ServicesServerUrl.
    /// </summary>
    [Serializable]
    public class ServicesServerUrl : IServicesServerUrl, IServicesServerUrlReadOnly
    {
        private String _prefix;
        private String _host;
        private Int32 _port;

        public const string ServicesServerUrlFormat = @"{0}://{1}:{2}";

        public ServicesServerUrl(String prefix, String host, Int32 port)
        {
            Prefix = prefix;
            Host = host;
            Port = port;
        }

        /// <summary>
        /// Constructs a new services server URL from the specified parameters.
        /// </summary>
        /// <param name="prefix">Prefix</param>
        /// <param name="host">Host</param>
        /// <param name="portString">Port (as a string)</param>
        public ServicesServerUrl(String prefix, String host, String portString)
        {
            // Goes through PortString, so a port string that is not a whole number throws
            // ArgumentException here. Neither constructor checks the port range.
            Prefix = prefix;
            Host = host;
            PortString = portString;
        }

        /// <summary>
        /// Copies the three values from server. A null server throws NullReferenceException before
        /// the chained constructor runs.
        /// </summary>
        public ServicesServerUrl(IServicesServerUrlReadOnly server) :
            this(server.Prefix, server.Host, server.Port)
        {
        }

        public String Prefix
        {
            get { return _prefix; }
            set { _prefix = value; }
        }

        public String Host
        {
            get { return _host; }
            set { _host = value; }
        }

        public Int32 Port
        {
            get { return _port; }
            set { _port = value; }
        }

        /// <summary>
        /// Constructs a new services server URL from this object's state.
        /// </summary>
        /// <returns>The string representation.</returns>
        public override String ToString()
        {
            return ToServicesServerUrlString();
        }

        /// <summary>
        /// Constructs a new services server URL from this object's state.
        /// </summary>
        /// <returns>The string representation.</returns>
        public String ToServicesServerUrlString()
        {
            // Formats the port through PortString, so it goes through Int32.ToString() with the
            // current culture.
            return CreateServicesServerUrlString(Prefix, Host, PortString);
        }

        public IServicesUrl CreateServicesUrl(String servicesName)
        {
            // The new URL copies this server's values when it is created. Later changes to this
            // object do not reach it.
            return new ServicesUrl(this, servicesName);
        }

        public static String CreateServicesServerUrlString(String prefix, String host, String port)
        {
            return string.Format(ServicesServerUrlFormat, prefix, host, port);
        }

        [System.ComponentModel.Localizable(false)]
        public String PortString
        {
            get
            {
                return Port.ToString();
            }
            set
            {
                // Int32.Parse fails on null, empty, non-numeric or out-of-range text. Each failure
                // becomes an ArgumentException, and Port keeps its old value.
                try
                {
                    Port = Int32.Parse(value);
                }
                catch (Exception e)
                {
                    throw new ArgumentException("The passed port could not be parsed.", e);
                }
            }
        }
    }
}
