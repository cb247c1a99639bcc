/*
 * Represents one access-control panel row as an editable business object. The constructors load it
 * through ID_SCPRead, and Create, Update and Delete write it through the matching ID_SCP
 * procedures before handing off to the AccessBO base. Update also replaces the panel's DHCP
 * ranges, applies pending holiday changes and adds an onboard SIO for certain panel types. Static
 * routines pick panels, turn transaction polling off, optionally initialize, download hardware and
 * cards, turn polling back on and log each command result. ChannelId and SiteId must be set before
 * Read, which sends them, and all instances share one lock-guarded event-service client.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.Data;
using System.Data.Linq;
using System.Data.SqlClient;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Text;
using System.Windows.Forms;

using TelmeVan;
using TelmeVan.Access;
using TelmeVan.Access.Objects;
using TelmeVan.Access.Commands;
using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing;
using TelmeVan.Access.Eventing.QueuedCommands;
using TelmeVan.AccessUI.Security;
using TelmeVan.Common;
using TelmeVan.Common.Extensions;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.WcfClient;
using TelmeVan.WcfClient.CornwallService;
using DownloadLog = TelmeVan.Access.Common.DownloadLog;
using SIOType = TelmeVan.Access.Common.SIOType;


namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Wraps one panel record and its hardware children. Its persisted fields mirror the parameter
    /// lists of ID_SCPCreate and ID_SCPUpdate, so a new column needs a field, an assignment in Read
    /// and a parameter in both Create and Update.
    /// </summary>
    public class SCP : AccessBO
    {
        #region Enums

        /// <summary>
        /// Short-backed codes, with Disabled as 7 and Enabled as 8. The polling switch in this file
        /// goes through TransactionPollingControl with a bool rather than these values.
        /// </summary>
        public enum PollingTransCode : short
        {
            Disabled = 7,
            Enabled = 8
        }

        #endregion
		
		#region Fields

        /// <summary>
        /// Holds the child collections that ChildrenInit registers through AddChildCollection. It
        /// stays null for objects built by any constructor other than the (databaseId, parent) one,
        /// since only that constructor calls ChildrenInit.
        /// </summary>
        private List<IAccessBOBase> _accessBoBaseCollection;
        private string _altPortCommString = string.Empty;
        private int _altPortCommAccess;
        private int _altPortEnable;
        private int _altPortNumber;
        /// <summary>
        /// These defaults only last while Read finds no row and no template applies, because Read
        /// and SetDefault overwrite them from stored data.
        /// </summary>
        private int _altPortPollDelay = 1000;
        private int _altPortRetryCount = 5;
        private List<int> _assignHolidays;
        /// <summary>
        /// -1 marks an unset id, here and in _memoryId, _scpTypeId and _stateIcon. Create and
        /// Update send the value as it is, so an unset card database id reaches the procedure as
        /// -1.
        /// </summary>
        private int _cardDatabaseId = - 1;
        private string _commString = string.Empty;
        private ControlPointCollection _controlPointCollection;
        private DoorCollection _doorCollection;
        private ElevatorCollection _elevatorCollection;
        private RalvariaReaderCollection _ralvariaReaderCollection;
        /// <summary>
        /// Must be a Windows system time zone id, because GMT_Offset passes it to
        /// TimeZoneInfo.FindSystemTimeZoneById. Read replaces this default with the trimmed stored
        /// value.
        /// </summary>
        private string _timeZoneRegionId = "Eastern Standard Time";
        private int _downStreamPort = 1;
        private bool _isDownstreamEnabled;
        /// <summary>
        /// Starts as an empty list so Update can enumerate it even when Read never loaded ranges.
        /// Read replaces it only for the panel types that carry DHCP ranges.
        /// </summary>
        private List<IpAddressRange> _ipRanges = new List<IpAddressRange>();
        private AddressingMode _ipAddressingMode; 
        /// <summary>
        /// The static lock and the volatile client back the lazy, double-checked creation in
        /// EventClient, so every SCP instance in the process shares one event-service client.
        /// </summary>
        private static readonly Object _methodLock = new Object();
        private static volatile AccessEventClient _clientAccessEventService;
        private MonitorPointCollection _monitorPointCollection;
        private int _memoryId = - 1;
        private int _mspBaudRate = 38400;
        private int _mspReplyTimeOut = 90;
        private int _offlineTime = 15000;
        private string _passwordString = string.Empty;
        private int _physicalAddress;
        private int _pollDelay = 1000;
        /// <summary>
        /// A ChannelId of -1 means there is no redundant channel. Create, Update and Delete only
        /// touch the channel record when the id differs from -1, and Read replaces this object when
        /// the panel has a link node.
        /// </summary>
        private Channel _redundantChannel = new Channel( - 1, - 1, true, null );
        private int _retryCount = 5;
        private int _scpTypeId = - 1;
        private int _sioDriver;
        private SIOCollection _sioCollection;
        private List<int> _unassignHolidays;
        /// <summary>
        /// -1 means no state icon has been assigned, and StateIcon then falls back to DefaultIcon.
        /// </summary>
        private int _stateIcon = - 1;
        private int _transactionLimit = 50000;

        /// <summary>
        /// Readonly, so each constructor sets it exactly once. Every stored procedure call in this
        /// class keys the panel row by this id.
        /// </summary>
        private readonly int _scpId = - 1;
		
        #endregion
		
        #region Constructors

        /// <summary>
        /// Create a SCP object for an existing node with or without properties.
        /// </summary>
        /// <param name="linkNode">An existing node.</param>
        public SCP( LinkNode linkNode )
            : base( linkNode )
        {
            // The node tree is walked upward: two levels above the panel node is its channel, and
            // four levels above is its site. Both ids must be known before Read, which sends them
            // to ID_SCPRead.
            _scpId = linkNode.Id;
            ChannelId = linkNode.Parent.Parent.Id;
            SiteId = linkNode.Parent.Parent.Parent.Parent.Id;
            Read();
        }

        /// <summary>
        /// Create a SCP object with the given db id where the full
        /// link node cannot be supplied.
        /// </summary>
        /// <param name="databaseId">Initial id.</param>
        public SCP( int databaseId )
            : base( databaseId, null )
        {
            // Without a link node, the channel and site are unknown. Read sends -1 for both and,
            // when a row comes back, overwrites them with the stored Channel_ID and SITE_ID.
            this.ChannelId = this.SiteId = - 1;
            this._scpId = databaseId;
            Read();
        }

        /// <summary>
        /// Create a <see cref="SCP"/> object directly from a db id, and a parent object.
        /// </summary>
        /// <param name="databaseId">The initial id.</param>
        /// <param name="parent">The parent object.</param>
        public SCP( int databaseId, object parent )
            : base( databaseId, parent )
		{
			this.ChannelId = this.SiteId = - 1;
			_scpId = databaseId;
			this.Read();

            // When Modified_TimeStamp still holds the default start time after Read, the panel is
            // treated as new. The channel and site then come from the parent, which must be an
            // SCPCollection for the cast to succeed, and Create inserts the row.
            if( this.Modified_TimeStamp == Constant.DefaultStartTimeDateTime )
            {
                var parentCollection = (SCPCollection)parent;
                this.ChannelId = parentCollection.Channel_ID;
                this.SiteId = parentCollection.SITE_ID;
                Create();
            }
            // Only this constructor builds the child collections, so _sioCollection and
            // _accessBoBaseCollection stay null for objects created any other way.
            ChildrenInit();
			// NameSpaceID must be set before SetDefault, because TemplateObj reads the hardware
			// template by this namespace id.
			base.NameSpaceID = 5;
			// SetDefault runs for new and existing panels alike. When a template exists, it
			// overwrites the in-memory values just read or created, and nothing is written back
			// until Update runs.
			this.SetDefault();
		}

        /// <summary>
        /// Create a <see cref="SCP"/> object directly from a database id and a parent object.
        /// </summary>
        /// <param name="databaseId">The id</param>
        /// <param name="parent">The parent object.</param>
        /// <param name="channelId">The communications channel this panel is attached to.</param>
        /// <param name="siteId">The site the panel controls.</param>
        /// <param name="scpTypeId">Type of panel this is.</param>
        /// <param name="timeZoneRegionId">The timezone the panel is in.</param>
        /// <param name="pollDelay">Message poll rate.</param>
        /// <param name="physicalAddress">Transaction address.</param>
        /// <param name="retryCount">Number of time to allow attempted actions.</param>
        /// <param name="commString">Remote server details.</param>
        /// <param name="passwordString">Logon password.</param>
        /// <param name="offlineTime">Time in miliseconds before the panel is declared offline.</param>
        /// <param name="altPortNumber">Alternate communications port to use.</param>
        /// <param name="altPortEnable">Enable alternate communications.</param>
        /// <param name="altPortCommAccess">Alternate communications port access type.</param>
        /// <param name="altPortRetryCount">Number of retries of actions using this alternate port.</param>
        /// <param name="altPortPollDelay">Alternate message polling delay.</param>
        /// <param name="altPortCommString">Remote server information for the alternate port.</param>
        /// <param name="mspPort">Downstream serial port being used.</param>
        /// <param name="sioDriver">SIO port access driver to use to access RS-485 communications.</param>
        /// <param name="mspReplyTimeout">Time in 8 seconds to wait for reply acknowledgements.</param>
        /// <param name="mspBaudRate">Serial communications baud rate.</param>
        /// <param name="cardDatabaseId">Card database structure.</param>
        /// <param name="memoryId">Total memory setting for this panel.</param>
        /// <param name="transactionLimit">Number of transactions the panel can hold in its log.</param>
        /// <param name="redundantChannel">Alternate communications destination.</param>
        /// <param name="isDownstreamEnabled">Enable downstream communications.</param>
        /// <param name="ipRanges">DHCP replyable ranges.</param>
        /// <param name="addressingMode">IP or RS-485 addressing on downstream serial communications.</param>
        /// <param name="enablePolling">Enable automatic transaction polling.</param>
        ///
        /// <param name="overwatchenabled">Whether to enable Overwatch on this panel</param>
        /// <param name="overwatchusername">The username to access Overwatch on this panel</param>
        /// <param name="overwatchpassword">The password to access Overwatch on this panel</param>
        /// <param name="overwatchpasswordvector">The password vector to access Overwatch on this panel</param>
        /// <param name="overwatchmqtt">The destination port for MQTT Overwatch on this panel</param>
        public SCP(
                    int databaseId,
                    int channelId,
                    int siteId,
                    int scpTypeId,
                    string timeZoneRegionId,
                    int pollDelay,
                    int physicalAddress,
                    int retryCount,
                    string commString,
                    string passwordString,
                    int offlineTime,
                    int altPortNumber,
                    int altPortEnable,
                    int altPortCommAccess,
                    int altPortRetryCount,
                    int altPortPollDelay,
                    string altPortCommString,
                    int mspPort,
                    int sioDriver,
                    int mspReplyTimeout,
                    int mspBaudRate,
                    short cardDatabaseId,
                    int memoryId,
                    int transactionLimit,
                    Channel redundantChannel,
                    bool isDownstreamEnabled,
                    List<IpAddressRange> ipRanges,
                    AddressingMode addressingMode,
                    bool enablePolling,
                    bool overwatchenabled,
                    string overwatchusername,
                    string overwatchpassword,
                    string overwatchpasswordvector,
                    int overwatchmqtt,
                    object parent )
            : base( databaseId, parent )
        {
            // Every value comes from the caller, and this class's Read is not called, so the
            // stored row cannot replace them.
            _scpId = databaseId;
            this.ChannelId = channelId;
            this.SiteId = siteId;
            _scpTypeId = scpTypeId;
            _timeZoneRegionId = timeZoneRegionId;
            _pollDelay = pollDelay;
            _physicalAddress = physicalAddress;
            _retryCount = retryCount;
            _commString = commString;
            _passwordString = passwordString;
            _offlineTime = offlineTime;
            _altPortNumber = altPortNumber;
            _altPortEnable = altPortEnable;
            _altPortCommAccess = altPortCommAccess;
            _altPortRetryCount = altPortRetryCount;
            _altPortPollDelay = altPortPollDelay;
            _altPortCommString = altPortCommString;
            _downStreamPort = mspPort;
            _sioDriver = sioDriver;
            _mspReplyTimeOut = mspReplyTimeout;
            _mspBaudRate = mspBaudRate;
            _cardDatabaseId = cardDatabaseId;
            _memoryId = memoryId;
            _transactionLimit = transactionLimit;
            _redundantChannel = redundantChannel;
            _isDownstreamEnabled = isDownstreamEnabled;
            _ipRanges = ipRanges;
            _ipAddressingMode = addressingMode;
            this.OverwatchEnabled = overwatchenabled;
            this.OverwatchUsername = overwatchusername;
            this.OverwatchPassword = overwatchpassword;
            this.OverwatchPasswordVector = overwatchpasswordvector;
            this.OverwatchMqtt = overwatchmqtt;
            EnablePolling = enablePolling;
            // base.Read loads only the shared node data; the panel fields assigned above stay
            // exactly as supplied.
            base.Read();
        }

        #endregion

        #region Properties

        /// <summary>
        /// Set by the constructors and replaced by Read from the stored row. It is sent to
        /// ID_SCPCreate, ID_SCPRead and ID_SCPUpdate together with ChannelId.
        /// </summary>
        public int SiteId { get; private set; }

        public int ChannelId { get; private set; }

        /// <summary>
        /// A read-only view of the id fixed at construction; Delete, the holiday procedures and the
        /// download routines all use it.
        /// </summary>
        public int SCP_ID
        {
            get
            {
                return this._scpId;
            }
        }

        /// <summary>
        /// The panel type id drives branching across the class: MenuMask, the DHCP range handling
        /// in Read and Update, and which onboard SIO Update adds.
        /// </summary>
        public int SCPType
        {
            get
            {
                return this._scpTypeId;
            }
            set
            {
                this._scpTypeId = value;
            }           
        }

        public int PhysicalAddress
        {
            get
            {
                return this._physicalAddress;
            }
            set
            {
                this._physicalAddress = value;
            }
        }

        public int OfflineTime
        {
            get
            {
                return this._offlineTime;
            }
            set
            {
                this._offlineTime = value;
            }
        }

        public int RetryCount
        {
            get
            {
                return this._retryCount;
            }
            set
            {
                this._retryCount = value;
            }
        }

        public int PollDelay
        {
            get
            {
                return this._pollDelay;
            }
            set
            {
                this._pollDelay = value;
            }
        }

        /// <summary>
        /// Read trims this value, and Create and Update send it as NVarChar(32), so a longer string
        /// is cut to 32 characters by the parameter size.
        /// </summary>
        public string CommString
        {
            get
            {
                return this._commString;
            }
            set
            {
                this._commString = value;
            }
        }

        public string Password
        {
            get
            {
                return this._passwordString;
            }
            set
            {
                this._passwordString = value;
            }
        }

        /// <summary>
        /// An int flag rather than a bool. SetDefault copies redundant channel settings only when
        /// it equals 1, and Update drops the redundant channel only when it equals 0.
        /// </summary>
        public int AltPortEnable
        {
            get
            {
                return this._altPortEnable;
            }
            set
            {
                this._altPortEnable = value;
            }
        }

        public int AltRetryCount
        {
            get
            {
                return this._altPortRetryCount;
            }
            set
            {
                this._altPortRetryCount = value;
            }
        }

        public int AltCommType
        {
            get
            {
                return this._altPortCommAccess;
            }
            set
            {
                this._altPortCommAccess = value;
            }
        }

        public int AltPollDelay
        {
            get
            {
                return this._altPortPollDelay;
            }
            set
            {
                this._altPortPollDelay = value;
            }
        }

        public string AltCommString
        {
            get
            {
                return this._altPortCommString;
            }
            set
            {
                this._altPortCommString = value;
            }
        }

        public int AltPortNumber
        {
            get
            {
                return this._altPortNumber;
            }
            set
            {
                this._altPortNumber = value;
            }
        }

        public string TimeZoneRegionId
        {
            get
            {
                return this._timeZoneRegionId;
            }
            set
            {
                this._timeZoneRegionId = value;
            }
        }

        /// <summary>
        /// Uses BaseUtcOffset, so daylight saving is ignored. For the default Eastern Standard
        /// Time, the offset is -5 hours, which gives -18000 whatever the date. An id unknown to the
        /// system makes FindSystemTimeZoneById throw.
        /// </summary>
        public int GMT_Offset
        {
            get
            {
                var tzInfo = TimeZoneInfo.FindSystemTimeZoneById( TimeZoneRegionId );

                return Convert.ToInt32( tzInfo.BaseUtcOffset.TotalSeconds );
            }
        }

        public int SIODriver
        {
            get
            {
                return this._sioDriver;
            }
            set
            {
                this._sioDriver = value;
            }
        }

        public int DownStreamPort
        {
            get
            {
                return this._downStreamPort;
            }
            set
            {
                this._downStreamPort = value;
            }
        }

        public int MSPBaudRate
        {
            get
            {
                return this._mspBaudRate;
            }
            set
            {
                this._mspBaudRate = value;
            }
        }

        public int CardDatabase_ID
        {
            get
            {
                return this._cardDatabaseId;
            }
            set
            {
                this._cardDatabaseId = value;
            }
        }

        public int Memory_ID
        {
            get
            {
                return this._memoryId;
            }
            set
            {
                this._memoryId = value;
            }
        }

        public int TransBuffer
        {
            get
            {
                return this._transactionLimit;
            }
            set
            {
                this._transactionLimit = value;
            }
        }

        public int MSPReplyTimeOut
        {
            get
            {
                return this._mspReplyTimeOut;
            }
            set
            {
                this._mspReplyTimeOut = value;
            }
        }

        /// <summary>
        /// Read replaces this with a channel built from RedundantChannel_ID when a link node
        /// exists. SetDefault edits this object's fields in place instead of replacing it.
        /// </summary>
        public Channel RedundantChannel
        {
            get
            {
                return this._redundantChannel;
            }
            set
            {
                this._redundantChannel = value;
            }
        }

        /// <summary>
        /// Read, Create and Update persist these Overwatch values. DownloadHardware checks the
        /// stored flag for type 10 panels.
        /// </summary>
        public bool OverwatchEnabled { get; set; }

        public string OverwatchUsername { get; set; }
        public string OverwatchPassword { get; set; }

        public string OverwatchPasswordVector { get; set; }

        public int OverwatchMqtt { get; set; }

        public bool IsDownstreamEnabled
        {
            get
            {
                return this._isDownstreamEnabled;
            }
            set
            {
                this._isDownstreamEnabled = value;
            }
        }

        public AddressingMode IpAddressingMode
        {
            get
            {
                return this._ipAddressingMode;
            }
            set
            {
                this._ipAddressingMode = value;
            }
        }

        public List<IpAddressRange> IpRanges
        {
            get
            {
                return this._ipRanges;
            }
            set
            {
                this._ipRanges = value;
            }
        }

        /// <summary>
        /// Loaded from IsPolling by Read and written back by Update. ControlMenuMask uses it to
        /// choose which polling toggle the menu shows.
        /// </summary>
        public bool EnablePolling { get; set; }

        public bool EnablePollingHasChanged { get; set; }

        /// <summary>
        /// Update copies these two flags onto the onboard SIO it creates for a type 129 panel.
        /// </summary>
        public bool GenerateFullRack { get; set; }

        public bool GenerateHalfRack { get; set; }

        /// <summary>
        /// Queries the database on every read. A type 128 panel gets the card-writing menu when any
        /// of its readers has a Reader_Cfg_ID of 10, 11 or 12, and the plain panel menu otherwise;
        /// every other type gets the edit-only menu. For example, a type 128 panel with reader
        /// config ids 3 and 11 returns SCPWriteCardsMenu.
        /// </summary>
        public override int MenuMask
        {
            get
            {
                if( SCPType == 128 )
                {
                    var anyEntreeIoBoards = false;
                    using( var ctx = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
                    {
                        // Both bounds are exclusive, so config ids 9 and 13 themselves do not
                        // match.
                        anyEntreeIoBoards =
                            ctx.AccessControlReaders.Any(
                                s => s.SCP_ID == SCP_ID && s.Reader_Cfg_ID > 9 && s.Reader_Cfg_ID < 13 );
                    }

                    if( anyEntreeIoBoards )
                    {
                        return (int) AppMenuStripType.SCPWriteCardsMenu;
                    }

                    return (int) AppMenuStripType.SCPMenu;
                }

                return (int) AppMenuStripType.SCPEditOnlyMenu;
            }
        }

        /// <summary>
        /// Offers the opposite of the current polling state: with EnablePolling true, the menu
        /// shows the control that turns automatic transactions off.
        /// </summary>
        public override int ControlMenuMask
        {
            get
            {
                return ( EnablePolling ? (int) AppMenuStripType.SCPAutoTransactionControlOff : (int) AppMenuStripType.SCPAutoTransactionControlOn );
            }
        }

        /// <summary>
        /// Returns DefaultIcon until a value other than -1 is assigned; assigning -1 again restores
        /// that fallback.
        /// </summary>
        public int StateIcon
        {
            get
            {
                if( _stateIcon == - 1 )
                {
                    return DefaultIcon;
                }

                return _stateIcon;
            }
            set
            {
                _stateIcon = value;
            }
        }

        /// <summary>
        /// These collections are looked up among the link node's children on each access, rather
        /// than taken from the private fields that ChildrenInit fills.
        /// </summary>
        public DoorCollection SCPDoors => LinkNodeManager.GetCollectionFromChildren<DoorCollection>( _linkNode );

        public ElevatorCollection SCPElevators => LinkNodeManager.GetCollectionFromChildren<ElevatorCollection>( _linkNode );

        public ControlPointCollection SCPControlPoints => LinkNodeManager.GetCollectionFromChildren<ControlPointCollection>( _linkNode );

        public MonitorPointCollection SCPMonitorPoints => LinkNodeManager.GetCollectionFromChildren<MonitorPointCollection>( _linkNode );

        public SIOCollection SCPSios => LinkNodeManager.GetCollectionFromChildren<SIOCollection>( _linkNode );

        /// <summary>
        /// Filled only by SetDefault, from the template panel's holiday lookup. Both views stay
        /// null when no template panel is found.
        /// </summary>
        public DataView DefaultAssignHolidays { get; private set; }

        public DataView DefaultAvailableHolidays { get; private set; }

        /// <summary>
        /// Holiday ids that Update links to this panel through ID_SCPHolidayInsert; a null list
        /// skips that step. Update processes UnassignHolidays first, so an id present in both lists
        /// ends up assigned.
        /// </summary>
        public List<int> AssignHolidays
        {
            get
            {
                return this._assignHolidays;
            }
            set
            {
                this._assignHolidays = value;
            }
        }

        public List<int> UnassignHolidays
        {
            get
            {
                return this._unassignHolidays;
            }
            set
            {
                this._unassignHolidays = value;
            }
        }

        public bool PanelInitializeAttempted { get; set; }

        public bool PanelInitializeSuccess { get; set; }
		
        #endregion

        /// <summary>
        /// Calls HardwareTemplate.Read on every access, so SetDefault performs the lookup twice
        /// before it starts copying.
        /// </summary>
        public ID_HardwareTemplateReadResult TemplateObj
        {
            get
            {
                return HardwareTemplate.Read((int) base.NameSpaceID);
            }
        }

        /// <summary>
        /// Copies the settings of the template panel found through the hardware template for this
        /// namespace. Nullable template columns replace the current value only when they hold a
        /// value. String columns become empty when null, and the time zone is kept when the
        /// template's is empty. With no template, no template node or no template panel, nothing
        /// changes.
        /// </summary>
        public override sealed void SetDefault()
        {
            if( TemplateObj != null )
            {
                if( TemplateObj.Node_ID != null )
                {
                    var scp = Premisys.SCP.Read( TemplateObj.Node_ID.Value );
                    if( scp != null )
                    {
                        if( scp.SCPType_ID != null )
                        {
                            SCPType = scp.SCPType_ID.Value;
                        }
                        if( scp.RetryCount != null )
                        {
                            RetryCount = scp.RetryCount.Value;
                        }
                        CommString = scp.CommString ?? string.Empty;
                        if( scp.OfflineTime != null )
                        {
                            OfflineTime = scp.OfflineTime.Value;
                        } 
                        if( scp.AltPortEnable != null )
                        {
                            AltPortEnable = scp.AltPortEnable.Value;
                        } 
                        if( scp.AltPortRetryCount != null )
                        {
                            AltRetryCount = scp.AltPortRetryCount.Value;
                        } 
                        if( scp.AltPortPollDelay != null )
                        {
                            AltPollDelay = scp.AltPortPollDelay.Value;
                        }
                        AltCommString = scp.AltPortCommString ?? string.Empty; 
                        if( scp.AltPortNumber != null )
                        {
                            AltPortNumber = scp.AltPortNumber.Value;
                        }
                        // AltPortEnable was just taken from the template, so redundant channel
                        // settings are copied only when the template enables the alternate port
                        // and names a redundant channel. The values go into the existing
                        // RedundantChannel object, and its ChannelId is left unchanged.
                        if( AltPortEnable == 1 )
                        {
                            if( scp.RedundantChannel_ID != null )
                            {
                                var redundantChannel = Premisys.Channel.Read( scp.RedundantChannel_ID.Value );
                                RedundantChannel.CommTypeId = redundantChannel.CommType_ID;
                                RedundantChannel.ScpReplyTimeout = redundantChannel.SCPReplyTimeout.ToString();
                                RedundantChannel.TcpRetryConnectInterval = redundantChannel.TCPRetryConnectInterval.ToString();
                                RedundantChannel.ModemName = redundantChannel.ModemName;                        
                                if(redundantChannel.RTSMode_ID != null)
                                {
                                    RedundantChannel.RtsModeId = redundantChannel.RTSMode_ID.Value;
                                }
                                RedundantChannel.PortNumber = redundantChannel.PortNumber.ToString();                              
                            }                         
                        }
                        if( scp.MSPBaudRate != null )
                        {
                            MSPBaudRate = scp.MSPBaudRate.Value;
                        } 
                        if( scp.MSPReplyTimeout != null )
                        {
                            MSPReplyTimeOut = scp.MSPReplyTimeout.Value;
                        }
                        if( !string.IsNullOrEmpty( scp.TimeZoneRegionId ) )
                        {
                            TimeZoneRegionId = scp.TimeZoneRegionId;
                        }                        	
                        if( scp.CardDataBase_ID != null )
                        {
                            CardDatabase_ID = scp.CardDataBase_ID.Value;
                        }
						// The lookup returns the template panel's holiday rows. Rows whose SCP_ID
						// is -1 form the available view, and rows with an SCP_ID of 0 or more form
						// the assigned view.
						var dataSet = Lookup.GetScpAssigned( scp.SCP_ID, "ID_HolidayLookup" );
					    DefaultAvailableHolidays = SecurityPermissionHelper.CreateFilteredView( dataSet.Tables[0], "Holiday_ID", typeof(Holiday).ToString(), string.Format( "{0} = -1", "SCP_ID" ) );
                        DefaultAssignHolidays = SecurityPermissionHelper.CreateFilteredView( dataSet.Tables[0], "Holiday_ID", typeof(Holiday).ToString(), string.Format( "{0} > -1", "SCP_ID" ) );
                        IpAddressingMode = (AddressingMode)scp.AddressingMode;
                    }
                } 
            }                  
        }
		
        #region Initialization

        /// <summary>
        /// Creates the six child collections and records each in _accessBoBaseCollection, in the
        /// order shown. The SIO collection is built from the link, while the others receive this
        /// panel.
        /// </summary>
        private void ChildrenInit()
        {
            _accessBoBaseCollection = new List<IAccessBOBase>();

            _sioCollection = new SIOCollection(Link);
            AddChildCollection( _sioCollection );

			_monitorPointCollection = new MonitorPointCollection( this );
			AddChildCollection( _monitorPointCollection );
			
			_controlPointCollection = new ControlPointCollection( this );
			AddChildCollection( _controlPointCollection );
			
			_doorCollection = new DoorCollection( this );
			AddChildCollection( _doorCollection );

			_elevatorCollection = new ElevatorCollection( this );
			AddChildCollection( _elevatorCollection );

			_ralvariaReaderCollection = new RalvariaReaderCollection( this );
		    AddChildCollection( _ralvariaReaderCollection );
		}
		
        /// <summary>
        /// Skips null so that the list only ever holds real collections.
        /// </summary>
        private void AddChildCollection( IAccessBOBase iBoBase )
        {
            if( iBoBase != null )
            {
                _accessBoBaseCollection.Add( iBoBase );
            }
        }

        /// <summary>
        /// Constructs a Ralvaria reader collection only when the database has no node of that
        /// namespace whose parent is this panel's node, so repeated calls do not build a second
        /// one. The new collection replaces the field but is not added to _accessBoBaseCollection.
        /// </summary>
        public void AddRalvariaCollection()
        {
            using ( var ctx = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
            {
                if( ctx.Nodes.Any( s => s.NameSpace_ID == NameSpaceIdEnum.RalvariaReaderCollection && s.Parent_Node_ID == Node_ID ) )
                {
                    return;
                }
                _ralvariaReaderCollection = new RalvariaReaderCollection( this );
            } 
        }

        #endregion

        #region DB Methods

        /// <summary>
        /// Create record in database.
        /// </summary>
        public sealed override void Create()
        {
        	try
        	{
				string parentName;
				
                // Clears isEditMode so the next properties dialog opens in create mode;
                // GetPropertiesDialog sets it back to true after one use.
                isEditMode = false;
				// Parent must be an AccessBOCollection whose own parent is a Channel. Otherwise
				// these casts throw, and the failure is wrapped as a CreateDataException below.
				var parentChannel = (Channel)( (AccessBOCollection)(Parent) ).Parent;
				if( parentChannel != null )
				{
				    if (parentChannel.CommTypeId == 5 || parentChannel.CommTypeId == 4) //UDP or ACU UDP
				    {
				        // These values replace whatever the constructor or template supplied, so
				        // every new panel on such a channel starts with a poll delay of 1000 and a
				        // single retry.
				        _pollDelay = 1000;
				        _retryCount = 1;
				    }
                }
            
				// A single connection carries the insert. The redundant channel is created only
				// after ExecuteNonQuery returns, so a failed insert creates no channel record.
				using( var It0Connection = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ) )
				{
				SqlCommand myCommand = new SqlCommand( "ID_SCPCreate", It0Connection );
	            //Set the command object so it knows to execute a stored procedure
	            myCommand.CommandType = CommandType.StoredProcedure;
 
	            SqlParameter myParm = new SqlParameter( "@SCP_ID", SqlDbType.SmallInt );
	            myParm.SetInt( _scpId );
	            myCommand.Parameters.Add( myParm );  

	            myParm = new SqlParameter( "@Channel_ID", SqlDbType.SmallInt );
	            myParm.SetInt( ChannelId );
	            myCommand.Parameters.Add( myParm );
            
	            myParm = new SqlParameter( "@SITE_ID", SqlDbType.SmallInt );
	            myParm.SetInt( SiteId );
	            myCommand.Parameters.Add( myParm );

	            myParm = new SqlParameter( "@SCPType_ID", SqlDbType.SmallInt );
	            myParm.SetInt( _scpTypeId );
	            myCommand.Parameters.Add( myParm ); 

                myParm = new SqlParameter("@TimeZoneRegionId", SqlDbType.NVarChar, 48);
                myParm.SetString(_timeZoneRegionId );
                myCommand.Parameters.Add(myParm);

	            myParm = new SqlParameter( "@PollDelay", SqlDbType.Int );
	            myParm.SetInt( _pollDelay );
	            myCommand.Parameters.Add( myParm );
            
	            myParm = new SqlParameter( "@PhysicalAddress", SqlDbType.SmallInt );
	            myParm.SetInt( SiteId );
	            myCommand.Parameters.Add( myParm );
            
	            myParm = new SqlParameter( "@RetryCount", SqlDbType.SmallInt );
	            myParm.SetInt( _retryCount );
	            myCommand.Parameters.Add( myParm );

	            myParm = new SqlParameter( "@CommString", SqlDbType.NVarChar, 32 );
	            myParm.SetString( _commString );
	            myCommand.Parameters.Add( myParm );
            
	            myParm = new SqlParameter( "@PswdString", SqlDbType.NVarChar, 16 );
	            myParm.SetString( _passwordString );
	            myCommand.Parameters.Add( myParm );
            
	            myParm = new SqlParameter( "@OfflineTime", SqlDbType.Int );
	            myParm.SetInt( _offlineTime );
	            myCommand.Parameters.Add( myParm );
            
	            myParm = new SqlParameter( "@AltPortNumber", SqlDbType.SmallInt );
	            myParm.SetInt( _altPortNumber );
	            myCommand.Parameters.Add( myParm );

	            myParm = new SqlParameter( "@AltPortEnable", SqlDbType.SmallInt );
	            myParm.SetInt( _altPortEnable );
	            myCommand.Parameters.Add( myParm );
            
	            myParm = new SqlParameter( "@AltPortCommAccess", SqlDbType.SmallInt );
	            myParm.SetInt( _altPortCommAccess );
	            myCommand.Parameters.Add( myParm );
            
	            myParm = new SqlParameter( "@AltPortRetryCount", SqlDbType.SmallInt );
	            myParm.SetInt( _altPortRetryCount );
	            myCommand.Parameters.Add( myParm );
            
	            myParm = new SqlParameter( "@AltPortPollDelay", SqlDbType.Int );
	            myParm.SetInt( _altPortPollDelay );
	            myCommand.Parameters.Add( myParm );
            
	            myParm = new SqlParameter( "@AltPortCommString", SqlDbType.NVarChar, 32 );
	            myParm.SetString( _altPortCommString );
	            myCommand.Parameters.Add( myParm );
            
	            myParm = new SqlParameter( "@MSPPort", SqlDbType.SmallInt );
	            myParm.SetInt( _downStreamPort );
	            myCommand.Parameters.Add( myParm );
            
	            myParm = new SqlParameter( "@SIODriver", SqlDbType.SmallInt );
	            myParm.SetInt( _sioDriver );
	            myCommand.Parameters.Add( myParm );
            
	            myParm = new SqlParameter( "@MSPReplyTimeOut", SqlDbType.SmallInt );
	            myParm.SetInt( _mspReplyTimeOut );
	            myCommand.Parameters.Add( myParm );

	            myParm = new SqlParameter( "@MSPBaudRate", SqlDbType.Int );
	            myParm.SetInt( _mspBaudRate );
	            myCommand.Parameters.Add( myParm );
            
	            myParm = new SqlParameter( "@CardDatabase_ID", SqlDbType.SmallInt );
	            myParm.SetInt( _cardDatabaseId );
	            myCommand.Parameters.Add( myParm );

	            myParm = new SqlParameter( "@Memory_ID", SqlDbType.SmallInt );
	            myParm.SetInt( _memoryId );
	            myCommand.Parameters.Add( myParm );
            
	            myParm = new SqlParameter( "@TransactionLimit", SqlDbType.Int );
	            myParm.SetInt( _transactionLimit );
	            myCommand.Parameters.Add( myParm );
            
                // Convert.ToInt16 throws OverflowException for an id outside the short range, and
                // that failure ends up wrapped as a CreateDataException.
                myParm = new SqlParameter("@RedundantChannel_ID", SqlDbType.SmallInt);
				myParm.SetShort( Convert.ToInt16( _redundantChannel.ChannelId ) );
	            myCommand.Parameters.Add( myParm );	            

                myParm = new SqlParameter("@IsDownstreamEnabled", SqlDbType.Bit);
                myParm.SetBool( true );
                myCommand.Parameters.Add(myParm);

				myParm = new SqlParameter("AddressingMode", SqlDbType.SmallInt );
				myParm.SetShort( (short)_ipAddressingMode );
				myCommand.Parameters.Add( myParm );

			    myParm = new SqlParameter("IsPolling", SqlDbType.Bit);
			    myParm.SetBool( true );
			    myCommand.Parameters.Add( myParm );

			    myParm = new SqlParameter("Overwatch_Enabled", SqlDbType.Bit);
			    myParm.SetBool(this.OverwatchEnabled);
			    myCommand.Parameters.Add(myParm);

			    myParm = new SqlParameter("Overwatch_Username", SqlDbType.NVarChar, 32);
			    myParm.SetString(this.OverwatchUsername);
			    myCommand.Parameters.Add(myParm);

                myParm = new SqlParameter("Overwatch_Password", SqlDbType.NVarChar, 512);
			    myParm.SetString(this.OverwatchPassword);
			    myCommand.Parameters.Add(myParm);

			    myParm = new SqlParameter("Overwatch_Password_Vector", SqlDbType.NVarChar, 32);
			    myParm.SetString(this.OverwatchPasswordVector);
			    myCommand.Parameters.Add(myParm);

			    myParm = new SqlParameter("Overwatch_MQTT_Port", SqlDbType.Int);
			    myParm.SetInt(this.OverwatchMqtt);
			    myCommand.Parameters.Add(myParm);

			    It0Connection.Open();
				myCommand.ExecuteNonQuery();

				// Only a real redundant channel, one whose id is not -1, gets its own record.
				if( _redundantChannel.ChannelId != - 1 )
				{
					_redundantChannel.Create();
				}
				}
            
				// The display name combines the parent's ChildName with the id. For a ChildName of
				// Panel and id 12, it becomes Panel(ID: 12), and the description appends the same
				// ChildName to Constant.Description.
				parentName = ( (AccessBOCollection)(Parent) ).ChildName;
				this.Name = parentName + "(ID: " + _scpId.ToString() + ")";
				base.Description = Constant.Description + parentName;
            
				// base.Create runs after the panel row exists. The new object is then attached
				// under the parent collection's link node in the default tree.
				base.Create();
            
				AssociateLinkNode( ( (AccessBOCollection)(Parent) ).Link, TreeType.Default, true );
			}
			catch( CreateDataException cdException )
			{
				// A CreateDataException raised further down is rethrown only when the handler asks
				// for it. When Handle returns false, the exception is absorbed and Create returns
				// normally.
				if( AppContext.One.ExHandler.Handle( cdException ) )
				{
					throw;
				}
			}
			catch( Exception exception )
			{
                // Any other failure is traced and wrapped, so the handler sees a
                // CreateDataException naming this type.
                exception.WriteToTrace();
				var createException = new CreateDataException( exception, Constant.ExceptionFailAccessBoCreate, GetType().Name );
				if( AppContext.One.ExHandler.Handle( createException ) )
				{
					throw createException;
				}
			}
        }

        /// <summary>
        /// Read record from database. 
        /// </summary>
        public sealed override void Read()
        {
        	try
        	{
				// Read sends the panel, channel and site ids. When no row comes back, every field
				// keeps what it held and base.Read is skipped.
				using( var iOCon = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ) )
            	{
					var iOCmd = new SqlCommand( "ID_SCPRead", iOCon );
					iOCmd.CommandType = CommandType.StoredProcedure;

					var iOParam = new SqlParameter( "@SCP_ID", SqlDbType.SmallInt );
					iOParam.SetInt( _scpId );
					iOCmd.Parameters.Add( iOParam );  
            
					iOParam = new SqlParameter( "@Channel_ID", SqlDbType.SmallInt );
					iOParam.SetInt( ChannelId );
					iOCmd.Parameters.Add( iOParam );
            
					iOParam = new SqlParameter( "@SITE_ID", SqlDbType.SmallInt );
					iOParam.SetInt( SiteId );
					iOCmd.Parameters.Add( iOParam );
            
					iOCon.Open();
					using (var iOReader = iOCmd.ExecuteReader())
					{
					    if (iOReader.Read())
					    {
					        // With a link node, the node above the channel is the one whose access
					        // collection lists channels. It is created on demand so that the
					        // redundant channel can be attached to it.
					        if ((_linkNode != null) && (_linkNode.Parent != null))
					        {
					            var scpLinkNode = _linkNode.Parent.Parent.Parent;
					            if (scpLinkNode.AccessCollectionLink == null)
					            {
					                scpLinkNode.AccessCollectionLink = LinkNodeManager.CreateAccessCollection(scpLinkNode);
					            }
					            var channelCollection = (ChannelCollection) scpLinkNode.AccessCollectionLink;


					            // SiteId here is still the value held before this row is applied,
					            // because SITE_ID is read from the row only afterwards.
					            _redundantChannel = new Channel(iOReader["RedundantChannel_ID"].GetShort(), SiteId,
					                true, channelCollection);
					        }

					        ChannelId = iOReader["Channel_ID"].GetInt();
					        SiteId = iOReader["SITE_ID"].GetInt();
					        _scpTypeId = iOReader["SCPType_ID"].GetInt();
					        // String columns are trimmed, so padded stored values come back
					        // without trailing spaces.
					        _timeZoneRegionId = iOReader["TimeZoneRegionId"].ToString().Trim();
					        _pollDelay = iOReader["PollDelay"].GetInt();
					        _physicalAddress = iOReader["PhysicalAddress"].GetInt();
					        _retryCount = iOReader["RetryCount"].GetInt();
					        _commString = iOReader["CommString"].ToString().Trim();
					        _passwordString = iOReader["PswdString"].ToString().Trim();
					        _offlineTime = iOReader["OfflineTime"].GetInt();
					        _altPortNumber = iOReader["AltPortNumber"].GetInt();
					        _altPortEnable = iOReader["AltPortEnable"].GetInt();
					        _altPortCommAccess = iOReader["AltPortCommAccess"].GetInt();
					        _altPortRetryCount = iOReader["AltPortRetryCount"].GetInt();
					        _altPortPollDelay = iOReader["AltPortPollDelay"].GetInt();
					        _altPortCommString = iOReader["AltPortCommString"].ToString().Trim();
					        _downStreamPort = iOReader["MSPPort"].GetInt();
					        _sioDriver = iOReader["SIODriver"].GetInt();
					        _mspReplyTimeOut = iOReader["MSPReplyTimeout"].GetInt();
					        _mspBaudRate = iOReader["MSPBaudRate"].GetInt();
					        _cardDatabaseId = iOReader["CardDatabase_ID"].GetInt();
					        _memoryId = iOReader["Memory_ID"].GetInt();
					        _transactionLimit = iOReader["TransactionLimit"].GetInt();
					        _isDownstreamEnabled = iOReader["IsDownstreamEnabled"].GetBool(false);
					        DownloadRequired = iOReader["DownloadRequired"].GetBool(false);
					        _ipAddressingMode = (AddressingMode) iOReader["AddressingMode"].GetShort();
					        // IsPolling is the only flag here read with true as its GetBool
					        // argument; the other flags pass false.
					        EnablePolling = iOReader["IsPolling"].GetBool(true);
					        this.OverwatchEnabled = iOReader["Overwatch_Enabled"].GetBool(false);
					        this.OverwatchUsername = iOReader["Overwatch_Username"].GetString();
					        this.OverwatchPassword = iOReader["Overwatch_Password"].GetString();
					        this.OverwatchPasswordVector = iOReader["Overwatch_Password_Vector"].GetString();
					        this.OverwatchMqtt = iOReader["Overwatch_MQTT_Port"].GetInt();

					        // Only these nine panel types load DHCP ranges, and Update writes
					        // ranges back for the same set. Other types keep whatever _ipRanges
					        // already held, which is initially an empty list.
					        if (_scpTypeId == 3 ||
					            _scpTypeId == 4 ||
					            _scpTypeId == 5 ||
					             _scpTypeId == 129 ||
					             _scpTypeId == 6 ||
					             _scpTypeId == 7 ||
					             _scpTypeId == 8 ||
					             _scpTypeId == 9 ||
					             _scpTypeId == 10)
					        {
					            using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
					            {
					                // Each stored start and end value is turned into an address
					                // through the IPAddress(long) constructor.
					                IQueryable<IpAddressRange> dhcpRanges = from ranges in ctx.DhcpRanges
					                    where ranges.SCP_ID == _scpId
					                    select new IpAddressRange( new IPAddress( ranges.StartAddress ), new IPAddress( ranges.EndAddress ) );

					                // ToList runs the query while the data context is still open.
					                _ipRanges = dhcpRanges.ToList();
					            }
					        }

					        // base.Read runs only when a panel row was found.
					        base.Read();
					    }
					}
            	}
			}
			catch( ReadDataException rdException )
			{
				if( AppContext.One.ExHandler.Handle( rdException ) )
				{
					throw;
				}
			}
			catch( Exception exception )
			{
                exception.WriteToTrace();
                var readException = new ReadDataException( exception, Constant.ExceptionFailAccessBoRead, GetType().Name );
				if( AppContext.One.ExHandler.Handle( readException ) )
				{
					throw readException;
				}
			}
        }

        /// <summary>
        /// Update record in database.
        /// </summary>
        public override void Update()
        {
			// Writes the row through ID_SCPUpdate, then, in order: the redundant channel record,
			// the DHCP ranges, holiday links, the onboard SIO for the panel type, and finally
			// base.Update. The connection opened for the row update stays open for the holiday
			// calls, which need an open connection.
			try
			{
				using( var iOCon = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ) )
				{
				SqlCommand iOCmd = new SqlCommand( "ID_SCPUpdate", iOCon );
            
				iOCmd.CommandType = CommandType.StoredProcedure;
            
				var iOParm = new SqlParameter( "@SCP_ID", SqlDbType.SmallInt );
				iOParm.SetInt( _scpId );
				iOCmd.Parameters.Add( iOParm );

				iOParm = new SqlParameter( "@Channel_ID", SqlDbType.SmallInt );
				iOParm.SetInt( ChannelId );
				iOCmd.Parameters.Add( iOParm );

				iOParm = new SqlParameter( "@SITE_ID", SqlDbType.SmallInt );
				iOParm.SetInt( SiteId );
				iOCmd.Parameters.Add( iOParm );

				iOParm = new SqlParameter( "@SCPType_ID", SqlDbType.SmallInt );
				iOParm.SetInt( _scpTypeId );
				iOCmd.Parameters.Add( iOParm );

			    iOParm = new SqlParameter("@TimeZoneRegionId", SqlDbType.NVarChar, 48);
			    iOParm.SetString(_timeZoneRegionId);
			    iOCmd.Parameters.Add(iOParm);

				iOParm = new SqlParameter( "@PollDelay", SqlDbType.Int );
				iOParm.SetInt( _pollDelay );
				iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@PhysicalAddress", SqlDbType.SmallInt );
				iOParm.SetInt( _physicalAddress );
				iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@RetryCount", SqlDbType.SmallInt );
				iOParm.SetInt( _retryCount );
				iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@CommString", SqlDbType.NVarChar, 32 );
				iOParm.SetString( _commString );
				iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@PswdString", SqlDbType.NVarChar, 16 );
				iOParm.SetString( _passwordString );
				iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@OfflineTime", SqlDbType.Int );
				iOParm.SetInt( _offlineTime );
				iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@AltPortNumber", SqlDbType.SmallInt );
				iOParm.SetInt( _altPortNumber );
				iOCmd.Parameters.Add( iOParm );            

                iOParm = new SqlParameter( "@AltPortEnable", SqlDbType.SmallInt );
                iOParm.SetInt( _altPortEnable );
                iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@AltPortCommAccess", SqlDbType.SmallInt );
				iOParm.SetInt( _altPortCommAccess );
				iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@AltPortRetryCount", SqlDbType.SmallInt );
				iOParm.SetInt( _altPortRetryCount );
				iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@AltPortPollDelay", SqlDbType.Int );
				iOParm.SetInt( _altPortPollDelay );
				iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@AltPortCommString", SqlDbType.NVarChar, 32 );
				iOParm.SetString( _altPortCommString );
				iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@MSPPort", SqlDbType.SmallInt );
				iOParm.SetInt( _downStreamPort );
				iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@SIODriver", SqlDbType.SmallInt );
				iOParm.SetInt( _sioDriver );
				iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@MSPReplyTimeOut", SqlDbType.SmallInt );
				iOParm.SetInt( _mspReplyTimeOut );
				iOCmd.Parameters.Add( iOParm );

				iOParm = new SqlParameter( "@MSPBaudRate", SqlDbType.Int );
				iOParm.SetInt( _mspBaudRate );
				iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@CardDatabase_ID", SqlDbType.SmallInt );
				iOParm.SetInt( _cardDatabaseId );
				iOCmd.Parameters.Add( iOParm );

				iOParm = new SqlParameter( "@Memory_ID", SqlDbType.SmallInt );
				iOParm.SetInt( _memoryId );
				iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@TransactionLimit", SqlDbType.Int );
				iOParm.SetInt( _transactionLimit );
				iOCmd.Parameters.Add( iOParm );
            
				iOParm = new SqlParameter( "@RedundantChannel_ID", SqlDbType.SmallInt );
				// With a redundant channel present but the alternate port turned off, the row
				// stores -1 and the channel record is deleted after the update. For example,
				// channel 7 with AltPortEnable 0 sends -1, and with AltPortEnable 1 it sends 7.
				// With no channel, the -1 the object already holds is sent.
				if( _redundantChannel.ChannelId != - 1 && _altPortEnable == 0 )
				{
					iOParm.SetShort( -1 );
				}
				else
				{
					iOParm.SetShort( Convert.ToInt16( _redundantChannel.ChannelId ) );
				}
				
				iOCmd.Parameters.Add( iOParm );

			    iOParm = new SqlParameter("@IsDownstreamEnabled", SqlDbType.Bit);
			    iOParm.SetBool( _isDownstreamEnabled );
			    iOCmd.Parameters.Add( iOParm );

			    iOParm = new SqlParameter("@DownloadRequired", SqlDbType.Bit);
			    iOParm.SetBool( DownloadRequired );
			    iOCmd.Parameters.Add( iOParm );

				iOParm = new SqlParameter("AddressingMode", SqlDbType.SmallInt );
				iOParm.SetShort( (short)_ipAddressingMode );
				iOCmd.Parameters.Add( iOParm );

			    iOParm = new SqlParameter("IsPolling", SqlDbType.Bit );
				iOParm.SetBool( EnablePolling );
				iOCmd.Parameters.Add( iOParm );

			    iOParm = new SqlParameter("Overwatch_Enabled", SqlDbType.Bit);
			    iOParm.SetBool(this.OverwatchEnabled);
			    iOCmd.Parameters.Add(iOParm);

			    iOParm = new SqlParameter("Overwatch_Username", SqlDbType.NVarChar, 32);
			    iOParm.SetString(this.OverwatchUsername);
			    iOCmd.Parameters.Add(iOParm);

			    iOParm = new SqlParameter("Overwatch_Password", SqlDbType.NVarChar, 512);
			    iOParm.SetString(this.OverwatchPassword);
			    iOCmd.Parameters.Add(iOParm);

			    iOParm = new SqlParameter("Overwatch_Password_Vector", SqlDbType.NVarChar, 32);
			    iOParm.SetString(this.OverwatchPasswordVector);
			    iOCmd.Parameters.Add(iOParm);

			    iOParm = new SqlParameter("Overwatch_MQTT_Port", SqlDbType.Int);
			    iOParm.SetInt(this.OverwatchMqtt);
			    iOCmd.Parameters.Add(iOParm);
            
				iOCon.Open();
				iOCmd.ExecuteNonQuery();

				// Follows the same choice as the parameter above: delete when the alternate port
				// is off, otherwise update an existing redundant channel. With id -1, nothing
				// happens.
				if( _redundantChannel.ChannelId != - 1 && _altPortEnable == 0 )
				{
					_redundantChannel.Delete();
				}
				else if( _redundantChannel.ChannelId != - 1 )
                {
                    _redundantChannel.Update();                    
                }

				// The panel's DHCP ranges are replaced wholesale, because all stored rows for this
				// id are deleted first. A type outside the list below therefore ends up with no
				// ranges, and a type inside it gets exactly the current _ipRanges.
				using( var ctx = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
				{
					ctx.DhcpRanges.DeleteAllOnSubmit( from ranges in ctx.DhcpRanges
					                                          where ranges.SCP_ID == _scpId
					                                          select ranges );
					ctx.SubmitChanges();

					if( _scpTypeId == 3 ||
					    _scpTypeId == 8 ||
					    _scpTypeId == 4 ||
					    _scpTypeId == 7 ||
					    _scpTypeId == 5 ||
					    _scpTypeId == 9 ||
					     _scpTypeId == 10 ||
					     _scpTypeId == 129 ||
					     _scpTypeId == 6 )
					{
					    // The panel id is narrowed to short for the SCP_ID column. Start and end
					    // addresses are stored as longs through ToLong.
					    List<DhcpRange> dhcpRanges = new List<DhcpRange>();
					    foreach( IpAddressRange range in _ipRanges )
					    {
					        var dhcpRange = new DhcpRange
					        {
					            SCP_ID = (short) _scpId,
					            StartAddress = range.StartAddress.ToLong(),
					            EndAddress =
					                range.EndAddress.ToLong()
					        };

					        dhcpRanges.Add( dhcpRange );				                   
					    }

                        // InsertAllOnSubmit only queues the new rows; the SubmitChanges call that
                        // follows writes them.
                        ctx.DhcpRanges.InsertAllOnSubmit(dhcpRanges);

						ctx.SubmitChanges();
					}
				}

                // Unassignments run before assignments on the still-open connection, so an id in
                // both lists ends up assigned. A null list skips its step.
                if( _unassignHolidays != null )
                {
                    foreach( var holidayId in _unassignHolidays )
                    {
                        UnassignHolidayFromPanel( iOCon, holidayId );
                    }
                }

                if( _assignHolidays != null )
                {
                    foreach( var holidayId in _assignHolidays )
                    {
                        AssignHolidayToPanel( iOCon, holidayId );
                    }
                }

                // Each panel-type branch adds its onboard SIO only when DoesOnboardSioExist finds
                // none of that SIO type for this panel, so repeated updates do not add a second
                // one. Types 3 and 8 get an ACR8 board with 8 inputs, 4 outputs and 2 readers on
                // port 3.
                if( SCPType == 3 || SCPType == 8 )
                {
					if( !DoesOnboardSioExist( SCP_ID, SIOType.ACR8 ) )
					{
						// AddChild goes through the collection found under this panel's link node,
						// and the result is cast to SIO. sio.Update at the end of the branch
						// persists it.
						var sio = (SIO)SCPSios.AddChild();
						sio.Name = ResUI.EPOnboardSIOName;
						sio.Description = ResUI.EPOnboardSIODescription;

						sio.SIOType_ID = (int)SIOType.ACR8;
						sio.NumOfInputs = 8;
						sio.NumOfOutputs = 4;
						sio.NumOfReaders = 2;
						sio.Port = 3;
						sio.ChannelIn = 0;
						sio.ChannelOut = 0;
						sio.PhysicalAddress = 0;
						// Doors are generated by default. Under the license modes checked below,
						// they are turned off once the system's total reader count has reached
						// that mode's maximum; a count equal to the maximum already disables them.
						sio.GenDoors = true;

						if( AppContext.One.IsPremiSysIDAccess || AppContext.One.IsPremiSysIDAccessNoBadging )
						{
							var acrCount = Lookup.GetTotalAcrCount();
							if( acrCount >= IDGlobals.ID_MAX_NUM_ACR )
							{
								sio.GenDoors = false;
							}
						}
						else if( AppContext.One.IsPremiSysIDAccessEntree )
						{
							var acrCount = Lookup.GetTotalAcrCount();
							if( acrCount >= GlobalConstants.AccessControlReaderMaxCountIDAccessEntree )
							{
								sio.GenDoors = false;
							}
						}

						sio.Update();
					}
				}
                else if( SCPType == 5 || SCPType == 9 )
				{
					// Types 5 and 9 get an ACR8_V3 board with 2 inputs, 2 outputs and 2 readers on
					// port 3, subject to the same door limit check.
					if( !DoesOnboardSioExist( SCP_ID, SIOType.ACR8_V3 ) )
					{
						var sio = (SIO)SCPSios.AddChild();
						sio.Name = ResUI.EPOnboardSIOName;
						sio.Description = ResUI.EPOnboardSIODescription;

						sio.SIOType_ID = (int)SIOType.ACR8_V3;
						sio.NumOfInputs = 2;
						sio.NumOfOutputs = 2;
						sio.NumOfReaders = 2;
						sio.Port = 3;
						sio.ChannelIn = 0;
						sio.ChannelOut = 0;
						sio.PhysicalAddress = 0;
						sio.GenDoors = true;

						if( AppContext.One.IsPremiSysIDAccess || AppContext.One.IsPremiSysIDAccessNoBadging )
						{
							var acrCount = Lookup.GetTotalAcrCount();
							if( acrCount >= IDGlobals.ID_MAX_NUM_ACR )
							{
								sio.GenDoors = false;
							}
						}
						else if( AppContext.One.IsPremiSysIDAccessEntree )
						{
							var acrCount = Lookup.GetTotalAcrCount();
							if( acrCount >= GlobalConstants.AccessControlReaderMaxCountIDAccessEntree )
							{
								sio.GenDoors = false;
							}
						}

						sio.Update();
					}
				}
                else if ( SCPType == 128 )
                {
                	// Type 128 gets a Desfire16R1 board with 16 readers and no inputs or outputs
                	// on port 0. Its doors are never generated, so no reader count check is made.
                	if( !DoesOnboardSioExist( SCP_ID, SIOType.Desfire16R1 ) )
                	{
                		var sio = (SIO) SCPSios.AddChild();

                		sio.Name = ResUI.EPOnboardSIOName;
                		sio.Description = ResUI.EPOnboardSIODescription;

                		sio.SIOType_ID = (int) SIOType.Desfire16R1;
                		sio.NumOfInputs = 0;
                		sio.NumOfOutputs = 0;
                		sio.NumOfReaders = 16;
                		sio.Port = 0;
                		sio.ChannelIn = 0;
                		sio.ChannelOut = 0;
                		sio.PhysicalAddress = 0;
                		sio.GenDoors = false;

                		sio.Update();
                	}
                }
                else if ( SCPType == 129 )
                {
                	// Type 129 gets a MaximumGateway board with 9 inputs, 2 outputs and 2 readers
                	// on port 3 and no generated doors. The rack flags and the panel name are
                	// handed to the SIO before it is saved.
                	if( !DoesOnboardSioExist( SCP_ID, SIOType.MaximumGateway) )
                	{
                		var sio = (SIO) SCPSios.AddChild();

                		sio.Name = ResUI.EPOnboardSIOName;
                		sio.Description = ResUI.EPOnboardSIODescription;

                		sio.SIOType_ID = (int) SIOType.MaximumGateway;
                		sio.NumOfInputs = 9;
                		sio.NumOfOutputs = 2;
                		sio.NumOfReaders = 2;
                		sio.Port = 3;
                		sio.ChannelIn = 0;
                		sio.ChannelOut = 0;
                		sio.PhysicalAddress = 0;
                		sio.GenDoors = false;
						sio.GenerateFullRack = this.GenerateFullRack;
						sio.GenerateHalfRack = this.GenerateHalfRack;
				        sio.ScpName = Name;

                		sio.Update();
                	}
                }
                else if (SCPType == 10 || SCPType == 11)
                {
                    // Types 10 and 11 get an ACR8_V4 board with the same counts and door limit
                    // check as the ACR8 branch. Type 11 is not among the DHCP types above, so its
                    // stored ranges are removed on every update.
                    if (!DoesOnboardSioExist(SCP_ID, SIOType.ACR8_V4))
                    {
                        var sio = (SIO)SCPSios.AddChild(); 

                        sio.Name = ResUI.EPOnboardSIOName;
                        sio.Description = ResUI.EPOnboardSIODescription;

                        sio.SIOType_ID = (int)SIOType.ACR8_V4;
                        sio.NumOfInputs = 8;
                        sio.NumOfOutputs = 4;
                        sio.NumOfReaders = 2;
                        sio.Port = 3;
                        sio.ChannelIn = 0;
                        sio.ChannelOut = 0;
                        sio.PhysicalAddress = 0;
                        sio.GenDoors = true;

                        if (AppContext.One.IsPremiSysIDAccess || AppContext.One.IsPremiSysIDAccessNoBadging)
                        {
                            var acrCount = Lookup.GetTotalAcrCount();
                            if (acrCount >= IDGlobals.ID_MAX_NUM_ACR)
                            {
                                sio.GenDoors = false;
                            }
                        }
                        else if (AppContext.One.IsPremiSysIDAccessEntree)
                        {
                            var acrCount = Lookup.GetTotalAcrCount();
                            if (acrCount >= GlobalConstants.AccessControlReaderMaxCountIDAccessEntree)
                            {
                                sio.GenDoors = false;
                            }
                        }

                        sio.Update();
                    }
                }
				}
                // base.Update runs after the connection has been closed, and only if every step
                // above completed.
                base.Update();
			}
			catch( UpdateDataException udEception )
			{
				if( AppContext.One.ExHandler.Handle( udEception ) )
				{
					throw;
				}
			}
			catch( Exception exception )
			{
                // This path writes the exception source and message to the trace directly, then
                // wraps the failure as an UpdateDataException for the handler.
                Trace.WriteLine( Constant.LabelSource + exception.Source + ", " + Constant.LabelDescription + exception.Message );
				var iOException = new UpdateDataException( exception, Constant.ExceptionFailAccessBoUpdate, GetType().Name );
				if( AppContext.One.ExHandler.Handle( iOException ) )
				{
					throw iOException;
				}
			}
        }

        /// <summary>
        /// Counts SIO rows of the given type attached to the panel; any count above zero means the
        /// onboard board already exists.
        /// </summary>
        private static bool DoesOnboardSioExist( int nScpID, SIOType sioType )
        {
            bool fExists = false;
            using( var ctx = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
            {
                var count = ( from sio in ctx.SIOs
                              where sio.SIOType_ID == (short) sioType && sio.SCP_ID == nScpID
                              select sio ).Count();

                if( count > 0 )
                {
                    fExists = true;
                }
            }

            return fExists;
        }

        public override bool UserHasComponentPermission( AccessPermissionType permissionType )
        {
            // Starting from true and AND-ing a single check makes the result equal to that check's
            // answer.
            bool hasPermission = true;

            // Do not use Node_ID because access control readers nodes have been deleted already.
            // _linkNode.Node.Node_ID is the original Node_ID from when access control reader was constructed.
            hasPermission &= SecurityPermissionHelper.UserHasComponentPermissionForController( this._nodeId, permissionType );

            return hasPermission;
        }

        /// <summary>
        /// Reads from the database, so ranges edited in IpRanges but not yet saved by Update are
        /// not included.
        /// </summary>
        public List<IpAddressRange> DhcpRanges()
        {
            return DhcpRanges( SCP_ID );
        }

        /// <summary>
        /// Does nothing when ChildrenInit never ran for this object, because _sioCollection is then
        /// null.
        /// </summary>
        public void RecalculateSIOMaxIndex()
        {
            if( _sioCollection != null )
            {
                _sioCollection.RecalculateMaxIndex((ScpType) SCPType );
            }
        }

        /// <summary>
        /// Perform custom tasks for a SCP before deletion.
        /// </summary>
        /// <returns></returns>
        public override DeleteDialogResult DeleteDialog()
        {
            // The confirmation form is shown only when it lists related items; with none, the base
            // dialog decides. Delete runs only on an OK result, and when the handler absorbs an
            // exception the default result is returned.
            DeleteDialogResult result = new DeleteDialogResult( );
            try
            {
                using( var dlg = new OtherDialogs.ComponentSingleDeletionForm( this ) )
                {
                    if( dlg.RelatedItemsView.Rows.Count > 0 )
                    {
                        dlg.ShowDialog();
                        result = dlg.DeleteDialogResult;

                        if( result.Result == DialogResult.OK )
                        {
                            Delete();
                        }
                    }
                    else
                    {
                        result = base.DeleteDialog();
                    }
                }
            }
            catch( IDDataException iddEception )
            {
                if( AppContext.One.ExHandler.Handle( iddEception ) )
                {
                    throw;
                }
            }
            catch( Exception exception )
            {
                DeleteDataException ddException = new DeleteDataException( "Failed to delete the database records.", exception );
                if( AppContext.One.ExHandler.Handle( ddException ) )
                {
                    throw ddException;
                }
            }

            return result;
        }

        public override void Delete()
        {
			try
			{
                // The panel is detached from the computer that serves it before its rows are
                // removed. That computer's address comes from GetPanelServiceComputer.
                string ipAddress;
                var panelAccess = new AccessSystemInterface();
                panelAccess.GetPanelServiceComputer( SCP_ID, out ipAddress );
            
                panelAccess.DetachPanelIfAttached(
                    (short)ChannelId, 
                    (short)SCP_ID,
                    ipAddress);

				// The panel row, the redundant channel record and the holiday links are removed in
				// that order. DeletePanelHolidays reuses this open connection.
				using( var iOCon = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ) )
				{
					SqlCommand iOCmd = new SqlCommand( "ID_SCPDelete", iOCon );
            
					iOCmd.CommandType = CommandType.StoredProcedure;
            
					var iOParm = new SqlParameter( "@SCP_ID", SqlDbType.SmallInt );
					iOParm.SetInt( _scpId );
					iOCmd.Parameters.Add( iOParm );
            
					iOCon.Open();
					iOCmd.ExecuteNonQuery();

					if( _redundantChannel.ChannelId != - 1 )
					{
						_redundantChannel.Delete();
					}

					DeletePanelHolidays( iOCon );
				}

				// After the base data is deleted, the panel's entries in the two cached settings
				// tables are dropped, keyed by its id.
				base.Delete();

				State.RemoveItemFromHashtableKey( "AlarmAckPanelSettings", _scpId );

				State.RemoveItemFromHashtableKey( "PanelSettings", _scpId );

				// Child collections are found through the link node, so an object built without
				// one leaves them untouched.
				if( _linkNode != null )
				{
				    DeleteLinkNodeCollection<SIOCollection>(_linkNode);

	                DeleteLinkNodeCollection<MonitorPointCollection>(_linkNode);

	                DeleteLinkNodeCollection<ControlPointCollection>(_linkNode);

	                DeleteLinkNodeCollection<DoorCollection>(_linkNode);

	                DeleteLinkNodeCollection<ElevatorCollection>(_linkNode);

	                DeleteLinkNodeCollection<RalvariaReaderCollection>(_linkNode);
				}
			}
			catch( DeleteDataException ddException )
			{
				if( AppContext.One.ExHandler.Handle( ddException ) )
				{
					throw;
				}
			}
			catch( Exception exception )
			{
                exception.WriteToTrace();
				var dException = new DeleteDataException( exception, Constant.ExceptionFailAccessBoDelete, GetType().Name );
				if( AppContext.One.ExHandler.Handle( dException ) )
				{
					throw dException;
				}
			}
		}

        /// <summary>
        /// Looks up the collection of type T among the link node's children and deletes it; when
        /// there is none, nothing happens.
        /// </summary>
        private void DeleteLinkNodeCollection<T>(LinkNode linkNode) where T : AccessBOCollection
        {
            T linkNodeCollection = LinkNodeManager.GetCollectionFromChildren<T>(_linkNode);
            if (linkNodeCollection != null)
            {
                linkNodeCollection.Delete();
            }
        }

        /// <summary>
        /// Makes sure the parent SCPCollection exists on the parent link node, then reports true
        /// unless that collection is marked deleted. In that case, the parent's own answer is
        /// returned.
        /// </summary>
        public override bool IsRefreshNeededForAddChild()
        {
            bool fRefreshNeeded = false;

			if( _linkNode.Parent.AccessCollectionLink == null )
			{
				_linkNode.Parent.AccessCollectionLink = LinkNodeManager.CreateAccessCollection( _linkNode.Parent );
			}
			var parent = (SCPCollection)_linkNode.Parent.AccessCollectionLink;

            if( parent.DataChanged != DataChangedFlag.IsDeleted )
            {
                fRefreshNeeded = true;
            }
            else
            {
                fRefreshNeeded = parent.IsRefreshNeededForAddChild();
            }

            return fRefreshNeeded;
        }

        /// <summary>
        /// Runs ID_SCPHolidayDelete for one holiday on a connection the caller has already opened;
        /// Update supplies that connection.
        /// </summary>
        private void UnassignHolidayFromPanel( SqlConnection connection, int holidayId )
        {
            SqlCommand cmd = new SqlCommand( "ID_SCPHolidayDelete", connection );

            cmd.CommandType = CommandType.StoredProcedure;

            SqlParameter param = new SqlParameter( "@SCP_ID", SqlDbType.SmallInt );
            param.SetInt( SCP_ID );
            cmd.Parameters.Add( param );

            param = new SqlParameter( "@DB_ID", SqlDbType.SmallInt );
            param.SetInt( holidayId );
            cmd.Parameters.Add( param );

            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Counterpart of UnassignHolidayFromPanel using ID_SCPHolidayInsert; it also needs a
        /// connection that is already open.
        /// </summary>
        private void AssignHolidayToPanel( SqlConnection connection, int holidayId )
        {
            SqlCommand cmd = new SqlCommand( "ID_SCPHolidayInsert", connection );

            cmd.CommandType = CommandType.StoredProcedure;

            SqlParameter param = new SqlParameter( "@SCP_ID", SqlDbType.SmallInt );
            param.SetInt( SCP_ID );
            cmd.Parameters.Add( param );

            param = new SqlParameter( "@DB_ID", SqlDbType.SmallInt );
            param.SetInt( holidayId );
            cmd.Parameters.Add( param );

            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Calls the same procedure as UnassignHolidayFromPanel, but with DBNull for DB_ID instead
        /// of a holiday id. Delete runs it on its open connection after removing the panel row.
        /// </summary>
        private void DeletePanelHolidays( SqlConnection connection )
        {
            using( SqlCommand cmd = new SqlCommand( "ID_SCPHolidayDelete", connection ) )
            {
                cmd.CommandType = CommandType.StoredProcedure;

                SqlParameter param = new SqlParameter( "@SCP_ID", SqlDbType.SmallInt );
                param.SetInt( SCP_ID );
                cmd.Parameters.Add( param );

                param = new SqlParameter( "@DB_ID", SqlDbType.SmallInt ) { IsNullable = true, Value = DBNull.Value };
                cmd.Parameters.Add( param );

                cmd.ExecuteNonQuery();
            }
        }

        #endregion

        #region UI Dialogs
		
        /// <summary>
        /// One-shot flag. Create sets it to false, and the next call below passes false to
        /// SCPProperties and then restores true, so only the first dialog after a create opens
        /// outside edit mode.
        /// </summary>
        private bool isEditMode = true;
        public override PropertiesBase GetPropertiesDialog()
		{
		    var dialog = new SCPProperties( this, isEditMode );
		    isEditMode = true;
            return dialog;
		}

        public override ActionsBase GetActionsDialog( IMainFormAccessMethods methods )
		{
			return new SCPActions( this, methods );
		}
		
        #endregion

        #region Actions

		/// <summary>
		/// Creates the shared client at most once, using double-checked locking on the volatile
		/// field. On every access, it connects the client whenever IsConnectRequired reports that a
		/// connection is needed.
		/// </summary>
		[Localizable(false)]
		private static AccessEventClient EventClient
		{
			get
			{
				if (_clientAccessEventService == null)
				{
					lock (_methodLock)
					{
						if (_clientAccessEventService == null)
						{
							_clientAccessEventService = new AccessEventClient();
						}
					}
				}
				if( _clientAccessEventService.IsConnectRequired )
				{
					Trace.WriteLine( "Connecting this service to the event service @ location:" +
										_clientAccessEventService.Url.ToServicesServerUrlString() );
					_clientAccessEventService.Connect( false );
				}
				return _clientAccessEventService;
			}
		}

        /// <summary>
        /// Runs a non-forced initialize on each panel and collects those whose hardware
        /// configuration changed. A panel that throws goes to the offline list, the error is logged
        /// and the loop continues. For example, with three panels where the second throws and the
        /// third reports a change, the result is true, the reset list holds the third panel and the
        /// offline list the second.
        /// </summary>
        [Localizable(false)]
        public static bool IsResetRequired(List<Premisys.SCP> scpList, out List<Premisys.SCP> resetRequiredScpList, out List<Premisys.SCP> offLineScpList )
        {
            resetRequiredScpList = new List<Premisys.SCP>();
            offLineScpList = new List<Premisys.SCP>();

            bool resetRequired = false;

            var panelAccess = new AccessSystemInterface();
            foreach( var scp in scpList )
            {
                try
                {
                    bool hardwareConfigChanged;
                    
					panelAccess.InitializePanel( (int)scp.SCP_ID, false, out hardwareConfigChanged );
                    if( hardwareConfigChanged )
                    {
                        resetRequired = true;
                        resetRequiredScpList.Add( scp );
                    }
                }
                catch( Exception exception )
                {
                    offLineScpList.Add(scp);
                    AppContext.One.Logger.Log( string.Format("Caught exception when checking if a reset is required when downloading panel {0} see Exception below:", scp.SCP_ID));
                    AppContext.One.Logger.Log(exception.Message);
                }
            }

            return resetRequired;
        }

        /// <summary>
        /// Initializes the panel without forcing first. If the hardware configuration changed and
        /// force was not requested, the user is asked whether to reset. Yes sets both download
        /// flags and repeats the initialize with force, and that second outcome is the one logged.
        /// No, or a forced call, leaves both flags false.
        /// </summary>
        [Localizable(false)]
		private static void InitializePanel(Premisys.SCP scp, out bool downloadHardware, out bool downloadCards, DownloadLog log, bool forceInitialize)
        {
            var panelAccess = new AccessSystemInterface();
            downloadCards = false;
		    downloadHardware = false;
			log.AddHeader(scp.Node.Name + " " + ResConstants.InitializePanel);
			log.AddSubHeader(ResConstants.HeaderPanelConfiguration);

            bool hardwareConfigChanged;
            MercuryCmdManager initializePanelOutcome = panelAccess.InitializePanel( (int) scp.SCP_ID, forceInitialize, out hardwareConfigChanged );            
            if( hardwareConfigChanged && !forceInitialize )
            {
                DialogResult dResult = MessageBox.Show(
                    string.Format( "{0}{1}{2}{1}{1}{3}", ResConstants.WarningPanelConfigurationChanged, Environment.NewLine,
                                   ResConstants.PanelWillDownloadInfo, ResConstants.QuestionResetPanel ),
					ResConstants.HeaderResetPanel,
					MessageBoxButtons.YesNo);

                if( dResult == DialogResult.Yes )
                {
                	downloadHardware = true;
					downloadCards = true;
                
                    initializePanelOutcome = panelAccess.InitializePanel( (int) scp.SCP_ID, true, out hardwareConfigChanged );
                }
            }


            WriteLog( initializePanelOutcome, log );
        }


        /// <summary>
        /// Delegates the count to AccessSystemInterface.GetPanelsItemsCount for the given panel
        /// ids.
        /// </summary>
        public static int GetDownloadPointsCount( List<short> panels, bool isCardDownload )
        {
            var panelAccess = new AccessSystemInterface();
            return panelAccess.GetPanelsItemsCount( panels, isCardDownload );
        }

        /// <summary>
        /// Skips an offline panel without writing any log header. Otherwise, the download steps run
        /// in the fixed order below, each result logged under its own subheading. At the end, the
        /// panel is loaded as an SCP object and saved with DownloadRequired cleared.
        /// </summary>
        private static void DownloadHardware( Premisys.SCP scp, DownloadLog log )
        {
            var panelAccess = new AccessSystemInterface();

            if (!panelAccess.IsPanelOnline((int)scp.SCP_ID))
            {
                return;
            }
            log.AddHeader( scp.Node.Name + ResUI._Hardware_Download );

            log.AddSubHeader( ResUI.SIO_Configuration );
            WriteLog( panelAccess.DownloadSIO( (int) scp.SCP_ID ), log );

			// Type 10 panels with the Overwatch flag set also receive the web services login
			// configuration, logged under the SIO configuration subheading.
			if( scp.SCPType_ID == 10 && scp.Overwatch_Enabled )
			{
				log.AddSubHeader(ResUI.SIO_Configuration);
				WriteLog(panelAccess.DownloadWebServicesLoginConfig((int)scp.SCP_ID), log);
			}
 
            log.AddSubHeader( ResUI.Input_Configuration );
            WriteLog( panelAccess.DownloadSIOInputs( (int)scp.SCP_ID ), log );

            log.AddSubHeader( ResUI.Output_Configuration );
            WriteLog( panelAccess.DownloadSIOOutputs( (int) scp.SCP_ID ), log );

            log.AddSubHeader( ResUI.Reader_Configuration );
            WriteLog( panelAccess.DownloadSIOReaders( (int) scp.SCP_ID ), log );

            log.AddSubHeader( ResUI.Card_Formats_Configuration );
            WriteLog( panelAccess.DownloadCardFormats( (int) scp.SCP_ID ), log );

            log.AddSubHeader( ResUI.Monitor_Point_Configuration );
            WriteLog( panelAccess.DownloadMonitorPoints( (int) scp.SCP_ID ), log );

            log.AddSubHeader( ResUI.Control_Point_Configuration );
            WriteLog( panelAccess.DownloadControlPoints( (int) scp.SCP_ID ), log );

            log.AddSubHeader( ResUI.Access_Control_Reader_Configuration );
            WriteLog( panelAccess.DownloadACRPoints( (int) scp.SCP_ID ), log );

            log.AddSubHeader( ResUI.Access_Area_Configuration );
            WriteLog( panelAccess.DownloadAccessAreas( (int) scp.SCP_ID ), log );

            log.AddSubHeader( ResUI.Access_Level_Configuration );
            WriteLog( panelAccess.DownloadAccessLevels( (int) scp.SCP_ID ), log );

            log.AddSubHeader( ResUI.Access_Level_Block_Configuration );
            WriteLog( panelAccess.DownloadALVLBlockSpec( (int) scp.SCP_ID ), log );

            log.AddSubHeader( ResUI.Holiday_Configuration );
            WriteLog( panelAccess.DownloadHolidays( (int) scp.SCP_ID ), log );

            log.AddSubHeader( ResUI.Timezone_Configuration );
            WriteLog( panelAccess.DownloadTimezones( (int) scp.SCP_ID, -1 ), log );

            log.AddSubHeader( ResUI.Monitor_point_Group_Configuration );
            WriteLog( panelAccess.DownloadMPG( (int) scp.SCP_ID ), log );

            log.AddSubHeader( ResUI.Trigger_Configuration );
            WriteLog( panelAccess.DownloadTriggers( (int) scp.SCP_ID ), log );

            log.AddSubHeader( ResUI.Procedure_Configuration );
            WriteLog( panelAccess.DownloadProcedures( (int)scp.SCP_ID ), log );

            log.AddSubHeader(ResUI.Elevator_Access_Level_Block_Configuration);
            WriteLog(panelAccess.DownloadElevatorAccessLevelConfig((int)scp.SCP_ID, -1), log);

            // Update here runs its full path, including the DHCP range rewrite and the onboard SIO
            // check, not only the DownloadRequired flag.
            var obj = new SCP( (int) scp.Id );
            obj.Read();
            obj.DownloadRequired = false;
            obj.Update();
        }

        private static void DownloadCards( Premisys.SCP scp, DownloadLog log )
        {
            // Delete any existing records in the message queue for this SCP Id
            // We only care about current card status and clearing these flags.
            MercuryCommandQueue.Delete( scp.SCP_ID );
            // The queue is cleared and the update event is sent before the online check, so both
            // happen even when the panel is offline and no cards are downloaded.
            var queuedCommandUpdateEvent = new QueuedCommandUpdateEvent( scp.SCP_ID );
            EventClient.NotifyQueuedCommandUpdateEvent( queuedCommandUpdateEvent.CompressPluginClientEvent() );

            var panelAccess = new AccessSystemInterface();
            if( !panelAccess.IsPanelOnline( (int)scp.SCP_ID ) )
            {
                return;
            }

            log.AddHeader(scp.Node.Name + ResUI._Download_Cards);
            log.AddSubHeader(ResUI.Card_Record_Configuration);
            // The card download receives the log directly instead of going through WriteLog.
            panelAccess.DownloadCards( (int) scp.SCP_ID, log );

			// After the cards are sent, the panel's check-in lockouts are updated through a
			// service client that is disposed when the block ends.
			using(CornwallServiceClient cornwallClient = ServiceClientHelper.GetCornwallServiceClient()  ) 
			{
				cornwallClient.UpdateCheckInLockOuts(scp.SCP_ID);
			}
        }

        /// <summary>
        /// Sends the polling switch only to an online panel; an offline panel is left as it is.
        /// </summary>
        private static void SetPollingState( Premisys.SCP scp, bool enabled )
        {
            var panelAccess = new AccessSystemInterface();
            if( panelAccess.IsPanelOnline( (int)scp.SCP_ID ) )
            {
                panelAccess.TransactionPollingControl((int)scp.SCP_ID, enabled );
            }
        }


        /// <summary>
        /// Filters by the most specific id given: panel id first, then channel (matching either the
        /// main or the redundant channel), then site, and all panels when all three are -1. For
        /// example, site 2 with panel 7 returns only panel 7. Results are copied into a collection
        /// before the context is disposed, because the query is deferred until enumerated.
        /// </summary>
        private static IEnumerable<Premisys.SCP> EnumerateControllers( int siteId, int channelId, int scpId )
        {
            IEnumerable<Premisys.SCP> existingRecords = null;
			var scpList = new Collection<Premisys.SCP>();

            using( var ctx = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
            {
                if( scpId != - 1 )
                {
                    existingRecords = from scp in ctx.SCPs
                                      where scp.SCP_ID == scpId
                                      select scp;
                }
                else if( channelId != - 1 )
                {
                    existingRecords = from scp in ctx.SCPs
                                      where scp.Channel_ID == channelId ||
                                            scp.RedundantChannel_ID == channelId
                                      select scp;
                }
                else if( siteId != - 1 )
                {
                    existingRecords = from scp in ctx.SCPs
                                      where scp.SITE_ID == siteId
                                      select scp;

                }

                if( existingRecords == null )
                {
                    existingRecords = from scp in ctx.SCPs
                                      select scp;

                }
                foreach (var result in existingRecords)
                {
					scpList.Add(result);
                }
            }
        	return scpList;
        }

        /// <summary>
        /// Same as the full overload with force set to false, so a changed configuration prompts
        /// the user.
        /// </summary>
        public static void DownloadPanel( int siteId, int channelId, int scpId, bool initialize, bool downloadHardware, bool downloadCards, DownloadLog log )
        {
            DownloadPanel(siteId, channelId, scpId, initialize, downloadHardware, downloadCards, log, false);
        }

        /// <summary>
        /// Runs the download sequence for each panel the user may read: polling off, optional
        /// initialize, hardware, cards, polling on. The initialize step can request hardware and
        /// cards on its own. A thrown exception stops the loop, is shown in a message box and is
        /// passed to the handler, and the cursor is reset in every case.
        /// </summary>
        [Localizable( false )]
		public static void DownloadPanel( int siteId, int channelId, int scpId, bool initialize, bool downloadHardware, bool downloadCards, DownloadLog log, bool force)
		{
			try
			{
			    Cursor.Current = Cursors.WaitCursor;

                IEnumerable<Premisys.SCP> scpList = EnumerateControllers( siteId, channelId, scpId );

                foreach( var scp in scpList )
                {
                    if( GroupSecurity.UserHasObjectPermission( (int)scp.Node.Node_ID, typeof( SCP ).FullName, AccessPermissionType.Read ) )
                    {
                        SetPollingState( scp, false );

                        bool initializeDownloadHardware = false;
                        var initilializeDownloadCards = false;
                        if( initialize )
                        {
                            InitializePanel(scp, out initializeDownloadHardware, out initilializeDownloadCards, log, force);
                        }

                        if( downloadHardware || initializeDownloadHardware )
                        {
                            DownloadHardware( scp, log );
                        }

                        if( downloadCards || initilializeDownloadCards )
                        {
                            DownloadCards( scp, log );
                        }

                        SetPollingState( scp, true );

						// A server log line is written only when hardware was downloaded, and its
						// text records whether cards were included. A cards-only download writes
						// no line.
						if ((downloadHardware || initializeDownloadHardware) && (downloadCards || initilializeDownloadCards))
						{
							AppContext.One.Logger.ServerLog(String.Format("The {0} controller (ID={1}) is downloaded at {2}. The cards were included in the download.", scp.Node.Name, scp.SCP_ID, DateTime.Now), Logging.Category.Panel);
						}
						else if ((downloadHardware || initializeDownloadHardware) && !(downloadCards || initilializeDownloadCards))
						{
							AppContext.One.Logger.ServerLog(String.Format("The {0} controller (ID={1}) is downloaded at {2}. The cards were not included in the download.", scp.Node.Name, scp.SCP_ID, DateTime.Now), Logging.Category.Panel);							
						}
                    }
                }
			}
			catch( Exception exception )
			{
                exception.WriteToTrace();
                MessageBox.Show( Constant.LabelDescription + exception.Message, Constant.LabelSource + exception.Source, MessageBoxButtons.OK, MessageBoxIcon.Error );
                AppContext.One.ExHandler.Handle( exception );
			}
			finally
			{
			    Cursor.Current = Cursors.AppStarting;
			}
		}

		/// <summary>
		/// Follows the same sequence as DownloadPanel but has no card step, so cards are never
		/// downloaded here. The out flag tells the caller whether any initialize asked for cards.
		/// </summary>
		public static void DownloadPanelWithOutCards(int siteId, int channelId, int scpId, bool initialize, bool downloadHardware, out bool isDownloadCardsNecessary, DownloadLog log, bool force)
		{
			isDownloadCardsNecessary = false;
			try
			{
				Cursor.Current = Cursors.WaitCursor;

				IEnumerable<Premisys.SCP> scpList = EnumerateControllers(siteId, channelId, scpId);

				foreach (var scp in scpList)
				{
					if (GroupSecurity.UserHasObjectPermission((int)scp.Node.Node_ID, typeof(SCP).FullName, AccessPermissionType.Read))
					{
						SetPollingState(scp, false);

						bool initializeDownloadHardware = false;
						
						if (initialize)
						{
							// Any panel whose initialize result asks for cards sets the out flag.
							bool initializeDownloadCards;
							InitializePanel(scp, out initializeDownloadHardware, out initializeDownloadCards, log, force);
							isDownloadCardsNecessary |= initializeDownloadCards;
						}

						if (downloadHardware || initializeDownloadHardware)
						{
							DownloadHardware(scp, log);
						}

						SetPollingState(scp, true);
					}
				}
			}
			catch (Exception exception)
			{
				exception.WriteToTrace();
				MessageBox.Show(Constant.LabelDescription + exception.Message, Constant.LabelSource + exception.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);
				AppContext.One.ExHandler.Handle(exception);
			}
			finally
			{
				Cursor.Current = Cursors.AppStarting;
			}
		}

        /// <summary>
        /// Pending and successful commands are both written as successes, and failures are written
        /// separately with their post result. Each command is described by reflection: the current
        /// time, then every public field name and value, with null shown as (null).
        /// </summary>
        [Localizable( false )]
        public static void WriteLog( MercuryCmdManager mgr, DownloadLog log )
        {
            List<MercuryCmd> results = new List<MercuryCmd>();

            if( mgr.HasPending )
            {
                results.AddRange( mgr.CmdPending );
            }
            if( mgr.HasSuccesses )
            {
                results.AddRange( mgr.CmdSuccesses );
            }

            foreach( MercuryCmd mercCmd in results )
            {
                object cmd = mercCmd.Command;
                Type type = cmd.GetType();

                StringBuilder stringBuilder = new StringBuilder( DateTime.Now.ToShortTimeString() );
                // DelegateToSearchCriteria keeps only fields, so properties of the command never
                // appear; the criteria string passed here is ignored.
                MemberInfo[] memberInfo = type.FindMembers(
                    MemberTypes.All,
                    BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static,
                    new MemberFilter( DelegateToSearchCriteria ),
                    "Who Cares"
                    );

                foreach( MemberInfo member in memberInfo )
                {
                    // Success entries separate fields with an HTML line break, while the failure
                    // entries below use a space.
                    stringBuilder.Append( "<br />" + member.Name + " - " + ( type.GetField( member.Name ).GetValue( cmd ) ?? "(null)" ) );
                }

                log.WriteSuccess( stringBuilder.ToString() );
            }

            foreach( MercuryCmd failureCmd in mgr.CmdFailures )
            {
                object cmd = failureCmd.Command;
                Type type = cmd.GetType();

                StringBuilder stringBuilder = new StringBuilder( DateTime.Now.ToShortTimeString() );
                MemberInfo[] memberInfo = type.FindMembers(
                    MemberTypes.All,
                    BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static,
                    new MemberFilter( DelegateToSearchCriteria ),
                    "Who Cares"
                    );

                foreach( MemberInfo member in memberInfo )
                {
                    stringBuilder.Append( " " + member.Name + " - " + ( type.GetField( member.Name ).GetValue( cmd ) ?? "(null)" ) );
                }

                // A failure without a post result gets a fixed explanation instead. With one, the
                // success flag is appended and, when it is false, the failure reason as well.
                if( failureCmd.PostResult != null )
                {
                    stringBuilder.Append( "Post Result:" + failureCmd.PostResult.Success );
                    if( failureCmd.PostResult.Success == false )
                    {
                        stringBuilder.Append( "Reason for Post Failure: " + failureCmd.PostResult.ReasonForFailedPost );
                    }
                }
                else
                {
                    stringBuilder.Append(
                        "Reason for Post Failure: the Post Result information is empty (PostResult is null). For more information see trace log or contact a system administrator." );
                }

                log.WriteFailure( stringBuilder.ToString() );
            }
        }

        /// <summary>
        /// MemberFilter callback that accepts only fields and ignores the search object.
        /// </summary>
        public static bool DelegateToSearchCriteria( MemberInfo objMemberInfo, Object objSearch )
        {
            return objMemberInfo.MemberType == MemberTypes.Field;
        }

        /// <summary>
        /// Reads the stored ranges for one panel, converting each stored long to an IPAddress. The
        /// list is materialized before the context closes.
        /// </summary>
        public static List<IpAddressRange> DhcpRanges( int scpId )
        {
            List<IpAddressRange> dhcpRanges;

            using( var ctx = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
            {
                var rangesQuery = from dhcp in ctx.DhcpRanges
                                   where dhcp.SCP_ID == scpId
                                   select new IpAddressRange( new IPAddress( dhcp.StartAddress ), new IPAddress( dhcp.EndAddress ) );
                dhcpRanges = rangesQuery.ToList();
            }
            
            return dhcpRanges;
        }

        /// <summary>
        /// Uses the same conversion for the ranges of every panel except the given id.
        /// </summary>
        public static List<IpAddressRange> GetAllDhcpRangesExcluding( int excludingScpId )
        {
            List<IpAddressRange> dhcpRanges;

            using( var ctx = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
            {
                var rangesQuery = from dhcp in ctx.DhcpRanges
                                  where dhcp.SCP_ID != excludingScpId
                                  select new IpAddressRange( new IPAddress( dhcp.StartAddress ), new IPAddress( dhcp.EndAddress ) );
                dhcpRanges = rangesQuery.ToList();
            }

            return dhcpRanges;
        }
		
		#endregion

    }
}
