/*
 * Keeps a flat name-to-value map of local settings backed by an XML file whose LocalSettings root
 * holds child elements with name and value attributes. The constructor creates the file from an
 * embedded template resource if it does not exist, then loads every complete entry into memory.
 * GetValue answers from memory only, while UpdateValue rewrites the matching attribute in the file
 * before changing memory, both under the same lock. Names absent at load time can never be added
 * later.
 */
namespace TelmeVan.Settings.LocalSettings
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.IO;
    using System.Xml.Linq;
    using TelmeVan.Properties;

    internal class LocalSettingsManager
    {
        private Object _lock = new Object();
        private string _pathName = String.Empty;
        /// <summary>
        /// Filled once by LoadDictionary; afterwards existing keys are only overwritten, never
        /// added or removed.
        /// </summary>
        private Dictionary<string, string> _dictionaryNameToValue = new Dictionary<string, string>();

        internal LocalSettingsManager(string pathName)
        {
            _pathName = pathName;

            XDocument temp = null;

            if (File.Exists(_pathName) == true)
            {
                temp = XDocument.Load(_pathName);
            }
            else
            {
                temp = XDocument.Parse(Resources.LocalSettings);
                // Saving the template means later UpdateValue calls, which reload the file from
                // disk, find the same entries that were loaded into memory.
                temp.Save(_pathName);
            }

            LoadDictionary(temp);
        }

        #region Internal methods
        [Localizable(false)]
        internal void UpdateValue([Localizable(false)] string itemName, string value)
        {
            try
            {
                lock (_lock)
                {
                    // An unknown name is silently ignored: nothing is written and no error is
                    // raised.
                    if (_dictionaryNameToValue.ContainsKey(itemName) == true)
                    {
                        // The file is reloaded on each update so edits made to it since
                        // construction are kept; if the entry is no longer in the file,
                        // GetAttribute returns null and nothing is saved, yet memory still takes
                        // the new value.
                        XDocument document = XDocument.Load(_pathName);
                        
                        XAttribute valueAttribute = GetAttribute(document, itemName);
                        if (valueAttribute != null)
                        {
                            valueAttribute.Value = value;

                            document.Save(_pathName);
                        }

                        // Memory is updated only after the file has been written. If the load or
                        // save above fails, memory keeps the old value and the failure is rethrown.
                        _dictionaryNameToValue[itemName] = value;
                    }
                }
            }
            catch
            {
                Trace.WriteLine(string.Format("LocalSettingsManager could not update the value for the item:  {0}, to value:  {1}", itemName, value));
                throw;
            }
        }

        [Localizable(false)]
        internal string GetValue([Localizable(false)] string itemName) 
        { 
            // Unknown names yield an empty string rather than null, so a missing entry looks the
            // same as one stored empty.
            string returnValue = String.Empty;

            try
            {
                lock (_lock)
                {
                    if (_dictionaryNameToValue.ContainsKey(itemName) == true)
                    {
                        returnValue = _dictionaryNameToValue[itemName];
                    }
                }
            }
            catch
            {
                Trace.WriteLine(string.Format("LocalSettingsManager failed to get the value for the item:  {0}", itemName));
            }

            return returnValue;
        }
        #endregion

        #region Private methods
        [Localizable(false)]
        private void LoadDictionary(XDocument document)
        {
            // A document without a LocalSettings root makes Element return null and this loop
            // throw, which fails the constructor.
            foreach (var element in document.Element("LocalSettings").Elements())
            {
                XAttribute nameAttribute = element.Attribute("name");
                XAttribute valueAttribute = element.Attribute("value");
                
                // Elements missing either attribute are skipped; a name appearing twice makes Add
                // throw, which also fails construction.
                if (nameAttribute != null && valueAttribute != null)
                {
                    string name = string.Empty;;
                    string value = string.Empty;

                    if (nameAttribute.Value != null)
                    {
                        name = nameAttribute.Value;
                    }

                    if (valueAttribute.Value != null)
                    {
                        value = valueAttribute.Value;
                    }

                    _dictionaryNameToValue.Add(name, value);
                }
            }
        }

        [Localizable(false)]
        static private XAttribute GetAttribute(XDocument localSettings, string itemName)
        {
            XAttribute ValueAttribute = null;

            // Any exception here, such as a missing LocalSettings root, is traced and turns into a
            // null result instead of propagating.
            try
            {
                foreach (var element in localSettings.Element("LocalSettings").Elements())
                {
                    XAttribute NameAttribute = element.Attribute("name");
                    XAttribute LocalValueAttribute = element.Attribute("value");

                    // Stops at the first element whose name matches exactly, using ordinal,
                    // case-sensitive comparison like the dictionary lookup.
                    if (NameAttribute != null && LocalValueAttribute != null && NameAttribute.Value == itemName)
                    {
                        if (LocalValueAttribute.Value != null)
                        {
                            ValueAttribute = LocalValueAttribute;
                        }
                        break;
                    }
                }
            }
            catch
            {
                Trace.WriteLine(string.Format("LocalSettingsManager could not get the value attribute for the item:  {0}", itemName));
            }

            return ValueAttribute;
        }
        #endregion
    }
}
