/*
 * Pairs a display label with an integer value; converting the item to text yields only the label.
 */
namespace TelmeVan.Access.Common.ComboBoxItems
{
  public class IntegerComboBoxItem
  {
    public IntegerComboBoxItem(string display, int value)
    {
      Display = display;
      Value = value;
    }

    public string Display { get; set; }

    public int Value { get; set; }
    public override string ToString()
    {
      return Display;
    }
  }
}
