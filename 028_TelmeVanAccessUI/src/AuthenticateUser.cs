/*
 * A dialog that checks a typed username and password and, on success, exposes an identity, a role
 * principal and a group-membership flag that the caller reads afterwards. The constructor takes
 * the membership and group providers from their static configured instances. Clicking OK
 * authenticates against the database only when the configured method is SQLDB; for any other
 * method it tries the database first and falls back to Active Directory. A successful login sets
 * DialogResult to OK, which closes the dialog when it is shown modally. A failed login marks the
 * password box with an error and leaves the dialog open for another try.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Types;
using TelmeVan.ResourceControl;
using TelmeVan.CustomValidation;
using TelmeVan.Utilities;
using TelmeVan.BusinessControl;
using TelmeVan.Common.Security;
using System.Web.Security;
using TelmeVan.Resources;

namespace TelmeVan.AccessUI
{
	/// <summary>
	/// Dialog that authenticates an application user.
	/// </summary>
	public partial class AuthenticateUser : System.Windows.Forms.Form
    {
        #region [Fields]

        /// <summary>
        /// Written through the out parameter on every database attempt, or from the directory
        /// entry's NativeGuid after a directory login; GeneratePrincipalAndIDentity uses it as the
        /// lookup key.
        /// </summary>
        private Guid _guidUserID = Guid.Empty;

        /// <summary>
        /// Assigned only in the constructor; the cast throws if the configured membership provider
        /// is of another type.
        /// </summary>
        private IDMembershipProvider _membershipProvider;

        private IDGroupProvider _groupProvider;

        /// <summary>
        /// Stays null until a login succeeds, so callers should read it only after DialogResult is
        /// OK.
        /// </summary>
        private IDIdentity _idUserIDentity;

        private RolePrincipal _rolePrincipal;

        /// <summary>
        /// Stays false unless a login has succeeded and the group provider reports the username as
        /// a member.
        /// </summary>
        private bool _userBelongsToGroups;

        #endregion [Fields]

        #region [Properties]


        /// <summary>
        /// Sets whether the red warning message is shown
        /// </summary>
        public bool ShowWarningMessage
        {
            set { _lblRedWarningMsg.Visible = value; }
        }

        /// <summary>
        /// Sets the red warning message text
        /// </summary>
        public string WarningMessage
        {
            set { _lblRedWarningMsg.Text = value; }
        }

        /// <summary>
        /// Gets/sets username
        /// </summary>
        public string UserName
        {
            get { return _txtUsername.Text; }
            set { _txtUsername.Text = value; }
        }

        /// <summary>
        /// Gets/sets password
        /// </summary>
        public System.Security.SecureString Password
        {
            // Returns the same SecureString instance the text box holds, not a copy made here.
            get { return _txtSecurePassword.SecureText; }
            set { _txtSecurePassword.SecureText = value; }
        }

        public string FormCaption
        {
            get { return this.Text; }
            set { this.Text = value; }
        }

        public string OKButtonCaption
        {
            get { return _cmdOK.Text; }
            set { _cmdOK.Text = value; }
        }

        public IDIdentity UserIDentity
        {
            get { return _idUserIDentity; }
        }

        public RolePrincipal UserPrincipal
        {
            get { return _rolePrincipal; }
        }

        public bool UserBelongsToGroups
        {
            get { return _userBelongsToGroups; }
        }

        #endregion [Properties]

        #region [Methods]

        /// <summary>
        /// Must run only after a successful login has set _guidUserID. Nullable user fields are
        /// replaced with sentinels, so a user with no Expires value gets DateTime.MinValue and one
        /// with no ScreenDesign_ID gets int.MinValue. The identity is created with its
        /// authenticated flag set to true.
        /// </summary>
        private void GeneratePrincipalAndIDentity()
        {
            TelmeVan.Premisys.SysUser sysUser = _membershipProvider.GetSystemUser(_guidUserID);
            _idUserIDentity = new IDIdentity(sysUser.Name, sysUser.User_ID, true,
                                        AppContext.One.Settings.KeystoneAuthMethod,
                                        sysUser.Expires.GetValueOrDefault(DateTime.MinValue), sysUser.Activation.GetValueOrDefault(DateTime.MinValue),
                                        sysUser.ScreenDesign_ID.GetValueOrDefault(int.MinValue));
            _rolePrincipal = new RolePrincipal(_idUserIDentity);
        }

        #endregion [Methods]

		public AuthenticateUser()
		{
			InitializeComponent();

            // Both casts throw InvalidCastException if the configured providers are not these
            // types, so the form cannot be constructed without them.
            _membershipProvider = (TelmeVan.Common.Security.IDMembershipProvider)System.Web.Security.Membership.Provider;
            _groupProvider = (TelmeVan.Common.Security.IDGroupProvider) GroupSecurity.Provider;
		}

        [System.ComponentModel.Localizable(false)]
		private void _cmdOK_Click(object sender, System.EventArgs e)
		{
            // If an exception is thrown, this stays false and no DialogResult is set, so the
            // dialog remains open.
            bool authResult = false;
			
            try
            {
                System.DirectoryServices.DirectoryEntry dirEntry = null;

                int userGroupID = 0;
                
                string username = this._txtUsername.Text;

                // The wait cursor is restored in the finally block, even when authentication
                // throws.
                this.Cursor = Cursors.WaitCursor;
                // Copies the secure text box characters into a plain string because the provider
                // methods take a string password.
                string password = new string(this._txtSecurePassword.CharacterData);

                // ToString("f") yields the enum member name, so only a setting that exactly equals
                // "SQLDB" selects database-only authentication.
                if (AppContext.One.Settings.KeystoneAuthMethod == AuthenticationType.SQLDB.ToString("f"))
                {
                    authResult = _membershipProvider.AuthenticateApplicationUser(username, password, out _guidUserID, out userGroupID, false);
                }
                else
                {
                    // First try authenticating against the database.
                    authResult = _membershipProvider.AuthenticateApplicationUser(username, password, out _guidUserID, out userGroupID, false); 
                    if (!authResult)
                    {
                        // Returns null when the directory rejects the credentials, which leaves
                        // authResult false.
                        dirEntry = _membershipProvider.AuthenticateActiveDirectoryUser(username, password);
                        if (dirEntry != null)
                        {
                            // Replaces the value the failed database attempt wrote to _guidUserID
                            // with the directory object's GUID, parsed from its string form.
                            _guidUserID = new Guid(dirEntry.NativeGuid);
                            authResult = true;
                        }

                    }
                }

                // Was it authenticated?
                if (authResult )
                {
                    // Does the user belong to groups?
                    _userBelongsToGroups = _groupProvider.IsUserInGroup(username);

                    // Create the ID and the Principal.
                    this.GeneratePrincipalAndIDentity();
                }
				
                // On success, setting DialogResult ends the modal dialog. On failure, the error
                // icon appears beside the password box and the user can retry.
                if(authResult)
                {
                    this.DialogResult = DialogResult.OK;
                }
                else
                {
                    errAuthentication.SetError(_txtSecurePassword, ResConstants.DidNotAuthenticate);
                }
                
            }
            catch (Exception ex)
            {
                // Any failure from the providers or from the user lookup is traced and shown to
                // the user. The dialog then stays open.
                TelmeVan.Extensions.ExceptionExtensions.WriteToTrace(ex);
                MessageBox.Show("Description: " + ex.Message, "Source: " + ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }

		}

	}
}
