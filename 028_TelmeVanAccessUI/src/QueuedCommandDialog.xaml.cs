/*
 * Window that lists the queued command items handed to it through Items; each assignment refills
 * the _lstCommands list.
 */
using TelmeVan.Ui.Threading;
using System.Collections.Generic;
using System.Windows;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Interaction logic for QueuedCommandDialog.xaml
    /// </summary>
    public partial class QueuedCommandDialog : Window
    {
        private List<QueuedCommandDisplayItem> _items;
        public QueuedCommandDialog()
        {
            InitializeComponent();
            this._items = new List<QueuedCommandDisplayItem>();
        }

        /// <summary>
        /// Only the setter refreshes the display. Adding to the returned list does not change what
        /// is shown.
        /// </summary>
        public List<QueuedCommandDisplayItem> Items { get { return this._items; } set { this._items = value; RefreshList(); } }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {

        }

        private void RefreshList()
        {
            this._lstCommands.Items.Clear();
            foreach (var item in this._items)
            {
                this._lstCommands.Items.Add(item);
            }
        }

        private void _btnClose_Click(object sender, RoutedEventArgs e)
        {
            // Drops only this dialog's reference before closing; the caller's list itself is not
            // changed.
            _items = null;
            this.Close();
        }
    }
}
