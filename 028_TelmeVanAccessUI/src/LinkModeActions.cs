/*
 * Runs reader link-mode steps against an access system interface as blocking calls that return
 * whether an expected reply came within 30 seconds. Each waiting step gives ActionWithCallback a
 * setup function and a teardown. The setup sends a command or subscribes a status object and
 * arranges for a reply to release a semaphore. The teardown runs after the wait, whether it
 * succeeded or timed out. WaitForOsdpFlag keeps asking for reader status until a chosen OSDP flag
 * is set, so the two flag checks poll within that same limit.
 */
using TelmeVan.Access;
using System;
using System.Threading;

namespace TelmeVan.AccessUI
{
    internal static class LinkModeActions
    {
        public static bool CheckReaderExists(AccessSystemInterface asi, short readerScpId, short mercuryIndex)
        {
            return ActionWithCallback<SioStatus>.ActionWithWaitForCallback(i =>
            {
                // Any SIO report for this panel and index counts as proof that the reader exists,
                // and the report's contents are not inspected.
                var sioReport = new SioStatus(asi, readerScpId, mercuryIndex, sio => i.Release());
                sioReport.Subscribe();
                return sioReport;
            }, s => s.Unsubscribe());
        }

        public static bool DownloadReaders(AccessSystemInterface asi, short readerScpId)
        {
            asi.DownloadSIOReaders(readerScpId);
            // Always returns true, because the outcome of the download is not checked.
            return true;
        }

        public static bool EnterLinkMode(AccessSystemInterface asi, short readerScpId, short readerIndex)
        {
            return ActionWithCallback<int>.ActionWithWaitForCallback(
                i => {
                    // The int state is a placeholder with no teardown. Success means the callback
                    // of the mode command ran before the timeout.
                    asi.AcrModeSetCommand(readerScpId, readerIndex, 29, ar => i.Release());
                    return 0;
                },
                i => { }
            );
        }

        public static bool ExitLinkMode(AccessSystemInterface asi, short readerScpId, short readerIndex)
        {
            return ActionWithCallback<int>.ActionWithWaitForCallback(
                i =>
                {
                    asi.AcrModeSetCommand(readerScpId, readerIndex, 30, ar => i.Release());
                    return 0;
                },
                i => { }
            );
        }

        public static bool WaitForSecureMode(AccessSystemInterface asi, short readerScpId, short readerIndex)
        {
            return WaitForOsdpFlag(asi, readerScpId, readerIndex, f => f.SecureMode);
        }

        public static bool WaitForEncrypted(AccessSystemInterface asi, short readerScpId, short readerIndex)
        {
            return WaitForOsdpFlag(asi, readerScpId, readerIndex, f => f.Encrypted);
        }

        private static bool WaitForOsdpFlag(AccessSystemInterface asi, short readerScpId, short readerIndex, Func<Access.Common.ReplyClasses.SCPReplySrAcr.OsdpStatusField, bool> isFlagSet)
        {
            return ActionWithCallback<AcrStatus>.ActionWithWaitForCallback(
                i =>
                {
                    var acrStatus = new AcrStatus(asi, readerScpId, readerIndex, acr =>
                    {
                        var osdpFields = acr.ParseOsdpFields();
                        if (isFlagSet(osdpFields))
                            i.Release();
                        else
                            i.State.IssueHardwareStatusRequest();
                    });
                    acrStatus.Subscribe();
                    return acrStatus;
                },
                s => s.Unsubscribe()
            );
        }

        internal class ActionWithCallback<T>
        {
            /// <summary>
            /// The count starts at zero with a maximum of one, so Wait blocks until the first
            /// Release.
            /// </summary>
            private readonly SemaphoreSlim _slim = new SemaphoreSlim(0, 1);
            public T State { get; private set; }

            public void Release()
            {
                // A reply that arrives after the wait has ended and the semaphore is disposed is ignored.
                try { _slim.Release(); }
                catch (ObjectDisposedException) { }
            }

            public static bool ActionWithWaitForCallback(Func<ActionWithCallback<T>, T> setup, Action<T> teardown)
            {
                var callback = new ActionWithCallback<T>();
                callback.State = setup(callback);
                var success = callback._slim.Wait(30000); // timeout in milliseconds
                // Teardown runs on both success and timeout, while the semaphore is still
                // undisposed.
                teardown(callback.State);
                callback._slim.Dispose();
                return success;
            }
        }
    }
}
