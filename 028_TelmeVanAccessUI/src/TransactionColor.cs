/*
 * Holds a foreground and background color pair, set at construction and changeable within the
 * assembly.
 */
using System.Drawing;


namespace TelmeVan.AccessUI
{
   class TransactionColor
   {
      internal TransactionColor(Color foreground, Color background)
      {
         this.Foreground = foreground;
         this.Background = background;
      }

      internal Color Foreground { get; set; }
      internal Color Background { get; set; }
   }
}
