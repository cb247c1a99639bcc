/*
 * Draws combo box items from an ImageList. A ComboBoxExItem whose ImageIndex is not -1 is drawn
 * with its image at the left edge and its text moved right by the image width. An index of -1
 * gives text only. Any other item type fails the cast, and the catch block draws its ToString text
 * instead. ImageList must be assigned before the control draws, because its ImageSize is read
 * outside the try block.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace TelmeVan.Common.Windows.Forms
{
    public class ComboBoxExItem
    {
        private string _text;

        public string Text
        {
            get { return this._text; }
            set { this._text = value; }
        }

        public int ImageIndex { get; set; }

        /// <summary>
        /// A default item has empty text and image index -1, so it draws as text only.
        /// </summary>
        public ComboBoxExItem() : this("") {}
        public ComboBoxExItem(string text):this(text, -1){}
        public ComboBoxExItem(string text, int imageIndex)
        {
            this._text = text;
            ImageIndex = imageIndex;
        }

        public override string ToString()
        {
            return this._text;
        }
    }
    public class ComboBoxEx : ComboBox
    {
        private ImageList imageList;

        public ComboBoxEx()
        {
            // OwnerDrawFixed sends every item's painting through OnDrawItem, using one fixed item
            // height.
            DrawMode = DrawMode.OwnerDrawFixed;
        }

        public ImageList ImageList
        {
            get { return imageList; }
            set { imageList = value; }
        }

        protected override void OnDrawItem(DrawItemEventArgs ea)
        {
            ea.DrawBackground();
            ea.DrawFocusRectangle();
            //draw Image and Text
            ComboBoxExItem item;
            Size size = imageList.ImageSize;
            Rectangle rect = ea.Bounds;
            try
            {
                // The cast throws for items that are not ComboBoxExItem, and the indexer throws
                // when Index is -1. Both cases fall into the catch block below.
                item = (ComboBoxExItem)this.Items[ea.Index];
                if (item.ImageIndex != -1)
                {
                    imageList.Draw(ea.Graphics, rect.Left, rect.Top, item.ImageIndex);
                    // With a 16-pixel-wide image and a left edge at 0, the text starts at x = 16.
                    ea.Graphics.DrawString(item.Text, ea.Font,
                        new SolidBrush(ea.ForeColor), rect.Left + size.Width, rect.Top);
                }
                else
                {
                    ea.Graphics.DrawString(item.Text, ea.Font,
                          new SolidBrush(ea.ForeColor), rect.Left, rect.Top);
                }
            }
            catch
            {
                // An index of -1 means no item is being drawn, so the control's own Text is shown.
                if (ea.Index != -1)
                {
                    ea.Graphics.DrawString(this.Items[ea.Index].ToString(), ea.Font,
                        new SolidBrush(ea.ForeColor), rect.Left, rect.Top);
                }
                else
                {
                    ea.Graphics.DrawString(this.Text, ea.Font,
                        new SolidBrush(ea.ForeColor), rect.Left, rect.Top);
                }
            }
            // Calling the base method afterwards still raises the DrawItem event for any attached
            // handlers.
            base.OnDrawItem(ea);
        }
    }
}
