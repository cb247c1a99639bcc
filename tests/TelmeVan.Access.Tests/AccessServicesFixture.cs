using System;
using System.Collections;
using System.Runtime.Remoting.Channels;
using Belikov.GenuineChannels.GenuineTcp;
using TelmeVan.AccessServices;
using TelmeVan.Services;
using Xunit;

// Mono's test host crashed now and then when the services' channels, the WCF host and the separate
// domain of the preferences test ran side by side: the classes run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace TelmeVan.Access.Tests
{
    /// <summary>
    /// The access services stand-in on 127.0.0.1, and the gtcp client channel that the program's
    /// services clients reach it through.
    /// </summary>
    public class AccessServicesFixture : IDisposable
    {
        private static readonly object ChannelLock = new object();
        private static bool _clientChannel;

        public AccessServicesFixture()
        {
            lock (ChannelLock)
            {
                if (!_clientChannel)
                {
                    ChannelServices.RegisterChannel(new GenuineTcpChannel(new Hashtable { { "name", "gtcp" }, { "port", 0 } },
                        new BinaryClientFormatterSinkProvider(),
                        new BinaryServerFormatterSinkProvider { TypeFilterLevel = System.Runtime.Serialization.Formatters.TypeFilterLevel.Full }), false);
                    _clientChannel = true;
                }
            }
            Host = new AccessServicesHost(0);
        }

        public AccessServicesHost Host { get; private set; }

        public ServicesUrl Url(string servicesName)
        {
            return new ServicesUrl("gtcp", "127.0.0.1", Host.Port, servicesName);
        }

        public void Dispose()
        {
            Host.Dispose();
        }
    }

    /// <summary>The stand-in takes the services' fixed names, so one instance serves every test class.</summary>
    [CollectionDefinition("AccessServices")]
    public class AccessServicesCollection : ICollectionFixture<AccessServicesFixture>
    {
    }
}
