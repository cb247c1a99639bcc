// Stand-in for the Milestone MIP SDK (VideoOS.Platform), the client library of a video management
// server and its Smart Client host; neither can be had here. A plain stand-in: the configuration tree
// is what the stand-in's Items hold (no server fills it), logins are kept per server address, messages
// go to the receivers registered for their id, and no recording or video exists.
using System;
using System.Collections.Generic;
using System.Linq;
using VideoOS.Platform.Messaging;

namespace VideoOS.Platform
{
    public enum FolderType { No, SystemDefined, UserDefined }

    public enum Mode { ClientLive, ClientPlayback }

    public static class Kind
    {
        public static readonly Guid Server = new Guid("5a6e1bf1-1a0e-4bd6-8c0c-4f2ff1e0a001");
        public static readonly Guid Camera = new Guid("5a6e1bf1-1a0e-4bd6-8c0c-4f2ff1e0a002");
        public static readonly Guid Folder = new Guid("5a6e1bf1-1a0e-4bd6-8c0c-4f2ff1e0a003");
    }

    public class FQID
    {
        public FQID(Guid objectId, Guid kind, FolderType folderType = FolderType.No)
        {
            ObjectId = objectId;
            Kind = kind;
            FolderType = folderType;
        }

        public Guid ObjectId { get; }
        public Guid Kind { get; }
        public FolderType FolderType { get; }
        public string ObjectIdString => ObjectId.ToString();

        public bool EqualGuids(FQID other) => other != null && other.ObjectId == ObjectId && other.Kind == Kind;
    }

    public class Item
    {
        private readonly List<Item> _children = new List<Item>();

        public Item(FQID fqid, string name)
        {
            FQID = fqid;
            Name = name;
        }

        public FQID FQID { get; }
        public string Name { get; }
        public Dictionary<string, string> Properties { get; } = new Dictionary<string, string>();

        public List<Item> GetChildren() => _children;
    }

    public class Configuration
    {
        public static Configuration Instance { get; } = new Configuration();

        /// <summary>The top items (servers and folders) of the logged-in site.</summary>
        public List<Item> Items { get; } = new List<Item>();

        /// <summary>
        /// The kind argument is ignored and every top item is returned whatever its kind; in the
        /// MIP SDK the list returned depends on the kind asked for.
        /// </summary>
        public List<Item> GetItemsByKind(Guid kind) => Items;

        public Item GetItem(Guid id, Guid kind) => Find(Items, id, kind);

        private static Item Find(IEnumerable<Item> items, Guid id, Guid kind)
        {
            foreach (Item item in items)
            {
                if (item.FQID.ObjectId == id && item.FQID.Kind == kind)
                    return item;
                Item found = Find(item.GetChildren(), id, kind);
                if (found != null)
                    return found;
            }
            return null;
        }
    }

    public delegate object MessageReceiver(Message message, FQID destination, FQID sender);

    public class EnvironmentManager
    {
        private readonly List<KeyValuePair<MessageIdFilter, MessageReceiver>> _receivers = new List<KeyValuePair<MessageIdFilter, MessageReceiver>>();

        public static EnvironmentManager Instance { get; } = new EnvironmentManager();

        public object SendMessage(Message message) => SendMessage(message, null);

        /// <summary>Hands the message to each receiver registered for its id; returns the last answer.</summary>
        public object SendMessage(Message message, FQID destination)
        {
            List<MessageReceiver> receivers;
            lock (_receivers)
                receivers = _receivers.Where(r => r.Key.MessageId == message.MessageId).Select(r => r.Value).ToList();
            object result = null;
            foreach (MessageReceiver receiver in receivers)
                result = receiver(message, destination, null);
            return result;
        }

        public object RegisterReceiver(MessageReceiver receiver, MessageIdFilter filter)
        {
            lock (_receivers)
                _receivers.Add(new KeyValuePair<MessageIdFilter, MessageReceiver>(filter, receiver));
            return receiver;
        }

        /// <summary>Removes the receiver whose handle RegisterReceiver gave.</summary>
        public void UnRegisterReceiver(object receiver)
        {
            lock (_receivers)
                _receivers.RemoveAll(r => ReferenceEquals(r.Value, receiver));
        }
    }
}

namespace VideoOS.Platform.Messaging
{
    public class Message
    {
        public Message(string messageId) : this(messageId, null) { }

        public Message(string messageId, object data)
        {
            MessageId = messageId;
            Data = data;
        }

        public string MessageId { get; }
        public object Data { get; }
    }

    public class MessageIdFilter
    {
        public MessageIdFilter(string messageId)
        {
            MessageId = messageId;
        }

        public string MessageId { get; }
    }

    public static class MessageId
    {
        public static class System
        {
            public const string ModeChangeCommand = "System.ModeChangeCommand";
        }

        public static class Control
        {
            public const string StartRecordingCommand = "Control.StartRecordingCommand";
            public const string StopRecordingCommand = "Control.StopRecordingCommand";
            public const string TriggerCommand = "Control.TriggerCommand";
        }

        public static class SmartClient
        {
            public const string PlaybackCommand = "SmartClient.PlaybackCommand";
        }
    }

    public class PlaybackCommandData
    {
        public string Command { get; set; }
        public DateTime DateTime { get; set; }
        public double Speed { get; set; }
    }
}

namespace VideoOS.Platform.Login
{
    using System.Net;

    public static class Util
    {
        public static CredentialCache BuildCredentialCache(Uri uri, string user, string password, string authenticationType)
        {
            var cache = new CredentialCache();
            cache.Add(uri, authenticationType, new NetworkCredential(user, password));
            return cache;
        }
    }
}

namespace VideoOS.Platform.SDK
{
    using System.Net;

    /// <summary>The SDK's server list: a server counts as connected once it is added and logged in.</summary>
    public static class Environment
    {
        private static readonly Dictionary<Uri, bool> Servers = new Dictionary<Uri, bool>();

        /// <summary>
        /// The credentials and masterOnly are ignored and nothing is contacted; the MIP SDK keeps
        /// the credentials for the later login.
        /// </summary>
        public static void AddServer(Uri uri, CredentialCache credentials, bool masterOnly)
        {
            lock (Servers)
                Servers[uri] = false;
        }

        /// <summary>
        /// Marks an added server connected with no network call or credential check; the MIP SDK
        /// logs in to the server and throws when the login fails.
        /// </summary>
        public static void Login(Uri uri, bool masterOnly)
        {
            lock (Servers)
            {
                if (!Servers.ContainsKey(uri))
                    throw new InvalidOperationException("The server " + uri + " was not added.");
                Servers[uri] = true;
            }
        }

        public static bool IsServerConnected(Uri uri)
        {
            lock (Servers)
                return Servers.TryGetValue(uri, out bool connected) && connected;
        }
    }
}

namespace VideoOS.Platform.Client
{
    using System.Windows.Forms;

    /// <summary>The Smart Client's video viewer; it shows no video here.</summary>
    public class ImageViewerControl : UserControl
    {
        public FQID PlaybackControllerFQID { get; set; }
        public FQID CameraFQID { get; set; }
        public bool EnableVisibleHeader { get; set; }
        public bool EnableVisibleTimeStamp { get; set; }
        public bool EnableVisibleLiveIndicator { get; set; }
        public bool Selected { get; set; }

        public void Initialize() { }
        public void Connect() { }
        public void Close() { }
    }

    public class ClientControl
    {
        public static ClientControl Instance { get; } = new ClientControl();

        public FQID GeneratePlaybackController() => new FQID(Guid.NewGuid(), Guid.Empty);

        public ImageViewerControl GenerateImageViewerControl() => new ImageViewerControl();
    }
}

namespace VideoOS.Platform.Data
{
    public enum GoToMethod { Forward, Backward }

    public class JPEGData
    {
        public DateTime DateTime { get; set; }
    }

    /// <summary>The recorded images of a camera: none exist here, every read gives null.</summary>
    public class JPEGVideoSource
    {
        public JPEGVideoSource(Item item) { }

        public void Init() { }
        public void GoTo(DateTime time, string method) { }
        public object Get(DateTime time) => null;
        public object GetNext() => null;
        public void Close() { }
    }
}
