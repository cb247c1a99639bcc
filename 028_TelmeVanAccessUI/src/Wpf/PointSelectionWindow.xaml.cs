/*
 * Modal picker that returns one node from a list supplied by the caller. The constructor wraps
 * each node in a PointListItem, flagging the one that matches the current node. An optional type
 * description replaces the default title, caption and empty-selection message. The list is bound
 * on Loaded, filtered by a case-insensitive name search and sorted by clicking the Name header. OK
 * or a double-click on a row sets SelectedPoint and DialogResult true, while Cancel sets false.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using TelmeVan.AccessUI.Wpf.Controls;
using TelmeVan.AccessUI.Wpf.Helper;

namespace TelmeVan.AccessUI.Wpf
{
    /// <summary>
    /// Interaction logic for PointSelectionWindow.xaml
    /// </summary>
    public partial class PointSelectionWindow : Window
    {
        /// <summary>
        /// Together with _lastSortDirection, this remembers the last sort so a second click on the
        /// same header reverses it.
        /// </summary>
        private GridViewColumnHeader _lastSortHeader;
        private System.ComponentModel.ListSortDirection _lastSortDirection;
        /// <summary>
        /// Only the parameterized constructor sets this; after the parameterless one it stays null
        /// and the list shows nothing.
        /// </summary>
        private List<PointListItem> _allPoints;
        /// <summary>
        /// Null means the generic point wording is used for the title, caption and messages.
        /// </summary>
        private string _overrideTypeDescription;

        public PointSelectionWindow()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Chains to this() so InitializeComponent has created TxtCaption before it is set.
        /// </summary>
        public PointSelectionWindow(IEnumerable<Premisys.Node> points, Premisys.Node currentNode, string itemTypeDescription = null) : this()
        {
            _overrideTypeDescription = itemTypeDescription;

            if (_overrideTypeDescription != null)
            {
                Title = $"{_overrideTypeDescription} {Properties.Resources.Selection}";
                TxtCaption.Text = $"{Properties.Resources.Select} {_overrideTypeDescription}";
            }

            // fill select list
            _allPoints = points.Select(point =>
                new PointListItem(currentNode != null && 
                    currentNode.NameSpace_ID == point.NameSpace_ID && 
                    currentNode.Node_ID == point.Node_ID, 
                point)).ToList();
        }

        /// <summary>
        /// Stays null unless OK or a double-click on a row accepts a selection.
        /// </summary>
        public Premisys.Node SelectedPoint { get; private set; }

        private void Sort(string propertyName, System.ComponentModel.ListSortDirection sortDirection)
        {
            // Any earlier sort is removed, so only one sort key is active at a time.
            _listViewSourcePoints.Items.SortDescriptions.Clear();
            _listViewSourcePoints.Items.SortDescriptions.Add(new SortDescription(propertyName, sortDirection));
            _listViewSourcePoints.Items.Refresh();            
        }

        private PointListItem UpdateSelectedItem(MouseButtonEventArgs e)
        {
            // Hit-tests at the mouse position. A click outside any ListViewItem, such as on empty
            // space below the rows, clears the selection, so nothing is returned for it.
            HitTestResult r = VisualTreeHelper.HitTest(_listViewSourcePoints, e.GetPosition(_listViewSourcePoints));
            var item = UIElementHelper.TryFindParent<ListViewItem>(r.VisualHit);
            if (item == null)
            {
                _listViewSourcePoints.SelectedItem = null;
            }
            return _listViewSourcePoints.SelectedItem as PointListItem;
        }

        private void _searchControl_SearchLostFocus(object sender, RoutedEventArgs e)
        {
            // The filter is dropped but the search text is kept, so the full list shows while the
            // box still holds text.
            _listViewSourcePoints.Items.Filter = null;
            _listViewSourcePoints.Items.Refresh();
        }

        private void _searchControl_SearchTextChanged(object sender, TextChangedEventArgs e)
        {
            if (_searchControl.ControlText.Length == 0)
            {
                _listViewSourcePoints.Items.Filter = null;
                _listViewSourcePoints.Items.Refresh();
            }
            else
            {
                // Both sides are upper-cased, so "door" matches "Front Door"; the filter is
                // rebuilt on every keystroke.
                string filterString = _searchControl.ControlText.ToUpper();
                _listViewSourcePoints.Items.Filter = (item) =>
                    {             
                        PointListItem pItem = (PointListItem)item;
                        return pItem.Node.Name.ToUpper().Contains(filterString);
                    };
                _listViewSourcePoints.Items.Refresh();  
            }                  
        }

        [Localizable(false)]
        private void GridViewColumnHeader_Click(object sender, RoutedEventArgs e)
        {
            // Reacts only when the clicked element itself is a column header.
            if (e.OriginalSource is GridViewColumnHeader)
            {
                System.ComponentModel.ListSortDirection newSortDirection = System.ComponentModel.ListSortDirection.Ascending;
                GridViewColumnHeader columnHeader = (GridViewColumnHeader)e.OriginalSource;

                // A repeated click on the same header flips the direction, while a different
                // header always starts ascending.
                if (columnHeader == _lastSortHeader)
                {
                    if (_lastSortDirection == System.ComponentModel.ListSortDirection.Ascending)
                    {
                        newSortDirection = System.ComponentModel.ListSortDirection.Descending;
                    }
                    else
                    {
                        newSortDirection = System.ComponentModel.ListSortDirection.Ascending;
                    }
                }

                string sortBy = string.Empty;
                // The column is recognised by comparing its header text with the localized Name
                // resource; clicks on other columns do nothing. "Node.Name" is a property path on
                // PointListItem.
                if (columnHeader.Content?.ToString() == Properties.Resources.Name)
                {
                    sortBy = "Node.Name";
                }

                if (sortBy != string.Empty)
                {
                    Sort(sortBy, newSortDirection);

                    if (newSortDirection == System.ComponentModel.ListSortDirection.Ascending)
                    {
                        // Shows an up or down arrow template from the list's resources, and the
                        // previous header's arrow is cleared so only one column shows an arrow.
                        columnHeader.Column.HeaderTemplate = _listViewSourcePoints.Resources["HeaderTemplateArrowUp"] as DataTemplate;
                    }
                    else
                    {
                        columnHeader.Column.HeaderTemplate = _listViewSourcePoints.Resources["HeaderTemplateArrowDown"] as DataTemplate;
                    }
                    if (_lastSortHeader != null && _lastSortHeader != columnHeader)
                    {
                        _lastSortHeader.Column.HeaderTemplate = null;
                    }

                    _lastSortHeader = columnHeader;
                    _lastSortDirection = newSortDirection;
                }
            }
        }

        private void _buttonOk_Click(object sender, RoutedEventArgs e)
        {
            // OK without a selection leaves the window open and shows a message worded with the
            // type description when one was given.
            PointListItem selectedPoint = _listViewSourcePoints.SelectedItem as PointListItem;
            if (selectedPoint != null)
            {
                SelectedPoint = selectedPoint.Node;
                this.DialogResult = true;
                Close();
            }
            else
            {
                string msg = _overrideTypeDescription == null ? Access.Common.ResUI.Please_select_a_point_ 
                    : $"{Properties.Resources.Please_select_a} {_overrideTypeDescription}.";
                MessageBox.Show(msg, Access.Common.ResUI.Invalid_Selection, MessageBoxButton.OK, MessageBoxImage.Hand);
            }
        }

        private void _buttonCancel_Click(object sender, RoutedEventArgs e)
        {
            this.DialogResult = false;
            Close();
        }

        private void PointSelectionWindow_Loaded(object sender, RoutedEventArgs e)
        {
            // Bound here rather than in the constructor, after the window's content has loaded.
            _listViewSourcePoints.ItemsSource = _allPoints;
        }

        private void _listViewSourcePoints_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            // Double-clicking empty space clears the selection through UpdateSelectedItem, so it
            // does not close the window.
            var selectedPoint = UpdateSelectedItem(e);
            if (selectedPoint != null)
            {
                SelectedPoint = selectedPoint.Node;
                this.DialogResult = true;
                Close();
            }
        }

        private void _listViewSourcePoints_MouseUp(object sender, MouseButtonEventArgs e)
        {
            // Called for its side effect: a click on empty space deselects the current row.
            UpdateSelectedItem(e);
        }
    }
}
