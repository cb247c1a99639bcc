/*
 * Adds nothing beyond passing the meta context to ServicesMetaManagerBase.
 */
namespace TelmeVan.Services.Meta {
    public abstract class ServicesUnparentedMetaManagerBase : ServicesMetaManagerBase {
        public ServicesUnparentedMetaManagerBase(IServicesMetaContext metaContext) : base (metaContext) {
        }
    }
}
