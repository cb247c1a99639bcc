using System.Runtime.Serialization;

namespace TelmeVan.Common.DataContracts
{
    /// <summary>
    /// A cardholder transaction as the photo recall and data services return it. No caller reads a
    /// member of it, so what the service sends is kept in ExtensionData.
    /// </summary>
    [DataContract]
    public class IDCardHolderTransaction : IExtensibleDataObject
    {
        public ExtensionDataObject ExtensionData { get; set; }
    }
}
