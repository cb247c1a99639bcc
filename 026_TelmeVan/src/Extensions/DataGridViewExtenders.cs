/*
 * Copies a grid's selected cells to the clipboard as Unicode text, with or without header text.
 */
using System.Windows.Forms;

namespace TelmeVan.Extensions
{
    public static class DataGridViewExtenders
    {
        public static void CopyToClipboard(this DataGridView dgv, bool includeHeaders = false)
        {
            if (dgv == null)
            { return; }

            // The copy mode is set on the grid itself and stays changed after this call.
            dgv.ClipboardCopyMode = (includeHeaders ? DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText : DataGridViewClipboardCopyMode.EnableWithoutHeaderText);

            DataObject o = dgv.GetClipboardContent();

            // When the grid produces no content, nothing is copied and the clipboard keeps its old
            // contents.
            if (o == null)
            { return; }

            Clipboard.SetText(o.GetData(DataFormats.UnicodeText).ToString());
        }
    }
}
