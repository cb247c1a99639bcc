/*
 * Holds the connection settings of one server, converts them to and from a server XML element, and
 * links each model to an API client through a static dictionary shared by the whole process. Parse
 * reads every child element, builds the model and stores a new ElmebexClient only when none is
 * cached for the same settings; TryParse and Validate wrap Parse so failures become a false
 * result, a message and a log entry. The cache key is built from host, port, credentials and both
 * TLS flags, so the client seen through ApiClient follows those properties.
 */
using System;
using System.Collections.Generic;
using System.Xml.Linq;

using TorviTra.Helpers;
using TorviTra.RestClient;

namespace TorviTra.Models
{
    [Serializable]
    public class ServerModel
    {
    #region Constants

        public const string
            XmlRoot = "server",
            XmlHost = "host",
            XmlIpHost = "iphost",
            XmlPort = "port",
            XmlUser = "username",
            XmlPassword = "password",
            XmlUrl = "url",
            XmlEnableTls = "enabletls",
            XmlIgnoreCertErrors = "ignorecerterrors";

        private const ushort DefaultPort = 7001;
        /// <summary>
        /// Shared by every instance in the process and keyed by ServerKey, so models with identical
        /// connection settings get the same client object.
        /// </summary>
        private static readonly Lazy<Dictionary<string, IElmebexClient>> _clientDict = 
            new Lazy<Dictionary<string, IElmebexClient>>(() => new Dictionary<string, IElmebexClient>());

    #endregion

    #region Constructors

        public ServerModel() : this(false)
        {
        }

        public ServerModel(bool isNew)
        {
            // New models start on port 7001, kept as text like the parsed ones.
            ushort port = DefaultPort;
            Port = port.ToString();
            IsNew = isNew;
        }

    #endregion

    #region Properties

        private static Dictionary<string, IElmebexClient> ClientDict
        {
            get
            {
                return _clientDict.Value;
            }
        }
        public IElmebexClient ApiClient
        {
            get
            {
                IElmebexClient client;
                // Returns null when no client has been stored for the current key.
                if (!ClientDict.TryGetValue(ServerKey, out client))
                {
                    return null;
                }
                return client;
            }
            set
            {
                IElmebexClient client;
                // The key is rebuilt from the current properties on each access, so changing host,
                // port, credentials or a TLS flag after storing a client points this property at a
                // different entry.
                if (ClientDict.TryGetValue(ServerKey, out client))
                {
                    ClientDict[ServerKey] = value;
                }
                else
                {
                    ClientDict.Add(ServerKey, value);
                }
            }
        }

        public string HostOrIP { get; set; }

        public string Port { get; set; }

        public string IPfromHost { get; set; }

        public string UserName { get; set; }

        public string Password { get; set; }

        public string TestResult { get; set; }

        public bool IsChanged { get; set; }

        public bool IsNew { get; set; }

        public bool IsConnected { get; set; }

        public bool EnableTls { get; set; }
        public bool IgnoreCertificateErrors { get; set; }
        private string ServerKey
        {
            get
            {
                // For example host "cam", port "7001", user "a", password "b", TLS on and
                // certificate errors not ignored give "cam:7001|a:b|True|False".
                return $"{HostOrIP}:{Port}|{UserName}:{Password}|{EnableTls}|{IgnoreCertificateErrors}";
            }
        }

    #endregion

    #region Methods

        public XDocument ToXmlDocument()
        {
            var document = new XDocument(
                new XDeclaration("1.0", "utf-8", "yes"),
                ToXmlElement()
            );
            return document;
        }

        public XElement ToXmlElement()
        {
            // Booleans are written as "true" or "false", which bool.Parse reads back; the
            // StateMonitored element is written but Parse does not read it.
            var root = new XElement(XmlRoot,
                new XElement(XmlHost, new XAttribute(XmlUrl, HostOrIP)),
                new XElement(XmlIpHost, IPfromHost),
                new XElement(XmlPort, Port),
                new XElement(XmlUser, UserName),
                new XElement(XmlPassword, Password),
                new XElement(XmlEnableTls, EnableTls),
                new XElement(XmlIgnoreCertErrors, IgnoreCertificateErrors),
                new XElement("StateMonitored", true)
            );
            return root;
        }

        public static ServerModel Parse(XElement serverConfiguration)
        {
            Guard.ArgumentIsNotNull(serverConfiguration, "serverConfiguration");

            var hostElement = serverConfiguration.Element(XmlHost);
            var portElement = serverConfiguration.Element(XmlPort);
            var userElement = serverConfiguration.Element(XmlUser);
            var ipHostElement = serverConfiguration.Element(XmlIpHost);
            var passwordElement = serverConfiguration.Element(XmlPassword);
            var enableTlsElement = serverConfiguration.Element(XmlEnableTls);
            var ignoreCertificateErrorsElement = serverConfiguration.Element(XmlIgnoreCertErrors);

            // Each required element is dereferenced directly, so a missing host, url attribute,
            // port, iphost, username, password, enabletls or ignorecerterrors makes this throw.
            var urlAttr = hostElement.Attribute(XmlUrl);
            // ushort.Parse rejects values outside 0 to 65535, so "70000" throws; converting back
            // to text turns "07001" into "7001".
            ushort port = ushort.Parse(portElement.Value);
            bool enableTls = bool.Parse(enableTlsElement.Value);
            bool ignoreCertificateErrors = bool.Parse(ignoreCertificateErrorsElement.Value);
            var server = new ServerModel()
            {
                HostOrIP = urlAttr.Value,
                Port = port.ToString(),
                IPfromHost = ipHostElement.Value,
                UserName = userElement.Value,
                Password = passwordElement.Value,
                EnableTls = enableTls,
                IgnoreCertificateErrors = ignoreCertificateErrors
            };
            // Reuses a client already cached for the same settings and creates one only when none
            // exists.
            if (server.ApiClient == null)
            {
                server.ApiClient = new ElmebexClient(urlAttr.Value, port, userElement.Value, passwordElement.Value, enableTls, ignoreCertificateErrors);
            }
            return server;
        }

        public static bool TryParse(XElement serverConfiguration, out ServerModel model, out string errorMessage)
        {
            Guard.ArgumentIsNotNull(serverConfiguration, "serverConfiguration");

            errorMessage = string.Empty;
            model = null;
            try
            {
                model = ServerModel.Parse(serverConfiguration);
            }
            catch (System.Exception ex)
            {
                // Any exception from Parse, such as a missing element or a bad number, is logged
                // and reported as false with this generic message.
                errorMessage = "Unexpected situation was happened during parsing a server config.";
                ElmebexVideo.WriteToLog(ex);
                return false;
            }
            return true;
        }

        public static bool Equals(ServerModel server1, ServerModel server2)
        {
            Guard.ArgumentIsNotNull(server1, "server1");
            Guard.ArgumentIsNotNull(server2, "server2");

            // Only host and port are compared, ordinally, so entries differing in credentials or
            // TLS flags count as equal, and "Cam" differs from "cam".
            return (
                (server1.HostOrIP == server2.HostOrIP) &&
                (server1.Port == server2.Port)
            );
        }

        public string GetIdString()
        {
            return HostOrIP;
        }

        public static bool Validate(XElement serverConfiguration, out string errorMessage)
        {
            Guard.ArgumentIsNotNull(serverConfiguration, "serverConfiguration");
            ServerModel model;
            // Validation is a full parse with the model discarded, so a valid configuration also
            // leaves a client in the shared cache.
            return TryParse(serverConfiguration, out model, out errorMessage);
        }

    #endregion
    }
}
