/*
 * Exposes a LINQ to SQL mapping model and table lookup, by generic type or by runtime Type.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Cardholders
{
    public interface IMockDataContext
    {
        MetaModel Mapping { get; }

        ITable<TEntity> GetTable<TEntity>() where TEntity : class;

        ITable GetTable(Type type);
    }
}
