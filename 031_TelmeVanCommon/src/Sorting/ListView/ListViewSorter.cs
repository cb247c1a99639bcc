/*
 * Orders ListView rows by the text of one sub-item column, SortColumn. Each comparison goes to the
 * IListViewComparer registered for that column, together with the current SortingOrder. Setting
 * SortColumn to the column already set flips the direction, and setting a new column resets it to
 * ascending. The result is -1 when either object is not a ListViewItem, no comparer is registered,
 * or the comparer throws.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TelmeVan;

namespace TelmeVan.Common.Sorting.ListView
{
    public class ListViewSorter : System.Collections.IComparer
    {
        private int _SortColumn;
        private System.Windows.Forms.SortOrder _SortingOrder;
        private Dictionary<int, IListViewComparer> _SortMapColumnToComparer;

        public int SortColumn
        {
            get
            {
                return _SortColumn;
            }

            set
            {
                // Example: a new sorter starts at column 0, Descending. Setting 0 gives Ascending.
                // Setting 2 then gives Ascending. Setting 2 again gives Descending.
                if (_SortColumn != value)
                {
                    _SortingOrder = System.Windows.Forms.SortOrder.Ascending;
                }
                else
                {
                    if (_SortingOrder == System.Windows.Forms.SortOrder.Ascending)
                    {
                        _SortingOrder = System.Windows.Forms.SortOrder.Descending;
                    }
                    else
                    {
                        _SortingOrder = System.Windows.Forms.SortOrder.Ascending;
                    }
                }

                _SortColumn = value;
            }
        }

        public System.Windows.Forms.SortOrder SortingOrder
        {
            get
            {
                return _SortingOrder;
            }

            set
            {
                _SortingOrder = value;
            }
        }

        public Dictionary<int, IListViewComparer> SortMapColumnToComparer
        {
            get
            {
                return _SortMapColumnToComparer;
            }

            set
            {
                _SortMapColumnToComparer = value;
            }
        }

        public ListViewSorter()
        {
            _SortColumn = 0;
            // Starting at Descending means the first click on column 0 toggles the order to
            // Ascending.
            _SortingOrder = System.Windows.Forms.SortOrder.Descending;
            _SortMapColumnToComparer = new Dictionary<int, IListViewComparer>();
        }

        public ListViewSorter(Dictionary<int, IListViewComparer> mapColumnToComparer)
        {
            _SortColumn = 0;
            _SortingOrder = System.Windows.Forms.SortOrder.Descending;
            // The caller's dictionary is stored by reference, so entries the caller adds or
            // removes later, and calls to Add or Clear, act on that same dictionary.
            _SortMapColumnToComparer = mapColumnToComparer;
        }

        public void Add(int column, IListViewComparer comparer)
        {
            // A duplicate column is ignored, so the first comparer registered for a column stays
            // in use.
            if (!_SortMapColumnToComparer.ContainsKey(column))
            {
                _SortMapColumnToComparer.Add(column, comparer);
            }
        }

        public void Clear()
        {
            _SortMapColumnToComparer.Clear();
        }

        public int Compare(object x, object y)
        {
            if(!(x is System.Windows.Forms.ListViewItem) || !(y is System.Windows.Forms.ListViewItem))
            {
                return -1;
            }

            System.Windows.Forms.ListViewItem itemX = (System.Windows.Forms.ListViewItem)x;
            System.Windows.Forms.ListViewItem itemY = (System.Windows.Forms.ListViewItem)y;
            
            try
            {
                if (this._SortMapColumnToComparer.ContainsKey(_SortColumn))
                {
                    IListViewComparer comparer = this._SortMapColumnToComparer[_SortColumn];
                    // If SortColumn is past an item's sub-item count, the indexer throws, and the
                    // catch below turns that into -1.
                    return comparer.Compare(_SortingOrder, itemX.SubItems[_SortColumn].Text, itemY.SubItems[_SortColumn].Text);
                }

                // A column with no registered comparer gives -1 for every pair.
                return -1;
            }
            catch
            {
                // Any exception from a comparer is logged and treated as "less than", so the sort
                // continues instead of failing.
                AppContext.One.Logger.Log("Comparer failed.");
                return -1;
            }

        }
    }
}
