using System;
using System.Collections.Generic;

using System.Windows.Forms;


namespace TelmeVan.AccessUI.Utilities
{
    /// <remarks>
    /// This class just helps to manage ListBoxes.
    /// It moves items from one ListBox to another.
    /// </remarks>
    public class ListBoxHelper
    {


        #region "Transfer Functions"

        ///<summary>
        ///MoveAllItems
        ///</summary>
        ///<remarks>
        ///This function moves all items from listbox1 to listbox2.
        ///If maxitems is reached, remaining items will remain in listbox1
        ///</remarks>
        ///<returns>Boolean indicating whether not all items fit</returns>
        public static bool MoveAllItems(ref ListBox ListBoxPitcher, ref ListBox ListBoxCatcher, int MaxItemsInCatcher)
        {
            // Passing int.MinValue as the limit means no limit.
            const int INTnoIndex = int.MinValue;
            bool blReturn = false;
            //' This makes the items appear all at once, or it is slow as hell, depending on how many items are put in the list
            ListBoxCatcher.BeginUpdate();
            // Both lists stay in update mode until the end so the items appear together instead of
            // redrawing per item.
            ListBoxPitcher.BeginUpdate();
            //' If there are Items in the ListBox...
            if (ListBoxPitcher.Items.Count > 0)
            {
                //' Check if the Amount of Items of the two Lists together exceeds the Maximum of the second List
                if (MaxItemsInCatcher == INTnoIndex || ListBoxPitcher.Items.Count + ListBoxCatcher.Items.Count <= MaxItemsInCatcher)
                {
                    // Move all items from source to destination; clear the source
                    ListBoxCatcher.Items.AddRange(ListBoxPitcher.Items);
                    // The source is cleared only after AddRange has copied its items into the
                    // catcher.
                    ListBoxPitcher.Items.Clear();

                    // Select last item
                    ListBoxPitcher.SelectedIndex = ListBoxPitcher.Items.Count - 1;
                    // The source is empty here, so its selection becomes -1, which clears it.
                    ListBoxCatcher.SelectedIndex = ListBoxCatcher.Items.Count - 1;

                    blReturn = false; // Return False: Everything fit.

                }
                else
                {
                    // Not everything fits... 
                    //
                    // Determine num of objects allowed in destination
                    int intNumToCopy = MaxItemsInCatcher - ListBoxCatcher.Items.Count;
                    // Limit 10 with 7 in the catcher and 5 in the source moves 3 and keeps 2 in
                    // the source, in their original order.
                    int intNumToMove = ListBoxPitcher.Items.Count - intNumToCopy;
                    int intStartOfMove = intNumToCopy;

                    // If the catcher already holds more than the limit, this count is negative and
                    // the array allocation throws.
                    object[] nullItemCopy = new object[intNumToCopy];
                    object[] nullItemMove = new object[intNumToMove];
                    // A snapshot is taken because the source is cleared before the remaining items
                    // are added back.
                    object[] nullAllItems = new object[ListBoxPitcher.Items.Count];

                    //   Copy all original items to temporary location
                    ListBoxPitcher.Items.CopyTo(nullAllItems, 0);

                    //   Copy all items that are to be moved 
                    System.Array.Copy(nullAllItems, 0, nullItemCopy, 0, intNumToCopy);
                    ListBoxCatcher.Items.AddRange(nullItemCopy);
                    ListBoxPitcher.Items.Clear();

                    //   Copy all items that remain in the source
                    System.Array.Copy(nullAllItems, intStartOfMove, nullItemMove, 0, intNumToMove);
                    ListBoxPitcher.Items.AddRange(nullItemMove);

                    // Return True to indicate that items wouldn't all fit...
                    blReturn = true;
                }

            }
            // Update display
            ListBoxCatcher.EndUpdate();
            ListBoxPitcher.EndUpdate();
            // True means some items were left in the source because the limit was reached.
            return blReturn;
        }

        public static void MoveAllItems(ref ListBox ListViewPitcher, ref ListBox ListViewCatcher)
        {
            // Int32.MaxValue works as no limit unless the two lists together hold that many.
            MoveAllItems(ref ListViewPitcher, ref ListViewCatcher, Int32.MaxValue);
        }

        ///<summary>
        ///MoveSingleItem
        ///</summary>
        ///<remarks>
        ///This function moves the selected item from listbox1 to listbox2.
        ///If maxitems is reached, the item remains in listbox1
        ///</remarks>
        ///<returns>moveSucess = false if the destination wasn't full</returns>
        public static bool MoveSingleItem(ref ListBox ListBoxPitcher, ref ListBox ListBoxCatcher, int MaxItemsinCatcher)
        {
            // Despite the name, true means the catcher was full and nothing moved; false is
            // returned after a move or when nothing is selected.
            bool moveSucess=false;
            
            //'If there are Items in the ListBox1 and Items are Selected...
            if ((ListBoxPitcher.Items.Count > 0) && (ListBoxPitcher.SelectedItems.Count > 0))
            {//'Get the index of the item we are transferring down
                // Saved before removal so the item now in that position, or the one before it if
                // it was the last, gets selected.
                int intSelectedIndex = ListBoxPitcher.SelectedIndex;

                //Only push the item if the catcher isn't already full
                if (ListBoxCatcher.Items.Count < MaxItemsinCatcher)
                {
                    // Copy from Source(ListBox1) to Destination(ListBox2)
                    ListBoxCatcher.Items.Add(ListBoxPitcher.SelectedItem);
                    //Select the last item (the one we just added)
                    ListBoxCatcher.SelectedIndex = ListBoxCatcher.Items.Count - 1;

                    // Remove item from source (ListBox1) and reset index
                    ListBoxPitcher.Items.RemoveAt(ListBoxPitcher.SelectedIndex);
                    //Ensure the pitelist still has items to select
                    if (ListBoxPitcher.Items.Count > 0)
                    {
                        //Select the  Item opposite the one we just transfered
                        if (ListBoxPitcher.Items.Count > intSelectedIndex)
                        { ListBoxPitcher.SelectedIndex = intSelectedIndex; }
                        else
                        { ListBoxPitcher.SelectedIndex = intSelectedIndex - 1; }
                    }

                    moveSucess = false;
                }
                else
                {
                    //We already fill up the catacher, cannot move it
                    moveSucess = true;

                }
            }
            // Only the first selected item moves, even in a multi-select list.
            return moveSucess;
        }

        /// <summary>
        /// Int32.MaxValue means no limit on the catcher.
        /// </summary>
        public static void MoveSingleItem(ref ListBox ListBoxPitcher, ref ListBox ListBoxCatcher)
        {
            MoveSingleItem(ref ListBoxPitcher, ref ListBoxCatcher, Int32.MaxValue);
        }

        #endregion


    }
}
