/*
 * Keeps the configured group providers by name. Add accepts only GroupProvider instances, so the
 * typed indexer can cast what it finds without a separate check.
 */
using System;
using System.ComponentModel;
using System.Configuration.Provider;

namespace TelmeVan.Common.Security
{
    /// <summary>
    /// This GroupProviderCollection contains the configured GroupProviders.
    /// </summary>
    public class GroupProviderCollection : ProviderCollection
    {
        public new GroupProvider this[string name]
        {
            // An unknown name gives null, because the base lookup returns null and the cast passes
            // it through.
            get { return (GroupProvider) base[name]; }
        }
        [Localizable(false)]
        public override void Add(ProviderBase provider)
        {
            if(provider == null)
            {
                throw new ArgumentNullException(@"group provider");
            }

            if(!(provider is GroupProvider))
            {
                throw new ArgumentException(@"Invalid group provider type", @"provider");
            }

            // The base Add can still throw for a duplicate name or a read-only collection.
            base.Add(provider);
        }
    }
}
