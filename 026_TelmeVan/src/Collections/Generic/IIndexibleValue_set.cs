/*
 * Write-only indexer contract; IIndexibleValue_get supplies the matching read access.
 */
namespace TelmeVan.Collections.Generic
{
    public interface IIndexibleValue_set<TKey, TValue>
    {
        TValue this[TKey index] { set; }
    }
}
