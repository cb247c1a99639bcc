/*
 * Builds the access-control UI objects behind tree link nodes and enforces per-collection item
 * limits. A single shared instance opens the system database, reads the configured system level
 * specification, and fills static maximum counts that the static Get*Maximums methods hand out by
 * tree type and node UiId. Collections and objects are created by reflection from a node's UiId
 * and cached on the node's AccessCollectionLink or AccessObjectLink, so later calls reuse them.
 * ExamineLinkNode and the Refresh* methods compare database timestamps with the cached node and
 * re-read when needed. The helpers at the end walk a node's children or subtree to find typed
 * collections, objects and controllers.
 */
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Collections;
using TelmeVan.AccessUI.Collections.Global;
using TelmeVan.Common;
using TelmeVan.PluginManager;
using TelmeVan.Premisys;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace TelmeVan.AccessUI
{
    public class LinkNodeManager
    {
        /// <summary>
        /// Database context opened once in the constructor and shared by ExamineLinkNode and both
        /// Refresh* methods; it is the only instance state, everything else is static.
        /// </summary>
        public PremisysDataContext DataContext { get; private set; }

        /// <summary>
        /// The shared instance, taken from the nested holder class's static field. Building it runs
        /// the constructor, which is what fills every static maximum below, so those stay 0 until
        /// this field has been initialised.
        /// </summary>
        public static readonly LinkNodeManager Instance = LinkNodeManager.Embedded.Instance;

        /// <summary>
        /// Hardware limits, filled by LoadHardwareCollectionMaximums from the selected
        /// specification rows; a name missing from the rows leaves the limit at 0.
        /// </summary>
        public static int MaxSites { get; private set; }
        public static int MaxChannels { get; private set; }
        public static int MaxControllers { get; private set; }
        public static int MaxIoBoards { get; private set; }
        public static int MaxMonitorPoints { get; private set; }
        public static int MaxControlPoints { get; private set; }
        public static int MaxMonitorPointGroups { get; private set; }
        public static int MaxDoorElevators { get; private set; }
        public static int MaxScpActions { get; private set; }
        public static int MaxScpActionGroups { get; private set; }
        public static int MaxScpProcedures { get; private set; }
        public static int MaxScpTriggers { get; private set; }

        /// <summary>
        /// Global setup limits. Several share one specification row: the four global point, door
        /// and elevator limits all read "GlobalGroups", and the trigger, procedure and action
        /// limits read the same rows as their SCP counterparts.
        /// </summary>
        public static int MaxGlobalAccessGroups { get; private set; }
        public static int MaxGlobalControlPoints { get; private set; }
        public static int MaxGlobalMonitorPoints { get; private set; }
        public static int MaxGlobalDoors { get; private set; }
        public static int MaxGlobalElevators { get; private set; }
        public static int MaxTriggers { get; private set; }
        public static int MaxProcedures { get; private set; }
        public static int MaxActionGroups { get; private set; }
        public static int MaxActions { get; private set; }

        /// <summary>
        /// Access setting limits; some are fixed at 32767 and the rest come from specification
        /// rows.
        /// </summary>
        public static int MaxAccessAreas { get; private set; }
        public static int MaxAlarmAckInstructions { get; private set; }
        public static int MaxAlarmAckPriorities { get; private set; }
        public static int MaxAlarmAckResponses { get; private set; }
        public static int MaxAlarmAckTriggers { get; private set; }
        public static int MaxCardDatabases { get; private set; }
        public static int MaxCardFormats { get; private set; }
        public static int MaxDaylightSavingTimes { get; private set; }
        public static int MaxHolidays { get; private set; }
        public static int MaxMaps { get; private set; }
        public static int MaxIcons { get; private set; }
        public static int MaxPhotoRecallConfigurations { get; private set; }
        public static int MaxTimeZones { get; private set; }
        public static int MaxUserLevels { get; private set; }

        /// <summary>
        /// MaxShort is the fixed 32767 used for any LockWorks node other than the NDE lock
        /// collection.
        /// </summary>
        public static int MaxShort { get; private set; }
        public static int MaxNdeLocks { get; private set; }

        public LinkNodeManager()
        {
            // The connection string comes from the application settings; the rest of the
            // constructor queries through this context.
            DataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr);
            
            // The "SLSConfig" config value picks which system level specification set to use.
            // FirstOrDefault yields null when the row is absent, which keeps the default id below.
            string slsConfigString = (from configValues in DataContext.ConfigValues
                                      where configValues.item_name == "SLSConfig"
                                      select configValues.item_value).FirstOrDefault();

            short slsConfigId = 0; //0 set by default

            if (!string.IsNullOrEmpty(slsConfigString))
            {
                // Convert.ToInt16 throws FormatException for non-numeric text and
                // OverflowException outside -32768..32767, so a bad config value stops
                // construction of the shared instance.
                slsConfigId = Convert.ToInt16(slsConfigString);
            }

            // All specification rows for the chosen id are loaded into memory once, so the four
            // loaders below filter a list rather than query the database again.
            var slsCollection = DataContext.SystemLevelSpecifications.Where(sls => sls.SLS_ID == slsConfigId).ToList();

            // These loaders write static properties from an instance constructor, so every new
            // LinkNodeManager overwrites the limits for all callers.
            LoadHardwareCollectionMaximums(slsCollection);
            LoadGlobalCollectionMaximums(slsCollection);
            LoadAccessSettingCollectionMaximums(slsCollection);
            LoadOtherCollectionMaximums(slsCollection);
        }

        /// <summary>
        /// Each limit takes the first row whose Name matches exactly, case-sensitive, and 0 when
        /// none matches. Value is nullable, so a matching row with a null Value makes .Value throw
        /// InvalidOperationException.
        /// </summary>
        private static void LoadHardwareCollectionMaximums(List<SystemLevelSpecification> specifications)
        {
            MaxSites = specifications.Where(sls => sls.Name == "SITES").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxChannels = specifications.Where(sls => sls.Name == "Channels").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxControllers = specifications.Where(sls => sls.Name == "SCPS").Select(sls => sls.Value.Value).FirstOrDefault();
            // SIO_PER_SCP feeds MaxIoBoards, which GetHardwareMaximums returns for both SIO
            // collection types.
            MaxIoBoards = specifications.Where(sls => sls.Name == "SIO_PER_SCP").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxMonitorPoints = specifications.Where(sls => sls.Name == "MonitorPoints").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxControlPoints = specifications.Where(sls => sls.Name == "ControlPoints").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxMonitorPointGroups = specifications.Where(sls => sls.Name == "MPG").Select(sls => sls.Value.Value).FirstOrDefault();
            // ACR_PER_SCP is one shared limit that GetHardwareMaximums returns for both doors and
            // elevators.
            MaxDoorElevators = specifications.Where(sls => sls.Name == "ACR_PER_SCP").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxScpActions = specifications.Where(sls => sls.Name == "MercuryActions").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxScpActionGroups = specifications.Where(sls => sls.Name == "SCPActionGroups").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxScpProcedures = specifications.Where(sls => sls.Name == "SCPProcedures").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxScpTriggers = specifications.Where(sls => sls.Name == "MercuryTriggers").Select(sls => sls.Value.Value).FirstOrDefault();
        }

        /// <summary>
        /// Same lookup rule as the hardware loader: first exact name match, 0 if absent, exception
        /// if its Value is null.
        /// </summary>
        private static void LoadGlobalCollectionMaximums(List<SystemLevelSpecification> specifications)
        {
            MaxGlobalAccessGroups = specifications.Where(sls => sls.Name == "AccessGroups").Select(sls => sls.Value.Value).FirstOrDefault();
            // The same "GlobalGroups" row is read four times, so the global control point, monitor
            // point, door and elevator limits always hold one value.
            MaxGlobalControlPoints = specifications.Where(sls => sls.Name == "GlobalGroups").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxGlobalMonitorPoints = specifications.Where(sls => sls.Name == "GlobalGroups").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxGlobalDoors = specifications.Where(sls => sls.Name == "GlobalGroups").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxGlobalElevators = specifications.Where(sls => sls.Name == "GlobalGroups").Select(sls => sls.Value.Value).FirstOrDefault();
            // These four reuse rows already read for MaxScpTriggers, MaxScpProcedures,
            // MaxScpActionGroups and MaxScpActions, so the global and SCP limits always match.
            MaxTriggers = specifications.Where(sls => sls.Name == "MercuryTriggers").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxProcedures = specifications.Where(sls => sls.Name == "SCPProcedures").Select(sls => sls.Value.Value).FirstOrDefault(); 
            MaxActionGroups = specifications.Where(sls => sls.Name == "SCPActionGroups").Select(sls => sls.Value.Value).FirstOrDefault(); 
            MaxActions = specifications.Where(sls => sls.Name == "MercuryActions").Select(sls => sls.Value.Value).FirstOrDefault(); 
        }

        /// <summary>
        /// Seven limits are fixed at 32767, the largest short, and take no value from the
        /// specification; the rest follow the usual first-match, default-0 lookup.
        /// </summary>
        private static void LoadAccessSettingCollectionMaximums(List<SystemLevelSpecification> specifications)
        {
            MaxAccessAreas = 32767;
            MaxCardDatabases = 32767;
            MaxCardFormats = 32767;
            MaxDaylightSavingTimes = 32767;
            MaxHolidays = 32767;
            MaxTimeZones = 32767;
            MaxUserLevels = 32767;
            // From here on the limits come from specification rows, so a set without, for example,
            // a "Maps" row gives 0 maps.
            MaxMaps = specifications.Where(sls => sls.Name == "Maps").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxIcons = specifications.Where(sls => sls.Name == "Icons").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxAlarmAckInstructions = specifications.Where(sls => sls.Name == "AlarmAckInstructions").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxAlarmAckPriorities = specifications.Where(sls => sls.Name == "AlarmAckPriority").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxAlarmAckResponses = specifications.Where(sls => sls.Name == "AlarmAckResponses").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxAlarmAckTriggers = specifications.Where(sls => sls.Name == "AlarmAckTriggers").Select(sls => sls.Value.Value).FirstOrDefault();
            MaxPhotoRecallConfigurations = specifications.Where(sls => sls.Name == "PhotoRecallConfigurations").Select(sls => sls.Value.Value).FirstOrDefault();
        }

        /// <summary>
        /// MaxShort is fixed; only the NDE lock limit depends on the specification.
        /// </summary>
        private static void LoadOtherCollectionMaximums(List<SystemLevelSpecification> specifications)
        {
            MaxShort = 32767;
            MaxNdeLocks = specifications.Where(sls => sls.Name == "MaxNdeLocks").Select(sls => sls.Value.Value).FirstOrDefault();
        }

        /// <summary>
        /// Routes on the node's tree type to the matching lookup. A tree type not listed here
        /// returns 0.
        /// </summary>
        public static int GetMaximums(LinkNode linkNode)
        {
            var maximums = 0;

            if (linkNode.Type == TreeType.Hardware)
            {
                maximums = GetHardwareMaximums(linkNode);
            }
            else if (linkNode.Type == TreeType.GlobalSetup)
            {
                maximums = GetGlobalMaximums(linkNode);
            }
            else if (linkNode.Type == TreeType.AccessSetting)
            {
                maximums = GetAccessSettingMaximums(linkNode);
            }
            else if (linkNode.Type == TreeType.DeviceDrivers)
            {
                maximums = GetDeviceDriverMaximums(linkNode);
            }
            else if (linkNode.Type == TreeType.LockWorks)
            {
                maximums = GetNdeHardwareMaximums(linkNode);
            }

            return maximums;
        }

        /// <summary>
        /// Matches the node's UiId against the full type name of each hardware collection. Any
        /// other UiId returns 0.
        /// </summary>
        public static int GetHardwareMaximums(LinkNode linkNode)
        {
            int maximums = 0;

            if (linkNode.UiId == typeof(SiteCollection).FullName)
            {
                maximums = MaxSites;
            }
            else if (linkNode.UiId == typeof(ChannelCollection).FullName)
            {
                maximums = MaxChannels;
            }
            else if (linkNode.UiId == typeof(SCPCollection).FullName)
            {
                maximums = MaxControllers;
            }
            else if (linkNode.UiId == typeof(SIOCollection).FullName)
            {
                maximums = MaxIoBoards;
            }
            else if (linkNode.UiId == typeof(MonitorPointCollection).FullName)
            {
                maximums = MaxMonitorPoints;
            }
            else if (linkNode.UiId == typeof(ControlPointCollection).FullName)
            {
                maximums = MaxControlPoints;
            }
            else if (linkNode.UiId == typeof(DoorCollection).FullName)
            {
                // Doors and elevators both return MaxDoorElevators, the same ACR_PER_SCP value.
                maximums = MaxDoorElevators;
            }
            else if (linkNode.UiId == typeof(ElevatorCollection).FullName)
            {
                maximums = MaxDoorElevators;
            }
            else if (linkNode.UiId == typeof(SIOLanneDexCollection).FullName)
            {
                maximums = MaxIoBoards;
            }

            return maximums;
        }

        /// <summary>
        /// Same UiId-to-type-name matching as the hardware lookup; unmatched UiIds return 0.
        /// </summary>
        public static int GetGlobalMaximums(LinkNode linkNode)
        {
            int maximums = 0;

            if (linkNode.UiId == typeof(AccessGroupGlobalCollection).FullName)
            {
                maximums = MaxGlobalAccessGroups;
            }
            else if (linkNode.UiId == typeof(MonitorPointGlobalCollection).FullName)
            {
                maximums = MaxGlobalMonitorPoints;
            }
            else if (linkNode.UiId == typeof(ControlPointGlobalCollection).FullName)
            {
                maximums = MaxGlobalControlPoints;
            }
            else if (linkNode.UiId == typeof(DoorGroupCollection).FullName)
            {
                maximums = MaxGlobalDoors;
            }
            else if (linkNode.UiId == typeof(ElevatorGroupCollection).FullName)
            {
                maximums = MaxGlobalElevators;
            }
            else if (linkNode.UiId == typeof(TriggerCollection).FullName)
            {
                maximums = MaxTriggers;
            }
            else if (linkNode.UiId == typeof(TriggerProcedureCollection).FullName)
            {
                maximums = MaxProcedures;
            }
            else if (linkNode.UiId == typeof(TriggerActionGroupCollection).FullName)
            {
                maximums = MaxActionGroups;
            }
            else if (linkNode.UiId == typeof(TriggerActionCollection).FullName)
            {
                maximums = MaxActions;
            }
            else if (linkNode.UiId == typeof(AlarmPointGroupCollection).FullName)
            {
                maximums = MaxMonitorPointGroups;
            }

            return maximums;
        }

        /// <summary>
        /// Access areas, card databases, card formats, holidays, time zones and user levels return
        /// the fixed 32767; the others return values read from the specification.
        /// </summary>
        public static int GetAccessSettingMaximums(LinkNode linkNode)
        {
            int maximums = 0;

            if (linkNode.UiId == typeof(AccessAreaCollection).FullName)
            {
                maximums = MaxAccessAreas;
            }
            else if (linkNode.UiId == typeof(CardDatabaseCollection).FullName)
            {
                maximums = MaxCardDatabases;
            }
            else if (linkNode.UiId == typeof(CardFormatCollection).FullName)
            {
                maximums = MaxCardFormats;
            }
            else if (linkNode.UiId == typeof(HolidayCollection).FullName)
            {
                maximums = MaxHolidays;
            }
            else if (linkNode.UiId == typeof(TimeZoneCollection).FullName)
            {
                maximums = MaxTimeZones;
            }
            else if (linkNode.UiId == typeof(UserLevelCollection).FullName)
            {
                maximums = MaxUserLevels;
            }
            else if (linkNode.UiId == typeof(IconCollection).FullName)
            {
                maximums = MaxIcons;
            }
            else if (linkNode.UiId == typeof(MapCollection).FullName)
            {
                maximums = MaxMaps;
            }
            else if (linkNode.UiId == typeof(AlarmAckInstructionCollection).FullName)
            {
                maximums = MaxAlarmAckInstructions;
            }
            else if (linkNode.UiId == typeof(AlarmAckPriorityCollection).FullName)
            {
                maximums = MaxAlarmAckPriorities;
            }
            else if (linkNode.UiId == typeof(AlarmAckSavedResponseCollection).FullName)
            {
                maximums = MaxAlarmAckResponses;
            }
            else if (linkNode.UiId == typeof(AlarmAckTriggerCollection).FullName)
            {
                maximums = MaxAlarmAckTriggers;
            }
            else if (linkNode.UiId == typeof(PhotoRecallCollection).FullName)
            {
                maximums = MaxPhotoRecallConfigurations;
            }

            return maximums;
        }

        /// <summary>
        /// The device driver root collection itself returns 0. Any other node asks the plugin
        /// manager with the node's UiId. The flag passed is true when the parent is not the root
        /// driver collection, so deeper nodes and direct children of the root get different
        /// answers. Parent must be non-null for any node other than the root.
        /// </summary>
        public static int GetDeviceDriverMaximums(LinkNode linkNode)
        {
            int maximums = 0;

            if (linkNode.UiId != typeof(DeviceDriverCollection).FullName)
            {
                var MaxItems = linkNode.Parent.UiId != typeof(DeviceDriverCollection).FullName;
                maximums = PluginManager.PluginManager.Instance.GetAllowedCount(linkNode.UiId, MaxItems);
            }

            return maximums;
        }

        /// <summary>
        /// Only the NDE lock collection uses a specification limit; every other LockWorks node gets
        /// the fixed 32767.
        /// </summary>
        public static int GetNdeHardwareMaximums(LinkNode linkNode)
        {
            int maximums = 0;

            if (linkNode.UiId == typeof(NdeLockCollection).FullName)
            {
                maximums = MaxNdeLocks;
            }
            else
            {
                maximums = MaxShort;
            }

            return maximums;
        }

        /// <summary>
        /// Checks one node against its database row, matched on namespace and id, and reports
        /// whether it was refreshed, is unchanged, or no longer exists.
        /// </summary>
        internal LinkNodeResult ExamineLinkNode(LinkNode linkNode)
        {
            var result = new LinkNodeResult();

            // Only name, description and modified timestamp are projected. Count() and First()
            // each run the query against the database.
            var query = from nodes in this.DataContext.Nodes where nodes.NameSpace_ID == linkNode.NamespaceId && nodes.Node_ID == linkNode.Id select new { nodes.Name, nodes.Description, TimeStamp = nodes.Modified_TimeStamp };
            // Zero matching rows, or more than one, both fall through to the Deleted result.
            if (query.Count() == 1)
            {
                var node = query.First();

                if (linkNode.IsCollection)
                {
                    // A node seen for the first time gets its collection built, and any nested
                    // collections under it, and is reported as NoChange.
                    if (linkNode.AccessCollectionLink == null) // new link, create object
                    {
                        linkNode.AccessCollectionLink = CreateAccessCollection(linkNode);
                        result.ResultType = LinkNodeResultType.NoChange;
                    }
                    else if (node.TimeStamp > linkNode.ModifiedDateTime) // object timestamp has changed
                    {
                        // update object and node values
                        linkNode.AccessCollectionLink.Name = node.Name;
                        linkNode.AccessCollectionLink.Description = node.Description;
                        linkNode.AccessCollectionLink.Modified_TimeStamp = node.TimeStamp;
                        linkNode.Name = linkNode.AccessCollectionLink.Name;
                        linkNode.Description = linkNode.AccessCollectionLink.Description;
                        linkNode.ModifiedDateTime = linkNode.AccessCollectionLink.Modified_TimeStamp;

                        result.ResultType = LinkNodeResultType.Updated;
                    }

                    // Security is re-read on every pass over an existing row, whether the
                    // collection was just created, updated or unchanged.
                    linkNode.AccessCollectionLink.ReadSecurity();
                    result.ResultLinkNode = linkNode;
                }
                else
                {
                    if (linkNode.AccessObjectLink == null) // new link, create object
                    {
                        // Unlike the collection branch, a new object link does not get
                        // ReadSecurity here.
                        linkNode.AccessObjectLink = CreateAccessObject(linkNode);
                        result.ResultType = LinkNodeResultType.NoChange;
                    }
                    else if (node.TimeStamp > linkNode.ModifiedDateTime) // object timestamp has changed
                    {
                        // An object does a full Read, and the node then takes its name,
                        // description and timestamp from the object rather than from the queried
                        // row.
                        linkNode.AccessObjectLink.Read();

                        // update node values
                        linkNode.Name = linkNode.AccessObjectLink.Name;
                        linkNode.Description = linkNode.AccessObjectLink.Description;
                        linkNode.ModifiedDateTime = linkNode.AccessObjectLink.Modified_TimeStamp;

                        result.ResultType = LinkNodeResultType.Updated;
                    }
                    else
                    {
                        // If the timestamp has not moved, only security is re-read.
                        linkNode.AccessObjectLink.ReadSecurity();
                    }

                    result.ResultLinkNode = linkNode;
                }
            }
            else
            {
                result.ResultType = LinkNodeResultType.Deleted;
            }

            return result;
        }

        /// <summary>
        /// Builds the collection for a node by reflection and then, recursively, the collections of
        /// its child collection nodes. Type.GetType must resolve the UiId string, and the type
        /// needs a public (LinkNode, Int32) constructor. If it lacks one, GetConstructor returns
        /// null and Invoke throws NullReferenceException.
        /// </summary>
        internal static AccessBOCollection CreateAccessCollection(LinkNode linkNode)
        {
            var uiId = linkNode.UiId;
            // Every device driver node except the root driver collection is built as a
            // PluginCollection. The limit below is still looked up with the node's own UiId
            // through GetMaximums.
            if (linkNode.Type == TreeType.DeviceDrivers && linkNode.UiId != typeof(DeviceDriverCollection).FullName)
            {
                uiId = typeof(PluginCollection).FullName;
            }
            var collection = (AccessBOCollection)Type.GetType(uiId).
                GetConstructor(new Type[] { typeof(LinkNode), typeof(Int32) }).
                Invoke(new object[] { linkNode, GetMaximums(linkNode) });

            // Only collection children without a link are built. Object children are left for
            // later lazy creation, because the inner test also requires IsCollection.
            foreach (LinkNode childLinkNode in linkNode.Children)
            {
                if (childLinkNode.IsCollection || childLinkNode.AccessObjectLink != null)
                {
                    // The five excluded parent types keep their child collections unbuilt, as the
                    // inline notes give. The new child collections are stored on the child nodes,
                    // not on the returned collection.
                    if (childLinkNode.IsCollection && childLinkNode.AccessCollectionLink == null && // collection, not set
                        linkNode.UiId != typeof(AssetCollection).FullName && // asset nodes always empty
                        linkNode.UiId != typeof(GlobalContainerCollection).FullName && // child objects on menu
                        linkNode.UiId != typeof(GlobalTriggerCollection).FullName && // child objects on menu
                        linkNode.UiId != typeof(DeviceDriverCollection).FullName && // always count while traversing
                        linkNode.UiId != typeof(GlobalFacilitySecurityCollection).FullName) // child objects on menu
                    {
                        childLinkNode.AccessCollectionLink = CreateAccessCollection(childLinkNode);
                    }
                }
            }

            return collection;
        }

        /// <summary>
        /// Every device driver node becomes an Objects.Plugin; any other node's UiId must name a
        /// type with a public constructor taking a LinkNode.
        /// </summary>
        public static AccessBO CreateAccessObject(LinkNode linkNode)
        {
            var uiId = linkNode.UiId;
            if (linkNode.Type == TreeType.DeviceDrivers)
            {
                uiId = typeof(Objects.Plugin).FullName;
            }
            var obj = (AccessBO)Type.GetType(uiId).
                GetConstructor(new Type[] { typeof(LinkNode) }).
                Invoke(new object[] { linkNode });

            return obj;

        }

        /// <summary>
        /// Re-reads the node's cached collection from the database and copies its name, description
        /// and timestamp back onto the node. The cached link must already exist, or Read throws
        /// NullReferenceException.
        /// </summary>
        internal AccessBOCollection RefreshAccessCollectionIfNeeded(LinkNode linkNode)
        {
            AccessBOCollection collection = linkNode.AccessCollectionLink;

            // FirstOrDefault gives DateTime.MinValue when no row matches, and that value also
            // passes the comparison below.
            DateTime modifiedDateTime = this.DataContext.Nodes.Where(nodes => nodes.Node_ID == linkNode.Id && nodes.NameSpace_ID == linkNode.NamespaceId).Select(nodes => nodes.Modified_TimeStamp).FirstOrDefault();
            // The Read runs whenever the stored timestamp is earlier than the current local time,
            // not only when it is newer than the node's ModifiedDateTime.
            if (modifiedDateTime < DateTime.Now)
            {
                linkNode.AccessCollectionLink.Read();

                // update node values
                linkNode.Name = linkNode.AccessCollectionLink.Name;
                linkNode.Description = linkNode.AccessCollectionLink.Description;
                linkNode.ModifiedDateTime = linkNode.AccessCollectionLink.Modified_TimeStamp;
            }

            // Returns the node's link, so the value read into the local above is replaced either
            // way.
            collection = linkNode.AccessCollectionLink;

            return collection;
        }

        /// <summary>
        /// Same timestamp test and copy-back as the collection refresh, but for the node's
        /// AccessObjectLink, which must already be set.
        /// </summary>
        internal AccessBO RefreshAccessObjectIfNeeded(LinkNode linkNode)
        {
            AccessBO access = null;

            DateTime modifiedDateTime = this.DataContext.Nodes.Where(nodes => nodes.Node_ID == linkNode.Id && nodes.NameSpace_ID == linkNode.NamespaceId).Select(nodes => nodes.Modified_TimeStamp).FirstOrDefault();
            if (modifiedDateTime < DateTime.Now)
            {
                linkNode.AccessObjectLink.Read();

                // update node values
                linkNode.Name = linkNode.AccessObjectLink.Name;
                linkNode.Description = linkNode.AccessObjectLink.Description;
                linkNode.ModifiedDateTime = linkNode.AccessObjectLink.Modified_TimeStamp;
            }

            access = linkNode.AccessObjectLink;

            return access;
        }

        /// <summary>
        /// Returns the context-menu bit mask for a node. It builds the collection or object on
        /// first use, so calling it also caches the link on the node.
        /// </summary>
        internal static int ReturnMenuMask(LinkNode linkNode)
        {
            int menuMask = 0;

            if (linkNode.IsCollection)
            {
                if (linkNode.AccessCollectionLink == null)
                {
                    linkNode.AccessCollectionLink = CreateAccessCollection(linkNode);
                }
                menuMask = linkNode.AccessCollectionLink.MenuMask;
            }
            else
            {
                if (linkNode.AccessObjectLink == null)
                {
                    linkNode.AccessObjectLink = CreateAccessObject(linkNode);
                }
                menuMask = linkNode.AccessObjectLink.MenuMask;
            }

            return menuMask;
        }

        /// <summary>
        /// Finds the first direct child whose UiId equals T's full type name, without creating its
        /// collection. It throws if no such child exists; the message text is marked
        /// non-localizable.
        /// </summary>
        [Localizable(false)]
        internal static LinkNode GetLinkNodeCollectionFromChildren<T>(LinkNode linkNode) where T : AccessBOCollection
        {
            string typeName = typeof(T).FullName;
            var childLinkNode = linkNode.Children.Where(c => c.UiId == typeName).FirstOrDefault();

            if (childLinkNode == null)
            {
                throw new Exception(string.Format("The parent '{0}' does not have a child of type '{1}'", linkNode.UiId, typeName));
            }

            return childLinkNode;
        }

        /// <summary>
        /// Lenient version of the lookup: it returns null when no direct child matches, and builds
        /// and caches the child's collection on first use. The as-cast also yields null if the
        /// built collection is not a T.
        /// </summary>
        internal static T GetCollectionFromChildren<T>(LinkNode linkNode) where T : AccessBOCollection
        {
            string typeName = typeof(T).FullName;
            var childLinkNode = linkNode.Children.Where(c => c.UiId == typeName).FirstOrDefault();

            if (childLinkNode != null && childLinkNode.AccessCollectionLink == null)
            {
                childLinkNode.AccessCollectionLink = CreateAccessCollection(childLinkNode);
            }

            return childLinkNode == null ? null : childLinkNode.AccessCollectionLink as T;
        }

        /// <summary>
        /// Strict lookup for an object child: a missing child throws. A link of another type makes
        /// the final cast throw InvalidCastException. The object is created on first use and cached
        /// on the child.
        /// </summary>
        [Localizable(false)]
        internal T GetObjectFromChildren<T>(LinkNode linkNode) where T : AccessBO
        {
            string typeName = typeof(T).FullName;
            var childLinkNode = linkNode.Children.Where(c => c.UiId == typeName).FirstOrDefault();

            if (childLinkNode != null)
            {
                if (childLinkNode.AccessObjectLink == null)
                {
                    childLinkNode.AccessObjectLink = CreateAccessObject(childLinkNode);
                }
            }
            else
            {
                throw new Exception(string.Format("The parent '{0}' does not have a child of type '{1}'", linkNode.UiId, typeName));
            }

            return (T)childLinkNode.AccessObjectLink;
        }

        /// <summary>
        /// Walks up the tree to the nearest controller. An SCP-namespace node without an object
        /// gets one created. For example, an I/O board node's object is not an SCP, so the call
        /// repeats on its parent. A chain with no SCP reaches a null Parent and throws
        /// NullReferenceException.
        /// </summary>
        internal static SCP GetSCP(LinkNode linkNode)
        {
            if (linkNode.NamespaceId == NameSpaceIdEnum.SCP && linkNode.AccessObjectLink == null)
            {
                linkNode.AccessObjectLink = CreateAccessObject(linkNode);
            }

            return (linkNode.AccessObjectLink as SCP) ?? GetSCP(linkNode.Parent);
        }

        /// <summary>
        /// Collects the SIO objects in a controller's subtree, in depth-first order. Only nodes
        /// whose object has already been created are found, because a null AccessObjectLink never
        /// matches the type test.
        /// </summary>
        internal static List<SIO> GetSIOs(LinkNode scpLinkNode)
        {
            return Flatten(scpLinkNode).
                Where(s => s.AccessObjectLink is SIO).
                ToList().
                ConvertAll<SIO>(s => (SIO)s.AccessObjectLink);
        }

        /// <summary>
        /// Depth-first pre-order listing of the whole subtree: the root first, then each child's
        /// subtree in child order. For root A with children B (child C) and D, the result is A, B,
        /// C, D.
        /// </summary>
        internal static List<LinkNode> Flatten(LinkNode rootLinkNode)
        {
            return new List<LinkNode> { rootLinkNode }.
                Concat(rootLinkNode.Children.SelectMany(s => Flatten(s))).
                ToList();
        }

        /// <summary>
        /// Holder for the shared instance; its static field builds the manager when first read, and
        /// that read comes from the outer Instance field's initialiser.
        /// </summary>
        private class Embedded
        {
            internal static readonly LinkNodeManager Instance = new LinkNodeManager();
        }
    }
}
