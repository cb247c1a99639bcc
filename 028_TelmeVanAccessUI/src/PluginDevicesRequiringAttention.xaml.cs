/*
 * Shows, in a WPF window, the plugin devices that the shared PluginDeviceStateManager reports as
 * needing attention, and keeps that list current while the window is open. The constructor copies
 * the manager's list into PluginDevices and subscribes to the manager's status-changed event. Each
 * event rebuilds the collection on the window's dispatcher thread. Window_Closed unsubscribes, so
 * the singleton manager stops calling into a closed window. Clicking a column header sorts the
 * list's default collection view by that column's bound property. Repeated clicks on the same
 * header toggle the direction, and an arrow template moves to the sorted header.
 */
using TelmeVan.Ui.Threading;
using System;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;


namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Interaction logic for PluginDevicesRequiringAttention.xaml
    /// </summary>
    public partial class PluginDevicesRequiringAttention : Window
    {
        /// <summary>
        /// Header of the current sort column, or null before any sort. It is used to toggle
        /// direction and to remove its arrow when another header is chosen.
        /// </summary>
        GridViewColumnHeader _lastHeaderClicked = null;
        /// <summary>
        /// Direction of the last sort; it is read only when the same header is clicked again.
        /// </summary>
        System.ComponentModel.ListSortDirection _lastDirection = System.ComponentModel.ListSortDirection.Ascending;

        public ObservableCollection<PluginDevice> PluginDevices { get; set; }

        public PluginDevicesRequiringAttention()
        {
            InitializeComponent();

            PluginDeviceStateManager.Instance.PluginDeviceThatRequiresAttentionStatusChanged +=
                PluginDeviceStateManager_PluginDevicesThatRequireAttentionStatusChanged;

            // The collection is a copy. Later changes reach it only through the status-changed
            // handler, which clears it and re-adds every device.
            this.PluginDevices = new ObservableCollection<PluginDevice>(PluginDeviceStateManager.Instance.PluginDevicesThatRequireAttention);
            this.PluginDevices.CollectionChanged += PluginDevices_CollectionChanged;
        }


        [System.ComponentModel.Localizable(false)]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "0", Justification = "We are only testing for changes."), System.Diagnostics.CodeAnalysis.SuppressMessage("Globalization", "CA1303:Do not pass literals as localized parameters", MessageId = "System.Diagnostics.Trace.WriteLine(System.String)", Justification = "We don't want to localize this debug message that nobody but engineering will use to determine possible issues with settings strings."), System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2208:InstantiateArgumentExceptionsCorrectly", Justification = "Pass instance of string as first parameter.")]
        private static void PluginDevices_CollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            // Only writes a trace line. During a rebuild it fires once for the Clear and once for
            // each Add.
            Trace.WriteLine("collection changed");
        }

        private void PluginDeviceStateManager_PluginDevicesThatRequireAttentionStatusChanged(object sender, PluginDeviceThatRequiresAttentionStatusChangedEventArgs e)
        {
             // Invoke runs the rebuild synchronously on the thread that owns the window, whichever
             // thread raised the event. A null or empty manager list leaves the collection
             // cleared.
             Dispatcher.Invoke(new Action(() =>
            {
                // Clear any prev.
                this.PluginDevices.Clear();

                // Try to re-populate
                if (PluginDeviceStateManager.Instance.PluginDevicesThatRequireAttention != null
                && PluginDeviceStateManager.Instance.PluginDevicesThatRequireAttention.Count > 0)
                {
                    foreach (var plugin in PluginDeviceStateManager.Instance.PluginDevicesThatRequireAttention)
                    {
                        this.PluginDevices.Add(plugin);
                    }
                }
            }));
        }

        private void _buttonOK_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        private void Window_Closed(object sender, EventArgs e)
        {
            PluginDeviceStateManager.Instance.PluginDeviceThatRequiresAttentionStatusChanged -=
                PluginDeviceStateManager_PluginDevicesThatRequireAttentionStatusChanged;
        }


        [System.ComponentModel.Localizable(false)]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Globalization", "CA1303:Do not pass literals as localized parameters", MessageId = "System.Diagnostics.Trace.WriteLine(System.String)", Justification = "We don't want to localize this debug message that nobody but engineering will use to determine possible issues with settings strings.")]
        private void GridViewColumnHeaderClickedHandler(object sender, RoutedEventArgs e)
        {
            // Clicks whose source is not a column header give null and are ignored. The padding
            // header fills the space to the right of the last column and has no column to sort.
            var header = e.OriginalSource as GridViewColumnHeader;

            if (header != null && header.Role != GridViewColumnHeaderRole.Padding)
            {
                System.ComponentModel.ListSortDirection direction;
                // A new header always starts ascending; clicking the same header again flips the
                // previous direction. For example, a first click sorts ascending, a second
                // descending and a third ascending again.
                if (header != _lastHeaderClicked)
                {
                    direction = System.ComponentModel.ListSortDirection.Ascending;
                }
                else
                {
                    if (_lastDirection == System.ComponentModel.ListSortDirection.Ascending)
                    {
                        direction = System.ComponentModel.ListSortDirection.Descending;
                    }
                    else
                    {
                        direction = System.ComponentModel.ListSortDirection.Ascending;
                    }
                }

                var binding = header.Column.DisplayMemberBinding as System.Windows.Data.Binding;
                // A column shown through a cell template instead of DisplayMemberBinding has no
                // path to sort by. The click then does nothing, and the last header and direction
                // stay unchanged.
                if (binding == null || binding.Path == null)
                {
                    return;
                }

                // The binding path is the property name given to SortDescription, so the sort
                // works on the bound data objects, not on the displayed text.
                var sortBy = binding.Path.Path;

                Sort(sortBy, direction);

                if (direction == System.ComponentModel.ListSortDirection.Ascending)
                {
                    // The arrow templates are looked up by key in the window's resources.
                    header.Column.HeaderTemplate =
                      Resources["HeaderTemplateArrowUp"] as DataTemplate;
                }
                else
                {
                    header.Column.HeaderTemplate =
                      Resources["HeaderTemplateArrowDown"] as DataTemplate;
                }

                // Remove arrow from previously sorted header
                if (_lastHeaderClicked != null && _lastHeaderClicked != header)
                {
                    // Clearing the template restores the default header look for the column that
                    // lost the sort.
                    _lastHeaderClicked.Column.HeaderTemplate = null;
                }

                _lastHeaderClicked = header;
                _lastDirection = direction;
            }
        }

        private void Sort(string sortBy, System.ComponentModel.ListSortDirection direction)
        {
            // The default view is shared by every control bound to the same source, so this sort
            // shows wherever that collection appears. Clearing first keeps only one sort key, and
            // Refresh applies it at once.
            var dataView = System.Windows.Data.CollectionViewSource.GetDefaultView(_listViewPluginDevices.ItemsSource);

            dataView.SortDescriptions.Clear();
            var sortDescription = new System.ComponentModel.SortDescription(sortBy, direction);
            dataView.SortDescriptions.Add(sortDescription);
            dataView.Refresh();
        }
    }
}
