/*
 * Serializable note on an alarm: local and GMT timestamps, the user and the response text. It
 * declares no constructor, so the implicit parameterless one is used.
 */
using System;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class AlarmNote
    {
        #region Constructors

        #endregion

        #region Properties

        [DataMember]
        public DateTime Date { get; set; }
        [DataMember]
        public DateTime GmtDate { get; set; }
        [DataMember]
        public string User { get; set; }
        [DataMember]
        public string ResponseText { get; set; }        
        #endregion
    }
}
