/*
 * Describes one hardware item attached to a logical device as a WCF data contract, holding the
 * logical device ID, hardware ID and description, device type and category, and an installed flag.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwLogDevHardware
    {
		private string m_szLogDevID;
		private string m_szHardwareID;
		private string m_szHardwareDesc;
		private string m_szDeviceTypeID;
		private string m_szDeviceTypeDesc;
		private PwDeviceType.pwCategory m_HardwareType;
		private bool m_boolInstalled;

        /// <summary>
        /// LogDevID, HardwareID and HardwareDesc are always written, with null ones as nil
        /// elements.
        /// </summary>
        [DataMember()]
		public string LogDevID
		{
			get { return this.m_szLogDevID; }
			set { this.m_szLogDevID = value; }
		}

        [DataMember()]
        public string HardwareID
		{
			get { return this.m_szHardwareID; }
			set { this.m_szHardwareID = value; }
		}

        [DataMember()]
        public string HardwareDesc
		{
			get { return this.m_szHardwareDesc; }
			set { this.m_szHardwareDesc = value; }
		}

        /// <summary>
        /// From here down EmitDefaultValue is false: null strings, the enum's zero value and a
        /// false Installed are left out of the XML, and each reads back as that same default.
        /// </summary>
        [DataMember(EmitDefaultValue = false)]
        public string DeviceTypeID
		{
			get { return this.m_szDeviceTypeID; }
			set { this.m_szDeviceTypeID = value; }
		}

        [DataMember(EmitDefaultValue = false)]
        public string DeviceTypeDesc
		{
			get { return this.m_szDeviceTypeDesc; }
			set { this.m_szDeviceTypeDesc = value; }
		}

        [DataMember(EmitDefaultValue = false)]
        public PwDeviceType.pwCategory HardwareType
        {
			get { return this.m_HardwareType; }
			set { this.m_HardwareType = value; }
		}

        [DataMember(EmitDefaultValue = false)]
        public bool Installed
		{
			get { return this.m_boolInstalled; }
			set { this.m_boolInstalled = value; }
		}
	}
}
