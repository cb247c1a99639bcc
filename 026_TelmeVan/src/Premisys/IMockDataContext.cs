using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    /// <summary>
    /// Same shape as TelmeVan.Cardholders.IMockDataContext, but a distinct type.
    /// </summary>
    public interface IMockDataContext
    {
        MetaModel Mapping { get; }

        ITable<TEntity> GetTable<TEntity>() where TEntity : class;

        ITable GetTable(Type type);
    }
}
