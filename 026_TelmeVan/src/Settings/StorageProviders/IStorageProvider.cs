/*
 * Reads and writes one settings section's values as a string dictionary.
 */
using System.Collections.Generic;

namespace TelmeVan.Settings.StorageProviders
{
    internal interface IStorageProvider
    {
        string CurrentSectionName { get; set; }

        Dictionary<string, string> Read();

        void Write(Dictionary<string, string> value);
    }
}
