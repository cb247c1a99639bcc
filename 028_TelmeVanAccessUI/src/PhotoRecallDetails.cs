using System.Drawing;
using System.Windows.Forms;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The window a click on a photo-recall picture opens: the picture at its full size and the
    /// caption the page gave it (the image's alt text).
    /// </summary>
    public class PhotoRecallDetails : Form
    {
        private readonly PictureBox _pictureBoxPhoto;
        private readonly Label _labelDetails;
        private readonly string _details;
        private readonly string _imageUrl;

        public PhotoRecallDetails()
        {
            _labelDetails = new Label { Name = "_labelDetails", Dock = DockStyle.Bottom, Height = 40, TextAlign = ContentAlignment.MiddleCenter };
            _pictureBoxPhoto = new PictureBox { Name = "_pictureBoxPhoto", Dock = DockStyle.Fill, SizeMode = PictureBoxSizeMode.Zoom };
            ClientSize = new Size(360, 420);
            Controls.Add(_pictureBoxPhoto);
            Controls.Add(_labelDetails);
        }

        public PhotoRecallDetails(string details, string imageUrl, IMainFormAccessMethods methods) : this()
        {
            _details = details;
            _imageUrl = imageUrl;
        }

        /// <summary>Shows the caption as the window's title and text, and loads the picture.</summary>
        public void ShowDetails()
        {
            Text = _details;
            _labelDetails.Text = _details;
            if (!string.IsNullOrEmpty(_imageUrl))
                _pictureBoxPhoto.LoadAsync(_imageUrl);
        }
    }
}
