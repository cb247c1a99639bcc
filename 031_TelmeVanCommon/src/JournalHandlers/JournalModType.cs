/*
 * Journal change kinds Add, Change and Delete, stored as 16-bit short.
 */
namespace TelmeVan.Common.JournalHandlers
{
  public enum JournalModType : short
  {
    Add = 0,
    Change = 1,
    Delete = 2
  }
}
