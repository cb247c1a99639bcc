// The in-memory table of MemoryPremisysDataContext: rows live in a list; inserts and deletes wait
// for SubmitChanges like a LINQ to SQL table, which then also gives database-generated integer keys
// the next free value.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;

namespace TelmeVan.Premisys
{
    /// <summary>
    /// Committed rows are separate from the pending insert and delete lists, so queries see an
    /// entity only after SubmitChanges.
    /// </summary>
    public class MemoryTable<TEntity> : ITable<TEntity>, ITable, IMockTable where TEntity : class
    {
        private readonly List<TEntity> _rows = new List<TEntity>();
        private readonly List<TEntity> _inserts = new List<TEntity>();
        private readonly List<TEntity> _deletes = new List<TEntity>();

        public MemoryTable(object context) { }

        /// <summary>
        /// Any pending delete is dropped first; otherwise SubmitChanges would add the entity and
        /// then remove it again.
        /// </summary>
        public void InsertOnSubmit(TEntity entity) { _deletes.Remove(entity); _inserts.Add(entity); }
        /// <summary>
        /// Deleting an entity that is still only pending insert cancels that insert, so it never
        /// reaches the rows.
        /// </summary>
        public void DeleteOnSubmit(TEntity entity) { if (!_inserts.Remove(entity)) _deletes.Add(entity); }
        /// <summary>
        /// The Contains check, which uses Equals, keeps one entity from being listed twice.
        /// </summary>
        public void Attach(TEntity entity) { if (!_rows.Contains(entity)) _rows.Add(entity); }

        public void SubmitChanges()
        {
            foreach (var entity in _inserts)
            {
                // Keys are assigned before each add, so later inserts in the same batch see
                // earlier ones: with rows keyed 3 and 5, two new entities get 6 and then 7.
                AssignGeneratedKeys(entity);
                _rows.Add(entity);
            }
            // Deletes run after inserts.
            foreach (var entity in _deletes) _rows.Remove(entity);
            _inserts.Clear();
            _deletes.Clear();
        }

        /// <summary>An integer column marked IsDbGenerated that is still 0 gets the highest value so far plus one.</summary>
        private void AssignGeneratedKeys(TEntity entity)
        {
            foreach (var p in typeof(TEntity).GetProperties())
            {
                var column = p.GetCustomAttribute<ColumnAttribute>();
                if (column == null || !column.IsDbGenerated || !p.CanWrite) continue;
                var type = Nullable.GetUnderlyingType(p.PropertyType) ?? p.PropertyType;
                if (type != typeof(short) && type != typeof(int) && type != typeof(long)) continue;
                // A non-zero value is kept as given.
                if (Convert.ToInt64(p.GetValue(entity) ?? 0L) != 0) continue;
                // An empty table yields 0 through DefaultIfEmpty, so the first key is 1.
                long next = _rows.Select(r => Convert.ToInt64(p.GetValue(r) ?? 0L)).DefaultIfEmpty(0L).Max() + 1;
                // The long is converted back to the property's type; a value past that type's
                // range, such as 32768 for short, throws OverflowException.
                p.SetValue(entity, Convert.ChangeType(next, type));
            }
        }

        /// <summary>
        /// Queries run with LINQ to Objects over the live list.
        /// </summary>
        private IQueryable<TEntity> Query { get { return _rows.AsQueryable(); } }
        /// <summary>
        /// A copy is enumerated, so a loop over the table survives SubmitChanges changing the rows.
        /// </summary>
        public IEnumerator<TEntity> GetEnumerator() { return _rows.ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
        public Type ElementType { get { return typeof(TEntity); } }
        public Expression Expression { get { return Query.Expression; } }
        public IQueryProvider Provider { get { return Query.Provider; } }

        /// <summary>
        /// No DataContext stands behind this table.
        /// </summary>
        System.Data.Linq.DataContext ITable.Context { get { return null; } }
        bool ITable.IsReadOnly { get { return false; } }
        void ITable.InsertOnSubmit(object entity) { InsertOnSubmit((TEntity)entity); }
        void ITable.InsertAllOnSubmit(IEnumerable entities) { foreach (TEntity e in entities) InsertOnSubmit(e); }
        void ITable.DeleteOnSubmit(object entity) { DeleteOnSubmit((TEntity)entity); }
        void ITable.DeleteAllOnSubmit(IEnumerable entities) { foreach (TEntity e in entities.Cast<TEntity>().ToList()) DeleteOnSubmit(e); }
        void ITable.Attach(object entity) { Attach((TEntity)entity); }
        /// <summary>
        /// The asModified and original arguments are ignored; attaching only adds the entity to the
        /// rows.
        /// </summary>
        void ITable.Attach(object entity, bool asModified) { Attach((TEntity)entity); }
        void ITable.Attach(object entity, object original) { Attach((TEntity)entity); }
        void ITable.AttachAll(IEnumerable entities) { foreach (TEntity e in entities) Attach(e); }
        void ITable.AttachAll(IEnumerable entities, bool asModified) { foreach (TEntity e in entities) Attach(e); }
        /// <summary>
        /// Nothing is change-tracked, so no member is ever reported as modified.
        /// </summary>
        ModifiedMemberInfo[] ITable.GetModifiedMembers(object entity) { return new ModifiedMemberInfo[0]; }
        object ITable.GetOriginalEntityState(object entity) { return null; }
    }
}
