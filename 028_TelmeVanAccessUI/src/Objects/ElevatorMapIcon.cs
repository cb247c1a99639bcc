/*
 * Keeps an elevator map icon's StateIcon in step with SrAcr status replies for one panel and
 * reader index. RequestStatus wires the event handler to the shared EventClient, subscribes with
 * GetFilterSpec's filter and sends an AcrSupervised status request, whose answer comes back as a
 * hardware status event. Matching replies go to DetermineStatus, which reads the door, reader and
 * access point status words and the Mode value, then applies the highest-priority state found.
 * ShowActionDialog opens the Elevator actions dialog for the icon's node id.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing.HardwareStatusing;

namespace TelmeVan.AccessUI.Objects
{
    internal class ElevatorMapIcon : MapIcon
    {
        // Elevator Status States
        private const short STATUS_MODE_DISABLE = 1 ;
        private const short STATUS_MODE_UNLOCKED = 2 ;
        private const short STATUS_MODE_LOCKED = 3 ;
        /// <summary>
        /// These are the return codes of DetermineStatus, with 0 meaning no state matched. There is
        /// no 4, and values 1 to 3 coincide with the STATUS_MODE_* values, so the two groups cannot
        /// be told apart by number alone.
        /// </summary>
        private const short STATUS_SECURE = 1 ;
        private const short STATUS_ALARM = 2 ;
        private const short STATUS_FAULT = 3 ;
        private const short STATUS_OFFLINE = 5 ;
        private const short STATUS_ENTRANCE_DELAY = 6 ;
        private const short STATUS_EXIT_DELAY = 7 ;
        private const short STATUS_PENDING_ACCESS = 8 ;
        private const short STATUS_UNLOCKED = 9 ;
        private const short STATUS_LOCKED = 10 ;
        private const short STATUS_DISABLED = 11 ;

        public ElevatorMapIcon ( int databaseId, object parent ) : base ( databaseId, parent )
        {
            _type = MapIconTypeEnum.Elevator;
        }

        public ElevatorMapIcon ( int databaseId, short mapId, short drillDownMapId,
                                      short mapIconNodeId, short mapIconNamespaceId,
                                      short mapIconSubTypeId, short mapIconScpId, short xPosition,
                                      short yPosition, int height, int width, int labelPosition,
                                      object parent )
            : base ( databaseId, mapId, drillDownMapId, mapIconNodeId, mapIconNamespaceId,
                                mapIconSubTypeId, mapIconScpId, xPosition, yPosition, height, width,
                                labelPosition, parent )
        {
            _type = MapIconTypeEnum.Elevator;
        }

        /// <summary>
        /// Restricts the subscription to SrAcr replies from MapIconScpId and source index
        /// MapIconMercuryIndex; replies are still checked for panel and number when handled.
        /// </summary>
        public override AccessHardwareStatusFilterSpec GetFilterSpec ( )
        {
            var filterSpec = new AccessHardwareStatusFilterSpec ( ) ;

            // Set up filter to watch for hardware status events
            filterSpec.AddReplyType ( MercurySCPReplyType.SrAcr ) ;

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

            // The handler is attached and the subscription made before the request below, so its
            // reply has somewhere to go.
            _asi.EventClient.SubscribeToHardwareStatusEvents ( GetFilterSpec ( ) );

            // Sends the AcrSupervised request and returns at once; StateIcon is set only when the
            // reply event is handled.
            _asi.StatusRequestAcr ( MapIconScpId , ( short ) MapIconMercuryIndex ,
                                          ( short ) SR_ACR.AcrSupervised ) ;
        }


        /// <summary>
        /// Opens the actions dialog of an Elevator built from the icon's node id.
        /// </summary>
        public override void ShowActionDialog ( ImageList imgList, IMainFormAccessMethods methods )
        {
            var elevator = new Elevator ( MapIconNodeId ) ;

            var results = elevator.ActionsDialog ( imgList , methods ) ;
        }

        protected override bool ValidReportType ( MercurySCPReplyType replyType )
        {
            return replyType == MercurySCPReplyType.SrAcr ;
        }

        /// <summary>
        /// Filters each incoming event in turn. The reply type must be SrAcr and ReplyData must not
        /// be null. The reply's AcrNumber and PanelNumber must equal this icon's index and panel.
        /// Only then does DetermineStatus run.
        /// </summary>
        protected override void EventClient_HardwareStatusEventReceived (
            object sender, AccessHardwareStatusEventArgs args,
            AccessHardwareStatusEvent statusEvent )
        {
            if ( ValidReportType ( statusEvent.ReplyType ) )
            {
                var report = (SCPReplySrAcr) (object) statusEvent.Reply.ReplyData ;

                if ( report != null
                     && report.AcrNumber == MapIconMercuryIndex
                     && statusEvent.Reply.PanelNumber == MapIconScpId )
                {
                    DetermineStatus ( report ) ;
                }
            }
        }

        /// <summary>
        /// Computes every flag first, then walks an if/else chain in which the first true branch
        /// sets StateIcon and the return code, so the branch order is the priority order. Example:
        /// Mode 1 with all earlier tests false gives StateIcon 147 and returns 11
        /// (STATUS_DISABLED).
        /// </summary>
        private short DetermineStatus ( SCPReplySrAcr report )
        {
            short statusModeText = 0 ; // unknown

            // In the door status word, the StatusMask bits form one state value, matched by
            // equality for HardFault, SecureStatus and AlarmStatus.
            int intResult1 = Convert.ToInt32 ( report.DoorStatus ) ;
            int intMaskResult1 =
                Convert.ToInt32 ( ChangeStatuses.StatusMask ) & intResult1 ;
            bool bStatus1 = Convert.ToInt32 ( ChangeStatuses.HardFault )
                           == intMaskResult1 ;
            bool bStatus2 = Convert.ToInt32 ( ChangeStatuses.SecureStatus )
                           == intMaskResult1 ;
            bool bStatus3 = Convert.ToInt32 ( ChangeStatuses.AlarmStatus )
                           == intMaskResult1 ;
            // Any masked state greater than AlarmStatus is also treated as an alarm.
            bool bStatus4 = Convert.ToInt32 ( ChangeStatuses.AlarmStatus )
                          < intMaskResult1 ;
            // Bit flags are read from the unmasked word and hold only when every bit of the flag
            // is present.
            bool bStatus5 = Convert.ToInt32 ( ChangeStatuses.Propped1 )
                           == ( Convert.ToInt32 ( ChangeStatuses.Propped1 )
                       & intResult1 ) ;
            bool bStatus6 = Convert.ToInt32 ( ChangeStatuses.Propped2 )
                           == ( Convert.ToInt32 ( ChangeStatuses.Propped2 )
                       & intResult1 ) ;
            bool bStatus7 = Convert.ToInt32 ( ChangeStatuses.Unlocked )
                           == ( Convert.ToInt32 ( ChangeStatuses.Unlocked )
                       & intResult1 ) ;
            bool bStatus8 = Convert.ToInt32 ( ChangeStatuses.Locked )
                           == ( Convert.ToInt32 ( ChangeStatuses.Locked ) & intResult1 ) ;
            bool bStatus9 = Convert.ToInt32 ( ChangeStatuses.Disabled )
                           == ( Convert.ToInt32 ( ChangeStatuses.Disabled )
                       & intResult1 ) ;

            // The reader status word is decoded the same way. Its fault, alarm, Locked and
            // Unlocked results are tested alongside the door word's in each branch.
            int intResult2 = Convert.ToInt32 ( report.ReaderStatus ) ;
            int intMaskResult2 =
                Convert.ToInt32 ( ChangeStatuses.StatusMask ) & intResult2 ;
            bool bStatus10 = Convert.ToInt32 ( ChangeStatuses.HardFault )
                            == intMaskResult2 ;
            bool bStatus11 = Convert.ToInt32 ( ChangeStatuses.SecureStatus )
                            == intMaskResult2 ;
            bool bStatus12 = Convert.ToInt32 ( ChangeStatuses.AlarmStatus )
                            == intMaskResult2 ;
            bool bStatus13 = Convert.ToInt32 ( ChangeStatuses.AlarmStatus )
                           < intMaskResult2 ;
            bool bStatus14 = Convert.ToInt32 ( ChangeStatuses.Propped1 )
                            == ( Convert.ToInt32 ( ChangeStatuses.Propped1 )
                        & intResult2 ) ;
            bool bStatus15 = Convert.ToInt32 ( ChangeStatuses.Propped2 )
                            == ( Convert.ToInt32 ( ChangeStatuses.Propped2 )
                        & intResult2 ) ;
            bool bStatus16 = Convert.ToInt32 ( ChangeStatuses.Unlocked )
                            == ( Convert.ToInt32 ( ChangeStatuses.Unlocked )
                        & intResult2 ) ;
            bool bStatus17 = Convert.ToInt32 ( ChangeStatuses.Locked )
                            == ( Convert.ToInt32 ( ChangeStatuses.Locked ) & intResult2 ) ;
            bool bStatus18 = Convert.ToInt32 ( ChangeStatuses.Disabled )
                            == ( Convert.ToInt32 ( ChangeStatuses.Disabled )
                        & intResult2 ) ;

            // Each access point test checks that all bits of one AccessPointStatusType flag are
            // set in the raw word; no mask is applied first.
            int intResult3 = Convert.ToInt32 ( report.AccessPointStatus ) ;
            bool bStatus19 = Convert.ToInt32 (
                                                AccessPointStatusType.ScheduleActiveStatusMask )
                            == ( Convert.ToInt32 (
                                                AccessPointStatusType.ScheduleActiveStatusMask )
                        & intResult3 ) ;
            bool bStatus20 = Convert.ToInt32 (
                                                AccessPointStatusType.ScheduleActiveMask )
                            == ( Convert.ToInt32 (
                                                AccessPointStatusType.ScheduleActiveMask )
                        & intResult3 ) ;
            bool bStatus21 =
                Convert.ToInt32 ( AccessPointStatusType.ContactClosureStatus )
                == ( Convert.ToInt32 ( AccessPointStatusType.ContactClosureStatus )
                & intResult3 ) ;
            bool bStatus22 = Convert.ToInt32 (
                                                AccessPointStatusType.EntranceDelayStatus )
                            == ( Convert.ToInt32 (
                                                AccessPointStatusType.EntranceDelayStatus )
                        & intResult3 ) ;
            bool bStatus23 =
                Convert.ToInt32 ( AccessPointStatusType.ProppedDoorStatus )
                == ( Convert.ToInt32 ( AccessPointStatusType.ProppedDoorStatus )
                & intResult3 ) ;
            bool bStatus24 =
                Convert.ToInt32 ( AccessPointStatusType.ReservedStatus )
                == ( Convert.ToInt32 ( AccessPointStatusType.ReservedStatus ) & intResult3 ) ;
            bool bStatus25 = Convert.ToInt32 (
                                                AccessPointStatusType.AntiPassbackStatusMask )
                            == ( Convert.ToInt32 (
                                                AccessPointStatusType.AntiPassbackStatusMask )
                        & intResult3 ) ;
            bool bStatus26 = Convert.ToInt32 (
                                                AccessPointStatusType.PendingExitApbStatus ) ==
                        ( Convert.ToInt32 (
                                        AccessPointStatusType.PendingExitApbStatus )
                        & intResult3 ) ;

            // ---------------------------------------

            bool bStatus130 = report.Mode == 2 ;
            // Mode values 1, 3 and 2 choose disabled, locked and unlocked, in that order, once no
            // bit-based branch has matched.
            bool bStatus131 = report.Mode == 3 ;
            bool bStatus132 = report.Mode == 1 ;

            // Propped1 in the door word wins over every other condition and returns STATUS_OFFLINE
            // (5).
            if ( bStatus5 )
            {
                StateIcon = 140 ; // elevator
                statusModeText = STATUS_OFFLINE ;
            }
            else if ( bStatus1 || bStatus10 )
            {
                StateIcon = 137 ;
                statusModeText = STATUS_FAULT ;
            }
            else if ( bStatus3 || bStatus12 ||
                      bStatus4 || bStatus13 || ( bStatus21 && !bStatus19 ) ||
                      ( bStatus22 && !bStatus20 ) || bStatus24 )
            {
                // Contact closure without ScheduleActiveStatusMask, or entrance delay without
                // ScheduleActiveMask, is an alarm; with the schedule flag set, the same bit
                // instead feeds the last secure branch.
                StateIcon = 136 ;
                statusModeText = STATUS_ALARM ;
            }
            else if ( bStatus8 || bStatus17 )
            {
                // Locked in either word returns STATUS_ENTRANCE_DELAY (6) but does not assign
                // StateIcon, so the icon keeps its earlier value.
                statusModeText = STATUS_ENTRANCE_DELAY ;
            }
            else if ( bStatus7 || bStatus16 )
            {
                // Unlocked in either word likewise returns STATUS_EXIT_DELAY (7) with StateIcon
                // untouched.
                statusModeText = STATUS_EXIT_DELAY ;
            }
            else if ( bStatus26 )
            {
                // PendingExitApbStatus is reached only once fault, alarm and the Locked and
                // Unlocked bits are all clear.
                StateIcon = 144 ;
                statusModeText = STATUS_PENDING_ACCESS ;
            }
            else if ( bStatus132 )
            {
                StateIcon = 147 ;
                statusModeText = STATUS_DISABLED ;
            }
            else if ( bStatus131 )
            {
                StateIcon = 145 ;
                statusModeText = STATUS_LOCKED ;
            }
            else if ( bStatus130 || bStatus23 )
            {
                // The unlocked state is chosen for Mode 2 or for the ProppedDoorStatus access
                // point flag.
                StateIcon = 146 ;
                statusModeText = STATUS_UNLOCKED ;
            }
            else if ( bStatus2 )
            {
                StateIcon = 135 ;
                statusModeText = STATUS_SECURE ;
            }
            else if ( ( bStatus22 && bStatus20 ) || ( bStatus21 && bStatus19 ) )
            {
                // Worked case: ContactClosureStatus plus ScheduleActiveStatusMask, with nothing
                // earlier true, ends here with StateIcon 135 and STATUS_SECURE (1), just like a
                // plain SecureStatus door state.
                StateIcon = 135 ;
                statusModeText = STATUS_SECURE ;
            }

            // No match leaves StateIcon as it was and returns 0.
            return statusModeText ;
        }
    }
}
