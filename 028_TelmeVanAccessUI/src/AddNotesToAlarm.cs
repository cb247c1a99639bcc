using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.DirectoryServices;
using System.Security;
using System.Threading;
using System.Web;
using System.Web.Security;
using System.Windows.Forms;
using TelmeVan.Common;
using TelmeVan.Common.Security;
using TelmeVan.CustomValidation;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Types;
using TelmeVan.Utilities;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Form to add a note to the acknowledgement of one or more alarms, using either a saved response or free text.
    /// Users without the right to add notes must authenticate as a user who has it.
    /// </summary>
    public partial class AddNotesToAlarm : Form
    {
        private readonly List<AlarmAckNote> _ackNotes;
        private readonly IDMembershipProvider _membershipProvider;
       
        public AddNotesToAlarm()
        {
            InitializeComponent();
            _membershipProvider = (IDMembershipProvider)Membership.Provider;
        }

        /// <summary>
        /// Constructor for a single alarm.
        /// </summary>
        /// <param name="ackNote"> The alarm's acknowledgement object.</param>
        public AddNotesToAlarm(AlarmAckNote ackNote) : this(new List<AlarmAckNote> { ackNote }, false, string.Empty) { }

        /// <summary>
        /// Constructor to allow multiple notes for a group of alarms
        /// </summary>
        /// <param name="ackNotes"> The alarms acknowledgement objects.</param>
        /// <param name="showWarning"> Whether to show the warning label</param>
        /// <param name="warningMsg"> The warning message to show</param>
        public AddNotesToAlarm(List<AlarmAckNote> ackNotes, bool showWarning, string warningMsg) : this()
        {
            _ackNotes = ackNotes;
            _lblWarningMessage.Visible = showWarning;
            _lblWarningMessage.Text = warningMsg;
        }

        /// <summary>
        /// Fills the responses combo with details from the database.
        /// </summary>
        [Localizable(false)]
        private void FillResponsesCombo()
        {
            try
            {
                IList<LookupParameter> parameters = new List<LookupParameter>
                {
                    new LookupParameter("@SourceType_ID", SqlDbType.SmallInt, Convert.ToInt16(_ackNotes[0].SourceType)),
                    new LookupParameter("@TransactionType_ID", SqlDbType.SmallInt, Convert.ToInt16(_ackNotes[0].TransactionType))
                };
               
                DataTable dt = Lookup.GetDataTableLookup("ID_AlarmAckResponseLookup", parameters);

                if (dt.Rows.Count > 0)
                {
                        _comboResponses.DataSource = null;
                        _comboResponses.DisplayMember = "Name";
                        _comboResponses.ValueMember = "AlarmAckResponse_ID";
                        _comboResponses.DataSource = dt;
                }
                else
                {
                    _comboResponses.Text = ResConstants.NoneDefined;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }
        
        /// <summary>
        /// Checks to see if the user has the entered role.
        /// </summary>
        /// <param name="roleName">
        /// The roleName.
        /// </param>
        /// <returns>
        /// The <see cref="bool"/>.
        /// </returns>
        private static bool CheckSecurityRight(string roleName)
        {
            return Thread.CurrentPrincipal.IsInRole(roleName);
        }

        /// <summary>
        /// Updates the note data for the entered alarm acknowledgement.
        /// </summary>
        /// <param name="ackNotes">List of alarm acknowledgements</param>
        private void UpdateNoteData(List<AlarmAckNote> ackNotes)
        {
            foreach(AlarmAckNote ackNote in ackNotes)
            {
                ackNote.UsedSavedResponse = _optPredefinedResponse.Checked;
                ackNote.ResponseData = _txtResponseText.Text;
                if(_optPredefinedResponse.Checked)
                {
                    ackNote.AlarmAckResponseId = Convert.ToInt32(_comboResponses.SelectedValue);
                }
                else
                {
                    ackNote.AlarmAckResponseId = -1;
                }
                ackNote.Update();
            }
            DialogResult = DialogResult.OK;
        }
        
        /// <summary>
        /// Stop the combobox accepting any key presses to prevent selection manipulation by the user.
        /// </summary>
        private void PreventKeyPress(object sender, KeyPressEventArgs e)
        {
            e.Handled = true;
        }

        /// <summary>
        /// Changes the responsetext box to the text of the response with that ID.
        /// </summary>
        [Localizable(false)]
        private void _comboResponses_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (_optPredefinedResponse.Checked)
                {
                    //find saved response with id and replace the text with it
                    int responseId = Convert.ToInt32(_comboResponses.SelectedValue);

                    AlarmAckSavedResponse ackResponse = new AlarmAckSavedResponse(responseId);
                    _txtResponseText.Text = ackResponse.ResponseText;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        /// <summary>
        /// Switches between saved and free text responses, emptying the response text box for free text
        /// </summary>
        private void _optPredefinedResponse_CheckedChanged(object sender, EventArgs e)
        {
            _txtResponseText.ReadOnly = _optPredefinedResponse.Checked;
            _comboResponses.Enabled = _optPredefinedResponse.Checked;

            if (_optPredefinedResponse.Checked)
            {
                if (_comboResponses.Items.Count > 0)
                {
                    _comboResponses_SelectedIndexChanged(sender, e);
                }
            }
            else
            {
                _txtResponseText.Text = string.Empty;
            }
        }

        /// <summary>
        /// Checks whether the logged in user has the right to add notes and fills the responses combo.
        /// </summary>
        [Localizable(false)]
        private void AddNotesToAlarm_Load(object sender, EventArgs e)
        {
            try
            {
                if (CheckSecurityRight(RoleName.AllowedToAddNoteToAlarm))
                {
                    _txtUsername.Text = AppContext.One.Settings.Username;
                    _grpUserAuthentication.Enabled = false; //the logged in user has the right to add notes
                }
                FillResponsesCombo();
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
            }
        }
        
        /// <summary>
        /// Checks if username and password (if entered) correspond to an actual user in the system if so they can use their rights to add notes to alarms 
        /// </summary>
        [Localizable(false)]
        private void _cmdOk_Click(object sender, EventArgs e)
        {
            try
            {
                Guid guidUser = Guid.Empty;

                if (_txtUsername.Text == AppContext.One.Settings.Username & CheckSecurityRight(RoleName.AllowedToAddNoteToAlarm))
                {
                    //username box set to the logged in username and they have the right to add notes
                    UpdateNoteData(_ackNotes);
                }
                else
                {
                    string password = new string(_txtPassword.CharacterData);

                    if (AppContext.One.Settings.KeystoneAuthMethod == AuthenticationType.Keystone.ToString("f")) //keystone database authentication
                    {
                        if (_membershipProvider.AuthenticateApplicationUser(_txtUsername.Text, password, out guidUser, out _, false))
                        {
                            SysUser sysUser = _membershipProvider.GetSystemUser(guidUser);
                            
                            IDIdentity idIdentity = new IDIdentity(sysUser.Name, sysUser.User_ID, true, AuthenticationType.Keystone.ToString("f"),
                                sysUser.Expires ?? DateTime.MinValue, sysUser.Activation ?? DateTime.MinValue, sysUser.ScreenDesign_ID ?? int.MinValue);
                            
                            RolePrincipal rp = new RolePrincipal(idIdentity);

                            if (rp.IsInRole(RoleName.AllowedToAddNoteToAlarm))
                            {
                                _ackNotes.ForEach(n => { n.Author = guidUser; });
                                UpdateNoteData(_ackNotes);
                            }
                            else
                            {
                                MessageBox.Show(this, ResConstants.InsufficientRights, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Error);
                            }
                        }
                        else
                        {
                            MessageBox.Show(this, ResConstants.DidNotAuthenticate, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                    else //active directory authenticated
                    {
                        DirectoryEntry de = _membershipProvider.AuthenticateActiveDirectoryUser(_txtUsername.Text, password);
                        if (de != null)
                        {
                            guidUser = new Guid(de.NativeGuid);
                            SysUser sysUser = _membershipProvider.GetSystemUser(guidUser);
                            
                            IDIdentity idIdentity = AppContext.One.Settings.KeystoneAuthMethod.Equals(AuthenticationType.Hybrid.ToString("f"))
                                ? new IDIdentity(sysUser.Name, sysUser.User_ID, true, AuthenticationType.Hybrid.ToString("f"),
                                    sysUser.Expires ?? DateTime.MinValue, sysUser.Activation ?? DateTime.MinValue, sysUser.ScreenDesign_ID ?? int.MinValue)
                                : new IDIdentity(sysUser.Name, sysUser.User_ID, true, AuthenticationType.ActiveDirectory.ToString("f"),
                                    sysUser.Expires ?? DateTime.MinValue, sysUser.Activation ?? DateTime.MinValue, sysUser.ScreenDesign_ID ?? int.MinValue);

                            RolePrincipal rp = new RolePrincipal(idIdentity);

                            if (rp.IsInRole(RoleName.AllowedToAddNoteToAlarm))
                            {
                                _ackNotes.ForEach(n => { n.Author = guidUser; });
                                UpdateNoteData(_ackNotes);
                            }
                            else
                            {
                                MessageBox.Show(this, ResConstants.InsufficientRights, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Error);
                            }
                        }
                        else
                        {
                            MessageBox.Show(this, ResConstants.DidNotAuthenticate, ResConstants.HeaderWarning, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                ex.WriteToTrace();
                MessageBox.Show(@"Description: " + ex.Message, @"Source: " + ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Clicking the cancel button deletes the notes of the alarm acknowledgements.
        /// </summary>
        [Localizable(false)]
        private void _cmdCancel_Click(object sender, EventArgs e)
        {
            try
            {
                foreach (AlarmAckNote ackNote in _ackNotes)
                {
                    ackNote.Delete();
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                MessageBox.Show(@"Description: " + ex.Message, @"Source: " + ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        
        /// <summary>
        /// Clicking the X on the form fires a dialogresult.cancel automatically - this will call _cmdCancel_click to ensure the ui updates correctly
        /// </summary>
        private void AddNotesToAlarm_FormClosed(object sender, FormClosedEventArgs e)
        {
            if (e.CloseReason == CloseReason.UserClosing)
            {
                _cmdCancel_Click(sender, e);
            }
        }
    }
}
