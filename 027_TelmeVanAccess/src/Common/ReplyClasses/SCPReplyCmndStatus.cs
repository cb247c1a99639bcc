using System;
using System.Text;

namespace TelmeVan.Access.Common.ReplyClasses
{
    /// <summary>
    /// The status of a command posted to a panel (reply type MercSCPReplyCmndStatus): whether it
    /// was taken, the sequence number the command was posted under and, for a refused command,
    /// the NAK that tells why. Raw layout: status (Int32), sequence number (Int32), then the NAK
    /// as SCPReplyNAK reads it.
    /// </summary>
    [Serializable]
    public class SCPReplyCmndStatus : SCPReplyStatusReplyBase
    {
        private const int INDEX_STATUS = 0;
        private const int INDEX_SEQUENCE_NUMBER = 4;
        private const int INDEX_NAK = 8;

        public CommandStatus Status { get; set; }
        public int SequenceNumber { get; set; }
        public SCPReplyNAK NAK { get; set; }
        public string Message { get; set; }
        public MercuryCmdPackingType PackingType { get; set; }

        public SCPReplyCmndStatus(bool success, int sequenceNumber, string message, SCPReplyNAK nak)
        {
            Status = success ? CommandStatus.Ok : CommandStatus.Failed;
            SequenceNumber = sequenceNumber;
            Message = message;
            NAK = nak ?? new SCPReplyNAK();
        }

        public SCPReplyCmndStatus(byte[] baRawData)
        {
            Status = (CommandStatus)(short)BitConverter.ToInt32(baRawData, INDEX_STATUS);
            SequenceNumber = BitConverter.ToInt32(baRawData, INDEX_SEQUENCE_NUMBER);
            var nakBytes = new byte[baRawData.Length - INDEX_NAK];
            Array.Copy(baRawData, INDEX_NAK, nakBytes, 0, nakBytes.Length);
            NAK = new SCPReplyNAK(nakBytes);
            Message = string.Empty;
        }

        [System.ComponentModel.Localizable(false)]
        public override string Description
        {
            get
            {
                var sb = new StringBuilder();
                sb.Append("\tStatus:").Append(Status).Append("\tSequence Number:").Append(SequenceNumber);
                if (Status != CommandStatus.Ok && NAK != null)
                    sb.Append(NAK.Description);
                return sb.ToString();
            }
        }
    }
}
