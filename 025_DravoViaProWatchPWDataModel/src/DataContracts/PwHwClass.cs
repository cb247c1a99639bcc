/*
 * Pairs a hardware class ID with its description as a WCF data contract; Order 0 and 1 keep
 * HWClassID ahead of Description on the wire, and a missing member deserializes to null.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwHwClass
    {
        private string m_szHWClassID;
        private string m_szDescription;

        [DataMember(Order = 0)]
        public string HWClassID
        {
            get
            {
                return m_szHWClassID;
            }
            set
            {
                m_szHWClassID = value;
            }
        }

        [DataMember(Order = 1)]
        public string Description
        {
            get
            {
                return m_szDescription;
            }
            set
            {
                m_szDescription = value;
            }
        }
    }
}
