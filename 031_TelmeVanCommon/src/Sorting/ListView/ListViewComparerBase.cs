/*
 * Base class for per-column list-view comparers. A subclass first stores the pair of values, then
 * compares them, and this class applies the sort direction.
 */
namespace TelmeVan.Common.Sorting.ListView
{
    public abstract class ListViewComparerBase : IListViewComparer
    {
        public abstract bool SetComparerComparee(object x, object y);

        public abstract int Compare();

        public int Compare(System.Windows.Forms.SortOrder sortingOrder, object x, object y)
        {
            // The values must be stored before the parameterless Compare runs, because Compare
            // reads only that stored state. If conversion fails, -1 is returned.
            if (!this.SetComparerComparee(x, y))
            {
                return -1;
            }

            if (sortingOrder == System.Windows.Forms.SortOrder.Ascending)
            {
                return this.Compare();
            }
            else if (sortingOrder == System.Windows.Forms.SortOrder.Descending)
            {
                return -1 * this.Compare();
            }
            else
            {
                // SortOrder.None falls through to here and sorts the same as Ascending.
                return this.Compare();
            }
        }
    }
}
