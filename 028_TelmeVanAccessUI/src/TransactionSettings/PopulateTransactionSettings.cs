/*
 * Reads filter entries from the PremiSys database into caller-supplied maps: source types,
 * transaction types, and nodes chosen by namespace or by UI id. User choices live in one static
 * string-keyed dictionary shared by every instance. That dictionary is read lazily from a per-user
 * binary file under application data and written back whole only by SaveCurrentStateToDB. List
 * selections are kept as id-to-bool maps and laid over fresh database entries on load. The static
 * removal methods prune the store and write the file at once when something was actually removed.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Runtime.Serialization.Formatters.Binary;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Fills the filter lists of the transaction views from the PremiSys database and keeps the
    /// user's choices: they are held per key for the session (so a view and its properties
    /// dialog see the same values) and written to the user's file by SaveCurrentStateToDB.
    /// </summary>
    public class PopulateTransactionSettings : IPopulateTransactionSettings
    {
        /// <summary>
        /// ENGAGE sites and gateways are matched by a node's UI_ID equal to this full type name.
        /// Sites, channels and controllers are matched by namespace id instead.
        /// </summary>
        private static readonly string NdeSiteUiId = typeof(NdeSite).FullName;
        private static readonly string GatewayUiId = typeof(Gateway).FullName;
        /// <summary>
        /// Guards _members and the file. A thread already holding it (as Load, Save and the removal
        /// methods do) can take it again inside Members, because C# locks are re-entrant.
        /// </summary>
        private static readonly object _lock = new object();
        private static Dictionary<string, object> _members;

        private static string StorePath
        {
            get
            {
                // The file name depends on whether AppContext is initialized when the path is
                // read, so it can differ before and after sign-in.
                string user = AppContext.One.IsInitialized ? AppContext.One.Settings.Username : Environment.UserName;
                return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                    "TelmeVan", "TransactionSettings." + user + ".bin");
            }
        }

        private static Dictionary<string, object> Members
        {
            get
            {
                lock (_lock)
                {
                    // Loaded once per process: a missing file leaves an empty dictionary, and
                    // later changes to the file are not reread.
                    if (_members == null)
                    {
                        // Set before deserializing, so if Deserialize throws, _members stays this
                        // empty dictionary and the file is not read again.
                        _members = new Dictionary<string, object>();
                        if (File.Exists(StorePath))
                        {
                            using (FileStream stream = File.OpenRead(StorePath))
                            {
                                _members = (Dictionary<string, object>)new BinaryFormatter().Deserialize(stream);
                            }
                        }
                    }
                    return _members;
                }
            }
        }

        /// <summary>
        /// Every list gets all rows of its table, selected as the table's monitor default says
        /// (entries without a default are selected); the filtered and the unfiltered list of a
        /// kind hold the same entries.
        /// </summary>
        public void PopulateSettingsArrays(
            Dictionary<int, SettingObject> mapSourceTypeIdToSettings,
            Dictionary<int, SettingObject> mapTransactionTypeIdToSettings,
            Dictionary<int, SettingObject> mapNdeSiteIdToSettingsFiltered,
            Dictionary<int, SettingObject> mapSiteIdToSettingsFiltered,
            Dictionary<int, SettingObject> mapChannelIdToSettingsFiltered,
            Dictionary<int, SettingObject> mapControllerIdToSettingsFiltered,
            Dictionary<int, SettingObject> mapSiteIdToSettingsUnfiltered,
            Dictionary<int, SettingObject> mapNdeSiteIdToSettingsUnfiltered,
            Dictionary<int, SettingObject> mapChannelIdToSettingsUnfiltered,
            Dictionary<int, SettingObject> mapControllerIdToSettingsUnfiltered,
            Dictionary<int, SettingObject> mapGatewayIdToSettingsFiltered,
            Dictionary<int, SettingObject> mapGatewayIdToSettingsUnfiltered)
        {
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                foreach (TransactionSourceType source in db.TransactionSourceTypes.ToList())
                {
                    // Description falls back to Name when null. Source types take MonitorDefault
                    // as it is, while a null default on a transaction type counts as selected. The
                    // indexer replaces any entry already present.
                    mapSourceTypeIdToSettings[source.SourceType_ID] = new SettingObject(source.SourceType_ID, source.Description ?? source.Name, source.MonitorDefault);
                }
                foreach (TransactionType type in db.TransactionTypes.ToList())
                {
                    mapTransactionTypeIdToSettings[type.TransactionType_ID] = new SettingObject(type.TransactionType_ID, type.Description ?? type.Name, type.MonitorDefault ?? true);
                }

                // FillFromNodes uses Add, so these maps must not already hold a fetched node id,
                // or the call throws.
                FillFromNodes(db, n => n.NameSpace_ID == NameSpace.TelmeVan_AccessUI_Site, mapSiteIdToSettingsFiltered, mapSiteIdToSettingsUnfiltered);
                FillFromNodes(db, n => n.NameSpace_ID == NameSpace.TelmeVan_AccessUI_Channel, mapChannelIdToSettingsFiltered, mapChannelIdToSettingsUnfiltered);
                FillFromNodes(db, n => n.NameSpace_ID == NameSpace.TelmeVan_AccessUI_SCP, mapControllerIdToSettingsFiltered, mapControllerIdToSettingsUnfiltered);
                FillFromNodes(db, n => n.UI_ID == NdeSiteUiId, mapNdeSiteIdToSettingsFiltered, mapNdeSiteIdToSettingsUnfiltered);
                FillFromNodes(db, n => n.UI_ID == GatewayUiId, mapGatewayIdToSettingsFiltered, mapGatewayIdToSettingsUnfiltered);
            }
        }

        /// <summary>
        /// The filter is an expression so it runs inside the database query. Either map may be null
        /// and is then skipped, and every node entry starts selected.
        /// </summary>
        private static void FillFromNodes(PremisysDataContext db, Expression<Func<Node, bool>> isOfKind, Dictionary<int, SettingObject> filtered, Dictionary<int, SettingObject> unfiltered)
        {
            foreach (Node node in db.Nodes.Where(isOfKind).ToList())
            {
                // Each map gets its own SettingObject, so changing a selection in one leaves the
                // other as it was.
                filtered?.Add(node.Node_ID, new SettingObject(node.Node_ID, node.Name, true));
                unfiltered?.Add(node.Node_ID, new SettingObject(node.Node_ID, node.Name, true));
            }
        }

        private static T Load<T>(object key, T defaultValue)
        {
            lock (_lock)
            {
                // A null key throws at ToString. A missing key or a value of another type gives
                // defaultValue; for example, a bool saved under a key and read with LoadMemberInt
                // returns the default.
                return Members.TryGetValue(key.ToString(), out object value) && value is T typed ? typed : defaultValue;
            }
        }

        private static void Save(object key, object value)
        {
            lock (_lock)
            {
                // Overwrites any value whose key has the same text, even if the key objects
                // differ.
                Members[key.ToString()] = value;
            }
        }

        public bool LoadMemberBool(object key, bool defaultValue)
        {
            return Load(key, defaultValue);
        }

        public int LoadMemberInt(object key, int defaultValue)
        {
            return Load(key, defaultValue);
        }

        /// <summary>
        /// The populated entries, each selected as the user saved it under this key; entries the
        /// user never saw keep their default.
        /// </summary>
        public Dictionary<int, SettingObject> LoadMemberSettings(object key, Dictionary<int, SettingObject> mapIdToSettingsPopulated)
        {
            // Null here means nothing was saved, so every entry keeps its populated setting.
            Dictionary<int, bool> saved = Load<Dictionary<int, bool>>(key, null);
            var result = new Dictionary<int, SettingObject>();
            // The result follows the populated ids. Populated {1:true, 2:true} with saved
            // {1:false, 3:true} gives {1:false, 2:true}: id 3 is dropped and id 2 keeps its
            // default.
            foreach (SettingObject populated in mapIdToSettingsPopulated.Values)
            {
                // Copied so that edits to the result leave the populated map untouched.
                var entry = new SettingObject(populated);
                if (saved != null && saved.TryGetValue(entry.ID, out bool setting))
                {
                    entry.Setting = setting;
                }
                result.Add(entry.ID, entry);
            }
            return result;
        }

        public void SaveMemberBool(object key, bool value)
        {
            Save(key, value);
        }

        public void SaveMemberInt(object key, int value)
        {
            Save(key, value);
        }

        public void SaveMemberSettings(object key, Dictionary<int, SettingObject> mapIdToSettings)
        {
            // Only ids and selections are stored, and names come back from the next populate.
            // ToDictionary throws if two entries carry the same ID.
            Save(key, mapIdToSettings.Values.ToDictionary(s => s.ID, s => s.Setting));
        }

        /// <summary>
        /// Removes a deleted object's id from the choices saved under the key and writes the store.
        /// </summary>
        public static void RemoveSavedItem(string key, int id)
        {
            lock (_lock)
            {
                // The file is written only when the key holds a selection map that actually
                // contained the id.
                if (Members.TryGetValue(key, out object value) && value is Dictionary<int, bool> saved && saved.Remove(id))
                {
                    // A throwaway instance works because the store and lock are static; the lock
                    // held here is simply re-entered.
                    new PopulateTransactionSettings().SaveCurrentStateToDB();
                }
            }
        }

        /// <summary>
        /// Removes every saved key that contains the fragment and writes the store.
        /// </summary>
        public static void RemoveSavedKeys(string fragment)
        {
            lock (_lock)
            {
                // Keys are copied to a list before removal, because removing during enumeration of
                // the live key collection would throw. Contains is ordinal and case-sensitive, so
                // fragment "12" matches "a12" and "a123".
                List<string> keys = Members.Keys.Where(k => k.Contains(fragment)).ToList();
                keys.ForEach(k => Members.Remove(k));
                if (keys.Count > 0)
                {
                    new PopulateTransactionSettings().SaveCurrentStateToDB();
                }
            }
        }

        public void SaveCurrentStateToDB()
        {
            lock (_lock)
            {
                // Creates the folder if needed. File.Create truncates, so the whole store replaces
                // the old file on every write.
                Directory.CreateDirectory(Path.GetDirectoryName(StorePath));
                using (FileStream stream = File.Create(StorePath))
                {
                    new BinaryFormatter().Serialize(stream, Members);
                }
            }
        }
    }
}
