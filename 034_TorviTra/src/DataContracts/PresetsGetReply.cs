/*
 * Maps a reply envelope whose reply is an array of presets, each holding an id and a name string.
 * The error and errorString values sit beside that array, and an absent reply leaves Reply null.
 */
using System.Runtime.Serialization;

namespace TorviTra.DataContracts
{
    [DataContract]
    public class PresetsGetReply
    {
        [DataContract]
        public class ReplyInfo
        {
            [DataMember(Name = "id")]
            public string Id;

            [DataMember(Name = "name")]
            public string Name;
        }

        [DataMember(Name = "error")]
        public string Error;

        [DataMember(Name = "errorString")]
        public string ErrorString;

        [DataMember(Name = "reply")]
        public ReplyInfo[] Reply;
    }
}
