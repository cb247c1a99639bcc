/*
 * Maps a reply envelope with error and errorString strings and an untyped reply, so the reply
 * content is kept as a plain object.
 */
using System.Runtime.Serialization;

namespace TorviTra.DataContracts
{
    [DataContract]
    public class PtzReply
    {
        [DataMember(Name = "error")]
        public string Error;

        [DataMember(Name = "errorString")]
        public string ErrorString;

        [DataMember(Name = "reply")]
        public object Reply;
    }
}
