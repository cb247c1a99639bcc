// Stand-in for the Security Center Platform SDK's entities (see Engine.cs): plain objects kept by
// the stand-in directory SecurityCenter.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;
using Genetec.Sdk.Credentials;
using Genetec.Sdk.Entities.Coverages;
using Genetec.Sdk.Entities.CustomEvents;
using Genetec.Sdk.Entities.CustomFields;

namespace Genetec.Sdk.Entities
{
    /// <summary>Guids of related entities; an entity added is kept in the directory and listed by its guid.</summary>
    public class EntityGuidCollection : ReadOnlyCollection<Guid>
    {
        /// <summary>
        /// Entities here are plain objects whose links to one another are kept as guid lists, with
        /// SecurityCenter as the store. Adding an entity (not a guid) to an EntityGuidCollection
        /// also adds it to SecurityCenter. Reverse links, such as a cardholder's groups, a
        /// credential's cardholder, a rule's cardholders and an area's head count, are not stored
        /// but recomputed by scanning SecurityCenter on every read. Entity.Create makes one of ten
        /// types and throws SdkException for the rest. Custom field values are kept per field name
        /// and entity guid, and the standard and 32-bit Wiegand formats turn their numbers into
        /// eight-digit hex raw data.
        /// </summary>
        public EntityGuidCollection() : base(new List<Guid>()) { }
        public void Add(Guid guid) => Items.Add(guid);
        public bool Remove(Guid guid) => Items.Remove(guid);

        public void Add(Entity entity)
        {
            SecurityCenter.Add(entity);
            Add(entity.Guid);
        }
    }

    public class Entity
    {
        public Guid Guid { get; set; } = Guid.NewGuid();
        public string Name { get; set; } = "";
        public string Description { get; set; } = "";
        public virtual EntityType EntityType => EntityType.None;

        internal static Entity Create(EntityType type)
        {
            switch (type)
            {
                case EntityType.Cardholder: return new Cardholder();
                case EntityType.Visitor: return new Visitor();
                case EntityType.Credential: return new Credential();
                case EntityType.CardholderGroup: return new CardholderGroup();
                case EntityType.AccessRule: return new AccessRule();
                case EntityType.AccessPoint: return new AccessPoint();
                case EntityType.Door: return new Door();
                case EntityType.Area: return new Area();
                case EntityType.Schedule: return new Schedule();
                case EntityType.Unit: return new Unit();
                default: throw new SdkException("Entities of type " + type + " cannot be created");
            }
        }
    }

    public class CardholderStatus
    {
        public CardholderState State { get; set; } = CardholderState.Active;
        public ActivationType ActivationType { get; set; }
        public DateTime? ActivationDate { get; set; }
        public ExpirationType ExpirationType { get; set; }
        public DateTime? ExpirationDate { get; set; }
    }

    public class LastAccessPoint
    {
        public Guid AccessPointGuid { get; set; }
        public DateTime AccessPointDate { get; set; }
    }

    public class Cardholder : Entity
    {
        public override EntityType EntityType => EntityType.Cardholder;
        public string FirstName { get; set; } = "";
        public string LastName { get; set; } = "";
        public CardholderStatus Status { get; set; } = new CardholderStatus();
        public EntityGuidCollection AccessRules { get; } = new EntityGuidCollection();
        public EntityGuidCollection Credentials { get; } = new EntityGuidCollection();
        /// <summary>The cardholder groups holding this cardholder.</summary>
        public ReadOnlyCollection<Guid> Parents =>
            SecurityCenter.All.OfType<CardholderGroup>().Where(g => g.Members.Contains(Guid)).Select(g => g.Guid).ToList().AsReadOnly();
        public Image Picture { get; set; }
        public LastAccessPoint LastAccessPoint { get; set; }
    }

    public class Visitor : Cardholder
    {
        public override EntityType EntityType => EntityType.Visitor;
        public Guid Escort { get; set; }
        public DateTime? Arrival { get; set; }
        public DateTime? Departure { get; set; }
    }

    public class CardholderGroup : Entity
    {
        public override EntityType EntityType => EntityType.CardholderGroup;
        public EntityGuidCollection Members { get; } = new EntityGuidCollection();
    }

    public class CredentialStatus
    {
        public CredentialState State { get; set; } = CredentialState.Active;
        public DateTime ActivationDate { get; set; } = DateTime.Today;
        public DateTime? ExpirationDate { get; set; }
    }

    public class Credential : Entity
    {
        public override EntityType EntityType => EntityType.Credential;
        public CredentialFormat Format { get; set; }
        public CredentialStatus Status { get; set; } = new CredentialStatus();
        /// <summary>The cardholder whose Credentials list this credential.</summary>
        public Guid CardholderGuid =>
            SecurityCenter.All.OfType<Cardholder>().Where(c => c.Credentials.Contains(Guid)).Select(c => c.Guid).FirstOrDefault();
        public Cardholder Cardholder => SecurityCenter.Find(CardholderGuid) as Cardholder;
    }

    public class AccessRule : Entity
    {
        public override EntityType EntityType => EntityType.AccessRule;
        /// <summary>Cardholders, visitors and cardholder groups the rule applies to.</summary>
        public EntityGuidCollection Members { get; } = new EntityGuidCollection();
        public ReadOnlyCollection<Guid> Cardholders =>
            Members.Where(g => SecurityCenter.Find(g) is Cardholder).ToList().AsReadOnly();
        public EntityGuidCollection RelatedAccessPoints { get; } = new EntityGuidCollection();
        public Guid ScheduleGuid { get; set; }
    }

    public class AccessPoint : Entity
    {
        public override EntityType EntityType => EntityType.AccessPoint;
        public AccessPointType AccessPointType { get; set; } = AccessPointType.Door;
        public Guid Door { get; set; }
    }

    /// <summary>A door's side: the access point of its reader on that side.</summary>
    public class DoorSide : AccessPoint
    {
        public AccessPointSide AccessPointSide { get; set; }
        public Guid Device { get; set; }
    }

    public class Door : Entity
    {
        public override EntityType EntityType => EntityType.Door;
        public EntityGuidCollection DoorSides { get; } = new EntityGuidCollection();
    }

    public class Area : Entity
    {
        public override EntityType EntityType => EntityType.Area;
        /// <summary>The cardholders whose last access point leads into this area.</summary>
        public EntityGuidCollection AccessPoints { get; } = new EntityGuidCollection();
        public int GetPeopleCount() =>
            SecurityCenter.All.OfType<Cardholder>().Count(c => c.LastAccessPoint != null && AccessPoints.Contains(c.LastAccessPoint.AccessPointGuid));
    }

    public class Schedule : Entity
    {
        public override EntityType EntityType => EntityType.Schedule;
        public Coverage Coverage { get; set; }
    }

    public class Unit : Entity
    {
        public override EntityType EntityType => EntityType.Unit;
    }

    public class SystemConfiguration : Entity
    {
        public static readonly Guid SystemConfigurationGuid = new Guid("00000000-0000-0000-0000-000000000007");
        public SystemConfiguration() { Guid = SystemConfigurationGuid; Name = "System configuration"; }
        public override EntityType EntityType => EntityType.SystemConfiguration;
        public CustomFieldService CustomFieldService { get; } = new CustomFieldService();
        public CustomEventService CustomEventService { get; } = new CustomEventService();
    }
}

namespace Genetec.Sdk.Entities.CustomFields
{
    public class CustomField
    {
        public string Name { get; set; }
        public EntityType EntityType { get; set; }
    }

    public interface ICustomFieldService
    {
        IList<CustomField> CustomFields { get; }
        object GetValue(string name, Guid entity);
    }

    public class CustomFieldService : ICustomFieldService
    {
        private readonly Dictionary<string, object> m_values = new Dictionary<string, object>();
        public IList<CustomField> CustomFields { get; } = new List<CustomField>();

        public object GetValue(string name, Guid entity)
        {
            return m_values.TryGetValue(name + "|" + entity, out object v) ? v : null;
        }

        public void SetValue(string name, Guid entity, object value) => m_values[name + "|" + entity] = value;
    }
}

namespace Genetec.Sdk.Entities.CustomEvents
{
    public struct CustomEventId
    {
        private readonly int m_id;
        public CustomEventId(int id) { m_id = id; }
        public static implicit operator int(CustomEventId id) => id.m_id;
        public override string ToString() => m_id.ToString();
    }

    public class CustomEvent
    {
        public string Name { get; set; }
        public CustomEventId Id { get; set; }
    }

    public class CustomEventService
    {
        public IList<CustomEvent> CustomEvents { get; } = new List<CustomEvent>();
    }
}

namespace Genetec.Sdk.Entities.Coverages
{
    /// <summary>A time of day; Hour 24 is the end of the day.</summary>
    public struct SdkTime
    {
        public SdkTime(int hour, int minute) { Hour = hour; Minute = minute; }
        public int Hour { get; }
        public int Minute { get; }
    }

    public class CoverageItem
    {
        public CoverageItem(SdkTime start, SdkTime end) { SdkStartTime = start; SdkEndTime = end; }
        public SdkTime SdkStartTime { get; }
        public SdkTime SdkEndTime { get; }
    }

    public abstract class Coverage { }

    public class DailyCoverage : Coverage
    {
        public List<CoverageItem> CoverageItems { get; } = new List<CoverageItem>();
    }

    public class WeeklyCoverage : Coverage
    {
        public DailyCoverage SundayCoverage { get; } = new DailyCoverage();
        public DailyCoverage MondayCoverage { get; } = new DailyCoverage();
        public DailyCoverage TuesdayCoverage { get; } = new DailyCoverage();
        public DailyCoverage WednesdayCoverage { get; } = new DailyCoverage();
        public DailyCoverage ThursdayCoverage { get; } = new DailyCoverage();
        public DailyCoverage FridayCoverage { get; } = new DailyCoverage();
        public DailyCoverage SaturdayCoverage { get; } = new DailyCoverage();
    }
}

namespace Genetec.Sdk.Credentials
{
    public abstract class CredentialFormat
    {
        public abstract string RawData { get; }
        public abstract int BitLength { get; }
        public virtual bool IsCustomFormat => false;
    }

    public abstract class WiegandCredentialFormat : CredentialFormat
    {
        public abstract long CardId { get; }
    }

    /// <summary>26-bit Wiegand: even parity, 8-bit facility, 16-bit card number, odd parity.</summary>
    public class WiegandStandardCredentialFormat : WiegandCredentialFormat
    {
        public WiegandStandardCredentialFormat(int facility, int cardId) { Facility = facility; m_cardId = cardId; }
        private readonly int m_cardId;
        public int Facility { get; }
        public override long CardId => m_cardId;
        public override int BitLength => 26;
        public override string RawData
        {
            get
            {
                long data = ((long)(Facility & 0xFF) << 16) | (uint)(m_cardId & 0xFFFF);
                long even = Parity(data >> 12, 12), odd = 1 - Parity(data & 0xFFF, 12);
                return ((even << 25) | (data << 1) | odd).ToString("X8");
            }
        }
        private static long Parity(long v, int bits) { long p = 0; for (int i = 0; i < bits; i++) p ^= (v >> i) & 1; return p; }
    }

    /// <summary>A 32-bit card serial number.</summary>
    public class WiegandCsn32CredentialFormat : WiegandCredentialFormat
    {
        public WiegandCsn32CredentialFormat(long csn) { m_csn = csn & 0xFFFFFFFFL; }
        private readonly long m_csn;
        public override long CardId => m_csn;
        public override int BitLength => 32;
        public override string RawData => m_csn.ToString("X8");
    }

    /// <summary>Raw Wiegand bits that no format decodes.</summary>
    public class WiegandUndecodedCredentialFormat : CredentialFormat
    {
        public WiegandUndecodedCredentialFormat(string rawHex, int bitLength) { m_raw = rawHex; m_bits = bitLength; }
        private readonly string m_raw;
        private readonly int m_bits;
        public override string RawData => m_raw;
        public override int BitLength => m_bits;
    }

    public class CustomCredentialFormat : CredentialFormat
    {
        public CustomCredentialFormat(string rawHex, int bitLength) { m_raw = rawHex; m_bits = bitLength; }
        private readonly string m_raw;
        private readonly int m_bits;
        public override string RawData => m_raw;
        public override int BitLength => m_bits;
        public override bool IsCustomFormat => true;
    }

    public class LicensePlateCredentialFormat : CredentialFormat
    {
        public LicensePlateCredentialFormat(string plate) { m_plate = plate; }
        private readonly string m_plate;
        public override string RawData => m_plate;
        public override int BitLength => 0;
    }
}
