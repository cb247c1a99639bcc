using System.Drawing;
using System.Net;
using System.Text;
using System.Windows.Forms;

namespace TelmeVan.Access.Common
{
    public enum HtmlTableVerticalAlignment
    {
        Top,
        Middle,
        Bottom
    }

    /// <summary>The HTML pieces of the download log: table rows, cells and styled text spans.</summary>
    public static class HtmlHelper
    {
        public static string Row(string[] cells)
        {
            return "<tr>" + string.Concat(cells) + "</tr>";
        }

        public static string Cell()
        {
            return Cell(string.Empty);
        }

        public static string Cell(string content)
        {
            return Cell(content, 1, 1, HorizontalAlignment.Left, HtmlTableVerticalAlignment.Top);
        }

        public static string Cell(string content, int columnSpan)
        {
            return Cell(content, columnSpan, 1, HorizontalAlignment.Left, HtmlTableVerticalAlignment.Top);
        }

        public static string Cell(string content, HorizontalAlignment alignment)
        {
            return Cell(content, 1, 1, alignment, HtmlTableVerticalAlignment.Top);
        }

        public static string Cell(string content, int columnSpan, int rowSpan, HorizontalAlignment alignment, HtmlTableVerticalAlignment verticalAlignment)
        {
            var sb = new StringBuilder("<td");
            if (columnSpan > 1) sb.AppendFormat(" colspan=\"{0}\"", columnSpan);
            if (rowSpan > 1) sb.AppendFormat(" rowspan=\"{0}\"", rowSpan);
            sb.AppendFormat(" align=\"{0}\" valign=\"{1}\">", alignment.ToString().ToLowerInvariant(), verticalAlignment.ToString().ToLowerInvariant());
            return sb.Append(content).Append("</td>").ToString();
        }

        /// <summary>The text, HTML-encoded, in the given font size (points), colour and font.</summary>
        public static string Span(string text, int fontSize, Color color, string fontName)
        {
            return string.Format("<span style=\"font-family:{0};font-size:{1}pt;color:{2}\">{3}</span>",
                fontName, fontSize, ColorTranslator.ToHtml(color), WebUtility.HtmlEncode(text ?? string.Empty));
        }
    }
}
