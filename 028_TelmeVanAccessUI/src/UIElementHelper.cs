using System;
using System.Windows;
using System.Windows.Media;
using TelmeVan.Access.Common;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    public static class UIElementHelper
    {
        /// <summary>
        /// Traverses the elements in the parent child relationship to find a matching object of the type requested.
        /// </summary>
        /// <typeparam name="T">The type of object you want to match.  Like comboBox in a situation you want all the actions from the button on the screen
        /// to be limited to the the child of the parent.</typeparam>
        /// <param name="child">the initial control from which to start. if you are in button_Click the parameter sender is the first control!</param>
        /// <returns>returns the first matching control, or null if none is found.</returns>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Globalization", "CA1305:Specify IFormatProvider", Justification = "Ok")]
        public static T TryFindParent<T>(this DependencyObject child) where T: DependencyObject
        {
            //get parent item
            DependencyObject parentObject = VisualTreeHelper.GetParent(child);
            
            //we've reached the end of the tree
            if(parentObject == null) return null;
            
            //check if the parent matches the type we're looking for
            T parent = parentObject as T;
            // Only visual parents are walked, and the starting element itself is never matched.
            // Returns the nearest ancestor of type T, or null at the root. GetParent throws for an
            // element that is not a Visual or Visual3D.
            if (parent != null)
            {
                return parent;
            }
            else
            {
                //use recursion to proceed with next level
                return TryFindParent<T>(parentObject);
            }
        }

        /// <summary>
        /// Depth-first search: each child's whole subtree is searched before its later siblings,
        /// and the start element itself is not checked. Returns null when nothing matches. An
        /// element whose template is not yet applied has no visual children to search.
        /// </summary>
        public static T TryFindChild<T>(DependencyObject parent) where T : DependencyObject
        {
            T ret = null;
            for (int i = 0; i < VisualTreeHelper.GetChildrenCount(parent); i++)
            {
                DependencyObject child = VisualTreeHelper.GetChild(parent, i);

                if (child != null)
                {
                    T childItem = child as T;
                    if (childItem != null)
                        ret = childItem;
                    else
                        ret = TryFindChild<T>(child);
                }
                else
                {
                    ret = null;
                }

                // Stops at the first hit. Without the break, a later sibling's null result would
                // overwrite the match.
                if (ret != null)
                    break;
            }
            return ret;
        }

        public static void HandleWizardDialogError()
        {
            // Always shows the same fixed text, whatever error occurred.
            MessageBox.Show(Constant.ExceptionFailUIProcessing, Constant.HeaderProcessingError, MessageBoxButton.OK, MessageBoxImage.Error);
        } 
    }
}
