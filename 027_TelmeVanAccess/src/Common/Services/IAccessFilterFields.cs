using System;

namespace TelmeVan.Access.Common.Services
{
    /// <summary>
    /// All ID-Access related filterable events must implement this type.  
    /// </summary>
    public interface IAccessFilterFields
    {
        /// <summary>
        /// String that describes this instance. Used for logging and debugging purposes only.
        /// </summary>
        string Description
        {
            // Not part of matching, so it may change format freely.
            get;
        }

        /// <summary>
        /// 0 indicates this transaction was not executed by any ID-Access clients.
        /// </summary>
        short SiteID
        {
            // A zero site ID is a valid value meaning "no client", so filters must not treat zero
            // as unset.
            get;
        }

        /// <summary>
        /// 0 indicates this transaction is not associated with a controller/panel.
        /// </summary>
        short ChannelID
        {
            // Zero here pairs with a zero panel ID for events that do not come from a controller.
            get;
        }

        /// <summary>
        /// 0 indicates this transaction is not associated with a controller/panel.
        /// </summary>
        short PanelID
        {
            // Zero means no panel.
            get;
        }

        /// <summary>
        /// 0 indicates this transaction is not associated with a gateway.
        /// </summary>
        short SourceID
        {
            // Zero means no gateway, as the documentation above states. The filter spec has
            // separate gateway and source lists, while these fields expose only SourceID.
            get;
        }
    }
}
