/*
 * Moves the first selected item of a ListView one place up or down by swapping it with its
 * neighbour. Both move methods stop early at the edge of the list, call SwitchItems to swap the
 * two items, and then scroll so the moved item is visible. The ListView can be swapped through the
 * property, and each call acts on whichever view is set at that moment.
 */
using System;
using System.Windows.Forms;

namespace TelmeVan.Common.Windows.Forms
{
    /// <summary>
    /// This class provides convenient methods for moving items in a ListView
    /// control up and down.
    /// </summary>
    public class ListViewHelper
    {
        #region Variables
        private ListView _listView;
        #endregion
        #region Constructors
        public ListViewHelper(ListView lv)
        {
            _listView = lv;
        }
        #endregion
        #region Properties
        public ListView ListView
        {
            get{ return _listView; }
            set{ _listView = value; }
        }
        #endregion
        #region Methods
        public void MoveSelectedItemUp()
        {
            // Only the first selected item moves. With nothing selected, the call does nothing.
            if (_listView.SelectedItems.Count > 0)
            {
                int currentIndex = _listView.SelectedItems[0].Index;

                // If it's already at the top, can't go any further
                if (currentIndex.Equals(0))
                    return;

                int newIndex = currentIndex - 1;
                SwitchItems(currentIndex, newIndex);
                // Example: an item at index 3 swaps with index 2, and the view scrolls so that
                // index 2 is shown.
                _listView.EnsureVisible(newIndex);
            }
        }
        public void MoveSelectedItemDown()
        {
            if (_listView.SelectedItems.Count > 0)
            {
                int currentIndex = _listView.SelectedItems[0].Index;

                // If it's at the bottom already, don't go any further
                if (currentIndex.Equals(_listView.Items.Count-1))
                    return;

                int newIndex = currentIndex + 1;
                SwitchItems(currentIndex, newIndex);
                _listView.EnsureVisible(newIndex);
            }
        }
        private void SwitchItems(int currentIndex, int newIndex)
        {
            try
            {
                _listView.BeginUpdate();

                // The code stores clones because a ListViewItem already in the list cannot also be
                // placed at a second index.
                ListViewItem currentItem = (ListViewItem)_listView.Items[currentIndex].Clone();
                ListViewItem newItem = (ListViewItem)_listView.Items[newIndex].Clone();

                _listView.Items[currentIndex] = newItem;
                _listView.Items[newIndex] = currentItem;
                // The selection is set on the item at its new index, so repeated calls keep moving
                // the same item.
                _listView.Items[newIndex].Selected = true;

                _listView.EndUpdate();
            }
            catch (Exception _ex)
            {
                // The application's handler decides the outcome: the exception is rethrown only
                // when Handle returns true, and otherwise it is absorbed.
                if (AppContext.One.ExHandler.Handle(_ex))
                    throw;
            }
        }
        #endregion
    }
}
