using System.Collections.Generic;
using System.Security.Principal;
using System.Threading;
using TelmeVan.Common.Security;
using Xunit;

namespace TelmeVan.Common.Tests
{
    /// <summary>IDGroupProvider's rules, with group membership taken from a fixed list instead of the system database.</summary>
    public class MembershipGroupProvider : IDGroupProvider
    {
        public override bool IsUserInGroup(string username, string groupName)
        {
            return username == "operator" && groupName == "Lobby readers";
        }
    }

    public class GroupProviderTests
    {
        /// <summary>
        /// GroupSecurity reads its provider from the web configuration, which Mono's
        /// WebConfigurationManager does not read outside ASP.NET; the provider is set directly.
        /// </summary>
        static GroupProviderTests()
        {
            typeof(GroupSecurity).GetField("_provider", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static)
                .SetValue(null, new MembershipGroupProvider());
        }

        private static bool Check(string user, string[] roles, Dictionary<int, GroupHardwareSecurity> groups, AccessPermissionType permission)
        {
            var saved = Thread.CurrentPrincipal;
            Thread.CurrentPrincipal = new GenericPrincipal(new GenericIdentity(user), roles);
            try
            {
                return GroupSecurity.UserHasObjectPermission(groups, permission);
            }
            finally
            {
                Thread.CurrentPrincipal = saved;
            }
        }

        [Fact]
        public void HardwareGroupPermissionsBindOnlyTheirMembers()
        {
            var groups = new Dictionary<int, GroupHardwareSecurity>
            {
                { 1, new GroupHardwareSecurity { Name = "Lobby readers", HasViewPermission = true, HasAddPermission = false } },
                { 2, new GroupHardwareSecurity { Name = "Vault readers", HasViewPermission = false } },
            };

            Assert.True(Check("operator", new string[0], groups, AccessPermissionType.View));
            Assert.False(Check("operator", new string[0], groups, AccessPermissionType.Add));
            // Not a member of any group of the object: the object is not restricted for the user.
            Assert.True(Check("visitor", new string[0], groups, AccessPermissionType.Add));
            // A security administrator passes every check.
            Assert.True(Check("operator", new[] { RoleName.SecurityAdministrator }, groups, AccessPermissionType.Add));
            Assert.True(Check("operator", new string[0], new Dictionary<int, GroupHardwareSecurity>(), AccessPermissionType.Delete));
        }
    }
}
