/*
 * Provides extension methods on SysUser: one checks whether the current time falls inside the
 * user's activation window, and the other builds a MembershipUser from the user.
 */
using TelmeVan.Premisys;
using System;
using System.ComponentModel;
using System.Web.Security;

namespace TelmeVan
{
	public static class LinqSysuser
	{
		public static bool IsActive(this SysUser user)
		{
			DateTime date1 = DateTime.MinValue;
			DateTime date2 = DateTime.MaxValue;

			if (user.Activation.HasValue)
			{
				date1 = user.Activation.Value;
			}
			if (user.Expires.HasValue)
			{
				date2 = user.Expires.Value;
			}
			// A missing date leaves that side open, and both bounds are inclusive: with no
			// Activation and Expires equal to the current time, the user is still active.
			return date1 <= DateTime.Now && DateTime.Now <= date2;
		}

		[Localizable(false)]
		public static MembershipUser ToMembershipUser(this SysUser user)
		{
			DateTime activation;
			if (user.Activation.HasValue)
			{
				activation = user.Activation.Value;
			}
			else
			{
				activation = DateTime.MinValue;
			}
			//1st param is the provider name in the Web.config file
			MembershipUser u = new MembershipUser("IDMembershipProvider", user.Name, user.User_ID,
				string.Empty, string.Empty, string.Empty, user.IsActive(), false,  //assume user is not locked out
				activation, DateTime.MinValue, DateTime.MinValue, DateTime.MinValue, DateTime.MinValue);
			return u;
		}
	}
}
