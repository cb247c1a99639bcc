// The part of the SMS_API_SERVER COM interop assembly that 032 does not hold: the event source
// interface, the event interface the provider implements, the delegates, the sink helper that COM
// calls back, and the provider's clean-up. The server's type library is not here, so the event
// arguments are the plainest that the event names imply; the interface GUID stays where 032 holds it.
using System;
using System.Runtime.InteropServices;

namespace SMS_API_SERVER
{
    public delegate void ISMSAPIIntfEvents_ConnectionChangedEventHandler(bool connected);
    public delegate void ISMSAPIIntfEvents_ExceptionEventHandler(string message);
    public delegate void ISMSAPIIntfEvents_MROCompleteEventHandler(int mroID);
    public delegate void ISMSAPIIntfEvents_TransactionEventHandler(string transaction);

    /// <summary>The events the SMS API server raises (its COM source interface).</summary>
    [ComVisible(true), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface ISMSAPIIntfEvents
    {
        void ConnectionChanged(bool connected);
        void Exception(string message);
        void MROComplete(int mroID);
        void Transaction(string transaction);
    }

    /// <summary>Subscribing to those events, as the event provider implements it.</summary>
    [ComVisible(false)]
    public interface ISMSAPIIntfEvents_Event
    {
        void add_ConnectionChanged(ISMSAPIIntfEvents_ConnectionChangedEventHandler value);
        void remove_ConnectionChanged(ISMSAPIIntfEvents_ConnectionChangedEventHandler value);
        void add_Exception(ISMSAPIIntfEvents_ExceptionEventHandler value);
        void remove_Exception(ISMSAPIIntfEvents_ExceptionEventHandler value);
        void add_MROComplete(ISMSAPIIntfEvents_MROCompleteEventHandler value);
        void remove_MROComplete(ISMSAPIIntfEvents_MROCompleteEventHandler value);
        void add_Transaction(ISMSAPIIntfEvents_TransactionEventHandler value);
        void remove_Transaction(ISMSAPIIntfEvents_TransactionEventHandler value);
    }

    /// <summary>One advised sink: COM calls it and it hands the call to the subscribed delegate.</summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class ISMSAPIIntfEvents_SinkHelper : ISMSAPIIntfEvents
    {
        public int m_dwCookie;
        public ISMSAPIIntfEvents_ConnectionChangedEventHandler m_ConnectionChangedDelegate;
        public ISMSAPIIntfEvents_ExceptionEventHandler m_ExceptionDelegate;
        public ISMSAPIIntfEvents_MROCompleteEventHandler m_MROCompleteDelegate;
        public ISMSAPIIntfEvents_TransactionEventHandler m_TransactionDelegate;

        public void ConnectionChanged(bool connected) { m_ConnectionChangedDelegate?.Invoke(connected); }
        public void Exception(string message) { m_ExceptionDelegate?.Invoke(message); }
        public void MROComplete(int mroID) { m_MROCompleteDelegate?.Invoke(mroID); }
        public void Transaction(string transaction) { m_TransactionDelegate?.Invoke(transaction); }
    }

    internal sealed partial class ISMSAPIIntfEvents_EventProvider
    {
        ~ISMSAPIIntfEvents_EventProvider()
        {
            Cleanup();
        }

        /// <summary>Unadvises every sink and releases the connection point.</summary>
        private void Cleanup()
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null) return;
                foreach (ISMSAPIIntfEvents_SinkHelper sink in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                m_aEventSinkHelpers.Clear();
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
            }
            catch (System.Exception) { }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
    }
}
