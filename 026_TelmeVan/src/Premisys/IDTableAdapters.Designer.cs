#pragma warning disable 1591

namespace TelmeVan.Premisys {
	
	
	public class ID_Command_1105Result {
		
		private short _SCP_ID;
		
		private string _ComputerName;
		
		private int _NumberOfCards;
		
		private short _AccessLevelsPerCard;
		
		private short _PinDigits;
		
		private short _StoreIssueCode;
		
		private short _StoreAntipassbackLoc;
		
		private short _StoreActivationDate;
		
		private short _StoreExpirationDate;
		
		private short _StoreVacationDate;
		
		private short _StoreUpgradeDate;
		
		private short _NumberOfUserLevels;
		
		private short _StoreUseLimit;
		
		private short _SupportTimedAntipassback;
		
		private short _PrecisionAccessTimezones;
		
		private short _HostResponseTimeout;
		
		private short _MxmUserType;
		
		private short _StoreAssetGroups;
		
		public ID_Command_1105Result() {
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID {
			get {
				return this._SCP_ID;
			}
			set {
				if ((this._SCP_ID != value)) {
					this._SCP_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255)")]
		public string ComputerName {
			get {
				return this._ComputerName;
			}
			set {
				if ((this._ComputerName != value)) {
					this._ComputerName = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumberOfCards", DbType="Int NOT NULL")]
		public int NumberOfCards {
			get {
				return this._NumberOfCards;
			}
			set {
				if ((this._NumberOfCards != value)) {
					this._NumberOfCards = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AccessLevelsPerCard", DbType="SmallInt NOT NULL")]
		public short AccessLevelsPerCard {
			get {
				return this._AccessLevelsPerCard;
			}
			set {
				if ((this._AccessLevelsPerCard != value)) {
					this._AccessLevelsPerCard = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PinDigits", DbType="SmallInt NOT NULL")]
		public short PinDigits {
			get {
				return this._PinDigits;
			}
			set {
				if ((this._PinDigits != value)) {
					this._PinDigits = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StoreIssueCode", DbType="SmallInt NOT NULL")]
		public short StoreIssueCode {
			get {
				return this._StoreIssueCode;
			}
			set {
				if ((this._StoreIssueCode != value)) {
					this._StoreIssueCode = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StoreAntipassbackLoc", DbType="SmallInt NOT NULL")]
		public short StoreAntipassbackLoc {
			get {
				return this._StoreAntipassbackLoc;
			}
			set {
				if ((this._StoreAntipassbackLoc != value)) {
					this._StoreAntipassbackLoc = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StoreActivationDate", DbType="SmallInt NOT NULL")]
		public short StoreActivationDate {
			get {
				return this._StoreActivationDate;
			}
			set {
				if ((this._StoreActivationDate != value)) {
					this._StoreActivationDate = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StoreExpirationDate", DbType="SmallInt NOT NULL")]
		public short StoreExpirationDate {
			get {
				return this._StoreExpirationDate;
			}
			set {
				if ((this._StoreExpirationDate != value)) {
					this._StoreExpirationDate = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StoreVacationDate", DbType="SmallInt NOT NULL")]
		public short StoreVacationDate {
			get {
				return this._StoreVacationDate;
			}
			set {
				if ((this._StoreVacationDate != value)) {
					this._StoreVacationDate = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StoreUpgradeDate", DbType="SmallInt NOT NULL")]
		public short StoreUpgradeDate {
			get {
				return this._StoreUpgradeDate;
			}
			set {
				if ((this._StoreUpgradeDate != value)) {
					this._StoreUpgradeDate = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumberOfUserLevels", DbType="SmallInt NOT NULL")]
		public short NumberOfUserLevels {
			get {
				return this._NumberOfUserLevels;
			}
			set {
				if ((this._NumberOfUserLevels != value)) {
					this._NumberOfUserLevels = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StoreUseLimit", DbType="SmallInt NOT NULL")]
		public short StoreUseLimit {
			get {
				return this._StoreUseLimit;
			}
			set {
				if ((this._StoreUseLimit != value)) {
					this._StoreUseLimit = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SupportTimedAntipassback", DbType="SmallInt NOT NULL")]
		public short SupportTimedAntipassback {
			get {
				return this._SupportTimedAntipassback;
			}
			set {
				if ((this._SupportTimedAntipassback != value)) {
					this._SupportTimedAntipassback = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PrecisionAccessTimezones", DbType="SmallInt NOT NULL")]
		public short PrecisionAccessTimezones {
			get {
				return this._PrecisionAccessTimezones;
			}
			set {
				if ((this._PrecisionAccessTimezones != value)) {
					this._PrecisionAccessTimezones = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_HostResponseTimeout", DbType="SmallInt NOT NULL")]
		public short HostResponseTimeout {
			get {
				return this._HostResponseTimeout;
			}
			set {
				if ((this._HostResponseTimeout != value)) {
					this._HostResponseTimeout = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MxmUserType", DbType="SmallInt NOT NULL")]
		public short MxmUserType {
			get {
				return this._MxmUserType;
			}
			set {
				if ((this._MxmUserType != value)) {
					this._MxmUserType = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StoreAssetGroups", DbType="SmallInt NOT NULL")]
		public short StoreAssetGroups {
			get {
				return this._StoreAssetGroups;
			}
			set {
				if ((this._StoreAssetGroups != value)) {
					this._StoreAssetGroups = value;
				}
			}
		}
	}
	
	public class ID_Command_1107Result {
		
		private short _SCP_ID;
		
		private int _SER_NUM_LOW;
		
		private int _SER_NUM_HIGH;
		
		private int _REV_MAJOR;
		
		private int _REV_MINOR;
		
		private System.Nullable<short> _MSP_PORTS;
		
		private int _TRANSACTIONS;
		
		private System.Nullable<int> _NUM_OF_SIOS;
		
		private System.Nullable<int> _NUM_OF_INPUTS;
		
		private System.Nullable<int> _NUM_OF_MONITORPOINTS;
		
		private System.Nullable<int> _NUM_OF_OUTPUTS;
		
		private System.Nullable<int> _NUM_OF_CONTROLPOINTS;
		
		private System.Nullable<int> _NUM_OF_READERS;
		
		private System.Nullable<int> _NUM_OF_ACRS;
		
		private System.Nullable<int> _NUM_OF_ACCESSLEVELS;
		
		private System.Nullable<int> _NUM_ACCESSLEVELTIMEZONES;
		
		private System.Nullable<int> _NUM_OF_TRIGGERS;
		
		private System.Nullable<int> _NUM_OF_PROCEDURES;
		
		private int _GMT_Offset;
		
		private System.Nullable<short> _DSTId;
		
		private System.Nullable<short> _NUM_OF_TIMEZONES;
		
		private System.Nullable<int> _NUM_OF_HOLIDAYS;
		
		private System.Nullable<int> _NUM_OF_MONITORGROUPS;
		
		private System.Nullable<int> _NUM_OF_CONTROLPOINTGROUPS;
		
		private int _TRANSLIMIT;
		
		private System.Nullable<short> _NUM_OF_ACCESSAREA;
		
		private System.Nullable<int> _NUM_OF_ACTION;
		
		private int _NUM_OF_CARDDATABASE;
		
		private System.Nullable<int> _NUM_OF_CARDFORMAT;
		
		private System.Nullable<int> _NUM_OF_ELEVACCESSLEVEL;
		
		private System.Nullable<int> _NUM_ELEVACCESSLEVELTIMEZONES;
		
		private System.Nullable<int> _NUM_OF_CARDS;
		
		private string _ComputerName;
		
		public ID_Command_1107Result() {
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID {
			get {
				return this._SCP_ID;
			}
			set {
				if ((this._SCP_ID != value)) {
					this._SCP_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SER_NUM_LOW", DbType="Int NOT NULL")]
		public int SER_NUM_LOW {
			get {
				return this._SER_NUM_LOW;
			}
			set {
				if ((this._SER_NUM_LOW != value)) {
					this._SER_NUM_LOW = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SER_NUM_HIGH", DbType="Int NOT NULL")]
		public int SER_NUM_HIGH {
			get {
				return this._SER_NUM_HIGH;
			}
			set {
				if ((this._SER_NUM_HIGH != value)) {
					this._SER_NUM_HIGH = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_REV_MAJOR", DbType="Int NOT NULL")]
		public int REV_MAJOR {
			get {
				return this._REV_MAJOR;
			}
			set {
				if ((this._REV_MAJOR != value)) {
					this._REV_MAJOR = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_REV_MINOR", DbType="Int NOT NULL")]
		public int REV_MINOR {
			get {
				return this._REV_MINOR;
			}
			set {
				if ((this._REV_MINOR != value)) {
					this._REV_MINOR = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MSP_PORTS", DbType="SmallInt")]
		public System.Nullable<short> MSP_PORTS {
			get {
				return this._MSP_PORTS;
			}
			set {
				if ((this._MSP_PORTS != value)) {
					this._MSP_PORTS = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TRANSACTIONS", DbType="Int NOT NULL")]
		public int TRANSACTIONS {
			get {
				return this._TRANSACTIONS;
			}
			set {
				if ((this._TRANSACTIONS != value)) {
					this._TRANSACTIONS = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_SIOS", DbType="Int")]
		public System.Nullable<int> NUM_OF_SIOS {
			get {
				return this._NUM_OF_SIOS;
			}
			set {
				if ((this._NUM_OF_SIOS != value)) {
					this._NUM_OF_SIOS = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_INPUTS", DbType="Int")]
		public System.Nullable<int> NUM_OF_INPUTS {
			get {
				return this._NUM_OF_INPUTS;
			}
			set {
				if ((this._NUM_OF_INPUTS != value)) {
					this._NUM_OF_INPUTS = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_MONITORPOINTS", DbType="Int")]
		public System.Nullable<int> NUM_OF_MONITORPOINTS {
			get {
				return this._NUM_OF_MONITORPOINTS;
			}
			set {
				if ((this._NUM_OF_MONITORPOINTS != value)) {
					this._NUM_OF_MONITORPOINTS = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_OUTPUTS", DbType="Int")]
		public System.Nullable<int> NUM_OF_OUTPUTS {
			get {
				return this._NUM_OF_OUTPUTS;
			}
			set {
				if ((this._NUM_OF_OUTPUTS != value)) {
					this._NUM_OF_OUTPUTS = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_CONTROLPOINTS", DbType="Int")]
		public System.Nullable<int> NUM_OF_CONTROLPOINTS {
			get {
				return this._NUM_OF_CONTROLPOINTS;
			}
			set {
				if ((this._NUM_OF_CONTROLPOINTS != value)) {
					this._NUM_OF_CONTROLPOINTS = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_READERS", DbType="Int")]
		public System.Nullable<int> NUM_OF_READERS {
			get {
				return this._NUM_OF_READERS;
			}
			set {
				if ((this._NUM_OF_READERS != value)) {
					this._NUM_OF_READERS = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_ACRS", DbType="Int")]
		public System.Nullable<int> NUM_OF_ACRS {
			get {
				return this._NUM_OF_ACRS;
			}
			set {
				if ((this._NUM_OF_ACRS != value)) {
					this._NUM_OF_ACRS = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_ACCESSLEVELS", DbType="Int")]
		public System.Nullable<int> NUM_OF_ACCESSLEVELS {
			get {
				return this._NUM_OF_ACCESSLEVELS;
			}
			set {
				if ((this._NUM_OF_ACCESSLEVELS != value)) {
					this._NUM_OF_ACCESSLEVELS = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_ACCESSLEVELTIMEZONES", DbType="Int")]
		public System.Nullable<int> NUM_ACCESSLEVELTIMEZONES {
			get {
				return this._NUM_ACCESSLEVELTIMEZONES;
			}
			set {
				if ((this._NUM_ACCESSLEVELTIMEZONES != value)) {
					this._NUM_ACCESSLEVELTIMEZONES = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_TRIGGERS", DbType="Int")]
		public System.Nullable<int> NUM_OF_TRIGGERS {
			get {
				return this._NUM_OF_TRIGGERS;
			}
			set {
				if ((this._NUM_OF_TRIGGERS != value)) {
					this._NUM_OF_TRIGGERS = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_PROCEDURES", DbType="Int")]
		public System.Nullable<int> NUM_OF_PROCEDURES {
			get {
				return this._NUM_OF_PROCEDURES;
			}
			set {
				if ((this._NUM_OF_PROCEDURES != value)) {
					this._NUM_OF_PROCEDURES = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GMT_Offset", DbType="Int NOT NULL")]
		public int GMT_Offset {
			get {
				return this._GMT_Offset;
			}
			set {
				if ((this._GMT_Offset != value)) {
					this._GMT_Offset = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DSTId", DbType="SmallInt")]
		public System.Nullable<short> DSTId {
			get {
				return this._DSTId;
			}
			set {
				if ((this._DSTId != value)) {
					this._DSTId = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_TIMEZONES", DbType="SmallInt")]
		public System.Nullable<short> NUM_OF_TIMEZONES {
			get {
				return this._NUM_OF_TIMEZONES;
			}
			set {
				if ((this._NUM_OF_TIMEZONES != value)) {
					this._NUM_OF_TIMEZONES = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_HOLIDAYS", DbType="Int")]
		public System.Nullable<int> NUM_OF_HOLIDAYS {
			get {
				return this._NUM_OF_HOLIDAYS;
			}
			set {
				if ((this._NUM_OF_HOLIDAYS != value)) {
					this._NUM_OF_HOLIDAYS = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_MONITORGROUPS", DbType="Int")]
		public System.Nullable<int> NUM_OF_MONITORGROUPS {
			get {
				return this._NUM_OF_MONITORGROUPS;
			}
			set {
				if ((this._NUM_OF_MONITORGROUPS != value)) {
					this._NUM_OF_MONITORGROUPS = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_CONTROLPOINTGROUPS", DbType="Int")]
		public System.Nullable<int> NUM_OF_CONTROLPOINTGROUPS {
			get {
				return this._NUM_OF_CONTROLPOINTGROUPS;
			}
			set {
				if ((this._NUM_OF_CONTROLPOINTGROUPS != value)) {
					this._NUM_OF_CONTROLPOINTGROUPS = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TRANSLIMIT", DbType="Int NOT NULL")]
		public int TRANSLIMIT {
			get {
				return this._TRANSLIMIT;
			}
			set {
				if ((this._TRANSLIMIT != value)) {
					this._TRANSLIMIT = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_ACCESSAREA", DbType="SmallInt")]
		public System.Nullable<short> NUM_OF_ACCESSAREA {
			get {
				return this._NUM_OF_ACCESSAREA;
			}
			set {
				if ((this._NUM_OF_ACCESSAREA != value)) {
					this._NUM_OF_ACCESSAREA = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_ACTION", DbType="Int")]
		public System.Nullable<int> NUM_OF_ACTION {
			get {
				return this._NUM_OF_ACTION;
			}
			set {
				if ((this._NUM_OF_ACTION != value)) {
					this._NUM_OF_ACTION = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_CARDDATABASE", DbType="Int NOT NULL")]
		public int NUM_OF_CARDDATABASE {
			get {
				return this._NUM_OF_CARDDATABASE;
			}
			set {
				if ((this._NUM_OF_CARDDATABASE != value)) {
					this._NUM_OF_CARDDATABASE = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_CARDFORMAT", DbType="Int")]
		public System.Nullable<int> NUM_OF_CARDFORMAT {
			get {
				return this._NUM_OF_CARDFORMAT;
			}
			set {
				if ((this._NUM_OF_CARDFORMAT != value)) {
					this._NUM_OF_CARDFORMAT = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_ELEVACCESSLEVEL", DbType="Int")]
		public System.Nullable<int> NUM_OF_ELEVACCESSLEVEL {
			get {
				return this._NUM_OF_ELEVACCESSLEVEL;
			}
			set {
				if ((this._NUM_OF_ELEVACCESSLEVEL != value)) {
					this._NUM_OF_ELEVACCESSLEVEL = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_ELEVACCESSLEVELTIMEZONES", DbType="Int")]
		public System.Nullable<int> NUM_ELEVACCESSLEVELTIMEZONES {
			get {
				return this._NUM_ELEVACCESSLEVELTIMEZONES;
			}
			set {
				if ((this._NUM_ELEVACCESSLEVELTIMEZONES != value)) {
					this._NUM_ELEVACCESSLEVELTIMEZONES = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NUM_OF_CARDS", DbType="Int")]
		public System.Nullable<int> NUM_OF_CARDS {
			get {
				return this._NUM_OF_CARDS;
			}
			set {
				if ((this._NUM_OF_CARDS != value)) {
					this._NUM_OF_CARDS = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255)")]
		public string ComputerName {
			get {
				return this._ComputerName;
			}
			set {
				if ((this._ComputerName != value)) {
					this._ComputerName = value;
				}
			}
		}
	}
	
	public class ID_Command_111Result {
		
		private short _SITE_ID;
		
		private short _Channel_ID;
		
		private short _SCP_ID;
		
		private short _SIO_ID;
		
		private short _Mercury_SIO_Index;
		
		private short _Output_ID;
		
		private short _Mercury_Output_Index;
		
		private System.Nullable<short> _RelayMode_ID;
		
		private string _ComputerName;
		
		public ID_Command_111Result() {
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
		public short SITE_ID {
			get {
				return this._SITE_ID;
			}
			set {
				if ((this._SITE_ID != value)) {
					this._SITE_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
		public short Channel_ID {
			get {
				return this._Channel_ID;
			}
			set {
				if ((this._Channel_ID != value)) {
					this._Channel_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID {
			get {
				return this._SCP_ID;
			}
			set {
				if ((this._SCP_ID != value)) {
					this._SCP_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIO_ID", DbType="SmallInt NOT NULL")]
		public short SIO_ID {
			get {
				return this._SIO_ID;
			}
			set {
				if ((this._SIO_ID != value)) {
					this._SIO_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_SIO_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_SIO_Index {
			get {
				return this._Mercury_SIO_Index;
			}
			set {
				if ((this._Mercury_SIO_Index != value)) {
					this._Mercury_SIO_Index = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Output_ID", DbType="SmallInt NOT NULL")]
		public short Output_ID {
			get {
				return this._Output_ID;
			}
			set {
				if ((this._Output_ID != value)) {
					this._Output_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Output_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_Output_Index {
			get {
				return this._Mercury_Output_Index;
			}
			set {
				if ((this._Mercury_Output_Index != value)) {
					this._Mercury_Output_Index = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RelayMode_ID", DbType="SmallInt")]
		public System.Nullable<short> RelayMode_ID {
			get {
				return this._RelayMode_ID;
			}
			set {
				if ((this._RelayMode_ID != value)) {
					this._RelayMode_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255)")]
		public string ComputerName {
			get {
				return this._ComputerName;
			}
			set {
				if ((this._ComputerName != value)) {
					this._ComputerName = value;
				}
			}
		}
	}
}
#pragma warning restore 1591
