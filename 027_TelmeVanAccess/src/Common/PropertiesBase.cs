/*
 * Base Windows Forms dialog for editing the properties of one AccessBO or an AccessBOCollection:
 * name and description fields, an optional set-as-default checkbox, and a permissions tab that
 * edits per-group allow and deny flags. The Load handler fills the common fields and works out
 * whether a default can be set. It then calls LoadSecurity to build the group and permission
 * grids, and finally the virtual hooks that derived dialogs override. Each group row's Tag holds
 * its GroupHardwareSecurity, which the grid and checkbox handlers edit in place and mark
 * SaveRequired. On OK, the click handler may warn about Deny View, saves the default choice, and
 * runs HandleOkEvent, which validates, writes changed security through the object's Link and calls
 * GetControls.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.Linq;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Common.Security;
using TelmeVan.CustomValidation;
using TelmeVan.Data;
using TelmeVan.DataGrid;
using TelmeVan.Premisys;
using TelmeVan.Extensions;
using System.Diagnostics;
using TelmeVan.Utilities;

namespace TelmeVan.Access.Common
{
    /// <summary>
    /// Derived property dialogs inherit the layout built by InitializeComponent and fill their own
    /// controls through the protected virtual hooks, which the Load handler calls after the common
    /// fields and security are in place.
    /// </summary>
    public class PropertiesBase : Form
    {
        /// <summary>
        /// Index of the group row whose permissions were last shown in the permissions grid; -1
        /// means none. The group selection handler sets it, and the inherited checkbox handler
        /// resets it before redrawing.
        /// </summary>
        private int _lastGroupRowIndex = -1;
        protected short _namespaceId = -1;
        private DataGridViewDisabledCheckBoxColumn _dataGridViewAllowColumn;
        private DataGridViewDisabledCheckBoxColumn _dataGridViewDenyColumn;
        /// <summary>
        /// Set in the Load handler to the Node_ID of the edited object or collection.
        /// </summary>
        protected short _databaseId = -1;
        /// <summary>
        /// Read once in the constructor and used to widen fixed pixel sizes. For example, a factor
        /// of 1.25 makes the 50-pixel Allow and Deny columns (int)62.5 = 62 pixels wide.
        /// </summary>
        protected readonly double _scalingFactor;
        /// <summary>
        /// Holds either an AccessBO or an AccessBOCollection; every method tests for or casts to
        /// one of these two types.
        /// </summary>
        protected object _AccessObject = null;
        /// <summary>
        /// Only the IDDataException catch blocks in the OK click and Load handlers set this field
        /// and the flag below; other exceptions are reported but leave both untouched.
        /// </summary>
        protected Exception _DataException = null;
        protected bool _DataExceptionOccurred = false;
        /// <summary>
        /// True only when the edited node's namespace allows a default template. The Load handler
        /// sets it, and HandleDefaultSave and the tab handler use it to decide whether to save the
        /// default and whether to show the checkbox.
        /// </summary>
        protected bool _canDefault = false;

        /// <summary>
        /// Becomes true once any permission cell or either security checkbox changes. SaveSecurity
        /// does nothing while it is false.
        /// </summary>
        private bool _securityNeedsSaved = false;

        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// The scaling factor is read before InitializeComponent, and the data source is only
        /// stored here; nothing reads it until the Load event.
        /// </summary>
        public PropertiesBase(object dataSource)
        {
            _scalingFactor = GraphicsHelper.GetScalingFactor();
            InitializeComponent();
            _AccessObject = dataSource;
        }

        /// <summary>
        /// Passes null as the data source.
        /// </summary>
        public PropertiesBase() : this(null)
        {
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the permissions tab for security administrators and decides whether OK is
        /// enabled. It must run after _AccessObject and IsEditMode are set, because it reads both.
        /// </summary>
        void LoadSecurity()
        {
            // Either administrator role gets the editable permissions tab; every other user loses
            // the tab, and OK also depends on object-level Add permission.
            if (Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator) || Thread.CurrentPrincipal.IsInRole(RoleName.SiteSecurityAdministrator))
            {
                // Removing and then adding the page puts the permissions tab last in the tab
                // control, whatever its earlier position.
                _TabControlProperties.TabPages.Remove(_tabPagePermissions);
                _TabControlProperties.TabPages.Add(_tabPagePermissions);
                if (_AccessObject is AccessBOCollection)
                {
                    AccessBOCollection collection = (AccessBOCollection)this._AccessObject;
                    // The inherited checkbox is hidden for a collection with no parent link,
                    // because the inherited handler copies values from Link.Parent.
                    if (collection.Link.Parent == null)
                    {
                        _checkBoxIsInherited.Visible = false;
                    }
                }

                #region Set up DataGridView's

                DataGridViewTextBoxColumn groupColumn = new DataGridViewTextBoxColumn();
                groupColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                groupColumn.HeaderText = ResUI.SecurityGroups;
                groupColumn.ReadOnly = true;
                _dataGridViewGroup.Columns.Add(groupColumn);

                DataGridViewTextBoxColumn permissionColumn = new DataGridViewTextBoxColumn();
                permissionColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                permissionColumn.HeaderText = ResUI.SecurityPermissions;
                permissionColumn.ReadOnly = true;

                _dataGridViewAllowColumn = new DataGridViewDisabledCheckBoxColumn();
                _dataGridViewAllowColumn.HeaderText = ResUI.SecurityAllow;
                // Only the two checkbox columns get scaled fixed widths; the text columns use Fill
                // and share whatever width is left.
                _dataGridViewAllowColumn.Width = (int)(50*_scalingFactor);
                _dataGridViewAllowColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                _dataGridViewAllowColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;

                _dataGridViewDenyColumn = new DataGridViewDisabledCheckBoxColumn();
                _dataGridViewDenyColumn.HeaderText = ResUI.SecurityDeny;
                _dataGridViewDenyColumn.Width = (int)(50*_scalingFactor);
                _dataGridViewDenyColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                _dataGridViewDenyColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;

                _dataGridViewPermissions.Columns.Add(permissionColumn);
                _dataGridViewPermissions.Columns.Add(_dataGridViewAllowColumn);
                _dataGridViewPermissions.Columns.Add(_dataGridViewDenyColumn);
                #endregion

                // Minimum panel sizes in pixels, not multiplied by the scaling factor.
                _splitContainerSecurity.Panel1MinSize = 175;
                _splitContainerSecurity.Panel2MinSize = 195;

                short namespaceid = -1;
                short databaseid = -1;
                // Replaced below by the object's own map; the value from MapGroupIdToSecurity is
                // the one that receives any groups added from the database.
                Dictionary<int, GroupHardwareSecurity> groupIdToSecurity = new Dictionary<int, GroupHardwareSecurity>();
                if (_AccessObject is AccessBO)
                {
                    AccessBO bo = (AccessBO)_AccessObject;
                    namespaceid = bo.NameSpaceID;
                    databaseid = bo.Node_ID;
                    groupIdToSecurity = bo.MapGroupIdToSecurity;
                    // The IsBase checkbox is hidden for IndicatorIcon nodes. For other nodes that
                    // are not Cabinet, it is hidden for Holiday nodes, for nodes whose link
                    // namespace is VideoCamera, and for nodes whose link has no children.
                    if (bo.NameSpaceID == NameSpaceIdEnum.IndicatorIcon
                        || (bo.NameSpaceID != NameSpaceIdEnum.Cabinet && (bo.NameSpaceID == (short)NodeType.Holiday
                        || (bo.Link != null && bo.Link.NamespaceId == (short)NodeType.VideoCamera)
                        || (bo.Link != null && bo.Link.Children.Count == 0))))
                    {
                        _checkBoxIsBase.Hide();
                    }
                }
                else 
                {
                    AccessBOCollection bocollection = (AccessBOCollection)_AccessObject;
                    namespaceid = bocollection.NameSpaceID;
                    databaseid = bocollection.Node_ID;
                    groupIdToSecurity = bocollection.MapGroupIdToSecurity;
                }

                foreach (KeyValuePair<int, GroupHardwareSecurity> kvp in groupIdToSecurity)
                {
                    // Clearing SaveRequired on the loaded entries means SaveSecurity later writes
                    // only groups edited in this dialog session.
                    kvp.Value.SaveRequired = false;
                    int rowindex = _dataGridViewGroup.Rows.Add(new object[] { kvp.Value.Name });
                    // The row Tag keeps the GroupHardwareSecurity object itself, so later edits
                    // through the grid change the same instance that SaveSecurity and the OK
                    // handler read back.
                    _dataGridViewGroup.Rows[rowindex].Tag = kvp.Value;
                }

                // Adds a row for every group in the database that the map does not have yet. For
                // example, if the map holds groups 1 and 2 and the database returns 1, 2 and 3,
                // rows 1 and 2 come from the map and group 3 is appended with empty flags, this
                // object's namespace and node id, and SaveRequired false.
                using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    ISingleResult<ID_GetAllGroupsResult> groups = db.ID_GetAllGroups();
                    foreach (ID_GetAllGroupsResult group in groups)
                    {
                        if (!groupIdToSecurity.ContainsKey(group.group_id))
                        {
                            groupIdToSecurity.Add(group.group_id, new GroupHardwareSecurity {GroupId = group.group_id, Name = group.display_name, NameSpaceId = namespaceid, DatabaseId = databaseid, SaveRequired = false });
                            int rowindex = _dataGridViewGroup.Rows.Add(new object[] { group.display_name });
                            _dataGridViewGroup.Rows[rowindex].Tag = groupIdToSecurity[group.group_id];
                        }
                    }
                    // No group starts selected, so the permissions grid stays empty until the user
                    // picks a group.
                    _dataGridViewGroup.ClearSelection();
                }
                // Administrators need only EditHardware when editing, or AddHardware when adding,
                // for OK to be enabled.
                if (_IsEditMode && Thread.CurrentPrincipal.IsInRole(RoleName.EditHardware))
                {
                    _ButtonOK.Enabled = true;
                }
                else if (!_IsEditMode && Thread.CurrentPrincipal.IsInRole(RoleName.AddHardware))
                {
                    _ButtonOK.Enabled = true;
                }
                else
                {
                    _ButtonOK.Enabled = false;
                }
            }
            else
            {
                // Users who are not security administrators never see the permissions grid, so no
                // group rows exist and SaveSecurity's loop and the Deny View check find nothing.
                _TabControlProperties.TabPages.Remove(_tabPagePermissions);

                Dictionary<int, GroupHardwareSecurity> securityMap = null;
                if (_AccessObject is AccessBO)
                {
                    securityMap = ((AccessBO)_AccessObject).MapGroupIdToSecurity;
                }
                else
                {
                    securityMap = ((AccessBOCollection)_AccessObject).MapGroupIdToSecurity;
                }

                // Besides the role, OK needs GroupSecurity.UserHasObjectPermission to report Add
                // permission on this object's group map, in both edit and add mode.
                if (_IsEditMode && Thread.CurrentPrincipal.IsInRole(RoleName.EditHardware) && GroupSecurity.UserHasObjectPermission(securityMap, AccessPermissionType.Add))
                {
                    _ButtonOK.Enabled = true;
                }
                else if (!_IsEditMode && Thread.CurrentPrincipal.IsInRole(RoleName.AddHardware) && GroupSecurity.UserHasObjectPermission(securityMap, AccessPermissionType.Add))
                {
                    _ButtonOK.Enabled = true;
                }
                else
                {
                    _ButtonOK.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Writes each group marked SaveRequired through AccessObject.Link.UpdateSecurity. The
        /// modify type comes from the group's IsBase and IsInherited flags. It runs only after an
        /// edit set _securityNeedsSaved and only for the two administrator roles.
        /// </summary>
        protected void SaveSecurity()
        {
            IAccessBOBase AccessObject = (IAccessBOBase)_AccessObject;
            short NodeID = AccessObject.Node_ID;
            string typeName = AccessObject.GetType().FullName;

            // Without any edit in the grid or checkboxes, no security is written, even if rows
            // were loaded.
            if (_securityNeedsSaved)
            {
                if (Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator) || Thread.CurrentPrincipal.IsInRole(RoleName.SiteSecurityAdministrator))
                {
                    bool securityIsDirty = false;
                    foreach (DataGridViewRow row in this._dataGridViewGroup.Rows)
                    {
                        GroupHardwareSecurity security = (GroupHardwareSecurity)row.Tag;
                        if (security.SaveRequired)
                        {
                            // The four flag combinations cover every case, so None stays only as
                            // the starting value.
                            GroupHardwareSecurityModifyType modifyType = GroupHardwareSecurityModifyType.None;
                            if (security.IsBase && security.IsInherited) //  database - inherited
                            {
                                modifyType = GroupHardwareSecurityModifyType.UpdateIsInherited;
                            }
                            else if (security.IsBase && !security.IsInherited)  // unTemplated - template
                            {
                                modifyType = GroupHardwareSecurityModifyType.IfNotExistInsertAndSetMode;
                            }
                            else if (!security.IsBase && security.IsInherited)  // database - template
                            {
                                modifyType = GroupHardwareSecurityModifyType.DeleteAndSetMode;
                            }
                            else if (!security.IsBase && !security.IsInherited)  // database - unTemplated
                            {
                                modifyType = GroupHardwareSecurityModifyType.IfNotExistInsert;
                            }

                            // Only base rows raise the object's SecurityIsDirty flag; non-base
                            // rows are still written, but the flag stays as it was.
                            if (security.IsBase)
                            {
                                securityIsDirty = true;
                            }
                            AccessObject.Link.UpdateSecurity(security, modifyType);
                        }
                    }
                    if (securityIsDirty)
                    {
                        AccessObject.SecurityIsDirty = true;
                    }
                }
            }
        }

        /// <summary>
        /// Shared failure path: shows the processing error, sets Cancel and closes the dialog.
        /// </summary>
        protected void HandlePropertiesDialogError()
        {
            MessageBox.Show(Constant.ExceptionFailUIProcessing, Constant.HeaderProcessingError, MessageBoxButtons.OK, MessageBoxIcon.Error);
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// Same as above but with the validation error message; it is not called anywhere in this
        /// class.
        /// </summary>
        protected void HandleValidationDialogError()
        {
            MessageBox.Show(Constant.ExceptionFailValidation, Constant.HeaderValidationError, MessageBoxButtons.OK, MessageBoxIcon.Error);
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// Applies the set-default checkbox when the node's namespace allows a default. Checked
        /// makes this node the default template, asking before it replaces another node. Unchecked
        /// clears this node as the default.
        /// </summary>
        protected void HandleDefaultSave()
        {
            if (_canDefault)
            {
                AccessBO nodeObject = (AccessBO)_AccessObject;
                if (_checkSetDefault.Checked)
                {
                    ID_HardwareTemplateReadResult template = null;

                    // Only the two single-person point types pass SioTypeFlag, which reads the
                    // node's point and its board record to pick the matching template.
                    if (nodeObject.NameSpaceID == (short)NodeType.SinglePersonInput 
                        || nodeObject.NameSpaceID == (short)NodeType.SinglePersonOutput)
                    {
                        template = HardwareTemplate.Read(nodeObject.NameSpaceID, SioTypeFlag);
                    }
                    else
                    {
                        template = HardwareTemplate.Read(nodeObject.NameSpaceID);
                    }

                    bool setDefault = true;
                    // A default is set without asking when no default exists yet or when this node
                    // already is the default. Only a different existing default triggers the
                    // Yes/No prompt, which defaults to No.
                    if (template.Node_ID.HasValue)
                    {
                        if (nodeObject.Node_ID != template.Node_ID.Value)
                        {
                            DialogResult result = MessageBox.Show(string.Format(Properties.Resources.Are_you_sure_you_want_to_overwrite_the_currently_assigned_default_, template.Name, template.TypeName),
                                string.Format(Properties.Resources.Overwrite_existing_default_for__0_, template.TypeName), MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2);
                            if (result == DialogResult.No)
                            {
                                setDefault = false;
                            }
                        }
                    }
                    if (setDefault)
                    {
                        if (nodeObject.NameSpaceID == (short)NodeType.SinglePersonInput 
                            || nodeObject.NameSpaceID == (short)NodeType.SinglePersonOutput)
                        {
                            HardwareTemplate.SetDefault(nodeObject.NameSpaceID, nodeObject.Node_ID, SioTypeFlag);
                        }
                        else
                        {
                            HardwareTemplate.SetDefault(nodeObject.NameSpaceID, nodeObject.Node_ID);
                        }
                    }
                }
                else
                {
                    // Runs whenever the checkbox is clear, even if this node was not the default.
                    HardwareTemplate.ClearDefault(nodeObject.NameSpaceID, nodeObject.Node_ID);
                }
            }
        }

        /// <summary>
        /// Hook for derived dialogs to fill their own controls; the Load handler calls it after
        /// LoadSecurity.
        /// </summary>
        protected virtual void LoadControls()
        {

        }

        /// <summary>
        /// Hook called right after LoadControls in the Load handler.
        /// </summary>
        protected virtual void LoadFilterableControls()
        {

        }

        /// <summary>
        /// Hook for derived dialogs to copy control values back to the edited object; HandleOkEvent
        /// calls it only after validation passes and security is saved.
        /// </summary>
        protected virtual void GetControls()
        {
        }

        /// <summary>
        /// Called when validation fails, so the user sees the failing field; derived dialogs with
        /// more tabs can pick another page.
        /// </summary>
        protected virtual void SelectTabInError()
        {
            _TabControlProperties.SelectedTab = _TabPageMain;
        }

        /// <summary>
        /// Asks the edited object or collection through DataChangedDialog whether its data changed.
        /// If it did, the dialog result becomes Yes and nothing is saved. Otherwise the form is
        /// validated and, if valid, security and control values are saved. The wait cursor is reset
        /// in finally, even on exceptions.
        /// </summary>
        protected virtual void HandleOkEvent()
        {
            this.Cursor = Cursors.WaitCursor;
            try
            {
                bool dataIsChanged = false;
                if (_AccessObject is AccessBOCollection)
                {
                    AccessBOCollection collection = (AccessBOCollection)_AccessObject;
                    dataIsChanged = collection.DataChangedDialog();
                }
                else
                {
                    AccessBO onenode = (AccessBO)_AccessObject;
                    dataIsChanged = onenode.DataChangedDialog();
                }
                if (!dataIsChanged)
                {
                    _FormValidator.Validate();
                    if (_FormValidator.IsValid)
                    {
                        SaveSecurity();
                        GetControls();
                    }
                    else
                    {
                        SelectTabInError();
                        // The OK button carries DialogResult.OK, so setting None here keeps the
                        // dialog open for correction.
                        DialogResult = DialogResult.None;
                    }
                }
                else
                {
                    DialogResult = DialogResult.Yes;
                }
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Hook called early in the Load handler, before any fields are filled.
        /// </summary>
        protected virtual void SetAdvancedUI()
        {

        }

        /// <summary>
        /// Warns once if any edited base group denies View; if the user declines, the dialog stays
        /// open. Then it saves the default choice and runs HandleOkEvent. Exceptions are reported
        /// and end the dialog with Cancel.
        /// </summary>
        void _ButtonOK_Click(object sender, EventArgs e)
        {
            try
            {
                bool saveAllowed = true;
                foreach (DataGridViewRow row in this._dataGridViewGroup.Rows)
                {
                    GroupHardwareSecurity security = (GroupHardwareSecurity)row.Tag;
                    // Only groups that are edited, based and denying View trigger the prompt.
                    if (security.SaveRequired && security.ViewDeny && security.IsBase)
                    {
                        string warning = Properties.Resources.Group_s__are_configured_with__Deny_View__;
                        string caption = Properties.Resources.Permissions_Warning;
                        DialogResult result = MessageBox.Show(warning, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question);

                        if (result == System.Windows.Forms.DialogResult.No)
                        {
                            saveAllowed = false;
                            break;
                        }
                        // After a Yes, the loop stops too, so one answer covers every matching
                        // group.
                        break;
                    }
                }
                if (saveAllowed)
                {
                    HandleDefaultSave();
                    HandleOkEvent();
                }
                else
                {
                    this.DialogResult = DialogResult.None;
                }
            }
            catch (IDDataException dataException)
            {
                Trace.WriteLine(Constant.LabelSource + dataException.Source + ", " + Constant.LabelDescription + dataException.Message);
                _DataExceptionOccurred = true;
                _DataException = dataException;
                AppContext.One.ExHandler.Handle(_DataException);
                MessageBox.Show(Constant.ExceptionFailAccessBoPropertySave, Constant.HeaderDataCorruptionError, MessageBoxButtons.OK, MessageBoxIcon.Error);
                this.DialogResult = DialogResult.Cancel;
                this.Close();
                return;
            }
            catch (Exception exception)
            {
                exception.WriteToTrace();
                AppContext.One.ExHandler.Handle(exception);
                MessageBox.Show(Constant.ExceptionFailAccessBoPropertySave, Constant.HeaderSaveError, MessageBoxButtons.OK, MessageBoxIcon.Error);
                this.DialogResult = DialogResult.Cancel;
                this.Close();
                return;
            }

        }

        /// <summary>
        /// Fills the common fields from the edited object, decides whether the set-default checkbox
        /// applies, builds security, and then calls the derived hooks. Any exception is reported
        /// and the dialog closes with Cancel. In design mode all of this is skipped.
        /// </summary>
        private void PropertiesBase_Load(object sender, EventArgs e)
        {
            try
            {
                _canDefault = false;
                bool showAdvancedUI = true;
                bool disableSecurityDialog = false;
                if (!DesignMode)
                {
                    _LabelImage.ImageList = _MasterImageList;
                    SetAdvancedUI();
                    if (_AccessObject is AccessBOCollection)
                    {
                        AccessBOCollection collection = (AccessBOCollection)_AccessObject;
                        // Collections in the Terminal and HubTerminal namespaces lose the
                        // permissions tab after LoadSecurity.
                        if (collection.NameSpaceID == (short)NodeType.Terminal || collection.NameSpaceID == (short)NodeType.HubTerminal)
                        {
                            disableSecurityDialog = true;
                        }
                        _LabelImage.ImageIndex = collection.DefaultIcon;
                        Text = collection.Name;
                        _TextBoxName.Text = collection.Name;
                        _TextBoxDescription.Text = collection.Description;
                        _databaseId = collection.Node_ID;
                    }
                    else
                    {
                        AccessBO onenode = (AccessBO)_AccessObject;
                        // Single nodes in the Mask, Locale and SpecialFunction namespaces lose the
                        // permissions tab as well.
                        if (onenode.NameSpaceID == (short)NodeType.Mask || onenode.NameSpaceID == (short)NodeType.Locale || onenode.NameSpaceID == (short)NodeType.SpecialFunction)
                        {
                            disableSecurityDialog = true;
                        }
                        _LabelImage.ImageIndex = onenode.DefaultIcon;
                        Text = onenode.Name;
                        _TextBoxName.Text = onenode.Name;
                        _TextBoxDescription.Text = onenode.Description;
                        if (onenode.NameSpaceID == (short)NodeType.SinglePersonInput 
                            || onenode.NameSpaceID == (short)NodeType.SinglePersonOutput)
                        {
                            _canDefault = NameSpace.CanDefault(onenode.NameSpaceID, SioTypeFlag);
                        }
                        else
                        {
                            _canDefault = NameSpace.CanDefault(onenode.NameSpaceID);
                        }
                        if (_canDefault)
                        {
                            short? defaultNodeId;

                            if (onenode.NameSpaceID == (short)NodeType.SinglePersonInput 
                                || onenode.NameSpaceID == (short)NodeType.SinglePersonOutput)
                            {
                                defaultNodeId = HardwareTemplate.Read(onenode.NameSpaceID, SioTypeFlag).Node_ID;
                            }
                            else
                            {
                                defaultNodeId = HardwareTemplate.Read(onenode.NameSpaceID).Node_ID;
                            }

                            // A node with no default template has a null Node_ID, which compares
                            // unequal, so the box starts unchecked.
                            _checkSetDefault.Checked = (defaultNodeId == onenode.Node_ID);
                        }
                        _databaseId = onenode.Node_ID;
                    }

                    // LoadSecurity may add the permissions tab again, so the namespace-based
                    // removal below must come after it.
                    LoadSecurity();
                    if (disableSecurityDialog)
                    {
                        _TabControlProperties.TabPages.Remove(_tabPagePermissions);
                    }
                    // When parsing fails, TryParse sets showAdvancedUI to false, so the checkbox
                    // stays hidden unless the setting parses as true; for example "True" shows it
                    // and an empty or unparsable value hides it.
                    if (Boolean.TryParse(AppContext.One.Settings.ShowAdvancedUI, out showAdvancedUI)) { }
                    _checkSetDefault.Visible = _canDefault && showAdvancedUI;
                    // Moves the checkbox to the top of the form's z-order among its sibling
                    // controls.
                    _checkSetDefault.BringToFront();
                    LoadControls();
                    LoadFilterableControls();
                }
            }
            catch (IDDataException dataException)
            {
                _DataExceptionOccurred = true;
                _DataException = dataException;
                AppContext.One.ExHandler.Handle(_DataException);
                MessageBox.Show(Constant.ExceptionFailAccessBoPropertyLoad, Constant.HeaderDataCorruptionError, MessageBoxButtons.OK, MessageBoxIcon.Error);
                this.DialogResult = DialogResult.Cancel;
                this.Close();
                return;
            }
            catch (Exception exception)
            {
                exception.WriteToTrace();
                AppContext.One.ExHandler.Handle(exception);
                MessageBox.Show(Constant.ExceptionFailAccessBoPropertyLoad, Constant.HeaderLoadError, MessageBoxButtons.OK, MessageBoxIcon.Error);
                this.DialogResult = DialogResult.Cancel;
                this.Close();
                return;
            }
        }

        /// <summary>
        /// Rebuilds the permissions grid for the newly selected group: four rows (View, Delete,
        /// Add, ViewActions), each tagged with its AccessPermissionType. The value and checkbox
        /// handlers are detached while the grid and checkboxes are filled, so loading a group does
        /// not count as an edit. They are attached again at the end.
        /// </summary>
        void _dataGridViewGroup_SelectionChanged(object sender, EventArgs e)
        {
            if (_dataGridViewGroup.SelectedRows.Count == 1)
            {
                _dataGridViewPermissions.CellValueChanged -= new DataGridViewCellEventHandler(_dataGridViewPermissions_CellValueChanged);
                _checkBoxIsInherited.CheckedChanged -= new EventHandler(_checkBoxIsInherited_CheckedChanged);
                _checkBoxIsBase.CheckedChanged -= new EventHandler(_checkBoxIsBase_CheckedChanged);

                // Runs only with exactly one selected row; the group grid allows one selection at
                // a time.
                this._lastGroupRowIndex = _dataGridViewGroup.SelectedRows[0].Index;
                GroupHardwareSecurity security = (GroupHardwareSecurity)_dataGridViewGroup.Rows[_lastGroupRowIndex].Tag;

                _dataGridViewPermissions.Rows.Clear();

                int viewrowindex = _dataGridViewPermissions.Rows.Add(new object[] { ResUI.GroupHardwareSecurityView, security.ViewAllow, security.ViewDeny });
                int deleterowindex = _dataGridViewPermissions.Rows.Add(new object[] { ResUI.GroupHardwareSecurityDelete, security.DeleteAllow, security.DeleteDeny });
                int addrowindex = _dataGridViewPermissions.Rows.Add(new object[] { ResUI.GroupHardwareSecurityAdd, security.AddAllow, security.AddDeny });
                int viewactionsrowindex = _dataGridViewPermissions.Rows.Add(new object[] { ResUI.GroupHardwareSecurityViewActions, security.ViewActionsAllow, security.ViewActionsDeny });

                _dataGridViewPermissions.Rows[viewrowindex].Tag = AccessPermissionType.View;
                _dataGridViewPermissions.Rows[deleterowindex].Tag = AccessPermissionType.Delete;
                _dataGridViewPermissions.Rows[addrowindex].Tag = AccessPermissionType.Add;
                _dataGridViewPermissions.Rows[viewactionsrowindex].Tag = AccessPermissionType.ViewActions;

                // Inherited groups show their values read-only, because every checkbox cell is
                // disabled.
                if (security.IsInherited)
                {
                    DataGridViewDisabledCheckBoxCell viewAllowCell = (DataGridViewDisabledCheckBoxCell)_dataGridViewPermissions.Rows[viewrowindex].Cells[_dataGridViewAllowColumn.Index];
                    DataGridViewDisabledCheckBoxCell viewDenyCell = (DataGridViewDisabledCheckBoxCell)_dataGridViewPermissions.Rows[viewrowindex].Cells[_dataGridViewDenyColumn.Index];
                    DataGridViewDisabledCheckBoxCell deleteAllowCell = (DataGridViewDisabledCheckBoxCell)_dataGridViewPermissions.Rows[deleterowindex].Cells[_dataGridViewAllowColumn.Index];
                    DataGridViewDisabledCheckBoxCell deleteDenyCell = (DataGridViewDisabledCheckBoxCell)_dataGridViewPermissions.Rows[deleterowindex].Cells[_dataGridViewDenyColumn.Index];
                    DataGridViewDisabledCheckBoxCell addAllowCell = (DataGridViewDisabledCheckBoxCell)_dataGridViewPermissions.Rows[addrowindex].Cells[_dataGridViewAllowColumn.Index];
                    DataGridViewDisabledCheckBoxCell addDenyCell = (DataGridViewDisabledCheckBoxCell)_dataGridViewPermissions.Rows[addrowindex].Cells[_dataGridViewDenyColumn.Index];
                    DataGridViewDisabledCheckBoxCell viewActionsAllowCell = (DataGridViewDisabledCheckBoxCell)_dataGridViewPermissions.Rows[viewactionsrowindex].Cells[_dataGridViewAllowColumn.Index];
                    DataGridViewDisabledCheckBoxCell viewActionsDenyCell = (DataGridViewDisabledCheckBoxCell)_dataGridViewPermissions.Rows[viewactionsrowindex].Cells[_dataGridViewDenyColumn.Index];

                    
                    viewAllowCell.Enabled = false;
                    viewDenyCell.Enabled = false;
                    deleteAllowCell.Enabled = false;
                    deleteDenyCell.Enabled = false;
                    addAllowCell.Enabled = false;
                    addDenyCell.Enabled = false;
                    viewActionsAllowCell.Enabled = false;
                    viewActionsDenyCell.Enabled = false;

                    _dataGridViewPermissions.Invalidate();
                }

                _checkBoxIsInherited.Checked = security.IsInherited;
                _checkBoxIsBase.Checked = security.IsBase;

                // Removing and adding again leaves each handler subscribed once, as the designer
                // set it up.
                _dataGridViewPermissions.CellValueChanged += new DataGridViewCellEventHandler(_dataGridViewPermissions_CellValueChanged);
                _checkBoxIsInherited.CheckedChanged += new EventHandler(_checkBoxIsInherited_CheckedChanged);
                _checkBoxIsBase.CheckedChanged += new EventHandler(_checkBoxIsBase_CheckedChanged);

            }
        }

        /// <summary>
        /// Keeps allow and deny exclusive for each permission row and copies the change into the
        /// selected group. Ticking one box sets that flag, clears the other in the model and the
        /// grid, and unticks the other cell. Unticking a box that the model still holds as set puts
        /// the tick back, so a choice can only be moved to the other column, not cleared.
        /// </summary>
        void _dataGridViewPermissions_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            try
            {

                if (_dataGridViewGroup.SelectedRows.Count == 1)
                {
                    // Both dirty markers are set before the value is checked, so even a click that
                    // is reverted marks the group for saving.
                    this._securityNeedsSaved = true;

                    GroupHardwareSecurity security = (GroupHardwareSecurity)this._dataGridViewGroup.SelectedRows[0].Tag;
                    security.SaveRequired = true;

                    DataGridViewRow row = _dataGridViewPermissions.Rows[e.RowIndex];
                    DataGridViewCell cell = row.Cells[e.ColumnIndex];

                    AccessPermissionType permissionType = (AccessPermissionType)row.Tag;


                    // Detached so that the cell writes below do not run this handler again; it is
                    // attached again before leaving the if block.
                    _dataGridViewPermissions.CellValueChanged -= new DataGridViewCellEventHandler(_dataGridViewPermissions_CellValueChanged);

                    bool val = (bool)cell.Value;

                    if (cell.ColumnIndex == _dataGridViewAllowColumn.Index)
                    {
                        switch (permissionType)
                        {
                            case AccessPermissionType.View:
                                if (val)
                                {
                                    security.ViewAllow = val;
                                    security.ViewDeny = !val;
                                    row.Cells[_dataGridViewDenyColumn.Index].Value = false;
                                }
                                else if (security.ViewAllow && !val)
                                {
                                    cell.Value = true;
                                }
                                break;
                            case AccessPermissionType.Delete:
                                if (val)
                                {
                                    security.DeleteAllow = val;
                                    security.DeleteDeny = !val;
                                    row.Cells[_dataGridViewDenyColumn.Index].Value = false;
                                }
                                else if (security.DeleteAllow && !val)
                                {
                                    cell.Value = true;
                                }
                                break;
                            case AccessPermissionType.Add:
                                if (val)
                                {
                                    security.AddAllow = val;
                                    security.AddDeny = !val;
                                    row.Cells[_dataGridViewDenyColumn.Index].Value = false;
                                }
                                else if (security.AddAllow && !val)
                                {
                                    cell.Value = true;
                                }
                                break;
                            case AccessPermissionType.ViewActions:
                                if (val)
                                {
                                    security.ViewActionsAllow = val;
                                    security.ViewActionsDeny = !val;
                                    row.Cells[_dataGridViewDenyColumn.Index].Value = false;
                                }
                                else if (security.ViewActionsAllow && !val)
                                {
                                    cell.Value = true;
                                }
                                break;
                        }
                    }
                    else if (cell.ColumnIndex == _dataGridViewDenyColumn.Index)
                    {
                        switch (permissionType)
                        {
                            case AccessPermissionType.View:
                                if (val)
                                {
                                    security.ViewDeny = val;
                                    security.ViewAllow = !val;
                                    row.Cells[_dataGridViewAllowColumn.Index].Value = false;
                                }
                                else if (security.ViewDeny && !val)
                                {
                                    cell.Value = true;
                                }
                                break;
                            case AccessPermissionType.Delete:
                                if (val)
                                {
                                    security.DeleteDeny = val;
                                    security.DeleteAllow = !val;
                                    row.Cells[_dataGridViewAllowColumn.Index].Value = false;
                                }
                                else if (security.DeleteDeny && !val)
                                {
                                    cell.Value = true;
                                }
                                break;
                            case AccessPermissionType.Add:
                                if (val)
                                {
                                    security.AddDeny = val;
                                    security.AddAllow = !val;
                                    row.Cells[_dataGridViewAllowColumn.Index].Value = false;
                                }
                                else if (security.AddDeny && !val)
                                {
                                    cell.Value = true;
                                }
                                break;
                            case AccessPermissionType.ViewActions:
                                if (val)
                                {
                                    security.ViewActionsDeny = val;
                                    security.ViewActionsAllow = !val;
                                    row.Cells[_dataGridViewAllowColumn.Index].Value = false;
                                }
                                else if (security.ViewActionsDeny && !val)
                                {
                                    cell.Value = true;
                                }
                                break;
                        }
                    }

                    // When a tick was put back, RefreshEdit makes the grid show the restored value
                    // in the cell being edited.
                    if (val != (bool)cell.Value)
                    {
                        _dataGridViewPermissions.RefreshEdit();
                    }
                    _dataGridViewPermissions.CellValueChanged += new DataGridViewCellEventHandler(_dataGridViewPermissions_CellValueChanged);
                }
            }
            catch (Exception exception)
            {
                AppContext.One.ExHandler.Handle(exception);
                HandlePropertiesDialogError();
            }

        }

        /// <summary>
        /// Commits checkbox edits at once, so CellValueChanged fires on each click rather than when
        /// the current cell changes.
        /// </summary>
        void _dataGridViewPermissions_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            if (_dataGridViewPermissions.CurrentCell is DataGridViewCheckBoxCell)
                _dataGridViewPermissions.CommitEdit(DataGridViewDataErrorContexts.Commit);
        }

        /// <summary>
        /// Records the inherited choice for the selected group. When checked, it copies all eight
        /// allow and deny values from the parent link's security for the same group and shows them
        /// read-only. When unchecked, it enables the cells again while keeping the copied values.
        /// </summary>
        void _checkBoxIsInherited_CheckedChanged(object sender, EventArgs e)
        {
            if (_dataGridViewGroup.SelectedRows.Count == 1)
            {
                this._securityNeedsSaved = true;

                GroupHardwareSecurity security = (GroupHardwareSecurity)_dataGridViewGroup.SelectedRows[0].Tag;
                security.IsInherited = _checkBoxIsInherited.Checked;
                security.SaveRequired = true;

                if (_checkBoxIsInherited.Checked)
                {
                    short namespaceid = -1;
                    short databaseid = -1;
                    int groupid = security.GroupId;
                    LinkNode link = null;


                    if (_AccessObject is AccessBO)
                    {
                        // Reads the parent through the object's Link; the checkbox is hidden for a
                        // collection whose link has no parent.
                        link = ((AccessBO)_AccessObject).Link.Parent;
                    }
                    else
                    {
                        link = ((AccessBOCollection)_AccessObject).Link.Parent;
                    }

                    namespaceid = link.NamespaceId;
                    databaseid = link.Id;

                    GroupHardwareSecurity templateSecurity = GroupHardwareSecurity.CreateGroupHardwareSecurity(namespaceid, databaseid, groupid);
                    templateSecurity.NameSpaceId = namespaceid;
                    templateSecurity.DatabaseId = databaseid;
                    templateSecurity.GroupId = groupid;

                    security.ViewAllow = templateSecurity.ViewAllow;
                    security.ViewDeny = templateSecurity.ViewDeny;
                    security.DeleteAllow = templateSecurity.DeleteAllow;
                    security.DeleteDeny = templateSecurity.DeleteDeny;
                    security.AddAllow = templateSecurity.AddAllow;
                    security.AddDeny = templateSecurity.AddDeny;
                    security.ViewActionsAllow = templateSecurity.ViewActionsAllow;
                    security.ViewActionsDeny = templateSecurity.ViewActionsDeny;

                    _lastGroupRowIndex = -1;
                    // Calls the selection handler directly to refill the grid with the copied
                    // values. Because IsInherited is now true, it also disables the cells.
                    _dataGridViewGroup_SelectionChanged(sender, e);

                    foreach (DataGridViewRow row in this._dataGridViewPermissions.Rows)
                    {
                        DataGridViewDisabledCheckBoxCell allowCell = (DataGridViewDisabledCheckBoxCell)row.Cells[_dataGridViewAllowColumn.Index];
                        DataGridViewDisabledCheckBoxCell denyCell = (DataGridViewDisabledCheckBoxCell)row.Cells[_dataGridViewDenyColumn.Index];

                        allowCell.Enabled = false;
                        denyCell.Enabled = false;
                    }
                }
                else
                {
                    foreach (DataGridViewRow row in this._dataGridViewPermissions.Rows)
                    {
                        DataGridViewDisabledCheckBoxCell allowCell = (DataGridViewDisabledCheckBoxCell)row.Cells[_dataGridViewAllowColumn.Index];
                        DataGridViewDisabledCheckBoxCell denyCell = (DataGridViewDisabledCheckBoxCell)row.Cells[_dataGridViewDenyColumn.Index];

                        allowCell.Enabled = true;
                        denyCell.Enabled = true;
                    }
                    _dataGridViewPermissions.Invalidate();
                }
            }
        }

        /// <summary>
        /// Only flips IsBase on the selected group and marks it for saving; SaveSecurity later
        /// chooses how to write it from IsBase and IsInherited.
        /// </summary>
        void _checkBoxIsBase_CheckedChanged(object sender, EventArgs e)
        {
            if (_dataGridViewGroup.SelectedRows.Count == 1)
            {
                this._securityNeedsSaved = true;

                GroupHardwareSecurity security = (GroupHardwareSecurity)_dataGridViewGroup.SelectedRows[0].Tag;
                security.IsBase = _checkBoxIsBase.Checked;
                security.SaveRequired = true;

            }
        }

        /// <summary>
        /// Shows the set-default checkbox on every tab except permissions, and only when the node's
        /// namespace allows a default.
        /// </summary>
        void _TabControlProperties_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_TabControlProperties.SelectedTab == _tabPagePermissions && _canDefault)
            {
                _checkSetDefault.Visible = false;
            }
            else if (_canDefault)
            {
                _checkSetDefault.Visible = true;
            }
            else
            {
                _checkSetDefault.Visible = false;
            }
        }

        #region Loaded Controls

        protected ImageList _MasterImageList;


        /// <summary>
        /// Set-only; the Load handler attaches this list to the icon label, so it must be assigned
        /// before the form loads.
        /// </summary>
        public ImageList MasterImageList
        {
            set { _MasterImageList = value; }
        }

        protected TabControl _TabControlProperties;
        protected TabPage _TabPageMain;

        protected ToolTip _ToolTip;
        protected CustomValidation.FormValidator _FormValidator;

        protected TextBox _TextBoxDescription;
        protected TextBox _TextBoxName;

        protected Label _LabelImage;
        protected Label _LabelInstructions;
        protected Button _ButtonCancel;
        protected Button _ButtonOK;
        protected Label _LabelDescription;
        protected Label _LabelName;
        protected CheckBox _checkSetDefault;

        protected TabPage _tabPagePermissions;
        private SplitContainer _splitContainerSecurity;
        private DataGridView _dataGridViewGroup;
        private CheckBox _checkBoxIsInherited;
        private CheckBox _checkBoxIsBase;
        private DataGridView _dataGridViewPermissions;



        /// <summary>
        /// Reads and writes the text of the instructions label above the tabs.
        /// </summary>
        protected string Instructions
        {
            set { _LabelInstructions.Text = value; }
            get { return _LabelInstructions.Text; }
        }

        #endregion

        #region Exception Handling

        /// <summary>
        /// Exception which caused the process to fail
        /// </summary>
        public Exception DataException
        {
            get { return _DataException; }
        }

        /// <summary>
        /// Boolean indicating an Exception caused the process to fail
        /// </summary>
        public bool DataExceptionOccurred
        {
            get { return _DataExceptionOccurred; }
        }
        #endregion

        #region Loaded Validation Controls

        protected CustomValidation.RequiredFieldValidator _RequiredFieldValidatorName;


        #endregion

        #region properties
        /// <summary>
        /// Decides which role enables OK in LoadSecurity: EditHardware when true, AddHardware when
        /// false. It must be set before the form loads.
        /// </summary>
        private bool _IsEditMode;

        public bool IsEditMode
        {
            get { return _IsEditMode; }
            set { _IsEditMode = value; }
        }

        /// <summary>
        /// Looks up the node's input point for SinglePersonInput, or its output point otherwise,
        /// then reads the SIO record by the point's SIO_ID and returns its flag. Every call site
        /// first checks for one of the two single-person types. The value is not cached, so each
        /// read queries again.
        /// </summary>
        private int? SioTypeFlag
        {
            get
            {
                int? SioTypeFlag = null;
                AccessBO nodeObject = (AccessBO)_AccessObject;
                if (nodeObject.NameSpaceID == (short)NodeType.SinglePersonInput)
                {
                    InputPoint input = InputPoint.Read(nodeObject.Node_ID);
                    SIO sio = SIO.Read(input.SIO_ID);
                    SioTypeFlag = sio.SioTypeFlag;
                }
                else
                {
                    OutputPoint output = OutputPoint.Read(nodeObject.Node_ID);
                    SIO sio = SIO.Read(output.SIO_ID);
                    SioTypeFlag = sio.SioTypeFlag;
                }
                return SioTypeFlag;
            }
        }

        #region Designer Generated Code
        /// <summary>
        /// Builds the designer layout, applying text and positions from the form's resources and
        /// wiring every event handler used above. The permissions tab starts inside the tab
        /// control, and OK and Cancel act as the accept and cancel buttons. Cancel skips
        /// validation.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PropertiesBase));
            this._TabControlProperties = new System.Windows.Forms.TabControl();
            this._TabPageMain = new System.Windows.Forms.TabPage();
            this._TextBoxDescription = new System.Windows.Forms.TextBox();
            this._LabelDescription = new System.Windows.Forms.Label();
            this._TextBoxName = new System.Windows.Forms.TextBox();
            this._LabelName = new System.Windows.Forms.Label();
            this._tabPagePermissions = new System.Windows.Forms.TabPage();
            this._splitContainerSecurity = new System.Windows.Forms.SplitContainer();
            this._dataGridViewGroup = new System.Windows.Forms.DataGridView();
            this._checkBoxIsInherited = new System.Windows.Forms.CheckBox();
            this._checkBoxIsBase = new System.Windows.Forms.CheckBox();
            this._dataGridViewPermissions = new System.Windows.Forms.DataGridView();
            this._LabelInstructions = new System.Windows.Forms.Label();
            this._LabelImage = new System.Windows.Forms.Label();
            this._ButtonCancel = new System.Windows.Forms.Button();
            this._ButtonOK = new System.Windows.Forms.Button();
            this._ToolTip = new System.Windows.Forms.ToolTip(this.components);
            this._checkSetDefault = new System.Windows.Forms.CheckBox();
            this._RequiredFieldValidatorName = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._FormValidator = new TelmeVan.CustomValidation.FormValidator();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            this._tabPagePermissions.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._splitContainerSecurity)).BeginInit();
            this._splitContainerSecurity.Panel1.SuspendLayout();
            this._splitContainerSecurity.Panel2.SuspendLayout();
            this._splitContainerSecurity.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewGroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewPermissions)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            resources.ApplyResources(this._TabControlProperties, "_TabControlProperties");
            this._TabControlProperties.Controls.Add(this._TabPageMain);
            this._TabControlProperties.Controls.Add(this._tabPagePermissions);
            this._TabControlProperties.Name = "_TabControlProperties";
            this._TabControlProperties.SelectedIndex = 0;
            this._TabControlProperties.SelectedIndexChanged += new System.EventHandler(this._TabControlProperties_SelectedIndexChanged);
            // 
            // _TabPageMain
            // 
            this._TabPageMain.BackColor = System.Drawing.Color.White;
            this._TabPageMain.Controls.Add(this._TextBoxDescription);
            this._TabPageMain.Controls.Add(this._LabelDescription);
            this._TabPageMain.Controls.Add(this._TextBoxName);
            this._TabPageMain.Controls.Add(this._LabelName);
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Name = "_TabPageMain";
            // 
            // _TextBoxDescription
            // 
            resources.ApplyResources(this._TextBoxDescription, "_TextBoxDescription");
            this._TextBoxDescription.Name = "_TextBoxDescription";
            this._ToolTip.SetToolTip(this._TextBoxDescription, resources.GetString("_TextBoxDescription.ToolTip"));
            // 
            // _LabelDescription
            // 
            resources.ApplyResources(this._LabelDescription, "_LabelDescription");
            this._LabelDescription.Name = "_LabelDescription";
            // 
            // _TextBoxName
            // 
            resources.ApplyResources(this._TextBoxName, "_TextBoxName");
            this._TextBoxName.Name = "_TextBoxName";
            this._ToolTip.SetToolTip(this._TextBoxName, resources.GetString("_TextBoxName.ToolTip"));
            // 
            // _LabelName
            // 
            resources.ApplyResources(this._LabelName, "_LabelName");
            this._LabelName.Name = "_LabelName";
            // 
            // _tabPagePermissions
            // 
            this._tabPagePermissions.BackColor = System.Drawing.Color.White;
            this._tabPagePermissions.Controls.Add(this._splitContainerSecurity);
            resources.ApplyResources(this._tabPagePermissions, "_tabPagePermissions");
            this._tabPagePermissions.Name = "_tabPagePermissions";
            // 
            // _splitContainerSecurity
            // 
            this._splitContainerSecurity.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this._splitContainerSecurity, "_splitContainerSecurity");
            this._splitContainerSecurity.Name = "_splitContainerSecurity";
            // 
            // _splitContainerSecurity.Panel1
            // 
            this._splitContainerSecurity.Panel1.Controls.Add(this._dataGridViewGroup);
            // 
            // _splitContainerSecurity.Panel2
            // 
            this._splitContainerSecurity.Panel2.Controls.Add(this._checkBoxIsInherited);
            this._splitContainerSecurity.Panel2.Controls.Add(this._checkBoxIsBase);
            this._splitContainerSecurity.Panel2.Controls.Add(this._dataGridViewPermissions);
            // 
            // _dataGridViewGroup
            // 
            this._dataGridViewGroup.AllowUserToAddRows = false;
            this._dataGridViewGroup.AllowUserToDeleteRows = false;
            this._dataGridViewGroup.AllowUserToResizeColumns = false;
            this._dataGridViewGroup.AllowUserToResizeRows = false;
            this._dataGridViewGroup.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this._dataGridViewGroup.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            resources.ApplyResources(this._dataGridViewGroup, "_dataGridViewGroup");
            this._dataGridViewGroup.MultiSelect = false;
            this._dataGridViewGroup.Name = "_dataGridViewGroup";
            this._dataGridViewGroup.RowHeadersVisible = false;
            this._dataGridViewGroup.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this._dataGridViewGroup.SelectionChanged += new System.EventHandler(this._dataGridViewGroup_SelectionChanged);
            // 
            // _checkBoxIsInherited
            // 
            resources.ApplyResources(this._checkBoxIsInherited, "_checkBoxIsInherited");
            this._checkBoxIsInherited.Name = "_checkBoxIsInherited";
            this._checkBoxIsInherited.UseVisualStyleBackColor = true;
            this._checkBoxIsInherited.CheckedChanged += new System.EventHandler(this._checkBoxIsInherited_CheckedChanged);
            // 
            // _checkBoxIsBase
            // 
            resources.ApplyResources(this._checkBoxIsBase, "_checkBoxIsBase");
            this._checkBoxIsBase.Name = "_checkBoxIsBase";
            this._checkBoxIsBase.UseVisualStyleBackColor = true;
            this._checkBoxIsBase.CheckedChanged += new System.EventHandler(this._checkBoxIsBase_CheckedChanged);
            // 
            // _dataGridViewPermissions
            // 
            this._dataGridViewPermissions.AllowUserToAddRows = false;
            this._dataGridViewPermissions.AllowUserToDeleteRows = false;
            this._dataGridViewPermissions.AllowUserToResizeColumns = false;
            this._dataGridViewPermissions.AllowUserToResizeRows = false;
            resources.ApplyResources(this._dataGridViewPermissions, "_dataGridViewPermissions");
            this._dataGridViewPermissions.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this._dataGridViewPermissions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this._dataGridViewPermissions.Name = "_dataGridViewPermissions";
            this._dataGridViewPermissions.RowHeadersVisible = false;
            this._dataGridViewPermissions.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this._dataGridViewPermissions_CellValueChanged);
            this._dataGridViewPermissions.CurrentCellDirtyStateChanged += new System.EventHandler(this._dataGridViewPermissions_CurrentCellDirtyStateChanged);
            // 
            // _LabelInstructions
            // 
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            this._LabelInstructions.Name = "_LabelInstructions";
            // 
            // _LabelImage
            // 
            resources.ApplyResources(this._LabelImage, "_LabelImage");
            this._LabelImage.Name = "_LabelImage";
            // 
            // _ButtonCancel
            // 
            resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
            this._ButtonCancel.CausesValidation = false;
            this._ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this._ButtonCancel.Name = "_ButtonCancel";
            // 
            // _ButtonOK
            // 
            resources.ApplyResources(this._ButtonOK, "_ButtonOK");
            this._ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this._ButtonOK.Name = "_ButtonOK";
            this._ButtonOK.Click += new System.EventHandler(this._ButtonOK_Click);
            // 
            // _ToolTip
            // 
            this._ToolTip.AutomaticDelay = 1000;
            this._ToolTip.AutoPopDelay = 10000;
            this._ToolTip.InitialDelay = 50;
            this._ToolTip.ReshowDelay = 50;
            // 
            // _checkSetDefault
            // 
            resources.ApplyResources(this._checkSetDefault, "_checkSetDefault");
            this._checkSetDefault.Name = "_checkSetDefault";
            this._checkSetDefault.UseVisualStyleBackColor = true;
            // 
            // _RequiredFieldValidatorName
            // 
            this._RequiredFieldValidatorName.ControlToValidate = this._TextBoxName;
            resources.ApplyResources(this._RequiredFieldValidatorName, "_RequiredFieldValidatorName");
            // 
            // _FormValidator
            // 
            this._FormValidator.HostingForm = this;
            // 
            // PropertiesBase
            // 
            this.AcceptButton = this._ButtonOK;
            resources.ApplyResources(this, "$this");
            this.CancelButton = this._ButtonCancel;
            this.Controls.Add(this._checkSetDefault);
            this.Controls.Add(this._TabControlProperties);
            this.Controls.Add(this._LabelInstructions);
            this.Controls.Add(this._LabelImage);
            this.Controls.Add(this._ButtonCancel);
            this.Controls.Add(this._ButtonOK);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PropertiesBase";
            this.Load += new System.EventHandler(this.PropertiesBase_Load);
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            this._tabPagePermissions.ResumeLayout(false);
            this._splitContainerSecurity.Panel1.ResumeLayout(false);
            this._splitContainerSecurity.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._splitContainerSecurity)).EndInit();
            this._splitContainerSecurity.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewGroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewPermissions)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        #endregion
    }
}
