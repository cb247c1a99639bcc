/*
 * Holds the site, channel, panel and source IDs of an access event together with the event,
 * read-only once built, and renders them as text. The Description property creates a new
 * StringBuilder and lets the virtual Description_add fill it, so a derived class that overrides
 * Description_add also changes the Description text.
 */
namespace TelmeVan.Access.Eventing
{
    using System;
    using System.ComponentModel;
    using System.Text;
    using TelmeVan.Access.Common.Services;

    [Serializable]
    public class AccessFilterFields : IAccessFilterFields
    {
        private AccessEvent _event;
        private Int16 _siteID;
        private Int16 _channelID;
        private Int16 _panelID;
        private Int16 _sourceID;

        public AccessFilterFields(Int16 siteID, Int16 channelID, Int16 panelID, Int16 sourceID, AccessEvent accessEvent)
        {
            _event = accessEvent;
            _siteID = siteID;
            _channelID = channelID;
            _panelID = panelID;
            _sourceID = sourceID;
        }

        public AccessEvent Event
        {
            get { return _event; }
        }

        public Int16 SiteID
        {
            get { return _siteID; }
        }

        public Int16 ChannelID
        {
            get { return _channelID; }
        }

        public Int16 PanelID
        {
            get { return _panelID; }
        }

        public Int16 SourceID
        {
            get { return _sourceID; }
        }

        public String Description
        {
            get
            {
                var sb = new StringBuilder();
                this.Description_add(sb);
                return sb.ToString();
            }
        }

        /// <summary>
        /// Appends the four IDs as name=value pairs, leaving out the event. For IDs 1, 2, 3, 4 it
        /// writes SiteID=1 ChannelID=2 PanelID=3 SourceID=4, with no trailing space.
        /// </summary>
        [Localizable(false)]
        public virtual void Description_add(StringBuilder sb)
        {
            sb.Append("SiteID=");
            sb.Append(_siteID);
            sb.Append(" ChannelID=");
            sb.Append(_channelID);
            sb.Append(" PanelID=");
            sb.Append(_panelID);
            sb.Append(" SourceID=");
            sb.Append(_sourceID);
        }
    }
}
