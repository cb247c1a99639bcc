/*
 * Declares the cardholder data context: one LINQ to SQL table per entity, a generic GetTable
 * lookup, a SubmitChanges call, and IDisposable so callers can scope it with using.
 */
using System.Data.Linq;

namespace TelmeVan.Cardholders
{
    public interface ICardholdersDataContext : System.IDisposable
    {
        /// <summary>
        /// _CardHolders and Cardholders are separate members backed by distinct entity types.
        /// </summary>
        ITable<_CardHolder> _CardHolders { get; }

        ITable<Automobile> Automobiles { get; }

        ITable<State> States { get; }

        ITable<BadgeType> BadgeTypes { get; }

        ITable<CardholderExt> CardholderExts { get; }

        ITable<CardholderKey> CardholderKeys { get; }

        ITable<Department> Departments { get; }

        ITable<Property> Properties { get; }

        ITable<Cardholder_Card> Cardholder_Cards { get; }

        ITable<Photo> Photos { get; }

        ITable<Cardholder> Cardholders { get; }

        ITable<TEntity> GetTable<TEntity>() where TEntity : class;

        void SubmitChanges();
    }
}
