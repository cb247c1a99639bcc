/*
 * Implementers expose their WinForms ToolStrip through one read-only property.
 */
using System.Windows.Forms;

namespace TelmeVan.Common.Windows.Forms
{
  public interface IToolStripAble
  {
    ToolStrip ToolStrip { get; }
  }
}
