namespace TelmeVan.Services.Meta
{
    /// <summary>
    /// Encapsulates the instances of all the different managers that are in use.
    /// </summary>
    public class ServicesMetaManagerSet
    {
        #region Ctors

        /// <summary>
        /// Leaves all three managers null until they are assigned. ServicesMetaCache assigns them
        /// when it is constructed and again on every LoadAll.
        /// </summary>
        public ServicesMetaManagerSet() : this(null, null, null) { }

        /// <summary>
        /// Any argument may be null, and nothing is checked here. Callers of the properties must
        /// not assume a manager exists.
        /// </summary>
        public ServicesMetaManagerSet(ServicesChannelTypeManager channelTypeMgr, ServicesSpecManager specMgr, ServicesServerManager serverMgr)
        {
            ChannelTypeManager = channelTypeMgr;
            SpecManager = specMgr;
            ServerManager = serverMgr;
        } 
        #endregion

        #region Properties

        /// <summary>
        /// Get or set the channel type manager.
        /// </summary>
        public ServicesChannelTypeManager ChannelTypeManager { get; set; }

        /// <summary>
        /// Get or set the Spec manager.
        /// </summary>
        public ServicesSpecManager SpecManager { get; set; }

        /// <summary>
        /// Get or set the server manager.
        /// </summary>
        public ServicesServerManager ServerManager { get; set; } 
        #endregion
    }
}
