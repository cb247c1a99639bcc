/*
 * A generic Dictionary that also meets three of the library's own indexing and lookup interfaces,
 * each implemented explicitly and each passing straight to the base Dictionary member.
 */
#region using directives
using System.Collections.Generic;
using System.Security.Permissions;
using System.Runtime.Serialization;
#endregion using directives

namespace TelmeVan.Collections.Generic
  {
  public class TelmeVanDictionary<TKey, TValue> : Dictionary<TKey, TValue>,
                                                    IIndexibleValue_get<TKey, TValue>,
                                                    IIndexibleValue_set<TKey, TValue>,
                                                    ITryGetValue<TKey, TValue>
    {
    #region Constructors
    public TelmeVanDictionary() : base() { }


    /// <summary>
    /// Passes serialized state to the base Dictionary so serialized instances can be rebuilt.
    /// </summary>
    protected TelmeVanDictionary(SerializationInfo info, StreamingContext context) : base(info, context) { }
    #endregion Constructors

    /// <summary>
    /// The get and set indexer interfaces are separate, so each explicit implementation gives one
    /// accessor; reading a missing key throws KeyNotFoundException from the base indexer.
    /// </summary>
    TValue IIndexibleValue_get<TKey, TValue>.this[TKey index]
      {
      get { return this[index]; }
      }

    TValue IIndexibleValue_set<TKey, TValue>.this[TKey index]
      {
      set { this[index] = value; }
      }

    bool ITryGetValue<TKey, TValue>.TryGetValue(TKey key, out TValue value)
      {
      return TryGetValue(key, out value);
      }
    }
  }
