/*
 * Base contract giving derived types a short ID, a name and a description; Localizable(false)
 * tells designer tooling that the name is not text to translate.
 */
using System;
using System.ComponentModel;

namespace TelmeVan.Common.DataContracts
{
    [System.Runtime.Serialization.DataContract]
    public class IDBaseObject
    {
        [System.Runtime.Serialization.DataMember]
        public Int16 ID { get; set; }


        [Localizable(false)]
        [System.Runtime.Serialization.DataMember]
        public string Name { get; set; }


        [System.Runtime.Serialization.DataMember]
        public string Description { get; set; }
    }
}
