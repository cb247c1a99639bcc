/*
 * Properties dialog for a group of monitor points, built on GlobalGroupProperties. It points help
 * at a culture-specific help file and tells the base which collection and item types to use and
 * which permission check to apply when an item's properties are opened.
 */
using System;
using System.ComponentModel;
using System.Threading;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Security;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.PropertiesDialogs.Global
{
    public partial class MonitorPointGlobalProperties : GlobalGroupProperties
    {
        [Localizable(false)]
        public MonitorPointGlobalProperties(MonitorPointGlobal monitorPointGlobal, bool isEditMode)
            : base(monitorPointGlobal)
        {
            InitializeComponent();
            // For a UI culture of en-US this gives "<startup path>\en-US\IDentiHelp.chm".
            _helpProvider.HelpNamespace = string.Format("{0}\\{1}\\{2}", Application.StartupPath,
                Thread.CurrentThread.CurrentUICulture.Name, "IDentiHelp.chm");
            IsEditMode = isEditMode;
        }

        protected override void OpenGlobalItemPropertiesDialog(LinkNode sitesLinkNode, short siteId, short channelId, short controllerId, short pointId, int rowIndex)
        {
            // Ignores the context argument and checks View permission on the id alone.
            Func<PremisysDataContext, int, bool> hasPermission = (context, id) =>
                SecurityPermissionHelper.UserHasComponentPermissionForMonitorPoint(id, AccessPermissionType.View);

            OpenGlobalItemPropertiesDialog<MonitorPointCollection, MonitorPoint>(sitesLinkNode, siteId, channelId, controllerId, pointId, rowIndex, hasPermission);
        }
    }
}
