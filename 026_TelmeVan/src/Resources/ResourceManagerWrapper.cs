/*
 * Adapts a ResourceManager to two lookup interfaces. Both the explicit string indexer and
 * GetString pass the key to DataSource.GetString. The parameterless constructor leaves DataSource
 * null until it is set.
 */
using System.Resources;

namespace TelmeVan.Resources {
    public class ResourceManagerWrapper
        : IResourceManager, TelmeVan.Collections.Generic.IIndexibleValue_get<string, string>
    {
        public ResourceManagerWrapper()
            : this(null) {
        }
        public ResourceManagerWrapper(ResourceManager manager) {
            DataSource = manager;
        }
        public ResourceManager DataSource { get; set; }
        string TelmeVan.Collections.Generic.IIndexibleValue_get<string, string>.this [string index] { get {
                return DataSource.GetString(index);
            }
        }
        public string GetString(string name) {
            return DataSource.GetString(name);
        }
    }
}
