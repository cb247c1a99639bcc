/*
 * Carries one contact for a company: identifiers, name, title, phone, fax, carrier and e-mail
 * strings, and three flags. It is a plain property bag with no logic.
 */
using System.Runtime.Serialization;
namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwCompanyContact
    {

        /// <summary>
        /// No member sets Order, so DataContractSerializer writes the elements alphabetically by
        /// name, ActiveSignature first and WorkPhone last, not in the order they are declared here.
        /// </summary>
        [DataMember]
        public string CompanyID
        {
            get;
            set;
        }

        [DataMember]
        public string ContactID
        {
            get;
            set;
        }

        [DataMember]
        public string LastName
        {
            get;
            set;
        }

        [DataMember]
        public string FirstName
        {
            get;
            set;
        }

        [DataMember]
        public string Title
        {
            get;
            set;
        }

        [DataMember]
        public string WorkPhone
        {
            get;
            set;
        }

        [DataMember]
        public string WorkFax
        {
            get;
            set;
        }

        [DataMember]
        public string CellPhone
        {
            get;
            set;
        }

        [DataMember]
        public string CellCarrier
        {
            get;
            set;
        }

        [DataMember]
        public string HomePhone
        {
            get;
            set;
        }

        [DataMember]
        public string EMail
        {
            get;
            set;
        }

        /// <summary>
        /// The three bool members default to false, and that false is always written because
        /// EmitDefaultValue is not turned off.
        /// </summary>
        [DataMember]
        public bool PrimaryContact
        {
            get;
            set;
        }

        [DataMember]
        public bool ActiveSignature
        {
            get;
            set;
        }

        [DataMember]
        public bool VendorPortalAccess
        {
            get;
            set;
        }
    }
}
