/*
 * A WPF control, built entirely in code, that shows and edits each security group's Allow and Deny
 * flags for four permissions on one object. LoadSecurity has to run first: it keeps the object,
 * fills the list box with one GroupHardwareSecurity per group and records each group's loaded View
 * flags. Selecting a group copies its flags into the check box grid under the _filling guard.
 * Clicks write back into that selected instance and mark it SaveRequired. SaveSecurity and both
 * public properties then look only at marked groups.
 */
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using TelmeVan.Access.Common;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Wpf.Controls
{
    /// <summary>
    /// The permissions tab of the WPF property windows (plug-in devices, triggers, procedures,
    /// action groups): each security group's Allow/Deny of View, Delete, Add/Edit and Actions on
    /// one object, as the Windows Forms properties dialogs show it. Only security
    /// administrators may change it; SaveSecurity writes the groups changed here.
    /// </summary>
    public class PermissionsControl : UserControl
    {
        /// <summary>
        /// The order of this array sets the grid rows (entry i goes on row i + 1) and must line up,
        /// index for index, with the captions array in the constructor.
        /// </summary>
        private static readonly AccessPermissionType[] _permissionTypes =
            { AccessPermissionType.View, AccessPermissionType.Delete, AccessPermissionType.Add, AccessPermissionType.ViewActions };

        private readonly ListBox _listBoxGroups = new ListBox { MinWidth = 175 };
        private readonly Grid _gridPermissions = new Grid { Margin = new Thickness(8, 0, 0, 0) };
        private readonly CheckBox _checkBoxIsInherited = new CheckBox { Content = "Inherited", Margin = new Thickness(0, 4, 0, 0) };
        private readonly CheckBox _checkBoxIsBase = new CheckBox { Content = "Base", Margin = new Thickness(0, 4, 0, 0) };
        /// <summary>
        /// Holds each group's View allow and deny as loaded, index 0 and 1, for
        /// IsViewPermissionModified to compare against.
        /// </summary>
        private readonly Dictionary<GroupHardwareSecurity, bool[]> _loadedViewFlags = new Dictionary<GroupHardwareSecurity, bool[]>();
        private readonly Dictionary<AccessPermissionType, CheckBox[]> _permissionBoxes = new Dictionary<AccessPermissionType, CheckBox[]>();
        private AccessBO _accessObject;
        /// <summary>
        /// Set while ShowSelectedGroup copies a group into the boxes; both click handlers return
        /// early while it is set.
        /// </summary>
        private bool _filling;

        public PermissionsControl()
        {
            // Column 0 holds the stretching captions, and columns 1 and 2 hold the Allow and Deny
            // boxes sized to their content.
            _gridPermissions.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(1, GridUnitType.Star) });
            _gridPermissions.ColumnDefinitions.Add(new ColumnDefinition { Width = GridLength.Auto });
            _gridPermissions.ColumnDefinitions.Add(new ColumnDefinition { Width = GridLength.Auto });
            // Row 0 is the header row, so the permission rows start at 1.
            AddCell(new TextBlock { Text = TelmeVan.Access.Common.ResUI.SecurityPermissions }, 0, 0);
            AddCell(new TextBlock { Text = TelmeVan.Access.Common.ResUI.SecurityAllow, Margin = new Thickness(8, 0, 8, 0) }, 0, 1);
            AddCell(new TextBlock { Text = TelmeVan.Access.Common.ResUI.SecurityDeny }, 0, 2);
            string[] captions = { TelmeVan.Access.Common.ResUI.GroupHardwareSecurityView, TelmeVan.Access.Common.ResUI.GroupHardwareSecurityDelete, TelmeVan.Access.Common.ResUI.GroupHardwareSecurityAdd, TelmeVan.Access.Common.ResUI.GroupHardwareSecurityViewActions };
            for (int i = 0; i < _permissionTypes.Length; i++)
            {
                // Copying the array entry into a loop-body local gives each click lambda its own
                // value; capturing i would make every handler see the final value of i.
                AccessPermissionType type = _permissionTypes[i];
                var allow = new CheckBox { HorizontalAlignment = HorizontalAlignment.Center };
                var deny = new CheckBox { HorizontalAlignment = HorizontalAlignment.Center };
                // The click has already toggled the box, so IsChecked passes its new state.
                allow.Click += (s, e) => PermissionClicked(type, true, allow.IsChecked == true);
                deny.Click += (s, e) => PermissionClicked(type, false, deny.IsChecked == true);
                _permissionBoxes[type] = new[] { allow, deny };
                AddCell(new TextBlock { Text = captions[i] }, i + 1, 0);
                AddCell(allow, i + 1, 1);
                AddCell(deny, i + 1, 2);
            }
            var right = new StackPanel();
            right.Children.Add(_gridPermissions);
            right.Children.Add(_checkBoxIsInherited);
            right.Children.Add(_checkBoxIsBase);
            var panel = new DockPanel();
            var left = new GroupBox { Header = TelmeVan.Access.Common.ResUI.SecurityGroups, Content = _listBoxGroups };
            DockPanel.SetDock(left, Dock.Left);
            panel.Children.Add(left);
            panel.Children.Add(right);
            Content = panel;
            // The permission side stays disabled until ShowSelectedGroup finds a selected group.
            right.IsEnabled = false;

            _listBoxGroups.DisplayMemberPath = nameof(GroupHardwareSecurity.Name);
            _listBoxGroups.SelectionChanged += (s, e) => ShowSelectedGroup(right);
            _checkBoxIsInherited.Click += (s, e) => FlagClicked(security => security.IsInherited = _checkBoxIsInherited.IsChecked == true);
            _checkBoxIsBase.Click += (s, e) => FlagClicked(security => security.IsBase = _checkBoxIsBase.IsChecked == true);
        }

        /// <summary>
        /// True when a group changed here denies View and is the base of the object's children.
        /// </summary>
        public bool IsAnySecurityGroupViewDenyAndIsBase
        {
            // Only SaveRequired groups count, so a group that was loaded denied and base but not
            // touched here returns false.
            get { return Groups.Any(s => s.SaveRequired && s.ViewDeny && s.IsBase); }
        }

        /// <summary>
        /// True when a group's View allow or deny differs from what was loaded.
        /// </summary>
        public bool IsViewPermissionModified
        {
            // Every listed group has a snapshot entry, because LoadSecurity adds both together.
            // For example, loaded {true, false}, then Deny is checked, giving ViewAllow false and
            // ViewDeny true, so the result is true.
            get { return Groups.Any(s => s.SaveRequired && (_loadedViewFlags[s][0] != s.ViewAllow || _loadedViewFlags[s][1] != s.ViewDeny)); }
        }

        private IEnumerable<GroupHardwareSecurity> Groups
        {
            get { return _listBoxGroups.Items.Cast<GroupHardwareSecurity>(); }
        }

        private static bool IsSecurityAdministrator
        {
            // Either role is enough, for both loading and saving.
            get { return Thread.CurrentPrincipal.IsInRole(RoleName.SecurityAdministrator) || Thread.CurrentPrincipal.IsInRole(RoleName.SiteSecurityAdministrator); }
        }

        /// <summary>
        /// Lists every security group with its permissions on the object; a group without an
        /// entry gets a blank one. Users who are not security administrators see nothing.
        /// </summary>
        public void LoadSecurity(AccessBO accessObject)
        {
            _accessObject = accessObject;
            // The list and snapshot are cleared before the role check, so a non-administrator is
            // left with an empty, disabled control.
            _listBoxGroups.Items.Clear();
            _loadedViewFlags.Clear();
            if (!IsSecurityAdministrator)
            {
                IsEnabled = false;
                return;
            }
            // When the object already has a map, blank groups are added into that same dictionary
            // rather than into a copy.
            Dictionary<int, GroupHardwareSecurity> groupIdToSecurity = accessObject.MapGroupIdToSecurity ?? new Dictionary<int, GroupHardwareSecurity>();
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                foreach (ID_GetAllGroupsResult group in db.ID_GetAllGroups())
                {
                    // A group that already has an entry keeps it. Any other group gets a blank
                    // entry carrying its display name and the object's namespace and node id.
                    if (!groupIdToSecurity.ContainsKey(group.group_id))
                    {
                        groupIdToSecurity.Add(group.group_id, new GroupHardwareSecurity { GroupId = group.group_id, Name = group.display_name, NameSpaceId = accessObject.NameSpaceID, DatabaseId = accessObject.Node_ID });
                    }
                }
            }
            foreach (GroupHardwareSecurity security in groupIdToSecurity.Values)
            {
                // Cleared so that loading alone never counts as a change.
                security.SaveRequired = false;
                _loadedViewFlags[security] = new[] { security.ViewAllow, security.ViewDeny };
                _listBoxGroups.Items.Add(security);
            }
        }

        /// <summary>
        /// Writes the groups changed here to the object's link, as the properties dialogs do.
        /// </summary>
        public void SaveSecurity()
        {
            if (_accessObject == null || !IsSecurityAdministrator)
            {
                return;
            }
            bool securityIsDirty = false;
            foreach (GroupHardwareSecurity security in Groups.Where(s => s.SaveRequired))
            {
                GroupHardwareSecurityModifyType modifyType;
                // Base and inherited gives UpdateIsInherited, and base alone gives
                // IfNotExistInsertAndSetMode. Only these base cases mark the object's security
                // dirty.
                if (security.IsBase)
                {
                    modifyType = security.IsInherited ? GroupHardwareSecurityModifyType.UpdateIsInherited : GroupHardwareSecurityModifyType.IfNotExistInsertAndSetMode;
                    securityIsDirty = true;
                }
                else
                {
                    // Inherited but not base gives DeleteAndSetMode; neither flag gives
                    // IfNotExistInsert.
                    modifyType = security.IsInherited ? GroupHardwareSecurityModifyType.DeleteAndSetMode : GroupHardwareSecurityModifyType.IfNotExistInsert;
                }
                _accessObject.Link.UpdateSecurity(security, modifyType);
            }
            if (securityIsDirty)
            {
                _accessObject.SecurityIsDirty = true;
            }
        }

        private void AddCell(UIElement element, int row, int column)
        {
            // Adds Auto-height rows until the target row exists. The first call, for row 0, adds
            // one row, and the ViewActions row 4 needs five.
            while (_gridPermissions.RowDefinitions.Count <= row)
            {
                _gridPermissions.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });
            }
            Grid.SetRow(element, row);
            Grid.SetColumn(element, column);
            _gridPermissions.Children.Add(element);
        }

        private void ShowSelectedGroup(FrameworkElement right)
        {
            var security = _listBoxGroups.SelectedItem as GroupHardwareSecurity;
            right.IsEnabled = security != null;
            if (security == null)
            {
                return;
            }
            _filling = true;
            foreach (AccessPermissionType type in _permissionTypes)
            {
                bool[] flags = GetFlags(security, type);
                _permissionBoxes[type][0].IsChecked = flags[0];
                _permissionBoxes[type][1].IsChecked = flags[1];
                // An inherited group's flags are still shown, but its boxes can't be clicked.
                _permissionBoxes[type][0].IsEnabled = !security.IsInherited;
                _permissionBoxes[type][1].IsEnabled = !security.IsInherited;
            }
            _checkBoxIsInherited.IsChecked = security.IsInherited;
            _checkBoxIsBase.IsChecked = security.IsBase;
            _filling = false;
        }

        /// <summary>
        /// Allow and Deny of one permission exclude each other, and a checked one is cleared only
        /// by checking the other.
        /// </summary>
        private void PermissionClicked(AccessPermissionType type, bool allowClicked, bool isChecked)
        {
            var security = _listBoxGroups.SelectedItem as GroupHardwareSecurity;
            if (_filling || security == null)
            {
                return;
            }
            // The group is marked even when the click changes no flag.
            security.SaveRequired = true;
            // The flags are read before any SetFlags, so an unchecking click can restore them.
            bool[] flags = GetFlags(security, type);
            if (isChecked)
            {
                // Checking one side sets it and clears the other. Checking Allow on a denied group
                // gives Allow true and Deny false.
                SetFlags(security, type, allowClicked, !allowClicked);
            }
            // For an unchecking click the boxes are reset from the unchanged flags. Unchecking
            // Deny on {false, true} shows Deny checked again.
            _permissionBoxes[type][0].IsChecked = isChecked ? allowClicked : flags[0];
            _permissionBoxes[type][1].IsChecked = isChecked ? !allowClicked : flags[1];
        }

        private void FlagClicked(System.Action<GroupHardwareSecurity> setFlag)
        {
            var security = _listBoxGroups.SelectedItem as GroupHardwareSecurity;
            if (_filling || security == null)
            {
                return;
            }
            security.SaveRequired = true;
            setFlag(security);
            // Redraws the selected group so a changed Inherited flag turns the permission boxes on
            // or off. The grid's parent is the same panel the list's handler passes in.
            ShowSelectedGroup((FrameworkElement)_gridPermissions.Parent);
        }

        private static bool[] GetFlags(GroupHardwareSecurity security, AccessPermissionType type)
        {
            switch (type)
            {
                case AccessPermissionType.View: return new[] { security.ViewAllow, security.ViewDeny };
                case AccessPermissionType.Delete: return new[] { security.DeleteAllow, security.DeleteDeny };
                case AccessPermissionType.Add: return new[] { security.AddAllow, security.AddDeny };
                // ViewActions, and any type not matched above, falls to this branch; SetFlags does
                // the same.
                default: return new[] { security.ViewActionsAllow, security.ViewActionsDeny };
            }
        }

        private static void SetFlags(GroupHardwareSecurity security, AccessPermissionType type, bool allow, bool deny)
        {
            switch (type)
            {
                case AccessPermissionType.View: security.ViewAllow = allow; security.ViewDeny = deny; break;
                case AccessPermissionType.Delete: security.DeleteAllow = allow; security.DeleteDeny = deny; break;
                case AccessPermissionType.Add: security.AddAllow = allow; security.AddDeny = deny; break;
                default: security.ViewActionsAllow = allow; security.ViewActionsDeny = deny; break;
            }
        }
    }
}
