namespace TelmeVan.Services.Meta
{
    /// <summary>
    /// Members reach their parent through their manager, so all members of one manager share the
    /// same parent.
    /// </summary>
    public abstract class ServicesParentedMetaMemberBase : ServicesMetaMemberBase
    {
        /// <summary>
        /// Get or set the meta manager.
        /// </summary>
        public new ServicesParentedMetaManagerBase Manager
        {
            // The cast throws InvalidCastException if the base manager is of another type.
            get { return (ServicesParentedMetaManagerBase)base.Manager; }
            set { base.Manager = value; }
        }

        /// <summary>
        /// Get the parent meta object.
        /// </summary>
        public ServicesMetaMemberBase Parent
        {
            // Throws NullReferenceException if no manager has been assigned.
            get { return Manager.Parent; }
        }
        #region Ctors

        public ServicesParentedMetaMemberBase(
            IServicesMetaContext metaContext)
            : base(metaContext)
        {
        }
        #endregion

    }
}
