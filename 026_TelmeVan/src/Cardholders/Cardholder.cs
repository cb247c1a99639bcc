// The cardholder row of the CardHolders database (dbo.Cardholder) with the related rows its
// entities point back to, and the lookups its callers use.
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq;

namespace TelmeVan.Cardholders
{
    [Table(Name = "dbo.Cardholder")]
    public partial class Cardholder
    {
        /// <summary>
        /// The backing sets for the four associations below; each setter calls Assign, which swaps
        /// in the given rows while keeping this same EntitySet instance in the field.
        /// </summary>
        private EntitySet<Automobile> _Automobiles = new EntitySet<Automobile>();
        private EntitySet<CardholderExt> _CardholderExts = new EntitySet<CardholderExt>();
        private EntitySet<CardholderKey> _CardholderKeys = new EntitySet<CardholderKey>();
        private EntitySet<Cardholder_Card> _Cardholder_Cards = new EntitySet<Cardholder_Card>();

        /// <summary>
        /// The database generates the key, and AutoSync.OnInsert reads it back after insert, so a
        /// new Cardholder reports 0 until its insert has been submitted.
        /// </summary>
        [Column(IsPrimaryKey = true, IsDbGenerated = true, AutoSync = AutoSync.OnInsert)]
        public long CardHolder_ID { get; set; }

        [Association(Storage = "_Automobiles", ThisKey = "CardHolder_ID", OtherKey = "CardHolder_ID")]
        public EntitySet<Automobile> Automobiles { get { return _Automobiles; } set { _Automobiles.Assign(value); } }

        /// <summary>
        /// OtherKey names a member of CardholderExt, so its spelling must match that member
        /// exactly.
        /// </summary>
        [Association(Storage = "_CardholderExts", ThisKey = "CardHolder_ID", OtherKey = "CardHolder_id")]
        public EntitySet<CardholderExt> CardholderExts { get { return _CardholderExts; } set { _CardholderExts.Assign(value); } }

        [Association(Storage = "_CardholderKeys", ThisKey = "CardHolder_ID", OtherKey = "Cardholder_ID")]
        public EntitySet<CardholderKey> CardholderKeys { get { return _CardholderKeys; } set { _CardholderKeys.Assign(value); } }

        [Association(Storage = "_Cardholder_Cards", ThisKey = "CardHolder_ID", OtherKey = "CardHolder_ID")]
        public EntitySet<Cardholder_Card> Cardholder_Cards { get { return _Cardholder_Cards; } set { _Cardholder_Cards.Assign(value); } }

        /// <summary>The holder of a card in the PremiSys card table, 0 when the card has none or is unknown.</summary>
        public static long LookupByCardNumber(long cardNumber)
        {
            // The using block disposes whatever context the property returns once the lookup
            // finishes.
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                // Only the first card with a matching number is read; for example, a number with
                // no row yields null, and the method returns 0.
                var card = db.Cards.FirstOrDefault(c => c.Card_Number == cardNumber);
                return card == null ? 0 : card.CardHolder_ID;
            }
        }

        /// <summary>Writes one entry of the cardholders' user journal.</summary>
        public static void WriteToUserJournal(long cardholderId, string userName, string actionType)
        {
            // Each journal entry opens its own context on the configured cardholders connection
            // string and disposes it right after the procedure call.
            using (var db = new CardholdersDataContext(AppContext.One.Settings.CardholdersDBConnStr))
            {
                db.ID_UserJournalCardholdersInsert(cardholderId, userName, actionType);
            }
        }
    }

    /// <summary>A row of the stored procedure ID_CardHoldersEnumeratePage.</summary>
    public class ID_CardHoldersEnumeratePageResult
    {
        [Column] public long CardHolder_ID { get; set; }
        /// <summary>
        /// Nullable, so a NULL card number in a procedure row maps to null rather than failing.
        /// </summary>
        [Column] public long? Card_Number { get; set; }
    }

    /// <summary>
    /// In-memory ICardholdersDataContext for tests, the counterpart of MemoryPremisysDataContext:
    /// one MemoryTable per entity type, kept for the context's lifetime.
    /// </summary>
    public class MemoryCardholdersDataContext : ICardholdersDataContext, IMockDataContext
    {
        /// <summary>
        /// Tables are created lazily, one per entity type, and kept for this context's lifetime, so
        /// rows added through one property are seen by later reads through it.
        /// </summary>
        private readonly System.Collections.Generic.Dictionary<Type, ITable> _tables = new System.Collections.Generic.Dictionary<Type, ITable>();

        /// <summary>
        /// Every property goes through GetTable, so repeated reads return the same table instance.
        /// </summary>
        public ITable<_CardHolder> _CardHolders { get { return GetTable<_CardHolder>(); } }
        public ITable<Automobile> Automobiles { get { return GetTable<Automobile>(); } }
        public ITable<State> States { get { return GetTable<State>(); } }
        public ITable<BadgeType> BadgeTypes { get { return GetTable<BadgeType>(); } }
        public ITable<CardholderExt> CardholderExts { get { return GetTable<CardholderExt>(); } }
        public ITable<CardholderKey> CardholderKeys { get { return GetTable<CardholderKey>(); } }
        public ITable<Department> Departments { get { return GetTable<Department>(); } }
        public ITable<Property> Properties { get { return GetTable<Property>(); } }
        public ITable<Cardholder_Card> Cardholder_Cards { get { return GetTable<Cardholder_Card>(); } }
        public ITable<Photo> Photos { get { return GetTable<Photo>(); } }
        public ITable<Cardholder> Cardholders { get { return GetTable<Cardholder>(); } }

        public ITable GetTable(Type type)
        {
            ITable t;
            if (!_tables.TryGetValue(type, out t))
            {
                // The table is built by reflection from the open MemoryTable type, with this
                // context as its constructor argument, and is cached before being returned.
                t = (ITable)Activator.CreateInstance(typeof(TelmeVan.Premisys.MemoryTable<>).MakeGenericType(type), this);
                _tables.Add(type, t);
            }
            return t;
        }

        public ITable<TEntity> GetTable<TEntity>() where TEntity : class
        {
            // The cast holds only if the created MemoryTable for TEntity implements
            // ITable<TEntity>.
            return (ITable<TEntity>)GetTable(typeof(TEntity));
        }

        public void SubmitChanges()
        {
            // Only tables requested so far exist, so types never touched are skipped.
            foreach (ITable t in _tables.Values)
                ((TelmeVan.Premisys.IMockTable)t).SubmitChanges();
        }

        public MetaModel Mapping
        {
            // The mapping is built from CardholdersDataContext's attributes, so it matches the
            // real context; a fresh model is built on each read.
            get { return new AttributeMappingSource().GetModel(typeof(CardholdersDataContext)); }
        }

        /// <summary>
        /// Dispose does nothing, so the tables and their rows survive a using block.
        /// </summary>
        public void Dispose() { }
    }
}
