/*
 * Owns the three top-level meta managers for one context and fills them from a
 * ServicesMetaDataSetHelper. The constructor creates empty managers; LoadAll replaces them with
 * fresh ones before loading, so repeated loads do not pile duplicates into the old lists, and a
 * manager reference a caller took earlier keeps the old contents. Channel types and specs load
 * first because ServerManager.LoadAll receives both managers along with the data set.
 */
using TelmeVan.Data;

namespace TelmeVan.Services.Meta
{
    /// <summary>
    /// Summary description for ServicesMetaCache.
    /// </summary>
    public class ServicesMetaCache
    {
        #region Data

        private IServicesMetaContext _context;

        /// <summary>
        /// The cached object.
        /// </summary>
        private ServicesMetaDataSetHelper _dataSource;

        /// <summary>
        /// The manager properties below read through this set, so they return whichever managers
        /// were assigned last.
        /// </summary>
        private ServicesMetaManagerSet _mgrSet;

        #endregion

        #region Ctors

        /// <param name="context">A context to use for this metacache.
        /// This context is not allowed to be null.</param>
        public ServicesMetaCache(IServicesMetaContext context)
        {
            _context = context;
            // Stays null until LoadAll supplies a data set.
            _dataSource = null;
            _mgrSet = new ServicesMetaManagerSet();

            // Create the meta managers
            this.InstantiateManagers(context);
        }
        #endregion

        #region Properties

        public ServicesMetaDataSetHelper DataSource
        {
            get { return _dataSource; }
        }

        public ServicesMetaManagerSet ManagerSet
        {
            get { return _mgrSet; }
        }

        public ServicesServerManager ServerManager
        {
            get { return _mgrSet.ServerManager; }
        }

        public ServicesChannelTypeManager ChannelTypeManager
        {
            get { return _mgrSet.ChannelTypeManager; }
        }

        public ServicesSpecManager ServicesSpecManager
        {
            get { return _mgrSet.SpecManager; }
        }
        #endregion

        #region Helper Functions

        private void InstantiateManagers(IServicesMetaContext context)
        {
            _mgrSet.ServerManager = new ServicesServerManager(context);
            _mgrSet.ChannelTypeManager = new ServicesChannelTypeManager(context);
            _mgrSet.SpecManager = new ServicesSpecManager(context);
        }

        #endregion
        #region Loading

        public void LoadAll(ServicesMetaDataSetHelper ds)
        {
            _dataSource = ds;

            // Fresh managers start with empty lists, since the LoadAll methods they call append
            // rather than replace.
            this.InstantiateManagers(_context);

            this.ChannelTypeManager.LoadAll(ds.ChannelTypeTable);
            this.ServicesSpecManager.LoadAll(ds.ServicesSpecTable);

            // Runs last so the channel type and spec managers it receives are already filled.
            this.ServerManager.LoadAll(
                ds, this.ServicesSpecManager, this.ChannelTypeManager);
        }
        #endregion
    }
}
