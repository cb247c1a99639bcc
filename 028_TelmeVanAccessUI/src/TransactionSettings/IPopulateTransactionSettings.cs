/*
 * Declares what a transaction view needs from its settings source. One call fills twelve
 * caller-owned id-to-SettingObject maps. Paired load and save calls read and store a bool, an int
 * or a list's selections under a key. SaveCurrentStateToDB makes those stored values last beyond
 * memory.
 */
using System.Collections.Generic;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Fills the filter lists of a transaction view from the database and keeps the user's
    /// choices of that view, each under its key.
    /// </summary>
    public interface IPopulateTransactionSettings
    {
        /// <summary>
        /// Source types and transaction types get one map each. Sites, ENGAGE sites, channels,
        /// controllers and gateways each get a filtered and an unfiltered map.
        /// </summary>
        void PopulateSettingsArrays(
            Dictionary<int, SettingObject> mapSourceTypeIdToSettings,
            Dictionary<int, SettingObject> mapTransactionTypeIdToSettings,
            Dictionary<int, SettingObject> mapNdeSiteIdToSettingsFiltered,
            Dictionary<int, SettingObject> mapSiteIdToSettingsFiltered,
            Dictionary<int, SettingObject> mapChannelIdToSettingsFiltered,
            Dictionary<int, SettingObject> mapControllerIdToSettingsFiltered,
            Dictionary<int, SettingObject> mapSiteIdToSettingsUnfiltered,
            Dictionary<int, SettingObject> mapNdeSiteIdToSettingsUnfiltered,
            Dictionary<int, SettingObject> mapChannelIdToSettingsUnfiltered,
            Dictionary<int, SettingObject> mapControllerIdToSettingsUnfiltered,
            Dictionary<int, SettingObject> mapGatewayIdToSettingsFiltered,
            Dictionary<int, SettingObject> mapGatewayIdToSettingsUnfiltered);

        /// <summary>
        /// In PopulateTransactionSettings, defaultValue comes back when nothing of the asked type
        /// is stored under the key.
        /// </summary>
        bool LoadMemberBool(object key, bool defaultValue);

        int LoadMemberInt(object key, int defaultValue);

        /// <summary>
        /// Pass the freshly populated map. The result holds copies of its entries with any saved
        /// selections laid over them.
        /// </summary>
        Dictionary<int, SettingObject> LoadMemberSettings(object key, Dictionary<int, SettingObject> mapIdToSettingsPopulated);

        void SaveMemberBool(object key, bool value);

        void SaveMemberInt(object key, int value);

        void SaveMemberSettings(object key, Dictionary<int, SettingObject> mapIdToSettings);

        /// <summary>
        /// In PopulateTransactionSettings, the Save methods change only memory, and this call
        /// writes everything to the user's file.
        /// </summary>
        void SaveCurrentStateToDB();
    }
}
