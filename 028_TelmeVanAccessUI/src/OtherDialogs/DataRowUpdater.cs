/*
 * Brings an existing collection in line with fresh rows matched by key, changing it in place. It
 * first removes old rows whose key is gone and copies fresh values onto the rows that remain. Then
 * it appends fresh rows whose key is new, so old objects keep any field the copy action skips.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace TelmeVan.AccessUI.OtherDialogs
{
  public static class DataRowUpdater<T, TK> where TK : IComparable
  {
    public static void Update(
      ICollection<T> oldData, IReadOnlyCollection<T> freshData,
      Func<T, TK> keyFunc, Action<T, T> copyAction)
    {
      var toBeDeleted = new List<T>();
      foreach (var rowInOld in oldData)
      {
        var key = keyFunc(rowInOld);
        if (freshData.All(i => !keyFunc(i).Equals(key)))
        {
          toBeDeleted.Add(rowInOld);
        }
      }
      // Removal waits until the scan is done, because changing oldData while enumerating it would
      // throw.
      toBeDeleted.ForEach(i => { oldData.Remove(i); });

      foreach (var rowInOld in oldData)
      {
        var key = keyFunc(rowInOld);
        // Single throws if the fresh data holds the same key twice; a missing key can't happen
        // here, since the first pass removed those rows.
        var rowInNew = freshData.Single(i => keyFunc(i).Equals(key));
        copyAction(rowInOld, rowInNew);
      }

      foreach (var rowInNew in freshData)
      {
        var key = keyFunc(rowInNew);
        if (oldData.All(i => !keyFunc(i).Equals(key)))
        {
          // The fresh instance itself is added. A later duplicate key in freshData is skipped,
          // because this row now matches it.
          oldData.Add(rowInNew);
        }
      }
    }
  }
}
