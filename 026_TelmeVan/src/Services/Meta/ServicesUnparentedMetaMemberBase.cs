/*
 * Adds nothing beyond passing the meta context to ServicesMetaMemberBase.
 */
namespace TelmeVan.Services.Meta {
    public abstract class ServicesUnparentedMetaMemberBase : ServicesMetaMemberBase {
        public ServicesUnparentedMetaMemberBase(IServicesMetaContext metaContext) : base(metaContext) {
        }
    }
}
