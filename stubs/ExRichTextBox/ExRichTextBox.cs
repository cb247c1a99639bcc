// Stand-in for the ExRichTextBox control (Khendys.Controls), which no registry here serves: a Windows Forms
// rich text box whose InsertImage puts an image at the caret, as DownloadDialog's log header calls it.
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace Khendys.Controls
{
    public class ExRichTextBox : RichTextBox
    {
        /// <summary>Inserts the image at the caret as an RTF picture (PNG data).</summary>
        public void InsertImage(Image image)
        {
            byte[] png;
            using (var stream = new MemoryStream())
            {
                image.Save(stream, ImageFormat.Png);
                png = stream.ToArray();
            }
            // picw/pich in hundredths of a millimetre, picwgoal/pichgoal in twips, from the image's pixels at 96 dpi.
            var rtf = new StringBuilder(@"{\rtf1{\pict\pngblip");
            rtf.AppendFormat(@"\picw{0}\pich{1}\picwgoal{2}\pichgoal{3} ",
                image.Width * 2540 / 96, image.Height * 2540 / 96, image.Width * 15, image.Height * 15);
            foreach (byte b in png)
                rtf.Append(b.ToString("x2"));
            rtf.Append("}}");
            SelectedRtf = rtf.ToString();
        }
    }
}
