/*
 * A global group of control points that supplies control-point details to its GlobalGroup base:
 * how to find the namespace for its points, which properties and actions dialogs to open, a
 * per-point change check and a permission check for its node.
 */
using System.Collections.Generic;
using System.Data.Linq;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using TelmeVan.AccessUI.Dialogs;
using TelmeVan.AccessUI.Actions.Global;
using TelmeVan.AccessUI.PropertiesDialogs.Global;
using TelmeVan.Premisys;
using TelmeVan.Access.Common;
using TelmeVan.Common.Security;

namespace TelmeVan.AccessUI.Objects.Global
{
    /// <summary>
    /// This class represents Global Control Points Objects.
    /// </summary>
    public class ControlPointGlobal : GlobalGroup
    {
        public ControlPointGlobal(LinkNode linkNode)
            : base(linkNode)
        {

        }

        public ControlPointGlobal(short databaseId, object parent)
            : base(databaseId, parent)
        {

        }

        public ControlPointGlobal(short databaseId, short pointNamespaceId, object parent, List<short> points)
            : base(databaseId, parent, points)
        {

        }

        protected override short GetPointNamespaceId(PremisysDataContext context)
        {
            // Matches the namespace whose UI_ID is the full type name of ControlPoint. First
            // throws if there is no such row.
            var query = context.NameSpaces.Where(namespaces => namespaces.UI_ID == typeof(ControlPoint).ToString())
                        .Select(namespaces => namespaces.NameSpace_ID).First();

            return query;
        }

        public override PropertiesBase GetPropertiesDialog()
        {
            // The dialog is given the current edit flag, and the flag is then set. So only the
            // first dialog can open outside edit mode.
            var dialog = new ControlPointGlobalProperties(this, isEditMode);
            isEditMode = true;

            return dialog;
        }

        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            return new ControlPointGlobalActions(this, methods);
        }

        public override int WerePointsDeleted()
        {
            // Returns 3 when AllPoints is empty. Otherwise the loop stops at the first point whose
            // check returns 2, or it returns the last point's result.
            int result = 3;

            foreach (var id in AllPoints)
            {
                result = base.WasDataChanged(typeof(ControlPoint).ToString(), id);
                if (result == 2)
                {
                    break;
                }
            }

            return result;
        }

        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            bool permissionGranted = true;

            permissionGranted &= Security.SecurityPermissionHelper.UserHasComponentPermissionForGlobalGroupControlPoint(_nodeId, permissionType);

            return permissionGranted;
        }
    }
}
