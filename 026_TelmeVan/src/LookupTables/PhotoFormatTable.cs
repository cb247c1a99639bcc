/*
 * Pairs a photo format id with an extension id and a format string marked not for translation. The
 * constructor is the only place these values are set.
 */
using System.ComponentModel;

namespace TelmeVan.LookupTables
{
    public class PhotoFormatTable
    {
        public PhotoFormatTable(
            int photoFormatId,
            int extensionId, 
            [Localizable(false)]
            string format)
        {
            PhotoFormatId = photoFormatId;
            ExtensionId = extensionId;
            Format = format;
        }

        public int PhotoFormatId { get; private set; }
        public int ExtensionId { get; private set; }
        public string Format { get; private set; }
    }
}
