using System;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The hardware monitoring and control window: the hardware trees of <see cref="HardwareComponentTreeBase"/>,
    /// where a double-clicked item opens the actions (status and manual control) dialog of its object.
    /// </summary>
    public class MonitorHW : HardwareComponentTreeBase
    {
        public MonitorHW()
            : base("MonitorHW")
        {
            Name = "MonitorHW";
            Text = "Monitor Hardware";
            Load += (sender, e) => LoadHardwareTreeView(false);
        }

        /// <summary>
        /// Whether the controller of the object (or, for no object, the controller with the id
        /// <paramref name="scpId"/>) is polled. An object under no controller is always polled.
        /// </summary>
        public static bool IsPollingEnabledForAccessBo(AccessBO accessBo, int scpId)
        {
            if (accessBo is SCP controller)
            {
                scpId = controller.SCP_ID;
            }
            else if (accessBo != null)
            {
                // The controller is the SCP node above the object's node in the hardware tree.
                LinkNode node = accessBo.Link;
                while (node != null && node.UiId != typeof(SCP).FullName)
                {
                    node = node.Parent;
                }
                if (node == null)
                {
                    return true;
                }
                scpId = node.Id;
            }

            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var scp = dataContext.SCPs.FirstOrDefault(s => s.SCP_ID == scpId);
                return scp != null && scp.IsPolling;
            }
        }

        /// <summary>
        /// Opens the actions dialog of the double-clicked item's object.
        /// </summary>
        protected override void HandleListViewItemDoubleClicked(object sender, EventArgs e)
        {
            var linkNode = _listViewItems.SelectedItems.Count == 1 ? _listViewItems.SelectedItems[0].Tag as LinkNode : null;
            AccessBO accessBo = linkNode?.AccessObjectLink;
            if (accessBo == null)
            {
                base.HandleListViewItemDoubleClicked(sender, e);
                return;
            }

            try
            {
                var dialog = accessBo.GetActionsDialog((IMainFormAccessMethods)MdiParent);
                dialog.MdiParent = MdiParent;
                dialog.Show();
            }
            catch (Exception ex)
            {
                HandleUIException(ex);
            }
        }
    }
}
