using System;
using System.Windows.Forms;
using TelmeVan.Access.Common.DownloadStatus;
using TelmeVan.Access.Common.Properties;
using TelmeVan.Common;

namespace TelmeVan.Access.Common {
    /// <summary>
    /// Represents a log item for display in the log box or for output
    /// to a file.
    /// </summary>
    public class DownloadLogItem : IHtmlWritable {

        #region Properties
        /// <summary>
        /// The name of the log item.
        /// </summary>
        /// <param name="itemName">The name of the individual log item.</param>
        /// <returns>The name of the individual log item.</returns>
        public string ItemName { get; set; }

        /// <summary>
        /// Indicates whether or not the step succeeded.
        /// </summary>
        public bool Success { get; set; }
        #endregion

        #region Variables
        /// <summary>
        /// Colors and fonts are read from LogSettings when each item is created, so later changes
        /// to the settings affect only newer items.
        /// </summary>
        private int _fontSize = LogSettings.Default.ItemFontSize;
        private string _fontName = LogSettings.Default.ItemFont;
        private System.Drawing.Color _successColor = LogSettings.Default.SuccessColor;
        private System.Drawing.Color _failedColor = LogSettings.Default.FailedColor;
        #endregion

        #region Constructors
        public DownloadLogItem( string itemName, bool success ) {
            ItemName = itemName;
            Success = success;
        }
        #endregion

        #region IHtmlWritable
        /// <summary>
        /// An item row has four cells: two empty ones that indent it under its subheader, the name,
        /// then the result.
        /// </summary>
        public string WriteHtmlDetail() {
            var success = string.Empty;

            if( Success ) {
                success = WriteSuccessCell();
            } else {
                success = WriteFailedCell();
            }

            return HtmlHelper.Row( new string[] { HtmlHelper.Cell(), HtmlHelper.Cell(), WriteNameCell(), success } );
        }

        public string WriteHtmlSummary() {
            // Items render the same at both levels; in summary mode DownloadSubHeader never asks
            // its items for output, so this is reached only through detail rendering.
            return WriteHtmlDetail();
        }

        private string WriteNameCell() {
            var fontColor = _successColor;

            if( !Success ) {
                fontColor = _failedColor;
            }

            // The name cell takes the color of the result, so failed items stand out even without
            // the result cell.
            return HtmlHelper.Cell( HtmlHelper.Span( ItemName, _fontSize, fontColor, _fontName),
                2, 1, HorizontalAlignment.Left, HtmlTableVerticalAlignment.Middle);
        }

        private string WriteSuccessCell() {
            return HtmlHelper.Cell( HtmlHelper.Span( Resources.SUCCESS,
                _fontSize, _successColor, _fontName), HorizontalAlignment.Right);
        }

        private string WriteFailedCell() {
            return HtmlHelper.Cell( HtmlHelper.Span(Resources.FAILED,
                _fontSize, _failedColor, _fontName), HorizontalAlignment.Right);
        }
        #endregion
    }
}
