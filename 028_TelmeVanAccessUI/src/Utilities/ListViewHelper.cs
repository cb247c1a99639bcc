using System;
using System.Windows.Forms;

namespace TelmeVan.AccessUI.Utilities
{
    /// <summary>
    /// Moves the first selected item of a ListView up or down one position by swapping it with its
    /// neighbour.
    /// </summary>
    public class ListViewHelper
    {
        #region Reorder Items
        ///<summary>
        ///MoveItemUp
        ///</summary>
        ///<remarks>
        /// Moves a the Selected Item Up in the given ListView
        ///</remarks>
        public static void MoveItemUp(ref ListView lstView)
        {
            // ' If there are Items in the ListView and one of them is Selected...
            if ((lstView.SelectedItems.Count > 0))
            {//Check if we are not already the first item here.


                // Only the first selected item is moved; other selections stay where they are.
                int intCurrentIndex = lstView.SelectedItems[0].Index;

                if ((intCurrentIndex.Equals(0)))
                { //' Do nothing...
                    return;
                }

                int intNewIndex = (intCurrentIndex - 1);

                SwitchItems(intCurrentIndex, intNewIndex, ref lstView);

                // Scrolls so the moved item stays in view.
                lstView.EnsureVisible(intNewIndex);
            }
        }

        ///<summary>
        ///MoveItemDown
        ///</summary>
        ///<remarks>
        /// Moves a the Selected Item Down in the given ListView
        ///</remarks>
        public static void MoveItemDown(ref ListView lstView)
        {
            // ' If there are Items in the ListView and one of them is Selected...
            if ((lstView.SelectedItems.Count > 0))
            {//Check if we are not already the last item here.


                int intCurrentIndex = lstView.SelectedItems[0].Index;

                if ((intCurrentIndex.Equals(lstView.Items.Count - 1)))
                { //' Do nothing...
                    return;
                }

                int intNewIndex = (intCurrentIndex + 1);

                SwitchItems(intCurrentIndex, intNewIndex, ref lstView);

                lstView.EnsureVisible(intNewIndex);
            }
        }


        ///<summary>
        ///SwitchItems
        ///</summary>
        ///<remarks>
        ///Swaps two Items in a given ListView
        ///</remarks>
        private static void SwitchItems(int CurrentIndex, int NewIndex, ref ListView lstView)
        {
            //' Use "Try"-Block to catch runtime Errors...
            try
            {
                // 'This will make the Items appear all at once, or it is slow as hell.
                // ' Sadly though, this function isn't bullet proof.
                // ' Sometimes the Listview may stay 'locked' after calling this function.

                lstView.BeginUpdate();

                // Clones are stored because an item can belong to only one ListView, so the
                // originals cannot be put back in directly.
                ListViewItem CurrentItem = (ListViewItem)lstView.Items[CurrentIndex].Clone();
                ListViewItem NewItem = (ListViewItem)lstView.Items[NewIndex].Clone();

                // ' Switch the two items. It's that easy :)
                lstView.Items[CurrentIndex] = NewItem;
                lstView.Items[NewIndex] = CurrentItem;

                // 'Update Display, set last item as selected...
                lstView.Items[NewIndex].Selected = true;
                // If an exception is thrown before this, EndUpdate is skipped and the list can
                // stay locked from drawing.
                lstView.EndUpdate();
            }
            catch (Exception ex)
            {
                // ' Exception-Handling
                bool rethrow = AppContext.One.ExHandler.Handle(ex);
                if (rethrow) throw;
            }
        }
        #endregion



    }

}
