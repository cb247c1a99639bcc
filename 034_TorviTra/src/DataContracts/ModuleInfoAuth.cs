/*
 * Maps a reply envelope made of error, errorString and a reply object. The reply describes a
 * module: its identity, network port, protocol version, remote addresses, SSL flag and version
 * strings, plus nested platform details. Deserialization fills the outer object and then the
 * nested ReplyInfo and SystemInformation types through their own DataMember keys. A missing reply
 * leaves Reply null, so callers must check it, and also Reply.SystemInformation, before reading
 * deeper fields.
 */
using System.Runtime.Serialization;

namespace TorviTra.DataContracts
{
    [DataContract]
    public class ModuleInfoAuth
    {
        [DataContract]
        public class SystemInformation
        {
            [DataMember(Name = "arch")]
            public string Arch;

            [DataMember(Name = "modification")]
            public string Modification;

            [DataMember(Name = "platform")]
            public string Platform;
        }

        [DataContract]
        public class ReplyInfo
        {
            [DataMember(Name = "authHash")]
            public string AuthHash;

            [DataMember(Name = "customization")]
            public string Customization;

            [DataMember(Name = "id")]
            public string Id;

            [DataMember(Name = "name")]
            public string Name;

            [DataMember(Name = "port")]
            public int Port;

            [DataMember(Name = "protoVersion")]
            public int ProtoVersion;

            /// <summary>
            /// Stays null rather than an empty array when the key is absent.
            /// </summary>
            [DataMember(Name = "remoteAddresses")]
            public string[] RemoteAddresses;

            [DataMember(Name = "sslAllowed")]
            public bool SslAllowed;

            [DataMember(Name = "systemInformation")]
            public SystemInformation SystemInformation;

            [DataMember(Name = "systemName")]
            public string SystemName;

            [DataMember(Name = "type")]
            public string Type;

            [DataMember(Name = "version")]
            public string Version;
        }

        [DataMember(Name = "error")]
        public string Error;

        [DataMember(Name = "errorString")]
        public string ErrorString;

        [DataMember(Name = "reply")]
        public ReplyInfo Reply;
    }
}
