using TelmeVan.AccessUI;

namespace TelmeVan.Common
{
    /// <summary>
    /// The signed-in user's saved window state of the access UI (the transaction and map window
    /// settings kept by <see cref="PopulateTransactionSettings"/>), cleaned when an object it names
    /// is deleted.
    /// </summary>
    public static class State
    {
        /// <summary>Removes the object's id from the settings saved under the key.</summary>
        public static void RemoveItemFromHashtableKey(string key, int id)
        {
            PopulateTransactionSettings.RemoveSavedItem(key, id);
        }

        /// <summary>Removes every saved entry whose key contains the fragment.</summary>
        public static void RemoveKeyFromAll(string fragment)
        {
            PopulateTransactionSettings.RemoveSavedKeys(fragment);
        }
    }
}
