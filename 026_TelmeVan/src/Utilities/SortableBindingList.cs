/*
 * Adds property-based sorting to BindingList so a bound grid can sort it by a column.
 * ApplySortCore orders the inner Items by the property value, rewrites them in place and raises
 * one Reset so listeners redraw once. The stored sort fields feed the Core properties that
 * BindingList reports.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace TelmeVan.Utilities
{
    /// <summary>A binding list that a grid can sort by a column's property.</summary>
    public class SortableBindingList<T> : BindingList<T>
    {
        private bool _isSorted;
        private ListSortDirection _sortDirection;
        private PropertyDescriptor _sortProperty;

        public SortableBindingList()
        {
        }

        public SortableBindingList(IList<T> list) : base(list)
        {
        }

        public void AddRange(IEnumerable<T> items)
        {
            // Each Add raises its own ListChanged event, and items go at the end even when the
            // list is sorted.
            foreach (T item in items)
                Add(item);
        }

        protected override bool SupportsSortingCore => true;
        protected override bool IsSortedCore => _isSorted;
        protected override ListSortDirection SortDirectionCore => _sortDirection;
        protected override PropertyDescriptor SortPropertyCore => _sortProperty;

        protected override void ApplySortCore(PropertyDescriptor prop, ListSortDirection direction)
        {
            // OrderBy is stable, so items with equal values keep their current relative order.
            var sorted = direction == ListSortDirection.Ascending
                ? Items.OrderBy(item => prop.GetValue(item)).ToList()
                : Items.OrderByDescending(item => prop.GetValue(item)).ToList();
            // Items is changed directly, so no per-item events fire; the Reset below informs
            // listeners instead.
            Items.Clear();
            foreach (T item in sorted)
                Items.Add(item);
            _sortProperty = prop;
            _sortDirection = direction;
            _isSorted = true;
            OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, -1));
        }

        protected override void RemoveSortCore()
        {
            // The current order stays as it is; only the sort state is cleared.
            _isSorted = false;
            _sortProperty = null;
        }
    }
}
