/*
 * Sets up .NET Remoting channels for the process in one of three ways: programmatically from
 * channel properties that an IRemotingMetaProvider supplies, from an application configuration
 * file, or from the fixed values in ChannelSettingsHardcoded. Static flags record which setup has
 * run. Each setup method checks some of those flags under _initializeRemotingLock. It returns
 * quietly if it has already run itself, and throws RemotingAlreadyInitializedException when a
 * conflicting setup ran first. The client and server entry points load the DNS configuration
 * section once, choose a host, and take the programmatic path. That path registers two Genuine TCP
 * channels that share one symmetric key entry.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;
using System.Configuration;

using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;

using TelmeVan.Runtime.Remoting.Channels;

using TelmeVan.Runtime.ConfigurationInfo.Remoting;

using IPAddress = System.Net.IPAddress;
using Environment = System.Environment;

using Belikov.GenuineChannels.GenuineTcp;
using Belikov.GenuineChannels;


namespace TelmeVan.Runtime.Remoting {
    /// <summary>
    /// An instance holds only the meta provider. All initialization state is static, so every
    /// director in a process shares the same flags and lock.
    /// </summary>
    public class RemotingDirector : IRemotingDirector {
        private IRemotingMetaProvider _metaProvider;

        #region Initialization

        /// <summary>
        /// Set once the DNS section has been read. It is checked first without the lock so that
        /// later calls skip locking.
        /// </summary>
        private static bool _initializedDnsResolution = false;
        private static object _initializedDnsResolutionLock = new object();
        
        /// <summary>
        /// One lock guards all three setup flags below, so the cross-checks between setup styles
        /// see a consistent state.
        /// </summary>
        private static object _initializeRemotingLock = new object();
        private static bool _initializedHardcodedRemoting = false;
        private static bool _initializedRemotingFromAppConfig = false;
        private static bool _initializedRemotingProgrammatically = false;

        #endregion Initialization


        /// <summary>
        /// The provider supplies the channel definitions that InitializeRemotingProgrammatically
        /// reads through GetRemotingChannelProperties.
        /// </summary>
        public RemotingDirector(IRemotingMetaProvider metaProvider) {
            _metaProvider = metaProvider;
        }
        
        /// <summary>
        /// The client takes the host from the licensing services URL of whichever context is
        /// initialized, preferring AppContext over WebAppContext.
        /// </summary>
        public void InitializeClientRemoting() {
            InitializeDnsResolution();
            
            // If neither context is initialized, the empty string is passed on as the host
            // reference.
            string hostChannelReference = string.Empty;
            if (AppContext.One.IsInitialized)
                hostChannelReference = AppContext.One.Settings.LicensingServicesUrl.Host;
            else if (WebAppContext.One.IsInitialized)
                hostChannelReference = WebAppContext.One.Settings.LicensingServicesUrl.Host;

            InitializeRemotingProgrammatically(
                                        hostChannelReference,
                                        false, /*don't assert server's channel port*/
                                        ChannelPrefix);
        }
        /// <summary>
        /// The server reads its host only from AppContext, with no WebAppContext fallback, and asks
        /// for the channel port to be set.
        /// </summary>
        public void InitializeServerRemoting() {
            InitializeDnsResolution();

            InitializeRemotingProgrammatically(
                                    AppContext.One.Settings.ServerOnly_ServicesServerHost,
                                    true, /*assert server's channel port*/
                                    ChannelPrefix);
        }
        
        /// <summary>
        /// Machine name plus an underscore; for example HOST1 gives HOST1_. Both entry points use
        /// it as the channel name prefix.
        /// </summary>
        [Localizable(false)]
        public string ChannelPrefix { 
            get {
                return  System.Environment.MachineName + "_";
            }
        }

        /// <summary>
        /// Reads the DNS configuration section at most once per process. The returned object is
        /// discarded, so the call is made only for the effects of reading the section. The flag is
        /// checked again inside the lock so that two racing threads read it only once.
        /// </summary>
        [Localizable(false)]
        public void InitializeDnsResolution() {
            // Initialize DNS resolution.
			if (!_initializedDnsResolution)
				lock (_initializedDnsResolutionLock)
					if (!_initializedDnsResolution)
						{
							System.Configuration.ConfigurationManager.GetSection("DNS");
							_initializedDnsResolution = true;
						}
        }

        /// <summary>
        /// setChannelPort parameter is required for the server setup
        ///           because 
        ///            the server initializes with the actual port,
        ///            the client initializes without the actual port.
        /// </summary>
        /// <param name="hostChannelReference"> channel usually identified by HTTP or TCP url
        ///                                     such as that provided by Uri.Host </param>
        /// <param name="setChannelPort"   >    required for the server setup </param>
        /// <param name="channelNamePrefix">    allows specialized client configuration
        ///                                     by being based on the machine name </param>
        public void InitializeRemotingProgrammatically
                    (string hostChannelReference, bool setChannelPort, string channelNamePrefix) {
            // Once programmatic setup has run, later calls return without locking or fetching
            // channel definitions again.
            if (!_initializedRemotingProgrammatically)
                lock (_initializeRemotingLock) {
                    // Throws if RemotingConfiguration was already applied from a file. The
                    // hardcoded-setup flag is not consulted here.
                    if (_initializedRemotingFromAppConfig)
                        throw new RemotingAlreadyInitializedException(
                            "Remoting already initialized from AppConfig.config");

                    // Checked again under the lock because another thread may have finished setup
                    // between the unlocked check and taking the lock.
                    if (!_initializedRemotingProgrammatically) {
                        List<RemotingChannelProperties> channelList =
                            GetRemotingChannelProperties(hostChannelReference, setChannelPort, channelNamePrefix);
                        
                        // Exactly one channel definition is accepted. Zero or several throw
                        // UnsupportedChannelCountException with the count found.
                        if(channelList.Count == 1) {
                            RemotingChannelProperties properties = channelList[0];

                            // Only the gtcp prefix is handled. Any other prefix, including a
                            // missing one, throws UnsupportedChannelTypeException.
                            if(properties.Prefix == ChannelType.gtcp.ToString()) {                                
                                // Copied before any change, so the second channel starts from the
                                // original values, still holding prefix gtcp and the port, instead
                                // of the gtcp1 prefix set below.
                                RemotingChannelProperties properties2 = (RemotingChannelProperties)properties.Clone();

                                
                                // gtcp begin
                                string connection_id = "/Chat/SES";                                

                                // The first channel gets prefix gtcp1, a binary client formatter
                                // sink and the library's default server sink chain.
                                properties.Prefix = "gtcp1";
                                BinaryClientFormatterSinkProvider clientSinkProvider = new BinaryClientFormatterSinkProvider();
                                
                                GenuineTcpChannel genuineTcpChannel1 = new GenuineTcpChannel(properties, 
                                                                                            clientSinkProvider, 
                                                                                            GenuineUtility.GetDefaultServerSinkChain());
                                /*Register Symmetric Key for all hosts you want to talk with*/ 
                                genuineTcpChannel1.ITransportContext.IKeyStore.SetKey(connection_id, new Belikov.GenuineChannels.Security.KeyProvider_SelfEstablishingSymmetric());

                                // Secure Connection: 
                                /*Require symmetric encryption for inbound/outbound connection. By default the symmetric encryption isn't enabled */
                                (genuineTcpChannel1.ITransportContext as Belikov.GenuineChannels.Security.ISetSecuritySession).SecuritySessionParameters = new Belikov.GenuineChannels.Security.SecuritySessionParameters(connection_id);
                                
                                // Before registration, the channel's key store gets a
                                // self-establishing symmetric key under the connection id, and its
                                // transport context gets security session parameters that name
                                // that id. The second channel repeats both steps. The false
                                // argument turns off the platform's ensureSecurity option.
                                ChannelServices.RegisterChannel(genuineTcpChannel1, false);

                                
                                // gtcp2 begin
                                properties2.Name = properties2.Name+ "_Hack";                       
                                // The Port key is removed rather than set to null, so the second
                                // channel has no port entry at all. The _Hack suffix on its name
                                // keeps the two registered channel names distinct, since the
                                // platform rejects a duplicate channel name.
                                properties2.ClearPort();

                                BinaryClientFormatterSinkProvider clientSinkProvider2 = new BinaryClientFormatterSinkProvider();
                                // Unlike the first channel, the second is built with null client
                                // and server sink providers.
                                GenuineTcpChannel genuineTcpChannel2 = new GenuineTcpChannel(properties2, null, null);
             
                                /*Register Symmetric Key for all hosts you want to talk with*/
                                genuineTcpChannel2.ITransportContext.IKeyStore.SetKey(connection_id, new Belikov.GenuineChannels.Security.KeyProvider_SelfEstablishingSymmetric());

                                // Secure Connection: 
                                /*Require symmetric encryption for inbound/outbound connection. By default the symmetric encryption isn't enabled */
                                (genuineTcpChannel2.ITransportContext as Belikov.GenuineChannels.Security.ISetSecuritySession).SecuritySessionParameters = new Belikov.GenuineChannels.Security.SecuritySessionParameters(connection_id);
                                
                                ChannelServices.RegisterChannel(genuineTcpChannel2, false);

                                // Set only after both registrations succeed, so an exception
                                // partway through leaves the flag false.
                                _initializedRemotingProgrammatically = true;
                            }
                            else
                                throw new UnsupportedChannelTypeException(
                                    "Do not currently support the Remoting Channel Prefix '{0}'",
                                    properties.Prefix);
                        }
                        else
                            throw new UnsupportedChannelCountException("Currently require 1 channel definition per server but found " + channelList.Count);
                    }
            }
        }
        
        [Localizable(false)]
        public void InitializeRemotingFromAppConfig() {
            // The entry assembly's file location with .config appended; for example App.exe
            // becomes App.exe.config.
            string appConfigPath = Assembly.GetEntryAssembly().Location + ".config";
            InitializeRemotingFromAppConfig_Private(appConfigPath);
        }

        public void InitializeRemotingFromAppConfig(string appConfigPath) {
            InitializeRemotingFromAppConfig_Private(appConfigPath);
        }
        /// <summary>
        /// Static so that both public overloads share one path. It throws if programmatic setup
        /// already ran, and it applies the file once, with later calls returning quietly. The
        /// hardcoded-setup flag is not checked.
        /// </summary>
        private static void InitializeRemotingFromAppConfig_Private(string appConfigPath) {
            lock (_initializeRemotingLock) {
                if (_initializedRemotingProgrammatically)
                    throw new RemotingAlreadyInitializedException(
                        "Remoting already initialized from LocalConfig.confg");
                
                if (!_initializedRemotingFromAppConfig) {
                    // ensureSecurity is false. The platform reads channel and service settings
                    // from the given file.
                    RemotingConfiguration.Configure(appConfigPath, false);

                    _initializedRemotingFromAppConfig = true;
                }
            }
        }

        /// <summary>
        /// Builds properties from the fixed settings, including the port only when setChannelPort
        /// is true, and registers one channel from them.
        /// </summary>
        public void InitializeHardcodedRemoting(bool setChannelPort) {
            RemotingChannelProperties properties = LoadHardcodedRemotingProperties(setChannelPort);

            InitializeHardcodedRemoting(properties);
        }
        
        /// <summary>
        /// Creates one property set named after the machine with _Gtcp_Primary appended. Prefix,
        /// ChannelType and Priority are never set, so those keys are absent.
        /// </summary>
        public static RemotingChannelProperties LoadHardcodedRemotingProperties(bool setChannelPort) {
            ChannelSettingsHardcoded settings = new ChannelSettingsHardcoded();

            RemotingChannelProperties properties = new RemotingChannelProperties();
            properties.Name = System.Environment.MachineName + "_Gtcp_Primary";
            // With false, the Port key is never added, so the table has no entry for it.
            if(setChannelPort)
                properties.Port = settings.Port_string;
            properties.ConnectTimeout = settings.ConnectTimeout_millisec_string;
            properties.InvocationTimeout = settings.InvocationTimeout_millisec_string;
            properties.ClosePersistentConnectionAfterInactivity = settings.ClosePersistentConnectionAfterInactivity_millisec_string;
            properties.PersistentConnectionSendPingAfterInactivity = settings.PersistentConnectionSendPingAfterInactivity_millisec_string;
            properties.ReconnectionTries = settings.ReconnectionTries_string;
            properties.SleepBetweenReconnections = settings.SleepBetweenReconnections_millisec_string;
            properties.MaxTimeSpanToReconnect = settings.MaxTimeSpanToReconnect_millisec_string;
            return properties;
        }

        /// <summary>
        /// Refuses to run after either of the other setup styles and registers a single channel
        /// once; repeat calls return quietly. Unlike the programmatic path, it sets no key or
        /// security session.
        /// </summary>
        public static void InitializeHardcodedRemoting(RemotingChannelProperties properties) {
            lock (_initializeRemotingLock) {
                if (_initializedRemotingFromAppConfig)
                    throw new RemotingAlreadyInitializedException(
                        "Remoting already initialized from AppConfig.config");

                if (_initializedRemotingProgrammatically)
                    throw new RemotingAlreadyInitializedException(
                        "Remoting already initialized programmatically");

                if (!_initializedHardcodedRemoting) {
                    BinaryClientFormatterSinkProvider clientSinkProvider =
                        new BinaryClientFormatterSinkProvider();

                    GenuineTcpChannel genuineTcpChannel =
                        new GenuineTcpChannel(
                                        properties,
                                        clientSinkProvider,
                                        GenuineUtility.GetDefaultServerSinkChain());

                    ChannelServices.RegisterChannel(genuineTcpChannel, false);
                    _initializedHardcodedRemoting = true;
                }
            }
        }


        /// <summary>
        /// Passes straight through to the meta provider without filtering. The count and prefix
        /// checks in InitializeRemotingProgrammatically apply to whatever the provider returns.
        /// </summary>
        public List<RemotingChannelProperties> GetRemotingChannelProperties(
            string hostChannelReference,
            bool setPort,
            string channelNamePrefix) {
            return _metaProvider.GetRemotingChannelProperties(
                hostChannelReference, setPort, channelNamePrefix);
        }
    }

    /// <summary>
    /// A Hashtable with typed string accessors over fixed keys, handed directly to the channel
    /// constructor as its properties. A getter returns null when its key is absent, and throws
    /// InvalidCastException if a non-string value was stored under that key through the raw
    /// indexer.
    /// </summary>
    [Localizable(false)]
    public class RemotingChannelProperties : System.Collections.Hashtable
    {
        public string ChannelType
        {
            get
            {
                return (string)this["ChannelType"];
            }
            set
            {
                this["ChannelType"] = value;
            }
        }
        public string Prefix
        {
            get
            {
                return (string)this["Prefix"];
            }
            set
            {
                this["Prefix"] = value;
            }
        }
        /// <summary>
        /// Removing the key, instead of assigning null, leaves the table with no Prefix entry at
        /// all.
        /// </summary>
        public void ClearPrefix() {
            Remove("Prefix");
        }
        public string Name
        {
            get
            {
                return (string)this["Name"];
            }
            set
            {
                this["Name"] = value;
            }
        }
        public string Port
        {
            get
            {
                return (string)this["Port"];
            }
            set
            {
                this["Port"] = value;
            }
        }
        /// <summary>
        /// Used before building the second channel so that it carries no Port entry.
        /// </summary>
        public void ClearPort() {
            Remove("Port");
        }
        public string Priority
        {
            get
            {
                return (string)this["Priority"];
            }
            set
            {
                this["Priority"] = value;
            }
        }
        public string ConnectTimeout
        {
            get
            {
                return (string)this["ConnectTimeout"];
            }
            set
            {
                this["ConnectTimeout"] = value;
            }
        }
        public string InvocationTimeout
        {
            get
            {
                return (string)this["InvocationTimeout"];
            }
            set
            {
                this["InvocationTimeout"] = value;
            }
        }
        public string ClosePersistentConnectionAfterInactivity
        {
            get
            {
                return (string)this["ClosePersistentConnectionAfterInactivity"];
            }
            set
            {
                this["ClosePersistentConnectionAfterInactivity"] = value;
            }
        }
        public string PersistentConnectionSendPingAfterInactivity
        {
            get
            {
                return (string)this["PersistentConnectionSendPingAfterInactivity"];
            }
            set
            {
                this["PersistentConnectionSendPingAfterInactivity"] = value;
            }
        }
        public string ReconnectionTries
        {
            get
            {
                return (string)this["ReconnectionTries"];
            }
            set
            {
                this["ReconnectionTries"] = value;
            }
        }
        public string SleepBetweenReconnections
        {
            get
            {
                return (string)this["SleepBetweenReconnections"];
            }
            set
            {
                this["SleepBetweenReconnections"] = value;
            }
        }
        public string MaxTimeSpanToReconnect
        {
            get
            {
                return (string)this["MaxTimeSpanToReconnect"];
            }
            set
            {
                this["MaxTimeSpanToReconnect"] = value;
            }
        }
        public string MaxQueuedItems
        {
            get
            {
                return (string)this["MaxQueuedItems"];
            }
            set
            {
                this["MaxQueuedItems"] = value;
            }
        }
        /// <summary>
        /// Overridden so that the copy is a RemotingChannelProperties, which the cast at its caller
        /// needs. Entries are copied one by one and share the same value objects.
        /// </summary>
        public override object Clone() {
            RemotingChannelProperties newProperties = new RemotingChannelProperties();
            foreach(System.Collections.DictionaryEntry entry in this) {
                newProperties[entry.Key] = entry.Value;
            }
            return newProperties;
        }
    }
}
