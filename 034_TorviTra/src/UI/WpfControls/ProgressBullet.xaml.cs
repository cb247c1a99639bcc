/*
 * Code-behind for a WPF user control whose constructor only loads its markup.
 */
using System.Windows.Controls;

namespace TorviTra.UI.WpfControls
{
	public partial class ProgressBullet: UserControl
    {
        public ProgressBullet()
        {
            InitializeComponent();
        }
    }
}
