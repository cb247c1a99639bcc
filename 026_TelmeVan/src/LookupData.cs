/*
 * Loads transaction codes from the system database on first access and returns that same cached
 * list afterwards.
 */
using TelmeVan.Cache;
using System.Collections.Generic;
using System.Linq;

namespace TelmeVan
{
	public static class LookupData
	{
		static List<TransactionCode> _transactionCodes;
		static public List<TransactionCode> TransactionCodes
		{
			get
			{
				// Only null triggers a load, so an empty result also stays cached.
				if (_transactionCodes == null)
				{
					using (LookupCacheDataContext lookupCache = new LookupCacheDataContext(AppContext.One.Settings.SystemDBConnStr))
					{
						_transactionCodes = lookupCache.TransactionCodes.ToList();
					}
				}
				return _transactionCodes;
			}
		}
	}
}
