using System;
using System.Runtime.Serialization;

namespace TelmeVan.Common.DataContracts
{
    /// <summary>What the server tells of a file it holds or sends: its name, date, size and MD5 hash.</summary>
    [DataContract]
    public class IDFileInfo
    {
        [DataMember]
        public string Filename { get; set; }

        [DataMember]
        public DateTime Filedate { get; set; }

        [DataMember]
        public long Filesize { get; set; }

        [DataMember]
        public byte[] Hash { get; set; }
    }
}
