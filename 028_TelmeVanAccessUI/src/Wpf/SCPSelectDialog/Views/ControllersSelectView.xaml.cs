/*
 * Clears the selection of any list view that raises SelectionChanged into this control's handler,
 * so its rows stay display-only.
 */
using System.Windows.Controls;

namespace TelmeVan.AccessUI.Wpf.SCPSelectDialog.Views
{
    /// <summary>
    /// Interaction logic for ControllersSelectView.xaml
    /// </summary>
    public partial class ControllersSelectView : UserControl
    {
        public ControllersSelectView()
        {
            InitializeComponent();
        }

        private void ListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ListView lv = sender as ListView;
            if (lv != null)
            {
                // Clearing raises SelectionChanged again, but with nothing left selected the
                // second pass changes nothing, so this does not loop.
                lv.SelectedItems.Clear();
            }
        }
    }
}
