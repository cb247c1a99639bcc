/*
 * Keeps a UI object subscribed to status reports for one piece of panel hardware and passes
 * matching reports to a caller's action. HardwareStatus<T> owns an AccessEventClient. Subscribe
 * connects it when needed, attaches the event handler, registers a filter built by the subclass
 * and then has the subclass send a status request. Unsubscribe detaches the handler and drops the
 * subscription. Incoming events are reduced to reports of type T and handed to the subclass, which
 * forwards them. AcrStatus and SioStatus differ in the reply type they filter on, the request they
 * send, and in that AcrStatus also checks the panel and reader numbers of each report.
 */
using System;
using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing;
using TelmeVan.Access.Eventing.HardwareStatusing;

namespace TelmeVan.AccessUI
{
    internal class AcrStatus : HardwareStatus<Access.Common.ReplyClasses.SCPReplySrAcr>
    {
        private readonly IAsi _asi;
        private readonly short _scpid;
        private readonly short _mercuryIndex;
        private readonly Action<Access.Common.ReplyClasses.SCPReplySrAcr> _statusHandlerAction;

        public AcrStatus(IAsi asi, short scpid, short mercuryIndex, 
            Action<Access.Common.ReplyClasses.SCPReplySrAcr> statusHandlerAction)
        {
            _asi = asi;
            _scpid = scpid;
            _mercuryIndex = mercuryIndex;
            _statusHandlerAction = statusHandlerAction;
        }

        protected override AccessHardwareStatusFilterSpec BuildHardwareStatusRequestFilter()
        {
            // The filter limits events to SrAcr replies from this panel and source index, and the
            // handler below checks both numbers again.
            var filterSpec = new AccessHardwareStatusFilterSpec();
            filterSpec.AddReplyType(MercurySCPReplyType.SrAcr);
            filterSpec.AddPanelID(_scpid);
            filterSpec.AddSourceID(_mercuryIndex);
            return filterSpec;
        }

        public override void IssueHardwareStatusRequest()
        {
            // The callback given here does nothing, because the report is picked up by the event
            // handler attached in Subscribe.
            _asi.StatusRequestAcr(_scpid, _mercuryIndex, 1, ar => { });
        }

        protected override void HandleHardwareStatusReport(Access.Common.ReplyClasses.SCPReplySrAcr report)
        {
            // A report for another panel or reader is dropped even if it passes the filter, so the
            // caller's action sees only its own reader.
            if (report.ScpId != _scpid || report.AcrNumber != _mercuryIndex)
                return;

            _statusHandlerAction(report);
        }

    }

    internal class SioStatus : HardwareStatus<Access.Common.ReplyClasses.SCPReplySIOStatusReport>
    {
        private readonly IAsi _asi;
        private readonly short _scpid;
        private readonly short _mercuryIndex;
        private readonly Action<Access.Common.ReplyClasses.SCPReplySIOStatusReport> _statusHandlerAction;

        public SioStatus(IAsi asi, short scpid, short mercuryIndex, 
            Action<Access.Common.ReplyClasses.SCPReplySIOStatusReport> statusHandlerAction)
        {
            _asi = asi;
            _scpid = scpid;
            _mercuryIndex = mercuryIndex;
            _statusHandlerAction = statusHandlerAction;
        }

        protected override AccessHardwareStatusFilterSpec BuildHardwareStatusRequestFilter()
        {
            var filterSpec = new AccessHardwareStatusFilterSpec();
            filterSpec.AddReplyType(MercurySCPReplyType.SrSIO);
            filterSpec.AddPanelID(_scpid);
            filterSpec.AddSourceID(_mercuryIndex);
            return filterSpec;
        }

        public override void IssueHardwareStatusRequest()
        {
            _asi.StatusRequestSio(_scpid, _mercuryIndex, 1, ar => { });
        }

        protected override void HandleHardwareStatusReport(Access.Common.ReplyClasses.SCPReplySIOStatusReport report)
        {
            // Unlike AcrStatus, there is no second check on panel or index here, so any report the
            // filter lets through reaches the action.
            _statusHandlerAction(report);
        }
    }


    internal abstract partial class HardwareStatus<T> where T : Access.Common.ReplyClasses.SCPReplyStatusReportBase
    {
        /// <summary>
        /// Each status object has its own client. It is created in the constructor but connected
        /// only in Subscribe.
        /// </summary>
        private readonly AccessEventClient _hardwareStatusClient;

        protected HardwareStatus()
        {
            _hardwareStatusClient = new AccessEventClient();
        }

        public void Subscribe()
        {
            if (_hardwareStatusClient.IsConnectRequired)
                _hardwareStatusClient.Connect(false);

            if (_hardwareStatusClient.IsAvailable)
            {
                // Removing before adding keeps the handler attached once, so calling Subscribe
                // twice does not deliver each report twice.
                _hardwareStatusClient.HardwareStatusEventReceived -= _HardwareStatusClient_HardwareStatusEventReceived;
                _hardwareStatusClient.HardwareStatusEventReceived += _HardwareStatusClient_HardwareStatusEventReceived;

                _hardwareStatusClient.SubscribeToHardwareStatusEvents(BuildHardwareStatusRequestFilter());

                // The request is sent only after the handler and filter are in place, so the
                // handler is already listening when the reply comes.
                IssueHardwareStatusRequest();
            }
            else
            {
                // In this case nothing is subscribed and no request is sent, so the caller gets no
                // report and no exception.
                AppContext.One.Logger.Log("Event Client Not Available.  Unable to request hardware status report.");
            }
        }

        public void Unsubscribe()
        {
            // If the client is not available, nothing is detached or unsubscribed.
            if (_hardwareStatusClient.IsAvailable)
            {
                _hardwareStatusClient.HardwareStatusEventReceived -= _HardwareStatusClient_HardwareStatusEventReceived;
                _hardwareStatusClient.UnsubscribeToHardwareStatusEvents();
            }
        }
        protected abstract AccessHardwareStatusFilterSpec BuildHardwareStatusRequestFilter();
        public abstract void IssueHardwareStatusRequest();

        /// <summary>
        /// Hands a status report of this status's kind, from the events subscribed to, on to
        /// <see cref="HandleHardwareStatusReport"/>.
        /// </summary>
        private void _HardwareStatusClient_HardwareStatusEventReceived(object sender, AccessHardwareStatusEventArgs args,
            AccessHardwareStatusEvent statusEvent)
        {
            // Events with no reply, no reply data, or a different report type are ignored.
            if (statusEvent?.Reply?.ReplyData is T report)
            {
                HandleHardwareStatusReport(report);
            }
        }
        protected abstract void HandleHardwareStatusReport(T report);
    }
}
