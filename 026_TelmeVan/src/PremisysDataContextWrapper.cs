/*
 * Hands out data contexts that are normally new database-backed instances. UseMemoryContext swaps
 * in an in-memory context until the wrapper it returns is disposed. The static field belongs to
 * each closed generic type, so the two wrappers keep separate contexts.
 */
using TelmeVan.Premisys;
using System;

namespace TelmeVan
{
	public abstract class DataContextWrapper<T> : IDisposable where T : IDisposable
	{
		protected static T _dataContextForTest;
		public void Dispose()
		{
			if (_dataContextForTest != null)
			{
				// Disposing clears the stored context so that later reads go back to creating
				// database contexts.
				_dataContextForTest.Dispose();
				_dataContextForTest = default(T);
			}
		}
	}

	public sealed class PremisysDataContextWrapper : DataContextWrapper<IPremisysDataContext>
	{
        public static IPremisysDataContext DataContext
        {
            // Without a memory context, every read builds a new context that this class never
            // disposes; with one, every read returns the same instance.
            get { return _dataContextForTest ?? new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr); }
        }

		public static IDisposable UseMemoryContext()
		{
			_dataContextForTest = new MemoryPremisysDataContext();
			return new PremisysDataContextWrapper();
		}
	}

	public sealed class CardholdersDataContextWrapper : DataContextWrapper<TelmeVan.Cardholders.ICardholdersDataContext>
	{
		public static TelmeVan.Cardholders.ICardholdersDataContext DataContext
		{
			get { return _dataContextForTest ?? new TelmeVan.Cardholders.CardholdersDataContext(AppContext.One.Settings.CardholdersDBConnStr); }
		}

		public static IDisposable UseMemoryContext()
		{
			_dataContextForTest = new TelmeVan.Cardholders.MemoryCardholdersDataContext();
			return new CardholdersDataContextWrapper();
		}
	}
}
