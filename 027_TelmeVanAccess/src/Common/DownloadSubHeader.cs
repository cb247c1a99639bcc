/*
 * Holds one titled group of pass/fail log items and renders it as HTML table rows. Detail output
 * is a title row, then one row per item, then a two-row footer. Summary output is only the footer.
 * The footer shows the title with a summary suffix and the success count. The failure count
 * appears only when at least one item failed. Items is public and is filled from outside through
 * its Add method.
 */
using System;
using System.Collections.ObjectModel;
using System.Windows.Forms;
using System.Text;
using TelmeVan.Access.Common.Properties;
using TelmeVan.Access.Common.DownloadStatus;
using TelmeVan.Common;

namespace TelmeVan.Access.Common {
    public class DownloadSubHeader : IHtmlWritable {

        #region Properties
        public Collection<DownloadLogItem> Items { get; set; }
        #endregion

        #region Variables
        private string _headerTitle;
        private string _footerTitle;
        private int _headerFontSize = LogSettings.Default.SubFontSize;
        private string _headerFontName = LogSettings.Default.SubHeadingFont;
        private string _footerFontName = LogSettings.Default.SubFooterFont;
        private System.Drawing.Color _headerColor = LogSettings.Default.SubColor;
        private System.Drawing.Color _successColor = LogSettings.Default.SuccessColor;
        private System.Drawing.Color _failedColor = LogSettings.Default.FailedColor;
        #endregion

        #region Constructors

        public DownloadSubHeader(string headerTitle) {
            _headerTitle = headerTitle;
            // The footer label is the header title followed by the localized summary suffix.
            _footerTitle = headerTitle + Resources._Summary;

            Items = new Collection<DownloadLogItem>();
        }
        #endregion

        #region IHtmlWritable
        public string WriteHtmlDetail() {
            // Order matters: the title row comes first, then the item rows, then the totals.
            return WriteHeader() + WriteItems() + WriteFooter();
        }

        public string WriteHtmlSummary() {
            return WriteFooter();
        }

        private string WriteHeader() {
            return HtmlHelper.Row(new string[]{
                HtmlHelper.Cell(),
                HtmlHelper.Cell(HtmlHelper.Span( _headerTitle,
                    _headerFontSize, _headerColor, _headerFontName), 4)
            });
        }

        private string WriteFooter() {
            var footerTitle = HtmlHelper.Span(_footerTitle,
                _headerFontSize, _headerColor, _headerFontName);

            var footer = HtmlHelper.Cell(footerTitle, 2, 2, HorizontalAlignment.Left, HtmlTableVerticalAlignment.Middle);

            //successes
            var successNumberString = HtmlHelper.Span(TotalSuccesses().ToString(),
                _headerFontSize, _successColor, _footerFontName);

            var successNumber = HtmlHelper.Cell(successNumberString, HorizontalAlignment.Right);

            var successTitle = HtmlHelper.Cell(HtmlHelper.Span(Resources.Successes_,
                _headerFontSize, _successColor, _footerFontName), HorizontalAlignment.Right);
            // These default to empty cells, so the second footer row keeps three cells even when
            // nothing failed.
            var failedNumber = HtmlHelper.Cell();
            var failedTitle = HtmlHelper.Cell();

            //failures
            if( TotalFailed() > 0 ) {
                var asteriskString = HtmlHelper.Span(TotalFailed().ToString(),
                    _headerFontSize, _failedColor, _footerFontName);

                failedNumber = HtmlHelper.Cell(asteriskString, HorizontalAlignment.Right);

                failedTitle = HtmlHelper.Cell(HtmlHelper.Span(Resources.Failed_,
                    _headerFontSize, _failedColor, _headerFontName), HorizontalAlignment.Right);
            }

            // The leading empty cell indents the footer under the header row, matching the indent
            // of the title row.
            var firstRow = HtmlHelper.Row(new string[] { 
                HtmlHelper.Cell(), footer, successTitle, successNumber 
            });
            
            var secondRow = HtmlHelper.Row(new string[] { 
                HtmlHelper.Cell(), failedTitle, failedNumber
            });

            return firstRow + secondRow;
        }

        private string WriteItems() {
            var itemsLog = new StringBuilder();

            foreach( var item in Items ) {
                itemsLog.Append( item.WriteHtmlDetail() );
            }

            return itemsLog.ToString();
        }

        /// <summary>
        /// Counts by a full scan on each call, with no caching. An empty Items returns 0, and
        /// together with TotalFailed the two counts always add up to Items.Count.
        /// </summary>
        public int TotalSuccesses() {
            var successCount = 0;

            for( var i = 0; i < Items.Count; i++ ) {
                if( Items[ i ].Success ) {
                    ++successCount;
                }
            }

            return successCount;
        }

        public int TotalFailed() {
            var failedCount = 0;

            for( var i = 0; i < Items.Count; i++ ) {
                if( !Items[ i ].Success ) {
                    ++failedCount;
                }
            }

            return failedCount;
        }
        #endregion
    }
}
