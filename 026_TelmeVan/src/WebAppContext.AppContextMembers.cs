/*
 * Supplies a resource manager and the last-access-granted switch for the web context. The switch
 * is on only outside the ID badge editions and demo mode, and only when the thread's principal is
 * a RolePrincipal holding the UseLastAccessGranted role.
 */
using System.Reflection;
using System.Web.Security;
using TelmeVan.Resources;

namespace TelmeVan
{
    /// <summary>The members of IAppContext that the web context lacks, done as AppContext does them.</summary>
    public partial class WebAppContext
    {
        public IResourceManager GetResourceManager(string resourceFileRootName, Assembly assembly)
        {
            return new ResourceManagerWrapper(new System.Resources.ResourceManager(resourceFileRootName, assembly));
        }

        public bool IsLastAccessGrantedEnabled
        {
            get
            {
                return !IsPremiSysIDBadgeExpress && !IsPremiSysIDBadgePro && !IsDemoMode &&
                    System.Threading.Thread.CurrentPrincipal is RolePrincipal &&
                    ((RolePrincipal)System.Threading.Thread.CurrentPrincipal).IsInRole(RoleName.UseLastAccessGranted);
            }
        }
    }
}
