/*
 * Abstract remotable base for event listeners. Callers deliver each kind of event through its own
 * abstract On method. Each listener keeps an event filter collection and the publisher reference
 * given to SetPublisher. Its lease is set up so that the remote object does not time out.
 */
using System;

using Solrovia.Gms.EventDispatching;
using System.Runtime.Remoting.Lifetime;


namespace Solrovia.Gms.EventDispatching
{
    [Serializable]
    public abstract class IListener : MarshalByRefObject
    {
        protected EventFiltersCollection m_eventFilter;
        protected IEventsPublisher m_publisher;

        public abstract void UpdateGMSInfo(GMSEnvironmentInfo gmsInfo);

        public abstract void RefreshEventFilters();

        public abstract void OnGmsEvent(GMS_ALMMSG eventInfo);

        public abstract void OnOperatorActionedEvent(OperatorActionedEventInfo eventInfo);

        public abstract void OnOperatorInActionedEvent(OperatorInactionedEventInfo eventInfo);

        public abstract void OnPointCallEvent(PointCallEventInfo eventInfo);

        public abstract void OnCardholderDataChangeEvent(GMS_CARDHOLDER_DATA_CHANGE_EVENT eventInfo);

        public abstract void OnCardAccessEvent(GMS_CARDACCESS_EVENT eventInfo);

        public void SetPublisher(IEventsPublisher publisherRef)
        {
            m_publisher = publisherRef;
        }

        public EventFiltersCollection Filter
        {
            get { return m_eventFilter; }
        }

        #region  ILease Member

        [System.Security.SecurityCritical]
        public override object InitializeLifetimeService()
        {
            ILease lease = (ILease)base.InitializeLifetimeService();
            // Lease settings can only be changed while the lease is still in its Initial state, so
            // later calls return the lease unchanged.
            if (lease.CurrentState == LeaseState.Initial)
            {
                // A zero initial lease time gives an infinite lifetime, so the remoting
                // infrastructure does not disconnect this listener while clients hold a proxy.
                lease.InitialLeaseTime = TimeSpan.Zero;//Never Expire
            }
            return lease;
        }

        #endregion

    }
}
