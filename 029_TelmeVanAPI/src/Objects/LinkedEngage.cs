/*
 * Exposes an access control reader's LockIdentifier as DeviceId. ReadProperties casts
 * _accessUiItem back to AccessControlReader to read it.
 */
using TelmeVan.Premisys;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class LinkedEngage : ApiBaseObject
    {
        [DataMember]
        public string DeviceId { get; private set; }

        public LinkedEngage(AccessControlReader acr) : base(acr) { }

        protected override void ReadProperties()
        {            
            var acr = (AccessControlReader)_accessUiItem;           
            DeviceId = acr.LockIdentifier;
        }
    }
}
