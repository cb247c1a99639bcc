/*
 * Copies every key-value pair into a new Dictionary that uses the default key comparer rather than
 * the source's; reference-type values are shared, not cloned.
 */
using System.Collections.Generic;

namespace TelmeVan.Extensions
{
    /// <summary>
    /// Dictionary extensions. Use .Method() rather than Method()
    /// </summary>
    public static class DictionaryExtension
    {
        public static Dictionary<TKey, TValue> Clone<TKey, TValue>(this Dictionary<TKey, TValue> sourceDictionary)
        {
            Dictionary<TKey, TValue> returnObj = new Dictionary<TKey, TValue>();
            foreach (KeyValuePair<TKey, TValue> pair in sourceDictionary)
            {
                returnObj.Add(pair.Key, pair.Value);
            }
            return returnObj;
        }
    }
}
