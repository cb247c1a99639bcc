/*
 * Lets .NET code subscribe to and unsubscribe from four COM events (ConnectionChanged, Exception,
 * MROComplete, Transaction) by wrapping each delegate in its own sink helper advised on a COM
 * connection point. The constructor only stores the container, and the first add runs Init to look
 * up the connection point and create the helper list. Each add Advises a fresh helper and keeps
 * its cookie. Each remove drops the first helper holding an equal delegate and Unadvises its
 * cookie. After the last helper goes, the connection point is released and both fields return to
 * null, so a later add starts over through Init.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Collections;

namespace SMS_API_SERVER
{
    [ComVisible(false)]
    internal sealed partial class ISMSAPIIntfEvents_EventProvider : ISMSAPIIntfEvents_Event, IDisposable
    {
        /// <summary>
        /// Set once by the constructor; Init asks it for the connection point each time the
        /// provider goes from no subscribers to one.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per successful add, in the order added. It is null before the
        /// first add and again after the last remove, which is why the remove methods check it
        /// before scanning.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null until Init runs and again once the last helper is removed and the reference
        /// released; the add methods treat this null as the signal to call Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Called only from the add methods while they hold the instance lock, so two concurrent
        /// first subscriptions cannot both look up the connection point and replace the list.
        /// </summary>
        private void Init()
        {
            IConnectionPoint pConnectionPoint = null;
            // Interface identifier of the outgoing event interface, passed by reference to
            // FindConnectionPoint to choose which connection point this provider subscribes on.
            Guid tmpGUID = new Guid(new byte[] { 0x1F, 0xC8, 0xF2, 0x1B, 0x1C, 0x7C, 0xEA, 0x43, 0x87, 0xEF, 0x55, 0x75, 0xC5, 0xAF, 0x5B, 0x82 });
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpGUID, out pConnectionPoint);
            this.m_ConnectionPoint = pConnectionPoint;
            // A new empty list is safe here because whenever Init runs again, the last remove has
            // already dropped the old list along with the connection point.
            this.m_aEventSinkHelpers = new ArrayList();
        }

        public void add_ConnectionChanged(ISMSAPIIntfEvents_ConnectionChangedEventHandler value)
        {
            // Every add and remove locks the same object, the provider itself, so list changes,
            // Advise and Unadvise never overlap across threads.
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    Init();
                // Each subscription gets its own helper even when the same delegate is added
                // twice, so such a delegate holds two cookies and needs two removes.
                ISMSAPIIntfEvents_SinkHelper tmpSinkHelper = new ISMSAPIIntfEvents_SinkHelper();
                int cookie = 0;
                // Advise registers the helper with the COM source and returns the cookie needed to
                // Unadvise it later; if Advise throws, the helper never reaches the list.
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_ConnectionChangedDelegate = value;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        public void remove_ConnectionChanged(ISMSAPIIntfEvents_ConnectionChangedEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // Nothing happens when no add has run or every subscription was already removed; a
                // delegate that was never added also leaves everything unchanged.
                if (this.m_aEventSinkHelpers != null)
                {
                    // The count is read before removal, so count == 1 below means the list has
                    // just become empty.
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; ++index)
                    {
                        ISMSAPIIntfEvents_SinkHelper tmpSinkHelper = (ISMSAPIIntfEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // Delegate equality compares target and method, so a newly built delegate
                        // for the same method and object still matches the helper added earlier.
                        if (tmpSinkHelper.m_ConnectionChangedDelegate != null && tmpSinkHelper.m_ConnectionChangedDelegate.Equals(value))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            // The stored cookie identifies exactly this helper's advise, so other
                            // subscriptions on the same connection point stay registered.
                            this.m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // Example: with one ConnectionChanged helper, count is 1, that helper
                            // is removed, the connection point is released, and the next add for
                            // any event calls Init again.
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            // Stopping at the first match removes just one subscription per call
                            // and keeps the loop from indexing past the shortened list.
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Follows the same steps as add_ConnectionChanged, but the delegate goes into the helper's
        /// exception field; helpers for all four events share one list and connection point.
        /// </summary>
        public void add_Exception(ISMSAPIIntfEvents_ExceptionEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    Init();
                ISMSAPIIntfEvents_SinkHelper tmpSinkHelper = new ISMSAPIIntfEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_ExceptionDelegate = value;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        public void remove_Exception(ISMSAPIIntfEvents_ExceptionEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; ++index)
                    {
                        ISMSAPIIntfEvents_SinkHelper tmpSinkHelper = (ISMSAPIIntfEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // Only helpers whose exception delegate is set can match, so removing an
                        // Exception handler never removes a subscription made for another event.
                        if (tmpSinkHelper.m_ExceptionDelegate != null && tmpSinkHelper.m_ExceptionDelegate.Equals(value))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes an MROComplete handler through the same lazy Init, Advise and cookie path.
        /// </summary>
        public void add_MROComplete(ISMSAPIIntfEvents_MROCompleteEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    Init();
                ISMSAPIIntfEvents_SinkHelper tmpSinkHelper = new ISMSAPIIntfEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_MROCompleteDelegate = value;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        public void remove_MROComplete(ISMSAPIIntfEvents_MROCompleteEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; ++index)
                    {
                        ISMSAPIIntfEvents_SinkHelper tmpSinkHelper = (ISMSAPIIntfEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_MROCompleteDelegate != null && tmpSinkHelper.m_MROCompleteDelegate.Equals(value))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // The last helper of any event type triggers the release, because all
                            // four events count toward the same list.
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        public void add_Transaction(ISMSAPIIntfEvents_TransactionEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                    Init();
                ISMSAPIIntfEvents_SinkHelper tmpSinkHelper = new ISMSAPIIntfEvents_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_TransactionDelegate = value;
                this.m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        public void remove_Transaction(ISMSAPIIntfEvents_TransactionEventHandler value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < count; ++index)
                    {
                        ISMSAPIIntfEvents_SinkHelper tmpSinkHelper = (ISMSAPIIntfEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // A helper created by add_Transaction has only its transaction delegate
                        // set, so it matches here and nowhere else.
                        if (tmpSinkHelper.m_TransactionDelegate != null && tmpSinkHelper.m_TransactionDelegate.Equals(value))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// The explicit cast means an object that does not implement IConnectionPointContainer
        /// fails here with an InvalidCastException rather than at the first add.
        /// </summary>
        public ISMSAPIIntfEvents_EventProvider(object pConnectionPointContainer)
        {
            this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)pConnectionPointContainer;
        }

        public void Dispose()
        {
            // Cleanup runs first; finalization is suppressed only if Cleanup returns without
            // throwing.
            Cleanup();
            // Keeps the runtime from running the finalizer after Dispose has already cleaned up.
            GC.SuppressFinalize(this);
        }
    }

}
