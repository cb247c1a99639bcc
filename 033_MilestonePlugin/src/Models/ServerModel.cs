/*
 * Holds a server's connection settings and converts them to and from a server XML element, which
 * CameraModel embeds inside its own camera element. Parse reads each child element and the host's
 * url attribute, while TryParse and Validate wrap it so that failure comes back as false. Equals
 * and GetIdString both reduce a server to its HostOrIP string, and IsConnected asks the platform
 * SDK whether that host is connected.
 */
using System;
using System.Xml.Linq;
using System.Xml.Serialization;
using MilestonePlugin.Enums;
using MilestonePlugin.Helpers;
using VideoOS.Platform.SDK;

namespace MilestonePlugin.Models
{
    /// <summary>
    /// Class that holds the state of the Server configuration
    /// and monitors for configuration changes.
    /// </summary>
    [Serializable]
    public class ServerModel
    {
        public const string XML_ROOT = "server";
        public const string XML_HOST = "host";
        public const string XML_PORT = "port";
        public const string XML_SERVER_ID = "serverid";
        public const string XML_USER = "username";
        public const string XML_PASSWORD = "password";
        public const string XML_URL = "url";
        /// <summary>
        /// Port starts as this value's text, "17221", until a parsed or edited value replaces it.
        /// </summary>
        private const ushort DEFAULT_PORT = 17221;

        public ServerModel()
            : this(false)
        {
        }

        public ServerModel(bool isNew)
        {
            ushort port = DEFAULT_PORT;
            this.Port = port.ToString();
            this.IsNew = isNew;
        }

        /// <summary>
        /// Host or IP Address
        /// </summary>
        public string HostOrIP { get; set; }

        /// <summary>
        /// Server Port
        /// </summary>
        public string Port { get; set; }

        /// <summary>
        /// Server ID
        /// </summary>
        public string ServerID { get; set; }

        /// <summary>
        /// Server User Name
        /// </summary>
        public string UserName { get; set; }

        /// <summary>
        /// Server Password
        /// </summary>
        public string Password { get; set; }

        /// <summary>
        /// Test/Login result to the server
        /// </summary>
        public string TestResult { get; set; }

        /// <summary>
        /// Value to identify if the server has changed or not
        /// </summary>
        public bool IsChanged { get; set; }

        public bool IsNew { get; set; }


        public bool IsConnected
        {
            get
            {
                // A new Uri is built from HostOrIP on every read, so HostOrIP must hold an
                // absolute URI string or the Uri constructor throws.
                var uri = new Uri(this.HostOrIP);
                return VideoOS.Platform.SDK.Environment.IsServerConnected(uri);
            }
        }

        public XDocument ToXmlDocument()
        {
            var doc = new XDocument(new XDeclaration("1.0", "utf-8", "yes"),
                this.ToXmlElement());
            return doc;
        }

        public XElement ToXmlElement()
        {
            // HostOrIP goes into an attribute, so it must be set before this runs; a null value in
            // any other field is written as an empty element and read back by Parse as an empty
            // string.
            return new XElement(XML_ROOT,
                new XElement(XML_HOST, new XAttribute(XML_URL, this.HostOrIP)),
                new XElement(XML_PORT, this.Port),
                new XElement(XML_SERVER_ID, this.ServerID),
                new XElement(XML_USER, this.UserName),
                new XElement(XML_PASSWORD, this.Password),
                new XElement("StateMonitored", true));
        }

        public static ServerModel Parse(XElement serverConfiguration)
        {
            Guard.ArgumentIsNotNull(serverConfiguration, "serverConfiguration");

            // Host, port, serverid, username and password must all be present, and host must carry
            // a url attribute, or the member access below throws.
            var hostElement = serverConfiguration.Element(XML_HOST);
            var portElement = serverConfiguration.Element(XML_PORT);
            var serverIdElement = serverConfiguration.Element(XML_SERVER_ID);
            var nameElement = serverConfiguration.Element(XML_USER);
            var passwordElement = serverConfiguration.Element(XML_PASSWORD);

            var ipAttrib = hostElement.Attribute(XML_URL);
            // ushort.Parse limits the port to 0 through 65535 and normalizes its text, e.g. "0080"
            // becomes "80"; non-numeric or out-of-range text throws.
            var convertedPortValue = ushort.Parse(portElement.Value);

            // IsNew and IsChanged are not stored, so a parsed model has both false.
            var model = new ServerModel
            {
                HostOrIP = ipAttrib.Value,
                Port = convertedPortValue.ToString(),
                ServerID = serverIdElement.Value,
                UserName = nameElement.Value,
                Password = passwordElement.Value,
            };
            return model;
        }

        public static bool TryParse(XElement serverConfiguration, out ServerModel model, out string errorMessage)
        {
            // The Guard check runs outside the try, so it is not turned into a false result; each
            // exception from Parse is logged and replaced by one generic message.
            Guard.ArgumentIsNotNull(serverConfiguration, "serverConfiguration");

            errorMessage = string.Empty;
            model = null;
            bool result = true;

            try
            {
                model = Parse(serverConfiguration);
            }
            catch (Exception ex)
            {
                result = false;
                errorMessage = "Unexpected situation was happened during parsing a server config.";
                MilestoneVideo.WriteToLog(ex);
            }

            return result;
        }

        #region Static Validate

        public static bool Equals(ServerModel server1, ServerModel server2)
        {
            Guard.ArgumentIsNotNull(server1, "server1");
            Guard.ArgumentIsNotNull(server2, "server2");

            // Only HostOrIP is compared; port, credentials and server id are ignored, and
            // CameraModel.Equals inherits this rule.
            return server1.HostOrIP == server2.HostOrIP;
        }

        public string GetIdString()
        {
            return $"{HostOrIP}";
        }

        public static bool Validate(XElement serverConfiguration, out string errorMessage)
        {
            Guard.ArgumentIsNotNull(serverConfiguration, "serverConfiguration");

            ServerModel serverModel = null;
            // The parsed model is discarded; only success and the message are reported.
            return ServerModel.TryParse(serverConfiguration, out serverModel, out errorMessage);
        }

        #endregion
    }
}
