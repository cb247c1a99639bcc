/*
 * Contract for a named, typed settings section: raw string values, a Hashtable of derived values,
 * and methods to read and write them.
 */
using System.Collections;
using System.Collections.Generic;

namespace TelmeVan.Settings.ConfigurationSections
{
    public interface IConfigurationSection
    {
        string Name { get; set; }

        ConfigurationSectionType Type { get; set; }

        Dictionary<string, string> Values { get; set; }

        Hashtable DerivedValues { get; set; }

        void ReadConfigValues();

        void WriteConfigValues();
    }
}
