/*
 * Defines three commands numbered from one, so zero matches none of them.
 */
namespace TelmeVan.Common.Enums
{
  public enum Command
  {
    Add = 1,
    Block = 2,
    Replace = 3
  }
}
