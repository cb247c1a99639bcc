/*
 * Status item shown as a clickable link that runs an action when its panel is clicked. It never
 * expires on the timer, so it stays queued until clicked or cleared. Its link colors start blue
 * and can be changed per item.
 */
using System.Drawing;

namespace TelmeVan.AccessUI
{
    public class StatusLinkItem : StatusItem
    {
        // drawing.color is not subtype constant friendly
        protected static System.Drawing.Color DefaultLinkColor = System.Drawing.Color.Blue;
        protected static System.Drawing.Color DefaultVisitedColor = System.Drawing.Color.Blue;
        protected static System.Drawing.Color DefaultActiveLinkColor = System.Drawing.Color.Blue;

        public Color LinkColor { get; set; }
        public Color VisitedColor { get; set;}
        public Color ActiveLinkColor { get; set; }

        // text, tooltip, priority and image
        public StatusLinkItem(string text, string toolTip, byte priority, Image image)
            : base(text, toolTip, false, priority, image)
        {
            this.LinkColor = StatusLinkItem.DefaultLinkColor;
            this.VisitedColor = StatusLinkItem.DefaultVisitedColor;
            this.ActiveLinkColor = StatusLinkItem.DefaultActiveLinkColor;
        }

        public StatusLinkItem(string text, string toolTip, byte priority) : this(text, toolTip, priority, null)
        {

        }

        /// <summary>
        /// Does nothing here. The panel calls it on click and then removes the item from its queue.
        /// </summary>
        public virtual void ExecuteAction()
        {
            //to be overridden in subclasses
        }
    }

}
