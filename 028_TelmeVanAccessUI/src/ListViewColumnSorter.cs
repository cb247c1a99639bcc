/*
 * Orders WinForms ListView items by the text of one column, for use as a ListView's item comparer.
 * The caller sets SortColumn and Order before a sort. Compare then reads that subitem from both
 * rows and compares the two strings without regard to case. For descending order it flips the
 * sign.
 */
using System.Collections;
using System.Windows.Forms;

namespace TelmeVan.AccessUI
{
    public class ListViewColumnSorter : IComparer
    {
        private int ColumnToSort;
        private SortOrder OrderOfSort;
        private CaseInsensitiveComparer ObjectCompare;

        public ListViewColumnSorter()
        {
            // Initialize the column to '0'
            this.ColumnToSort = 0;

            // Initialize the sort order to 'none'
            this.OrderOfSort = SortOrder.None;

            // Initialize the CaseInsensitiveComparer object
            this.ObjectCompare = new CaseInsensitiveComparer();
        }



        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "0", Justification = "accounted for this.")]
        public int Compare(object x, object y)
        {
            int compareResult;
            ListViewItem listviewX, listviewY;

            // Cast the objects to be compared to ListViewItem objects
            listviewX = (ListViewItem)x;
            listviewY = (ListViewItem)y;

            // If the column index is past the owning list's columns, every pair compares equal and
            // the sort leaves the order unchanged.
            if(listviewX.ListView.Columns.Count > this.ColumnToSort)
            {
                // Rows with fewer subitems than the sort column get empty subitems appended, so
                // the index used below exists. This changes the items themselves. A short row then
                // sorts as empty text, so in ascending order it comes before any non-empty text.
                while (listviewX.SubItems.Count <= this.ColumnToSort)
                {
                    listviewX.SubItems.Add(string.Empty);
                }

                while (listviewY.SubItems.Count <= this.ColumnToSort)
                {
                    listviewY.SubItems.Add(string.Empty);
                }


                // Compare the two items
                compareResult = this.ObjectCompare.Compare(listviewX.SubItems[this.ColumnToSort].Text, listviewY.SubItems[this.ColumnToSort].Text);

                // Calculate correct return value based on object comparison
                if (this.OrderOfSort == SortOrder.Ascending)
                {
                    return compareResult;
                }
                else if (this.OrderOfSort == SortOrder.Descending)
                {
                    return (-compareResult);
                }
                else
                {
                    // SortOrder.None makes every pair equal, so a sort with this order moves
                    // nothing.
                    return 0;
                }
            }
            else
            {
                return 0;
            }
        }

        public int SortColumn
        {
            set
            {
                ColumnToSort = value;
            }
            get
            {
                return ColumnToSort;
            }
        }

        public SortOrder Order
        {
            set
            {
                OrderOfSort = value;
            }
            get
            {
                return OrderOfSort;
            }
        }
    }
}
