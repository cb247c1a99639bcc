/*
 * Read-only indexer contract, kept apart from the setter so types can offer either.
 */
namespace TelmeVan.Collections.Generic
{
    public interface IIndexibleValue_get<TKey, TValue>
    {
        TValue this[TKey index] { get; }
    }
}
