using System;
using System.Collections.Generic;

namespace TelmeVan.Services
{
    /// <summary>
    /// Each property looks up a fixed services name and returns the first matching URL. It returns
    /// null when none is configured, so callers must check for null.
    /// </summary>
    public class ServicesSettings : IServicesSettings
    {
        /// <summary>
        /// Get the access event services URL.
        /// </summary>
        public ServicesUrl AccessEventServicesUrl
        {
            get { return GetFirstUrl("AccessEventServices"); }
        }

        /// <summary>
        /// Get the access system management services URL.
        /// </summary>
        public ServicesUrl AccessSystemManagementServicesUrl
        {
            get { return GetFirstUrl("AccessSystemServices"); }
        }

        /// <summary>
        /// Get the panel services URL.
        /// </summary>
        public ServicesUrl GetPanelServicesUrl(String host)
        {
            //Get all the Urls
            var serviceUrls = AppContext.One.Services.GetServicesUrl("PanelServices", host);

            //If there are more than zero, return the first, otherwise return null
            if (serviceUrls.Count > 0)
            {
                // Unlike GetFirstUrl, this reads AppContext.One directly with no WebAppContext
                // fallback. The lookup is narrowed by host.
                return serviceUrls[0];
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Get the card print queue services URL.
        /// </summary>
        public ServicesUrl CardPrintQueueServicesUrl
        {
            get { return GetFirstUrl("CardPrintQueueServices"); }
        }

        /// <summary>
        /// Get the imaging event services URL.
        /// </summary>
        public ServicesUrl ImagingEventServicesUrl
        {
            get { return GetFirstUrl("ImagingEventServices"); }
        }

        public ServicesUrl TransactionHandlingServicesUrl
        {
            get { return GetFirstUrl("TransactionHandlingServices"); }
        }

        public ServicesUrl LicensingServicesUrl
        {
            get { return GetFirstUrl("LicensingServices"); }
        }

        public ServicesUrl TestServicesUrl
        {
            get { return GetFirstUrl("TestServices"); }
        }

        /// <summary>
        /// Prefers AppContext when it is initialized and falls back to WebAppContext. If neither is
        /// initialized, the list stays empty and the result is null.
        /// </summary>
        private static ServicesUrl GetFirstUrl(String servicesName)
        {
            var urls = new List<ServicesUrl>();

            if (AppContext.One.IsInitialized)
            {
                urls = AppContext.One.Services.GetServicesUrl(servicesName);
            }
            else if (WebAppContext.One.IsInitialized)
            {
                urls = WebAppContext.One.Services.GetServicesUrl(servicesName);
            }

            if (1 > urls.Count)
            {
                return null;
            }

            return urls[0];
        }
    }
}
