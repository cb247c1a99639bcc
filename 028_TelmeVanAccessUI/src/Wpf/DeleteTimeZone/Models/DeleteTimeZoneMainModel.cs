/*
 * Collects the items related to a list of deleted items, so they can be shown and rechecked one by
 * one. The constructor stores the deleted items and fills RelatedItems at once through
 * ReLoadRelatedItems. Validate works the relations out again from scratch, so a related item
 * counts as resolved once it stops appearing. Namespace records are read on first use and turn a
 * namespace ID into a display type name. Static helpers walk site, channel, controller and the
 * controller's child objects to gather alarm acknowledge triggers and global triggers that
 * reference them, each collected into a map keyed by trigger ID.
 */
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Premisys;
using System;
using System.Collections.Generic;
using System.Linq;

namespace TelmeVan.AccessUI.Wpf.DeleteTimeZone.Models
{
    public partial class DeleteTimeZoneMainModel
    {
        /// <summary>
        /// Cleared and refilled in place rather than replaced, so
        /// RelatedItemModel.RelatedItemsCount, which reads this list, always sees the current
        /// contents.
        /// </summary>
        public List<RelatedItemModel> RelatedItems = new List<RelatedItemModel>();

        /// <summary>
        /// Backing field for NameSpaces; null until the property is first read.
        /// </summary>
        List<Premisys.NameSpace> nameSpaces;

        /// <summary>
        /// May be null, in which case ReLoadRelatedItems leaves RelatedItems empty.
        /// </summary>
        private List<AccessBO> _deletedItems;

        public DeleteTimeZoneMainModel(List<AccessBO> deletedItems)
        {
            _deletedItems = deletedItems;
            // Must run after the field is set, since loading iterates _deletedItems.
            ReLoadRelatedItems();
        }

        public List<NameSpace> NameSpaces
        {
            get
            {
                // Enumerate runs at most once per model instance; later reads return the cached
                // list, so namespaces added afterwards are not seen.
                if (nameSpaces == null)
                {
                    nameSpaces = NameSpace.Enumerate();
                }
                return nameSpaces;
            }
        }

        internal bool Validate(RelatedItemModel relatedItemModel)
        {
            // Built fresh on each call instead of reading RelatedItems, so the check reflects the
            // current state after the user has changed something.
            List<RelatedItemModel> allRelatedItems = new List<RelatedItemModel>();
            foreach (var di in _deletedItems)
            {
                allRelatedItems.AddRange(GetRelatedItems(di));
            }

            // Validate that all the remaning related items does not contain the the related item
            return !allRelatedItems.Any(r => r.RelatedItem.Node_ID == relatedItemModel.RelatedItem.Node_ID && r.RelatedItem.NameSpaceID == relatedItemModel.RelatedItem.NameSpaceID);
        }

        public void ReLoadRelatedItems()
        {
            // Clearing first keeps repeated reloads from duplicating entries.
            RelatedItems.Clear();
            if (_deletedItems != null)
            {
                foreach (var di in _deletedItems)
                {
                    RelatedItems.AddRange(GetRelatedItems(di));
                }
            }
        }

        public string GetItemTypeName(short nameSpaceId)
        {
            string name = string.Empty;
            // Matches on NameSpace_ID; if IDs repeat, the first match wins.
            NameSpace selectedNameSpace = NameSpaces.FirstOrDefault(n => n.NameSpace_ID == nameSpaceId);
            if (selectedNameSpace != null)
            {
                name = selectedNameSpace.TypeName;
            }
            // Empty string when no namespace has that ID.
            return name;
        }

        private List<RelatedItemModel> GetRelatedDoors(TimeZone timeZone)
        {
            List<RelatedItemModel> relatedItems = new List<RelatedItemModel>();

            // Distinct drops repeated ACR_ID values, e.g. IDs 5, 5, 7 yield doors 5 and 7, so each
            // reader appears once.
            var acrIds = (from d in AccessControlReader.Doors
                          where d.AssociatedTimeZoneID == timeZone.TimeZone_ID
                          select d.ACR_ID).Distinct().ToList();

            foreach (var id in acrIds)
            {
                // Each door is loaded with Read before it is wrapped; the time zone becomes the
                // DeletedItem and the door the RelatedItem.
                Door door = new Door((int)id, null);
                door.Read();
                relatedItems.Add(new RelatedItemModel(this,timeZone,door));
            }

            return relatedItems;
        }

        /// <summary>
        /// Entry point of the alarm acknowledge walk: every channel on the site is passed on, with
        /// the same dictionary collecting results.
        /// </summary>
        private static void ListAllAlarmAckTriggersForDeletingSite(PremisysDataContext context, Site site, Dictionary<int, AlarmAckTrigger> mapAlarmTriggersToDelete)
        {
            foreach (Channel scp in site.SiteChannels)
            {
                ListAllAlarmAckTriggersForDeletingChannel(context, scp, mapAlarmTriggersToDelete);
            }
        }

        private static void ListAllAlarmAckTriggersForDeletingChannel(PremisysDataContext context, Channel channel, Dictionary<int, AlarmAckTrigger> mapAlarmTriggersToDelete)
        {
            // A channel whose ChannelScps is null adds nothing.
            if (channel.ChannelScps != null)
            {
                foreach (SCP ctrlr in channel.ChannelScps)
                {
                    // The controller is passed as both controller and single, which makes the
                    // callee also descend into its child objects.
                    ListAllAlarmAckTriggersForDeletingController(context, ctrlr, ctrlr, mapAlarmTriggersToDelete);
                }
            }
        }

        private static void ListAllAlarmAckTriggersForDeletingController(PremisysDataContext context, SCP controller, AccessBO single, Dictionary<int, AlarmAckTrigger> mapAlarmAckTriggers)
        {
            // Door and elevator triggers are matched against the reader type, so their type name
            // is replaced by ACR's before it is compared with UI_ID.
            string typeName = single.GetType().ToString();
            if (typeName == (typeof(Door)).ToString() || typeName == (typeof(Elevator)).ToString())
                typeName = (typeof(ACR)).ToString();

            // Selects triggers whose source type UI_ID equals the item's full type name and whose
            // source item ID equals the item's Node_ID.
            var alarmAckTriggers = from ackTriggers in context.AlarmAckTriggers
                                    join sourceTypes in context.TransactionSourceTypes
                                     on ackTriggers.SourceType_ID equals sourceTypes.SourceType_ID
                                     where sourceTypes.UI_ID == typeName && ackTriggers.SourceItemDBID == (int)single.Node_ID
                                     select ackTriggers;

            // ToList runs the database query first, then system-generated triggers are filtered
            // out in memory.
            foreach (Premisys.AlarmAckTrigger aat in alarmAckTriggers.ToList().Where(at => !at.Node.IsSystemGenerated))
            {
                AlarmAckTrigger trigger = new AlarmAckTrigger(aat.AlarmAckTrigger_ID);

                // An ID of -1 is not added, and an ID already in the map keeps its first entry, so
                // a trigger shared by several objects appears once.
                if ((trigger.AlarmAckTriggerID != -1) && (!mapAlarmAckTriggers.ContainsKey(trigger.AlarmAckTriggerID)))
                {
                    mapAlarmAckTriggers.Add(trigger.AlarmAckTriggerID, trigger);
                }
            }

            // True only on the top-level call for a controller; child calls pass the child as
            // single, so the recursion goes exactly one level deep.
            if (single == controller)
            {
                foreach (SIO sio in controller.SCPSios)
                {
                    ListAllAlarmAckTriggersForDeletingController(context, controller, sio, mapAlarmAckTriggers);
                }

                foreach (Door door in controller.SCPDoors)
                {
                    ListAllAlarmAckTriggersForDeletingController(context, controller, door, mapAlarmAckTriggers);
                }

                foreach (Elevator elevator in controller.SCPElevators)
                {
                    ListAllAlarmAckTriggersForDeletingController(context, controller, elevator, mapAlarmAckTriggers);
                }

                foreach (ControlPoint cpt in controller.SCPControlPoints)
                {
                    ListAllAlarmAckTriggersForDeletingController(context, controller, cpt, mapAlarmAckTriggers);
                }

                foreach (MonitorPoint mpt in controller.SCPMonitorPoints)
                {
                    ListAllAlarmAckTriggersForDeletingController(context, controller, mpt, mapAlarmAckTriggers);
                }
            }
        }

        /// <summary>
        /// Same site-to-channel-to-controller walk as for alarm acknowledge triggers, but filling a
        /// map of global triggers.
        /// </summary>
        private static void ListAllGlobalTriggersForDeletingSite(PremisysDataContext context, Site site, Dictionary<int, Trigger> mapGlobalTriggersToDelete)
        {
            foreach (Channel scp in site.SiteChannels)
            {
                ListAllGlobalTriggersForDeletingChannel(context, scp, mapGlobalTriggersToDelete);
            }
        }

        private static void ListAllGlobalTriggersForDeletingChannel(PremisysDataContext context, Channel channel, Dictionary<int, Trigger> mapGlobalTriggersToDelete)
        {
            if (channel.ChannelScps != null)
            {
                foreach (SCP ctrlr in channel.ChannelScps)
                {
                    ListAllGlobalTriggersForDeletingController(context, ctrlr, ctrlr, mapGlobalTriggersToDelete);
                }
            }
        }

        private static void ListAllGlobalTriggersForDeletingController(PremisysDataContext context, SCP controller, AccessBO single, Dictionary<int, Trigger> mapGlobalTriggers)
        {
            // Unlike the alarm acknowledge walk, door and elevator type names are used unchanged
            // here, and matching goes through the namespace table instead of source types.
            string typeName = single.GetType().ToString();

            var globalTriggers = from triggers in context.GlobalTriggers
                                 join namespaces in context.NameSpaces
                                 on triggers.SourceNamespace_ID equals namespaces.NameSpace_ID
                                 where namespaces.UI_ID == typeName && triggers.SourceItem_ID == (int)single.Node_ID
                                 select triggers;

            foreach (Premisys.GlobalTrigger gt in globalTriggers.ToList().Where(t => !t.Node.IsSystemGenerated))
            {
                global::TelmeVan.AccessUI.Objects.Global.Trigger trigger = new global::TelmeVan.AccessUI.Objects.Global.Trigger(gt.GlobalTrigger_ID);

                // TriggerId is cast to int for the key; -1 and repeated IDs are skipped as in the
                // alarm acknowledge walk.
                if ((trigger.TriggerId != -1) && (!mapGlobalTriggers.ContainsKey((int)trigger.TriggerId)))
                {
                    mapGlobalTriggers.Add((int)trigger.TriggerId, trigger);
                }
            }

            // Same one-level descent into the controller's SIOs, doors, elevators, control points
            // and monitor points.
            if (single == controller)
            {
                foreach (SIO sio in controller.SCPSios)
                {
                    ListAllGlobalTriggersForDeletingController(context, controller, sio, mapGlobalTriggers);
                }

                foreach (Door door in controller.SCPDoors)
                {
                    ListAllGlobalTriggersForDeletingController(context, controller, door, mapGlobalTriggers);
                }

                foreach (Elevator elevator in controller.SCPElevators)
                {
                    ListAllGlobalTriggersForDeletingController(context, controller, elevator, mapGlobalTriggers);
                }

                foreach (ControlPoint cpt in controller.SCPControlPoints)
                {
                    ListAllGlobalTriggersForDeletingController(context, controller, cpt, mapGlobalTriggers);
                }

                foreach (MonitorPoint mpt in controller.SCPMonitorPoints)
                {
                    ListAllGlobalTriggersForDeletingController(context, controller, mpt, mapGlobalTriggers);
                }
            }
        }

        /// <summary>
        /// Adds each trigger from the query, then follows chains: any global trigger whose source
        /// is a trigger just added is gathered the same way.
        /// </summary>
        private static void ListAllControllerTriggers(PremisysDataContext context, Dictionary<int, Trigger> triggersToDelete, IQueryable<Premisys.GlobalTrigger> controllerTriggerQuery)
        {
            foreach (Premisys.GlobalTrigger gt in controllerTriggerQuery)
            {
                Trigger trigger = new Trigger(gt.GlobalTrigger_ID);

                // This check both stops duplicates and ends the recursion when triggers point at
                // each other, e.g. A sourcing B and B sourcing A stops once both are in the map.
                if (!triggersToDelete.ContainsKey((int)trigger.TriggerId))
                {
                    triggersToDelete.Add((int)trigger.TriggerId, trigger);

                    var controllerTriggers = from ctrlTriggers in context.GlobalTriggers
                                             join sourceTypes in context.TransactionSourceTypes
                                             on ctrlTriggers.SourceType_ID equals sourceTypes.SourceType_ID
                                             where sourceTypes.UI_ID == typeof(Trigger).ToString() && (int?)ctrlTriggers.SourceItem_ID == (int?)(int)trigger.TriggerId
                                             select ctrlTriggers;

                    // Recurses only when at least one trigger has this one as its source.
                    if (controllerTriggers.Any())
                    {
                        ListAllControllerTriggers(context, triggersToDelete, controllerTriggers);
                    }
                }
            }
        }
    }
}
