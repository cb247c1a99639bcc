// Stand-in for the Security Center directory (the server the SDK connects to): a plain, in-memory
// stand-in. A test or try puts in the accounts, entities and door activities; connected engines
// are told of each change as the real directory tells its clients.
using System;
using System.Collections.Generic;
using System.Linq;
using Genetec.Sdk.Entities;
using Genetec.Sdk.Events;

namespace Genetec.Sdk
{
    /// <summary>One door activity as the directory records it (UTC).</summary>
    public class DoorActivity
    {
        public DateTime Timestamp { get; set; }
        public EventType EventType { get; set; }
        public Guid Door { get; set; }
        public Guid AccessPoint { get; set; }
        public Guid Credential { get; set; }
        public Guid Cardholder { get; set; }
        public Guid Unit { get; set; }
        public Guid Device { get; set; }
    }

    public static class SecurityCenter
    {
        private static readonly object s_lock = new object();
        private static readonly Dictionary<string, string> s_accounts = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private static readonly Dictionary<Guid, Entity> s_entities = new Dictionary<Guid, Entity>();
        private static readonly List<Engine> s_engines = new List<Engine>();
        private static readonly List<DoorActivity> s_activities = new List<DoorActivity>();

        static SecurityCenter() { Clear(); }

        /// <summary>The server name the directory answers to (empty: any).</summary>
        public static string ServerName { get; set; } = "";

        /// <summary>Empties the directory: no accounts, no entities but the system configuration, no activities.</summary>
        public static void Clear()
        {
            lock (s_lock)
            {
                s_accounts.Clear();
                s_entities.Clear();
                s_activities.Clear();
                var config = new SystemConfiguration();
                s_entities[config.Guid] = config;
            }
        }

        public static void AddAccount(string username, string password)
        {
            lock (s_lock) s_accounts[username] = password;
        }

        public static SystemConfiguration SystemConfiguration => (SystemConfiguration)Find(Entities.SystemConfiguration.SystemConfigurationGuid);

        internal static IEnumerable<Entity> All
        {
            get { lock (s_lock) return s_entities.Values.ToList(); }
        }

        public static IList<DoorActivity> DoorActivities
        {
            get { lock (s_lock) return s_activities.ToList(); }
        }

        public static Entity Find(Guid guid)
        {
            lock (s_lock) return s_entities.TryGetValue(guid, out Entity e) ? e : null;
        }

        /// <summary>Adds (or replaces) an entity; connected engines get EntitiesAdded.</summary>
        public static T Add<T>(T entity) where T : Entity
        {
            bool known;
            lock (s_lock)
            {
                known = s_entities.ContainsKey(entity.Guid);
                s_entities[entity.Guid] = entity;
            }
            Notify(known ? 0 : 1, entity);
            return entity;
        }

        /// <summary>Tells connected engines that an entity changed (EntitiesInvalidated).</summary>
        public static void Invalidate(Entity entity) => Notify(0, entity);

        /// <summary>Removes an entity; connected engines get EntitiesRemoved.</summary>
        public static void Remove(Guid guid)
        {
            Entity e;
            lock (s_lock)
            {
                if (!s_entities.TryGetValue(guid, out e)) return;
                s_entities.Remove(guid);
            }
            Notify(-1, e);
        }

        public static void AddDoorActivity(DoorActivity activity)
        {
            lock (s_lock) s_activities.Add(activity);
        }

        /// <summary>Sends an event to every connected engine.</summary>
        public static void RaiseEvent(Event ev)
        {
            foreach (Engine engine in Engines) engine.OnEvent(ev);
        }

        internal static ConnectionFailure CheckLogOn(string server, string username, string password)
        {
            if (string.IsNullOrEmpty(server) || (ServerName != "" && !string.Equals(server, ServerName, StringComparison.OrdinalIgnoreCase)))
                return ConnectionFailure.ServerUnreachable;
            lock (s_lock)
                return s_accounts.TryGetValue(username ?? "", out string pwd) && pwd == password ? ConnectionFailure.None : ConnectionFailure.InvalidCredential;
        }

        internal static void Attach(Engine engine) { lock (s_lock) if (!s_engines.Contains(engine)) s_engines.Add(engine); }
        internal static void Detach(Engine engine) { lock (s_lock) s_engines.Remove(engine); }

        private static List<Engine> Engines
        {
            get { lock (s_lock) return s_engines.ToList(); }
        }

        private static void Notify(int change, Entity e)
        {
            var info = new List<EntityUpdateInfo> { new EntityUpdateInfo(e.Guid, e.EntityType) };
            foreach (Engine engine in Engines) engine.OnEntities(change > 0, change < 0, info);
        }
    }
}
