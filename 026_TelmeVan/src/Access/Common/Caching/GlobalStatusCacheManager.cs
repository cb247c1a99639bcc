/*
 * Keeps status entries in two static in-memory dictionaries, one general and one for doors, and
 * derives a single rolled-up status for a group from the cached statuses of its children. Callers
 * fill the caches through Add and AddDoorCache and the matching Update, Delete and Read methods.
 * The rollup methods only read the caches, so a group reflects whatever was last stored for each
 * child. Door group and indicator icon rollups look children up in the door dictionary, while
 * control point and monitor point group rollups use the general one. GlobalStatusObject is the
 * stored and returned value: two status strings plus a list of per-point entries filled by the
 * indicator icon rollup.
 */
namespace TelmeVan.Access.Common.Caching
{
    using TelmeVan.Access.Caching;
    using TelmeVan.Premisys;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Linq;

    public static class GlobalStatusCacheManager
    {
        #region Global Cache Objects
        /// <summary>
        /// General entries. Key equality is decided by GlobalStatusCacheKeyComparer, not by key
        /// reference, so a freshly built key finds an entry stored under an equal key.
        /// </summary>
        private static Dictionary<GlobalStatusCacheKey, GlobalStatusObject> _dictCache =
            new Dictionary<GlobalStatusCacheKey, GlobalStatusObject>(new GlobalStatusCacheKey.GlobalStatusCacheKeyComparer());

        /// <summary>
        /// Door entries, filled only through AddDoorCache or UpdateDoorCache. An entry stored with
        /// Add lands in the other dictionary and is never seen by the door rollups.
        /// </summary>
        private static Dictionary<GlobalStatusCacheKey, GlobalStatusObject> _dictCacheDoor =
            new Dictionary<GlobalStatusCacheKey, GlobalStatusObject>(new GlobalStatusCacheKey.GlobalStatusCacheKeyComparer());
        #endregion

        #region Rolled up Statuses
        /// <summary>
        /// Rolls the door statuses of a door group's children into one status, in the priority
        /// Forced_Open, Held_Open, Open, Unlocked, Locked, Locked_Out. For example, one child
        /// Locked and another Held_Open gives Held_Open. StatusTwo of the result is always empty.
        /// </summary>
        public static GlobalStatusObject GetRolledUpStatusDoorGroupStatus(GlobalStatusCacheKey key)
        {
            var statusOne = string.Empty;
            var statusTwo = string.Empty;
            var unlockedStatuses = false;
            var lockedStatuses = false;
            var lockedOutStatuses = false;
            var forcedOpenStatuses = false;
            var heldOpenStatuses = false;
            var openStatuses = false;
            var hasDoorStatuses = false;

            // A key from any other namespace skips the loop, leaves hasDoorStatuses false and so
            // yields Unknown.
            if (key.NameSpaceID == NameSpaceIdEnum.DoorGroup)
            {
                var globalGroup = GlobalGroup.Read(key.NodeID, GlobalGroupType.Door);

                foreach (var child in globalGroup.Children)
                {
                    // Each child is looked up in the door dictionary under NameSpaceID 70 and its
                    // own Node_ID; children with no door entry are ignored.
                    var doorKey = new GlobalStatusCacheKey { NameSpaceID = 70, NodeID = child.Node_ID };
                    if (_dictCacheDoor.ContainsKey(doorKey))
                    {
                        hasDoorStatuses = true;
                        statusOne = _dictCacheDoor[doorKey].StatusOne;

                        // Forced_Open has the top priority, so the loop stops at the first one,
                        // because later children cannot change the result.
                        if (statusOne == TelmeVanResources.Forced_Open)
                        {
                            forcedOpenStatuses = true;
                            break;
                        }

                        if (statusOne == TelmeVanResources.Held_Open)
                        {
                            heldOpenStatuses = true;
                        }

                        if (statusOne == TelmeVanResources.Open)
                        {
                            openStatuses = true;
                        }

                        if (statusOne == TelmeVanResources.Unlocked)
                        {
                            unlockedStatuses = true;
                        }

                        if (statusOne == TelmeVanResources.Locked)
                        {
                            lockedStatuses = true;
                        }

                        if (statusOne == TelmeVanResources.Locked_Out)
                        {
                            lockedOutStatuses = true;
                        }
                    }
                }
            }

            // The checks below run in priority order and the first flag found set wins.
            if (hasDoorStatuses)
            {
                if (forcedOpenStatuses)
                {
                    return new GlobalStatusObject(TelmeVanResources.Forced_Open, string.Empty);
                }

                if (heldOpenStatuses)
                {
                    return new GlobalStatusObject(TelmeVanResources.Held_Open, string.Empty);
                }

                if (openStatuses)
                {
                    return new GlobalStatusObject(TelmeVanResources.Open, string.Empty);
                }

                if (unlockedStatuses)
                {
                    return new GlobalStatusObject(TelmeVanResources.Unlocked, string.Empty);
                }

                if (lockedStatuses)
                {
                    return new GlobalStatusObject(TelmeVanResources.Locked, string.Empty);
                }

                if (lockedOutStatuses)
                {
                    return new GlobalStatusObject(TelmeVanResources.Locked_Out, string.Empty);
                }

                // Reached when at least one child is cached but none of its StatusOne values
                // equals one of the six statuses above.
                return new GlobalStatusObject(TelmeVanResources.Unknown, string.Empty);
            }
            else
            {
                // No child of the group has a door entry, or the key was not a door group.
                return new GlobalStatusObject(TelmeVanResources.Unknown, string.Empty);
            }
        }

        /// <summary>
        /// Builds per-door entries for an indicator icon from the door statuses of its linked
        /// readers, while its own two statuses come from the general cache through Read.
        /// </summary>
        [Localizable(false)]
        public static GlobalStatusObject GetRolledUpStatusIndicatorIconStatus(GlobalStatusCacheKey key, Dictionary<short, AccessControlReader> linkedACRs,
            Dictionary<short, MonitorPoint> linkedMPs, Dictionary<short, Node> linkedRacks, Dictionary<short, short> linkdedRackMPCount)
        {
            var statusOne = string.Empty;
            var statusTwo = string.Empty;
            var statusList = new List<KeyValuePair<string, string>>();

            // A cache miss here gives a new Unknown/Unknown object, not an exception.
            var statusObject = Read(key);

            // Each reader whose node has a door entry adds at most one pair, keyed "DoorPoint:"
            // plus its ACR_ID; for example, ACR_ID 5 gives "DoorPoint:5". Readers without an entry
            // add nothing.
            foreach (var linkedAcr in linkedACRs)
            {
                var doorKey = new GlobalStatusCacheKey { NameSpaceID = 70, NodeID = linkedAcr.Value.Node.Node_ID };
                if (_dictCacheDoor.ContainsKey(doorKey))
                {
                    statusOne = _dictCacheDoor[doorKey].StatusOne;
                    statusTwo = _dictCacheDoor[doorKey].StatusTwo;

                    // The tests use substring matches and run in a fixed order, and each ends with
                    // continue, so only the first match counts. For example, StatusOne containing
                    // "Offline" with StatusTwo containing "Masked" gives Alarm, because the
                    // offline test comes first.
                    if (statusOne.Contains("Offline"))
                    {
                        statusList.Add(new KeyValuePair<string, string>("DoorPoint:" + linkedAcr.Value.ACR_ID.ToString(), "Alarm"));
                        continue;
                    }

                    if (statusOne.Contains("Fault Condition"))
                    {
                        statusList.Add(new KeyValuePair<string, string>("DoorPoint:" + linkedAcr.Value.ACR_ID.ToString(), "Alarm"));
                        continue;
                    }

                    // Masked is tested before forced and held open, so a masked door counts as
                    // Secure even when StatusOne reports it forced open.
                    if (statusTwo.Contains("Masked"))
                    {
                        statusList.Add(new KeyValuePair<string, string>("DoorPoint:" + linkedAcr.Value.ACR_ID.ToString(), "Secure"));
                        continue;
                    }

                    if (statusOne.Contains(TelmeVanResources.Forced_Open) || statusOne.Contains(TelmeVanResources.Held_Open))
                    {
                        statusList.Add(new KeyValuePair<string, string>("DoorPoint:" + linkedAcr.Value.ACR_ID.ToString(), "Alarm"));
                        continue;
                    }

                    // Unlocked with a secure StatusTwo is settled as Secure here, ahead of the
                    // Open/Disabled test that would otherwise mark it Alarm.
                    if (statusOne.Contains("Unlocked") && statusTwo.Contains("Secure"))
                    {
                        statusList.Add(new KeyValuePair<string, string>("DoorPoint:" + linkedAcr.Value.ACR_ID.ToString(), "Secure"));
                        continue;
                    }

                    if (statusOne.Contains(TelmeVanResources.Open) || statusOne.Contains("Disabled"))
                    {
                        statusList.Add(new KeyValuePair<string, string>("DoorPoint:" + linkedAcr.Value.ACR_ID.ToString(), "Alarm"));
                        continue;
                    }

                    // A door whose statuses pass none of these tests adds no entry to the list.
                    if (statusOne.Contains("Locked Out") || statusOne.Contains("Locked") || statusTwo.Contains("Secure"))
                    {
                        statusList.Add(new KeyValuePair<string, string>("DoorPoint:" + linkedAcr.Value.ACR_ID.ToString(), "Secure"));
                        continue;
                    }
                }
            }

            // These entries go to a new object that carries the statuses Read returns, so the
            // stored instance is not changed. A key that is not cached gives Unknown/Unknown.
            return new GlobalStatusObject(statusObject.StatusOne, statusObject.StatusTwo, statusList);
        }

        /// <summary>
        /// Rolls the statuses of a control point group's children into one, in the priority Active,
        /// Inactive, Disconnected, Offline. For example, one child Offline and one Inactive gives
        /// Inactive.
        /// </summary>
        public static GlobalStatusObject GetRolledUpControlPointGroupStatus(GlobalStatusCacheKey key)
        {
            // A key from another namespace or a group with no children returns Unknown without
            // reading the cache.
            if (key.NameSpaceID != NameSpaceIdEnum.ControlPointGlobal)
            {
                return new GlobalStatusObject(TelmeVanResources.Unknown, string.Empty);
            }

            var globalGroup = GlobalGroup.Read(key.NodeID, GlobalGroupType.ControlPoint);
            if (!globalGroup.Children.Any())
            {
                return new GlobalStatusObject(TelmeVanResources.Unknown, string.Empty);
            }

            var activeStatuses = false;
            var inactiveStatuses = false;
            var disconnectedStatuses = false;
            var offlineStatuses = false;

            foreach (var child in globalGroup.Children)
            {
                // Children are looked up in the general dictionary under NameSpaceID 29 and their
                // own Node_ID. Uncached children and unrecognized statuses set no flag.
                var childKey = new GlobalStatusCacheKey { NameSpaceID = 29, NodeID = child.Node_ID };
                if (_dictCache.ContainsKey(childKey))
                {
                    if (_dictCache[childKey].StatusOne == TelmeVanResources.Active)
                    {
                        activeStatuses = true;
                    }
                    else if (_dictCache[childKey].StatusOne == TelmeVanResources.Inactive)
                    {
                        inactiveStatuses = true;
                    }
                    else if (_dictCache[childKey].StatusOne == TelmeVanResources.Disconnected)
                    {
                        disconnectedStatuses = true;
                    }
                    else if (_dictCache[childKey].StatusOne == TelmeVanResources.Offline)
                    {
                        offlineStatuses = true;
                    }
                }
            }

            // If children exist but none sets a flag, the result falls through to Unknown at the
            // end.
            if (activeStatuses)
            {
                return new GlobalStatusObject(TelmeVanResources.Active, string.Empty);      
            }

            if (inactiveStatuses)
            {
                return new GlobalStatusObject(TelmeVanResources.Inactive, string.Empty);
            }

            if (disconnectedStatuses)
            {
                return new GlobalStatusObject(TelmeVanResources.Disconnected, string.Empty);
            }

            if (offlineStatuses)
            {
                return new GlobalStatusObject(TelmeVanResources.Offline, string.Empty);
            }

            return new GlobalStatusObject(TelmeVanResources.Unknown, string.Empty);
        }

        /// <summary>
        /// Same pattern as the control point rollup, for monitor point groups, in the priority
        /// Alarm, Fault_Condition, Secure. For example, one child Secure and one in Fault_Condition
        /// gives Fault_Condition.
        /// </summary>
        public static GlobalStatusObject GetRolledUpMonitorPointGroupStatus(GlobalStatusCacheKey key)
        {
            if (key.NameSpaceID != NameSpaceIdEnum.MonitorPointGlobal)
            {
                return new GlobalStatusObject(TelmeVanResources.Unknown, string.Empty);
            }

            var globalGroup = GlobalGroup.Read(key.NodeID, GlobalGroupType.MonitorPoint);
            if (!globalGroup.Children.Any())
            {
                return new GlobalStatusObject(TelmeVanResources.Unknown, string.Empty);
            }

            var alarmStatuses = false;
            var faultStatuses = false;
            var secureStatuses = false;

            foreach (var child in globalGroup.Children)
            {
                // Children are looked up in the general dictionary under NameSpaceID 27 and their
                // own Node_ID.
                var childKey = new GlobalStatusCacheKey { NameSpaceID = 27, NodeID = child.Node_ID };
                if (_dictCache.ContainsKey(childKey))
                {
                    if (_dictCache[childKey].StatusOne == TelmeVanResources.Alarm)
                    {
                        alarmStatuses = true;
                    }
                    else if (_dictCache[childKey].StatusOne == TelmeVanResources.Fault_Condition)
                    {
                        faultStatuses = true;
                    }
                    else if (_dictCache[childKey].StatusOne == TelmeVanResources.Secure)
                    {
                        secureStatuses = true;
                    }
                }
            }

            // Any Alarm child outranks faults and secure children; with no recognized status the
            // result is Unknown.
            if(alarmStatuses)
            {
                return new GlobalStatusObject(TelmeVanResources.Alarm, string.Empty);      
            }

            if(faultStatuses)
            {
                return new GlobalStatusObject(TelmeVanResources.Fault_Condition, string.Empty);
            }

            if(secureStatuses)
            {
                return new GlobalStatusObject(TelmeVanResources.Secure, string.Empty);
            }

            return new GlobalStatusObject(TelmeVanResources.Unknown, string.Empty);
        }
        #endregion

        #region General Global Cache Methods
        /// <summary>
        /// Acts as an upsert: a new key is inserted and an existing one is replaced through Update,
        /// so Add never throws on a duplicate key.
        /// </summary>
        public static void Add(GlobalStatusCacheKey key, GlobalStatusObject statusObject)
        {
            if (!_dictCache.ContainsKey(key))
            {
                _dictCache.Add(key, statusObject);
            }
            else
            {
                Update(key, statusObject);
            } 
        }

        /// <summary>
        /// Replaces only an existing entry; a key not yet cached is silently ignored, so new
        /// entries must go through Add.
        /// </summary>
        public static void Update(GlobalStatusCacheKey key, GlobalStatusObject statusObject)
        {
            if (_dictCache.ContainsKey(key))
            {
                _dictCache[key] = statusObject;
            }
        }

        /// <summary>
        /// Deleting a key that is not cached does nothing.
        /// </summary>
        public static void Delete(GlobalStatusCacheKey key)
        {
            if (_dictCache.ContainsKey(key))
            {
                _dictCache.Remove(key);
            }
        }

        /// <summary>
        /// Returns the stored instance itself, so changing its properties changes the cached entry.
        /// </summary>
        public static GlobalStatusObject Read(GlobalStatusCacheKey key)
        {
            if (_dictCache.ContainsKey(key))
            {
                return _dictCache[key];
            }

            // A miss returns a new Unknown/Unknown object that is not added to the cache.
            return new GlobalStatusObject(TelmeVanResources.Unknown, TelmeVanResources.Unknown);
        }
        #endregion

        #region Door Cache methods
        /// <summary>
        /// Upsert into the door dictionary, with the same duplicate handling as Add.
        /// </summary>
        public static void AddDoorCache(GlobalStatusCacheKey key, GlobalStatusObject statusObject)
        {
            if (!_dictCacheDoor.ContainsKey(key))
            {
                _dictCacheDoor.Add(key, statusObject);
            }
            else
            {
                UpdateDoorCache(key, statusObject);
            }
        }

        public static void UpdateDoorCache(GlobalStatusCacheKey key, GlobalStatusObject statusObject)
        {
            if (_dictCacheDoor.ContainsKey(key))
            {
                _dictCacheDoor[key] = statusObject;
            }
        }

        public static void DeleteDoorCache(GlobalStatusCacheKey key)
        {
            if (_dictCacheDoor.ContainsKey(key))
            {
                _dictCacheDoor.Remove(key);
            }
        }

        /// <summary>
        /// As with Read, a hit returns the stored instance and a miss returns an uncached
        /// Unknown/Unknown object.
        /// </summary>
        public static GlobalStatusObject ReadDoorCache(GlobalStatusCacheKey key)
        {
            if (_dictCacheDoor.ContainsKey(key))
            {
                return _dictCacheDoor[key];
            }

            return new GlobalStatusObject(TelmeVanResources.Unknown, TelmeVanResources.Unknown);
        }
        #endregion
    }

    /// <summary>
    /// Value held in both caches and returned by every rollup; its properties are settable, so a
    /// shared instance can be changed in place.
    /// </summary>
    public class GlobalStatusObject
    {
        // Object Status
        public string StatusOne { get; set; }

        public string StatusTwo { get; set; }

        public List<KeyValuePair<string, string>> StatusList { get; set; }

        public GlobalStatusObject(string statusOne, string statusTwo)
        {
            this.StatusOne = statusOne;
            this.StatusTwo = statusTwo;
            // With this constructor StatusList starts as an empty list rather than null.
            this.StatusList = new List<KeyValuePair<string, string>>();
        }

        // For rolled up Indicator Icons
        public GlobalStatusObject(string statusOne, string statusTwo, List<KeyValuePair<string, string>> statusList)
        {
            this.StatusOne = statusOne;
            this.StatusTwo = statusTwo;
            // Keeps the given list reference as it is, so the caller's list and this object share
            // entries.
            this.StatusList = statusList;
        }       
    }

}
