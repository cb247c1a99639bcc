/*
 * Maps a reply envelope whose reply lists entries, each with a guid and an array of recorded
 * periods. Each period's start time and duration are carried as strings, so callers must parse
 * them into numbers themselves.
 */
using System.Runtime.Serialization;

namespace TorviTra.DataContracts
{
    [DataContract]
    public class RecordedTimePeriodsReply
    {
        [DataContract]
        public class ReplyInfo
        {
            public class PeriodInfo
            {
                [DataMember(Name = "durationMs")]
                public string DurationMs;

                [DataMember(Name = "startTimeMs")]
                public string StartTimeMs;
            }

            [DataMember(Name = "guid")]
            public string Guid;

            [DataMember(Name = "periods")]
            public PeriodInfo[] Periods;
        }

        [DataMember(Name = "error")]
        public string Error;

        [DataMember(Name = "errorString")]
        public string ErrorString;

        [DataMember(Name = "reply")]
        public ReplyInfo[] Reply;
    }
}
