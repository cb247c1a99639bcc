namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// SCP
	/// </summary>
	public class __SCP
	{
		#region SCP

		/// <summary>
		/// Description
		/// </summary>
		public const string TableSCP = "SCP";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPCreateSCP = "ID_SCPCreate";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPReadSCP = "ID_SCPRead";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPUpdateSCP = "ID_SCPUpdate";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPDeleteSCP = "ID_SCPDelete";
	
		/// <summary>
		/// Description
		/// </summary>
		public const string SPReadChannelPanel = "ID_ReadPanelChannel";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPFilteredReadSCP = "ID_SCPFilteredRead";

		/// <summary>
		/// SCP lookup SP
		/// </summary>
		public const string SPLookupSCP = "ID_SCPLookup";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamSiteID = "@SITE_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamChannelID = "@Channel_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamSCPID = "@SCP_ID";
	
		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamCultureID = "@cultureId";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamSCPTypeID = "@SCPType_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamPollDelay = "@PollDelay";

		/// <summary>
		/// Time Zone
		/// </summary>
		public const string SPParamTimeZoneRegionId = "@TimeZoneRegionId";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamRetryCount = "@RetryCount";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamCommString = "@CommString";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamPswdString = "@PswdString";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamOfflineTime = "@OfflineTime";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamAltPortNumber = "@AltPortNumber";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamAltPortEnable = "@AltPortEnable";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamAltPortCommAccess = "@AltPortCommAccess";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamAltPortRetryCount = "@AltPortRetryCount";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamAltPortPollDelay = "@AltPortPollDelay";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamPhysicalAddress = "@PhysicalAddress";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamAltPortCommString = "@AltPortCommString";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamMSPPort = "@MSPPort";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamSIODriver = "@SIODriver";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamMSPReplyTimeout = "@MSPReplyTimeOut";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamMSPBaudRate = "@MSPBaudRate";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamDBID = "@DB_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamMercuryIndex = "@Mercury_Index";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamCardDatabaseID = "@CardDatabase_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamSiteInConstants = "@SiteInConstants";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamChannelInConstants = "@ChannelInConstants";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamSCPInConstants = "@SCPInConstants";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamMemoryID = "@Memory_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamTransactionLimit = "@TransactionLimit";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamRedundantChannelID = "@RedundantChannel_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamIsDownstreamEnabled = "@IsDownstreamEnabled";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamDownloadRequired = "@DownloadRequired";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamAddressingMode = "@AddressingMode";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnSiteID = "SITE_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnChannelID = "Channel_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnSCPID = "SCP_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnSCPTypeID = "SCPType_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnTimeZoneRegionId = "TimeZoneRegionId";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnPollDelay = "PollDelay";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnPhysicalAddress = "PhysicalAddress";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnRetryCount = "RetryCount";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnCommString = "CommString";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnPswdString = "PswdString";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnOfflineTime = "OfflineTime";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnAltPortNumber = "AltPortNumber";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnAltPortEnable = "AltPortEnable";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnAltPortCommAccess = "AltPortCommAccess";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnAltPortRetryCount = "AltPortRetryCount";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnAltPortPollDelay = "AltPortPollDelay";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnAltPortCommString = "AltPortCommString";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnMSPPort = "MSPPort";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnSIODriver = "SIODriver";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnMSPReplyTimeout = "MSPReplyTimeout";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnMSPBaudRate = "MSPBaudRate";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnDBID = "DB_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnMercuryIndex = "MercuryIndex";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnCardDatabaseID = "CardDatabase_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnMemoryID = "Memory_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnTransactionLimit = "TransactionLimit";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnRedundantChannelID = "RedundantChannel_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnIsDownstreamEnabled = "IsDownstreamEnabled";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnDownloadRequired = "DownloadRequired";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnAddressingMode = "AddressingMode";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnIsPolling = "IsPolling";

		/// <summary>
		/// ColumnOverwatchEnabled
		/// </summary>
		public const string ColumnOverwatchEnabled = "Overwatch_Enabled";

		/// <summary>
		/// ColumnOverwatchUsername
		/// </summary>
		public const string ColumnOverwatchUsername = "Overwatch_Username";

		/// <summary>
		/// ColumnOverwatchPassword
		/// </summary>
		public const string ColumnOverwatchPassword = "Overwatch_Password";

		/// <summary>
		/// ColumnOverwatchPasswordVector
		/// </summary>
		public const string ColumnOverwatchPasswordVector = "Overwatch_Password_Vector";

		/// <summary>
		/// ColumnBrokerIPAddress
		/// </summary>
		public const string ColumnOverwatchBrokerAddress = "CommString";

		/// <summary>
		/// ColumnOverwatchMqttPort
		/// </summary>
		public const string ColumnOverwatchMqttPort= "Overwatch_MQTT_Port";
		#endregion
	}
}
