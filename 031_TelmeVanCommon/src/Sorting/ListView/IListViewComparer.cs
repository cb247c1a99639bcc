/*
 * Compares two list view items under the given WinForms sort order.
 */
using System.Windows.Forms;

namespace TelmeVan.Common.Sorting.ListView
{
  public interface IListViewComparer
  {
    int Compare(SortOrder sortingOrder, object x, object y);
  }
}
