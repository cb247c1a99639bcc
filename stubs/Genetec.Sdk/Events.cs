// Stand-in for the Security Center Platform SDK's events (see Engine.cs).
using System;
using System.Collections.Generic;

namespace Genetec.Sdk.Events
{
    public class Event
    {
        public EventType EventType { get; set; }
        public Guid SourceEntity { get; set; }
        public DateTime Timestamp { get; set; }
        public Guid GroupId { get; set; }
    }

    public class CustomEventInstance : Event
    {
        public CustomEventInstance() { EventType = EventType.CustomEvent; }
        public Entities.CustomEvents.CustomEventId Id { get; set; }
        public string Message { get; set; }
        public OfflinePeriodType OfflinePeriod { get; set; }
        public List<EntityType> SourceEntityTypes { get; } = new List<EntityType> { EntityType.Cardholder, EntityType.Credential, EntityType.Area };
    }
}

namespace Genetec.Sdk.Events.Cardholder
{
    /// <summary>A cardholder was granted access at an access point (the event's source) with one or more credentials.</summary>
    public class CardholderAccessGrantedEvent : Event
    {
        public CardholderAccessGrantedEvent() { EventType = EventType.CardholderAccessGranted; }
        public Guid CardholderGuid { get; set; }
        public Guid AccessPointGuid { get; set; }
        public List<Guid> Credentials { get; } = new List<Guid>();
    }
}
