/*
 * Implementers expose their WinForms MenuStrip through one read-only property.
 */
using System.Windows.Forms;

namespace TelmeVan.Common.Windows.Forms
{
  public interface IMenuStripAble
  {
    MenuStrip MenuStrip { get; }
  }
}
