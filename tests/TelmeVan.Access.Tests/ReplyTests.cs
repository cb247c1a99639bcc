using System;
using TelmeVan.Access.Caching;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Helper;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.ReplyClasses.TransTypes;
using Xunit;

namespace TelmeVan.Access.Tests
{
    /// <summary>Raw SCP replies, laid out as the panel service hands them on, decoded by SCPReply.</summary>
    public class ReplyTests
    {
        static ReplyTests()
        {
            // The panels' local time comes from the vendor's native host library, not here: the
            // conversion is swapped for one that keeps the time, as the field's comment offers.
            SCPReplyTransaction.ScpGmtTimeToLocalTime = (panel, time) => time;
        }

        /// <summary>A reply: panel number and reply type (Int32 each), then the 520-byte payload.</summary>
        private static byte[] Reply(int panel, MercurySCPReplyType type, Action<byte[]> fillPayload)
        {
            var payload = new byte[520];
            fillPayload(payload);
            var raw = new byte[8 + payload.Length];
            BitConverter.GetBytes(panel).CopyTo(raw, 0);
            BitConverter.GetBytes((int)type).CopyTo(raw, 4);
            payload.CopyTo(raw, 8);
            return raw;
        }

        private static byte[] Transaction(int panel, MercurySCPTransSrcType source, MercurySCPTransType type, short code)
        {
            return Reply(panel, MercurySCPReplyType.MercSCPReplyTransaction, p =>
            {
                BitConverter.GetBytes(4711).CopyTo(p, 0);
                BitConverter.GetBytes(86400).CopyTo(p, 4);
                BitConverter.GetBytes((short)source).CopyTo(p, 8);
                BitConverter.GetBytes((short)3).CopyTo(p, 10);
                BitConverter.GetBytes((short)type).CopyTo(p, 12);
                BitConverter.GetBytes(code).CopyTo(p, 14);
            });
        }

        /// <summary>A command status reply gives the command's status, sequence number and NAK.</summary>
        [Fact]
        public void CommandStatusReplyDecodesStatusSequenceAndNak()
        {
            var reply = new SCPReply(Reply(5, MercurySCPReplyType.MercSCPReplyCmndStatus, p =>
            {
                BitConverter.GetBytes((int)CommandStatus.Rejected).CopyTo(p, 0);
                BitConverter.GetBytes(42).CopyTo(p, 4);
                BitConverter.GetBytes((int)NAKReasons.InvalidCmdType2).CopyTo(p, 8);
            }));

            var status = Assert.IsType<SCPReplyCmndStatus>(reply.ReplyData);
            Assert.Equal(5, reply.PanelNumber);
            Assert.Equal(CommandStatus.Rejected, status.Status);
            Assert.Equal(42, status.SequenceNumber);
            Assert.Equal(NAKReasons.InvalidCmdType2, status.NAK.Reason);
        }

        /// <summary>An I/O board status report gives its communication, power and tamper states and its identity.</summary>
        [Fact]
        public void SioStatusReportDecodesTheBoardsStatesAndIdentity()
        {
            var reply = new SCPReply(Reply(5, MercurySCPReplyType.MercSCPReplySrSio, p =>
            {
                BitConverter.GetBytes((short)2).CopyTo(p, 0);
                BitConverter.GetBytes((short)1).CopyTo(p, 2);
                BitConverter.GetBytes((short)0).CopyTo(p, 4);
                BitConverter.GetBytes((short)9).CopyTo(p, 6);
                BitConverter.GetBytes((short)1).CopyTo(p, 8);
                BitConverter.GetBytes((short)0).CopyTo(p, 10);
                p[12] = 101;
                p[13] = 3;
                BitConverter.GetBytes(123456).CopyTo(p, 14);
            }));

            var sio = Assert.IsType<SCPReplySIOStatusReport>(reply.ReplyData);
            Assert.Equal(new short[] { 2, 1, 0, 9, 1, 0 }, new[] { sio.SIONumber, sio.CommStatus, sio.MSP1Driver, sio.ComRetrys, sio.PowerMonitorStatus, sio.CabinetTamperStatus });
            Assert.Equal(101, sio.SIOModel);
            Assert.Equal(3, sio.Revision);
            Assert.Equal(123456, sio.SerialNumber);
        }

        /// <summary>Each transaction type is decoded into its own transaction class, with the header fields.</summary>
        [Fact]
        public void TransactionsDecodeIntoTheirTransactionClasses()
        {
            var cardFull = new SCPReply(Transaction(5, MercurySCPTransSrcType.tranSrcACR, MercurySCPTransType.tranTypeCardFull, 7)).ReplyData;
            var full = Assert.IsType<TypeCardFull>(cardFull);
            Assert.Equal(4711, full.SerialNumber);
            Assert.Equal(new DateTime(1970, 1, 2, 0, 0, 0, DateTimeKind.Utc), full.TransactionTime.ToUniversalTime());
            Assert.Equal(MercurySCPTransType.tranTypeCardFull, full.TransType);
            Assert.Equal(7, full.TransCode);

            Assert.IsType<TypeCardFull>(new SCPReply(Transaction(5, MercurySCPTransSrcType.tranSrcACR, MercurySCPTransType.tranTypeI64CardFull, 2)).ReplyData);
            Assert.IsType<TypeCoS>(new SCPReply(Transaction(5, MercurySCPTransSrcType.tranSrcMP, MercurySCPTransType.tranTypeCoS, 1)).ReplyData);
            Assert.IsType<TypeSysComm>(new SCPReply(Transaction(5, MercurySCPTransSrcType.tranSrcScpCom, MercurySCPTransType.tranTypeSys, 2)).ReplyData);
            Assert.IsType<TypeSys>(new SCPReply(Transaction(5, MercurySCPTransSrcType.tranSrcScpCom, MercurySCPTransType.tranTypeSys, 5)).ReplyData);
        }

        /// <summary>
        /// A reader's card transaction is granted or denied by its type and code: a full card with
        /// code 7 is granted, with code 1 denied, with code 10 neither; other sources are neither.
        /// </summary>
        [Fact]
        public void CardTransactionsAreClassedGrantedOrDeniedByTypeAndCode()
        {
            SCPReplyTransaction Decode(MercurySCPTransSrcType source, MercurySCPTransType type, short code) =>
                (SCPReplyTransaction)new SCPReply(Transaction(5, source, type, code)).ReplyData;

            var granted = Decode(MercurySCPTransSrcType.tranSrcACR, MercurySCPTransType.tranTypeCardFull, 7);
            var denied = Decode(MercurySCPTransSrcType.tranSrcACR, MercurySCPTransType.tranTypeCardFull, 1);
            var unclassed = Decode(MercurySCPTransSrcType.tranSrcACR, MercurySCPTransType.tranTypeCardFull, 10);
            var otherSource = Decode(MercurySCPTransSrcType.tranSrcMP, MercurySCPTransType.tranTypeCardFull, 7);

            Assert.True(AccessHelper.IsAccessGrantedTransaction(granted));
            Assert.False(AccessHelper.IsAccessDeniedTransaction(granted));
            Assert.True(AccessHelper.IsAccessDeniedTransaction(denied));
            Assert.False(AccessHelper.IsAccessGrantedTransaction(denied));
            Assert.False(AccessHelper.IsAccessGrantedTransaction(unclassed));
            Assert.False(AccessHelper.IsAccessDeniedTransaction(unclassed));
            Assert.False(AccessHelper.IsAccessGrantedTransaction(otherSource));
            Assert.False(AccessHelper.IsAccessDeniedTransaction(otherSource));
        }

        private static SCPReplySIOStatusReport SioReport(short sio, short commStatus)
        {
            return (SCPReplySIOStatusReport)new SCPReply(Reply(5, MercurySCPReplyType.MercSCPReplySrSio, p =>
            {
                BitConverter.GetBytes(sio).CopyTo(p, 0);
                BitConverter.GetBytes(commStatus).CopyTo(p, 2);
            })).ReplyData;
        }

        /// <summary>
        /// Cached I/O board statuses follow the board's transactions: a communication transaction
        /// replaces the board's identity (its own serial number, not the transaction's), a power
        /// change its power state, and a controller going offline marks only that controller's
        /// boards as not communicating and hands them back.
        /// </summary>
        [Fact]
        public void CachedIoBoardStatusFollowsTheBoardsTransactionsAndItsControllerGoingOffline()
        {
            var cache = new StatusCacheManager();
            cache.ReplaceCachedStatusReport(SioReport(1, 1), StatusReportType.SioStatus, 5, 11);
            cache.ReplaceCachedStatusReport(SioReport(1, 1), StatusReportType.SioStatus, 6, 12);
            var key = new StatusCacheKey { ReportType = StatusReportType.SioStatus, ControllerId = 5, DatabaseId = 11 };
            var comm = (TypeSIOComm)new SCPReply(Reply(5, MercurySCPReplyType.MercSCPReplyTransaction, p =>
            {
                BitConverter.GetBytes(4711).CopyTo(p, 0);
                BitConverter.GetBytes((short)MercurySCPTransSrcType.tranSrcSioCom).CopyTo(p, 8);
                BitConverter.GetBytes((short)MercurySCPTransType.tranTypeSioComm).CopyTo(p, 12);
                BitConverter.GetBytes((short)1).CopyTo(p, 14);
                p[18] = 101;
                p[19] = 7;
                BitConverter.GetBytes(998877).CopyTo(p, 20);
            })).ReplyData;

            cache.UpdateStatusIoBoardCommunication(key, comm, 1);
            cache.UpdateStatusIoBoardPowerMonitor(key, 3);
            var offline = cache.UpdateIoBoardCacheForOfflineController(5);

            var board = (SCPReplySIOStatusReport)cache.GetStatusReportFromCache(key);
            Assert.Equal(101, board.SIOModel);
            Assert.Equal(7, board.Revision);
            Assert.Equal(998877, board.SerialNumber);
            Assert.Equal(3, board.PowerMonitorStatus);
            Assert.Same(board, Assert.Single(offline));
            Assert.Equal(2, board.CommStatus);
            var other = (SCPReplySIOStatusReport)cache.GetStatusReportFromCache(StatusReportType.SioStatus, 6, 12);
            Assert.Equal(1, other.CommStatus);
        }
    }
}
