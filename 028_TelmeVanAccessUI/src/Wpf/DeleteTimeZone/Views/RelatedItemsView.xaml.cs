/*
 * Hosts the related items list and clears any selection as soon as it is made, so rows can be
 * viewed but never stay selected.
 */
using System.Windows;
using System.Windows.Controls;

namespace TelmeVan.AccessUI.Wpf.DeleteTimeZone.Views
{
    /// <summary>
    /// Interaction logic for RelatedItemsView.xaml
    /// </summary>
    public partial class RelatedItemsView : UserControl
    {
        public RelatedItemsView()
        {
            InitializeComponent();
        }

        private void ListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            var list = sender as ListView;
            if (list != null)
                list.SelectedItems.Clear();
        }
    }
}
