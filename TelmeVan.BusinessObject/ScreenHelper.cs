using TelmeVan.Common.Security;

namespace TelmeVan.BusinessObject
{
    /// <summary>The cardholder screens a user works with.</summary>
    public static class ScreenHelper
    {
        /// <summary>
        /// The screen design the user opens cardholders in: the one the login gave the identity
        /// (SysUser.ScreenDesign_ID; int.MinValue when the user has none).
        /// </summary>
        public static int GetDefaultScreenDesignForUser(IDIdentity identity)
        {
            return identity.ScreenDesignId;
        }
    }
}
