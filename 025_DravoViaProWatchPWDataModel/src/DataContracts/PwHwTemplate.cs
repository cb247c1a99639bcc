/*
 * Pairs a hardware template ID with its description as a WCF data contract, the same shape as
 * PwHwClass; PwLogDev references it, and Order 0 and 1 keep HWTemplateID ahead of Description.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwHwTemplate
    {
        private string m_szHWTemplateID;
        private string m_szDescription;

        [DataMember(Order = 0)]
        public string HWTemplateID
        {
            get
            {
                return m_szHWTemplateID;
            }
            set
            {
                m_szHWTemplateID = value;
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
