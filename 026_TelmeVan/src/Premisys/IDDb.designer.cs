#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.GweGatewayInformation")]
	public partial class GweGatewayInformation : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private long _RecordSysId;

		private string _GatewayId;

		private string _FwMainVer;

		private string _FwBleVer;

		private string _FwBootloaderVer;

		private string _WifiMacAddr;

		private string _EthernetMacAddr;

		private string _WifiEnable;

		private string _WifiSsid;

		private string _WifiPwd;

		private string _WifiUsername;

		private string _WifiSecurity;

		private string _WifiKeyIndex;

		private string _GweHostProtocol;

		private string _GweDeviceName;

		private string _GweModel;

		private string _GweMainSerial;

		private string _GweMfgDate;

		private string _GweHwVer;

		private string _GweDaysInUse;

		private string _GweUpTime;

		private string _GweRtcValue;

		private string _GweSshPortEnable;

		private string _GweDstEnable;

		private string _GweDstStart;

		private string _GweDstEnd;

		private string _GweFwUrl;

		private string _GweFwDwnldTime;

		private string _GweImplTm;

		private string _EthernetIpAssignedAddr;

		private string _EthernetIpDefGatewayAddr;

		private string _EthernetIpSubnetMaskAddr;

		private string _WifiIpAssignedAddr;

		private string _WifiIpDefGatewayAddr;

		private string _WifiIpSubnetMaskAddr;

		private string _IpModeDiscoveryMethod;

		private string _IpModeStaticIpAddr;

		private string _IpModeStaticDefGatewayAddr;

		private string _IpModeStaticSubnetMaskAddr;

		private string _IpModeStaticDnsAddr;

		private string _IpModeStaticAltDnsAddr;

		private string _GatewayInformationJson;

		private System.Nullable<System.DateTime> _DateTimeStamp;

		public GweGatewayInformation()
		{
			OnCreated();
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RecordSysId", AutoSync=AutoSync.OnInsert, DbType="BigInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public long RecordSysId
		{
			get
			{
				return this._RecordSysId;
			}
			set
			{
				if ((this._RecordSysId != value))
				{
                    this.OnRecordSysIdChanging(value);
                    this.SendPropertyChanging();
					this._RecordSysId = value;
					this.SendPropertyChanged("RecordSysId");
                    this.OnRecordSysIdChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GatewayId", DbType="NVarChar(32) NOT NULL", CanBeNull=false)]
		public string GatewayId
		{
			get
			{
				return this._GatewayId;
			}
			set
			{
				if ((this._GatewayId != value))
				{
                    this.OnGatewayIdChanging(value);
                    this.SendPropertyChanging();
					this._GatewayId = value;
					this.SendPropertyChanged("GatewayId");
                    this.OnGatewayIdChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FwMainVer", DbType="NVarChar(12)")]
		public string FwMainVer
		{
			get
			{
				return this._FwMainVer;
			}
			set
			{
				if ((this._FwMainVer != value))
				{
                    this.OnFwMainVerChanging(value);
                    this.SendPropertyChanging();
					this._FwMainVer = value;
					this.SendPropertyChanged("FwMainVer");
                    this.OnFwMainVerChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FwBleVer", DbType="NVarChar(12)")]
		public string FwBleVer
		{
			get
			{
				return this._FwBleVer;
			}
			set
			{
				if ((this._FwBleVer != value))
				{
                    this.OnFwBleVerChanging(value);
                    this.SendPropertyChanging();
					this._FwBleVer = value;
					this.SendPropertyChanged("FwBleVer");
                    this.OnFwBleVerChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FwBootloaderVer", DbType="NVarChar(12)")]
		public string FwBootloaderVer
		{
			get
			{
				return this._FwBootloaderVer;
			}
			set
			{
				if ((this._FwBootloaderVer != value))
				{
                    this.OnFwBootloaderVerChanging(value);
                    this.SendPropertyChanging();
					this._FwBootloaderVer = value;
					this.SendPropertyChanged("FwBootloaderVer");
                    this.OnFwBootloaderVerChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_WifiMacAddr", DbType="NVarChar(20)")]
		public string WifiMacAddr
		{
			get
			{
				return this._WifiMacAddr;
			}
			set
			{
				if ((this._WifiMacAddr != value))
				{
                    this.OnWifiMacAddrChanging(value);
                    this.SendPropertyChanging();
					this._WifiMacAddr = value;
					this.SendPropertyChanged("WifiMacAddr");
                    this.OnWifiMacAddrChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EthernetMacAddr", DbType="NVarChar(20)")]
		public string EthernetMacAddr
		{
			get
			{
				return this._EthernetMacAddr;
			}
			set
			{
				if ((this._EthernetMacAddr != value))
				{
                    this.OnEthernetMacAddrChanging(value);
                    this.SendPropertyChanging();
					this._EthernetMacAddr = value;
					this.SendPropertyChanged("EthernetMacAddr");
                    this.OnEthernetMacAddrChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_WifiEnable", DbType="NVarChar(2)")]
		public string WifiEnable
		{
			get
			{
				return this._WifiEnable;
			}
			set
			{
				if ((this._WifiEnable != value))
				{
                    this.OnWifiEnableChanging(value);
                    this.SendPropertyChanging();
					this._WifiEnable = value;
					this.SendPropertyChanged("WifiEnable");
                    this.OnWifiEnableChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_WifiSsid", DbType="NVarChar(32)")]
		public string WifiSsid
		{
			get
			{
				return this._WifiSsid;
			}
			set
			{
				if ((this._WifiSsid != value))
				{
                    this.OnWifiSsidChanging(value);
                    this.SendPropertyChanging();
					this._WifiSsid = value;
					this.SendPropertyChanged("WifiSsid");
                    this.OnWifiSsidChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_WifiPwd", DbType="NVarChar(64)")]
		public string WifiPwd
		{
			get
			{
				return this._WifiPwd;
			}
			set
			{
				if ((this._WifiPwd != value))
				{
                    this.OnWifiPwdChanging(value);
                    this.SendPropertyChanging();
					this._WifiPwd = value;
					this.SendPropertyChanged("WifiPwd");
                    this.OnWifiPwdChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_WifiUsername", DbType="NVarChar(16)")]
		public string WifiUsername
		{
			get
			{
				return this._WifiUsername;
			}
			set
			{
				if ((this._WifiUsername != value))
				{
                    this.OnWifiUsernameChanging(value);
                    this.SendPropertyChanging();
					this._WifiUsername = value;
					this.SendPropertyChanged("WifiUsername");
                    this.OnWifiUsernameChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_WifiSecurity", DbType="NVarChar(10)")]
		public string WifiSecurity
		{
			get
			{
				return this._WifiSecurity;
			}
			set
			{
				if ((this._WifiSecurity != value))
				{
                    this.OnWifiSecurityChanging(value);
                    this.SendPropertyChanging();
					this._WifiSecurity = value;
					this.SendPropertyChanged("WifiSecurity");
                    this.OnWifiSecurityChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_WifiKeyIndex", DbType="NVarChar(2)")]
		public string WifiKeyIndex
		{
			get
			{
				return this._WifiKeyIndex;
			}
			set
			{
				if ((this._WifiKeyIndex != value))
				{
                    this.OnWifiKeyIndexChanging(value);
                    this.SendPropertyChanging();
					this._WifiKeyIndex = value;
					this.SendPropertyChanged("WifiKeyIndex");
                    this.OnWifiKeyIndexChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweHostProtocol", DbType="NVarChar(10)")]
		public string GweHostProtocol
		{
			get
			{
				return this._GweHostProtocol;
			}
			set
			{
				if ((this._GweHostProtocol != value))
				{
                    this.OnGweHostProtocolChanging(value);
                    this.SendPropertyChanging();
					this._GweHostProtocol = value;
					this.SendPropertyChanged("GweHostProtocol");
                    this.OnGweHostProtocolChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweDeviceName", DbType="NVarChar(32)")]
		public string GweDeviceName
		{
			get
			{
				return this._GweDeviceName;
			}
			set
			{
				if ((this._GweDeviceName != value))
				{
                    this.OnGweDeviceNameChanging(value);
                    this.SendPropertyChanging();
					this._GweDeviceName = value;
					this.SendPropertyChanged("GweDeviceName");
                    this.OnGweDeviceNameChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweModel", DbType="NVarChar(10)")]
		public string GweModel
		{
			get
			{
				return this._GweModel;
			}
			set
			{
				if ((this._GweModel != value))
				{
                    this.OnGweModelChanging(value);
                    this.SendPropertyChanging();
					this._GweModel = value;
					this.SendPropertyChanged("GweModel");
                    this.OnGweModelChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweMainSerial", DbType="NVarChar(16)")]
		public string GweMainSerial
		{
			get
			{
				return this._GweMainSerial;
			}
			set
			{
				if ((this._GweMainSerial != value))
				{
                    this.OnGweMainSerialChanging(value);
                    this.SendPropertyChanging();
					this._GweMainSerial = value;
					this.SendPropertyChanged("GweMainSerial");
                    this.OnGweMainSerialChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweMfgDate", DbType="NVarChar(14)")]
		public string GweMfgDate
		{
			get
			{
				return this._GweMfgDate;
			}
			set
			{
				if ((this._GweMfgDate != value))
				{
                    this.OnGweMfgDateChanging(value);
                    this.SendPropertyChanging();
					this._GweMfgDate = value;
					this.SendPropertyChanged("GweMfgDate");
                    this.OnGweMfgDateChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweHwVer", DbType="NVarChar(10)")]
		public string GweHwVer
		{
			get
			{
				return this._GweHwVer;
			}
			set
			{
				if ((this._GweHwVer != value))
				{
                    this.OnGweHwVerChanging(value);
                    this.SendPropertyChanging();
					this._GweHwVer = value;
					this.SendPropertyChanged("GweHwVer");
                    this.OnGweHwVerChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweDaysInUse", DbType="NVarChar(5)")]
		public string GweDaysInUse
		{
			get
			{
				return this._GweDaysInUse;
			}
			set
			{
				if ((this._GweDaysInUse != value))
				{
                    this.OnGweDaysInUseChanging(value);
                    this.SendPropertyChanging();
					this._GweDaysInUse = value;
					this.SendPropertyChanged("GweDaysInUse");
                    this.OnGweDaysInUseChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweUpTime", DbType="NVarChar(3)")]
		public string GweUpTime
		{
			get
			{
				return this._GweUpTime;
			}
			set
			{
				if ((this._GweUpTime != value))
				{
                    this.OnGweUpTimeChanging(value);
                    this.SendPropertyChanging();
					this._GweUpTime = value;
					this.SendPropertyChanged("GweUpTime");
                    this.OnGweUpTimeChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweRtcValue", DbType="NVarChar(14)")]
		public string GweRtcValue
		{
			get
			{
				return this._GweRtcValue;
			}
			set
			{
				if ((this._GweRtcValue != value))
				{
                    this.OnGweRtcValueChanging(value);
                    this.SendPropertyChanging();
					this._GweRtcValue = value;
					this.SendPropertyChanged("GweRtcValue");
                    this.OnGweRtcValueChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweSshPortEnable", DbType="NVarChar(5)")]
		public string GweSshPortEnable
		{
			get
			{
				return this._GweSshPortEnable;
			}
			set
			{
				if ((this._GweSshPortEnable != value))
				{
                    this.OnGweSshPortEnableChanging(value);
                    this.SendPropertyChanging();
					this._GweSshPortEnable = value;
					this.SendPropertyChanged("GweSshPortEnable");
                    this.OnGweSshPortEnableChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweDstEnable", DbType="NVarChar(5)")]
		public string GweDstEnable
		{
			get
			{
				return this._GweDstEnable;
			}
			set
			{
				if ((this._GweDstEnable != value))
				{
                    this.OnGweDstEnableChanging(value);
                    this.SendPropertyChanging();
					this._GweDstEnable = value;
					this.SendPropertyChanged("GweDstEnable");
                    this.OnGweDstEnableChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweDstStart", DbType="NVarChar(4)")]
		public string GweDstStart
		{
			get
			{
				return this._GweDstStart;
			}
			set
			{
				if ((this._GweDstStart != value))
				{
                    this.OnGweDstStartChanging(value);
                    this.SendPropertyChanging();
					this._GweDstStart = value;
					this.SendPropertyChanged("GweDstStart");
                    this.OnGweDstStartChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweDstEnd", DbType="NVarChar(4)")]
		public string GweDstEnd
		{
			get
			{
				return this._GweDstEnd;
			}
			set
			{
				if ((this._GweDstEnd != value))
				{
                    this.OnGweDstEndChanging(value);
                    this.SendPropertyChanging();
					this._GweDstEnd = value;
					this.SendPropertyChanged("GweDstEnd");
                    this.OnGweDstEndChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweFwUrl", DbType="NVarChar(64)")]
		public string GweFwUrl
		{
			get
			{
				return this._GweFwUrl;
			}
			set
			{
				if ((this._GweFwUrl != value))
				{
                    this.OnGweFwUrlChanging(value);
                    this.SendPropertyChanging();
					this._GweFwUrl = value;
					this.SendPropertyChanged("GweFwUrl");
                    this.OnGweFwUrlChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweFwDwnldTime", DbType="NVarChar(14)")]
		public string GweFwDwnldTime
		{
			get
			{
				return this._GweFwDwnldTime;
			}
			set
			{
				if ((this._GweFwDwnldTime != value))
				{
                    this.OnGweFwDwnldTimeChanging(value);
                    this.SendPropertyChanging();
					this._GweFwDwnldTime = value;
					this.SendPropertyChanged("GweFwDwnldTime");
                    this.OnGweFwDwnldTimeChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GweImplTm", DbType="NVarChar(14)")]
		public string GweImplTm
		{
			get
			{
				return this._GweImplTm;
			}
			set
			{
				if ((this._GweImplTm != value))
				{
                    this.OnGweImplTmChanging(value);
                    this.SendPropertyChanging();
					this._GweImplTm = value;
					this.SendPropertyChanged("GweImplTm");
                    this.OnGweImplTmChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EthernetIpAssignedAddr", DbType="NVarChar(15)")]
		public string EthernetIpAssignedAddr
		{
			get
			{
				return this._EthernetIpAssignedAddr;
			}
			set
			{
				if ((this._EthernetIpAssignedAddr != value))
				{
                    this.OnEthernetIpAssignedAddrChanging(value);
                    this.SendPropertyChanging();
					this._EthernetIpAssignedAddr = value;
					this.SendPropertyChanged("EthernetIpAssignedAddr");
                    this.OnEthernetIpAssignedAddrChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EthernetIpDefGatewayAddr", DbType="NVarChar(15)")]
		public string EthernetIpDefGatewayAddr
		{
			get
			{
				return this._EthernetIpDefGatewayAddr;
			}
			set
			{
				if ((this._EthernetIpDefGatewayAddr != value))
				{
                    this.OnEthernetIpDefGatewayAddrChanging(value);
                    this.SendPropertyChanging();
					this._EthernetIpDefGatewayAddr = value;
					this.SendPropertyChanged("EthernetIpDefGatewayAddr");
                    this.OnEthernetIpDefGatewayAddrChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EthernetIpSubnetMaskAddr", DbType="NVarChar(15)")]
		public string EthernetIpSubnetMaskAddr
		{
			get
			{
				return this._EthernetIpSubnetMaskAddr;
			}
			set
			{
				if ((this._EthernetIpSubnetMaskAddr != value))
				{
                    this.OnEthernetIpSubnetMaskAddrChanging(value);
                    this.SendPropertyChanging();
					this._EthernetIpSubnetMaskAddr = value;
					this.SendPropertyChanged("EthernetIpSubnetMaskAddr");
                    this.OnEthernetIpSubnetMaskAddrChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_WifiIpAssignedAddr", DbType="NVarChar(15)")]
		public string WifiIpAssignedAddr
		{
			get
			{
				return this._WifiIpAssignedAddr;
			}
			set
			{
				if ((this._WifiIpAssignedAddr != value))
				{
                    this.OnWifiIpAssignedAddrChanging(value);
                    this.SendPropertyChanging();
					this._WifiIpAssignedAddr = value;
					this.SendPropertyChanged("WifiIpAssignedAddr");
                    this.OnWifiIpAssignedAddrChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_WifiIpDefGatewayAddr", DbType="NVarChar(15)")]
		public string WifiIpDefGatewayAddr
		{
			get
			{
				return this._WifiIpDefGatewayAddr;
			}
			set
			{
				if ((this._WifiIpDefGatewayAddr != value))
				{
                    this.OnWifiIpDefGatewayAddrChanging(value);
                    this.SendPropertyChanging();
					this._WifiIpDefGatewayAddr = value;
					this.SendPropertyChanged("WifiIpDefGatewayAddr");
                    this.OnWifiIpDefGatewayAddrChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_WifiIpSubnetMaskAddr", DbType="NVarChar(15)")]
		public string WifiIpSubnetMaskAddr
		{
			get
			{
				return this._WifiIpSubnetMaskAddr;
			}
			set
			{
				if ((this._WifiIpSubnetMaskAddr != value))
				{
                    this.OnWifiIpSubnetMaskAddrChanging(value);
                    this.SendPropertyChanging();
					this._WifiIpSubnetMaskAddr = value;
					this.SendPropertyChanged("WifiIpSubnetMaskAddr");
                    this.OnWifiIpSubnetMaskAddrChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IpModeDiscoveryMethod", DbType="NVarChar(8)")]
		public string IpModeDiscoveryMethod
		{
			get
			{
				return this._IpModeDiscoveryMethod;
			}
			set
			{
				if ((this._IpModeDiscoveryMethod != value))
				{
                    this.OnIpModeDiscoveryMethodChanging(value);
                    this.SendPropertyChanging();
					this._IpModeDiscoveryMethod = value;
					this.SendPropertyChanged("IpModeDiscoveryMethod");
                    this.OnIpModeDiscoveryMethodChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IpModeStaticIpAddr", DbType="NVarChar(15)")]
		public string IpModeStaticIpAddr
		{
			get
			{
				return this._IpModeStaticIpAddr;
			}
			set
			{
				if ((this._IpModeStaticIpAddr != value))
				{
                    this.OnIpModeStaticIpAddrChanging(value);
                    this.SendPropertyChanging();
					this._IpModeStaticIpAddr = value;
					this.SendPropertyChanged("IpModeStaticIpAddr");
                    this.OnIpModeStaticIpAddrChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IpModeStaticDefGatewayAddr", DbType="NVarChar(15)")]
		public string IpModeStaticDefGatewayAddr
		{
			get
			{
				return this._IpModeStaticDefGatewayAddr;
			}
			set
			{
				if ((this._IpModeStaticDefGatewayAddr != value))
				{
                    this.OnIpModeStaticDefGatewayAddrChanging(value);
                    this.SendPropertyChanging();
					this._IpModeStaticDefGatewayAddr = value;
					this.SendPropertyChanged("IpModeStaticDefGatewayAddr");
                    this.OnIpModeStaticDefGatewayAddrChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IpModeStaticSubnetMaskAddr", DbType="NVarChar(15)")]
		public string IpModeStaticSubnetMaskAddr
		{
			get
			{
				return this._IpModeStaticSubnetMaskAddr;
			}
			set
			{
				if ((this._IpModeStaticSubnetMaskAddr != value))
				{
                    this.OnIpModeStaticSubnetMaskAddrChanging(value);
                    this.SendPropertyChanging();
					this._IpModeStaticSubnetMaskAddr = value;
					this.SendPropertyChanged("IpModeStaticSubnetMaskAddr");
                    this.OnIpModeStaticSubnetMaskAddrChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IpModeStaticDnsAddr", DbType="NVarChar(15)")]
		public string IpModeStaticDnsAddr
		{
			get
			{
				return this._IpModeStaticDnsAddr;
			}
			set
			{
				if ((this._IpModeStaticDnsAddr != value))
				{
                    this.OnIpModeStaticDnsAddrChanging(value);
                    this.SendPropertyChanging();
					this._IpModeStaticDnsAddr = value;
					this.SendPropertyChanged("IpModeStaticDnsAddr");
                    this.OnIpModeStaticDnsAddrChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IpModeStaticAltDnsAddr", DbType="NVarChar(15)")]
		public string IpModeStaticAltDnsAddr
		{
			get
			{
				return this._IpModeStaticAltDnsAddr;
			}
			set
			{
				if ((this._IpModeStaticAltDnsAddr != value))
				{
                    this.OnIpModeStaticAltDnsAddrChanging(value);
                    this.SendPropertyChanging();
					this._IpModeStaticAltDnsAddr = value;
					this.SendPropertyChanged("IpModeStaticAltDnsAddr");
                    this.OnIpModeStaticAltDnsAddrChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GatewayInformationJson", DbType="NVarChar(MAX)")]
		public string GatewayInformationJson
		{
			get
			{
				return this._GatewayInformationJson;
			}
			set
			{
				if ((this._GatewayInformationJson != value))
				{
                    this.OnGatewayInformationJsonChanging(value);
                    this.SendPropertyChanging();
					this._GatewayInformationJson = value;
					this.SendPropertyChanged("GatewayInformationJson");
                    this.OnGatewayInformationJsonChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DateTimeStamp", DbType="DateTime")]
		public System.Nullable<System.DateTime> DateTimeStamp
		{
			get
			{
				return this._DateTimeStamp;
			}
			set
			{
				if ((this._DateTimeStamp != value))
				{
                    this.OnDateTimeStampChanging(value);
                    this.SendPropertyChanging();
					this._DateTimeStamp = value;
					this.SendPropertyChanged("DateTimeStamp");
                    this.OnDateTimeStampChanged();
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		
		#region Change Handling Methods
        partial void OnCreated();
        partial void OnRecordSysIdChanging(long value);
        partial void OnRecordSysIdChanged();
        partial void OnGatewayIdChanging(string value);
        partial void OnGatewayIdChanged();
        partial void OnFwMainVerChanging(string value);
        partial void OnFwMainVerChanged();
        partial void OnFwBleVerChanging(string value);
        partial void OnFwBleVerChanged();
        partial void OnFwBootloaderVerChanging(string value);
        partial void OnFwBootloaderVerChanged();
        partial void OnWifiMacAddrChanging(string value);
        partial void OnWifiMacAddrChanged();
        partial void OnEthernetMacAddrChanging(string value);
        partial void OnEthernetMacAddrChanged();
        partial void OnWifiEnableChanging(string value);
        partial void OnWifiEnableChanged();
        partial void OnWifiSsidChanging(string value);
        partial void OnWifiSsidChanged();
        partial void OnWifiPwdChanging(string value);
        partial void OnWifiPwdChanged();
        partial void OnWifiUsernameChanging(string value);
        partial void OnWifiUsernameChanged();
        partial void OnWifiSecurityChanging(string value);
        partial void OnWifiSecurityChanged();
        partial void OnWifiKeyIndexChanging(string value);
        partial void OnWifiKeyIndexChanged();
        partial void OnGweHostProtocolChanging(string value);
        partial void OnGweHostProtocolChanged();
        partial void OnGweDeviceNameChanging(string value);
        partial void OnGweDeviceNameChanged();
        partial void OnGweModelChanging(string value);
        partial void OnGweModelChanged();
        partial void OnGweMainSerialChanging(string value);
        partial void OnGweMainSerialChanged();
        partial void OnGweMfgDateChanging(string value);
        partial void OnGweMfgDateChanged();
        partial void OnGweHwVerChanging(string value);
        partial void OnGweHwVerChanged();
        partial void OnGweDaysInUseChanging(string value);
        partial void OnGweDaysInUseChanged();
        partial void OnGweUpTimeChanging(string value);
        partial void OnGweUpTimeChanged();
        partial void OnGweRtcValueChanging(string value);
        partial void OnGweRtcValueChanged();
        partial void OnGweSshPortEnableChanging(string value);
        partial void OnGweSshPortEnableChanged();
        partial void OnGweDstEnableChanging(string value);
        partial void OnGweDstEnableChanged();
        partial void OnGweDstStartChanging(string value);
        partial void OnGweDstStartChanged();
        partial void OnGweDstEndChanging(string value);
        partial void OnGweDstEndChanged();
        partial void OnGweFwUrlChanging(string value);
        partial void OnGweFwUrlChanged();
        partial void OnGweFwDwnldTimeChanging(string value);
        partial void OnGweFwDwnldTimeChanged();
        partial void OnGweImplTmChanging(string value);
        partial void OnGweImplTmChanged();
        partial void OnEthernetIpAssignedAddrChanging(string value);
        partial void OnEthernetIpAssignedAddrChanged();
        partial void OnEthernetIpDefGatewayAddrChanging(string value);
        partial void OnEthernetIpDefGatewayAddrChanged();
        partial void OnEthernetIpSubnetMaskAddrChanging(string value);
        partial void OnEthernetIpSubnetMaskAddrChanged();
        partial void OnWifiIpAssignedAddrChanging(string value);
        partial void OnWifiIpAssignedAddrChanged();
        partial void OnWifiIpDefGatewayAddrChanging(string value);
        partial void OnWifiIpDefGatewayAddrChanged();
        partial void OnWifiIpSubnetMaskAddrChanging(string value);
        partial void OnWifiIpSubnetMaskAddrChanged();
        partial void OnIpModeDiscoveryMethodChanging(string value);
        partial void OnIpModeDiscoveryMethodChanged();
        partial void OnIpModeStaticIpAddrChanging(string value);
        partial void OnIpModeStaticIpAddrChanged();
        partial void OnIpModeStaticDefGatewayAddrChanging(string value);
        partial void OnIpModeStaticDefGatewayAddrChanged();
        partial void OnIpModeStaticSubnetMaskAddrChanging(string value);
        partial void OnIpModeStaticSubnetMaskAddrChanged();
        partial void OnIpModeStaticDnsAddrChanging(string value);
        partial void OnIpModeStaticDnsAddrChanged();
        partial void OnIpModeStaticAltDnsAddrChanging(string value);
        partial void OnIpModeStaticAltDnsAddrChanged();
        partial void OnGatewayInformationJsonChanging(string value);
        partial void OnGatewayInformationJsonChanged();
        partial void OnDateTimeStampChanging(System.Nullable<System.DateTime> value);
        partial void OnDateTimeStampChanged();
        #endregion
		
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.EdgeDeviceInformation")]
	public partial class EdgeDeviceInformation : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private long _EdgeDeviceInformationId;

		private string _EdgeDeviceId;

		private System.Nullable<short> _Model;
		
		public EdgeDeviceInformation()
		{
			OnCreated();
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EdgeDeviceInformationId", AutoSync=AutoSync.OnInsert, DbType="BigInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public long EdgeDeviceInformationId
		{
			get
			{
				return this._EdgeDeviceInformationId;
			}
			set
			{
				if ((this._EdgeDeviceInformationId != value))
				{
					this.OnEdgeDeviceInformationIdChanging(value);
					this.SendPropertyChanging();
					this._EdgeDeviceInformationId = value;
					this.SendPropertyChanged("EdgeDeviceInformationId");
					this.OnEdgeDeviceInformationIdChanged();
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EdgeDeviceId", DbType="NVARCHAR(32) NOT NULL", CanBeNull=false)]
		public string EdgeDeviceId
		{
			get
			{
				return this._EdgeDeviceId;
			}
			set
			{
				if ((this._EdgeDeviceId != value))
				{
					this.OnEdgeDeviceIdChanging(value);
					this.SendPropertyChanging();
					this._EdgeDeviceId = value;
					this.SendPropertyChanged("EdgeDeviceId");
					this.OnEdgeDeviceIdChanged();
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Model", DbType="SMALLINT NULL")]
		public System.Nullable<short> Model
		{
			get
			{
				return this._Model;
			}
			set
			{
				if ((this._Model != value))
				{
					this.OnModelChanging(value);
					this.SendPropertyChanging();
					this._Model = value;
					this.SendPropertyChanged("Model");
					this.OnModelChanged();
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;

		#region Change Handling Methods
		partial void OnCreated();
		partial void OnEdgeDeviceInformationIdChanging(long value);
		partial void OnEdgeDeviceInformationIdChanged();
		partial void OnEdgeDeviceIdChanging(string value);
		partial void OnEdgeDeviceIdChanged();
		partial void OnModelChanging(System.Nullable<short> value);
		partial void OnModelChanged();
		#endregion
		
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.NdeTransactions")]
	public partial class NdeTransaction : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private long _RecordSysId;

		private System.Nullable<bool> _ReadFlag;

		private string _LockId;

		private System.Nullable<int> _EventId;

		private System.Nullable<int> _EventData;

		private string _TransDescription;

		private System.Nullable<System.DateTime> _TransTime;

		private System.Nullable<long> _UserId;
		
		public NdeTransaction()
		{
			OnCreated();
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RecordSysId", AutoSync=AutoSync.OnInsert, DbType="BigInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public long RecordSysId
		{
			get
			{
				return this._RecordSysId;
			}
			set
			{
				if ((this._RecordSysId != value))
				{
					this.OnRecordSysIdChanging(value);
					this.SendPropertyChanging();
					this._RecordSysId = value;
					this.SendPropertyChanged("RecordSysId");
					this.OnRecordSysIdChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ReadFlag", DbType="Bit")]
		public System.Nullable<bool> ReadFlag
		{
			get
			{
				return this._ReadFlag;
			}
			set
			{
				if ((this._ReadFlag != value))
				{
					this.OnReadFlagChanging(value);
					this.SendPropertyChanging();
					this._ReadFlag = value;
					this.SendPropertyChanged("ReadFlag");
					this.OnReadFlagChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LockId", DbType="NVarChar(35)")]
		public string LockId
		{
			get
			{
				return this._LockId;
			}
			set
			{
				if ((this._LockId != value))
				{
					this.OnLockIdChanging(value);
					this.SendPropertyChanging();
					this._LockId = value;
					this.SendPropertyChanged("LockId");
					this.OnLockIdChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EventId", DbType="Int")]
		public System.Nullable<int> EventId
		{
			get
			{
				return this._EventId;
			}
			set
			{
				if ((this._EventId != value))
				{
					this.OnEventIdChanging(value);
					this.SendPropertyChanging();
					this._EventId = value;
					this.SendPropertyChanged("EventId");
					this.OnEventIdChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EventData", DbType="Int")]
		public System.Nullable<int> EventData
		{
			get
			{
				return this._EventData;
			}
			set
			{
				if ((this._EventData != value))
				{
					this.OnEventDataChanging(value);
					this.SendPropertyChanging();
					this._EventData = value;
					this.SendPropertyChanged("EventData");
					this.OnEventDataChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransDescription", DbType="NVarChar(400)")]
		public string TransDescription
		{
			get
			{
				return this._TransDescription;
			}
			set
			{
				if ((this._TransDescription != value))
				{
					this.OnTransDescriptionChanging(value);
					this.SendPropertyChanging();
					this._TransDescription = value;
					this.SendPropertyChanged("TransDescription");
					this.OnTransDescriptionChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransTime", DbType="DateTime")]
		public System.Nullable<System.DateTime> TransTime
		{
			get
			{
				return this._TransTime;
			}
			set
			{
				if ((this._TransTime != value))
				{
					this.OnTransTimeChanging(value);
					this.SendPropertyChanging();
					this._TransTime = value;
					this.SendPropertyChanged("TransTime");
					this.OnTransTimeChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserId", DbType="BigInt")]
		public System.Nullable<long> UserId
		{
			get
			{
				return this._UserId;
			}
			set
			{
				if ((this._UserId != value))
				{
					this.OnUserIdChanging(value);
					this.SendPropertyChanging();
					this._UserId = value;
					this.SendPropertyChanged("UserId");
					this.OnUserIdChanged();
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		
		#region Change Handling Methods
        partial void OnCreated();
        partial void OnRecordSysIdChanging(long value);
        partial void OnRecordSysIdChanged();
        partial void OnReadFlagChanging(System.Nullable<bool> value);
        partial void OnReadFlagChanged();
        partial void OnLockIdChanging(string value);
        partial void OnLockIdChanged();
        partial void OnEventIdChanging(System.Nullable<int> value);
        partial void OnEventIdChanged();
        partial void OnEventDataChanging(System.Nullable<int> value);
        partial void OnEventDataChanged();
        partial void OnTransDescriptionChanging(string value);
        partial void OnTransDescriptionChanged();
        partial void OnTransTimeChanging(System.Nullable<System.DateTime> value);
        partial void OnTransTimeChanged();
        partial void OnUserIdChanging(System.Nullable<long> value);
        partial void OnUserIdChanged();
        #endregion
		
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.CardCheckIn")]
	public partial class CardCheckIn : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private int _CardCheckIn_Id;

		private short _Site_ID;

		private long _CardNumber;

		private System.DateTime _LastCheckInDate;

		private bool _CheckInProcessed;
		
		public CardCheckIn()
		{
			OnCreated();
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardCheckIn_Id", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int CardCheckIn_Id
		{
			get
			{
				return this._CardCheckIn_Id;
			}
			set
			{
				if ((this._CardCheckIn_Id != value))
				{
					this.OnCardCheckIn_IdChanging(value);
					this.SendPropertyChanging();
					this._CardCheckIn_Id = value;
					this.SendPropertyChanged("CardCheckIn_Id");
					this.OnCardCheckIn_IdChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Site_ID", DbType="SmallInt NOT NULL")]
		public short Site_ID
		{
			get
			{
				return this._Site_ID;
			}
			set
			{
				if ((this._Site_ID != value))
				{
					this.OnSite_IDChanging(value);
					this.SendPropertyChanging();
					this._Site_ID = value;
					this.SendPropertyChanged("Site_ID");
					this.OnSite_IDChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardNumber", DbType="BigInt NOT NULL")]
		public long CardNumber
		{
			get
			{
				return this._CardNumber;
			}
			set
			{
				if ((this._CardNumber != value))
				{
					this.OnCardNumberChanging(value);
					this.SendPropertyChanging();
					this._CardNumber = value;
					this.SendPropertyChanged("CardNumber");
					this.OnCardNumberChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LastCheckInDate", DbType="DateTime NOT NULL")]
		public System.DateTime LastCheckInDate
		{
			get
			{
				return this._LastCheckInDate;
			}
			set
			{
				if ((this._LastCheckInDate != value))
				{
					this.OnLastCheckInDateChanging(value);
					this.SendPropertyChanging();
					this._LastCheckInDate = value;
					this.SendPropertyChanged("LastCheckInDate");
					this.OnLastCheckInDateChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CheckInProcessed", DbType="Bit NOT NULL")]
		public bool CheckInProcessed
		{
			get
			{
				return this._CheckInProcessed;
			}
			set
			{
				if ((this._CheckInProcessed != value))
				{
					this.OnCheckInProcessedChanging(value);
					this.SendPropertyChanging();
					this._CheckInProcessed = value;
					this.SendPropertyChanged("CheckInProcessed");
					this.OnCheckInProcessedChanged();
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		
		#region Change Handling Methods
        partial void OnCreated();
        partial void OnCardCheckIn_IdChanging(int value);
        partial void OnCardCheckIn_IdChanged();
        partial void OnSite_IDChanging(short value);
        partial void OnSite_IDChanged();
        partial void OnCardNumberChanging(long value);
        partial void OnCardNumberChanged();
        partial void OnLastCheckInDateChanging(System.DateTime value);
        partial void OnLastCheckInDateChanged();
        partial void OnCheckInProcessedChanging(bool value);
        partial void OnCheckInProcessedChanged();
        #endregion
		
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
#pragma warning restore 1591
