/*
 * A data grid that keeps double buffering on, except while a button pressed over a column header
 * is held down; any button release turns buffering back on.
 */
using System;
using System.Windows.Forms;

namespace TelmeVan.AccessUI
{
   public class OptimizedDataGridView : DataGridView
   {
      public OptimizedDataGridView() 
      {
         this.DoubleBuffered = true;
      }

      protected override void OnMouseDown(MouseEventArgs e)
      {
         base.OnMouseDown(e);

         var hit = this.HitTest(e.X, e.Y);
         if (hit.Type == DataGridViewHitTestType.ColumnHeader)
            this.DoubleBuffered = false;
      }

      protected override void OnMouseUp(MouseEventArgs e)
      {
         base.OnMouseUp(e);
         // The check avoids resetting the property when buffering is already on.
         if (!this.DoubleBuffered)
            this.DoubleBuffered = true;
      }
   }
}
