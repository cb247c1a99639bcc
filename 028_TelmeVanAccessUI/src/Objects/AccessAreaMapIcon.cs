using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing.HardwareStatusing;

namespace TelmeVan.AccessUI.Objects
{
    /// <summary>
    /// Map icon for an access area. Unlike the door and control point icons it adds no panel or
    /// source filter and does not override the event handler, so matching is left to the base
    /// class.
    /// </summary>
    internal class AccessAreaMapIcon : MapIcon
    {
        public AccessAreaMapIcon ( int databaseId, object parent ) : base ( databaseId, parent )
        {
            // The type is set after the base constructor runs, so the base constructor cannot rely
            // on it.
            _type = MapIconTypeEnum.AccessArea;
        }

        public AccessAreaMapIcon ( int databaseId, short mapId,
                                short drillDownMapId, short mapIconNodeId,
                                short mapIconNamespaceId,
                                short mapIconSubTypeId, short mapIconScpId,
                                short xPosition, short yPosition,
                                int height, int width, int labelPosition,
                                object parent ) : base ( databaseId, mapId, drillDownMapId, mapIconNodeId,
                                                                  mapIconNamespaceId,
                                                                  mapIconSubTypeId, mapIconScpId, xPosition,
                                                                  yPosition, height, width,
                                                                  labelPosition, parent )
        {
            _type = MapIconTypeEnum.AccessArea;
        }

        public override AccessHardwareStatusFilterSpec GetFilterSpec ( )
        {
            // Only the reply type is filtered here, so the subscription covers area status replies
            // from every panel and area.
            var filterSpec = new AccessHardwareStatusFilterSpec ( );

            // Set up filter to watch for hardware status events
            filterSpec.AddReplyType ( MercurySCPReplyType.SrAAG );

            return filterSpec;
        }

        // Request the status from the server and set
        // this map icon's state image based on the result
        public override void RequestStatus ( IAsi asi )
        {
            // Store the Mercury connection for use when the reply comes in
            _asi = asi;

            // If we were subscribed for events previously, unsubscribe now

            _asi.EventClient.HardwareStatusEventReceived -= EventClient_HardwareStatusEventReceived;

            // Register for hardware status events
            _asi.EventClient.HardwareStatusEventReceived +=
                EventClient_HardwareStatusEventReceived;

            // Subscribe for access events if we weren't previously
            _asi.EventClient.SubscribeToHardwareStatusEvents ( GetFilterSpec ( ) );

            //send request
            _asi.StatusRequestAccessArea ( MapIconScpId, ( short ) MapIconMercuryIndex,
                                          (short) SR_AAG.AreaStatusSupervised );
        }

        public override void ShowActionDialog ( ImageList imgList, IMainFormAccessMethods methods )
        {
            // A new AccessArea is built from the node id on each call; the dialog result is not
            // used.
            var aa = new AccessArea ( MapIconNodeId ) ;

            var result = aa.ActionsDialog ( imgList , methods );
        }

        /// <summary>
        /// The event handler checks this first, so a reply of any other type never changes the
        /// icon.
        /// </summary>
        protected override bool ValidReportType ( MercurySCPReplyType replyType )
        {
            return replyType == MercurySCPReplyType.SrAAG;
        }
    }
}
