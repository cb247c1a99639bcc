// Stand-in for Belikov.GenuineChannels, the outside .NET Remoting transport ("gtcp://" URLs) that
// TelmeVan's RemotingDirector and ServicesClientBase use. It carries gtcp calls over the plain .NET
// Remoting TcpChannel: a gtcp URL is sent as the same tcp URL. Only the members TelmeVan calls.
// There is no encryption: the key store and security-session parameters are only kept.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Remoting.Messaging;

namespace Belikov.GenuineChannels
{
    /// <summary>Thrown by a failed remote operation.</summary>
    [Serializable]
    public class OperationException : Exception
    {
        public OperationException(string message) : base(message) { }
        public OperationException(string message, Exception inner) : base(message, inner) { }
        protected OperationException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
    }

    public static class GenuineUtility
    {
        /// <summary>The default server chain: binary formatter.</summary>
        public static IServerChannelSinkProvider GetDefaultServerSinkChain()
        {
            return new BinaryServerFormatterSinkProvider { TypeFilterLevel = System.Runtime.Serialization.Formatters.TypeFilterLevel.Full };
        }
    }
}

namespace Belikov.GenuineChannels.GenuineExceptions
{
    /// <summary>Reports that the remote host restarted since the last connection.</summary>
    [Serializable]
    public class ServerHasBeenRestarted : Exception
    {
        public ServerHasBeenRestarted() : base("The server has been restarted.") { }
    }
}

namespace Belikov.GenuineChannels.Security
{
    public interface IKeyProvider { }

    public class KeyProvider_SelfEstablishingSymmetric : IKeyProvider { }

    public class SecuritySessionParameters
    {
        public SecuritySessionParameters(string name) { Name = name; }
        public string Name { get; private set; }
    }

    public interface ISetSecuritySession
    {
        SecuritySessionParameters SecuritySessionParameters { get; set; }
    }

    public interface IKeyStore
    {
        void SetKey(string name, IKeyProvider keyProvider);
    }
}

namespace Belikov.GenuineChannels.DotNetRemotingLayer
{
    public enum GenuineEventType
    {
        GeneralConnectionEstablished,
        GeneralConnectionReestablishing,
        GeneralServerRestartDetected,
        GeneralConnectionClosed,
        SpecificConnectionClosed,
    }

    public class HostInformation
    {
        public HostInformation(string url, string uri) { Url = url; Uri = uri; }
        public string Url { get; private set; }
        public string Uri { get; private set; }
        public override string ToString() { return Url; }
    }

    public class GenuineEventArgs : EventArgs
    {
        public GenuineEventArgs(GenuineEventType eventType, Exception sourceException, HostInformation hostInformation)
        {
            EventType = eventType;
            SourceException = sourceException;
            HostInformation = hostInformation;
        }
        public GenuineEventType EventType { get; private set; }
        public Exception SourceException { get; private set; }
        public HostInformation HostInformation { get; private set; }
    }
}

namespace Belikov.GenuineChannels.GenuineTcp
{
    using Belikov.GenuineChannels.Security;

    /// <summary>Keeps the keys and the session parameters set by the caller.</summary>
    public class TransportContext : IKeyStore, ISetSecuritySession
    {
        private readonly Dictionary<string, IKeyProvider> _keys = new Dictionary<string, IKeyProvider>();
        public IKeyStore IKeyStore { get { return this; } }
        public void SetKey(string name, IKeyProvider keyProvider) { _keys[name] = keyProvider; }
        public SecuritySessionParameters SecuritySessionParameters { get; set; }
    }

    /// <summary>A gtcp channel carried by a TcpChannel; gtcp:// URLs are sent as tcp://.</summary>
    public class GenuineTcpChannel : IChannelSender, IChannelReceiver
    {
        private readonly TcpChannel _inner;

        public GenuineTcpChannel(IDictionary properties, IClientChannelSinkProvider clientSinkProvider, IServerChannelSinkProvider serverSinkProvider)
        {
            var props = new Hashtable();
            foreach (DictionaryEntry e in properties)
            {
                string key = Convert.ToString(e.Key);
                // Only name, port and priority are passed on to the inner TcpChannel. Any other
                // property given here, such as the timeouts that GenuineChannels reads, is dropped
                // and has no effect in this stub.
                if (key == "name" || key == "port" || key == "priority")
                    props[key] = e.Value;
            }
            if (!props.ContainsKey("name")) props["name"] = "gtcp";
            _inner = new TcpChannel(props, clientSinkProvider, serverSinkProvider);
            ITransportContext = new TransportContext();
        }

        public TransportContext ITransportContext { get; private set; }

        private static string ToTcp(string url)
        {
            return url != null && url.StartsWith("gtcp", StringComparison.OrdinalIgnoreCase)
                ? "tcp" + url.Substring(url.IndexOf(':')) : url;
        }

        public string ChannelName { get { return _inner.ChannelName; } }
        public int ChannelPriority { get { return _inner.ChannelPriority; } }
        public object ChannelData { get { return _inner.ChannelData; } }

        public string Parse(string url, out string objectURI) { return _inner.Parse(ToTcp(url), out objectURI); }

        public IMessageSink CreateMessageSink(string url, object remoteChannelData, out string objectURI)
        {
            var sink = _inner.CreateMessageSink(ToTcp(url), remoteChannelData, out objectURI);
            return sink == null || url == null || !url.StartsWith("gtcp", StringComparison.OrdinalIgnoreCase) ? sink : new TcpUriSink(sink);
        }

        /// <summary>Sends a call made on a gtcp URL with its tcp URL, the one the receiving TcpChannel parses.</summary>
        private sealed class TcpUriSink : IMessageSink
        {
            private readonly IMessageSink _next;

            public TcpUriSink(IMessageSink next) { _next = next; }

            public IMessageSink NextSink { get { return _next; } }

            private static IMessage WithTcpUri(IMessage msg)
            {
                var call = msg as IMethodCallMessage;
                if (call != null && call.Uri != null)
                    msg.Properties["__Uri"] = ToTcp(call.Uri);
                return msg;
            }

            public IMessage SyncProcessMessage(IMessage msg) { return _next.SyncProcessMessage(WithTcpUri(msg)); }

            public IMessageCtrl AsyncProcessMessage(IMessage msg, IMessageSink replySink) { return _next.AsyncProcessMessage(WithTcpUri(msg), replySink); }
        }

        public string[] GetUrlsForUri(string objectURI) { return _inner.GetUrlsForUri(objectURI); }
        public void StartListening(object data) { _inner.StartListening(data); }
        public void StopListening(object data) { _inner.StopListening(data); }
    }
}
