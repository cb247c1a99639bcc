/*
 * Places a cabinet on a map, creates neighbouring icons for its linked cabinets and keeps its
 * state icon and tooltip current. The full constructor reads the cabinet record. The short
 * constructor leaves the cabinet to be loaded on the first Update, using the icon's stored node
 * id. RequestStatus subscribes to cabinet hardware-status events. Incoming reports and
 * transactions go through CabinetIconHelper, which decides whether anything changed before the
 * icon, tooltip or map is refreshed.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.AccessUI.Utilities;
using TelmeVan.BusinessObject;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Objects
{
    internal class CabinetMapIcon : MapIcon
    {
        private Cabinet _cabinet;
        private CabinetIconHelper _cabinetIconHelper;

        public Cabinet CabinetParent { get { return _cabinet; } }
        public ZoomPictureBox ZoomPictureBoxParent { get; set; }

        /// <summary>
        /// Sets only the icon type, so _cabinet and _cabinetIconHelper stay null. Update must run
        /// before RequestStatus, ShowActionDialog or GetIconIdForTrans, which use them directly.
        /// </summary>
        public CabinetMapIcon(int databaseId, object parent)
            : base(databaseId, parent)
        {
            _type = MapIconTypeEnum.Cabinet_MapIcon;
        }

        public CabinetMapIcon(int databaseId, short mapId, short drillDownMapId, short mapIconNodeId, short mapIconNamespaceId, short mapIconSubTypeId, short mapIconScpId, short xPosition, short yPosition, int height, int width, int labelPosition, object parent)
            : base(databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId, mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width, labelPosition, parent)
        {
            _type = MapIconTypeEnum.Cabinet_MapIcon;
            _cabinet = new Cabinet(mapIconNodeId);
            _cabinet.Read();
            _cabinetIconHelper = new CabinetIconHelper(_cabinet);
        }

        /// <summary>
        /// Loads the cabinet and helper if they are missing, then re-reads its links on every
        /// Update. Link icons sit one icon width to either side: an icon at X=100 with width 32
        /// puts the right link at 132 and the left one at 68, both at the same Y.
        /// </summary>
        private void CreateMapIconsForCabinetLinks()
        {
            if (_cabinet == null)
            {
                // Node_ID is passed as a map icon id; -1 comes back when no row or no node is
                // found, and then the method returns early.
                int cabinetId = ReadCabinetNodeId(Node_ID);
                if (cabinetId != -1)
                {
                    _cabinet = new Cabinet(cabinetId);
                }

                if (_cabinet == null)
                {
                    return;
                }
            }
            
            // A FrontLatchId of -1 is taken to mean the cabinet has not been read yet, which
            // covers a cabinet just built from an id.
            if (_cabinet.FrontLatchId == -1)
            {
                _cabinet.Read();
            }

            if (_cabinetIconHelper == null)
            {
                _cabinetIconHelper = new CabinetIconHelper(_cabinet);
            }

            _cabinet.ReadCabinetLinks();

            if (_cabinet.RightCabinetLink != null)
            {
                CreateCabinetLinkIcon(_cabinet.RightCabinetLink, new Point(Location.X + Size.Width, Location.Y));
            }

            if (_cabinet.LeftCabinetLink != null)
            {
                CreateCabinetLinkIcon(_cabinet.LeftCabinetLink, new Point(Location.X - Size.Width, Location.Y));
            }
        }

        /// <summary>
        /// Returns without adding anything when the parent already holds an icon with namespace
        /// 152, the same node and the same map. Namespace 152 is the value this method assigns to
        /// new link icons, so repeated Update calls do not add duplicates.
        /// </summary>
        private void CreateCabinetLinkIcon(AccessBO linkedCabinet, Point location)
        {
            // The parent passed to the constructor must be a MapIconCollection, or this cast
            // throws.
            var iconCollectionParent = (MapIconCollection)_parent;
            if (iconCollectionParent.Cast<MapIcon>().Any(s => s.MapIconNamespaceId == 152 && s.MapIconNodeId == linkedCabinet.Node_ID && s.MapId == MapId))
            {
                return;
            }

            var leftCabinetIcon = (MapIcon)iconCollectionParent.AddChild(MapIconTypeEnum.Cabinet_MapIcon);
            leftCabinetIcon.MapIconMercuryIndex = linkedCabinet.Node_ID;
            leftCabinetIcon.MapId = MapId;
            leftCabinetIcon.MapIconNodeId = linkedCabinet.Node_ID;
            leftCabinetIcon.MapIconNamespaceId = 152;
            leftCabinetIcon.MapIconSubTypeId = 0;
            leftCabinetIcon.Location = location;
            leftCabinetIcon.Name = linkedCabinet.Name;
            leftCabinetIcon.MapIconUiId = linkedCabinet.UiId;
            leftCabinetIcon.MapIconScpId = -1;
            leftCabinetIcon.LoadIconTable();
            leftCabinetIcon.Update();
        }

        /// <summary>
        /// Opens its own data context for each call and returns the Node_ID of the matching
        /// Map_Icons row, or -1 when the row or its Node_ID is missing.
        /// </summary>
        private static int ReadCabinetNodeId(int mapIconId)
        {
            using (var cdb = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var mapIcon = cdb.Map_Icons.FirstOrDefault(s => s.Map_Icon_ID == mapIconId);
                if (mapIcon != null)
                {
                    if (mapIcon.Node_ID != null)
                    {
                        return (int)mapIcon.Node_ID;
                    }
                }
            }

            return -1;
        }

        public override void Update()
        {
            base.Update();
            CreateMapIconsForCabinetLinks();
        }

        public override AccessHardwareStatusFilterSpec GetFilterSpec()
        {
            var filterSpec = new AccessHardwareStatusFilterSpec();
            filterSpec.AddReplyType(MercurySCPReplyType.Cabinet);
            return filterSpec;
        }

        /// <summary>
        /// A cabinet with no monitor points gets a fixed state icon and no subscription. Removing
        /// the handler before adding it keeps exactly one attachment when this is called
        /// repeatedly.
        /// </summary>
        public override void RequestStatus(IAsi asi)
        {
            if (!_cabinet.GetAllMonitorPointIds().Any())
            {
                StateIcon = 195;
                return;
            }

            StateIcon = 525;

            _asi = asi;
            _asi.EventClient.HardwareStatusEventReceived -= EventClient_HardwareStatusEventReceived;
            _asi.EventClient.HardwareStatusEventReceived += EventClient_HardwareStatusEventReceived;
            _asi.EventClient.SubscribeToHardwareStatusEvents(GetFilterSpec());
        }

        public override void ShowActionDialog(ImageList imgList, IMainFormAccessMethods methods)
        {
            _cabinet.ActionsDialog(imgList, methods);
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            return replyType == MercurySCPReplyType.Cabinet;
        }

        /// <summary>
        /// Ignores non-cabinet replies and any reply whose data is null.
        /// </summary>
        protected override void EventClient_HardwareStatusEventReceived(object sender, AccessHardwareStatusEventArgs args, AccessHardwareStatusEvent statusEvent)
        {
            if (ValidReportType(statusEvent.ReplyType))
            {
                var hardwareStatusReport = (SCPReplyAssetSrBase)statusEvent.Reply.ReplyData;
                
                if(hardwareStatusReport != null)
                {
                    HandleHardwareStatusReport(hardwareStatusReport);
                }
            }
        }

        /// <summary>
        /// Applies only reports that carry a status list. The icon, tooltip and map are refreshed
        /// only when the helper reports a state change.
        /// </summary>
        private void HandleHardwareStatusReport(SCPReplyStatusReportBase report)
        {
            var monPointReport = (SCPReplySrMonitorPoint)report;
            
            if (monPointReport.StatusReturnList != null)
            {
                var statusReport = (SCPReplyAssetSrBase)report;
                var hasChanged = _cabinetIconHelper.UpdateStateUsingStatusReport(statusReport);
                
                if (hasChanged)
                {
                    StateIcon = _cabinetIconHelper.GetStateIconId();
                    ToolTip = _cabinetIconHelper.GetToolTipText();
                    RepaintMap();
                }
            }
        }

        /// <summary>
        /// Status events can arrive off the UI thread. In that case, Invoke calls this method again
        /// on the UI thread, where it invalidates the picture box. Exceptions are swallowed so that
        /// repainting never throws back into the event handler.
        /// </summary>
        private void RepaintMap()
        {
            try
            {
                if (ZoomPictureBoxParent.InvokeRequired)
                {
                    if (ZoomPictureBoxParent.IsDisposed == false)
                    {
                        VoidVoidSignatureHandler invoker = RepaintMap;
                        ZoomPictureBoxParent.Invoke(invoker);
                    }
                }
                else if (ZoomPictureBoxParent != null)
                {
                    ZoomPictureBoxParent.Invalidate();
                }
            }
            catch (Exception)
            {
                //Do Nothing
            }
        }

        /// <summary>
        /// Returns the helper's new state icon id when the transaction changes the cabinet state,
        /// otherwise -1. Cabinet-sourced transactions, end-vault requests for this node and every
        /// monitor-point clear or active event are passed to the helper, which decides whether they
        /// apply. The tooltip changes only on a change.
        /// </summary>
        public int GetIconIdForTrans(SCPReplyTransaction transaction)
        {
            if (transaction.SourceType == MercurySCPTransSrcType.Cabinet ||
                (transaction.TransType == MercurySCPTransType.EndVaultRequest && transaction.SourceDatabaseId == _cabinet.Node_ID) ||
                (transaction.TransType == MercurySCPTransType.MonitorPointClearEvent || transaction.TransType == MercurySCPTransType.MonitorPointActiveEvent))

            {
                var hasTransChanged = _cabinetIconHelper.UpdateWithTrans(transaction);

                if (hasTransChanged)
                {
                    ToolTip = _cabinetIconHelper.GetToolTipText();
                    return _cabinetIconHelper.GetStateIconId();
                }
            }

            return -1;
        }
    }
}
