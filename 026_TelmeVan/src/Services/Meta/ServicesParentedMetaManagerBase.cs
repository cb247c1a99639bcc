namespace TelmeVan.Services.Meta
{
    /// <summary>
    /// ABC for metamembers which have a parent.
    /// </summary>
    public abstract class ServicesParentedMetaManagerBase : ServicesMetaManagerBase
    {
        #region Ctors

        public ServicesParentedMetaManagerBase(
            IServicesMetaContext metaContext)
            : base(metaContext)
        {
            // Parent starts null and must be set before members that depend on it are created.
            // ServicesConstructorArgManager.CreateUnsaved reads Parent.PrimaryKey.
            Parent = null;
        }
        #endregion

        /// <summary>
        /// Get or set the parent meta object.
        /// </summary>
        public ServicesMetaMemberBase Parent { get; set; }
    }
}
