/*
 * Builds HTML table rows for one download section: a title row, the detail rows of each
 * DownloadSubHeader in order, and a footer with the summed success and failure counts.
 * WriteHtmlDetail joins all three parts, while WriteHtmlSummary returns the footer alone. Fonts,
 * size and colors are taken from the default log settings when the object is created. SubHeaders
 * must stay non-null, because the detail loop and both totals read it.
 */
using System;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

using TelmeVan.Common;

using Res = TelmeVan.Access.Common.DownloadStatus.LogSettings;

namespace TelmeVan.Access.Common
{
    public class DownloadHeader : IHtmlWritable
    {
        private string _headerTitle;
        private int _headerFontSize = Res.Default.MainFontSize;
        private string _headerFontName = Res.Default.MainHeadingFont;
        private Color _headerColor = Res.Default.MainColor;

        private string _footerTitle;
        private string _footerFontName = Res.Default.MainFooterFont;

        private Color _successColor = Res.Default.SuccessColor;
        private Color _failedColor = Res.Default.FailedColor;

        public Collection<DownloadSubHeader> SubHeaders { get; set; }

        public DownloadHeader(string headerTitle)
        {
            _headerTitle = headerTitle;
            // The footer title is the header title with the resource's summary suffix appended.
            _footerTitle = headerTitle + TelmeVan.Access.Common.Properties.Resources.___Summary;
            SubHeaders = new Collection<DownloadSubHeader>();
        }

        public string WriteHtmlDetail()
        {
            return WriteHeader() + WriteItemsInDetail() + WriteFooter();
        }

        public string WriteHtmlSummary()
        {
            return WriteFooter();
        }

        private string WriteHeader()
        {
            // The single title cell spans 5 columns, which matches the footer's top row: 3 columns
            // for the title, plus one label cell and one count cell.
            string content = HtmlHelper.Row(new[] { HtmlHelper.Cell(HtmlHelper.Span(_headerTitle, _headerFontSize, _headerColor, _headerFontName), 5) });
            return content;
        }

        private string WriteFooter()
        {
            string countString = HtmlHelper.Span(_footerTitle, _headerFontSize, _headerColor, _footerFontName);
            string countCell = HtmlHelper.Cell(countString, 3);

            string successCountSpan = HtmlHelper.Span(TotalSuccesses().ToString(), _headerFontSize, _successColor, _footerFontName);
            string successCountCell = HtmlHelper.Cell(successCountSpan, HorizontalAlignment.Right);

            string successLabelSpan = HtmlHelper.Span(TelmeVan.Access.Common.Properties.Resources.Successes_, _headerFontSize, _successColor, _footerFontName);
            string successLabelCell = HtmlHelper.Cell(successLabelSpan, HorizontalAlignment.Right);

            // These cells start out empty, so the second row is still written when nothing failed.
            string failedCountCell = HtmlHelper.Cell(string.Empty);
            string failedLabelCell = HtmlHelper.Cell(string.Empty);

            // For example, sub-headers with 3 and 2 successes and 0 and 1 failures give a top row
            // showing 5 and a bottom row showing 1; with no failures, the bottom row has two empty
            // cells.
            if (TotalFailed() > 0)
            {
                string failedCountSpan = HtmlHelper.Span(TotalFailed().ToString(), _headerFontSize, _failedColor, _footerFontName);
                failedCountCell = HtmlHelper.Cell(failedCountSpan, HorizontalAlignment.Right);

                string failedLabelSpan = HtmlHelper.Span(TelmeVan.Access.Common.Properties.Resources.Failed_, _headerFontSize, _failedColor, _headerFontName);
                failedLabelCell = HtmlHelper.Cell(failedLabelSpan, HorizontalAlignment.Right);
            }

            // In each row the label cell comes before the count cell, even though the count cells
            // were built first.
            string topRow = HtmlHelper.Row(new[] { countCell, successLabelCell, successCountCell });
            string bottomRow = HtmlHelper.Row(new[] { failedLabelCell, failedCountCell });

            string content = topRow + bottomRow;

            return content;
        }

        private string WriteItemsInDetail()
        {
            var result = new StringBuilder();
            foreach (var child in SubHeaders)
            {
                result.Append(child.WriteHtmlDetail());
            }
            return result.ToString();
        }

        /// <summary>
        /// Each total asks every sub-header for its own count and adds them up; with no
        /// sub-headers, both totals are 0.
        /// </summary>
        private int TotalSuccesses()
        {
            int total = 0;
            for (int i = 0; i < SubHeaders.Count; i++)
            {
                total += SubHeaders[i].TotalSuccesses();
            }
            return total;
        }

        private int TotalFailed()
        {
            int total = 0;
            for (int i = 0; i < SubHeaders.Count; i++)
            {
                total += SubHeaders[i].TotalFailed();
            }
            return total;
        }
    }
}
