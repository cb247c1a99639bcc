/*
 * Dictionary-style lookup returning a found flag, with the value through out.
 */
namespace TelmeVan.Collections.Generic
{
    public interface ITryGetValue<TKey, TValue>
    {
        bool TryGetValue(TKey key, out TValue value);
    }
}
