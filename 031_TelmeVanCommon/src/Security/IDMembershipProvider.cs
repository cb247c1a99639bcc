/*
 * Checks and looks up users for the client. Application users are read from the SysUsers and
 * UserGroups tables of the system database and checked against a salted hash. Directory users are
 * checked by binding to the domain with their own name and password. ValidateUser and both GetUser
 * overloads route through these same look-ups. The password-policy properties report fixed values,
 * and every other member of the membership surface throws NotSupportedException.
 */
using System;
using System.ComponentModel;
using System.DirectoryServices;
using System.Linq;
using System.Web.Security;
using TelmeVan.Premisys;
using TelmeVan.Utilities;

namespace TelmeVan.Common.Security
{
    /// <summary>
    /// The client's membership provider: the application users of the PremiSys database
    /// (SysUser, UserGroup) and, beside them, the users of the directory service. Only the
    /// members that the client calls do work; the rest of the membership surface is not served.
    /// </summary>
    public class IDMembershipProvider : MembershipProvider
    {
        /// <summary>
        /// Marked not localizable, so the name is not taken for translation.
        /// </summary>
        [Localizable(false)]
        private string _applicationName = "TelmeVan Keystone";

        public override string ApplicationName
        {
            get => _applicationName;
            set => _applicationName = value;
        }

        /// <summary>
        /// True when the user exists, is active today and the password fits the stored hash;
        /// <paramref name="passwordIsHash"/> true means the caller hands in the stored hash itself.
        /// The user's id and first group come back in the out parameters (empty and 0 on failure).
        /// </summary>
        public bool AuthenticateApplicationUser(string username, string password, out Guid userId, out int userGroupId, bool passwordIsHash)
        {
            // Set before any check, so every false return leaves an empty id and group 0.
            userId = Guid.Empty;
            userGroupId = 0;
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                SysUser user = db.SysUsers.FirstOrDefault(u => u.Name == username);
                // A missing user, an inactive one, or one with no stored password fails before any
                // password work.
                if (user == null || !user.IsActive() || user.Password == null)
                {
                    return false;
                }
                // In hash mode the argument is compared as a string with the stored hash, and the
                // salt is not used. Otherwise VerifyPassword gets the plain password together with
                // the stored salt and hash.
                bool valid = passwordIsHash
                    ? user.Password == password
                    : PasswordUtility.VerifyPassword(password, user.Salt, user.Password);
                if (!valid)
                {
                    return false;
                }
                userId = user.User_ID;
                // FirstOrDefault over group ids gives 0 when the user has no UserGroup row, the
                // same value as on failure, yet the method still returns true.
                userGroupId = db.UserGroups.Where(g => g.User_ID == user.User_ID).Select(g => g.Group_ID).FirstOrDefault();
                return true;
            }
        }

        /// <summary>
        /// The directory entry of the user when the directory service accepts the name and
        /// password, else null.
        /// </summary>
        [Localizable(false)]
        public DirectoryEntry AuthenticateActiveDirectoryUser(string username, string password)
        {
            try
            {
                // With no path, the entry binds to the default domain under the given credentials.
                // The bind happens only when FindOne runs, so a wrong password surfaces there as a
                // COM exception.
                using (var root = new DirectoryEntry(null, username, password))
                using (var searcher = new DirectorySearcher(root))
                {
                    searcher.Filter = "(sAMAccountName=" + username + ")";
                    SearchResult result = searcher.FindOne();
                    // This is null when no account has that name; the entry returned is not
                    // disposed here and belongs to the caller.
                    return result?.GetDirectoryEntry();
                }
            }
            catch (DirectoryServicesCOMException)
            {
                return null;
            }
            catch (System.Runtime.InteropServices.COMException)
            {
                return null;
            }
        }

        /// <summary>
        /// The application user of that id, or null.
        /// </summary>
        public SysUser GetSystemUser(Guid userId)
        {
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // FirstOrDefault runs the query before the context is disposed.
                return db.SysUsers.FirstOrDefault(u => u.User_ID == userId);
            }
        }

        public override bool ValidateUser(string username, string password)
        {
            // Checks a plain password and drops the id and group.
            return AuthenticateApplicationUser(username, password, out _, out _, false);
        }

        public override MembershipUser GetUser(string username, bool userIsOnline)
        {
            return SysUser.Read(username)?.ToMembershipUser();
        }

        public override MembershipUser GetUser(object providerUserKey, bool userIsOnline)
        {
            // The key must be a boxed Guid; anything else, null included, throws on the cast.
            return GetSystemUser((Guid)providerUserKey)?.ToMembershipUser();
        }

        public override bool ChangePassword(string username, string oldPassword, string newPassword)
        {
            return PasswordUtility.ChangePassword(username, oldPassword, newPassword);
        }

        /// <summary>
        /// These values only report the policy to callers of the membership API; no check in this
        /// class reads them.
        /// </summary>
        public override bool EnablePasswordReset => false;
        public override bool EnablePasswordRetrieval => false;
        public override bool RequiresQuestionAndAnswer => false;
        public override bool RequiresUniqueEmail => false;
        public override int MaxInvalidPasswordAttempts => 0;
        public override int PasswordAttemptWindow => 0;
        public override int MinRequiredPasswordLength => 0;
        public override int MinRequiredNonAlphanumericCharacters => 0;
        public override string PasswordStrengthRegularExpression => string.Empty;
        public override MembershipPasswordFormat PasswordFormat => MembershipPasswordFormat.Hashed;

        /// <summary>
        /// Each of these throws, so code that lists, creates, deletes or resets users through this
        /// provider fails at run time.
        /// </summary>
        public override bool ChangePasswordQuestionAndAnswer(string username, string password, string newPasswordQuestion, string newPasswordAnswer) => throw new NotSupportedException();
        public override MembershipUser CreateUser(string username, string password, string email, string passwordQuestion, string passwordAnswer, bool isApproved, object providerUserKey, out MembershipCreateStatus status) => throw new NotSupportedException();
        public override bool DeleteUser(string username, bool deleteAllRelatedData) => throw new NotSupportedException();
        public override MembershipUserCollection FindUsersByEmail(string emailToMatch, int pageIndex, int pageSize, out int totalRecords) => throw new NotSupportedException();
        public override MembershipUserCollection FindUsersByName(string usernameToMatch, int pageIndex, int pageSize, out int totalRecords) => throw new NotSupportedException();
        public override MembershipUserCollection GetAllUsers(int pageIndex, int pageSize, out int totalRecords) => throw new NotSupportedException();
        public override int GetNumberOfUsersOnline() => throw new NotSupportedException();
        public override string GetPassword(string username, string answer) => throw new NotSupportedException();
        public override string GetUserNameByEmail(string email) => throw new NotSupportedException();
        public override string ResetPassword(string username, string answer) => throw new NotSupportedException();
        public override bool UnlockUser(string userName) => throw new NotSupportedException();
        public override void UpdateUser(MembershipUser user) => throw new NotSupportedException();
    }
}
