using System.Windows.Forms;

namespace TelmeVan.Common.UserControls
{
  /// <summary>The checked list box of the transaction filter dialogs.</summary>
  public class EnhancedCheckedListBoxControl : CheckedListBox
  {
  }
}
