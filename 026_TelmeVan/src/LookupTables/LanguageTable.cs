/*
 * Holds one language entry: a numeric id, a name and a description, an optional LCID and a culture
 * name, four lookup connection strings, an availability flag and an image index. The constructor
 * sets all of them once.
 */
using System.ComponentModel;

namespace TelmeVan.LookupTables
{
    public class LanguageTable
    {
        /// <summary>
        /// Every string parameter is marked Localizable(false). cultureName sits between lcid and
        /// lookupServer in the parameter list but is assigned last, so positional callers must
        /// follow the parameter order.
        /// </summary>
        public LanguageTable(
            int languageId, 
            [Localizable(false)]
            string name,
            [Localizable(false)]
            string description, 
            int? lcid, 
            [Localizable(false)]
            string cultureName,
            [Localizable(false)]
            string lookupServer, 
            [Localizable(false)]
            string lookupDatabase, 
            [Localizable(false)]
            string lookupUser, 
            [Localizable(false)]
            string lookupPassword, 
            bool? available, 
            int? imageIndex)
        {
            LanguageId = languageId;
            Name = name;
            Description = description;
            // LCID, Available and ImageIndex are nullable, so a row can leave them unset instead
            // of storing zero or false.
            LCID = lcid;
            LookupServer = lookupServer;
            LookupDatabase = lookupDatabase;
            LookupUser = lookupUser;
            LookupPassword = lookupPassword;
            Available = available;
            CultureName = cultureName;
            ImageIndex = imageIndex;
        }

        public int LanguageId { get; private set; }
        public string Name { get; private set; }
        public string Description { get; private set; }
        public int? LCID { get; private set; }
        public string LookupServer { get; private set; }
        public string LookupDatabase { get; private set; }
        public string LookupUser { get; private set; }
        public string LookupPassword { get; private set; }
        public bool? Available { get; private set; }
        public string CultureName { get; private set; }
        public int? ImageIndex { get; private set; }
    }
}
