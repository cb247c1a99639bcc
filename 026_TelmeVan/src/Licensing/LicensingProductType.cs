using System;

namespace TelmeVan.Licensing
{
    /// <summary>
    /// Licensing products
    /// </summary>
    [Serializable]
    public enum LicensingProductType
    {
        /// <summary>
        /// Demo type of product, which does not have serial number limits
        /// </summary>
        Demo = 0,

        /// <summary>
        /// Price version of product, which may have serial number restrictions
        /// </summary>
        Production = 1
    }
}
