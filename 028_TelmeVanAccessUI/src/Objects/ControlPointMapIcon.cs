/*
 * Keeps a control point map icon's StateIcon in step with the hardware status of one control
 * point. RequestStatus attaches this class's handler to the shared EventClient, subscribes with
 * the filter from GetFilterSpec, then asks the server for the control point's supervised status.
 * The answer comes back as a hardware status event. The handler keeps only SrOP replies and copies
 * the status icon of the list entry whose index and name match this icon. ShowActionDialog opens a
 * ControlPoint actions dialog for the icon's node id, apart from the status path.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing;
using TelmeVan.Access.Eventing.HardwareStatusing;

namespace TelmeVan.AccessUI.Objects
{
    internal class ControlPointMapIcon : MapIcon
    {
        public ControlPointMapIcon ( int databaseId, object parent ) : base ( databaseId, parent )
        {
            _type = MapIconTypeEnum.ControlPoint;
        }

        public ControlPointMapIcon ( int databaseId, short mapId,
                                      short drillDownMapId, short mapIconNodeId,
                                      short mapIconNamespaceId,
                                      short mapIconSubTypeId, short mapIconScpId,
                                      short xPosition, short yPosition,
                                      int height, int width, int labelPosition,
                                      object parent )
            : base ( databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId,
                                mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width,
                                labelPosition, parent )
        {
            _type = MapIconTypeEnum.ControlPoint;
        }

        /// <summary>
        /// Narrows the subscription to SrOP replies from this icon's panel (MapIconScpId) and
        /// source index (MapIconMercuryIndex); RequestStatus hands the result to
        /// SubscribeToHardwareStatusEvents.
        /// </summary>
        public override AccessHardwareStatusFilterSpec GetFilterSpec ( )
        {
            var filterSpec = new AccessHardwareStatusFilterSpec ( ) ;

            // Set up filter to watch for hardware status events
            filterSpec.AddReplyType ( MercurySCPReplyType.SrOP ) ;

            // Set up filter to watch for hardware status events
            filterSpec.AddPanelID ( MapIconScpId ) ;
            filterSpec.AddSourceID ( ( short ) MapIconMercuryIndex ) ;

            return filterSpec;
        }

        // Request the status from the server and set
        // this map icon's state image based on the result
        public override void RequestStatus ( IAsi asi )
        {
            // Store the Mercury connection for use when the reply comes in
            _asi = asi ;

            // If we were subscribed for events previously, unsubscribe now

            _asi.EventClient.HardwareStatusEventReceived -= EventClient_HardwareStatusEventReceived;

            // Register for hardware status events
            _asi.EventClient.HardwareStatusEventReceived +=
                EventClient_HardwareStatusEventReceived;

            // Subscribing after the handler is attached and before the request below lets the
            // reply to that request reach EventClient_HardwareStatusEventReceived.
            _asi.EventClient.SubscribeToHardwareStatusEvents ( GetFilterSpec ( ) );

            // Sends the CpSupervised status request for this panel and index and returns at once;
            // StateIcon changes only when the reply event is handled.
            _asi.StatusRequestControlPoint ( MapIconScpId, ( short ) MapIconMercuryIndex,
                                            ( short ) SR_ACP.CpSupervised ) ;
        }

        public override void ShowActionDialog ( ImageList imgList, IMainFormAccessMethods methods )
        {
            var cp = new ControlPoint ( MapIconNodeId ) ;

            var result = cp.ActionsDialog ( imgList , methods ) ;
        }

        protected override bool ValidReportType ( MercurySCPReplyType replyType )
        {
            return replyType == MercurySCPReplyType.SrOP ;
        }

        /// <summary>
        /// Runs for each hardware status event raised to this handler, so it first drops anything
        /// that is not an SrOP reply. A null ReplyData gives a null report and the event is
        /// ignored. Each StatusReturnList entry whose MercuryIndex equals MapIconMercuryIndex and
        /// whose Name equals MapPointName assigns StateIcon, so when several entries match, the
        /// last one wins.
        /// </summary>
        protected override void EventClient_HardwareStatusEventReceived ( object sender,
                                                                    AccessHardwareStatusEventArgs
                                                                        args,
                                                                    AccessHardwareStatusEvent
                                                                        statusEvent )
        {
            if ( ValidReportType ( statusEvent.ReplyType ) )
            {
                var report = (SCPReplyAssetSrBase) (object) statusEvent.Reply.ReplyData ;

                if ( report != null )
                {
                    foreach ( var item in report.StatusReturnList )
                    {
                        if ( item.MercuryIndex == MapIconMercuryIndex &&
                             item.Name.Equals ( MapPointName ) )
                        {
                            StateIcon = item.StatusIcon;
                        }
                    }
                }
            }
        }
    }
}
