/*
 * Describes a logical device as a WCF data contract: its ID and descriptions, a location,
 * references to its hardware template, panel, hardware class and site, and a list of
 * PwLogDevHardware rows. Every member has an explicit Order, so the XML follows those values
 * rather than alphabetical order.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwLogDev
    {
        private string m_szLogDevID;
        private string m_szDescription;
        private string m_szAltDescription;
        private string m_szLocation;
        private PwHwTemplate m_pwHWTemplate;
        private PwPanel m_pwPanel;
        private PwHwClass m_pwHWClass;
        private PwSite m_pwSite;
        private List<PwLogDevHardware> m_pwLogDevHardware;

        /// <summary>
        /// LogDevID and Description keep the default EmitDefaultValue, so they are always written,
        /// as nil elements when null; the members below are left out entirely when null.
        /// </summary>
        [DataMember(Order = 0)]
        public string LogDevID
        {
            get { return m_szLogDevID; }
            set { m_szLogDevID = value; }
        }

        [DataMember(Order = 1)]
        public string Description
        {
            get { return m_szDescription; }
            set { m_szDescription = value; }
        }

        [DataMember(EmitDefaultValue = false, Order = 2)]
        public string AltDescription
        {
            get { return m_szAltDescription; }
            set { m_szAltDescription = value; }
        }

        [DataMember(EmitDefaultValue = false, Order = 3)]
        public string Location
        {
            get { return m_szLocation; }
            set { m_szLocation = value; }
        }

        [DataMember(EmitDefaultValue = false, Order = 4)]
        public PwHwTemplate HWTemplate
        {
            get { return m_pwHWTemplate; }
            set { m_pwHWTemplate = value; }
        }

        [DataMember(EmitDefaultValue = false, Order = 5)]
        public PwPanel Panel
        {
            get { return m_pwPanel; }
            set { m_pwPanel = value; }
        }

        [DataMember(EmitDefaultValue = false, Order = 6)]
        public PwHwClass HWClass
        {
            get { return m_pwHWClass; }
            set { m_pwHWClass = value; }
        }

        /// <summary>
        /// Order values only rank members, so Site follows HWClass directly in the XML.
        /// </summary>
        [DataMember(EmitDefaultValue = false, Order = 8)]
        public PwSite Site
        {
            get { return m_pwSite; }
            set { m_pwSite = value; }
        }

        /// <summary>
        /// A null list is left out and reads back as null. An empty list is not a default value, so
        /// it is written as an empty element, and receivers must handle both cases.
        /// </summary>
        [DataMember(EmitDefaultValue = false, Order = 9)]
        public List<PwLogDevHardware> LogDevHardware
        {
            get { return m_pwLogDevHardware; }
            set { m_pwLogDevHardware = value; }
        }
    }
}
