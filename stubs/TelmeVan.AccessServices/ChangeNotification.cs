// Stand-in for the change notification service, the server that tells every running client of a
// change another client made (no such server is in the code base). It serves the operations the
// access layer's clients call (ChangeNotificationServiceClient, through its factory) over WCF
// net.tcp without security on 127.0.0.1: it keeps the node updates it receives, and hands each
// update sent with SendUpdate to the callback of every subscribed client.
using System;
using System.Collections.Generic;
using System.ServiceModel;
using TelmeVan.Access.Common.ChangeNotification;

namespace TelmeVan.AccessServices
{
    /// <summary>The wire contract of the change notification service, as its clients call it.</summary>
    [ServiceContract(Name = "IChangeNotificationService", CallbackContract = typeof(IChangeNotificationServiceCallback))]
    public interface IChangeNotificationHub
    {
        [OperationContract(Action = "http://tempuri.org/IChangeNotificationService/SendNodeUpdate", ReplyAction = "http://tempuri.org/IChangeNotificationService/SendNodeUpdateResponse")]
        void SendNodeUpdate(ChangeType type, short namespaceId, short nodeId);

        [OperationContract(IsOneWay = true, Action = "http://tempuri.org/IChangeNotificationService/SendUpdate")]
        void SendUpdate(ChangeNotificationType changeType, string details);

        [OperationContract(Action = "http://tempuri.org/IChangeNotificationService/Subscribe", ReplyAction = "http://tempuri.org/IChangeNotificationService/SubscribeResponse")]
        void Subscribe();

        [OperationContract(Action = "http://tempuri.org/IChangeNotificationService/Unsubscribe", ReplyAction = "http://tempuri.org/IChangeNotificationService/UnsubscribeResponse")]
        void Unsubscribe();
    }

    /// <summary>The service at net.tcp://127.0.0.1:port/ChangeNotification.</summary>
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public class ChangeNotificationHost : IChangeNotificationHub, IDisposable
    {
        private readonly ServiceHost _host;
        private readonly List<IChangeNotificationServiceCallback> _subscribers = new List<IChangeNotificationServiceCallback>();

        /// <summary>The node updates received: (change, namespace id, node id).</summary>
        public List<Tuple<ChangeType, short, short>> NodeUpdates { get; } = new List<Tuple<ChangeType, short, short>>();

        public string Url { get; private set; }

        public ChangeNotificationHost(int port)
        {
            if (port == 0)
            {
                var free = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
                free.Start();
                port = ((System.Net.IPEndPoint)free.LocalEndpoint).Port;
                free.Stop();
            }
            Url = string.Format("net.tcp://127.0.0.1:{0}/ChangeNotification", port);
            _host = new ServiceHost(this);
            _host.AddServiceEndpoint(typeof(IChangeNotificationHub), new NetTcpBinding(SecurityMode.None), Url);
            _host.Open();
        }

        public void SendNodeUpdate(ChangeType type, short namespaceId, short nodeId)
        {
            lock (NodeUpdates)
                NodeUpdates.Add(Tuple.Create(type, namespaceId, nodeId));
        }

        public void SendUpdate(ChangeNotificationType changeType, string details)
        {
            IChangeNotificationServiceCallback[] subscribers;
            lock (_subscribers)
                subscribers = _subscribers.ToArray();
            foreach (var subscriber in subscribers)
            {
                try
                {
                    subscriber.SendUpdateCallBack(changeType, details);
                }
                catch (Exception)
                {
                    // The subscriber has left (Mono throws ObjectDisposedException for its closed
                    // channel): it is dropped, the others are still served.
                    lock (_subscribers)
                        _subscribers.Remove(subscriber);
                }
            }
        }

        public void Subscribe()
        {
            var callback = OperationContext.Current.GetCallbackChannel<IChangeNotificationServiceCallback>();
            lock (_subscribers)
                if (!_subscribers.Contains(callback))
                    _subscribers.Add(callback);
        }

        public void Unsubscribe()
        {
            var callback = OperationContext.Current.GetCallbackChannel<IChangeNotificationServiceCallback>();
            lock (_subscribers)
                _subscribers.Remove(callback);
        }

        public void Dispose()
        {
            _host.Abort();
        }
    }
}
